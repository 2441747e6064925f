''' <summary>
''' The licence check: KeyModule.KeyCheck("U"), dlgLicenceKey and the settings reset of
''' CheckApplicationVersion. No valid key exists here; only the refusals are tested.
''' </summary>
Public Class LicenceTests

    Public Sub New()
        TestEnv.ResetHome()
        Directory.CreateDirectory(Path.GetDirectoryName(Settings.GetSettingPath))
    End Sub

    <Fact>
    Public Sub KeyCheck_RefusesWrongAndEmptyKeys()
        For Each pair As String() In {New String() {"user01", Convert.ToBase64String(New Byte(255) {})}, _
                                      New String() {"user01", "ABCD-EFGH-IJKL"}, _
                                      New String() {"user01", ""}, _
                                      New String() {"", Convert.ToBase64String(New Byte(255) {})}}
            Settings.Instance.UserID = pair(0)
            Settings.Instance.UserKey = pair(1)
            Assert.False(KeyModule.KeyCheck("U"), pair(0) & " / " & pair(1))
        Next
    End Sub

    <Fact>
    Public Sub LicenceKeyDialog_OkWithWrongKeyStaysOpen_CancelReturnsCancel()
        Dim dlg As New dlgLicenceKey
        Dim strMessage As String = Nothing
        Dim blnOpenAfterOK As Boolean
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick, Sub()
                                   timer.Stop()
                                   dlg.txtUserID.Text = "user01"
                                   dlg.txtUserKey.Text = Convert.ToBase64String(New Byte(255) {})
                                   strMessage = CloseMessageBoxDuring(Sub() dlg.btnOK.PerformClick())
                                   blnOpenAfterOK = dlg.Visible And dlg.DialogResult = DialogResult.None
                                   dlg.btnCancel.PerformClick()
                               End Sub
        timer.Start()

        Assert.Equal(DialogResult.Cancel, dlg.ShowDialog())
        Assert.Equal("エラー", strMessage)
        Assert.True(blnOpenAfterOK)
        ' OK kept and saved what was typed, although the key was refused.
        Settings.LoadFromBinaryFile()
        Assert.Equal("user01", Settings.Instance.UserID)
        Assert.Equal(Convert.ToBase64String(New Byte(255) {}), Settings.Instance.UserKey)
    End Sub

    <Fact>
    Public Sub CheckApplicationVersion_OtherSoftwareIDWithoutLicence_ResetsToDefaults()
        Settings.Instance.SoftwareID = 37
        Settings.Instance.ViewLapFlag = False
        Settings.Instance.UserID = "user01"
        Settings.Instance.UserKey = "ABCD"
        Settings.SaveToBinaryFile()
        Settings.Instance = New Settings

        MainModule.CheckApplicationVersion()

        Settings.LoadFromBinaryFile()
        Assert.Equal(New Settings().SoftwareID, Settings.Instance.SoftwareID)
        Assert.True(Settings.Instance.ViewLapFlag)
        Assert.Equal("", Settings.Instance.UserID)
    End Sub

    ''' <summary>Runs action; the message box it shows is closed and its caption returned.</summary>
    Friend Shared Function CloseMessageBoxDuring(ByVal action As Action) As String
        Dim strText As String = Nothing
        Dim handler As EventHandler = Sub()
                                          For Each frm As Form In Application.OpenForms
                                              If frm.GetType.Name.Contains("MessageBox") Then
                                                  strText = frm.Text
                                                  frm.Close()
                                                  Exit For
                                              End If
                                          Next
                                      End Sub
        AddHandler Application.Idle, handler
        action()
        RemoveHandler Application.Idle, handler
        Return strText
    End Function

End Class
