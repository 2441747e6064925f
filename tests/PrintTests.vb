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
    End Sub

    <Fact>
    Public Sub PrintAfterPreviewSendsThePageToThePdfPrinter()
        Dim strFolder As String = PdfFolder()
        Dim strBefore As String() = If(Directory.Exists(strFolder), Directory.GetFiles(strFolder), New String() {})

        frm.tscbSelectView.SelectedIndex = 0
        ' A preview first: its control must leave the document printing to the printer.
        WithDialogs(frm.tsmiPrintPreview, Sub(dlg)
                                              CType(dlg, dlgPreview).ppcPreview.Refresh()
                                              dlg.Close()
                                          End Sub)
        ' 印刷: OK. Under Mono a landscape page's PageBounds stay upright, so the margin check
        ' then asks whether to go on: はい.
        WithDialogs(frm.tsmiPrint, Sub(dlg) dlg.AcceptButton.PerformClick())

        ' cups-pdf writes the file once CUPS has passed the job on.
        Dim strNew As String = Nothing
        Dim sw As Stopwatch = Stopwatch.StartNew()
        Do Until strNew IsNot Nothing AndAlso File.ReadAllText(strNew).TrimEnd().EndsWith("%%EOF")
            Assert.True(sw.Elapsed.TotalSeconds < 60, "no PDF in " & strFolder)
            Threading.Thread.Sleep(200)
            If Directory.Exists(strFolder) Then strNew = Directory.GetFiles(strFolder, "*.pdf").Except(strBefore).FirstOrDefault()
        Loop
        Assert.StartsWith("%PDF", File.ReadAllText(strNew))
    End Sub

    <Fact>
    Public Sub PrintSetupIsKeptForTheNextStart()
        WithDialogs(frm.tsmiPrintSetup, Sub(dlg)
                                            CType(dlg.Controls.Find("radio_portrait", True)(0), RadioButton).Checked = True
                                            dlg.AcceptButton.PerformClick()
                                        End Sub)
        Assert.False(pdDocument.DefaultPageSettings.Landscape)

        Settings.LoadFromBinaryFile()
        pdDocument = New PrintDocument
        SetpdDocument()
        Assert.False(pdDocument.DefaultPageSettings.Landscape)
    End Sub

    ''' <summary>Clicks the menu item: act is posted for the dialog that it opens, a message box is answered はい.</summary>
    Private Sub WithDialogs(ByVal mi As ToolStripMenuItem, ByVal act As Action(Of Form))
        Using answers As New ModalAnswers With {.Reply = "Yes", .OnDialog = Sub(dlg) dlg.BeginInvoke(act, dlg)}
            mi.PerformClick()
        End Using
    End Sub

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
