''' <summary>
''' The views through the handlers that frmMain's parts join to their controls: データベース管理, 選手別一覧 (records
''' and laps), 大会別一覧, グラフ and リストア, driven as the user drives them.
''' </summary>
Public Class HandlerTests
    Implements IDisposable

    Private ReadOnly frm As frmMain
    ''' <summary>Answers the windows that open over the form; their captions, in turn, are in its Windows.</summary>
    Private ReadOnly answers As ModalAnswers
    Private ReadOnly intYamada, intSato, intMeetA, intMeetB As Integer

    ''' <summary>
    ''' A first start, then two athletes and two meets of the last months as the program adds them (their default
    ''' events in 表示競技DB and 開催競技DB), with 100m records: 山田 12.34 at meet A and 12.10 at meet B, 佐藤 12.80 at A;
    ''' 山田 ran the 800m in 2:05.00 at A.
    ''' </summary>
    Public Sub New()
        ResetHome()
        frm = OpenMainForm()
        answers = New ModalAnswers With {.FileName = ""}
        intYamada = Insert("INSERT INTO 選手マスタ (氏名, ﾌﾘｶﾞﾅ, 生年月日, 性別ID, グループID, 登録日時, 登録者ID) VALUES (?, ?, ?, 1, 1, ?, 0)", "山田太郎", "ﾔﾏﾀﾞﾀﾛｳ", #4/1/2000#, Now)
        intSato = Insert("INSERT INTO 選手マスタ (氏名, ﾌﾘｶﾞﾅ, 生年月日, 性別ID, グループID, 登録日時, 登録者ID) VALUES (?, ?, ?, 1, 1, ?, 0)", "佐藤次郎", "ｻﾄｳｼﾞﾛｳ", #6/1/2001#, Now)
        intMeetA = Insert("INSERT INTO 大会マスタ (大会, 日付, 会場ID, 登録日時, 登録者ID) VALUES (?, ?, 1, ?, 0)", "春季記録会", Today.AddMonths(-2), Now)
        intMeetB = Insert("INSERT INTO 大会マスタ (大会, 日付, 会場ID, 登録日時, 登録者ID) VALUES (?, ?, 1, ?, 0)", "秋季記録会", Today.AddMonths(-1), Now)
        For Each intEvent As Integer In Settings.Instance.IndivisualView
            Insert("INSERT INTO 表示競技DB (選手ID, 競技ID, 登録日時, 登録者ID) VALUES (?, ?, ?, 0)", intYamada, intEvent, Now)
            Insert("INSERT INTO 表示競技DB (選手ID, 競技ID, 登録日時, 登録者ID) VALUES (?, ?, ?, 0)", intSato, intEvent, Now)
            Insert("INSERT INTO 開催競技DB (大会ID, 競技ID, 登録日時, 登録者ID) VALUES (?, ?, ?, 0)", intMeetA, intEvent, Now)
            Insert("INSERT INTO 開催競技DB (大会ID, 競技ID, 登録日時, 登録者ID) VALUES (?, ?, ?, 0)", intMeetB, intEvent, Now)
        Next
        AddRecord(intYamada, intMeetA, 1, 12.34F)
        AddRecord(intYamada, intMeetB, 1, 12.1F)
        AddRecord(intSato, intMeetA, 1, 12.8F)
        AddRecord(intYamada, intMeetA, 4, 205.0F)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        answers.Dispose()
        frm.Dispose()
    End Sub

    ''' <summary>Runs an INSERT on the program's database with values bound to its ? marks; gives the new ID.</summary>
    Private Shared Function Insert(ByVal strSQL As String, ByVal ParamArray values() As Object) As Integer
        Using Cn As IDisposable = OpenConnection()
            Execute(Cn, strSQL, values)
            Return GetIdentity(Cn)
        End Using
    End Function

    Private Shared Sub AddRecord(ByVal intAthlete As Integer, ByVal intMeet As Integer, ByVal intEvent As Integer, ByVal sngRecord As Single)
        Insert("INSERT INTO 記録DB (選手ID, 大会ID, 競技ID, 記録, 登録日時, 登録者ID) VALUES (?, ?, ?, ?, ?, 0)", intAthlete, intMeet, intEvent, sngRecord, Now)
    End Sub

    Private Function RecordOf(ByVal intAthlete As Integer, ByVal intMeet As Integer, ByVal intEvent As Integer) As Object
        Return GetValuefromSQL("SELECT 記録 FROM 記録DB WHERE 選手ID = " & intAthlete & " AND 大会ID = " & intMeet & " AND 競技ID = " & intEvent)
    End Function

    <Fact>
    Public Sub DatabaseView_ShowsTheChosenTableAndItsEventChecks()
        frm.tscbSelectView.SelectedIndex = 5
        Assert.Equal("グループ", frm.lbDatabaseTable.Text)

        frm.lbDatabaseTable.SelectedIndex = frm.lbDatabaseTable.Items.IndexOf("選手")
        Dim dt As DataTable = frm.dgvDatabase.DataSource
        Assert.Equal({"山田太郎", "佐藤次郎"}, dt.Rows.Cast(Of DataRow).Select(Function(dr) CStr(dr("氏名"))))
        ' The athlete's events, checked in the list beside.
        Assert.False(frm.scDatabase.Panel2Collapsed)
        Dim dtEvents As DataTable = frm.dgvDatabaseView.DataSource
        Assert.Equal(22, dtEvents.Rows.Count)
        Assert.Equal(18, dtEvents.Rows.Cast(Of DataRow).Count(Function(dr) CBool(dr("チェック"))))

        frm.lbDatabaseTable.SelectedIndex = frm.lbDatabaseTable.Items.IndexOf("会場")
        Assert.Equal("陸上競技場", CStr(DirectCast(frm.dgvDatabase.DataSource, DataTable).Rows(0)("会場")))
        Assert.True(frm.scDatabase.Panel2Collapsed)
    End Sub

    <Fact>
    Public Sub DatabaseView_EventUncheckedForAnAthleteIsSavedWhenTheRowIsLeft()
        frm.tscbSelectView.SelectedIndex = 5
        frm.lbDatabaseTable.SelectedIndex = frm.lbDatabaseTable.Items.IndexOf("選手")
        Dim dgv As DataGridViewEX = frm.dgvDatabaseView

        ' Row 0 is the first event, 100m; the check box is clicked, then the next event is chosen.
        dgv.Focus()
        dgv.CurrentCell = dgv.Rows(0).Cells("チェック")
        dgv.BeginEdit(True)
        DirectCast(dgv.CurrentCell, IDataGridViewEditingCell).EditingCellFormattedValue = False
        dgv.NotifyCurrentCellDirty(True)
        dgv.CurrentCell = dgv.Rows(1).Cells("チェック")

        Assert.Equal(0, Count("SELECT COUNT(*) FROM 表示競技DB WHERE 選手ID = " & intYamada & " AND 競技ID = 1"))
        Assert.Equal(17, Count("SELECT COUNT(*) FROM 表示競技DB WHERE 選手ID = " & intYamada))

        ' Ticked again and left, then entered and left once more unchanged: its link row is there once.
        dgv.CurrentCell = dgv.Rows(0).Cells("チェック")
        dgv.BeginEdit(True)
        DirectCast(dgv.CurrentCell, IDataGridViewEditingCell).EditingCellFormattedValue = True
        dgv.NotifyCurrentCellDirty(True)
        For Each intRow As Integer In {1, 0, 1}
            dgv.CurrentCell = dgv.Rows(intRow).Cells("チェック")
        Next
        Assert.Equal(1, Count("SELECT COUNT(*) FROM 表示競技DB WHERE 選手ID = " & intYamada & " AND 競技ID = 1"))
        Assert.Empty(answers.Windows)
    End Sub

    <Fact>
    Public Sub DatabaseView_AthleteWithAnEmptyColumnRenamedIsSaved()
        ' A third athlete with no ﾌﾘｶﾞﾅ: his name changed in the grid, then the first row entered.
        Dim intSuzuki As Integer = Insert("INSERT INTO 選手マスタ (氏名, 生年月日, 性別ID, グループID, 登録日時, 登録者ID) VALUES (?, ?, 1, 1, ?, 0)", "鈴木三郎", #1/1/2002#, Now)
        frm.tscbSelectView.SelectedIndex = 5
        frm.lbDatabaseTable.SelectedIndex = frm.lbDatabaseTable.Items.IndexOf("選手")
        TypeInto(frm.dgvDatabase, 2, "氏名", "鈴木三郎丸")
        frm.dgvDatabase.CurrentCell = frm.dgvDatabase.Rows(0).Cells("氏名")
        Assert.Equal("鈴木三郎丸", GetValuefromSQL("SELECT 氏名 FROM 選手マスタ WHERE 選手ID = " & intSuzuki))
    End Sub

    ''' <summary>選手別一覧 showing 山田's meets.</summary>
    Private Function OpenIndivisualView() As DataGridViewEX
        frm.tscbSelectView.SelectedIndex = 1
        frm.lbIndivisualName.SelectedValue = intYamada
        Return frm.dgvIndivisual
    End Function

    <Fact>
    Public Sub IndivisualView_RecordEditedIsSavedWhenItsRowOrTheGridIsLeft()
        Dim dgv As DataGridViewEX = OpenIndivisualView()
        Assert.Equal(2, DirectCast(dgv.DataSource, DataTable).Rows.Count)

        ' Meet A's 100m, typed as the digits 1150 (11.50), then the new row below is entered.
        TypeInto(dgv, 0, "1", "1150")
        dgv.CurrentCell = dgv.Rows(dgv.NewRowIndex).Cells("1")
        Assert.Equal(11.5F, RecordOf(intYamada, intMeetA, 1))

        ' Meet B's 100m cleared, then the athlete list clicked.
        TypeInto(dgv, 1, "1", "")
        frm.lbIndivisualName.Focus()
        Assert.Null(RecordOf(intYamada, intMeetB, 1))
        Assert.Empty(answers.Windows)
    End Sub

    <Fact>
    Public Sub IndivisualLap_LapEnteredForARecordIsSaved()
        Dim dgv As DataGridViewEX = OpenIndivisualView()
        ' Meet A's 100m, then its 800m: the 800m's laps show below, 400 and 800, none yet.
        dgv.CurrentCell = dgv.Rows(0).Cells("1")
        dgv.CurrentCell = dgv.Rows(0).Cells("4")
        Dim lap As DataGridViewEX = frm.dgvIndivisualLap
        Assert.True(lap.Columns.Contains("400") AndAlso lap.Columns.Contains("800"))

        ' A new lap row: the race, then the 400 split 58.50; the 800 is the record, filled in for the new row.
        TypeInto(lap, lap.NewRowIndex, "レース", "決勝")
        lap.EndEdit()
        Dim row As DataGridViewRow = lap.Rows.Cast(Of DataGridViewRow).First(Function(r) Convert.ToString(r.Cells("レース").FormattedValue) = "決勝")
        TypeInto(lap, row.Index, "400", "5850")
        lap.CurrentCell = lap.Rows(lap.NewRowIndex).Cells("レース")

        Dim dtLaps As DataTable = GetTableFromSQL("SELECT 距離, ラップタイム, レースID FROM ラップタイムDB ORDER BY 距離")
        Assert.Equal({"400 58.5 4", "800 205 4"}, dtLaps.Rows.Cast(Of DataRow).Select(Function(dr) dr(0).ToString & " " & dr(1).ToString & " " & dr(2).ToString))
        Assert.Empty(answers.Windows)
    End Sub

    <Fact>
    Public Sub IndivisualLap_LapEnteredAfterItsRecordIsClearedIsSavedOnce()
        Dim intRecord As Integer = CInt(GetValuefromSQL("SELECT 記録ID FROM 記録DB WHERE 選手ID = " & intYamada & " AND 競技ID = 4"))
        Insert("INSERT INTO ラップタイムDB (記録ID, レースID, 距離, ラップタイム, 登録日時, 登録者ID) VALUES (?, 4, 800, 205, ?, 0)", intRecord, Now)
        Dim dgv As DataGridViewEX = OpenIndivisualView()
        dgv.CurrentCell = dgv.Rows(0).Cells("4")
        Dim lap As DataGridViewEX = frm.dgvIndivisualLap

        ' The 800m record cleared, then the 400 split of its 決勝 typed and the row left twice.
        TypeInto(dgv, 0, "4", "")
        TypeInto(lap, 0, "400", "5850")
        For Each intRow As Integer In {1, 0, 1}
            lap.CurrentCell = lap.Rows(intRow).Cells("レース")
        Next
        Assert.Equal(1, Count("SELECT COUNT(*) FROM ラップタイムDB WHERE 距離 = 400"))
        Assert.Empty(answers.Windows)
    End Sub

    <Fact>
    Public Sub IndivisualLap_RaceAlreadyListedIsRefused()
        Dim intRecord As Integer = CInt(GetValuefromSQL("SELECT 記録ID FROM 記録DB WHERE 選手ID = " & intYamada & " AND 競技ID = 4"))
        For Each intRace As Integer In {1, 4}
            Insert("INSERT INTO ラップタイムDB (記録ID, レースID, 距離, ラップタイム, 登録日時, 登録者ID) VALUES (?, ?, 800, 205, ?, 0)", intRecord, intRace, Now)
        Next
        Dim dgv As DataGridViewEX = OpenIndivisualView()
        dgv.CurrentCell = dgv.Rows(0).Cells("4")
        Dim lap As DataGridViewEX = frm.dgvIndivisualLap

        ' The 決勝 row's race changed to 予選, which the row above has.
        Dim row As DataGridViewRow = lap.Rows.Cast(Of DataGridViewRow).First(Function(r) Convert.ToString(r.Cells("レース").FormattedValue) = "決勝")
        TypeInto(lap, row.Index, "レース", "予選")

        Assert.False(lap.EndEdit())
        Assert.Equal({"エラー"}, answers.Windows)
    End Sub

    <Fact>
    Public Sub RaceView_RecordEditedIsSavedWhenTheRowIsLeft()
        frm.tscbSelectView.SelectedIndex = 2
        frm.lbRaceName.SelectedValue = intMeetA
        Dim dgv As DataGridViewEX = frm.dgvRace
        Dim dt As DataTable = dgv.DataSource
        Dim intRow As Integer = dt.Rows.IndexOf(dt.Select("選手ID = " & intSato)(0))

        ' 佐藤's 100m typed as 12.05, then the new row below is entered.
        TypeInto(dgv, intRow, "1", "12.05")
        dgv.CurrentCell = dgv.Rows(dgv.NewRowIndex).Cells("1")

        Assert.Equal(12.05F, RecordOf(intSato, intMeetA, 1))
        Assert.Equal(12.34F, RecordOf(intYamada, intMeetA, 1))
        Assert.Empty(answers.Windows)
    End Sub

    ''' <summary>The pixels of colour c in picGraphView as it paints itself.</summary>
    Private Function GraphPixels(ByVal c As Drawing.Color) As Integer
        Using bmp As New Drawing.Bitmap(frm.picGraphView.Width, frm.picGraphView.Height)
            frm.picGraphView.DrawToBitmap(bmp, New Drawing.Rectangle(0, 0, bmp.Width, bmp.Height))
            Dim intCount As Integer = 0
            For x As Integer = 0 To bmp.Width - 1
                For y As Integer = 0 To bmp.Height - 1
                    If bmp.GetPixel(x, y).ToArgb = c.ToArgb Then intCount += 1
                Next
            Next
            Return intCount
        End Using
    End Function

    <Fact>
    Public Sub Graph_DrawsTheAthletesChecked()
        frm.tscbSelectView.SelectedIndex = 3
        Dim dgv As DataGridViewEX = frm.dgvGraphName
        Dim row As DataGridViewRow = dgv.Rows.Cast(Of DataGridViewRow).First(Function(r) CInt(r.Cells("選手ID").Value) = intYamada)
        Dim c As Drawing.Color = Drawing.Color.FromName(CStr(row.Cells("色").Value))
        Assert.Equal(0, GraphPixels(c))

        ' A click in the middle of his check box ticks it, a second unticks it: each drawn at once.
        Dim rect As Drawing.Rectangle = dgv.GetCellDisplayRectangle(dgv.Columns("チェック").Index, row.Index, True)
        Dim pt As New Drawing.Point(rect.X + rect.Width \ 2, rect.Y + rect.Height \ 2)
        MenuTests.LeftClick(dgv, pt)
        ' His two 100m records, from two months ago to last month, and the line between them.
        Assert.True(GraphPixels(c) > 20)
        MenuTests.LeftClick(dgv, pt)
        Assert.Equal(0, GraphPixels(c))
    End Sub

    <Fact>
    Public Sub Graph_RangeOrRecordRefusedLeavesTheGraphAsDrawn()
        frm.tscbSelectView.SelectedIndex = 3
        Dim row As DataGridViewRow = frm.dgvGraphName.Rows.Cast(Of DataGridViewRow).First(Function(r) CInt(r.Cells("選手ID").Value) = intYamada)
        Dim c As Drawing.Color = Drawing.Color.FromName(CStr(row.Cells("色").Value))
        row.Cells("チェック").Value = True
        Dim intPixels As Integer = GraphPixels(c)

        ' Month 13, then (the month put back) 75 seconds, each typed and the box left: refused, the graph as it was.
        For Each mtxt As MaskedTextBox In {frm.mtxtGraphScope1, frm.mtxtGraphRecord2}
            Dim strText As String = mtxt.Text
            mtxt.Focus()
            mtxt.Text = If(mtxt Is frm.mtxtGraphScope1, "2024年13月", "0:00:75.00")
            frm.dgvGraphName.Focus()
            Assert.Equal(intPixels, GraphPixels(c))
            mtxt.Text = strText
        Next
        Assert.Equal({"エラー: 範囲の入力が正しくありません。", "エラー: 記録の入力が正しくありません。"}, answers.Messages)
    End Sub

    <Fact>
    Public Sub Restore_DatBackupReplacesTheData()
        ' A backup of the data as it is, then a third athlete.
        CreateBackup()
        Dim strBackup As String = Directory.GetFiles(Path.Combine(UserFolder(), "Backup"), "*.dat").Single()
        Insert("INSERT INTO 選手マスタ (氏名, ﾌﾘｶﾞﾅ, 生年月日, 性別ID, グループID, 登録日時, 登録者ID) VALUES (?, ?, ?, 1, 1, ?, 0)", "鈴木三郎", "ｽｽﾞｷｻﾌﾞﾛｳ", #1/1/2002#, Now)
        ' Backups are named by the second.
        Threading.Thread.Sleep(1000)

        ' OK to the question, the backup chosen in the file dialog, OK to the message of success.
        answers.FileName = strBackup
        frm.tsmiRestore.PerformClick()

        Assert.Equal({"リストア", "リストア", "リストア"}, answers.Windows)
        Assert.Equal(2, Count("SELECT COUNT(*) FROM 選手マスタ"))
        ' The data replaced was backed up first: the first backup and this one.
        Assert.Equal(2, Directory.GetFiles(Path.Combine(UserFolder(), "Backup"), "*.dat").Length)
    End Sub

End Class
