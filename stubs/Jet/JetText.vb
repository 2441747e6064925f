' Stand-in for Jet's text driver (Extended Properties="text;HDR=Yes;FMT=Delimited"). The OleDb classes beside
' this file hand it dlgImport's SELECT * FROM [<name>.csv] with the folder as Data Source, and it fills the
' table from that CSV as the driver does: the first line names the columns, unless a schema.ini in the
' folder has a section for the file, whose ColN= lines name them; fields may be quoted; every value is
' text and an empty field is DBNull. The file is read as Shift_JIS, as Japanese Excel saves CSV, or as
' UTF-8 where it starts with that byte order mark.
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports Microsoft.VisualBasic.FileIO

Namespace Global.System.Data.OleDb

    Friend Module JetText

        Public Function Fill(ByVal strFolder As String, ByVal strSQL As String, ByVal tbl As DataTable) As Integer
            Dim strFile As String = strSQL.Substring(strSQL.IndexOf("[") + 1, strSQL.LastIndexOf("]") - strSQL.IndexOf("[") - 1)
            Using parser As New TextFieldParser(Path.Combine(strFolder, strFile), Encoding.GetEncoding("shift_jis"), True)
                parser.SetDelimiters(",")
                Dim names() As String = parser.ReadFields()

                Dim strIni As String = Path.Combine(strFolder, "schema.ini")
                If File.Exists(strIni) Then
                    Dim blnSection As Boolean = False
                    For Each strLine As String In File.ReadAllLines(strIni)
                        If strLine.StartsWith("[") Then blnSection = String.Equals(strLine.Trim, "[" & strFile & "]", StringComparison.OrdinalIgnoreCase)
                        ' ColN=<name> <type>
                        Dim m As Match = Regex.Match(strLine, "^Col(\d+)=(\S+)", RegexOptions.IgnoreCase)
                        If blnSection And m.Success Then names(CInt(m.Groups(1).Value) - 1) = m.Groups(2).Value
                    Next
                End If

                For Each strName As String In names
                    tbl.Columns.Add(strName, GetType(String))
                Next
                Dim intCount As Integer = 0
                Do Until parser.EndOfData
                    Dim fields() As String = parser.ReadFields()
                    Dim row As DataRow = tbl.NewRow
                    For i As Integer = 0 To Math.Min(fields.Length, names.Length) - 1
                        If fields(i) <> "" Then row(i) = fields(i)
                    Next
                    tbl.Rows.Add(row)
                    intCount += 1
                Loop
                Return intCount
            End Using
        End Function

    End Module

End Namespace
