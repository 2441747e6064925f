' Stand-in for Jet (not on this machine): Jet's SQL, values and types in SQLite's terms, for the OleDb classes here.
Imports System.Globalization
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Friend Module JetSql

        ''' <summary>How a Date/Time column keeps its values in the SQLite file.</summary>
        Private Const DATE_FORMAT As String = "yyyy-MM-dd HH:mm:ss"

        ''' <summary>Jet's SQL as SQLite takes it: #date#, ?, @@IDENTITY, GroupTable.Group and TRANSFORM rewritten.</summary>
        Friend Function Translate(ByVal strSQL As String) As String
            strSQL = Rewrite(strSQL, "@@IDENTITY", Function(s, i) "last_insert_rowid()")
            ' #...# holds a date in the current culture's text.
            strSQL = Rewrite(strSQL, "#[^#]*#", Function(s, i) "'" & Date.Parse(s.Trim("#"c)).ToString(DATE_FORMAT, CultureInfo.InvariantCulture) & "'")
            strSQL = Rewrite(strSQL, "\?", Function(s, i) "@p" & i)
            ' Group is a keyword to SQLite, a column name to Jet (the Ver.1.00 file's GroupTable.Group).
            strSQL = Rewrite(strSQL, "(?<=\.)Group\b", Function(s, i) "[" & s & "]")
            Return Crosstab(strSQL)
        End Function

        ''' <summary>
        ''' TRANSFORM agg(x) SELECT cols FROM ... PIVOT p IN (v1, v2) as SELECT cols, agg(CASE WHEN p = v1 THEN x END) AS [v1], ...
        ''' FROM ...: one column per listed value, named by its text.
        ''' </summary>
        Private Function Crosstab(ByVal strSQL As String) As String
            Dim m As Match = Regex.Match(Mask(strSQL), "^\s*TRANSFORM\s+(\w+)\s*\((.*?)\)\s*SELECT\s(.*?)\sFROM\s(.*)\sPIVOT\s(.*)\sIN\s*\((.*)\)\s*$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            If Not m.Success Then Return strSQL
            Dim part = Function(n As Integer) strSQL.Substring(m.Groups(n).Index, m.Groups(n).Length)
            Dim strCells As String = ""
            For Each v As Match In Regex.Matches(m.Groups(6).Value, "[^,]+")
                Dim strValue As String = part(6).Substring(v.Index, v.Length).Trim
                strCells &= ", " & part(1) & "(CASE WHEN " & part(5) & " = " & strValue & " THEN " & part(2) & " END) AS [" & strValue.Trim("'"c) & "]"
            Next
            Return "SELECT " & part(3) & strCells & " FROM " & part(4)
        End Function

        ''' <summary>Replaces each match of strPattern outside '...' literals and [...] names by f(its text, its number).</summary>
        Private Function Rewrite(ByVal strSQL As String, ByVal strPattern As String, ByVal f As Func(Of String, Integer, String)) As String
            Dim matches As List(Of Match) = Regex.Matches(Mask(strSQL), strPattern, RegexOptions.IgnoreCase).Cast(Of Match).ToList
            For i As Integer = matches.Count - 1 To 0 Step -1
                Dim m As Match = matches(i)
                strSQL = strSQL.Substring(0, m.Index) & f(m.Value, i) & strSQL.Substring(m.Index + m.Length)
            Next
            Return strSQL
        End Function

        ''' <summary>strSQL with the inside of every '...' literal and [...] name blanked out, all else in place.</summary>
        Private Function Mask(ByVal strSQL As String) As String
            Dim chars() As Char = strSQL.ToCharArray
            Dim chrClose As Char = Nothing
            For i As Integer = 0 To chars.Length - 1
                If chrClose <> Nothing Then
                    If chars(i) = chrClose Then chrClose = Nothing Else chars(i) = "_"c
                ElseIf chars(i) = "'"c Then
                    chrClose = "'"c
                ElseIf chars(i) = "["c Then
                    chrClose = "]"c
                End If
            Next
            Return New String(chars)
        End Function

        ''' <summary>A parameter's value as the SQLite file keeps it.</summary>
        Friend Function SqliteValue(ByVal value As Object) As Object
            If TypeOf value Is Date Then Return CDate(value).ToString(DATE_FORMAT, CultureInfo.InvariantCulture)
            ' A Single is stored as the number it prints as (123.45, not 123.449996948242), so that SQL text finds it.
            If TypeOf value Is Single Then Return CDbl(CDec(value))
            Return value
        End Function

        ''' <summary>The .NET type Jet gives a column: Long Int32, Single Single.</summary>
        Friend Function JetType(ByVal t As Type) As Type
            If t Is GetType(Long) Then Return GetType(Integer)
            ' Object: a column with no declared type whose first value is NULL, a crosstab cell of 記録 or ラップタイム.
            If t Is GetType(Double) OrElse t Is GetType(Object) Then Return GetType(Single)
            Return t
        End Function

        Friend Function JetValue(ByVal value As Object) As Object
            If TypeOf value Is Long Then Return CInt(value)
            If TypeOf value Is Double Then Return CSng(value)
            Return value
        End Function

    End Module

    ''' <summary>Jet's FIRST aggregate: the first value that is not NULL.</summary>
    <SqliteFunction(Name:="FIRST", Arguments:=1, FuncType:=FunctionType.Aggregate)>
    Friend Class JetFirst
        Inherits SqliteFunction

        Public Overrides Sub [Step](ByVal args() As Object, ByVal stepNumber As Integer, ByRef contextData As Object)
            If contextData Is Nothing AndAlso args(0) IsNot DBNull.Value Then contextData = args(0)
        End Sub

        Public Overrides Function Final(ByVal contextData As Object) As Object
            Return contextData
        End Function
    End Class

End Namespace
