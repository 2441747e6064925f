' Edits one race's results in a grid. Choosing a race in lbRaceName builds a crosstab with one row
' per athlete and one pivoted column per event, and the other handlers keep that grid, the lap
' grid and the sex filter in step. Columns up to intFrozenIndex hold athlete fields and later
' columns hold event records. That split decides how a cell is parsed and validated, and whether a
' lap lookup runs. Each move of the current cell sets dgvRaceLap.Tag to a record ID or "-1" before
' SetdgvLapData runs. Editing athlete fields resolves the athlete against 選手マスタ, or marks the row
' with 選手ID -1 as a new athlete.
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    Private Sub lbRaceName_SelectedValueChanged(sender As System.Object, e As System.EventArgs) Handles lbRaceName.SelectedValueChanged
        ' Both are cleared before the selection check, so an empty selection leaves an empty grid
        ' instead of the previous race's data.
        dgvRace.Columns.Clear()
        dgvRace.DataSource = Nothing

        If lbRaceName.SelectedValue Is Nothing Then
            Exit Sub
        End If

        Dim strSQL As String
        ' This is an Access crosstab query: each group of athlete fields becomes one row, and each
        ' 競技ID becomes a column holding FIRST(記録) for that athlete and event.
        strSQL = "TRANSFORM FIRST(記録DB.記録) SELECT 記録DB.選手ID, 選手マスタ.氏名, 選手マスタ.ﾌﾘｶﾞﾅ, 選手マスタ.生年月日, 選手マスタ.性別ID, 性別マスタ.性別, 記録DB.大会ID"
        strSQL &= " FROM (((記録DB LEFT JOIN 選手マスタ ON 記録DB.選手ID = 選手マスタ.選手ID) LEFT JOIN 性別マスタ ON 選手マスタ.性別ID = 性別マスタ.性別ID)"
        strSQL &= " LEFT JOIN 競技DB ON 記録DB.競技ID = 競技DB.競技ID)"
        strSQL &= " WHERE 大会ID = " & lbRaceName.SelectedValue.ToString
        strSQL &= " GROUP BY 記録DB.選手ID, 選手マスタ.氏名, 選手マスタ.ﾌﾘｶﾞﾅ, 選手マスタ.生年月日, 選手マスタ.性別ID, 性別マスタ.性別, 記録DB.大会ID"
        strSQL &= " ORDER BY 選手マスタ.生年月日"
        ' The explicit IN list fixes the pivot columns to every event in 競技情報, in 種目ID then 距離
        ' order, so events nobody entered still show as empty columns.
        strSQL &= " PIVOT 競技DB.競技ID IN ("

        Dim dtKyogi As DataTable
        dtKyogi = GetTableFromSQL("SELECT * FROM 競技情報 ORDER BY 種目ID, 距離")

        Dim dr As DataRow
        For Each dr In dtKyogi.Rows
            ' A separator goes before every item but the first, so IDs 3, 5 and 8 give IN ('3',
            ' '5', '8').
            If dtKyogi.Rows(0) IsNot dr Then
                strSQL &= ", "
            End If
            strSQL &= "'" & dr.Item("競技ID").ToString & "'"
        Next

        strSQL &= ")"

        dgvRace.DataSource = GetTableFromSQL(strSQL)
        dgvRace.SetDataGridViewComboBoxColumn("性別")

        For i As Integer = 0 To dgvRace.Columns.Count - 1
            dgvRace.SetDataGridViewColumn(i)

            ' This runs only until CurrentCell is set, so the first visible column of the first
            ' data row becomes current, and the new-row placeholder is skipped.
            If dgvRace.Rows.Count <> 0 AndAlso dgvRace.CurrentCell Is Nothing AndAlso dgvRace.Columns(i).Visible AndAlso dgvRace.Rows(0).IsNewRow = False Then
                dgvRace.CurrentCell = dgvRace.Rows(0).Cells(i)
            End If
        Next

        ' Pivot columns are named by 競技ID, so each header after the frozen column is replaced with
        ' the event name from the matching 競技情報 row.
        For i As Integer = intFrozenIndex + 1 To dgvRace.Columns.Count - 1
            Dim drs() As DataRow
            drs = dtKyogi.Select("競技ID = " & dgvRace.Columns(i).Name)
            dgvRace.Columns(i).HeaderText = drs(0).Item("競技").ToString
        Next

        ' Freezing at intFrozenIndex keeps the athlete columns in view while the event columns
        ' scroll.
        dgvRace.Columns(intFrozenIndex).Frozen = True

        dgvRace.AlternatingRowsDefaultCellStyle.BackColor = Settings.Instance.RowsDefaultBackColor

        ' The filter is applied again after each load, so the current cbRaceSex choice carries
        ' over to the new race.
        SetdgvRaceFilter()
    End Sub

    Private Sub cbRaceSex_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cbRaceSex.SelectedIndexChanged
        SetdgvRaceFilter()
    End Sub

    Private Sub lblRaceSex_LocationChanged(sender As System.Object, e As System.EventArgs) Handles lblRaceSex.LocationChanged
        ' The list box bottom follows the label and keeps a 16-pixel gap above it.
        lbRaceName.Height = lblRaceSex.Top - lbRaceName.Top - 16
    End Sub

    Private Sub dgvRace_ColumnWidthChanged(sender As Object, e As System.Windows.Forms.DataGridViewColumnEventArgs) Handles dgvRace.ColumnWidthChanged
        If cbRaceSex.Items.Count = 0 Then
            Exit Sub
        End If

        ' Only a resize of an event column is passed to SetColumnWidth; resizing an athlete column
        ' is not forwarded.
        If e.Column.Index <= intFrozenIndex Then
            Exit Sub
        End If

        SetColumnWidth(dgvRace, intFrozenIndex, e.Column.Width)
    End Sub

    Private Sub dgvRace_CurrentCellChanged(sender As System.Object, e As System.EventArgs) Handles dgvRace.CurrentCellChanged
        ' Tag and the lap data are reset first, so every early exit below leaves the lap grid
        ' empty.
        dgvRaceLap.Tag = ""
        dgvRaceLap.DataSource = Nothing
        dgvRace.ClearSelection()

        If dgvRace.CurrentCell IsNot Nothing Then dgvRace.CurrentCell.Selected = True

        ' The new row holds Nothing until Mono adds its data row.
        If dgvRace.CurrentCell Is Nothing OrElse dgvRace.CurrentCell.Value Is DBNull.Value OrElse dgvRace.CurrentCell.Value Is Nothing OrElse dgvRace.CurrentCell.ColumnIndex <= intFrozenIndex Then
            Exit Sub
        End If

        Dim drs() As DataRow
        ' The current row's athlete is looked up in the bound table. When no data row matches, Tag
        ' is set to "-1".
        drs = CType(dgvRace.DataSource, DataTable).Select("選手ID = " & dgvRace.CurrentRow.Cells("選手ID").Value.ToString)

        If drs.Length = 0 Then
            dgvRaceLap.Tag = "-1"
        Else
            ' The lookup uses the saved value, so the lap record is still found while the cell
            ' holds an uncommitted edit. A row added and not yet saved has no saved value.
            If drs(0).HasVersion(DataRowVersion.Original) AndAlso drs(0).Item(dgvRace.Columns(dgvRace.CurrentCell.ColumnIndex).Name, DataRowVersion.Original) IsNot DBNull.Value Then
                ' The record is matched by race, athlete, event and the saved record value, which
                ' is the FIRST(記録) value the pivot showed.
                dgvRaceLap.Tag = GetValuefromSQL("SELECT 記録ID FROM 記録DB WHERE 大会ID = " & drs(0).Item("大会ID").ToString & " AND 選手ID = " & drs(0).Item("選手ID").ToString & " AND 競技ID = " & dgvRace.Columns(dgvRace.CurrentCell.ColumnIndex).Name & " AND 記録 = " & drs(0).Item(dgvRace.Columns(dgvRace.CurrentCell.ColumnIndex).Name, DataRowVersion.Original).ToString)
            Else
                dgvRaceLap.Tag = "-1"
            End If
        End If

        ' SetdgvLapData receives both grids after Tag has been set on every path that reaches this
        ' line.
        SetdgvLapData(dgvRace, dgvRaceLap)
    End Sub

    Private Sub dgvRace_DefaultValuesNeeded(sender As Object, e As System.Windows.Forms.DataGridViewRowEventArgs) Handles dgvRace.DefaultValuesNeeded
        If lbRaceName.SelectedValue Is Nothing Then
            Exit Sub
        End If

        ' A new row gets the selected race's ID, which the duplicate checks in CellValidating use
        ' when they select by 大会ID.
        e.Row.Cells("大会ID").Value = lbRaceName.SelectedValue
    End Sub

    Private Sub dgvRace_CellParsing(sender As Object, e As System.Windows.Forms.DataGridViewCellParsingEventArgs) Handles dgvRace.CellParsing
        ' The third argument is True for event columns. It tests the current cell, which during an
        ' edit is the same cell as e.ColumnIndex.
        e.Value = GetDatabaseValue(e.Value, dgvRace.Columns(e.ColumnIndex).Name, dgvRace.CurrentCell.ColumnIndex > intFrozenIndex)

        ' An empty entry is stored as DBNull rather than as an empty string.
        If e.Value = "" Then
            e.Value = DBNull.Value
        ElseIf dgvRace.Columns(e.ColumnIndex).Name = "生年月日" Then
            e.Value = Convert.ToDateTime(e.Value)
        ElseIf dgvRace.CurrentCell.ColumnIndex > intFrozenIndex Then
            If dgvRace.Columns(e.ColumnIndex).DefaultCellStyle.Format = "0:00.00" Then
                ' For columns formatted "0:00.00", the first two characters of the converted text
                ' are dropped before it becomes a Single.
                e.Value = e.Value.ToString.Substring(2)
            End If
            e.Value = Convert.ToSingle(e.Value)
        End If

        ' Without this flag, the grid would parse e.Value again with its own formatting rules.
        e.ParsingApplied = True
    End Sub

    Private Sub dgvRace_CellValidating(sender As Object, e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles dgvRace.CellValidating
        ' Only an edited cell is checked, so leaving a cell unchanged never triggers the error
        ' message or the dialogs.
        If dgvRace.IsCurrentCellDirty = False Then
            Exit Sub
        End If

        Dim strNewValue As String
        ' This is the same conversion CellParsing applies, so CheckError sees the value that would
        ' be stored.
        strNewValue = Convert.ToString(GetDatabaseValue(e.FormattedValue, dgvRace.Columns(e.ColumnIndex).Name, dgvRace.CurrentCell.ColumnIndex > intFrozenIndex))

        Dim strError As String
        strError = CheckError(dgvRace.Columns(e.ColumnIndex).Name, strNewValue, dgvRace.CurrentCell.ColumnIndex > intFrozenIndex)
        If strError <> "" Then
            MessageBox.Show(strError, "入力エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            e.Cancel = True
        End If

        If e.Cancel Then Exit Sub

        Dim dlg As dlgSelectObject
        Dim drs() As DataRow

        If dgvRace.CurrentCell.ColumnIndex = dgvRace.Columns("氏名").Index Then
            Dim dt As DataTable
            ' Athletes with exactly this name are offered in a picker, newest birth date first.
            ' Doubled quotes keep a name containing an apostrophe valid in the query.
            dt = GetTableFromSQL("SELECT * FROM 選手情報 WHERE 氏名 = '" & strNewValue.Replace("'", "''") & "' ORDER BY 生年月日 DESC")
            If dt.Rows.Count <> 0 Then
                dlg = New dlgSelectObject(dt)
                Try
                    If dlg.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                        ' This checks whether the picked athlete is already on another row of this
                        ' race.
                        drs = CType(dgvRace.DataSource, DataTable).Select("大会ID = " & dgvRace.CurrentRow.Cells("大会ID").Value.ToString & " AND 選手ID = " & dlg.dgvSelectObject.CurrentRow.Cells("選手ID").Value)

                        ' Picking the athlete who is already on this row is accepted with no
                        ' changes.
                        If drs.Length <> 0 AndAlso drs(0).Item("選手ID").Equals(dgvRace.CurrentRow.Cells("選手ID").Value) Then
                            Exit Sub
                        End If

                        If drs.Length <> 0 Then
                            MessageBox.Show("この選手は既に一覧に存在します。（ESCキーでキャンセル）", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            e.Cancel = True
                        Else
                            dgvRace.CurrentRow.Cells("選手ID").Value = dlg.dgvSelectObject.CurrentRow.Cells("選手ID").Value
                            ' The name goes into the editing control, not the cell, so the pending
                            ' edit commits the picked name.
                            CType(dgvRace.EditingControl, TextBox).Text = dlg.dgvSelectObject.CurrentRow.Cells("氏名").Value
                            dgvRace.CurrentRow.Cells("ﾌﾘｶﾞﾅ").Value = dlg.dgvSelectObject.CurrentRow.Cells("ﾌﾘｶﾞﾅ").Value
                            dgvRace.CurrentRow.Cells("生年月日").Value = dlg.dgvSelectObject.CurrentRow.Cells("生年月日").Value
                            dgvRace.CurrentRow.Cells("性別ID").Value = dlg.dgvSelectObject.CurrentRow.Cells("性別ID").Value
                            dgvRace.CurrentRow.Cells("性別").Value = dlg.dgvSelectObject.CurrentRow.Cells("性別ID").Value
                            Exit Sub
                        End If
                    End If
                Finally
                    ' Finally disposes the dialog on every path, including the Exit Sub calls
                    ' inside the Try.
                    If dlg IsNot Nothing Then
                        dlg.Dispose()
                    End If
                End Try
            End If
        End If

        If dgvRace.CurrentCell.ColumnIndex <= intFrozenIndex Then
            ' Resolution waits until all four athlete fields are filled, counting the field being
            ' edited as filled.
            If e.ColumnIndex <> dgvRace.Columns("氏名").Index And dgvRace.CurrentRow.Cells("氏名").Value Is DBNull.Value Then
                Exit Sub
            ElseIf e.ColumnIndex <> dgvRace.Columns("ﾌﾘｶﾞﾅ").Index And dgvRace.CurrentRow.Cells("ﾌﾘｶﾞﾅ").Value Is DBNull.Value Then
                Exit Sub
            ElseIf e.ColumnIndex <> dgvRace.Columns("生年月日").Index And dgvRace.CurrentRow.Cells("生年月日").Value Is DBNull.Value Then
                Exit Sub
            ElseIf e.ColumnIndex <> dgvRace.Columns("性別").Index And dgvRace.CurrentRow.Cells("性別").Value Is DBNull.Value Then
                Exit Sub
            End If

            Dim strName As String
            Dim strRubi As String
            Dim strBD As String
            Dim strSex As String
            Dim strSexID As String
            Dim strMemberID As String

            ' Each field takes the new value if it is the column being edited, and otherwise the
            ' row's current value.
            strName = IIf(e.ColumnIndex <> dgvRace.Columns("氏名").Index, dgvRace.CurrentRow.Cells("氏名").Value, strNewValue)
            strRubi = IIf(e.ColumnIndex <> dgvRace.Columns("ﾌﾘｶﾞﾅ").Index, dgvRace.CurrentRow.Cells("ﾌﾘｶﾞﾅ").Value, strNewValue)
            strBD = IIf(e.ColumnIndex <> dgvRace.Columns("生年月日").Index, dgvRace.CurrentRow.Cells("生年月日").Value, strNewValue)
            ' FormattedValue gives the sex text shown in the combo column, which GetIDfromName
            ' then matches against 性別.
            strSex = IIf(e.ColumnIndex <> dgvRace.Columns("性別").Index, dgvRace.CurrentRow.Cells("性別").FormattedValue, strNewValue)

            strSexID = GetIDfromName("性別マスタ", {"性別"}, {strSex}, {GetType(String)})

            strMemberID = GetIDfromName("選手マスタ", {"氏名", "ﾌﾘｶﾞﾅ", "生年月日", "性別ID"}, {strName, strRubi, strBD, strSexID}, {GetType(String), GetType(String), GetType(Date), GetType(Integer)})

            ' An empty result from GetIDfromName is treated as no matching athlete in 選手マスタ.
            If strMemberID <> "" Then
                Dim drs2() As DataRow
                Dim dt As DataTable
                dt = CType(dgvRace.DataSource, DataTable)
                drs2 = dt.Select("大会ID = " & dgvRace.CurrentRow.Cells("大会ID").Value.ToString & " AND 選手ID = " & strMemberID)

                ' The athlete already on this row finds itself, which is no duplicate.
                If drs2.Length <> 0 AndAlso Not drs2(0).Item("選手ID").Equals(dgvRace.CurrentRow.Cells("選手ID").Value) Then
                    MessageBox.Show("この選手は既に一覧に存在します。（ESCキーでキャンセル）", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    e.Cancel = True
                    Exit Sub
                End If

                dgvRace.CurrentRow.Cells("選手ID").Value = Convert.ToInt32(strMemberID)
            Else
                If dgvRace.CurrentRow.Cells("選手ID").Value IsNot DBNull.Value Then
                    ' The row is already linked to a registered athlete whose details no longer
                    ' match. OK marks the row as a new athlete, Abort keeps the current ID, and
                    ' any other result cancels the edit.
                    If dgvRace.CurrentRow.Cells("選手ID").Value > 0 Then
                        Dim dlg2 As dlgSelectEntry = New dlgSelectEntry("選手")
                        Dim result2 As DialogResult = dlg2.ShowDialog(Me)
                        dlg2.Dispose()
                        If result2 = Windows.Forms.DialogResult.OK Then
                            dgvRace.CurrentRow.Cells("選手ID").Value = "-1"
                        ElseIf result2 = Windows.Forms.DialogResult.Abort Then
                        Else
                            e.Cancel = True
                            Exit Sub
                        End If
                    End If
                Else
                    Dim strMessage As String
                    strMessage = "氏名　" & strName & vbCrLf & vbCrLf & "ﾌﾘｶﾞﾅ　" & strRubi & vbCrLf & vbCrLf & "生年月日　" & strBD & vbCrLf & vbCrLf & "性別　" & strSex & vbCrLf & vbCrLf & vbCrLf

                    If MessageBox.Show(strMessage & "この選手は登録されていない選手です。新規選手として登録します。", "確認", MessageBoxButtons.OKCancel, MessageBoxIcon.Information) = Windows.Forms.DialogResult.Cancel Then
                        e.Cancel = True
                        Exit Sub
                    End If

                    ' The value -1 marks the row's athlete as one that is not yet in 選手マスタ.
                    dgvRace.CurrentRow.Cells("選手ID").Value = "-1"
                End If
            End If
        End If
    End Sub

End Class
