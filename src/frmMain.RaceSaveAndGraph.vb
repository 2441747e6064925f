' Saves edits from the competition results grid to the database, and sets up and filters that grid
' and its competition list, along with the graph panel's player list and record bounds. When a row
' is left, dgvRace_RowValidated first writes the player master fields, which may replace a
' negative temporary 選手ID with a real one. It then writes one 記録DB change per changed event column
' and calls AcceptChanges, so validating the same row again writes nothing. SetpnlRace fills the
' competition list, the date range, the sex combo and the name autocomplete in that order, then
' calls SetlbRaceNameFilter, which filters competitions by date and forces a reselection.
' SetdgvRaceFilter filters grid rows by sex and hides event columns the selected competition does
' not hold. On the graph side, bulk check changes run with boolGraphRefresh cleared, and accepted
' record bounds are written to Settings.
Imports System.Data.OleDb
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form


#Region "dgvRace"
    ''' <summary>
    ''' The row is found by intKeyID in the bound DataTable, not taken from the grid, so intKeyID
    ''' must already hold the 選手ID of the row being left. A negative 選手ID marks a player not yet
    ''' stored in 選手マスタ. Only the first match is used everywhere below.
    ''' </summary>
    Private Sub dgvRace_RowValidated(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvRace.RowValidated
        Dim selectedRows As DataRow() = CType(dgvRace.DataSource, DataTable).Select("選手ID = " & intKeyID.ToString)
        'If 選択された行がない Then
        If selectedRows.Length = 0 Then
            ' No row with that ID, so there is nothing to save.
            Exit Sub

            'If 以前と行に変化がない
        ElseIf selectedRows(0).RowState = DataRowState.Unchanged Then
            ' AcceptChanges at the end of this method leaves saved rows Unchanged, so leaving an
            ' already saved row writes nothing.
            Exit Sub

        End If

        'SQL接続
        Using connection As New OleDbConnection(MainModule.Provider)
            ' One command object is reused for every statement in this method, which is why
            ' parameters are cleared after each parameterised statement.
            Using command As OleDbCommand = connection.CreateCommand
                Dim table As DataTable
                Dim eventID As Integer
                Dim column, recordID As String
                Dim index As Integer

                'DB接続
                connection.Open()

                '変更内容に合わせてSQL実行
                '新規行の場合
                If selectedRows(0).RowState = DataRowState.Added Then
                    '新規選手の場合
                    If selectedRows(0)("選手ID") < 0 Then
                        '選手マスタにinsert
                        command.CommandText = "INSERT INTO 選手マスタ (氏名, ﾌﾘｶﾞﾅ, 生年月日, 性別ID, グループID, 登録日時, 登録者ID) VALUES (?, ?, #" & selectedRows(0)("生年月日").ToString & "#, " & selectedRows(0)("性別ID").ToString & ", 1, #" & Now.ToString & "#, " & MainModule.strUserID & ")"
                        ' OleDb parameters are positional, so these two must stay in the same
                        ' order as the ? markers (氏名, then ﾌﾘｶﾞﾅ). The names given here play no
                        ' part in matching.
                        command.Parameters.AddWithValue("氏名", selectedRows(0)("氏名").ToString)
                        command.Parameters.AddWithValue("ﾌﾘｶﾞﾅ", selectedRows(0)("ﾌﾘｶﾞﾅ").ToString)
                        command.ExecuteNonQuery()
                        ' Cleared so the 表示競技DB inserts that follow, which have no markers, run
                        ' with an empty parameter list.
                        command.Parameters.Clear()

                        '表示競技DBにもinsert
                        '選手マスタ._選手IDのセット
                        selectedRows(0)("選手ID") = MainModule.GetIdentity(connection)
                        '表示対象の競技について
                        For Each eventID In Settings.Instance.IndivisualView
                            ' Inserts one row per event ID in IndivisualView, using the new 選手ID.
                            ' An empty list inserts none.
                            command.CommandText = "INSERT INTO 表示競技DB (選手ID, 競技ID, 登録日時, 登録者ID) VALUES (" & selectedRows(0)("選手ID").ToString & ", " & eventID.ToString & ", #" & Now.ToString & "#, " & MainModule.strUserID & ")"
                            command.ExecuteNonQuery()
                        Next

                        '既存選手の場合
                    Else
                        '選手マスタを変更しているならupdate
                        table = GetTableFromSQL("SELECT * FROM 選手マスタ WHERE 選手ID = " & selectedRows(0)("選手ID").ToString)
                        ' Compares the stored master row with the grid row and updates only if one
                        ' of the four fields differs. The ID must exist in 選手マスタ, because Rows(0)
                        ' is read without checking the count.
                        If Not (table.Rows(0)("氏名") = selectedRows(0)("氏名") And table.Rows(0)("ﾌﾘｶﾞﾅ") = selectedRows(0)("ﾌﾘｶﾞﾅ") And table.Rows(0)("生年月日") = selectedRows(0)("生年月日") And table.Rows(0)("性別ID") = selectedRows(0)("性別ID")) Then
                            ' The update also stamps 登録日時 with the current time and 登録者ID with the
                            ' current user.
                            command.CommandText = "UPDATE 選手マスタ SET 氏名 = ?, ﾌﾘｶﾞﾅ = ?, " & " 生年月日 = #" & selectedRows(0)("生年月日").ToString & "#, 性別ID = " & selectedRows(0)("性別ID").ToString & ", 登録日時 = #" & Now.ToString & "#, 登録者ID = " & MainModule.strUserID & " WHERE 選手ID = " & selectedRows(0)("選手ID").ToString
                            command.Parameters.AddWithValue("氏名", selectedRows(0)("氏名").ToString)
                            command.Parameters.AddWithValue("ﾌﾘｶﾞﾅ", selectedRows(0)("ﾌﾘｶﾞﾅ").ToString)
                            command.ExecuteNonQuery()
                            command.Parameters.Clear()
                        End If

                    End If

                    '既存行の場合
                ElseIf selectedRows(0).RowState = DataRowState.Modified Then
                    '選手マスタを変更しているならupdate
                    If Not (selectedRows(0)("氏名").Equals(selectedRows(0)("氏名", DataRowVersion.Original)) And selectedRows(0)("ﾌﾘｶﾞﾅ").Equals(selectedRows(0)("ﾌﾘｶﾞﾅ", DataRowVersion.Original)) And selectedRows(0)("生年月日").Equals(selectedRows(0)("生年月日", DataRowVersion.Original)) And selectedRows(0)("性別ID").Equals(selectedRows(0)("性別ID", DataRowVersion.Original))) Then
                        '新規選手の場合
                        If selectedRows(0)("選手ID") < 0 Then
                            '選手マスタにinsert
                            command.CommandText = "INSERT INTO 選手マスタ (氏名, ﾌﾘｶﾞﾅ, 生年月日, 性別ID, グループID, 登録日時, 登録者ID) VALUES (?, ?, #" & selectedRows(0)("生年月日").ToString & "#, " & selectedRows(0)("性別ID").ToString & ", 1, #" & Now.ToString & "#, " & MainModule.strUserID & ")"
                            ' This branch is reached for a modified row whose master fields differ
                            ' from their original values and whose ID is still negative. It does
                            ' the same insert as the added-row path.
                            command.Parameters.AddWithValue("氏名", selectedRows(0)("氏名").ToString)
                            command.Parameters.AddWithValue("ﾌﾘｶﾞﾅ", selectedRows(0)("ﾌﾘｶﾞﾅ").ToString)
                            command.ExecuteNonQuery()
                            command.Parameters.Clear()

                            '表示競技DBにもinsert
                            '選手マスタ._選手IDのセット
                            selectedRows(0)("選手ID") = MainModule.GetIdentity(connection)
                            '表示対象の競技について
                            For Each eventID In Settings.Instance.IndivisualView
                                command.CommandText = "INSERT INTO 表示競技DB (選手ID, 競技ID, 登録日時, 登録者ID) VALUES (" & selectedRows(0)("選手ID").ToString & ", " & eventID.ToString & ", #" & Now.ToString & "#, " & MainModule.strUserID & ")"
                                ' The same display-event insert as for added rows, here keyed by
                                ' the ID just set from GetIdentity.
                                command.ExecuteNonQuery()
                            Next

                            '既存選手の場合
                        Else
                            '選手マスタを変更しているならupdate
                            table = GetTableFromSQL("SELECT * FROM 選手マスタ WHERE 選手ID = " & selectedRows(0)("選手ID").ToString)
                            ' This is checked against the database rather than the row's original
                            ' version, so the update runs only when the stored values really
                            ' differ.
                            If Not (table.Rows(0)("氏名") = selectedRows(0)("氏名") And table.Rows(0)("ﾌﾘｶﾞﾅ") = selectedRows(0)("ﾌﾘｶﾞﾅ") And table.Rows(0)("生年月日") = selectedRows(0)("生年月日") And table.Rows(0)("性別ID") = selectedRows(0)("性別ID")) Then
                                command.CommandText = "UPDATE 選手マスタ SET 氏名 = ?,  ﾌﾘｶﾞﾅ = ?, " & " 生年月日 = #" & selectedRows(0)("生年月日").ToString & "#, 性別ID = " & selectedRows(0)("性別ID").ToString & ", 登録日時 = #" & Now.ToString & "#, 登録者ID = " & MainModule.strUserID & " WHERE 選手ID = " & selectedRows(0)("選手ID").ToString
                                command.Parameters.AddWithValue("氏名", selectedRows(0)("氏名").ToString)
                                command.Parameters.AddWithValue("ﾌﾘｶﾞﾅ", selectedRows(0)("ﾌﾘｶﾞﾅ").ToString)
                                command.ExecuteNonQuery()
                                command.Parameters.Clear()

                            End If

                        End If

                        'もし選手IDが変更されたなら、記録DBの選手IDも更新
                        If Not selectedRows(0)("選手ID").Equals(selectedRows(0)("選手ID", DataRowVersion.Original)) Then
                            ' This runs only inside the branch where a master field changed. It
                            ' moves this competition's records from the original ID to the current
                            ' one. For example, if original ID -3 became 120 above, rows with this
                            ' 大会ID and 選手ID -3 now carry 120.
                            command.CommandText = "UPDATE 記録DB SET 選手ID = " & selectedRows(0)("選手ID").ToString & " WHERE 大会ID = " & selectedRows(0)("大会ID").ToString & " AND 選手ID = " & selectedRows(0)("選手ID", DataRowVersion.Original).ToString
                            command.ExecuteNonQuery()
                        End If

                    End If

                End If

                '"個人成績譜の次の列から"順に
                For index = intFrozenIndex + 1 To CType(dgvRace.DataSource, DataTable).Columns.Count - 1
                    '競技列
                    column = CType(dgvRace.DataSource, DataTable).Columns(index).ColumnName

                    '新規行の場合
                    If selectedRows(0).RowState = DataRowState.Added Then
                        '新規の場合
                        If selectedRows(0)(index) IsNot DBNull.Value Then
                            ' Columns after intFrozenIndex (index 7 onward, since SetpnlRace sets
                            ' it to 6) are event columns. Each column name is placed in the SQL as
                            ' 競技ID, so it must be the numeric event ID. The player insert has
                            ' already run, so 選手ID is the final one. Each non-null cell makes one
                            ' 記録DB row, and empty cells insert nothing.
                            command.CommandText = "INSERT INTO 記録DB (選手ID, 大会ID, 競技ID, 記録, 登録日時, 登録者ID) VALUES (" & selectedRows(0)("選手ID").ToString & ", " & selectedRows(0)("大会ID").ToString & ", " & column & ", " & selectedRows(0)(index).ToString & ", #" & Now.ToString & "#, " & MainModule.strUserID & ")"
                            command.ExecuteNonQuery()
                        End If

                        '既存行の場合
                    ElseIf selectedRows(0).RowState = DataRowState.Modified Then
                        'もし記録が変わっていないなら
                        If selectedRows(0)(index).Equals(selectedRows(0)(index, DataRowVersion.Original)) Then
                            ' Equals is true when both versions match, including both being
                            ' DBNull, so untouched cells issue no SQL.
                            Continue For

                            '削除されたなら
                        ElseIf selectedRows(0)(index) Is DBNull.Value Then
                            '記録ID取得
                            command.CommandText = "SELECT 記録ID FROM 記録DB WHERE 選手ID = " & selectedRows(0)("選手ID").ToString & " AND 大会ID = " & selectedRows(0)("大会ID").ToString & " AND 競技ID = " & column
                            ' The record ID is fetched first because lap times are keyed by 記録ID,
                            ' not by player, competition and event.
                            recordID = Convert.ToString(command.ExecuteScalar)

                            '削除
                            '記録DB
                            command.CommandText = "DELETE FROM 記録DB WHERE 記録ID = " & recordID
                            ' The record is deleted first and its lap times second, both by the ID
                            ' fetched above.
                            command.ExecuteNonQuery()
                            'ラップタイムDB
                            command.CommandText = "DELETE FROM ラップタイムDB WHERE 記録ID = " & recordID
                            command.ExecuteNonQuery()

                            '挿入されたなら
                        ElseIf selectedRows(0)(index, DataRowVersion.Original) Is DBNull.Value Then
                            'insert
                            command.CommandText = "INSERT INTO 記録DB (選手ID, 大会ID, 競技ID, 記録, 登録日時, 登録者ID) VALUES (" & selectedRows(0)("選手ID").ToString & ", " & selectedRows(0)("大会ID").ToString & ", " & column & ", " & selectedRows(0)(index).ToString & ", #" & Now.ToString & "#, " & MainModule.strUserID & ")"
                            ' The cell was empty before and now holds a value, so it is a new
                            ' record.
                            command.ExecuteNonQuery()

                            '記録が更新されたなら
                        Else
                            'update
                            command.CommandText = "UPDATE 記録DB SET 記録 = " & selectedRows(0)(index).ToString & " WHERE 選手ID = " & selectedRows(0)("選手ID").ToString & " AND 大会ID = " & selectedRows(0)("大会ID").ToString & " AND 競技ID = " & column
                            ' Both versions hold different non-null values, so the record is
                            ' updated in place by player, competition and event.
                            command.ExecuteNonQuery()

                        End If

                    End If

                Next

                '新規入力の場合
                If e.ColumnIndex = dgvRace.Columns("氏名").Index AndAlso Not selectedRows(0)("氏名") Is DBNull.Value AndAlso Not acSource1.Contains(selectedRows(0)("氏名")) Then
                    ' This runs only if the name column was current when the row was left. The
                    ' Contains check keeps duplicate names out of the autocomplete list.
                    acSource1.Add(selectedRows(0)("氏名"))
                End If
                '新規/更新完了--------------------------------------------------------------------------
                'ステータスバーのメッセージクリア
                tsStatusLabel.Text = ""

                '変更があった場合の変更量を初期化する
                selectedRows(0).AcceptChanges()

                ' Using also disposes the connection, so this explicit Close changes nothing if it
                ' is removed.
                connection.Close()
            End Using
        End Using

    End Sub

    ''' <summary>
    ''' Delete-key removal goes through the context menu item's click, and the grid's own removal is
    ''' cancelled. Rows therefore disappear only through whatever that menu item's handler does.
    ''' </summary>
    Private Sub dgvRace_UserDeletingRow(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowCancelEventArgs) Handles dgvRace.UserDeletingRow
        '行削除の前に呼ばれる
        'メニューで行削除を実行
        Me.cmsRowDelete.PerformClick()

        'このイベントをクリア
        e.Cancel = True

    End Sub

#End Region

#Region "dgvRaceLap"

    ''' <summary>
    ''' cbRaceSex is filled only in SetpnlRace, so an empty combo means the panel has not been set
    ''' up yet. Resizing any lap column passes the 風速 index and the new width to SetColumnWidth.
    ''' </summary>
    Private Sub dgvRaceLap_ColumnWidthChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewColumnEventArgs) Handles dgvRaceLap.ColumnWidthChanged
        '大会が1つも登録されていない場合にはコントロールを初期化できていないため、このイベントでエラーが出る
        'よってこれを防ぐ
        If Me.cbRaceSex.Items.Count = 0 Then Exit Sub

        ' 変更されたのが第1ラップ以降であるなら
        If e.Column.Index > Me.dgvRaceLap.Columns("風速").Index Then
            '変更された列幅と同じになるように
            '第1ラップ以降の列は変更する
            SetColumnWidth(Me.dgvRaceLap, Me.dgvRaceLap.Columns("風速").Index, e.Column.Width)

        End If

    End Sub

#End Region

#Region "パネル[大会別成績]"
    ''' <summary>
    ''' Old bindings are cleared before new ones are added, because binding the same Text property
    ''' twice throws. The grid stays hidden until every control is set.
    ''' </summary>
    Private Sub SetpnlRace()
        Dim table As DataTable

        '---dgvRaceの設定----------------------------------------------------------------------------------
        Me.dgvRace.Visible = False
        'ラップタイム出力があれば
        '出力を行う
        If Settings.Instance.ViewLapFlag Then
            Me.scRaceView1.Panel2Collapsed = False
            ' The lap pane takes ViewLapHeight pixels from the bottom. For example, a height of
            ' 600 and a lap height of 150 put the splitter at 450.
            Me.scRaceView1.SplitterDistance = Me.scRaceView1.Height - Settings.Instance.ViewLapHeight()
        Else
            Me.scRaceView1.Panel2Collapsed = True
        End If

        ' Columns 0 to 6 hold player and registration data, and event columns start at 7.
        ' RowValidated and SetdgvRaceFilter both rely on this.
        Me.intFrozenIndex = 6

        '氏名の自動完成のためにDB内の氏名をここでもう一度設定し直す
        Me.acSource1.Clear()
        Me.acSource2.Clear()

        '---大会情報の設定---------------------------------------------------------------------------------
        '大会
        Me.txtRaceDetail1.DataBindings.Clear()
        '日付
        Me.txtRaceDetail2.DataBindings.Clear()
        '会場
        Me.txtRaceDetail3.DataBindings.Clear()

        ' The list is detached from its old table before it is reloaded and bound again below.
        Me.lbRaceName.DataSource = Nothing
        Me.lbRaceName.ValueMember = ""

        '---性別の設定-------------------------------------------------------------------------------------
        Me.cbRaceSex.Items.Clear()

        '大会情報は全てのタブでよく参照するため、フォームロード時にデータセットに読み込む
        table = GetTableFromName("大会情報")
        ' The list shows DefaultView, so competitions appear in date order.
        table.DefaultView.Sort = "日付"
        Me.lbRaceName.ValueMember = "大会ID"
        Me.lbRaceName.DisplayMember = "大会"
        Me.lbRaceName.DataSource = table

        ' All three boxes bind to the same table object as the list, so they share its position
        ' and show the selected competition.
        Me.txtRaceDetail1.DataBindings.Add(New Binding("Text", Me.lbRaceName.DataSource, "大会"))
        ' Formatting is enabled so the date value is shown as text.
        Me.txtRaceDetail2.DataBindings.Add(New Binding("Text", Me.lbRaceName.DataSource, "日付", True))
        Me.txtRaceDetail3.DataBindings.Add(New Binding("Text", Me.lbRaceName.DataSource, "会場"))

        ' The range runs from 1 January of MIN_YEAR to 31 December of MAX_YEAR. It is set before
        ' Value, because a saved RaceScope outside the range makes the Value assignment throw.
        Me.dtpRaceScope1.MinDate = Convert.ToDateTime(MIN_YEAR.ToString & "/01/01")
        Me.dtpRaceScope1.MaxDate = Convert.ToDateTime(MAX_YEAR.ToString & "/12/31")
        Me.dtpRaceScope2.MinDate = Convert.ToDateTime(MIN_YEAR.ToString & "/01/01")
        Me.dtpRaceScope2.MaxDate = Convert.ToDateTime(MAX_YEAR.ToString & "/12/31")
        Me.dtpRaceScope1.Value = Settings.Instance.RaceScope(0)
        Me.dtpRaceScope2.Value = Settings.Instance.RaceScope(1)

        '---性別の設定-------------------------------------------------------------------------------------
        '性別はすべてのタブで用いられる

        '性別マスタの取り込み
        table = GetTableFromName("性別マスタ")
        ' Index 0 means all. SetdgvRaceFilter uses the combo index as 性別ID, so index n matches ID
        ' n only if 性別マスタ rows come back in ID order starting at 1.
        Me.cbRaceSex.Items.Add("すべて")
        For Each row As DataRow In table.Rows
            Me.cbRaceSex.Items.Add(row("性別"))

        Next
        Me.cbRaceSex.SelectedIndex = 0

        '---選手リストの再取得------------------------------------------------------------------------------
        table = GetTableFromSQL("SELECT * FROM 選手マスタ ORDER BY 生年月日 DESC")
        ' Names from every player feed the autocomplete, youngest first, with duplicates skipped.
        ' acSource2 is cleared above but not refilled here.
        For Each row As DataRow In table.Rows
            If Not Me.acSource1.Contains(row("氏名")) Then
                Me.acSource1.Add(row("氏名"))

            End If
        Next

        ' This is called last, because SetdgvRaceFilter exits while cbRaceSex is still empty.
        Me.SetlbRaceNameFilter()
        'すべてのコントロールの設定が完了したのでdgvRaceを表示
        Me.dgvRace.Visible = True

    End Sub

    ''' <summary>
    ''' The date range becomes a row filter on the competition list's view, and then the selection
    ''' is reset.
    ''' </summary>
    Private Sub SetlbRaceNameFilter()
        Dim table As DataTable
        Dim filter As String

        '--大会情報のフィルタ------------------------------------------
        table = CType(Me.lbRaceName.DataSource, DataTable)
        'もし大会を表示期間を設定しなおしたなら
        filter = "日付 >= #" & Me.dtpRaceScope1.Value.ToString("yyyy/MM/dd") & "# AND 日付 <= #" & Me.dtpRaceScope2.Value.ToString("yyyy/MM/dd") & "#"
        ' Both dates are inclusive. For example, with 2020/04/01 to 2021/03/31, a competition
        ' held on 2021/03/31 is listed.
        table.DefaultView.RowFilter = filter

        '表示期間の変更により以前選択されていた大会が消されたとき(Index=-1)
        'または大会数が1であり現在のIndex=0であるときはSelectedIndexの値が変わらないため強制的に再描画を行わせる
        '成績情報データセットも再構成される
        If Me.lbRaceName.Items.Count <> 0 Then
            ' Going to -1 and then 0 forces a change even when the index was already 0. With an
            ' empty list, SelectedValue stays Nothing, which SetdgvRaceFilter treats as no
            ' competition selected.
            Me.lbRaceName.SelectedIndex = -1
            Me.lbRaceName.SelectedIndex = 0
        End If

    End Sub

    ''' <summary>
    ''' Rows are filtered by sex, and event columns are shown or hidden by the competition's events.
    ''' </summary>
    Private Sub SetdgvRaceFilter()
        Dim table As DataTable
        Dim filter As String
        Dim column As DataGridViewColumn
        Dim exists As Boolean
        Dim row As DataRow
        Dim index As Integer

        ' The new-row line appears only when a competition is selected, since each saved record
        ' needs its 大会ID.
        Me.dgvRace.AllowUserToAddRows = Me.lbRaceName.SelectedValue IsNot Nothing

        If Me.cbRaceSex.Items.Count = 0 Then Exit Sub
        'もしdgvRace.DataSourceが設定されていないなら
        'フィルタは実行しない
        If Me.dgvRace.DataSource Is Nothing Then Exit Sub

        '--フィルタの設定---------------------------------------------------------------
        table = CType(Me.dgvRace.DataSource, DataTable)
        'もしdgvRace.DataSourceが設定されているなら
        'フィルタを実行
        filter = ""
        ' The combo index is used as 性別ID. For example, index 2 gives 性別ID = 2, and index 0 leaves
        ' the filter empty so every row shows.
        If Me.cbRaceSex.SelectedIndex <> 0 Then filter &= "性別ID = " & Me.cbRaceSex.SelectedIndex.ToString
        table.DefaultView.RowFilter = filter

        '--大会が選択されているなら----------------------------------------------------
        If Me.lbRaceName.SelectedValue Is Nothing Then
            '面倒だがすべて非表示
            '新規登録列も非表示に
            Me.SetmiView(Me.dgvRace, Me.intFrozenIndex)
            ' With no competition selected, every view menu item is disabled, and all but the last
            ' two are checked. For example, with 10 items, items 0 to 7 are checked.
            For index = 0 To Me.miView.DropDownItems.Count - 1
                Me.miView.DropDownItems.Item(index).Enabled = False
                If index <= Me.miView.DropDownItems.Count - 3 Then CType(Me.miView.DropDownItems.Item(index), ToolStripMenuItem).Checked = True

            Next

        Else
            'もし大会が選択されているなら
            '一旦大会で開催されている競技情報を取り出しておく
            table = GetTableFromSQL("SELECT * FROM 開催競技DB LEFT JOIN 競技DB ON 開催競技DB.競技ID = 競技DB.競技ID WHERE 大会ID = " & Me.lbRaceName.SelectedValue.ToString)
            '大会で開催されている競技については表示のままに
            'それ以外については非表示に（選手マスタ列、登録機能列はそのまま）
            For Each column In Me.dgvRace.Columns
                '選手マスタ列と、登録行列は除く
                If column.Index <= Me.intFrozenIndex Then
                    ' Frozen player and registration columns keep their visibility.
                    Continue For

                End If
                exists = False
                For Each row In table.Rows
                    ' Columns are matched by header text against the event name 競技, not by ID. A
                    ' header absent from the held events hides that column.
                    If column.HeaderText = Convert.ToString(row("競技")) Then
                        exists = True
                        Exit For

                    End If

                Next

                column.Visible = exists
            Next
            ' This is called after the Visible flags are set, so it sees the final column state.
            Me.SetmiView(Me.dgvRace, Me.intFrozenIndex)

        End If

    End Sub

#End Region

#Region "パネル[グラフ出力]"
    '■■■パネル[グラフ出力]■■■
    '基本的にはグラフ出力のリアルタイム化
    '一般にdgvのコントロール操作でフォーカスとカレントセル、値の変更と確定を扱う場合
    '動作がおかしなことになるため、これを処理するコードがみられます
    'しかしグラフのリアルタイム化ではあくまでビューのみの変更であり値の更新は必要ないため
    '判定の必要はありません
    'よってグラフのリアルタイム化において
    'チェックボックス==>セルの値更新==>セルのペイント実行のイベントループを切ってやればいいだけです

    Private Sub pnlGraph_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlGraph.VisibleChanged
        '描画
        If Me.pnlGraph.Visible Then Me.SetpnlGraph()

    End Sub

    ''' <summary>
    ''' Changing the group and changing the sex both rerun the same name filter.
    ''' </summary>
    Private Sub cbGraphGroup_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbGraphGroup.SelectedValueChanged
        Me.SetdgvGraphNameFilter()

    End Sub

    Private Sub cbGraphSex_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbGraphSex.SelectedIndexChanged
        Me.SetdgvGraphNameFilter()

    End Sub

    '選択されたチェックボックスと同じ状態のチェックボックスが選手DBの行順にすべてセットされる
    Private Sub CheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The sender check box copies its state to every row's チェック cell. The current cell is
        ' saved and cleared so no cell is being edited while values change, and it is restored
        ' afterwards.
        Dim currentCell As DataGridViewCell
        Dim row As DataGridViewRow
        Dim c As CheckBox

        'マウス操作によるコントロールのさわりをなしにする

        'カレントを一旦預けておく
        currentCell = Me.dgvGraphName.CurrentCell

        'カレントセルが同期してしまうので、同期を明示的に解除する
        Me.dgvGraphName.CurrentCell = Nothing

        c = CType(sender, CheckBox)
        ' boolGraphRefresh is cleared for the bulk update and restored afterwards, and a single
        ' Refresh follows.
        Me.boolGraphRefresh = False
        '全てのチェックボックスをselectedChangeと同じものに変える
        For Each row In Me.dgvGraphName.Rows
            'この操作による選択行の変更にはまちかまえる必要がない
            'それらすべてのマイイベントを先取りしてフォーカスをいじる必要がない
            row.Cells("チェック").Value = c.Checked
        Next
        Me.boolGraphRefresh = True

        '更新が完了したならカレントセルと再同期しておく
        Me.dgvGraphName.CurrentCell = currentCell
        ' Focus goes back to the grid once the current cell is restored.
        Me.dgvGraphName.Select()

        '描画
        Me.picGraphView.Refresh()

    End Sub

    ' Mono's check box cell is toggled by a click (or Space) without CurrentCellDirtyStateChanged; CellContentClick
    ' follows the toggle there, and comes in .NET once the check is committed (then nothing is dirty).
    Private Sub dgvGraphName_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgvGraphName.CurrentCellDirtyStateChanged, dgvGraphName.CellContentClick
        'チェックボックスが押された時点でのDirty状態を通常状態に変更する
        If Me.dgvGraphName.CurrentCell.ColumnIndex = Me.dgvGraphName.Columns("チェック").Index AndAlso Me.dgvGraphName.IsCurrentCellDirty Then
            'これを実行しなければ
            '現在のセルに含まれる値が変更されたことを通知する前に
            'セルを含む列がソートされてしまいます
            Me.dgvGraphName.CommitEdit(DataGridViewDataErrorContexts.Commit)

        End If

    End Sub

    ''' <summary>
    ''' Check edits are committed as soon as they are made, so this fires right away and the graph
    ''' redraws.
    ''' </summary>
    Private Sub dgvGraphName_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvGraphName.CellValueChanged
        '描画
        Me.picGraphView.Refresh()

    End Sub

    ''' <summary>
    ''' The colour column is rebuilt for the new row order with boolGraphRefresh cleared, followed
    ''' by one redraw.
    ''' </summary>
    Private Sub dgvGraphName_Sorted(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgvGraphName.Sorted
        '現在選択されている色だけ描画を止める
        Me.boolGraphRefresh = False
        Me.SetdgvGraphNameColorColumn()
        Me.boolGraphRefresh = True

        '描画
        Me.picGraphView.Refresh()

    End Sub

    ''' <summary>
    ''' Header cells and other columns paint normally. A colour cell's value is a colour name, drawn
    ''' as a swatch inset 5 px on each side, so a 100×22 cell gets a 90×12 fill.
    ''' </summary>
    Private Sub dgvGraphName_CellPainting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) Handles dgvGraphName.CellPainting
        If e.RowIndex < 0 Or e.ColumnIndex <> Me.dgvGraphName.Columns("色").Index Then
            Exit Sub
        Else
            ' And Not removes ContentForeground from the flags, so the name text is not drawn
            ' under the swatch.
            e.Paint(e.ClipBounds, DataGridViewPaintParts.All And Not DataGridViewPaintParts.ContentForeground)
            Dim rect As Rectangle = e.CellBounds
            rect.Inflate(-5, -5)
            Using br As New SolidBrush(Color.FromName(e.Value.ToString))
                e.Graphics.FillRectangle(br, rect)
            End Using
            ' Handled stops the grid from painting over the swatch.
            e.Handled = True

        End If

    End Sub

    '記録はフォーマットが決まっている
    'xx:xx:xxの形式で入力されていること
    Private Sub mtxtGraphRecord_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles mtxtGraphRecord1.Validating, mtxtGraphRecord2.Validating
        Dim mtxt As MaskedTextBox
        Dim hour, minute, second, subSecond As String
        Dim truncatedValue As String


        ' Fields are read at fixed positions: character 0, characters 2 to 3, characters 5 to 6,
        ' and character 8 onward. For example, 1:23:45.67 yields 1, 23, 45 and 67, and the
        ' truncated value 1:23:45.00.
        mtxt = CType(sender, MaskedTextBox)
        hour = mtxt.Text.Substring(0, 1)
        minute = mtxt.Text.Substring(2, 2)
        second = mtxt.Text.Substring(5, 2)
        subSecond = mtxt.Text.Substring(8)

        '何分何秒00に設定
        truncatedValue = mtxt.Text.Substring(0, 8) & "00"

        '(x):xx:xx[.xx]の形式になっていなかったら
        '(x->分,xx->秒)
        If Not IsInteger(hour) Or Not IsInteger(minute) Or Not IsInteger(second) Or Not IsInteger(subSecond) Then
            ' Cancel keeps focus in the box until its text parses.
            MessageBox.Show("記録の入力が正しくありません。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            e.Cancel = True

            '(x):xx:xx[.xx]の形式にはなっていても60分や60秒などになっていると
        ElseIf Convert.ToInt32(minute) >= 60 Or Convert.ToInt32(second) >= 60 Or Convert.ToInt32(subSecond) >= 100 Then
            ' Minutes and seconds must be below 60.
            MessageBox.Show("記録の入力が正しくありません。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            e.Cancel = True

            '入力が上限値と下限値で同じになっていると
        ElseIf mtxt Is Me.mtxtGraphRecord1 And truncatedValue = Me.mtxtGraphRecord2.Text Or mtxt Is Me.mtxtGraphRecord2 And truncatedValue = Me.mtxtGraphRecord1.Text Then
            ' In VB, And binds tighter than Or, so each box's truncated value is compared with the
            ' other box's current text. Equal bounds are rejected.
            MessageBox.Show("記録の入力が正しくありません。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            e.Cancel = True

        Else
            '何分何秒00に設定
            mtxt.Text = truncatedValue

            ' Painted once Validated has saved the text, which the graph is drawn from.
            Me.picGraphView.Invalidate()

        End If

    End Sub

    ''' <summary>
    ''' Validated fires only when Validating was not cancelled, so only accepted values reach
    ''' Settings, which is written to its file on every change.
    ''' </summary>
    Private Sub mtxtGraphRecord1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles mtxtGraphRecord1.Validated
        Settings.Instance.GraphRecord(0) = Me.mtxtGraphRecord1.Text
        Settings.SaveToBinaryFile()

    End Sub

    ''' <summary>
    ''' This is the same as for the first box, stored at index 1.
    ''' </summary>
    Private Sub mtxtGraphRecord2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles mtxtGraphRecord2.Validated
        Settings.Instance.GraphRecord(1) = Me.mtxtGraphRecord2.Text
        Settings.SaveToBinaryFile()

    End Sub
#End Region


End Class
