' Stand-in for Jet (not on this machine): System.Data.OleDb.OleDbDataAdapter, Fill only. A database's rows
' come from SQLite with Jet's .NET types; a text connection (CSV) goes to JetText.
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public Class OleDbDataAdapter
        Implements IDisposable

        Private ReadOnly SelectCommand As OleDbCommand

        Public Sub New(ByVal selectCommand As OleDbCommand)
            Me.SelectCommand = selectCommand
        End Sub

        ''' <summary>Adds the columns and rows of the result to dataTable, as unchanged rows; a closed connection is opened and closed again.</summary>
        Public Function Fill(ByVal dataTable As DataTable) As Integer
            Dim cn As OleDbConnection = SelectCommand.Connection
            If cn.ExtendedProperties.Contains("text") Then Return JetText.Fill(cn.DataSource, SelectCommand.CommandText, dataTable)

            Dim blnClosed As Boolean = cn.Sqlite Is Nothing
            If blnClosed Then cn.Open()
            Try
                Using cmd As SqliteCommand = SelectCommand.ToSqlite(), reader As SqliteDataReader = cmd.ExecuteReader()
                    For i As Integer = 0 To reader.FieldCount - 1
                        ' A name that comes twice (SELECT * over a join) gets a number, as DataAdapter names it.
                        Dim strName As String = reader.GetName(i)
                        Dim n As Integer = 0
                        Do While dataTable.Columns.Contains(strName & If(n = 0, "", n.ToString))
                            n += 1
                        Loop
                        dataTable.Columns.Add(strName & If(n = 0, "", n.ToString), JetSql.JetType(reader.GetFieldType(i)))
                    Next
                    Dim intCount As Integer = 0
                    Do While reader.Read()
                        Dim values(reader.FieldCount - 1) As Object
                        For i As Integer = 0 To reader.FieldCount - 1
                            values(i) = JetSql.JetValue(reader.GetValue(i))
                        Next
                        dataTable.LoadDataRow(values, True)
                        intCount += 1
                    Loop
                    Return intCount
                End Using
            Finally
                If blnClosed Then cn.Close()
            End Try
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

    End Class

End Namespace
