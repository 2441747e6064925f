' Stand-in for Jet (not on this machine): System.Data.OleDb.OleDbCommand. Its Jet SQL is translated by
' JetSql and run on SQLite; on an Excel connection ExecuteNonQuery goes to JetExcel.
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public Class OleDbCommand
        Implements IDisposable

        Public Property CommandText As String
        Public Property Connection As OleDbConnection
        Public ReadOnly Property Parameters As New OleDbParameterCollection

        Public Sub New()
        End Sub

        Public Sub New(ByVal cmdText As String, ByVal connection As OleDbConnection)
            CommandText = cmdText
            Me.Connection = connection
        End Sub

        Public Function ExecuteNonQuery() As Integer
            If Connection.ExtendedProperties.Contains("Excel") Then
                JetExcel.Execute(Connection.DataSource, CommandText, Parameters.Items.Select(Function(p) p.Value).ToList)
                Return 0
            End If
            Using cmd As SqliteCommand = ToSqlite()
                Return cmd.ExecuteNonQuery()
            End Using
        End Function

        ''' <summary>Nothing when there is no row, DBNull when the value is NULL.</summary>
        Public Function ExecuteScalar() As Object
            Using cmd As SqliteCommand = ToSqlite()
                Return JetSql.JetValue(cmd.ExecuteScalar())
            End Using
        End Function

        ''' <summary>The command in SQLite's terms: the SQL translated, the values bound by the position of their ? marks.</summary>
        Friend Function ToSqlite() As SqliteCommand
            Dim cmd As New SqliteCommand(JetSql.Translate(CommandText), Connection.Sqlite)
            For i As Integer = 0 To Parameters.Items.Count - 1
                cmd.Parameters.AddWithValue("@p" & i, JetSql.SqliteValue(Parameters.Items(i).Value))
            Next
            Return cmd
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

    End Class

End Namespace
