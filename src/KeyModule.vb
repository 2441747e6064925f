Module KeyModule
    Public Function KeyCheck(ByVal strKind As String) As Boolean
        Return False
    End Function
End Module
