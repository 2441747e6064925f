' Placeholder for the stand-in of Jet's text driver (written on its own branch): SELECT * FROM [file.csv] into a table.
Friend Module JetText
    Public Function Fill(ByVal strFolder As String, ByVal strSQL As String, ByVal tbl As DataTable) As Integer
        Throw New NotImplementedException
    End Function
End Module
