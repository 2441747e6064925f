' Saves edits made in the per-athlete record grid back to the OleDb database, and sets up and
' filters the individual view. When a grid row is validated, master rows for the venue and meet
' are written first, and any new identity values are put back into the row. Then each event column
' after the frozen columns is written to the record table as an insert, update or delete.
' SetpnlIndivisual fills the lists, bindings, date pickers and autocomplete sources, and sets
' intFrozenIndex, which both the save loop and SetdgvIndivisualFilter rely on. The race-scope
' pickers keep start no later than end and persist both values.
Imports System.Data.OleDb

Partial Public Class frmMain
    Inherits Form




    ''' <summary>
    ''' The row written is the one whose 大会ID equals intKeyID, found through the table and not
    ''' through e.RowIndex. Nothing is written when that row is absent or still Unchanged.
    ''' </summary>
    Private Sub dgvIndivisual_RowValidated(sender As Object, e As DataGridViewCellEventArgs) Handles dgvIndivisual.RowValidated

        Dim objDT As DataTable
        Dim drs() As DataRow
        Dim oleCon As OleDbConnection
        Dim oleCmd As OleDbCommand

        objDT = dgvIndivisual.DataSource
        ' For a meet not yet stored the key is negative, for example -1, so the filter reads "大会ID
        ' = -1".
        drs = objDT.Select("大会ID = " & intKeyID.ToString)

        If drs.Length = 0 Then
            Exit Sub
        End If

        ' AcceptChanges at the end of this handler returns the row to Unchanged, so validating the
        ' same row again without a new edit writes nothing.
        If drs(0).RowState = DataRowState.Unchanged Then Exit Sub

        oleCon = New OleDbConnection(Provider)

        Using oleCon
            oleCmd = oleCon.CreateCommand

            Using oleCmd

                Dim strRecordID As String ' 記録ID
                Dim strEvent As String ' 競技ID
                Dim intEvent As Integer '  競技ID

                Dim objDT1 As DataTable

                Dim objDT2 As DataTable

                Dim intColumn As Integer ' Loop用

                ' Every command below shares this one open connection. GetIdentity is handed the
                ' same connection so it can read the identity produced by the insert just executed
                ' on it.
                oleCon.Open()

                If drs(0).RowState = DataRowState.Added Then ' ADD処理

                    ' A negative 会場ID marks a venue typed in but not yet in 会場マスタ. It must be
                    ' inserted and its real ID written back before the meet insert, because that
                    ' statement embeds 会場ID directly.
                    If drs(0).Item("会場ID") < 0 Then
                        ' 会場新規登録
                        oleCmd.CommandText = "INSERT INTO 会場マスタ" & _
                                " (会場, 登録日時, 登録者ID) VALUES (?, #" & _
                                Now.ToString & "#, " & _
                                strUserID & ")"
                        oleCmd.Parameters.Clear()
                        oleCmd.Parameters.AddWithValue("@会場", drs(0).Item("会場").ToString)

                        oleCmd.ExecuteNonQuery()
                        oleCmd.Parameters.Clear()

                        ' 会場ID再設定
                        drs(0).Item("会場ID") = GetIdentity(oleCon)

                    End If

                    ' A negative 大会ID marks a new meet. After the insert, the real ID replaces the
                    ' placeholder, and one 開催競技DB row is added per event.
                    If drs(0).Item("大会ID") < 0 Then

                        '新規開催日別の開催競技登録
                        oleCmd.CommandText = "INSERT INTO 大会マスタ" & _
                             " (大会, 日付, 会場ID, 登録日時, 登録者ID) VALUES (?, #" & _
                             drs(0).Item("日付").ToString & "#, " & _
                             drs(0).Item("会場ID").ToString & ", #" & _
                             Now.ToString & "#, " & _
                             strUserID & ")"
                        oleCmd.Parameters.Clear()
                        oleCmd.Parameters.AddWithValue("@大会", drs(0).Item("大会").ToString)

                        oleCmd.ExecuteNonQuery()
                        oleCmd.Parameters.Clear()

                        ' 大会ID再設定
                        drs(0).Item("大会ID") = GetIdentity(oleCon)

                        ' Each event ID in Settings.Instance.RaceView becomes a 開催競技DB row for the
                        ' new meet. These statements carry no parameters, since the list was
                        ' cleared just before.
                        For Each intEvent In Settings.Instance.RaceView ' 開催競技登録
                            oleCmd.CommandText = "INSERT INTO 開催競技DB" &
                                                 " (大会ID, 競技ID, 登録日時, 登録者ID) VALUES (" & _
                                                 drs(0).Item("大会ID").ToString & ", " & _
                                                 intEvent.ToString & ", #" & _
                                                 Now.ToString & "#, " & _
                                                 strUserID & ")"

                            oleCmd.ExecuteNonQuery()

                        Next

                    Else

                        ' The added row points at an existing meet. The stored master row is
                        ' compared with the grid values, and 大会マスタ is updated only when 大会, 日付 or
                        ' 会場ID differs. Rows(0) expects the ID to exist.
                        objDT1 = GetTableFromSQL("SELECT * FROM 大会マスタ WHERE 大会ID = " & drs(0).Item("大会ID").ToString)

                        If Not (objDT1.Rows(0).Item("大会") = drs(0).Item("大会") And _
                            objDT1.Rows(0).Item("日付") = drs(0).Item("日付") And _
                            objDT1.Rows(0).Item("会場ID") = drs(0).Item("会場ID")) Then

                            '開催日変更
                            oleCmd.CommandText = "UPDATE 大会マスタ SET 大会 = ?, " & _
                                                " 日付 = #" & _
                                                drs(0).Item("日付").ToString & "#, 会場ID = " & _
                                                drs(0).Item("会場ID").ToString & _
                                                ", 登録日時 = #" & DateAndTime.Now.ToString & _
                                                "#, 登録者ID = " & strUserID & _
                                                " WHERE 大会ID = " & drs(0).Item("大会ID").ToString
                            ' The only placeholder is the meet name; date, venue ID, timestamp and
                            ' user ID are concatenated into the text.
                            oleCmd.Parameters.Clear()
                            oleCmd.Parameters.AddWithValue("@大会", drs(0).Item("大会").ToString)

                            oleCmd.ExecuteNonQuery()
                            oleCmd.Parameters.Clear()
                        End If

                    End If

                ElseIf drs(0).RowState = DataRowState.Modified Then ' Modified処理

                    'MODIFIED処理
                    'Version Original 対象フィールド比較
                    If Not (drs(0).Item("大会").Equals(drs(0).Item("大会", DataRowVersion.Original)) And _
                        drs(0).Item("日付").Equals(drs(0).Item("日付", DataRowVersion.Original)) And _
                        drs(0).Item("会場ID").Equals(drs(0).Item("会場ID", DataRowVersion.Original))) Then

                        ' This branch runs only when 大会, 日付 or 会場ID differs from the row's
                        ' Original version. It then repeats the venue and meet steps of the Added
                        ' branch, so a changed venue or meet name can create new master rows for
                        ' an existing grid row.
                        If drs(0).Item("会場ID") < 0 Then
                            ' 会場新規登録
                            oleCmd.CommandText = "INSERT INTO 会場マスタ" &
                                                 " (会場, 登録日時, 登録者ID) VALUES (?, #" &
                                                 Now.ToString & "#, " &
                                                 strUserID & ")"
                            oleCmd.Parameters.Clear()
                            oleCmd.Parameters.AddWithValue("@会場", drs(0).Item("会場").ToString)

                            oleCmd.ExecuteNonQuery()
                            oleCmd.Parameters.Clear()

                            ' 会場ID再設定
                            drs(0).Item("会場ID") = GetIdentity(oleCon)

                        End If


                        ' The edited row now names a meet that is not stored. It gets a new 大会マスタ
                        ' row, the returned identity, and its own 開催競技DB rows, just like an added
                        ' row.
                        If drs(0).Item("大会ID") < 0 Then
                            'Record Added

                            ' 大会新規登録
                            oleCmd.CommandText = "INSERT INTO 大会マスタ" & _
                                 " (大会, 日付, 会場ID, 登録日時, 登録者ID) VALUES (?, #" & _
                                drs(0).Item("日付").ToString & "#, " & _
                                 drs(0).Item("会場ID").ToString & ", #" & _
                                                 Now.ToString & "#, " & _
                                                 strUserID & ")"
                            oleCmd.Parameters.Clear()
                            oleCmd.Parameters.AddWithValue("@大会", drs(0).Item("大会").ToString)

                            oleCmd.ExecuteNonQuery()
                            oleCmd.Parameters.Clear()

                            ' 大会ID再設定
                            drs(0).Item("大会ID") = GetIdentity(oleCon)

                            ' 開催競技再設定
                            For Each intEvent In Settings.Instance.RaceView ' 開催競技登録

                                oleCmd.CommandText = "INSERT INTO 開催競技DB" &
                                                     " (大会ID, 競技ID, 登録日時, 登録者ID) VALUES (" & _
                                                     drs(0).Item("大会ID").ToString & ", " & _
                                                     intEvent.ToString & ", #" & _
                                                     Now.ToString & "#, " & _
                                                     strUserID & ")"

                                oleCmd.ExecuteNonQuery()

                            Next


                        Else
                            'Record Updated

                            objDT2 = GetTableFromSQL("SELECT * FROM 大会マスタ WHERE 大会ID = " & drs(0).Item("大会ID").ToString)


                            ' Same check as in the Added branch: 大会マスタ is rewritten only if the
                            ' database copy differs from the edited values.
                            If Not (objDT2.Rows(0).Item("大会") = drs(0).Item("大会") And _
                                objDT2.Rows(0).Item("日付") = drs(0).Item("日付") And _
                                objDT2.Rows(0).Item("会場ID") = drs(0).Item("会場ID")) Then

                                oleCmd.CommandText = "UPDATE 大会マスタ SET 大会 = ?, " & _
                                    " 日付 = #" & _
                                    drs(0).Item("日付").ToString & "#, 会場ID = " & _
                                    drs(0).Item("会場ID").ToString & ", 登録日時 = #" & _
                                    Now.ToString & "#, 登録者ID = " & strUserID & _
                                    " WHERE 大会ID = " & drs(0).Item("大会ID").ToString
                                oleCmd.Parameters.Clear()
                                oleCmd.Parameters.AddWithValue("@大会", drs(0).Item("大会").ToString)

                                oleCmd.ExecuteNonQuery()
                                oleCmd.Parameters.Clear()

                            End If


                        End If

                        ' If the meet ID changed (say Original 12, now 40), this athlete's 記録DB
                        ' rows move from 12 to 40. The per-event updates below filter on the
                        ' current 大会ID and would otherwise match nothing.
                        If Not drs(0).Item("大会ID").Equals(drs(0).Item("大会ID", DataRowVersion.Original)) Then

                            oleCmd.CommandText = "UPDATE 記録DB SET 大会ID = " & _
                                                 drs(0).Item("大会ID").ToString & _
                                                 " WHERE 選手ID = " & _
                                                 drs(0).Item("選手ID").ToString & _
                                                 " AND 大会ID = " & _
                                                 drs(0).Item("大会ID", DataRowVersion.Original).ToString

                            oleCmd.ExecuteNonQuery()

                        End If

                    End If

                End If

                ' Columns 0 to intFrozenIndex hold fixed fields; with intFrozenIndex = 5, event
                ' columns start at 6. RowState is still Added or Modified here, because
                ' AcceptChanges runs only after this loop.
                For intColumn = intFrozenIndex + 1 To objDT.Columns.Count - 1 '競技毎処理

                    strEvent = objDT.Columns.Item(intColumn).ColumnName ' ColumnName = 競技ID(カラム数可変)


                    If drs(0).RowState = DataRowState.Added Then ' Record Added 処理

                        ' In an added row only filled cells become records; empty event cells
                        ' write nothing.
                        If drs(0)(intColumn) IsNot DBNull.Value Then

                            'INSERT SQL文作成
                            oleCmd.CommandText = "INSERT INTO 記録DB" & _
                                " (選手ID, 大会ID, 競技ID, 記録, 登録日時, 登録者ID) VALUES (" & _
                                drs(0).Item("選手ID").ToString & ", " & _
                                drs(0).Item("大会ID").ToString & ", " & _
                                strEvent & ", ?, #" & _
                                DateAndTime.Now.ToString & "#, " & _
                                strUserID & ")"

                            oleCmd.Parameters.Clear()
                            oleCmd.Parameters.AddWithValue("@記録", drs(0).Item(intColumn))
                            oleCmd.ExecuteNonQuery()
                            oleCmd.Parameters.Clear()

                        End If


                    ElseIf drs(0).RowState = DataRowState.Modified Then ' Record Modifies 処理

                        ' Cells whose value matches the Original version are skipped; two DBNull
                        ' values also count as equal.
                        If drs(0).Item(intColumn).Equals(drs(0).Item(intColumn, DataRowVersion.Original)) Then
                            Continue For
                        End If

                        ' A cleared cell removes its record. The 記録ID is looked up by athlete,
                        ' meet and event, then both the record and its lap times are deleted by
                        ' that ID.
                        If drs(0)(intColumn) Is DBNull.Value Then

                            oleCmd.CommandText = "SELECT 記録ID FROM 記録DB WHERE 選手ID = " &
                                drs(0).Item("選手ID").ToString() &
                                " AND 大会ID = " & drs(0).Item("大会ID").ToString &
                                " AND 競技ID = " & strEvent

                            ' ExecuteScalar yields the first column of the first row, and
                            ' Convert.ToString turns Nothing into an empty string.
                            strRecordID = Convert.ToString(oleCmd.ExecuteScalar())

                            '記録 -> DBNullの場合
                            oleCmd.CommandText = "DELETE FROM 記録DB WHERE 記録ID = " & strRecordID
                            oleCmd.ExecuteNonQuery()
                            ' Lap times are tied to the record only through 記録ID, so they are
                            ' deleted with the same value.
                            oleCmd.CommandText = "DELETE FROM ラップタイムDB WHERE 記録ID = " & strRecordID
                            oleCmd.ExecuteNonQuery()

                        ElseIf drs(0)(intColumn, DataRowVersion.Original) Is DBNull.Value Then

                            '元の値がDBNullの場合

                            ' INSERT SQL文作成

                            oleCmd.CommandText = "INSERT INTO 記録DB" & _
                                                " (選手ID, 大会ID, 競技ID, 記録, 登録日時, 登録者ID) VALUES (" & _
                                                drs(0).Item("選手ID").ToString & ", " & _
                                                drs(0).Item("大会ID").ToString & ", " & _
                                                strEvent & ", ?, #" & _
                                                DateAndTime.Now.ToString & "#, " & _
                                                strUserID & ")"
                            ' Reached when the cell was DBNull before the edit, so no record row
                            ' exists yet and one is inserted with the new value as the single
                            ' parameter.
                            oleCmd.Parameters.Clear()
                            oleCmd.Parameters.AddWithValue("@記録", drs(0).Item(intColumn))

                            oleCmd.ExecuteNonQuery()
                            oleCmd.Parameters.Clear()

                        Else

                            ' Both the old and the new value are present, so the existing record
                            ' for this athlete, meet and event gets the new value.
                            oleCmd.CommandText = "UPDATE 記録DB SET 記録 = ?" & _
                                " WHERE 選手ID = " & _
                                drs(0).Item("選手ID").ToString & _
                                " AND 大会ID = " & _
                                drs(0).Item("大会ID").ToString & _
                                " AND 競技ID = " & strEvent
                            oleCmd.Parameters.Clear()
                            oleCmd.Parameters.AddWithValue("@記録", drs(0).Item(intColumn))

                            oleCmd.ExecuteNonQuery()
                            oleCmd.Parameters.Clear()


                        End If

                    End If

                Next

                ' 処理後に大会名、会場名を更新
                If e.ColumnIndex = dgvIndivisual.Columns("大会").Index Then
                    ' 大会名がNullでない場合
                    If Not drs(0).Item("大会") Is DBNull.Value Then
                        ' 大会名がすでに登録されていない場合
                        If Not acSource1.Contains(CType(drs(0).Item("大会"), String)) Then


                            ' 大会名追加
                            acSource1.Add(drs(0).Item("大会"))

                        End If
                    End If
                End If

                ' Only the column being edited when validation fired can add a name to the
                ' autocomplete sources. Null names and names already present are not added.
                If e.ColumnIndex = dgvIndivisual.Columns("会場").Index Then
                    ' 会場名がNullでない場合
                    If Not drs(0).Item("会場") Is DBNull.Value Then
                        ' 会場名がすでに登録されていない場合
                        If Not acSource2.Contains(drs(0).Item("会場")) Then
                            acSource2.Add(drs(0).Item("会場"))
                        End If
                    End If
                End If


                tsStatusLabel.Text = ""
                ' After this the row's current values become its Original version, including any
                ' new 大会ID or 会場ID. Later Modified comparisons are therefore made against what was
                ' just saved.
                drs(0).AcceptChanges()
                oleCon.Close()

            End Using
        End Using

    End Sub
    ''' <summary>
    ''' The Delete key is routed to the context-menu delete item. Cancelling stops the grid from
    ''' removing the row itself, so rows go away only through that item's handler.
    ''' </summary>
    Private Sub dgvIndivisual_UserDeletingRow(sender As Object, e As DataGridViewRowCancelEventArgs) Handles dgvIndivisual.UserDeletingRow
        '(DeleteKey) -> Rowの削除処理へ
        Call cmsRowDelete.PerformClick()

        e.Cancel = True ' reset
    End Sub

    ''' <summary>
    ''' Ignored until the group list is bound, and for 風速 and every column left of it. For later
    ''' columns, SetColumnWidth gets the 風速 index and the new width.
    ''' </summary>
    Private Sub dgvIndivisualLap_ColumnWidthChanged(sender As Object, e As DataGridViewColumnEventArgs) Handles dgvIndivisualLap.ColumnWidthChanged
        If cbIndivisualGroup.DataSource Is Nothing Then Exit Sub
        If e.Column.Index <= dgvIndivisualLap.Columns("風速").Index Then Exit Sub

        SetColumnWidth(dgvIndivisualLap, dgvIndivisualLap.Columns("風速").Index, e.Column.Width)


    End Sub

    ''' <summary>
    ''' Everything bound before is cleared first. Calling this again does not stack bindings, which
    ''' would fail because Add rejects a second binding for the same property.
    ''' </summary>
    Private Sub SetpnlIndivisual()

        Dim row1, row2 As DataRow
        Dim objDateNow As DateTime
        Dim objDT As DataTable

        ' Initialized
        dgvIndivisual.Visible = False
        ' The lap panel is hidden when ViewLapFlag is off. The splitter leaves the lower panel
        ' ViewLapHeight tall, for example a height of 600 and 200 give a distance of 400.
        scIndivisualView1.Panel2Collapsed = Not Settings.Instance.ViewLapFlag
        scIndivisualView1.SplitterDistance = scIndivisualView1.Height - Settings.Instance.ViewLapHeight

        ' Columns 0 to 5 are fixed fields and event columns start at 6; the save loop and the view
        ' menu index both depend on this value.
        intFrozenIndex = 5

        acSource1.Clear()
        acSource2.Clear()

        Call txtIndivisualDetail1.DataBindings.Clear()
        Call txtIndivisualDetail2.DataBindings.Clear()
        Call txtIndivisualDetail3.DataBindings.Clear()
        Call txtIndivisualDetail4.DataBindings.Clear()

        cbIndivisualGroup.DataSource = Nothing
        cbIndivisualGroup.ValueMember = ""
        cbIndivisualSex.Items.Clear()

        lbIndivisualName.DataSource = Nothing
        lbIndivisualName.ValueMember = ""

        ' DateTime Initialize
        ' 有効値区間 0001/01/01 00:00:00 to 9999/12/31 23:59:59
        objDateNow = Now


        dtpIndivisualScope1.MinDate = Convert.ToDateTime(MIN_YEAR.ToString & "/01/01")
        dtpIndivisualScope1.MaxDate = Convert.ToDateTime(MAX_YEAR.ToString & "/12/31")

        dtpIndivisualScope2.MinDate = Convert.ToDateTime(MIN_YEAR.ToString & "/01/01")
        dtpIndivisualScope2.MaxDate = Convert.ToDateTime(MAX_YEAR.ToString & "/12/31")

        ' The pickers' range is set before their values, since a value outside MinDate and MaxDate
        ' is rejected.
        dtpIndivisualScope1.Value = Settings.Instance.IndivisualScope(0)
        dtpIndivisualScope2.Value = Settings.Instance.IndivisualScope(1)

        lbIndivisualName.ValueMember = "選手ID"
        lbIndivisualName.DisplayMember = "氏名"
        ' ValueMember and DisplayMember are set before DataSource so the list shows names as soon
        ' as it is bound.
        lbIndivisualName.DataSource = GetTableFromName("選手情報")

        ' The four text boxes bind to the same table as the list, so they share its position and
        ' show whichever athlete is selected.
        Call txtIndivisualDetail1.DataBindings.Add(New Binding("Text", lbIndivisualName.DataSource, "氏名"))
        Call txtIndivisualDetail2.DataBindings.Add(New Binding("Text", lbIndivisualName.DataSource, "ﾌﾘｶﾞﾅ"))
        Call txtIndivisualDetail3.DataBindings.Add(New Binding("Text", lbIndivisualName.DataSource, "生年月日", True)) ' Binding 書式設定
        Call txtIndivisualDetail4.DataBindings.Add(New Binding("Text", lbIndivisualName.DataSource, "性別"))


        objDT = GetTableFromName("性別マスタ")
        ' "すべて" sits at index 0 and means no sex filter. SetlbIndivisualNameFilter uses the
        ' selected index itself as 性別ID, so the second row of 性別マスタ added here (index 2) filters
        ' on 性別ID = 2.
        cbIndivisualSex.Items.Add("すべて")
        For Each row1 In objDT.Rows
            cbIndivisualSex.Items.Add(row1("性別"))
        Next

        cbIndivisualSex.SelectedIndex = 0

        cbIndivisualGroup.ValueMember = "グループID"
        cbIndivisualGroup.DisplayMember = "グループ"
        cbIndivisualGroup.DataSource = GetTableFromName("グループマスタ")


        ' Meets come newest first, so the autocomplete keeps names in that order, and a name
        ' repeated across meets is added once.
        objDT = GetTableFromSQL("SELECT * FROM 大会マスタ ORDER BY 日付 DESC")

        For Each row1 In objDT.Rows
            If Not acSource1.Contains(CType(row1("大会"), String)) Then
                acSource1.Add(CType(row1("大会"), String))
            End If
        Next

        objDT = GetTableFromName("会場マスタ")

        For Each row2 In objDT.Rows
            ' Venue names are added without a duplicate check, unlike meet names.
            acSource2.Add(row2("会場"))
        Next

        dgvIndivisual.Visible = True

    End Sub

    Private Sub SetlbIndivisualNameFilter()

        Dim strFilter As String
        Dim objDT As DataTable

        ' Exits before SetpnlIndivisual has bound the group list or filled the sex list.
        If cbIndivisualGroup.SelectedValue Is Nothing Or cbIndivisualSex.Items.Count = 0 Then Exit Sub

        objDT = lbIndivisualName.DataSource

        ' strFilter is never empty at this point, so the check below always adds " AND ".
        strFilter = "グループID = " & cbIndivisualGroup.SelectedValue.ToString

        ' With group 3 and sex index 2 the filter becomes "グループID = 3 AND 性別ID = 2"; index 0
        ' leaves only the group condition.
        If cbIndivisualSex.SelectedIndex <> 0 Then
            If strFilter <> "" Then strFilter &= " AND "
            strFilter &= "性別ID = " & cbIndivisualSex.SelectedIndex.ToString
        End If

        objDT.DefaultView.RowFilter = strFilter

        If lbIndivisualName.Items.Count <> 0 Then
            lbIndivisualName.SelectedIndex = -1
            ' Going through -1 means selecting 0 is a real change even when 0 was already
            ' selected, so anything following the selection is refreshed.
            lbIndivisualName.SelectedIndex = 0
        End If

    End Sub

    Private Sub SetdgvIndivisualFilter()

        Dim objDT As DataTable
        Dim dr As DataRow
        Dim col As DataGridViewColumn
        Dim boolVisible As Boolean
        Dim intIndex As Integer

        ' New grid rows can be entered only while an athlete is selected.
        dgvIndivisual.AllowUserToAddRows = Not lbIndivisualName.SelectedValue Is Nothing

        If dgvIndivisual.DataSource Is Nothing Then Exit Sub

        objDT = dgvIndivisual.DataSource
        ' Both dates are inclusive. With an end date of 2024/03/31, a meet on that day is
        ' shown.
        objDT.DefaultView.RowFilter = "日付 >= #" & dtpIndivisualScope1.Value.ToString("yyyy/MM/dd") & "# AND 日付 <= #" & dtpIndivisualScope2.Value.ToString("yyyy/MM/dd") & "#"

        If lbIndivisualName.SelectedValue Is Nothing Then
            ' Disabled
            For intIndex = 0 To miView.DropDownItems.Count - 1
                miView.DropDownItems(intIndex).Enabled = False
                If intIndex <= miView.DropDownItems.Count - 3 Then
                    DirectCast(miView.DropDownItems(intIndex), ToolStripMenuItem).Checked = True
                End If
            Next
        Else
            ' Enabled
            For intIndex = 0 To miView.DropDownItems.Count - 1
                miView.DropDownItems(intIndex).Enabled = True
            Next
            ' Gives the events this athlete is set to display, with their names from 競技DB.
            objDT = GetTableFromSQL("SELECT * FROM 表示競技DB LEFT JOIN 競技DB ON 表示競技DB.競技ID = 競技DB.競技ID WHERE 選手ID = " & lbIndivisualName.SelectedValue.ToString)


            For Each col In dgvIndivisual.Columns ' 競技をループ

                If col.Index <= intFrozenIndex Then Continue For ' 固定項目をスキップ

                boolVisible = False

                For Each dr In objDT.Rows
                    ' Columns are matched to events by header text against the 競技 name, not by ID.
                    If col.HeaderText = Convert.ToString(dr("競技")) Then
                        boolVisible = True
                        Exit For
                    End If

                Next

                ' 表示・非表示
                col.Visible = boolVisible
                ' Menu item index is column index minus intFrozenIndex minus 1, so column 6 maps
                ' to item 0; the menu must list events in column order.
                DirectCast(miView.DropDownItems(col.Index - intFrozenIndex - 1), ToolStripMenuItem).Checked = boolVisible


            Next

        End If

    End Sub


    Private Sub pnlRace_VisibleChanged(sender As Object, e As EventArgs) Handles pnlRace.VisibleChanged
        If pnlRace.Visible Then
            ' The race panel is rebuilt each time it becomes visible.
            Call SetpnlRace()
        End If
    End Sub

    Private Sub dtpRaceScope1_ValueChanged(sender As Object, e As EventArgs) Handles dtpRaceScope1.ValueChanged

        ' If the start passes the end, the end is moved up. That assignment raises dtpRaceScope2's
        ' handler, which then finds the order valid and also refreshes and saves.
        If dtpRaceScope1.Value > dtpRaceScope2.Value Then dtpRaceScope2.Value = dtpRaceScope1.Value

        Call SetlbRaceNameFilter()

        ' Change
        Settings.Instance.RaceScope(0) = dtpRaceScope1.Value
        ' The settings file is rewritten on every change to either picker.
        Settings.SaveToBinaryFile()

    End Sub

    Private Sub dtpRaceScope2_ValueChanged(sender As Object, e As EventArgs) Handles dtpRaceScope2.ValueChanged

        ' Mirror of the start handler: an end before the start pulls the start back to it.
        If dtpRaceScope1.Value > dtpRaceScope2.Value Then dtpRaceScope1.Value = dtpRaceScope2.Value

        Call SetlbRaceNameFilter()

        ' Change
        Settings.Instance.RaceScope(1) = dtpRaceScope2.Value
        Settings.SaveToBinaryFile()


    End Sub


End Class
