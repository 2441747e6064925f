''' <summary>
''' The dialogs of the menus 設定, 印刷プレビュー and バージョン情報.
''' </summary>
Public Class DialogTests

    <Fact>
    Public Sub AboutDialog_ShowsNameVersionAndCopyright_OkCloses()
        Dim dlg As New dlgAbout
        Dim strTexts As String = Nothing
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick, Sub()
                                   timer.Stop()
                                   strTexts = dlg.lblProductName.Text & "|" & dlg.lblVersion.Text & "|" & dlg.lblCopyright.Text
                                   dlg.btnOK.PerformClick()
                               End Sub
        timer.Start()

        Assert.Equal(DialogResult.OK, dlg.ShowDialog())
        ' The values the build file gives the program's assembly.
        Assert.Equal("BESTTIMEMASTERforTRACK|バージョン 3.0.0.0|Copyright © 2026", strTexts)
    End Sub

End Class
