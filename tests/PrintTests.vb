Imports System.Drawing
Imports System.Drawing.Printing

''' <summary>
''' Print setup, print preview and print (File menu) on the PDF printer, the page drawn through
''' PrintModule.GetPrtMargin and gdi32's GetDeviceCaps.
''' </summary>
Public Class PrintTests
    Implements IDisposable

    Private frm As frmMain

    Public Sub New()
        ResetHome()
        ' A fresh document, as at a start: frmMain_Load gives it its one PrintPage handler.
        pdDocument = New PrintDocument
        frm = OpenMainForm()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        frm.Dispose()
    End Sub

    <Theory>
    <InlineData(0)>
    <InlineData(3)>
    Public Sub PreviewDrawsTheGridAndTheGraph(ByVal intView As Integer)
        ' 0 is ベストタイム一覧 (a grid printed as a table), 3 is グラフ.
        frm.tscbSelectView.SelectedIndex = intView
        WithDialogs(frm.tsmiPrintPreview, Sub(dlg) dlg.Close())

        Dim controller As New PreviewPrintController
        pdDocument.PrintController = controller
        pdDocument.Print()

        Dim pages As PreviewPageInfo() = controller.GetPreviewPageInfo()
        Assert.Equal(1, pages.Length)
        Assert.True(HasInk(CType(pages(0).Image, Bitmap)))
        ' The page is landscape, as set at the first start.
        Assert.True(pages(0).Image.Width > pages(0).Image.Height)
    End Sub

    <Fact>
    Public Sub PrintAfterPreviewSendsThePageWithItsTextToThePdfPrinter()
        Dim strFolder As String = PdfFolder()
        Dim strBefore As String() = If(Directory.Exists(strFolder), Directory.GetFiles(strFolder), New String() {})

        ' Athlete 1 of this run's own, with a record: the printed text tells this run's PDF apart.
        Dim strName As String = "Runner" & Now.Ticks
        GetValuefromSQL("INSERT INTO 選手マスタ (氏名, ﾌﾘｶﾞﾅ, 生年月日, 性別ID, グループID, 登録日時, 登録者ID) VALUES ('" & strName & "', '', #2000/01/01#, 1, 1, #2020/01/01#, 0)")
        GetValuefromSQL("INSERT INTO 記録DB (選手ID, 大会ID, 競技ID, 記録, 登録日時, 登録者ID) VALUES (1, 1, 1, 11.52, #2020/01/01#, 0)")
        frm.tscbSelectView.SelectedIndex = -1
        frm.tscbSelectView.SelectedIndex = 0
        ' A preview first: its control must leave the document printing to the printer.
        WithDialogs(frm.tsmiPrintPreview, Sub(dlg)
                                              CType(dlg, dlgPreview).ppcPreview.Refresh()
                                              dlg.Close()
                                          End Sub)
        ' 印刷: OK. The margins lie inside the landscape page: no question.
        Assert.Empty(WithDialogs(frm.tsmiPrint, Sub(dlg) dlg.AcceptButton.PerformClick()))

        Assert.Contains("0:11.52", PdfText(WaitForPdf(strFolder, strBefore, strName)))
    End Sub

    <Fact>
    Public Sub EveryPageOfALongTableHasTheScaleOfTheFirst_TheGraphAfterItOnePage()
        Dim strFolder As String = PdfFolder()
        Dim strBefore As String() = If(Directory.Exists(strFolder), Directory.GetFiles(strFolder), New String() {})
        Dim strName As String = "Runner" & Now.Ticks
        For i As Integer = 1 To 60
            GetValuefromSQL("INSERT INTO 選手マスタ (氏名, ﾌﾘｶﾞﾅ, 生年月日, 性別ID, グループID, 登録日時, 登録者ID) VALUES ('" & strName & "', '', #2000/01/01#, 1, 1, #2020/01/01#, 0)")
            GetValuefromSQL("INSERT INTO 記録DB (選手ID, 大会ID, 競技ID, 記録, 登録日時, 登録者ID) VALUES (" & i & ", 1, 1, 11.52, #2020/01/01#, 0)")
        Next
        frm.tscbSelectView.SelectedIndex = -1
        frm.tscbSelectView.SelectedIndex = 0
        Assert.Empty(WithDialogs(frm.tsmiPrint, Sub(dlg) dlg.AcceptButton.PerformClick()))
        Dim strTable As String = WaitForPdf(strFolder, strBefore, strName)
        ' Each page is the landscape page of the first, upright, its names as far from the left edge.
        Dim strPageInfo As String() = Regex.Matches(PdfText(strTable, "pdfinfo -f 1 -l 99 ""{0}"""), "(?<=Page +\d+ ).*").Cast(Of Match).Select(Function(m) m.Value).ToArray
        Assert.Equal({strPageInfo(0), "rot:   0"}, strPageInfo.Distinct())
        Dim pages As String() = Regex.Split(PdfText(strTable), "<page ").Skip(1).ToArray
        Assert.True(pages.Length > 1)
        For Each strPage As String In pages
            Assert.Equal(Regex.Match(pages(0), "xMin=""([0-9.]+)""[^>]*>" & strName).Groups(1).Value, Regex.Match(strPage, "xMin=""([0-9.]+)""[^>]*>" & strName).Groups(1).Value)
        Next

        ' The graph after it is one page.
        frm.tscbSelectView.SelectedIndex = 3
        WithDialogs(frm.tsmiPrint, Sub(dlg) dlg.AcceptButton.PerformClick())
        Dim strGraph As String = WaitForPdf(strFolder, strBefore.Concat({strTable}).ToArray, "")
        Assert.Equal(1, Regex.Matches(PdfText(strGraph), "<page ").Count)
    End Sub

    <Fact>
    Public Sub PrintSetupIsKeptForTheNextStart()
        WithDialogs(frm.tsmiPrintSetup, Sub(dlg)
                                            CType(dlg.Controls.Find("combobox_size", True)(0), ComboBox).SelectedItem = "A4"
                                            CType(dlg.Controls.Find("radio_portrait", True)(0), RadioButton).Checked = True
                                            dlg.Controls.Find("textbox_left", True)(0).Text = "25"
                                            dlg.AcceptButton.PerformClick()
                                        End Sub)
        Dim ps As PageSettings = pdDocument.DefaultPageSettings
        Assert.False(ps.Landscape)
        Assert.NotEqual(40, ps.Margins.Left)

        ' The next start has the chosen paper, orientation and margins, and previews a page of that paper.
        Settings.LoadFromBinaryFile()
        pdDocument = New PrintDocument
        SetpdDocument()
        Assert.Equal("A4", pdDocument.DefaultPageSettings.PaperSize.PaperName)
        Assert.False(pdDocument.DefaultPageSettings.Landscape)
        Assert.Equal(ps.Margins, pdDocument.DefaultPageSettings.Margins)
        WithDialogs(frm.tsmiPrintPreview, Sub(dlg) dlg.Close())
        Dim controller As New PreviewPrintController
        pdDocument.PrintController = controller
        pdDocument.Print()
        Assert.Equal(New Size(ps.PaperSize.Width, ps.PaperSize.Height), controller.GetPreviewPageInfo()(0).Image.Size)
    End Sub

    ''' <summary>
    ''' Clicks the menu item: act is posted for the dialog that it opens, a message box is answered はい. Gives the
    ''' message boxes.
    ''' </summary>
    Private Function WithDialogs(ByVal mi As ToolStripMenuItem, ByVal act As Action(Of Form)) As List(Of String)
        Using answers As New ModalAnswers With {.Reply = "Yes", .OnDialog = Sub(dlg) dlg.BeginInvoke(act, dlg)}
            mi.PerformClick()
            Return answers.Messages
        End Using
    End Function

    ''' <summary>The new PDF file that holds strText: cups-pdf writes it once CUPS has passed the job on.</summary>
    Private Function WaitForPdf(ByVal strFolder As String, ByVal strBefore As String(), ByVal strText As String) As String
        Dim sw As Stopwatch = Stopwatch.StartNew()
        Do
            For Each strFile As String In If(Directory.Exists(strFolder), Directory.GetFiles(strFolder, "*.pdf").Except(strBefore), {})
                Dim strPdf As String = PdfText(strFile)
                If strPdf.Contains("</doc>") AndAlso strPdf.Contains(strText) Then Return strFile
            Next
            Assert.True(sw.Elapsed.TotalSeconds < 60, "no PDF with the text " & strText & " in " & strFolder)
            Threading.Thread.Sleep(500)
        Loop
    End Function

    ''' <summary>The words of a PDF file with their places on the page, as pdftotext reads them (or what strCommand tells).</summary>
    Private Function PdfText(ByVal strFile As String, Optional ByVal strCommand As String = "pdftotext -q -bbox ""{0}"" -") As String
        Dim strArgs As String() = String.Format(strCommand, strFile).Split(New Char() {" "c}, 2)
        Using p As Process = Process.Start(New ProcessStartInfo(strArgs(0), strArgs(1)) With {.UseShellExecute = False, .RedirectStandardOutput = True})
            Dim strText As String = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return strText
        End Using
    End Function

    Private Function HasInk(ByVal bmp As Bitmap) As Boolean
        For x As Integer = 0 To bmp.Width - 1
            For y As Integer = 0 To bmp.Height - 1
                Dim c As Color = bmp.GetPixel(x, y)
                If c.A = 255 AndAlso c.GetBrightness() < 0.5 Then Return True
            Next
        Next
        Return False
    End Function

    ''' <summary>
    ''' cups-pdf writes to PDF under the home that the user database gives the user who prints
    ''' (cups-pdf.conf: Out ${HOME}/PDF), whatever HOME the tests run with.
    ''' </summary>
    Private Function PdfFolder() As String
        Dim strUser As String() = File.ReadAllLines("/etc/passwd").Select(Function(s) s.Split(":"c)).First(Function(f) f(0) = Environment.UserName)
        Return Path.Combine(strUser(5), "PDF")
    End Function

End Class
