' Handles the context-menu actions and the best-time view of the main form. Row deletion checks
' which grid has focus and asks for confirmation. Database rows are then refused if their ID is at
' or below a fixed limit or if another table still refers to them. Otherwise the rows are deleted
' through OleDb, and the bound grid row is removed afterwards. The best-time panel is rebuilt each
' time it is shown, from an Access crosstab query with one column per event. The sex, group and
' date controls then filter it, and the current cell drives the lap grid. The field
' intFrozenIndex, set during that rebuild, marks where the fixed player columns end for the width
' and cell handlers.
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form


#Region "データベース"

    ''' <summary>
    ''' Works on whichever grid has focus. The database grid deletes one master row. The individual
    ''' and race grids delete every record, with its laps, for one player at one meet. The lap grids
    ''' delete one race's laps for one record.
    ''' </summary>
    Private Sub cmsRowDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmsRowDelete.Click
        If dgvDatabase.Focused Then
            ' The name column comes from the table label, with 選手 replaced by 氏名. The label "選手"
            ' therefore reads column 氏名, while "会場" reads column 会場.
            If MessageBox.Show(lbDatabaseTable.Text & " " & dgvDatabase.CurrentRow.Cells(lbDatabaseTable.Text.Replace("選手", "氏名")).Value.ToString & " を削除します。", "確認", MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.Cancel Then
                Exit Sub
            Else
                ' Each branch refuses rows whose ID is at or below a fixed limit for that table.
                ' That limit is 1 for groups and venues, 5 for 種目 and レース, 7 for 距離 and 22 for 競技.
                ' Each branch then refuses rows that another table still references.
                If lbDatabaseTable.Text = "グループ" Then
                    If Me.dgvDatabase.CurrentRow.Cells("グループID").Value <= 1 Then
                        MessageBox.Show("グループ " & Me.dgvDatabase.CurrentRow.Cells("グループ").FormattedValue.ToString & " は削除できません。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Exit Sub
                    End If
                    ' The ID is concatenated into the DataTable.Select filter. Any 選手マスタ row in
                    ' this group blocks the delete.
                    Dim drs() As DataRow = GetTableFromName("選手マスタ").Select("グループID = " & Me.dgvDatabase.CurrentRow.Cells("グループID").Value.ToString)
                    If drs.Length <> 0 Then
                        MessageBox.Show(Me.dgvDatabase.CurrentRow.Cells("グループ").FormattedValue.ToString & " は既に選手の項目として設定されているので削除できません。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Exit Sub
                    End If
                ElseIf lbDatabaseTable.Text = "選手" Then
                    ' A player who has even one row in 記録DB cannot be deleted.
                    Dim drs() As DataRow = GetTableFromName("記録DB").Select("選手ID = " & Me.dgvDatabase.CurrentRow.Cells("選手ID").Value.ToString)
                    If drs.Length <> 0 Then
                        MessageBox.Show(Me.dgvDatabase.CurrentRow.Cells("氏名").FormattedValue.ToString & " は既に記録が設定されているので削除できません。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Exit Sub
                    End If
                ElseIf lbDatabaseTable.Text = "会場" Then
                    If Me.dgvDatabase.CurrentRow.Cells("会場ID").Value <= 1 Then
                        MessageBox.Show("会場 " & Me.dgvDatabase.CurrentRow.Cells("会場").FormattedValue.ToString & " は削除できません。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Exit Sub
                    End If
                    Dim drs() As DataRow = GetTableFromName("大会マスタ").Select("会場ID = " & Me.dgvDatabase.CurrentRow.Cells("会場ID").Value.ToString)
                    If drs.Length <> 0 Then
                        MessageBox.Show(Me.dgvDatabase.CurrentRow.Cells("会場").FormattedValue.ToString & " は既に大会の項目として設定されているので削除できません。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Exit Sub
                    End If
                ElseIf lbDatabaseTable.Text = "大会" Then
                    Dim drs() As DataRow = GetTableFromName("記録DB").Select("大会ID = " & Me.dgvDatabase.CurrentRow.Cells("大会ID").Value.ToString)
                    If drs.Length <> 0 Then
                        MessageBox.Show(Me.dgvDatabase.CurrentRow.Cells("大会").FormattedValue.ToString & " は既に記録が設定されているので削除できません。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Exit Sub
                    End If
                ElseIf lbDatabaseTable.Text = "種目" Then
                    If Me.dgvDatabase.CurrentRow.Cells("種目ID").Value <= 5 Then
                        MessageBox.Show("種目 " & Me.dgvDatabase.CurrentRow.Cells("種目").FormattedValue.ToString & " は削除できません。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Exit Sub
                    End If
                    Dim drs() As DataRow = GetTableFromName("競技DB").Select("種目ID = " & Me.dgvDatabase.CurrentRow.Cells("種目ID").Value.ToString)
                    If drs.Length <> 0 Then
                        MessageBox.Show(Me.dgvDatabase.CurrentRow.Cells("種目").FormattedValue.ToString & " は既に競技の項目として設定されているので削除できません。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Exit Sub
                    End If
                ElseIf lbDatabaseTable.Text = "距離" Then
                    If Me.dgvDatabase.CurrentRow.Cells("距離ID").Value <= 7 Then
                        MessageBox.Show("距離 " & Me.dgvDatabase.CurrentRow.Cells("距離").FormattedValue.ToString & " は削除できません。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Exit Sub
                    End If
                    Dim drs() As DataRow = GetTableFromName("競技DB").Select("距離ID = " & Me.dgvDatabase.CurrentRow.Cells("距離ID").Value.ToString)
                    If drs.Length <> 0 Then
                        MessageBox.Show(Me.dgvDatabase.CurrentRow.Cells("距離").FormattedValue.ToString & " は既に競技の項目として設定されているので削除できません。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Exit Sub
                    End If
                ElseIf lbDatabaseTable.Text = "競技" Then
                    If Me.dgvDatabase.CurrentRow.Cells("競技ID").Value <= 22 Then
                        MessageBox.Show("競技 " & Me.dgvDatabase.CurrentRow.Cells("競技").FormattedValue.ToString & " は削除できません。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Exit Sub
                    End If
                    Dim drs() As DataRow = GetTableFromName("記録DB").Select("競技ID = " & Me.dgvDatabase.CurrentRow.Cells("競技ID").Value.ToString)
                    If drs.Length <> 0 Then
                        MessageBox.Show(Me.dgvDatabase.CurrentRow.Cells("競技").FormattedValue.ToString & " は既に記録が存在するので削除できません。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Exit Sub
                    End If
                ElseIf lbDatabaseTable.Text = "レース" Then
                    If Me.dgvDatabase.CurrentRow.Cells("レースID").Value <= 5 Then
                        MessageBox.Show("レース " & Me.dgvDatabase.CurrentRow.Cells("レース").FormattedValue.ToString & " は削除できません。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Exit Sub
                    End If
                    Dim drs() As DataRow = GetTableFromName("ラップタイムDB").Select("レースID = " & Me.dgvDatabase.CurrentRow.Cells("レースID").Value.ToString)
                    If drs.Length <> 0 Then
                        MessageBox.Show(Me.dgvDatabase.CurrentRow.Cells("レース").FormattedValue.ToString & " は既にラップタイムの項目として設定されているので削除できません。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Exit Sub
                    End If
                End If
                ' The table name is the label plus マスタ, except that 競技 maps to 競技DB: "会場" gives
                ' 会場マスタ and "競技" gives 競技DB. The key column is always the label plus ID.
                Using cn As New OleDb.OleDbConnection(Provider), cm As OleDb.OleDbCommand = cn.CreateCommand
                    Dim strTable As String = lbDatabaseTable.Text & "マスタ"
                    strTable = strTable.Replace("競技マスタ", "競技DB")
                    cn.Open()
                    cm.CommandText = "DELETE FROM " & strTable & " WHERE " & lbDatabaseTable.Text & "ID = ?"
                    cm.Parameters.AddWithValue("@ID", Me.dgvDatabase.CurrentRow.Cells(lbDatabaseTable.Text & "ID").Value)
                    cm.ExecuteNonQuery()
                    ' Deleting a player also clears that player's 表示競技DB rows, and deleting a meet
                    ' clears its 開催競技DB rows. Both reuse the ID parameter already on the command.
                    If lbDatabaseTable.Text = "選手" Then
                        cm.CommandText = "DELETE FROM 表示競技DB WHERE " & lbDatabaseTable.Text & "ID = ?"
                    ElseIf lbDatabaseTable.Text = "大会" Then
                        cm.CommandText = "DELETE FROM 開催競技DB WHERE " & lbDatabaseTable.Text & "ID = ?"
                    End If
                    ' For the other tables the command text is unchanged, so the same DELETE runs
                    ' again with the same ID and finds no further rows.
                    cm.ExecuteNonQuery()
                    cn.Close()
                End Using
                ' The grid row is removed only after the database deletes have run without
                ' throwing. It goes with its bound row: Mono's Rows.RemoveAt leaves the data row,
                ' which the grid then shows again.
                DirectCast(Me.dgvDatabase.CurrentRow.DataBoundItem, DataRowView).Delete()
            End If

        ElseIf dgvIndivisual.Focused Or Me.dgvRace.Focused Then
            ' Both grids delete by the 選手ID and 大会ID of the current row. Only the confirmation
            ' text differs: the meet name for the individual grid, the player name for the race
            ' grid.
            Dim dgv As DataGridViewEX = Nothing
            If Me.dgvIndivisual.Focused Then
                dgv = Me.dgvIndivisual
                If MessageBox.Show(dgv.CurrentRow.Cells("大会").Value.ToString & " の記録をすべて削除します。", "確認", MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.Cancel Then
                    Exit Sub
                End If
            Else
                dgv = Me.dgvRace
                If MessageBox.Show(dgv.CurrentRow.Cells("氏名").Value.ToString & " の記録をすべて削除します。", "確認", MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.Cancel Then
                    Exit Sub
                End If
            End If
            Using cn As New OleDb.OleDbConnection(Provider), cm As OleDb.OleDbCommand = cn.CreateCommand
                cn.Open()
                ' Laps are deleted before their records, record by record, so no ラップタイムDB row is
                ' left holding a removed 記録ID. The command is reused, so its parameters are
                ' cleared each time to keep them from piling up.
                Dim dt As DataTable = GetTableFromSQL("SELECT * FROM 記録DB WHERE 選手ID = " & dgv.CurrentRow.Cells("選手ID").Value.ToString & " AND 大会ID = " & dgv.CurrentRow.Cells("大会ID").Value.ToString)
                For Each dr As DataRow In dt.Rows
                    cm.CommandText = "DELETE FROM ラップタイムDB WHERE 記録ID = ?"
                    cm.Parameters.Clear()
                    cm.Parameters.AddWithValue("@記録ID", dr("記録ID"))
                    cm.ExecuteNonQuery()
                Next
                ' One statement then removes every record of this player at this meet.
                cm.CommandText = "DELETE FROM 記録DB WHERE 選手ID = ? AND 大会ID = ?"
                cm.Parameters.Clear()
                cm.Parameters.AddWithValue("@選手ID", dgv.CurrentRow.Cells("選手ID").Value)
                cm.Parameters.AddWithValue("@大会ID", dgv.CurrentRow.Cells("大会ID").Value)
                cm.ExecuteNonQuery()
                cn.Close()
            End Using
            ' The bound row is deleted only after both deletes ran without throwing.
            DirectCast(dgv.CurrentRow.DataBoundItem, DataRowView).Delete()
        ElseIf Me.dgvIndivisualLap.Focused Or Me.dgvRaceLap.Focused Then
            Dim dgv As DataGridViewEX = Nothing
            If Me.dgvIndivisualLap.Focused Then
                dgv = dgvIndivisualLap
            Else
                dgv = Me.dgvRaceLap
            End If
            If MessageBox.Show(dgv.CurrentRow.Cells("レース").FormattedValue.ToString & " のラップタイムをすべて削除します。", "確認", MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.Cancel Then
                Exit Sub
            End If
            Using cn As New OleDb.OleDbConnection(Provider), cm As OleDb.OleDbCommand = cn.CreateCommand
                cn.Open()
                ' The レース cell's Value serves as the race ID, while the confirmation above shows
                ' its FormattedValue.
                cm.CommandText = "DELETE FROM ラップタイムDB WHERE 記録ID = ? AND レースID = ?"
                cm.Parameters.AddWithValue("@記録ID", dgv.CurrentRow.Cells("記録ID").Value)
                cm.Parameters.AddWithValue("@レースID", dgv.CurrentRow.Cells("レース").Value)
                cm.ExecuteNonQuery()
                cn.Close()
            End Using
            DirectCast(dgv.CurrentRow.DataBoundItem, DataRowView).Delete()
        End If
    End Sub

    ''' <summary>
    ''' Passes the dialog the name label of whichever view is selected, either player or race.
    ''' </summary>
    Private Sub cmsDataMove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmsDataMove.Click
        Dim dlg As dlgDataMove
        If Me.tscbSelectView.Text = "選手別一覧" Then
            dlg = New dlgDataMove(Me.lbIndivisualName)
        Else
            dlg = New dlgDataMove(Me.lbRaceName)
        End If
        If dlg.ShowDialog = DialogResult.Cancel Then
            Exit Sub
        End If
        ' Setting the index to -1 and then back raises SelectedIndexChanged twice with the same
        ' view, so anything that reacts to that event runs again after the move.
        Dim intIndex As Integer = Me.tscbSelectView.SelectedIndex
        Me.tscbSelectView.SelectedIndex = -1
        Me.tscbSelectView.SelectedIndex = intIndex
    End Sub

    ''' <summary>
    ''' Draws a colour swatch for a menu item whose text is a known colour name. The clip rectangle
    ''' is shrunk by 5 pixels on every side, so a 100×22 area gives a 90×12 swatch. An unknown name
    ''' yields a colour with zero alpha, which draws nothing visible.
    ''' </summary>
    Private Sub cmsGraphColor_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim tsmi As ToolStripMenuItem = DirectCast(sender, ToolStripMenuItem)
        Dim c As Color = Color.FromName(tsmi.Text)
        Dim r As Rectangle = e.ClipRectangle
        r.Inflate(-5, -5)
        Using br As New SolidBrush(c)
            e.Graphics.FillRectangle(br, r)
        End Using
    End Sub

    ''' <summary>
    ''' Stores the colour name in the current cell of dgvGraphName. Refreshing picGraphView then
    ''' redraws the graph with it.
    ''' </summary>
    Private Sub cmsGraphColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim tsmi As ToolStripMenuItem = DirectCast(sender, ToolStripMenuItem)
        Me.dgvGraphName.CurrentCell.Value = tsmi.Text
        Me.picGraphView.Refresh()
    End Sub

#End Region

#Region "ベストタイム"

    ''' <summary>
    ''' The whole view is rebuilt each time the panel becomes visible; hiding it does nothing.
    ''' </summary>
    Private Sub pnlBesttime_VisibleChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pnlBesttime.VisibleChanged
        If Me.pnlBesttime.Visible Then
            SetpnlBesttime()
        End If
    End Sub

    Private Sub SetpnlBesttime()
        Dim dt As DataTable

        ' The grid is hidden during the rebuild and shown again at the end of this method.
        Me.dgvBesttime.Visible = False
        Me.scBesttimeView1.Panel2Collapsed = Not Settings.Instance.ViewLapFlag
        ' The lap pane keeps its saved height: a 600-pixel container with ViewLapHeight 150 puts
        ' the splitter at 450.
        Me.scBesttimeView1.SplitterDistance = Me.scBesttimeView1.Height - Settings.Instance.ViewLapHeight
        ' Columns 0 to 6 are the seven SELECT fields, from 選手ID to グループID. Pivot columns therefore
        ' start at index 7.
        Me.intFrozenIndex = 6
        ' While cbBesttimeSex has no items, both ColumnWidthChanged handlers exit, so column setup
        ' does not spread widths.
        Me.cbBesttimeSex.Items.Clear()
        Me.clbBesttimeGroup.Items.Clear()
        Me.dgvBesttime.Columns.Clear()
        Me.dgvBesttime.DataSource = Nothing

        ' The Access crosstab gives one row per player and one column per 競技ID, each holding the
        ' minimum 記録. Cells are DBNull where the player has no record for that event.
        Dim strSQL As String = "TRANSFORM MIN(記録DB.記録) SELECT 記録DB.選手ID, 選手マスタ.氏名, 選手マスタ.ﾌﾘｶﾞﾅ, 選手マスタ.生年月日, 選手マスタ.性別ID, 性別マスタ.性別, 選手マスタ.グループID"
        strSQL &= " FROM ((((記録DB LEFT JOIN 選手マスタ ON 記録DB.選手ID = 選手マスタ.選手ID) LEFT JOIN 性別マスタ ON 選手マスタ.性別ID = 性別マスタ.性別ID) LEFT JOIN 大会マスタ ON 記録DB.大会ID = 大会マスタ.大会ID) LEFT JOIN 競技DB ON 記録DB.競技ID = 競技DB.競技ID)"
        strSQL &= " GROUP BY 記録DB.選手ID, 選手マスタ.氏名, 選手マスタ.ﾌﾘｶﾞﾅ, 選手マスタ.性別ID, 性別マスタ.性別, 選手マスタ.生年月日, 選手マスタ.グループID"
        strSQL &= " ORDER BY 記録DB.選手ID"
        ' The IN list fixes which pivot columns appear and in what order, sorted by 種目ID and then
        ' 距離. If 競技情報 returns IDs 3, 1 and 7, the list becomes IN ('3', '1', '7'); only the first
        ' item gets no leading comma.
        strSQL &= " PIVOT 競技DB.競技ID IN ("
        dt = GetTableFromSQL("SELECT * FROM 競技情報 ORDER BY 種目ID, 距離")
        For Each dr As DataRow In dt.Rows
            If dt.Rows(0) IsNot dr Then
                strSQL &= ", "
            End If
            strSQL &= "'" & dr("競技ID").ToString & "'"
        Next
        strSQL &= ")"

        dt = GetTableFromSQL(strSQL)
        Me.dgvBesttime.DataSource = dt
        ' Every column gets its format from SetDataGridViewColumn. The first visible column of row
        ' 0 becomes the current cell if none is set yet.
        For i As Integer = 0 To Me.dgvBesttime.Columns.Count - 1
            Me.dgvBesttime.SetDataGridViewColumn(i)
            If Me.dgvBesttime.Rows.Count <> 0 AndAlso Me.dgvBesttime.CurrentCell Is Nothing AndAlso Me.dgvBesttime.Columns(i).Visible = True Then
                Me.dgvBesttime.CurrentCell = Me.dgvBesttime.Rows(0).Cells(i)
            End If
        Next
        ' Pivot columns are named by 競技ID. Their header text is replaced by the event name from
        ' 競技DB, and the visibility pass below matches on that text.
        For i As Integer = intFrozenIndex + 1 To Me.dgvBesttime.Columns.Count - 1
            Me.dgvBesttime.Columns(i).HeaderText = GetValuefromSQL("SELECT 競技 FROM 競技DB WHERE 競技ID = " & Me.dgvBesttime.Columns(i).Name)
        Next
        SetmiView(Me.dgvBesttime, Me.intFrozenIndex)

        ' The 表示競技DB rows with 選手ID 0 list the events to show. A pivot column is visible only if
        ' its header matches one of their 競技 names.
        dt = GetTableFromSQL("SELECT * FROM 表示競技DB LEFT JOIN 競技DB ON 表示競技DB.競技ID = 競技DB.競技ID WHERE 選手ID = 0")
        For Each col As DataGridViewColumn In Me.dgvBesttime.Columns
            If col.Index <= intFrozenIndex Then Continue For
            Dim boolVisible As Boolean = False
            For Each dr As DataRow In dt.Rows
                If col.HeaderText = Convert.ToString(dr("競技")) Then
                    boolVisible = True
                    Exit For
                End If
            Next
            col.Visible = boolVisible
            ' Menu items line up with pivot columns from index 7 onward: column 9 pairs with
            ' dropdown item 2. This relies on the items built by SetmiView following column order.
            DirectCast(miView.DropDownItems(col.Index - (intFrozenIndex + 1)), ToolStripMenuItem).Checked = boolVisible
        Next

        ' The ranges run from MIN_YEAR-01-01 to MAX_YEAR-12-31. They are set before the saved
        ' values because a DateTimePicker throws on a Value outside its range.
        Me.dtpBesttimeScope1.MinDate = Convert.ToDateTime(MIN_YEAR.ToString & "/01/01")
        Me.dtpBesttimeScope1.MaxDate = Convert.ToDateTime(MAX_YEAR.ToString & "/12/31")
        Me.dtpBesttimeScope2.MinDate = Convert.ToDateTime(MIN_YEAR.ToString & "/01/01")
        Me.dtpBesttimeScope2.MaxDate = Convert.ToDateTime(MAX_YEAR.ToString & "/12/31")

        ' These assignments raise ValueChanged, which filters the grid and saves settings. Setting
        ' Scope1 first may also push Scope2 forward.
        Me.dtpBesttimeScope1.Value = Settings.Instance.BesttimeScope(0)
        Me.dtpBesttimeScope2.Value = Settings.Instance.BesttimeScope(1)

        dt = GetTableFromName("グループマスタ")
        ' Every group starts checked, so no group is filtered out at first.
        For Each dr As DataRow In dt.Rows
            Me.clbBesttimeGroup.Items.Add(dr("グループ"))
            Me.clbBesttimeGroup.SetItemCheckState(Me.clbBesttimeGroup.Items.Count - 1, CheckState.Checked)
        Next
        Me.clbBesttimeGroup.CheckOnClick = True

        dt = GetTableFromName("性別マスタ")
        ' Index 0, "すべて", means every sex; the sexes from 性別マスタ follow in table order. Selecting
        ' index 0 raises SelectedIndexChanged, which applies the filter now that the lists are
        ' filled.
        Me.cbBesttimeSex.Items.Add("すべて")
        For Each dr As DataRow In dt.Rows
            Me.cbBesttimeSex.Items.Add(dr("性別"))
        Next
        Me.cbBesttimeSex.SelectedIndex = 0

        ' Freezing column 6 also freezes every column to its left, so the player fields stay put
        ' while scrolling.
        Me.dgvBesttime.Columns(intFrozenIndex).Frozen = True
        Me.dgvBesttime.AlternatingRowsDefaultCellStyle.BackColor = Settings.Instance.RowsDefaultBackColor()
        Me.dgvBesttime.Visible = True
    End Sub

    Private Sub cbBesttimeSex_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbBesttimeSex.SelectedIndexChanged
        SetdgvBesttimeFilter()
    End Sub

    Private Sub clbBesttimeGroup_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles clbBesttimeGroup.SelectedIndexChanged
        SetdgvBesttimeFilter()
    End Sub

    ''' <summary>
    ''' Keeps Scope1 no later than Scope2 by pushing Scope2 forward: Scope1 set to 2020-05-01 with
    ''' Scope2 at 2020-01-01 makes Scope2 2020-05-01. That assignment raises Scope2's handler, which
    ''' also filters and saves its own value.
    ''' </summary>
    Private Sub dtpBesttimeScope1_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpBesttimeScope1.ValueChanged
        If Me.dtpBesttimeScope1.Value > Me.dtpBesttimeScope2.Value Then
            Me.dtpBesttimeScope2.Value = Me.dtpBesttimeScope1.Value
        End If
        Me.SetdgvBesttimeFilter()
        Settings.Instance.BesttimeScope(0) = Me.dtpBesttimeScope1.Value
        Settings.SaveToBinaryFile()
    End Sub

    ''' <summary>
    ''' This mirrors the Scope1 handler: an earlier Scope2 pulls Scope1 back, and the new bound is
    ''' saved to the binary settings file.
    ''' </summary>
    Private Sub dtpBesttimeScope2_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpBesttimeScope2.ValueChanged
        If Me.dtpBesttimeScope1.Value > Me.dtpBesttimeScope2.Value Then
            Me.dtpBesttimeScope1.Value = Me.dtpBesttimeScope2.Value
        End If
        Me.SetdgvBesttimeFilter()
        Settings.Instance.BesttimeScope(1) = Me.dtpBesttimeScope2.Value
        Settings.SaveToBinaryFile()
    End Sub


    ''' <summary>
    ''' The group list's bottom stays 16 pixels above the sex label whenever the label moves.
    ''' </summary>
    Private Sub lblBesttimeSex_LocationChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblBesttimeSex.LocationChanged
        Me.clbBesttimeGroup.Height = Me.lblBesttimeSex.Top - Me.clbBesttimeGroup.Top - 16

    End Sub

    ''' <summary>
    ''' Resizing one pivot column resizes every column after the frozen ones through SetColumnWidth.
    ''' The player columns keep their own widths.
    ''' </summary>
    Private Sub dgvBesttime_ColumnWidthChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewColumnEventArgs) Handles dgvBesttime.ColumnWidthChanged
        If Me.cbBesttimeSex.Items.Count = 0 Then Exit Sub
        If e.Column.Index <= intFrozenIndex Then Exit Sub
        SetColumnWidth(Me.dgvBesttime, intFrozenIndex, e.Column.Width)
    End Sub

    ''' <summary>
    ''' The lap grid is cleared first, so an empty cell, a player column or a missing cell leaves it
    ''' empty with an empty Tag. Otherwise the Tag gets the 記録ID found by player, event (the column
    ''' name is the 競技ID) and the exact best time.
    ''' </summary>
    Private Sub dgvBesttime_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgvBesttime.CurrentCellChanged
        Me.dgvBesttimeLap.Tag = ""
        Me.dgvBesttimeLap.DataSource = Nothing
        If Me.dgvBesttime.CurrentCell Is Nothing OrElse Me.dgvBesttime.CurrentCell.Value Is DBNull.Value OrElse Me.dgvBesttime.CurrentCell.ColumnIndex <= intFrozenIndex Then Exit Sub
        Me.dgvBesttimeLap.Tag = Convert.ToString(GetValuefromSQL("SELECT 記録ID FROM 記録DB WHERE 選手ID = " & Me.dgvBesttime.CurrentRow.Cells("選手ID").Value.ToString & _
                                                                " AND 競技ID = " & Me.dgvBesttime.Columns(Me.dgvBesttime.CurrentCell.ColumnIndex).Name & _
                                                               " AND 記録 = " & Me.dgvBesttime.CurrentCell.Value.ToString))
        SetdgvLapData(Me.dgvBesttime, Me.dgvBesttimeLap)
    End Sub

    ''' <summary>
    ''' This works like the best-time width handler, with the 風速 column as the boundary: only
    ''' columns to its right share the new width.
    ''' </summary>
    Private Sub dgvBesttimeLap_ColumnWidthChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewColumnEventArgs) Handles dgvBesttimeLap.ColumnWidthChanged
        If Me.cbBesttimeSex.Items.Count = 0 Then Exit Sub
        If e.Column.Index <= dgvBesttimeLap.Columns("風速").Index Then Exit Sub
        SetColumnWidth(Me.dgvBesttimeLap, dgvBesttimeLap.Columns("風速").Index, e.Column.Width)

    End Sub



#End Region


End Class
