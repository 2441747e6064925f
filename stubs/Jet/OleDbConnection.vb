' Stand-in for Jet (not on this machine): System.Data.OleDb.OleDbConnection. A Jet database's Data Source is
' an SQLite file opened through Mono.Data.Sqlite; an Excel or text connection only carries its path for
' JetExcel and JetText. The database password is not checked.
Imports System.Data.Common
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public Class OleDbConnection
        Implements IDisposable

        Public Property ConnectionString As String

        ''' <summary>The open SQLite connection of a database, Nothing while closed.</summary>
        Friend Sqlite As SqliteConnection

        Shared Sub New()
            SqliteFunction.RegisterFunction(GetType(JetFirst))
        End Sub

        Public Sub New()
        End Sub

        Public Sub New(ByVal connectionString As String)
            Me.ConnectionString = connectionString
        End Sub

        Private Function Part(ByVal strKey As String) As String
            Dim builder As New DbConnectionStringBuilder With {.ConnectionString = ConnectionString}
            Return If(builder.ContainsKey(strKey), CStr(builder(strKey)), "")
        End Function

        ''' <summary>Data Source, its backslashes turned into this system's separator.</summary>
        Friend ReadOnly Property DataSource As String
            Get
                Return Part("Data Source").Replace("\"c, IO.Path.DirectorySeparatorChar)
            End Get
        End Property

        ''' <summary>"Excel 8.0;HDR=YES;" or "text;HDR=Yes;FMT=Delimited" for Jet's other drivers, "" for a database.</summary>
        Friend ReadOnly Property ExtendedProperties As String
            Get
                Return Part("Extended Properties")
            End Get
        End Property

        Public Sub Open()
            If ExtendedProperties <> "" Then Return
            ' Jet opens only a file that exists; each statement runs on its own, so no lock outlives it.
            Sqlite = New SqliteConnection("Data Source=" & DataSource & ";FailIfMissing=True")
            Sqlite.Open()
        End Sub

        Public Sub Close()
            If Sqlite IsNot Nothing Then Sqlite.Dispose()
            Sqlite = Nothing
        End Sub

        Public Function CreateCommand() As OleDbCommand
            Return New OleDbCommand("", Me)
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub

    End Class

End Namespace
