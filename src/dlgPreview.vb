Public Class dlgPreview
    Inherits System.Windows.Forms.Form
End Class
