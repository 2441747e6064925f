''' <summary>
''' DataGridViewEX through the views that use it: the columns SetDataGridViewColumn sets up, the
''' master combo columns, and Enter with CellMoveVertical False.
''' </summary>
Public Class GridTests
    Implements IDisposable

    ''' <summary>
    ''' The form opened by the constructor on the seeded data; each test drives it, and Dispose
    ''' closes it. xUnit builds a new instance for each test, so every test starts from a fresh
    ''' form.
    ''' </summary>
    Private ReadOnly frm As frmMain

    ' An athlete (女子, born 2001/02/03) at one meet with 1500m 4:12.30, a 20 km walk 1:23:45.67
    ' and the 1500m laps of its final; then the program starts on that data.
    Public Sub New()
        ResetHome()
        Directory.CreateDirectory(UserFolder())
        ' File.Copy without overwrite throws if Data.mdb already exists in UserFolder. This copy
        ' therefore needs that folder to hold no Data.mdb at this point.
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data.mdb"), Path.Combine(UserFolder(), "Data.mdb"))
        ' Provider is set before the first OpenConnection, so the inserts below and the form all
        ' work on the copied file.
        Provider = "Provider=Microsoft.Jet.OLEDB.4.0;Jet OLEDB:database Password=" & DBPASSWORD & ";Data Source=" & UserFolder() & "\Data.mdb"
        Using Cn As IDisposable = OpenConnection()
            Execute(Cn, "INSERT INTO 距離マスタ (距離, 登録日時, 登録者ID) VALUES (?, ?, 0)", 20000, Now)
            Execute(Cn, "INSERT INTO 競技DB (競技, 種目ID, 距離ID, ラップ表示ID, 登録日時, 登録者ID) VALUES ('20kmW', 3, 8, 3, ?, 0)", Now)
            Execute(Cn, "INSERT INTO 選手マスタ (氏名, ﾌﾘｶﾞﾅ, 生年月日, 性別ID, グループID, 登録日時, 登録者ID) VALUES ('山田花子', 'ﾔﾏﾀﾞﾊﾅｺ', ?, 2, 1, ?, 0)", #2/3/2001#, Now)
            Execute(Cn, "INSERT INTO 大会マスタ (大会, 日付, 会場ID, 登録日時, 登録者ID) VALUES ('記録会', ?, 1, ?, 0)", #5/6/2024#, Now)
            Execute(Cn, "INSERT INTO 記録DB (選手ID, 大会ID, 競技ID, 記録, 登録日時, 登録者ID) VALUES (1, 1, 5, ?, ?, 0)", 412.3F, Now)
            Execute(Cn, "INSERT INTO 記録DB (選手ID, 大会ID, 競技ID, 記録, 登録日時, 登録者ID) VALUES (1, 1, 23, ?, ?, 0)", 12345.67F, Now)
            ' The last lap, 1500 at 412.3, equals the 1500m record. That is why the lap grid's
            ' 1500 column and its 記録 column both read 4:12.30.
            For Each lap As Object() In {New Object() {400, 105.3F}, New Object() {800, 212.1F}, New Object() {1200, 320.0F}, New Object() {1500, 412.3F}}
                Execute(Cn, "INSERT INTO ラップタイムDB (記録ID, レースID, 距離, ラップタイム, 風速, 登録日時, 登録者ID) VALUES (1, 4, ?, ?, 0, ?, 0)", lap(0), lap(1), Now)
            Next
        End Using
        ' The form is opened only after the inserts, so its views load rows that already exist.
        frm = OpenMainForm()
        ' Views are picked in this combo, which keeps the focus while the panels change.
        frm.tscbSelectView.Focus()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        frm.Dispose()
    End Sub

    ' Types into the current cell and presses Enter in its editor, as the user does.
    Private Shared Sub TypeAndEnter(ByVal dgv As DataGridViewEX, ByVal strText As String)
        dgv.BeginEdit(True)
        dgv.EditingControl.Text = strText
        ' &H100 is WM_KEYDOWN, with Keys.Enter as its wParam. PreProcessMessage runs the key
        ' through the editor's key preprocessing as a real press would. That is where the grid
        ' commits the edit and moves the current cell.
        Dim msg As Message = Message.Create(dgv.EditingControl.Handle, &H100, New IntPtr(Keys.Enter), IntPtr.Zero)
        dgv.EditingControl.PreProcessMessage(msg)
    End Sub

    <Fact>
    Public Sub RaceViewShowsNamesDatesAndRecordsWithoutIDs()
        frm.tscbSelectView.SelectedIndex = 2
        Dim dgv As DataGridViewEX = frm.dgvRace
        Dim row As DataGridViewRow = dgv.Rows(0)

        ' Or evaluates all three Visible flags, so the assertion fails if any one ID column is
        ' shown.
        Assert.False(dgv.Columns("選手ID").Visible Or dgv.Columns("性別ID").Visible Or dgv.Columns("大会ID").Visible)
        ' The current cell starts on 氏名, not on the hidden 選手ID before it.
        Assert.Equal("氏名", dgv.Columns(dgv.CurrentCell.ColumnIndex).Name)
        Assert.Equal("2001/02/03", row.Cells("生年月日").FormattedValue)
        Assert.Equal("女子", row.Cells("性別").FormattedValue)
        ' The combo cell holds the ID 2 as its Value, while FormattedValue shows the master's name
        ' 女子.
        Assert.Equal(2, CInt(row.Cells("性別").Value))
        ' The name column is placed directly after its hidden ID column in display order.
        Assert.Same(dgv.Columns("性別"), dgv.GetColumnFromDisplayIndex(dgv.Columns("性別ID").Index + 1))
        Assert.Equal("4:12.30", row.Cells("5").FormattedValue)
        Assert.Equal("1:23:45.67", row.Cells("23").FormattedValue)
        Assert.Equal(Settings.Instance.RecordColumnWidth, dgv.Columns("5").Width)
    End Sub

    <Fact>
    Public Sub BesttimeLapGridShowsRaceNameAndLaps()
        Dim dgv As DataGridViewEX = frm.dgvBesttime
        ' Moving to the 1500m record cell (column "5") fills dgvBesttimeLap with that record's
        ' laps.
        dgv.CurrentCell = dgv.Rows(0).Cells("5")
        Dim dgvLap As DataGridViewEX = frm.dgvBesttimeLap
        Dim row As DataGridViewRow = dgvLap.Rows(0)

        Assert.Equal("決勝", row.Cells("レース").FormattedValue)
        Assert.Equal(4, CInt(row.Cells("レース").Value))
        Assert.False(dgvLap.Columns("レースID").Visible)
        ' The 400 lap of 105.3 follows the same digit reading and shows as 1:05.30.
        Assert.Equal("1:05.30", row.Cells("400").FormattedValue)
        Assert.Equal("4:12.30", row.Cells("記録").FormattedValue)
        Assert.Equal(Settings.Instance.LapColumnWidth, dgvLap.Columns("1500").Width)
    End Sub

    <Fact>
    Public Sub PickingANameInAComboCellStoresItsID()
        frm.tscbSelectView.SelectedIndex = 5
        frm.lbDatabaseTable.SelectedIndex = 1
        Dim dgv As DataGridViewEX = frm.dgvDatabase
        dgv.CurrentCell = dgv.Rows(0).Cells("性別")
        dgv.BeginEdit(True)
        Dim cmb As ComboBox = dgv.EditingControl

        Assert.Equal("女子", cmb.Text)
        cmb.Text = "男子"
        dgv.EndEdit()
        ' EndEdit writes the ID of the picked name into the bound DataTable: 男子 is stored as 1.
        Assert.Equal(1, CInt(DirectCast(dgv.DataSource, DataTable).Rows(0)("性別ID")))
        Assert.Equal("男子", dgv.Rows(0).Cells("性別").FormattedValue)
    End Sub

    <Fact>
    Public Sub EnterMovesToTheNextShownCellOnTheRight()
        frm.tscbSelectView.SelectedIndex = 5
        frm.lbDatabaseTable.SelectedIndex = 3
        Dim dgv As DataGridViewEX = frm.dgvDatabase

        Assert.Equal("大会", dgv.Columns(dgv.CurrentCell.ColumnIndex).Name)
        TypeAndEnter(dgv, "秋季記録会")
        Assert.Equal("日付", dgv.Columns(dgv.CurrentCell.ColumnIndex).Name)
        TypeAndEnter(dgv, "2024/05/07")
        Assert.Equal("会場", dgv.Columns(dgv.CurrentCell.ColumnIndex).Name)
        Assert.Equal(0, dgv.CurrentCell.RowIndex)
    End Sub

End Class
