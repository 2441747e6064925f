Public Class DataGridViewEX
    Inherits DataGridView

    Public Property CellMoveVertical As Boolean = True

    Public Sub SetDataGridViewColumn(ByVal i As Integer)
    End Sub

    Public Sub SetDataGridViewComboBoxColumn(ByVal strName As String)
    End Sub

    Public Function GetColumnFromDisplayIndex(ByVal i As Integer) As DataGridViewColumn
        Return Nothing
    End Function
End Class
