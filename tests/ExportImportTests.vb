Imports System.Text
Imports NPOI.HSSF.UserModel

''' <summary>
''' File > エクスポート writes the grid to an .xls on the desktop, File > インポート reads a CSV into the
''' database. The tests answer the program's dialogs as a user does, from a timer on the window's thread:
''' OK to each message box, the CSV's path typed into the open-file dialog, インポート once the file is
''' read, OK (or エクスポート first) in the lists that dlgSelectObject shows.
''' </summary>
Public Class ExportImportTests
    Implements IDisposable

    Private ReadOnly frm As frmMain
    Private WithEvents tmrUser As New Timer With {.Interval = 100}
    Private ReadOnly answered As New HashSet(Of Form)
    Private ReadOnly captions As New List(Of String)
    Private ReadOnly lists As New List(Of DataTable)
    Private strCsvPath As String
    Private blnExportList As Boolean
    Private blnImportLocked As Boolean

    Public Sub New()
        ResetHome()
        Directory.CreateDirectory(OnDesktop(""))
        frm = OpenMainForm()
        tmrUser.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        frm.Close()
        frm.Dispose()
        tmrUser.Dispose()
    End Sub

    Private Sub tmrUser_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tmrUser.Tick
        For Each dlg As Form In Application.OpenForms.Cast(Of Form).ToList
            If answered.Contains(dlg) Then Continue For
            If dlg.GetType.Name = "MessageBoxForm" Then
                ' Mono's message box; the import shows some from its own thread.
                answered.Add(dlg)
                captions.Add(dlg.Text)
                dlg.BeginInvoke(New MethodInvoker(Sub() dlg.DialogResult = DialogResult.OK))
            ElseIf dlg.GetType.Name = "DialogForm" Then
                ' Mono's open-file dialog: its file name box is the one combo box that takes typing.
                answered.Add(dlg)
                dlg.Controls.OfType(Of ComboBox).Single(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = strCsvPath
                CType(dlg.AcceptButton, Button).PerformClick()
            ElseIf TypeOf dlg Is dlgImport AndAlso CType(dlg, dlgImport).dgvImport.DataSource IsNot Nothing AndAlso CType(dlg, dlgImport).btnImport.Enabled Then
                answered.Add(dlg)
                CType(dlg, dlgImport).btnImport.PerformClick()
                ' While the import runs, neither インポート (a second import) nor キャンセル can be clicked.
                blnImportLocked = Not CType(dlg, dlgImport).btnImport.Enabled AndAlso Not CType(dlg, dlgImport).btnCancel.Enabled
            ElseIf TypeOf dlg Is dlgSelectObject Then
                answered.Add(dlg)
                Dim dlgList As dlgSelectObject = CType(dlg, dlgSelectObject)
                lists.Add(CType(dlgList.dgvSelectObject.DataSource, DataTable))
                dlg.BeginInvoke(New MethodInvoker(Sub()
                                                      If blnExportList Then dlgList.btnExport.PerformClick()
                                                      dlgList.btnOK.PerformClick()
                                                  End Sub))
            End If
        Next
    End Sub

    ''' <summary>Writes the CSV and runs File > インポート on the view shown; True when it ends in インポート完了.</summary>
    Private Function Import(ByVal strCsv As String, ByVal enc As Encoding) As Boolean
        strCsvPath = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName(), "import.csv")
        Directory.CreateDirectory(Path.GetDirectoryName(strCsvPath))
        File.WriteAllText(strCsvPath, strCsv, enc)
        captions.Clear()
        lists.Clear()
        frm.tsmiImport.PerformClick()
        Return captions.Contains("インポート完了")
    End Function

    Private Sub ShowDatabaseTable(ByVal strTable As String)
        frm.tscbSelectView.SelectedIndex = 5
        frm.lbDatabaseTable.SelectedItem = strTable
    End Sub

    Private Shared Function OnDesktop(ByVal strFileName As String) As String
        Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Desktop), strFileName)
    End Function

    Private Function ReadSheet(ByVal strFileName As String) As List(Of String())
        Dim rows As New List(Of String())
        Using fs As New FileStream(OnDesktop(strFileName), FileMode.Open, FileAccess.Read)
            Dim sheet As NPOI.SS.UserModel.ISheet = New HSSFWorkbook(fs).GetSheet("Sheet1")
            For i As Integer = 0 To sheet.LastRowNum
                rows.Add(sheet.GetRow(i).Cells.Select(Function(c) c.StringCellValue).ToArray)
            Next
        End Using
        Return rows
    End Function

    Private Shared ReadOnly ShiftJis As Encoding = Encoding.GetEncoding("shift_jis")

    <Fact>
    Public Sub ImportFileNameCheck_AlphanumericOnly_NoNameRefused()
        Assert.True(IsAlphanumericChar("Meets2024"))
        Assert.False(IsAlphanumericChar(Nothing))
    End Sub

    <Fact>
    Public Sub ExportWritesTheGridAsShown()
        ShowDatabaseTable("競技")
        Dim strFileName As String = "データベース管理(競技)" & Now.ToString("yyMMdd") & ".xls"
        File.Delete(OnDesktop(strFileName))

        frm.tsmiExport.PerformClick()

        Dim cols As List(Of DataGridViewColumn) = frm.dgvDatabase.Columns.Cast(Of DataGridViewColumn).Where(Function(c) c.Visible).ToList
        Dim rows As List(Of String()) = ReadSheet(strFileName)
        Assert.Equal(cols.Select(Function(c) c.HeaderText).ToArray, rows(0))
        Assert.Equal(frm.dgvDatabase.Rows.Count + 1, rows.Count)
        For i As Integer = 0 To frm.dgvDatabase.Rows.Count - 1
            Dim row As DataGridViewRow = frm.dgvDatabase.Rows(i)
            Assert.Equal(cols.Select(Function(c) Convert.ToString(row.Cells(c.Index).FormattedValue)).ToArray, rows(i + 1))
        Next
        ' The 種目 column shows the name, not the ID behind it.
        Assert.Contains(CStr(GetValuefromSQL("SELECT 種目 FROM 種目マスタ WHERE 種目ID = 1")), rows.Select(Function(r) r(cols.FindIndex(Function(c) c.HeaderText = "種目"))))
    End Sub

    ''' <summary>データベース管理(大会) imports a meet; 大会別一覧 then imports an athlete with the record given into it.</summary>
    Private Sub ImportMeetAndAthlete(ByVal strRecord As String)
        ShowDatabaseTable("大会")
        Import("大会,日付,会場" & vbCrLf &
               "秋季記録会,2024/10/12," & GetValuefromSQL("SELECT 会場 FROM 会場マスタ WHERE 会場ID = 1") & vbCrLf, ShiftJis)
        frm.tscbSelectView.SelectedIndex = 2
        frm.lbRaceName.SelectedValue = CInt(GetValuefromSQL("SELECT 大会ID FROM 大会マスタ WHERE 大会 = '秋季記録会'"))
        ' UTF-8 with a byte order mark, as other programs save CSV.
        Import("氏名,ﾌﾘｶﾞﾅ,生年月日,性別," & GetValuefromSQL("SELECT 競技 FROM 競技DB WHERE 競技ID = 3") & vbCrLf &
               "佐藤 一郎,ｻﾄｳ ｲﾁﾛｳ,2000/01/02," & GetValuefromSQL("SELECT 性別 FROM 性別マスタ WHERE 性別ID = 1") & "," & strRecord & vbCrLf, New UTF8Encoding(True))
    End Sub

    <Fact>
    Public Sub DatabaseImportAddsMeets()
        ShowDatabaseTable("大会")

        Assert.True(Import("大会,日付,会場" & vbCrLf &
                           """春季記録会, 第1回"",2024/04/20," & GetValuefromSQL("SELECT 会場 FROM 会場マスタ WHERE 会場ID = 1") & vbCrLf, ShiftJis))
        Assert.True(blnImportLocked)

        Dim tbl As DataTable = GetTableFromSQL("SELECT * FROM 大会マスタ WHERE 大会 = '春季記録会, 第1回'")
        Assert.Equal(1, tbl.Rows.Count)
        Assert.Equal(New Date(2024, 4, 20), tbl.Rows(0)("日付"))
        Assert.Equal(1, tbl.Rows(0)("会場ID"))
        ' Each new meet holds the default events.
        Assert.Equal(Settings.Instance.RaceView.Length, Count("SELECT COUNT(*) FROM 開催競技DB WHERE 大会ID = " & tbl.Rows(0)("大会ID")))
    End Sub

    <Fact>
    Public Sub RaceImportAddsAthletesAndRecords()
        ImportMeetAndAthlete("2:05.30")

        Assert.Contains("インポート完了", captions)
        Dim tbl As DataTable = GetTableFromSQL("SELECT * FROM 記録情報 WHERE 氏名 = '佐藤 一郎'")
        Assert.Equal(1, tbl.Rows.Count)
        Assert.Equal("秋季記録会", tbl.Rows(0)("大会"))
        Assert.Equal(GetValuefromSQL("SELECT 競技 FROM 競技DB WHERE 競技ID = 3"), tbl.Rows(0)("競技"))
        Assert.Equal(205.3F, tbl.Rows(0)("記録"))
    End Sub

    <Fact>
    Public Sub IndivisualImportAddsRecords()
        ImportMeetAndAthlete("")
        frm.tscbSelectView.SelectedIndex = 1
        frm.lbIndivisualName.SelectedValue = CInt(GetValuefromSQL("SELECT 選手ID FROM 選手マスタ WHERE 氏名 = '佐藤 一郎'"))
        Dim strEvent1 As String = GetValuefromSQL("SELECT 競技 FROM 競技DB WHERE 競技ID = 1")
        Dim strEvent2 As String = GetValuefromSQL("SELECT 競技 FROM 競技DB WHERE 競技ID = 2")

        Assert.True(Import("大会,日付,会場," & strEvent1 & "," & strEvent2 & vbCrLf &
                           "春季記録会,2024/04/20,市営陸上競技場,12.34," & vbCrLf, ShiftJis))

        ' The new venue and meet are listed as registered by the import; the empty field gives no record.
        Assert.Equal(2, lists.Single.Rows.Count)
        Dim tbl As DataTable = GetTableFromSQL("SELECT * FROM 記録情報 WHERE 氏名 = '佐藤 一郎'")
        Assert.Equal(1, tbl.Rows.Count)
        Assert.Equal("春季記録会", tbl.Rows(0)("大会"))
        Assert.Equal(strEvent1, tbl.Rows(0)("競技"))
        Assert.Equal(12.34F, tbl.Rows(0)("記録"))
    End Sub

    <Fact>
    Public Sub UnknownEventIsReportedInTheColumnAsCounted()
        frm.tscbSelectView.SelectedIndex = 1

        Assert.False(Import("大会,日付,会場," & GetValuefromSQL("SELECT 競技 FROM 競技DB WHERE 競技ID = 1") & ",60m" & vbCrLf &
                            "春季記録会,2024/04/20,市営陸上競技場,12.34,7.10" & vbCrLf, ShiftJis))

        Assert.Equal({"5列目", "60mは競技として登録されていません。"}, lists.Single.Rows(0).ItemArray)
    End Sub

    <Fact>
    Public Sub WrongHeaderListsTheErrorsWhichExportToExcel()
        ShowDatabaseTable("会場")
        Dim strFileName As String = "インポートエラー" & Now.ToString("yyMMdd") & ".xls"
        File.Delete(OnDesktop(strFileName))
        blnExportList = True

        Assert.False(Import("会場名" & vbCrLf & "中央公園陸上競技場" & vbCrLf, ShiftJis))

        Assert.Equal({"1列目", "1列目は 会場 である必要があります。"}, lists.Single.Rows(0).ItemArray)
        Assert.Equal(0, Count("SELECT COUNT(*) FROM 会場マスタ WHERE 会場 = '中央公園陸上競技場'"))
        Dim rows As List(Of String()) = ReadSheet(strFileName)
        Assert.Equal({"エラー箇所", "エラー内容"}, rows(0))
        Assert.Equal({"1列目", "1列目は 会場 である必要があります。"}, rows(1))
    End Sub

End Class
