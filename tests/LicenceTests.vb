''' <summary>
''' The licence check: KeyModule.KeyCheck("U"), dlgLicenceKey at the start and the settings reset of
''' CheckApplicationVersion. No valid key exists here; only the refusals are tested.
''' </summary>
Public Class LicenceTests

    Private Shared ReadOnly strWrongKey As String = Convert.ToBase64String(New Byte(255) {})

    <Fact>
    Public Sub KeyCheck_RefusesWrongAndEmptyKeys()
        ResetHome()
        For Each pair As String() In {New String() {"user01", strWrongKey}, _
                                      New String() {"user01", "ABCD-EFGH-IJKL"}, _
                                      New String() {"user01", ""}, _
                                      New String() {"", strWrongKey}}
            Settings.Instance.UserID = pair(0)
            Settings.Instance.UserKey = pair(1)
            Assert.False(KeyModule.KeyCheck("U"), pair(0) & " / " & pair(1))
        Next
    End Sub

    <Fact>
    Public Sub Start_WrongKeyKeepsTheDialogOpen_CancelClosesTheProgramWithBackup()
        ResetHome()
        Using frm As New frmMain, answers As New ModalAnswers
            Dim blnOpenAfterOK As Boolean
            Dim result As DialogResult
            ' Posted, so that the timer of answers is free to answer the message box that OK opens.
            answers.OnDialog = Sub(dlg) dlg.BeginInvoke(Sub()
                                                            Dim dlgKey As dlgLicenceKey = DirectCast(dlg, dlgLicenceKey)
                                                            dlgKey.txtUserID.Text = "user01"
                                                            dlgKey.txtUserKey.Text = strWrongKey
                                                            dlgKey.btnOK.PerformClick()
                                                            blnOpenAfterOK = dlgKey.Visible
                                                            dlgKey.btnCancel.PerformClick()
                                                            result = dlgKey.DialogResult
                                                        End Sub)
            ' Load, then Shown with the licence check, as at a start.
            frm.Show()
            Assert.True(frm.IsDisposed)

            Assert.Equal({"エラー: ライセンスキーが正しくありません。"}, answers.Messages)
            Assert.True(blnOpenAfterOK)
            Assert.Equal(DialogResult.Cancel, result)
            ' Closed through FormClosed: the backup is made and the settings, with what OK kept, are saved.
            Assert.Single(Directory.GetFiles(Path.Combine(UserFolder(), "Backup"), "*.dat"))
            Settings.LoadFromBinaryFile()
            Assert.Equal("user01", Settings.Instance.UserID)
            Assert.Equal(strWrongKey, Settings.Instance.UserKey)
        End Using
    End Sub

    <Fact>
    Public Sub CheckApplicationVersion_OtherSoftwareIDWithoutLicence_ResetsToDefaults()
        ResetHome()
        Directory.CreateDirectory(Path.GetDirectoryName(Settings.GetSettingPath))
        Settings.Instance.SoftwareID = 37
        Settings.Instance.ViewLapFlag = False
        Settings.Instance.UserID = "user01"
        Settings.Instance.UserKey = strWrongKey
        Settings.SaveToBinaryFile()
        Settings.Instance = New Settings

        MainModule.CheckApplicationVersion()

        Settings.LoadFromBinaryFile()
        Assert.Equal(New Settings().SoftwareID, Settings.Instance.SoftwareID)
        Assert.True(Settings.Instance.ViewLapFlag)
        Assert.Equal("", Settings.Instance.UserID)
    End Sub

End Class
