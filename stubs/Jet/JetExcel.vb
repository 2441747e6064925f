' Placeholder for the stand-in of Jet's Excel 8.0 driver (written on its own branch): CREATE TABLE / INSERT on a .xls.
Friend Module JetExcel
    Public Sub Execute(ByVal strPath As String, ByVal strSQL As String, ByVal values As List(Of Object))
        Throw New NotImplementedException
    End Sub
End Module
