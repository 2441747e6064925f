''' <summary>
''' Shows pdDocument's first page as it will print. PreviewFlag stays True, so the page handler
''' draws one page and whitens what the printer cannot reach.
''' </summary>
Public Class dlgPreview

    ' Mono's PrintPreviewControl leaves its own preview controller on the document, so a later
    ' Print would only draw another preview: the document gets back the controller it had.
    ' It also puts its controller there only where it finds no status-dialog controller, and Print
    ' leaves one, which would send the preview to the printer: the preview starts from a plain one.
    Private ctlPrint As Printing.PrintController

    Private Sub dlgPreview_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The table rows of a page are counted from CurrentPage, as Print starts them.
        CurrentPage = 1
        ctlPrint = pdDocument.PrintController
        pdDocument.PrintController = New Printing.StandardPrintController
        ppcPreview.Document = pdDocument
    End Sub

    Private Sub dlgPreview_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        pdDocument.PrintController = ctlPrint
    End Sub
End Class
