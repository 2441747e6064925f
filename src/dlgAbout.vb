Public Class dlgAbout

    Private Sub dlgAbout_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The values come from the assembly attributes that the build writes.
        lblProductName.Text = My.Application.Info.ProductName
        lblVersion.Text = "バージョン " & My.Application.Info.Version.ToString
        lblCopyright.Text = My.Application.Info.Copyright
    End Sub
End Class
