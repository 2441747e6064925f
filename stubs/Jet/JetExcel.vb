' Stand-in for Jet's Excel 8.0 driver (Extended Properties="Excel 8.0;HDR=YES;"). The OleDb classes beside
' this file hand it each statement that MainModule.FileExport sends on such a connection, with the Data
' Source path, and it writes a real .xls workbook there through NPOI: CREATE TABLE Sheet1 ([<header>] String,
' ...) makes the sheet with the column names as its first row, and each INSERT INTO Sheet1 (...) values
' (?, ...) adds one row of the parameter values under the last.
Imports System.IO
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel

Namespace Global.System.Data.OleDb

    Friend Module JetExcel

        Public Sub Execute(ByVal strPath As String, ByVal strSQL As String, ByVal values As List(Of Object))
            Dim book As HSSFWorkbook
            If File.Exists(strPath) Then
                Using fs As New FileStream(strPath, FileMode.Open, FileAccess.Read)
                    book = New HSSFWorkbook(fs)
                End Using
            Else
                book = New HSSFWorkbook
            End If

            ' The sheet's name is the third word of both statements.
            Dim strSheet As String = strSQL.Split(" "c)(2)
            If strSQL.StartsWith("CREATE TABLE", StringComparison.OrdinalIgnoreCase) Then
                ' Each field is "[<name>] <type>": the name, up to the last space and without its brackets, heads its column.
                Dim row As IRow = book.CreateSheet(strSheet).CreateRow(0)
                Dim fields() As String = strSQL.Substring(strSQL.IndexOf("(") + 1, strSQL.LastIndexOf(")") - strSQL.IndexOf("(") - 1).Split(","c)
                For i As Integer = 0 To fields.Length - 1
                    row.CreateCell(i).SetCellValue(fields(i).Trim.Substring(0, fields(i).Trim.LastIndexOf(" "c)).Trim("["c, "]"c))
                Next
            Else
                ' INSERT lists every column in the sheet's order, so the values fill the row from the left.
                Dim sheet As ISheet = book.GetSheet(strSheet)
                Dim row As IRow = sheet.CreateRow(sheet.LastRowNum + 1)
                For i As Integer = 0 To values.Count - 1
                    row.CreateCell(i).SetCellValue(Convert.ToString(values(i)))
                Next
            End If

            Using fs As New FileStream(strPath, FileMode.Create)
                book.Write(fs)
            End Using
        End Sub

    End Module

End Namespace
