''' <summary>
''' The template Data.mdb built beside the program: the first start copies it, every view and master table loads
''' from it with the columns the code reads, and its fixed rows keep the rules the code rests on.
''' </summary>
Public Class TemplateTests

    ' The template's events in 種目, 距離 order, as every event list of the program shows them.
    Private Shared ReadOnly Events As String() = {"100m", "200m", "400m", "800m", "1500m", "3000m", "5000m", _
            "100mH", "200mH", "400mH", "3000mSC", "3000mW", "5000mW", _
            "4×100mR", "4×200mR", "4×400mR", "4×800mR", "4×1500mR", "室内400m", "室内800m", "室内1500m", "室内3000m"}

    ' The events that the 表示競技DB rows of 選手ID 0 show in the best-time view at first.
    Private Shared ReadOnly ShownEvents As String() = {"100m", "200m", "400m", "800m", "1500m", "3000m", "5000m", _
            "100mH", "400mH", "3000mSC", "3000mW", "5000mW", "4×100mR", "4×400mR"}

    <Fact>
    Public Sub FirstStartCopiesTemplateAndShowsBesttime()
        TestEnv.ResetHome()
        Using frm As frmMain = TestEnv.OpenMainForm()
            Dim strCopy As String = Path.Combine(TestEnv.UserFolder(), "Data.mdb")
            Assert.True(File.Exists(strCopy))
            Assert.EndsWith(Path.GetFileName(TestEnv.UserFolder()) & "\Data.mdb", Provider)
            Assert.True(Directory.Exists(Path.Combine(TestEnv.UserFolder(), "Backup")))

            ' View 0: seven athlete columns, then one column per event headed by its name.
            Dim strFixed As String() = {"選手ID", "氏名", "ﾌﾘｶﾞﾅ", "生年月日", "性別ID", "性別", "グループID"}
            Assert.Equal(strFixed, frm.dgvBesttime.Columns.Cast(Of DataGridViewColumn).Take(7).Select(Function(c) c.Name).ToArray)
            Dim colEvents As List(Of DataGridViewColumn) = frm.dgvBesttime.Columns.Cast(Of DataGridViewColumn).Skip(7).ToList
            Assert.Equal(Events, colEvents.Select(Function(c) c.HeaderText).ToArray)
            Assert.Equal(ShownEvents, colEvents.Where(Function(c) c.Visible).Select(Function(c) c.HeaderText).ToArray)
            Assert.Equal({"一般"}, frm.clbBesttimeGroup.Items.Cast(Of Object).Select(Function(o) o.ToString).ToArray)
            Assert.Equal({"すべて", "男子", "女子"}, frm.cbBesttimeSex.Items.Cast(Of Object).Select(Function(o) o.ToString).ToArray)
        End Using
    End Sub

    <Fact>
    Public Sub ListViewsLoadFromTemplate()
        TestEnv.ResetHome()
        Using frm As frmMain = TestEnv.OpenMainForm()
            ' 選手別一覧: the name list and its detail boxes read 選手情報.
            frm.tscbSelectView.SelectedIndex = 1
            AssertColumns(frm.lbIndivisualName.DataSource, "選手ID", "氏名", "ﾌﾘｶﾞﾅ", "生年月日", "性別ID", "性別", "グループID")
            Assert.Equal(1, frm.cbIndivisualGroup.Items.Count)
            Assert.Equal(3, frm.cbIndivisualSex.Items.Count)

            ' 大会別一覧: the meet list reads 大会情報.
            frm.tscbSelectView.SelectedIndex = 2
            AssertColumns(frm.lbRaceName.DataSource, "大会ID", "大会", "日付", "会場")
            Assert.Equal(3, frm.cbRaceSex.Items.Count)

            ' グラフ: one 表示 item per event, checked as the rows of 選手ID 0 say.
            frm.tscbSelectView.SelectedIndex = 3
            Dim miEvents As List(Of ToolStripMenuItem) = frm.miView.DropDownItems.OfType(Of ToolStripMenuItem).Where(Function(mi) mi.Tag IsNot Nothing).ToList
            Assert.Equal(Events, miEvents.Select(Function(mi) mi.Text).ToArray)
            Assert.Equal(ShownEvents, miEvents.Where(Function(mi) mi.Checked).Select(Function(mi) mi.Text).ToArray)
            Assert.Equal(1, frm.cbGraphGroup.Items.Count)

            ' 競技別ランキング: the filter reads these columns of 競技ランキング and the distance from 競技情報.
            frm.tscbSelectView.SelectedIndex = 4
            AssertColumns(frm.dgvEvent.DataSource, "競技ID", "記録", "グループID", "性別ID", "生年月日", "日付")
            Assert.Equal(Events, frm.cbEventEvent.Items.Cast(Of DataRowView).Select(Function(r) r("競技").ToString).ToArray)
            Assert.Equal("0:00.00", frm.dgvEvent.Columns("記録").DefaultCellStyle.Format)
        End Using
    End Sub

    <Fact>
    Public Sub DatabaseTablesLoadFromTemplate()
        TestEnv.ResetHome()
        Using frm As frmMain = TestEnv.OpenMainForm()
            frm.tscbSelectView.SelectedIndex = 5
            Assert.Equal({"グループ", "選手", "会場", "大会", "種目", "距離", "競技", "レース"}, frm.lbDatabaseTable.Items.Cast(Of String).ToArray)
            For i As Integer = 0 To frm.lbDatabaseTable.Items.Count - 1
                frm.lbDatabaseTable.SelectedIndex = i
                Dim strName As String = frm.lbDatabaseTable.Text
                ' The ID comes first, and every column of the table is there under its own name for the write-back.
                Assert.Equal(strName & "ID", frm.dgvDatabase.Columns(0).Name)
                Dim strColumns As String() = frm.dgvDatabase.Columns.Cast(Of DataGridViewColumn).Select(Function(c) c.Name).ToArray
                For Each col As DataColumn In GetTableFromName((strName & "マスタ").Replace("競技マスタ", "競技DB")).Columns
                    Assert.Contains(col.ColumnName, strColumns)
                Next
                Assert.Contains("登録者", strColumns)
                If strName = "選手" Or strName = "大会" Then Assert.Equal(Events.Length, frm.dgvDatabaseView.Rows.Count)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub FixedEventsKeepTheProgramsRules()
        TestEnv.NewDatabase()
        Dim dt As DataTable = GetTableFromName("競技情報")
        ' The default event lists of new athletes and meets name events that exist.
        For Each intID As Integer In Settings.Instance.IndivisualView.Concat(Settings.Instance.RaceView)
            Assert.Single(dt.Select("競技ID = " & intID.ToString))
        Next
        For Each dr As DataRow In dt.Rows
            ' Names pass the program's own check, and lap columns are named by whole distances.
            Assert.Equal("", CheckError("競技", dr("競技").ToString, False))
            Assert.Equal(CSng(CInt(dr("距離"))), CSng(dr("距離")))
            Assert.Single(dt.Select("種目ID = " & dr("種目ID").ToString & " AND 距離ID = " & dr("距離ID").ToString))
        Next
    End Sub

    <Fact>
    Public Sub TextIsComparedWithoutCase()
        TestEnv.NewDatabase()
        Assert.Equal("8", GetIDfromName("競技DB", {"競技"}, {"100MH"}, {GetType(String)}))
        Assert.Equal(8, CInt(GetValuefromSQL("SELECT 競技ID FROM 競技情報 WHERE 競技 = '100MH'")))
    End Sub

    <Fact>
    Public Sub EventAddedWithoutLapDisplayGets400mLaps()
        TestEnv.NewDatabase()
        ' The CSV import adds events without ラップ表示ID (dlgImport). The program's OleDb classes share their names with
        ' System.Data's, so they are reached late-bound.
        Dim Cn As Object = GetType(MainModule).Assembly.CreateInstance("System.Data.OleDb.OleDbConnection")
        Cn.ConnectionString = Provider
        Cn.Open()
        Dim Cmd As Object = Cn.CreateCommand
        Cmd.CommandText = "INSERT INTO 競技DB (競技, 種目ID, 距離ID, 登録日時, 登録者ID) VALUES ('800mH', 2, 4, #" & Now.ToString & "#, 0)"
        Cmd.ExecuteNonQuery()
        Cn.Close()
        Assert.Equal("400mごと", GetValuefromSQL("SELECT ラップ表示 FROM 競技情報 WHERE 競技 = '800mH'"))
    End Sub

    Private Shared Sub AssertColumns(ByVal dt As DataTable, ByVal ParamArray strNames As String())
        For Each strName As String In strNames
            Assert.True(dt.Columns.Contains(strName), strName)
        Next
    End Sub

End Class
