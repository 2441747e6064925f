Public Class dlgLicenceKey
    Inherits System.Windows.Forms.Form
End Class
