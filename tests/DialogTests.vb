Imports System.Drawing

''' <summary>
''' The dialogs of the menus 設定, 印刷プレビュー and バージョン情報.
''' </summary>
Public Class DialogTests

    ''' <summary>
    ''' The one answers.OnDialog handler serves both openings of dlgSetup, and blnOK decides whether
    ''' it clicks Cancel or OK, so the first run checks Cancel and the second checks OK.
    ''' </summary>
    <Fact>
    Public Sub Setup_OkSavesTheSettingsAndTheViewFollows_CancelChangesNothing()
        ' The asserts after Cancel expect a fresh home's state: the lap pane shown, the lap flag
        ' on and 18 events for a new athlete.
        ResetHome()
        Using frm As frmMain = OpenMainForm(), answers As New ModalAnswers
            Assert.False(frm.scBesttimeView1.Panel2Collapsed)
            Dim blnOK As Boolean
            answers.OnDialog = Sub(dlg)
                                   Dim dlgSet As dlgSetup = DirectCast(dlg, dlgSetup)
                                   dlgSet.chkViewLapFlag.Checked = False
                                   dlgSet.pnlRowsDefaultBackColor.BackColor = Color.Gold
                                   dlgSet.chkGraphXLineVisible.Checked = True
                                   dlgSet.chkGraphNameVisible.Checked = True
                                   dlgSet.chkGraphRecordVisible.Checked = True
                                   ' The first two events of the list for a new athlete, the first for a new meet.
                                   For i As Integer = 0 To dlgSet.clbIndivisualView.Items.Count - 1
                                       ' The loop counts clbIndivisualView's items but also
                                       ' indexes clbRaceView, so clbRaceView needs at least as
                                       ' many items. Checking indexes 0 and 1 here and only 0
                                       ' below gives the IDs {1, 2} and {1} asserted after OK.
                                       dlgSet.clbIndivisualView.SetItemChecked(i, i < 2)
                                       dlgSet.clbRaceView.SetItemChecked(i, i < 1)
                                   Next
                                   ' blnOK is a captured local that is read each time the dialog
                                   ' opens, so setting it to True before the second click switches
                                   ' the button.
                                   If blnOK Then dlgSet.btnOK.PerformClick() Else dlgSet.btnCancel.PerformClick()
                               End Sub

            ' Cancel after changing every field leaves the settings and their file as they were.
            Dim bytBefore As Byte() = File.ReadAllBytes(Settings.GetSettingPath)
            ' The file's bytes are compared, not the loaded values, so Cancel fails the test if it
            ' rewrites the file at all.
            frm.tsmiSetup.PerformClick()
            Assert.Equal(bytBefore, File.ReadAllBytes(Settings.GetSettingPath))
            Assert.True(Settings.Instance.ViewLapFlag)
            Assert.Equal(18, Settings.Instance.IndivisualView.Length)

            blnOK = True
            frm.tsmiSetup.PerformClick()
            ' A new Instance is loaded from the binary file, so the asserts read what OK wrote to
            ' disk and not the object that the dialog changed.
            Settings.Instance = New Settings
            Settings.LoadFromBinaryFile()
            Assert.False(Settings.Instance.ViewLapFlag)
            Assert.Equal(Color.Gold.ToArgb, Settings.Instance.RowsDefaultBackColor.ToArgb)
            ' And does not short-circuit here; the assert holds only when all three graph flags
            ' are True.
            Assert.True(Settings.Instance.GraphXLineVisible And Settings.Instance.GraphNameVisible And Settings.Instance.GraphRecordVisible)
            Assert.Equal({1, 2}, Settings.Instance.IndivisualView)
            Assert.Equal({1}, Settings.Instance.RaceView)

            ' frmMain rebuilt its view with them: no lap pane, the new row colour.
            Assert.True(frm.scBesttimeView1.Panel2Collapsed)
            ' Colours are compared by ToArgb because Color equality also compares the name, so
            ' Gold would not equal a colour built from the same ARGB value.
            Assert.Equal(Color.Gold.ToArgb, frm.dgvBesttime.AlternatingRowsDefaultCellStyle.BackColor.ToArgb)

            ' An athlete added in データベース管理 gets the two events.
            frm.tscbSelectView.SelectedIndex = 5
            frm.lbDatabaseTable.SelectedItem = "選手"
            Dim dgv As DataGridViewEX = frm.dgvDatabase
            dgv.Focus()
            Dim intRow As Integer = dgv.NewRowIndex
            TypeInto(dgv, intRow, "氏名", "山田太郎")
            TypeInto(dgv, intRow, "ﾌﾘｶﾞﾅ", "ﾔﾏﾀﾞﾀﾛｳ")
            TypeInto(dgv, intRow, "生年月日", "2000/04/01")
            ' Moving to the new row leaves the typed row, and leaving it saves the athlete before
            ' the query below.
            dgv.CurrentCell = dgv.Rows(dgv.NewRowIndex).Cells("氏名")
            ' MAX(選手ID) picks the athlete just added; Rows gives back strings, so the IDs are "1"
            ' and "2".
            Assert.Equal({"1", "2"}, Rows("SELECT 競技ID FROM 表示競技DB WHERE 選手ID = (SELECT MAX(選手ID) FROM 選手マスタ) ORDER BY 競技ID"))
            Assert.Empty(answers.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub Settings_SavedAsXmlAndLoadedBack_KeepTheColours()
        ResetHome()
        ' SaveToXmlFile writes into this folder, so the folder must exist before the save.
        Directory.CreateDirectory(Path.GetDirectoryName(Settings.GetSettingPath))
        Settings.Instance.RowsDefaultBackColor = Color.Khaki
        Settings.Instance.GraphColor(1) = Color.Teal
        Settings.SaveToXmlFile()
        Settings.Instance = New Settings
        Settings.LoadFromXmlFile()
        ' The file is deleted before the asserts, so it is gone even when an assert fails.
        File.Delete(Settings.GetSettingPath)
        ' The values are compared as Color and not as ARGB, so the loaded value must equal the
        ' named colour itself.
        Assert.Equal(Color.Khaki, Settings.Instance.RowsDefaultBackColor)
        ' GraphColor(0) was not set and stays Red; Take(2) limits the check to the first two
        ' entries.
        Assert.Equal({Color.Red, Color.Teal}, Settings.Instance.GraphColor.Take(2))
    End Sub

    <Fact>
    Public Sub Preview_RendersAPageOfTheCurrentView()
        ResetHome()
        Using frm As frmMain = OpenMainForm(), answers As New ModalAnswers
            Dim intPages As Integer = 0
            Dim intDark As Integer = 0
            Dim pageHandler As Printing.PrintPageEventHandler = Sub(sender, e)
                                                                     ' Only pages drawn while PreviewFlag is set are
                                                                     ' counted, so the expected 1 means one page was
                                                                     ' drawn for the preview.
                                                                     If PreviewFlag Then intPages += 1
                                                                 End Sub
            ' Posted, so that the timer of answers is free to answer a message box of the drawing.
            answers.OnDialog = Sub(dlg) dlg.BeginInvoke(Sub()
                                                            Dim ppc As PrintPreviewControl = DirectCast(dlg, dlgPreview).ppcPreview
                                                            ' The page at full size from its top left corner: the view's title and headings.
                                                            ppc.Zoom = 1
                                                            ppc.Refresh()
                                                            Using bmp As New Bitmap(ppc.Width, ppc.Height)
                                                                ppc.DrawToBitmap(bmp, New Rectangle(0, 0, bmp.Width, bmp.Height))
                                                                For x As Integer = 0 To bmp.Width - 1
                                                                    For y As Integer = 0 To bmp.Height - 1
                                                                        ' Any pixel with brightness below 0.3 counts as ink;
                                                                        ' a blank white page gives 0.
                                                                        If bmp.GetPixel(x, y).GetBrightness < 0.3 Then intDark += 1
                                                                    Next
                                                                Next
                                                            End Using
                                                            ' Closing ends the dialog's ShowDialog, so the
                                                            ' PerformClick of 印刷プレビュー returns and the asserts
                                                            ' run.
                                                            DirectCast(dlg, dlgPreview).btnClose.PerformClick()
                                                        End Sub)
            ' The document as 印刷 leaves it under Mono: a status-dialog controller over the printer's.
            pdDocument.PrintController = New PrintControllerWithStatusDialog(New Printing.StandardPrintController)
            AddHandler pdDocument.PrintPage, pageHandler
            Try
                frm.tsmiPrintPreview.PerformClick()
            Finally
                ' The handler is removed in Finally because pdDocument outlives this test, and a
                ' later print would otherwise still count pages here.
                RemoveHandler pdDocument.PrintPage, pageHandler
            End Try

            Assert.Empty(answers.Messages)
            Assert.Equal(1, intPages)
            Assert.True(intDark > 0)
            Assert.True(PreviewFlag)
        End Using
    End Sub

    <Fact>
    Public Sub About_ShowsNameVersionAndCopyright_OkCloses()
        ResetHome()
        Using frm As frmMain = OpenMainForm(), answers As New ModalAnswers
            Dim strTexts As String = Nothing
            Dim blnClosed As Boolean
            answers.OnDialog = Sub(dlg)
                                   Dim dlgAb As dlgAbout = DirectCast(dlg, dlgAbout)
                                   ' The three labels are joined with | so that one assert checks
                                   ' them all in order.
                                   strTexts = dlgAb.lblProductName.Text & "|" & dlgAb.lblVersion.Text & "|" & dlgAb.lblCopyright.Text
                                   ' The handler is added before OK is clicked, so the close that
                                   ' the click causes is seen.
                                   AddHandler dlgAb.FormClosed, Sub() blnClosed = True
                                   dlgAb.btnOK.PerformClick()
                               End Sub
            frm.tsmiAbout.PerformClick()
            ' The values the build file gives the program's assembly.
            Assert.Equal("BESTTIMEMASTERforTRACK|バージョン 3.0.0.0|Copyright © 2026", strTexts)
            Assert.True(blnClosed)
        End Using
    End Sub

End Class
