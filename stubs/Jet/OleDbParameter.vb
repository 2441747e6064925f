' Stand-in for Jet (not on this machine): System.Data.OleDb's parameter collection and OleDbParameter.
' Jet binds parameters by position, so their names are not kept; the value's own type decides how it is stored.

Namespace Global.System.Data.OleDb

    Public Class OleDbParameterCollection
        Friend ReadOnly Items As New List(Of OleDbParameter)

        Public Function AddWithValue(ByVal parameterName As String, ByVal value As Object) As OleDbParameter
            Items.Add(New OleDbParameter With {.Value = value})
            Return Items.Last
        End Function

        Public Function Add(ByVal parameterName As String, ByVal oleDbType As OleDbType) As OleDbParameter
            Items.Add(New OleDbParameter With {.OleDbType = oleDbType})
            Return Items.Last
        End Function

        Public Sub Clear()
            Items.Clear()
        End Sub
    End Class

    Public Class OleDbParameter
        Public Property Value As Object
        Public Property OleDbType As OleDbType
    End Class

End Namespace
