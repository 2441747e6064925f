''' <summary>
''' Shows pdDocument's first page as it will print. PreviewFlag stays True, so the page handler
''' draws one page and whitens what the printer cannot reach.
''' </summary>
Public Class dlgPreview

    Private Sub dlgPreview_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The table rows of a page are counted from CurrentPage, as Print starts them.
        CurrentPage = 1
        ppcPreview.Document = pdDocument
    End Sub
End Class
