''' <summary>
''' Asks for the user ID and licence key. OK keeps and saves both, and closes only when KeyCheck("U")
''' then passes; Cancel (or closing the window) returns Cancel and the caller ends the program.
''' </summary>
Public Class dlgLicenceKey

    Private Sub dlgLicenceKey_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        txtUserID.Text = Settings.Instance.UserID
        txtUserKey.Text = Settings.Instance.UserKey
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Settings.Instance.UserID = txtUserID.Text
        Settings.Instance.UserKey = txtUserKey.Text
        Settings.SaveToBinaryFile()

        If KeyModule.KeyCheck("U") Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        Else
            MessageBox.Show("ライセンスキーが正しくありません。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub
End Class
