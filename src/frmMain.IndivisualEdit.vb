' Drives the individual-record and best-time reference views on the main form. Picking a group and
' sex narrows the name list, and picking a name builds a crosstab query with one row per 大会 and
' one column per 競技ID, which fills dgvIndivisual. The date pickers filter those rows and store
' their values in Settings. Edits are parsed and validated cell by cell, resolving 大会 and 会場 text
' to IDs. The current cell drives the lap grid through dgvIndivisualLap.Tag.
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Form Members Declaration"

#End Region

#Region "Declaration For Reference Page"

    ''' <summary>
    ''' Builds a DataView RowFilter for the table behind dgvBesttime from the checked groups, the
    ''' sex combo and the birth-date range.
    ''' </summary>
    Private Sub SetdgvBesttimeFilter()

        ' Nothing is filtered until cbBesttimeSex has been filled.
        If cbBesttimeSex.Items.Count = 0 Then Exit Sub

        Dim dt As DataTable = dgvBesttime.DataSource
        Dim StrFilter As String = ""

        ' Each checked group adds a term, and the terms are ORed inside one pair of parentheses;
        ' checked groups whose IDs are 1 and 3 give "(グループID = 1 OR グループID = 3)".
        For i As Integer = 0 To clbBesttimeGroup.Items.Count - 1
            If clbBesttimeGroup.GetItemChecked(i) = True Then
                If StrFilter = "" Then
                    StrFilter = "("
                Else
                    StrFilter &= " OR "
                End If
                StrFilter &= "グループID = " & GetIDfromName("グループマスタ", New String() {"グループ"}, New String() {clbBesttimeGroup.Items(i)}, New Type() {GetType(String)})
            End If
        Next

        ' With no group checked, the filter asks for グループID -1 instead of dropping the group
        ' condition, so an empty selection narrows the view rather than showing every group.
        If StrFilter = "" Then
            StrFilter = "グループID = -1"
        Else
            StrFilter &= ")"
        End If

        ' Index 0 adds no sex condition; any other index is used directly as the 性別ID, so the
        ' combo's item order must match the 性別ID values.
        If cbBesttimeSex.SelectedIndex <> 0 Then
            StrFilter &= " AND 性別ID = " & cbBesttimeSex.SelectedIndex.ToString
        End If

        ' Both dates are inclusive: 2000/04/02 to 2001/04/01 covers births up to 2001/04/01.
        StrFilter &= " AND 生年月日 >= #" & dtpBesttimeScope1.Value.ToString("yyyy/MM/dd")
        ' The # signs delimit DataColumn-expression date literals, so this string opens with the
        ' closing # of the lower bound.
        StrFilter &= "# AND 生年月日 <= #" & dtpBesttimeScope2.Value.ToString("yyyy/MM/dd") & "#"

        dt.DefaultView.RowFilter = StrFilter

    End Sub

    ''' <summary>
    ''' The panel is rebuilt every time it becomes visible; hiding it does nothing.
    ''' </summary>
    Private Sub pnlIndivisual_VisibleChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pnlIndivisual.VisibleChanged

        If pnlIndivisual.Visible = True Then

            SetpnlIndivisual()

        End If

    End Sub

    ''' <summary>
    ''' A change of group or of sex re-filters the name list.
    ''' </summary>
    Private Sub cbIndivisualGroup_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbIndivisualGroup.SelectedValueChanged

        SetlbIndivisualNameFilter()

    End Sub

    Private Sub cbIndivisualSex_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbIndivisualSex.SelectedIndexChanged

        SetlbIndivisualNameFilter()

    End Sub

    ''' <summary>
    ''' Rebuilds dgvIndivisual for the selected 選手ID with a Jet TRANSFORM…PIVOT query: one row per
    ''' 大会, ordered by 日付, whose cells hold FIRST(記録) for each 競技ID.
    ''' </summary>
    Private Sub lbIndivisualName_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbIndivisualName.SelectedValueChanged

        ' Old columns and rows from the previous person are removed first, so an early exit below
        ' leaves an empty grid.
        dgvIndivisual.Columns.Clear()
        dgvIndivisual.DataSource = Nothing 'clear cell & row filled

        If cbIndivisualGroup.DataSource Is Nothing Or lbIndivisualName.SelectedValue Is Nothing Then Exit Sub

        Dim StrSQL As String
        StrSQL = "TRANSFORM FIRST(記録DB.記録) SELECT 記録DB.大会ID, 大会マスタ.大会, 大会マスタ.日付, 大会マスタ.会場ID, 会場マスタ.会場, 記録DB.選手ID"
        StrSQL &= " FROM (((記録DB LEFT JOIN 大会マスタ ON 記録DB.大会ID = 大会マスタ.大会ID) LEFT JOIN 会場マスタ ON 大会マスタ.会場ID = 会場マスタ.会場ID)"
        StrSQL &= " LEFT JOIN 競技DB ON 記録DB.競技ID = 競技DB.競技ID)"
        StrSQL &= " WHERE 選手ID = " & lbIndivisualName.SelectedValue.ToString
        StrSQL &= " GROUP BY 記録DB.大会ID, 大会マスタ.大会, 大会マスタ.日付, 大会マスタ.会場ID, 会場マスタ.会場, 記録DB.選手ID"
        StrSQL &= " ORDER BY 大会マスタ.日付"
        ' The explicit IN list fixes which pivot columns exist and their order (種目ID, then 距離), so
        ' every 競技 gets a column even without records.
        StrSQL &= " PIVOT 競技DB.競技ID IN ("

        Dim dtKD As DataTable = GetTableFromSQL("SELECT * FROM 競技情報 ORDER BY 種目ID, 距離")

        For Each dr As DataRow In dtKD.Rows
            ' A comma goes before every item but the first; IDs 1, 2 and 3 give IN ('1', '2',
            ' '3').
            If Not dtKD.Rows(0) Is dr Then StrSQL &= ", "
            StrSQL &= "'" & dr.Item("競技ID").ToString & "'"
        Next

        StrSQL &= ")"

        dgvIndivisual.DataSource = GetTableFromSQL(StrSQL)

        ' Each column is formatted. The first visible column of the first data row becomes the
        ' current cell, which happens only once because later passes find CurrentCell already set.
        For i As Integer = 0 To dgvIndivisual.Columns.Count - 1
            dgvIndivisual.SetDataGridViewColumn(i)
            If dgvIndivisual.Rows.Count <> 0 Then
                If dgvIndivisual.CurrentCell Is Nothing Then
                    If dgvIndivisual.Columns(i).Visible = True Then
                        If dgvIndivisual.Rows(0).IsNewRow = False Then
                            dgvIndivisual.CurrentCell = dgvIndivisual.Rows(0).Cells(i)
                        End If
                    End If
                End If
            End If
        Next

        ' Columns after intFrozenIndex are the pivot columns, named by 競技ID, and their headers are
        ' replaced with the 競技 name from dtKD.
        For i As Integer = intFrozenIndex + 1 To dgvIndivisual.Columns.Count - 1
            Dim drKD() As DataRow = dtKD.Select("競技ID = " & dgvIndivisual.Columns(i).Name)
            dgvIndivisual.Columns(i).HeaderText = drKD(0).Item("競技").ToString
        Next

        SetmiView(dgvIndivisual, intFrozenIndex)

        ' Columns up to intFrozenIndex stay in place when the grid scrolls sideways.
        dgvIndivisual.Columns(intFrozenIndex).Frozen = True

        dgvIndivisual.AlternatingRowsDefaultCellStyle.BackColor = Settings.Instance.RowsDefaultBackColor

        ' The freshly bound table has no row filter yet, so the date range is applied again here.
        SetdgvIndivisualFilter()

    End Sub

    ''' <summary>
    ''' Keeps the start no later than the end by dragging the end forward. That assignment raises
    ''' the other picker's ValueChanged, which re-filters and saves its own value.
    ''' </summary>
    Private Sub dtpIndivisualScope1_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpIndivisualScope1.ValueChanged

        If dtpIndivisualScope1.Value > dtpIndivisualScope2.Value Then
            dtpIndivisualScope2.Value = dtpIndivisualScope1.Value
        End If

        SetdgvIndivisualFilter()

        ' The whole settings file is rewritten on each change, so the range survives a restart.
        Settings.Instance.IndivisualScope(0) = dtpIndivisualScope1.Value

        Settings.SaveToBinaryFile()

    End Sub

    ''' <summary>
    ''' Mirrors the start picker's handler: an end earlier than the start pulls the start back.
    ''' </summary>
    Private Sub dtpIndivisualScope2_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpIndivisualScope2.ValueChanged

        If dtpIndivisualScope1.Value > dtpIndivisualScope2.Value Then
            dtpIndivisualScope1.Value = dtpIndivisualScope2.Value
        End If

        SetdgvIndivisualFilter()

        Settings.Instance.IndivisualScope(1) = dtpIndivisualScope2.Value

        Settings.SaveToBinaryFile()

    End Sub

    Private Sub lblIndivisualScope1_LocationChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblIndivisualScope1.LocationChanged

        ' The name list stretches to stop 16 pixels above the scope label wherever the label
        ' moves.
        lbIndivisualName.Height = lblIndivisualScope1.Top - lbIndivisualName.Top - 16

    End Sub

    ''' <summary>
    ''' Resizing any pivot column gives all columns after intFrozenIndex that width; the frozen
    ''' columns keep their own widths.
    ''' </summary>
    Private Sub dgvIndivisual_ColumnWidthChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewColumnEventArgs) Handles dgvIndivisual.ColumnWidthChanged

        If cbIndivisualGroup.DataSource Is Nothing Then Exit Sub
        If e.Column.Index <= intFrozenIndex Then Exit Sub
        SetColumnWidth(dgvIndivisual, intFrozenIndex, e.Column.Width)

    End Sub

    ''' <summary>
    ''' Tag tells SetdgvLapData which record's laps to show. It is "" for no lookup, "-1" when no
    ''' stored record matches, or otherwise the 記録ID found.
    ''' </summary>
    Private Sub dgvIndivisual_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgvIndivisual.CurrentCellChanged

        dgvIndivisualLap.Tag = ""
        dgvIndivisualLap.DataSource = Nothing

        ' Only the current cell stays selected, so the highlighted cell matches the laps shown.
        dgvIndivisual.ClearSelection() 'to sync with lap view
        If Not dgvIndivisual.CurrentCell Is Nothing Then dgvIndivisual.CurrentCell.Selected = True

        ' The new row holds Nothing until Mono adds its data row.
        If dgvIndivisual.CurrentCell Is Nothing OrElse dgvIndivisual.CurrentCell.Value Is DBNull.Value OrElse dgvIndivisual.CurrentCell.Value Is Nothing Then
            ' Empty cells and fixed columns leave the lap grid cleared with Tag "".
            Exit Sub
        ElseIf dgvIndivisual.CurrentCell.ColumnIndex > intFrozenIndex Then
            'ok
        Else
            Exit Sub
        End If

        ' The row is looked up in the DataTable so its Original version, the value last loaded
        ' from the database, can be read.
        Dim drs() As DataRow = DirectCast(dgvIndivisual.DataSource, DataTable).Select("大会ID = " & dgvIndivisual.CurrentRow.Cells("大会ID").Value.ToString)

        If drs.Length = 0 Then
            dgvIndivisualLap.Tag = "-1"
        ElseIf drs(0).HasVersion(DataRowVersion.Original) AndAlso drs(0).Item(dgvIndivisual.Columns(dgvIndivisual.CurrentCell.ColumnIndex).Name, DataRowVersion.Original) IsNot DBNull.Value Then
            ' The 記録ID is found by matching 大会, 選手, 競技 and the stored 記録 value written as text.
            dgvIndivisualLap.Tag = GetValuefromSQL("SELECT 記録ID FROM 記録DB WHERE 大会ID = " & drs(0).Item("大会ID").ToString & " AND 選手ID = " & drs(0).Item("選手ID").ToString & " AND 競技ID = " & dgvIndivisual.Columns(dgvIndivisual.CurrentCell.ColumnIndex).Name & " AND 記録 = " & drs(0).Item(dgvIndivisual.Columns(dgvIndivisual.CurrentCell.ColumnIndex).Name, DataRowVersion.Original).ToString)
        Else
            dgvIndivisualLap.Tag = "-1"
        End If

        SetdgvLapData(dgvIndivisual, dgvIndivisualLap)

    End Sub

    ''' <summary>
    ''' Rows typed into the grid take the 選手ID of the selected name, so they belong to the person
    ''' shown.
    ''' </summary>
    Private Sub dgvIndivisual_DefaultValuesNeeded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowEventArgs) Handles dgvIndivisual.DefaultValuesNeeded

        If lbIndivisualName.SelectedValue Is Nothing Then Exit Sub
        e.Row.Cells("選手ID").Value = lbIndivisualName.SelectedValue

    End Sub

    ''' <summary>
    ''' Turns cell text into the value stored in the table. Empty text becomes DBNull, 日付 becomes a
    ''' DateTime and pivot columns become Single; other fixed columns keep GetDatabaseValue's
    ''' result.
    ''' </summary>
    Private Sub dgvIndivisual_CellParsing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellParsingEventArgs) Handles dgvIndivisual.CellParsing

        e.Value = GetDatabaseValue(e.Value, dgvIndivisual.Columns(e.ColumnIndex).Name, dgvIndivisual.CurrentCell.ColumnIndex > intFrozenIndex)
        If e.Value = "" Then
            e.Value = DBNull.Value
        ElseIf dgvIndivisual.Columns(e.ColumnIndex).Name = "日付" Then
            e.Value = Convert.ToDateTime(e.Value)
        ElseIf dgvIndivisual.CurrentCell.ColumnIndex > intFrozenIndex Then
            ' For columns formatted "0:00.00", the first two characters of the converted text are
            ' dropped before the numeric conversion.
            If dgvIndivisual.Columns(e.ColumnIndex).DefaultCellStyle.Format = "0:00.00" Then e.Value = e.Value.ToString.Substring(2)
            e.Value = Convert.ToSingle(e.Value)
        End If

        ' Marks the value as parsed so the grid keeps it instead of parsing the text itself.
        e.ParsingApplied = True

    End Sub

    ''' <summary>
    ''' Checks an edited cell before it is committed. The 大会 column can pick an existing meet by
    ''' name, fixed columns resolve 会場ID and 大会ID with a duplicate check, and pivot columns warn
    ''' when the 競技 is not held at the meet.
    ''' </summary>
    Private Sub dgvIndivisual_CellValidating(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles dgvIndivisual.CellValidating

        ' Unedited cells are skipped, so moving through the grid raises no dialogs.
        If Not dgvIndivisual.IsCurrentCellDirty Then Exit Sub

        Dim strFormatedValue As String = Convert.ToString(GetDatabaseValue(e.FormattedValue, dgvIndivisual.Columns(e.ColumnIndex).Name, dgvIndivisual.CurrentCell.ColumnIndex > intFrozenIndex))

        Dim strCheckError As String = CheckError(dgvIndivisual.Columns(e.ColumnIndex).Name, strFormatedValue, dgvIndivisual.CurrentCell.ColumnIndex > intFrozenIndex)

        If strCheckError <> "" Then
            ' Cancelling keeps the focus in the cell; the caption tells the user ESC abandons the
            ' edit.
            MessageBox.Show(strCheckError, "入力エラー（ESCキーでキャンセル）", MessageBoxButtons.OK, MessageBoxIcon.Error)
            e.Cancel = True
        End If

        If e.Cancel = True Then Exit Sub
        If dgvIndivisual.CurrentCell.ColumnIndex = dgvIndivisual.Columns("大会").Index Then

            ' Looks for meets with exactly this name, newest first; single quotes are doubled for
            ' the SQL literal.
            Dim dt As DataTable = GetTableFromSQL("SELECT * FROM 大会情報 WHERE 大会 = '" & strFormatedValue.Replace("'", "''") & "' ORDER BY 日付 DESC")
            If dt.Rows.Count <> 0 Then
                Using dlg As New dlgSelectObject(dt)

                    If dlg.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                        Dim dt2 As DataTable = dgvIndivisual.DataSource
                        ' Searches the grid's rows for this 選手ID with the chosen 大会ID.
                        Dim dr() As DataRow = dt2.Select("選手ID = " & dgvIndivisual.CurrentRow.Cells("選手ID").Value.ToString & " AND 大会ID = " & dlg.dgvSelectObject.CurrentRow.Cells("大会ID").Value)
                        ' Finding this same row means nothing changes, finding another row is a
                        ' duplicate, and finding none copies the chosen meet's IDs, 日付 and 会場 into
                        ' the row. A cancelled dialog falls through to the lookup below.
                        If dr.Length <> 0 AndAlso dr(0).Item("大会ID").Equals(dgvIndivisual.CurrentRow.Cells("大会ID").Value) Then
                            Exit Sub
                        ElseIf dr.Length <> 0 Then
                            MessageBox.Show("この大会は既に一覧に存在します。（ESCキーでキャンセル）", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            e.Cancel = True
                        Else
                            dgvIndivisual.CurrentRow.Cells("大会ID").Value = dlg.dgvSelectObject.CurrentRow.Cells("大会ID").Value
                            ' The editor text is overwritten so the committed 大会 matches the
                            ' chosen meet.
                            Dim txt As TextBox = dgvIndivisual.EditingControl
                            txt.Text = dlg.dgvSelectObject.CurrentRow.Cells("大会").Value
                            dgvIndivisual.CurrentRow.Cells("日付").Value = dlg.dgvSelectObject.CurrentRow.Cells("日付").Value
                            dgvIndivisual.CurrentRow.Cells("会場ID").Value = dlg.dgvSelectObject.CurrentRow.Cells("会場ID").Value
                            dgvIndivisual.CurrentRow.Cells("会場").Value = dlg.dgvSelectObject.CurrentRow.Cells("会場").Value
                            Exit Sub
                        End If
                    End If

                End Using
            End If

        End If

        If dgvIndivisual.CurrentCell.ColumnIndex <= intFrozenIndex Then

            ' The IDs can be resolved only when 大会, 日付 and 会場 all have values; the cell being
            ' edited counts as filled by its new text.
            If e.ColumnIndex <> dgvIndivisual.Columns("大会").Index And dgvIndivisual.CurrentRow.Cells("大会").Value Is DBNull.Value Then Exit Sub
            If e.ColumnIndex <> dgvIndivisual.Columns("日付").Index And dgvIndivisual.CurrentRow.Cells("日付").Value Is DBNull.Value Then Exit Sub
            If e.ColumnIndex <> dgvIndivisual.Columns("会場").Index And dgvIndivisual.CurrentRow.Cells("会場").Value Is DBNull.Value Then Exit Sub

            ' For the column being edited the new text is used, and for the other two the row's
            ' current values.
            Dim strMeetName As String = IIf(e.ColumnIndex <> dgvIndivisual.Columns("大会").Index, dgvIndivisual.CurrentRow.Cells("大会").Value, strFormatedValue)
            Dim strMeetDate As String = IIf(e.ColumnIndex <> dgvIndivisual.Columns("日付").Index, dgvIndivisual.CurrentRow.Cells("日付").Value, strFormatedValue)
            Dim strPlaceName As String = IIf(e.ColumnIndex <> dgvIndivisual.Columns("会場").Index, dgvIndivisual.CurrentRow.Cells("会場").Value, strFormatedValue)

            ' An unknown 会場 sets 会場ID to -1. A known one is written only when it differs from the
            ' current value.
            Dim strPlaceID As String = GetIDfromName("会場マスタ", New String() {"会場"}, New String() {strPlaceName}, New Type() {GetType(String)})

            If strPlaceID = "" Then
                dgvIndivisual.CurrentRow.Cells("会場ID").Value = -1
            ElseIf Not dgvIndivisual.CurrentRow.Cells("会場ID").Value.Equals(Convert.ToInt32(strPlaceID)) Then
                dgvIndivisual.CurrentRow.Cells("会場ID").Value = Convert.ToInt32(strPlaceID)
            End If

            ' A meet is identified by 大会, 日付 and 会場ID together, so changing any of the three can
            ' point the row at another meet.
            Dim strMeetID As String = GetIDfromName("大会マスタ", New String() {"大会", "日付", "会場ID"}, New String() {strMeetName, strMeetDate, strPlaceID}, New Type() {GetType(String), GetType(DateTime), GetType(Integer)})

            If strMeetID <> "" Then

                Dim dt As DataTable = DirectCast(dgvIndivisual.DataSource, DataTable)
                Dim dr() As DataRow = dt.Select("選手ID = " & dgvIndivisual.CurrentRow.Cells("選手ID").Value.ToString & " AND 大会ID = " & strMeetID)
                ' The meet already on this row finds itself, which is no duplicate.
                If dr.Length <> 0 AndAlso Not dr(0).Item("大会ID").Equals(dgvIndivisual.CurrentRow.Cells("大会ID").Value) Then
                    MessageBox.Show("この大会は既に一覧に存在します。（ESCキーでキャンセル）", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    e.Cancel = True
                    Exit Sub
                Else
                    dgvIndivisual.CurrentRow.Cells("大会ID").Value = Convert.ToInt32(strMeetID)
                End If

            ElseIf dgvIndivisual.CurrentRow.Cells("大会ID").Value IsNot DBNull.Value Then

                If dgvIndivisual.CurrentRow.Cells("大会ID").Value > 0 Then
                    Dim dlg As New dlgSelectEntry("大会")
                    Dim result As DialogResult = dlg.ShowDialog(Me)
                    dlg.Dispose()
                    Select Case result
                        Case Windows.Forms.DialogResult.OK
                            dgvIndivisual.CurrentRow.Cells("大会ID").Value = "-1"
                        Case Windows.Forms.DialogResult.Abort
                            'ok
                        Case Else
                            e.Cancel = True
                            Exit Sub
                    End Select
                End If

            Else

                ' A row with no 大会ID yet asks to register a new meet; OK marks 大会ID as -1.
                Dim StrText As String = "大会　" & strMeetName & vbCrLf & vbCrLf
                StrText &= "日付　" & strMeetDate & vbCrLf & vbCrLf
                StrText &= "会場　" & strPlaceName & vbCrLf & vbCrLf & vbCrLf
                If MessageBox.Show(StrText + "この大会は登録されていない大会です。新規大会として登録します。", "確認", MessageBoxButtons.OKCancel, MessageBoxIcon.Information) = Windows.Forms.DialogResult.Cancel Then
                    e.Cancel = True
                    Exit Sub
                End If
                dgvIndivisual.CurrentRow.Cells("大会ID").Value = "-1"

            End If

        Else

            ' A negative 大会ID is a meet not yet in the database, so the column's 競技ID is checked
            ' against Settings.Instance.RaceView. The question appears only when the last entry is
            ' reached without a match, and an empty RaceView asks nothing.
            If dgvIndivisual.CurrentRow.Cells("大会ID").Value < 0 Then

                For i As Integer = 0 To Settings.Instance.RaceView.Length - 1
                    If Settings.Instance.RaceView(i).ToString = dgvIndivisual.Columns(dgvIndivisual.CurrentCell.ColumnIndex).Name Then Exit For
                    If i = Settings.Instance.RaceView.Length - 1 Then
                        Dim StrText As String = dgvIndivisual.CurrentRow.Cells("大会").Value.ToString & " には " & dgvIndivisual.Columns(e.ColumnIndex).HeaderText & " は開催競技として設定されていません。入力を続けますか？"
                        If MessageBox.Show(StrText, "確認", MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Cancel Then e.Cancel = True
                    End If
                Next

            Else

                ' A stored meet is checked in 開催競技DB instead; no row for this 大会ID and 競技ID gives
                ' the same question.
                Dim dt As DataTable = GetTableFromSQL("SELECT * FROM 開催競技DB WHERE 大会ID = " & dgvIndivisual.CurrentRow.Cells("大会ID").Value.ToString & " AND 競技ID = " & dgvIndivisual.Columns(dgvIndivisual.CurrentCell.ColumnIndex).Name)
                If dt.Rows.Count = 0 Then
                    Dim StrText As String = dgvIndivisual.CurrentRow.Cells("大会").Value.ToString & " には " & dgvIndivisual.Columns(e.ColumnIndex).HeaderText & " は開催競技として設定されていません。入力を続けますか？"
                    If MessageBox.Show(StrText, "確認", MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Cancel Then e.Cancel = True
                End If

            End If

        End If

    End Sub

#End Region

End Class
