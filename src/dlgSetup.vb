Public Class dlgSetup
    Inherits System.Windows.Forms.Form
End Class
