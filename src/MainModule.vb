' Shared helpers for a desktop records program. They reconcile stored settings with the running
' software, open the help page, gzip the Access database file and unpack it again, and query that
' database through OleDb. Each database helper opens its own connection from the module-level
' Provider string, so Provider must hold a connection string before any of them runs. Typed time
' records go through GetDatabaseValue, which turns free input into a fixed "HHMMSS.FF" string, and
' CheckError then reads that string by character position. CreateBackup feeds ZipCompress, ZipOpen
' reverses that compression, and FileExport writes the visible grid columns to an Excel sheet.
Imports System.IO
Imports System.Data.OleDb
Imports System.IO.Compression
Imports System.ComponentModel
Imports System.Text.RegularExpressions

Module MainModule
    'TRACK設定
    Public strUserID As String = "0"
    Public strUserName As String = ""
    Public strUserPassword As String = ""

    ''' <summary>
    ''' The per-user documents folder joined with the product name; CreateBackup builds the same
    ''' path again instead of reading this field.
    ''' </summary>
    Public strPath As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), My.Application.Info.ProductName)
    Public strDataPath As String
    Public Const DBPASSWORD As String = "YOUR_DB_PASSWORD"

    ''' <summary>
    ''' Connection string used by GetTableFromName, GetTableFromSQL, both GetIDfromName overloads
    ''' and GetValuefromSQL.
    ''' </summary>
    Public Provider As String

    'ソフトウェアバージョンのチェック
    Public Sub CheckApplicationVersion()
        ' These capture the values Settings.Instance holds before the settings file is read, so
        ' they can be compared with what the file stored.
        Dim intID As Integer
        Dim intVer As Integer
        intID = Settings.Instance.SoftwareID
        intVer = Settings.Instance.MajorVersionNo

        Settings.LoadFromBinaryFile()

        ' On an ID mismatch, a KeyCheck("U") pass resets the file only when the major version also
        ' differs, and a failed check always resets it; on a match the loaded settings stay as
        ' read.
        If intID <> Settings.Instance.SoftwareID Then
            '旧ソフトウェアIDの場合
            If KeyModule.KeyCheck("U") Then
                '能力者の場合
                If intVer <> Settings.Instance.MajorVersionNo Then
                    'バージョンアップ時にファイルを削除する
                    File.Delete(Settings.GetSettingPath)
                    ' A fresh Settings object replaces the loaded one and is written back, so the
                    ' next load reads the reset values.
                    Settings.Instance = New Settings
                    Settings.SaveToBinaryFile()
                End If
            Else
                '一般の場合
                File.Delete(Settings.GetSettingPath)
                Settings.Instance = New Settings
                Settings.SaveToBinaryFile()
            End If
        Else
            '現ソフトウェアIDの場合
        End If
    End Sub

    Public Sub LoadHelp()
        Try
            ' The address is base URL + software string + "/Help" + major version + "/Help.html",
            ' so version 3 gives ".../Help3/Help.html"; both catch branches just show the
            ' exception message.
            Process.Start(Settings.Instance.URL & Settings.Instance.SoftwareString & "/Help" & Settings.Instance.MajorVersionNo.ToString & "/Help.html")
        Catch ex As Win32Exception When ex.ErrorCode = &H80004005
            MessageBox.Show(ex.Message)
        Catch ex As Win32Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Public Sub ZipCompress(ByVal strFilePath As String, ByVal strZipPath As String)
        ' Using closes the streams also when the copy fails, so no file is left open.
        Using zipFs As New FileStream(strZipPath, FileMode.Create), zipCs As GZipStream = New GZipStream(zipFs, CompressionMode.Compress), srcFs As FileStream = New FileStream(strFilePath, FileMode.Open, FileAccess.Read)

            Dim size As Integer
            ' VB array bounds are inclusive, so this holds 1025 bytes, and Read is asked for
            ' buffer.Length bytes each pass.
            Dim buffer(1024) As Byte

            Do
                size = srcFs.Read(buffer, 0, buffer.Length)
                ' Read returns 0 only at the end of the source, which ends the copy.
                If size = 0 Then
                    Exit Do
                Else
                    zipCs.Write(buffer, 0, size)
                End If
            Loop

            srcFs.Close()
            ' Closing the GZipStream writes the last compressed block and the gzip footer into
            ' zipFs; without it the archive would be cut short.
            zipCs.Close()
        End Using
    End Sub


    ''' <summary>
    ''' Decompresses a gzip file made by ZipCompress and writes the result to strFilePath,
    ''' overwriting any file there.
    ''' </summary>
    Public Sub ZipOpen(ByVal strZipPath As String, ByVal strFilePath As String)
        ' The archive is read whole into a file beside the target first: one that is no backup leaves the target as it was.
        Using zipFs As FileStream = New FileStream(strZipPath, FileMode.Open, FileAccess.Read), zipCs As GZipStream = New GZipStream(zipFs, CompressionMode.Decompress), dstFs As New FileStream(strFilePath & ".tmp", FileMode.Create, FileAccess.Write)
            Dim size As Integer
            Dim buffer(1024) As Byte

            Do
                size = zipCs.Read(buffer, 0, buffer.Length)

                If size = 0 Then
                    Exit Do
                Else
                    dstFs.Write(buffer, 0, size)
                End If
            Loop
            ' Both streams are closed before File.Copy runs, so the temporary file is complete and
            ' no longer locked.
            dstFs.Close()
            zipCs.Close()
        End Using
        File.Copy(strFilePath & ".tmp", strFilePath, True)
        File.Delete(strFilePath & ".tmp")
    End Sub


    '機能：            指定された文字列がすべて半角英数字であるかを調べる
    '   引数：Value       半角英数字かを調べる文字列。nullの可能性あり
    '   戻り値：すべて半角英数字の場合はTrue、それ以外の時はFalse。
    '             Valueにnullが指定された時も、Falseが返される
    Public Function IsAlphanumericChar(ByVal Value As String) As Boolean
        ' The "+" needs at least one character, so an empty string also returns False.
        If Value Is Nothing Then Return False
        '半角英数字かを調べる
        Return System.Text.RegularExpressions.Regex.IsMatch( _
            Value, "^[a-zA-Z0-9]+$")
    End Function


    '文字列が整数型に変換可能であるかを返す
    '注　文字列が null の場合エラーが発生します。
    Public Function IsInteger(ByVal strValue As String) As Boolean
        Dim intCnt As Integer
        ' VB string equality treats Nothing as equal to "", so a null argument returns False here.
        ' Each character must then be a digit 0-9, so "-5" or "1.0" return False, while digit
        ' strings of any length return True.
        If strValue = "" Then Return False
        For intCnt = 0 To strValue.Length - 1
            If Not System.Text.RegularExpressions.Regex.IsMatch(strValue.Substring(intCnt, 1), "[0-9]") Then
                Return False
            End If
        Next
        Return True
    End Function


    Public Function GetIdentity(ByVal Cn As OleDbConnection) As Integer
        Dim Cmd As New OleDbCommand("SELECT @@IDENTITY", Cn)
        Return CInt(Cmd.ExecuteScalar)
    End Function

    'テーブル名からテーブルを選択する
    Public Function GetTableFromName(ByVal strTableName As String) As DataTable
        ' Fill opens and closes the connection itself. The name goes into the statement text
        ' exactly as given, so it must already be valid table-name syntax.
        Using Cn As New OleDbConnection(Provider), Cmd As OleDbCommand = Cn.CreateCommand, Da As New OleDbDataAdapter(Cmd)
            Dim Tbl As New DataTable

            Cmd.CommandText = "SELECT * FROM " & strTableName
            Da.Fill(Tbl)

            Return Tbl
        End Using
    End Function

    'SQL文からテーブルを作成する
    Public Function GetTableFromSQL(ByVal strSQL As String) As DataTable
        Using Cn As New OleDbConnection(Provider), Cmd As OleDbCommand = Cn.CreateCommand, Da As New OleDbDataAdapter(Cmd)
            Dim Tbl As New DataTable

            Cmd.CommandText = strSQL
            Da.Fill(Tbl)

            Return Tbl
        End Using
    End Function

    'レコードから情報を引き当てる
    Public Function GetIDfromName(ByVal strMaster As String, ByVal strField As String(), ByVal Row As DataRow) As String
        Dim s As String

        'nullチェック
        For Each s In strField
            If Row.Item(s) Is DBNull.Value Then Return ""
        Next

        Using Cn As New OleDbConnection(Provider), Cmd As OleDbCommand = Cn.CreateCommand
            Cn.Open()

            Cmd.CommandText = "SELECT " & strMaster.Replace("マスタ", "ID").Replace("DB", "ID") & " FROM " & strMaster & " WHERE "

            For Each s In strField
                ' Index 0 gets no " AND ", so each later condition is joined to the one before it.
                If Array.IndexOf(strField, s) <> 0 Then Cmd.CommandText &= " AND "
                Cmd.CommandText &= s & " = ?"
                ' OleDb binds "?" placeholders by position, so parameters are added in the same
                ' order as the conditions.
                Cmd.Parameters.AddWithValue(s, Row.Item(s))
            Next

            ' ExecuteScalar returns Nothing when no row matches, and Convert.ToString turns that,
            ' or a DBNull, into "".
            GetIDfromName = Convert.ToString(Cmd.ExecuteScalar)

            Cn.Close()
        End Using

    End Function

    '入力値から情報を引き当てる
    Public Function GetIDfromName(ByVal strMaster As String, ByVal strField As String(), ByVal strValue As String(), ByVal typValue As Type()) As String
        Dim s As String
        Dim i As Integer

        'nullチェック
        For Each s In strValue
            ' An empty or Nothing value anywhere returns "" before any connection is opened.
            If s = "" Then Return ""
        Next

        Using Cn As New OleDbConnection(Provider), Cmd As OleDbCommand = Cn.CreateCommand
            Cn.Open()

            Cmd.CommandText = "SELECT " & strMaster.Replace("マスタ", "ID").Replace("DB", "ID") & " FROM " & strMaster & " WHERE "

            For i = 0 To strField.Length - 1
                If Not i = 0 Then Cmd.CommandText &= " AND "

                Cmd.CommandText &= strField(i) & " = ?"
                Dim param As Object = strValue(i)
                ' A Nothing type keeps the string as given; otherwise, for example, "12" with
                ' GetType(Integer) is bound as the number 12, and text that does not convert
                ' throws.
                If typValue(i) IsNot Nothing Then param = Convert.ChangeType(strValue(i), typValue(i))
                Cmd.Parameters.AddWithValue(strField(i), param)
            Next

            GetIDfromName = Convert.ToString(Cmd.ExecuteScalar)

            Cn.Close()
        End Using

    End Function

    'クエリーの実行
    Public Function GetValuefromSQL(ByVal strSQL As String) As Object
        Using Cn As New OleDbConnection(Provider), Cmd As OleDbCommand = Cn.CreateCommand
            Cn.Open()
            Cmd.CommandText = strSQL
            ' The raw scalar is returned: Nothing when the query yields no rows, DBNull when the
            ' first cell is null.
            GetValuefromSQL = Cmd.ExecuteScalar
            Cn.Close()
        End Using
    End Function

    'データベース登録用の値を返す
    '注　値が null の場合エラーが発生します。
    Public Function GetDatabaseValue(ByVal value As Object, ByVal strColumnName As String, ByVal RecordFlag As Boolean) As Object
        Dim strHours As String = "00"
        Dim strMinutes As String = "00"
        Dim strSeconds As String = "00"
        Dim strMilliSeconds As String = "00"
        Dim strValues() As String
        If RecordFlag = True Then
            '記録時の処理
            If value Is DBNull.Value OrElse value.ToString = "" Then Return value

            Dim strRecord As String
            ' StrConv Narrow turns full-width characters into half-width ones, so "１：２３" is parsed
            ' the same as "1:23".
            strRecord = StrConv(Convert.ToString(value).Trim, VbStrConv.Narrow)

            ' Any non-digit character, such as a ":" or ".", takes the separator path; input made
            ' only of digits is split by its length.
            If Not IsInteger(strRecord) Then
                '記録が数字でないとき
                strValues = strRecord.Split("."c)

                If strValues.Length = 1 Then
                    '小数点がないとき

                ElseIf strValues.Length = 2 Then
                    '小数点がひとつの時
                    strMilliSeconds = RecordPlaceAdjust(strValues(1), 2, True)
                Else
                    '小数点がふたつ以上のとき
                    strMilliSeconds = "XX"
                End If

                strValues = strValues(0).Split(":"c)

                If strValues.Length = 1 Then
                    '区切りがないとき
                    If strValues(0).Length > 4 Then
                        ' Without ":" the last two digits are seconds, the two before are minutes
                        ' and the rest are hours: "12345.6" gives "012345.60".
                        strSeconds = RecordPlaceAdjust(strValues(0).Substring(strValues(0).Length - 2, 2), 2, False)
                        strMinutes = RecordPlaceAdjust(strValues(0).Substring(strValues(0).Length - 4, 2), 2, False)
                        strHours = RecordPlaceAdjust(strValues(0).Substring(0, strValues(0).Length - 4), 2, False)

                    ElseIf strValues(0).Length > 2 Then
                        strSeconds = RecordPlaceAdjust(strValues(0).Substring(strValues(0).Length - 2, 2), 2, False)
                        strMinutes = RecordPlaceAdjust(strValues(0).Substring(0, strValues(0).Length - 2), 2, False)

                    Else
                        strSeconds = RecordPlaceAdjust(strValues(0), 2, False)
                    End If
                ElseIf strValues.Length = 2 Then
                    '区切りがひとつの時
                    strMinutes = RecordPlaceAdjust(strValues(0), 2, False)
                    strSeconds = RecordPlaceAdjust(strValues(1), 2, False)

                ElseIf strValues.Length = 3 Then
                    '区切りが二つの時
                    strHours = RecordPlaceAdjust(strValues(0), 2, False)
                    strMinutes = RecordPlaceAdjust(strValues(1), 2, False)
                    strSeconds = RecordPlaceAdjust(strValues(2), 2, False)
                Else
                    '区切りがみっつ以上のとき
                    strSeconds = "XX"
                End If
            Else
                '記録が数字のとき
                If strRecord.Length <= 2 Then
                    'ミリ秒まで入っていないとき
                    strSeconds = RecordPlaceAdjust(strRecord, 2, False)
                ElseIf strRecord.Length = 3 Then
                    '秒と分が繋がっている時 (首位1桁)
                    strMinutes = RecordPlaceAdjust(strRecord.Substring(0, 1), 2, False)
                    ' Three digits mean one minute digit plus seconds: "123" gives "000123.00".
                    strSeconds = strRecord.Substring(1, 2)

                ElseIf strRecord.Length = 4 Then
                    '秒とミリ秒が繋がっているとき
                    strSeconds = strRecord.Substring(0, 2)
                    strMilliSeconds = RecordPlaceAdjust(strRecord.Substring(2, 2), 2, True)

                ElseIf strRecord.Length <= 6 Then
                    '分と秒とミリ秒が繋がっているとき
                    strMinutes = RecordPlaceAdjust(strRecord.Substring(0, strRecord.Length - 4), 2, False)
                    strSeconds = strRecord.Substring(strRecord.Length - 4, 2)
                    strMilliSeconds = strRecord.Substring(strRecord.Length - 2, 2)
                Else
                    '時と分と秒とミリ秒が繋がっているとき
                    strHours = RecordPlaceAdjust(strRecord.Substring(0, strRecord.Length - 6), 2, False)
                    strMinutes = strRecord.Substring(strRecord.Length - 6, 2)
                    strSeconds = strRecord.Substring(strRecord.Length - 4, 2)
                    strMilliSeconds = strRecord.Substring(strRecord.Length - 2, 2)
                End If
            End If
            ' Every piece is exactly two characters, including the "XX" markers, so the result is
            ' always nine characters with the dot at index 6, the layout CheckError reads.
            strRecord = strHours & strMinutes & strSeconds & "." & strMilliSeconds

            Return strRecord
        Else
            '記録以外の処理
            If Not value.GetType Is GetType(String) Then Return value
            If value Is DBNull.Value OrElse value = "" Then Return value

            Dim strValue As String = Convert.ToString(value).Trim

            ' Only these five columns are narrowed, so "１００" in the distance column becomes "100".
            If strColumnName = "ﾌﾘｶﾞﾅ" Or strColumnName = "生年月日" Or strColumnName = "日付" Or strColumnName = "距離" Or strColumnName = "風速" Then strValue = StrConv(strValue, VbStrConv.Narrow)

            Return strValue
        End If

    End Function

    'エラーチェック
    Public Function CheckError(ByVal strColumnName As String, ByVal strValue As String, ByVal RecordFlag As Boolean) As String
        If strValue = "" Then
            Select Case strColumnName
                Case "グループ", "氏名", "ﾌﾘｶﾞﾅ", "生年月日", "会場", "大会", "日付", "種目", "距離", "競技", "レース", "性別"
                    Return strColumnName & " は必須入力項目です。"
            End Select
        ElseIf RecordFlag = True Then
            '記録のチェック
            Dim strHours As String = strValue.Substring(0, 2)
            Dim strMinutes As String = strValue.Substring(2, 2)
            Dim strSeconds As String = strValue.Substring(4, 2)
            Dim strMilliSeconds As String = strValue.Substring(7, 2)

            If Not (IsInteger(strHours) And IsInteger(strMinutes) And IsInteger(strSeconds) And IsInteger(strMilliSeconds)) Then
                Return "入力された値は記録として読み取れません。"
            End If

            ' Minutes and seconds must be below 60; hours are limited only by their two digits.
            If Convert.ToInt32(strMinutes) >= 60 Or Convert.ToInt32(strSeconds) >= 60 Then
                Return "入力された値は記録として読み取れません。"
            End If
        Else
            '記録ではないとき
            Select Case strColumnName
                Case "グループ", "氏名", "ﾌﾘｶﾞﾅ", "会場", "大会", "種目", "競技", "レース"
                    '半角255文字以内の場合
                    If strValue.Length > 255 Then Return strColumnName & " は255文字以内で入力してください。"
            End Select

            ' This check applies to every non-record column, after the length check.
            If strValue.Contains("'") Then
                Return "半角シングルクォーテーション（'）は入力できません。"
            End If

            Select Case strColumnName
                Case "競技"
                    ' The 競技 value may not equal any of these column names.
                    Select Case strValue
                        Case "大会ID", "会場ID", "選手ID", "性別ID", "グループID", "登録者ID", "レースID", "距離ID", "種目ID", "競技ID", "大会", "会場", "競技", "風速", "氏名", "ﾌﾘｶﾞﾅ", "グループ", "レース", "種目", "登録者", "性別", "距離", "日付", "生年月日", "チェック", "登録日時", "記録ID", "年齢", "クラス", "基準", "基準2"
                            Return strColumnName & " に " & strValue & " は入力できません。"
                    End Select
                Case "ﾌﾘｶﾞﾅ"
                    ' Shift_JIS encodes half-width characters in one byte and full-width ones in
                    ' two, so "ﾀﾛｳ" (3 chars, 3 bytes) passes while "タロウ" (6 bytes) fails.
                    If strValue.Length <> System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(strValue) Then
                        Return strColumnName & " は半角で入力してください。"
                    End If
                Case "距離", "風速"
                    Dim s As Single
                    ' Invariant culture with NumberStyles.Any accepts forms like "1,000" or
                    ' "+1.5", whatever the machine's regional settings.
                    If Not Single.TryParse(strValue, System.Globalization.NumberStyles.Any, System.Globalization.NumberFormatInfo.InvariantInfo, s) Then
                        Return strColumnName & " は数値で入力してください。"
                    End If
                Case "生年月日", "日付"
                    ' IsDate parses with the current culture, so the accepted forms follow the
                    ' machine's date settings.
                    If Not IsDate(strValue) Then
                        Return strColumnName & " は日付形式(yyyy/mm/dd)で入力してください。"
                    End If
            End Select
        End If

        Return "" 'エラーではない時
    End Function

    '記録の桁合わせ
    Public Function RecordPlaceAdjust(ByVal strRecord As String, ByVal intPlaceCount As Integer, ByVal MilliSecondFlag As Boolean) As Object
        If Not strRecord.Length < intPlaceCount Then
            If MilliSecondFlag = True Then
                Return strRecord.Substring(0, intPlaceCount)
            Else
                ' The start index uses a fixed 2, which agrees with intPlaceCount only when it is
                ' 2, as in every call in this module.
                Return strRecord.Substring(strRecord.Length - 2, intPlaceCount)
            End If
        Else
            If MilliSecondFlag = True Then
                Return strRecord.PadRight(intPlaceCount, "0"c)
            Else
                Return strRecord.PadLeft(intPlaceCount, "0"c)
            End If
        End If
    End Function


    'データベース用の書式を取得
    Public Function GetDataString(ByVal value As Object, ByVal typ As Type) As String
        ' Builds a literal for SQL text: empty or Nothing gives NULL; strings are quoted with
        ' inner quotes doubled, so O'Neil becomes 'O''Neil'; DateTime values are wrapped in Jet's
        ' # delimiters; any other type is returned as its plain text.
        Dim strValue As String = Convert.ToString(value)
        If strValue = "" Then
            strValue = "NULL"
        ElseIf typ Is GetType(String) Then
            strValue = "'" & strValue.Replace("'", "''") & "'"
        ElseIf typ Is GetType(DateTime) Then
            strValue = "#" & value & "#"
        End If

        Return strValue
    End Function

    'Excelへのエクスポート
    Public Function FileExport(ByVal dgv As DataGridView, ByVal strFileName As String) As Boolean
        If MessageBox.Show("Excelファイル " & strFileName & " をデスクトップ上に作成します。", "エクスポート", MessageBoxButtons.OKCancel, MessageBoxIcon.Information) = Windows.Forms.DialogResult.Cancel Then Exit Function

        '同名のファイルが存在する場合にファイル削除
        Dim strFilePath As String = Environment.GetFolderPath(Environment.SpecialFolder.Desktop) & "\" & strFileName
        If File.Exists(strFilePath) = True Then
            If MessageBox.Show(strFileName & " は既に存在します。上書きしますか？", "上書確認", MessageBoxButtons.OKCancel, MessageBoxIcon.Information) = Windows.Forms.DialogResult.Cancel Then Exit Function
            Try
                File.Delete(strFilePath)
            Catch ex As Exception
                ' Inside this Catch, Err.Description holds the caught exception's message.
                MessageBox.Show(Err.Description, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Function
            End Try
        End If

        'Excelファイルを作成する
        Using Cn As New OleDbConnection, Cmd As New OleDbCommand
            ' With Jet's "Excel 8.0" properties, opening a path that does not exist creates a new
            ' workbook, and HDR=YES makes the first sheet row the column headers.
            Cn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & strFilePath & "; Extended Properties=""Excel 8.0;HDR=YES;"""
            Cn.Open()
            Cmd.Connection = Cn

            'フィールドの作成
            Dim strFields As String = ""
            Dim col As DataGridViewColumn
            For Each col In dgv.Columns
                If Not col.Visible Then Continue For
                If Not strFields = "" Then strFields &= ", "
                ' Every visible column becomes a String field named by its bracketed header text.
                strFields &= "[" & col.HeaderText & "] String"
            Next
            Cmd.CommandText = "CREATE TABLE Sheet1 (" & strFields & ")"
            Cmd.ExecuteNonQuery()

            ' The same bracketed header list, with the type words removed, names the INSERT columns.
            strFields = strFields.Replace(" String", "")
            Dim row As DataGridViewRow
            For Each row In dgv.Rows
                '中のデータ
                Dim strValues As String = ""
                ' Parameters from the previous row are cleared so each INSERT binds only this
                ' row's values.
                Cmd.Parameters.Clear()
                For Each col In dgv.Columns
                    If Not col.Visible Then Continue For
                    If Not strValues = "" Then strValues &= ", "
                    strValues &= "?"
                    ' FormattedValue exports the text the grid shows. Both column loops skip the
                    ' same hidden columns in the same order, so the positional "?" values line up
                    ' with the header list.
                    Cmd.Parameters.AddWithValue("@p" & col.Index, Convert.ToString(row.Cells(col.Index).FormattedValue))
                Next
                Cmd.CommandText = "INSERT INTO Sheet1 (" & strFields & ") values (" & strValues & ")"
                Cmd.ExecuteNonQuery()
            Next

            Cn.Close()
        End Using

        Return True
    End Function

    'TRACKバックアップ用
    Public Sub CreateBackup()
        Dim strTime As String
        Dim strBasePath As String

        'バックアップファイル名の設定
        strTime = Now.ToString("yyyyMMddHHmmss")
        strBasePath = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), My.Application.Info.ProductName)

        'データベースファイルのコピー
        ZipCompress(Path.Combine(strBasePath, "Data.mdb"), Path.Combine(Path.Combine(strBasePath, "Backup"), strTime & ".dat"))

    End Sub

    '年齢計算
    Public Function GetAge(ByVal start As Date, ByVal last As Date) As Integer
        ' Month*100+day compares birthdays within the year: a start of 3/15 gives 315 and a last
        ' date of 3/14 gives 314, so that year is not yet complete.
        If (start.Month * 100 + start.Day) <= (last.Month * 100 + last.Day) Then

            ' DateDiff with a Year interval counts only the difference of the year numbers, which
            ' is why the month-day test above subtracts one before the birthday.
            Return DateDiff(DateInterval.Year, start, last)
        Else
            Return DateDiff(DateInterval.Year, start, last) - 1
        End If
    End Function
End Module
