' Manages the main form's lap-time grids and the menu, status and print settings that go with
' them. SetdgvLapData loads one record's splits as an Access crosstab with one column per
' distance, then accepts the table so that only later edits count as changes. dgvLap_RowValidated
' writes an edited row back to ラップタイムDB as one row per distance, through SetLapCommand on a single
' shared command. It can also lower the stored 記録DB time. The View menu, column widths, progress
' bar and print target are set from whichever grid is shown.
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "DataGridView Event"


    ''' <summary>
    ''' DataGridView 'ラップタイム' 入力後のイベント
    ''' </summary>
    Private Sub dgvLap_RowValidated(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvRaceLap.RowValidated, dgvIndivisualLap.RowValidated
        'レースID , ラップタイムDB の 距離 カラムに ラップタイム を保存
        Dim dgv As DataGridViewEX = DirectCast(sender, DataGridViewEX)

        ' The record grid whose current cell holds the record for this lap grid; both lap grids
        ' share this handler.
        Dim dgvRecord As DataGridViewEX = Nothing
        If dgv Is dgvIndivisualLap Then
            dgvRecord = dgvIndivisual
        Else
            dgvRecord = dgvRace
        End If

        Dim dt As DataTable = DirectCast(dgv.DataSource, DataTable)
        ' Only the row for the race whose ID is in intLapKeyID is saved. Grid columns are read by
        ' index into this DataRow, so the grid and table columns must stay in the same order.
        Dim Rows() As DataRow = dt.Select("レースID = " + intLapKeyID.ToString)

        If Rows.Length = 0 Then Exit Sub

        ' SetdgvLapData accepts the rows it loads, so an untouched row is skipped here without
        ' opening a connection.
        If Rows(0).RowState = DataRowState.Unchanged Then Exit Sub

        Using con As New OleDb.OleDbConnection(Provider)
        Using cmd As OleDb.OleDbCommand = con.CreateCommand
            con.Open()

            If Rows(0).RowState = DataRowState.Added Then

                ' The columns after 記録 are the PIVOT distance columns. Each column name is a
                ' distance and goes into the SQL text as the 距離 value, and each non-null split
                ' becomes its own ラップタイムDB row.
                For i As Integer = dgv.Columns("記録").Index + 1 To dgv.Columns.Count - 1
                    'NULL 値以外の時
                    If Not Rows(0)(i) Is System.DBNull.Value Then

                        SetLapCommand(cmd, "INSERT INTO ラップタイムDB (記録ID, レースID, 距離, ラップタイム, 風速, 登録日時, 登録者ID) " & _
                                           "VALUES (?, ?, " & dgv.Columns(i).Name & ", ?, ?, ?, ?)", _
                                           Rows(0)("記録ID"), Rows(0)("レースID"), Rows(0)(i), Rows(0)("風速"), Now, strUserID)
                        cmd.ExecuteNonQuery()

                    End If
                Next

            ElseIf Rows(0).RowState = DataRowState.Modified Then

                'データ変更の時
                'rows(ratio, wind and so on , race id) or (lap )

                If Not Rows(0)("レースID").Equals(Rows(0)("レースID", DataRowVersion.Original)) Or _
                    Not Rows(0)("風速").Equals(Rows(0)("風速", DataRowVersion.Original)) Then
                    ' Race and wind are stored on every distance row, so changing either moves all
                    ' of this record's rows from the original race ID to the new one. This runs
                    ' before the loop below, whose statements match on the new race ID.
                    SetLapCommand(cmd, "UPDATE ラップタイムDB SET レースID = ?, 風速 = ?, 登録日時 = ?, 登録者ID = ? WHERE 記録ID = ? AND レースID = ?", _
                        Rows(0)("レースID"), Rows(0)("風速"), Now, strUserID, Rows(0)("記録ID"), Rows(0)("レースID", DataRowVersion.Original))
                    cmd.ExecuteNonQuery()
                End If

                For i As Integer = dgv.Columns("記録").Index + 1 To dgv.Columns.Count - 1
                    'If data is changed 
                    If Not Rows(0).Item(i).Equals(Rows(0).Item(i, DataRowVersion.Original)) Then

                        ' A split cleared to null deletes its distance row, a split filled in
                        ' where there was none inserts one, and a changed value updates it. DBNull
                        ' equals DBNull, so a cell that stays empty is not treated as changed.
                        If Rows(0)(i) Is System.DBNull.Value Then

                            SetLapCommand(cmd, "DELETE FROM ラップタイムDB WHERE 記録ID = ? AND レースID = ? AND 距離 = " & dgv.Columns(i).Name, _
                                Rows(0)("記録ID"), Rows(0)("レースID"))

                        ElseIf Rows(0)(i, DataRowVersion.Original) Is System.DBNull.Value Then
                            SetLapCommand(cmd, "INSERT INTO ラップタイムDB (記録ID, レースID, 距離, ラップタイム, 風速, 登録日時, 登録者ID) " & _
                                "VALUES (?, ?, " & dgv.Columns(i).Name & ", ?, ?, ?, ?)", _
                                Rows(0)("記録ID"), Rows(0)("レースID"), Rows(0)(i), Rows(0)("風速"), Now, strUserID)

                        Else
                            SetLapCommand(cmd, "UPDATE ラップタイムDB SET ラップタイム = ?, 風速 = ?, 登録日時 = ?, 登録者ID = ? WHERE 記録ID = ?" & _
                                " AND レースID = ? AND 距離 = " & dgv.Columns(i).Name, _
                                Rows(0)(i), Rows(0)("風速"), Now, strUserID, Rows(0)("記録ID"), Rows(0)("レースID"))
                        End If
                        cmd.ExecuteNonQuery()
                    End If
                Next

            End If

            '最後のカラムの ラップタイム (記録) と ベストタイムDB 記録 を比較
            Dim strLastColumn As String = dgv.Columns(dgv.Columns.Count - 1).Name

            ' A smaller time is better, so a final split below the record grid's current cell
            ' replaces the stored record. The record cell must be the current cell of dgvRecord.
            ' An empty split or record cell is compared with nothing.
            If Rows(0)(strLastColumn) IsNot System.DBNull.Value AndAlso dgvRecord.CurrentCell.Value IsNot System.DBNull.Value AndAlso _
                Rows(0)(strLastColumn) < dgvRecord.CurrentCell.Value Then
                ' Writes the lower final split as the stored record and copies it into the record
                ' grid, so the two stay in step.
                SetLapCommand(cmd, "UPDATE 記録DB SET 記録 = ? WHERE 記録ID = ?", _
                    Rows(0)(strLastColumn), Rows(0)("記録ID"))
                cmd.ExecuteNonQuery()

                dgvRecord.CurrentCell.Value = Rows(0)(strLastColumn)
            End If

            '記録を更新
            dgv.CurrentRow.Cells("記録").Value = Rows(0)(strLastColumn)

            ' Marks the row as saved. A later validation of the same row with no new edits then
            ' exits at the Unchanged check instead of inserting again.
            Rows(0).AcceptChanges()
            con.Close()
        End Using
        End Using

        Me.tsStatusLabel.Text = ""
    End Sub

    ''' <summary>
    ''' OleDb binds parameters by position and ignores the "?" names, so values must follow the
    ''' order of the ? marks in strSQL. Nothing becomes DBNull, and Date values are sent as
    ''' OleDbType.Date instead of the type AddWithValue would infer.
    ''' </summary>
    Private Shared Sub SetLapCommand(ByVal cmd As OleDb.OleDbCommand, ByVal strSQL As String, ByVal ParamArray values() As Object)
        cmd.CommandText = strSQL
        cmd.Parameters.Clear()
        For Each v As Object In values
            Dim p As OleDb.OleDbParameter = cmd.Parameters.AddWithValue("?", If(v, System.DBNull.Value))
            If TypeOf v Is Date Then p.OleDbType = OleDb.OleDbType.Date
        Next
    End Sub
#End Region

#Region "MenuStrip Event"
    Private Sub SetmiView(ByVal dgv As DataGridViewEX, ByVal intIndex As Integer)

        ' Each call replaces the menu. For dgvDatabase and dgvEvent the menu stays empty, without
        ' even the show-all item.
        Me.miView.DropDownItems.Clear()
        If dgv Is dgvDatabase Or dgv Is dgvEvent Then Exit Sub

        If dgv Is dgvGraphName Then
            Me.miView.DropDownItems.Clear()
            ' For the graph grid the items are events, not columns: one per 競技情報 row in 種目ID then
            ' 距離 order, with its 競技ID in Tag.
            Dim dt As DataTable = GetTableFromSQL("SELECT * FROM 競技情報 ORDER BY 種目ID, 距離")
            For Each dr As DataRow In dt.Rows
                Dim mi As New ToolStripMenuItem
                mi.Text = CStr(dr("競技"))
                mi.Tag = dr("競技ID")
                mi.Checked = True
                mi.CheckOnClick = True
                mi.CheckState = CheckState.Checked
                ' CheckOnClick toggles Checked before Click is raised, so tsmiView_Click sees the
                ' new state.
                AddHandler mi.Click, AddressOf tsmiView_Click
                Me.miView.DropDownItems.Add(mi)
            Next
        Else
            For Each dgvCol As DataGridViewColumn In dgv.Columns
                ' Only columns after intIndex are listed. On dgvRace, hidden columns are also left
                ' out.
                If dgvCol.Index <= intIndex Then Continue For
                If dgv Is dgvRace AndAlso Not dgvCol.Visible Then Continue For
                Dim mi As New ToolStripMenuItem
                mi.Text = dgvCol.HeaderText
                mi.Checked = True
                mi.CheckOnClick = True
                mi.CheckState = CheckState.Checked
                AddHandler mi.Click, AddressOf tsmiView_Click
                Me.miView.DropDownItems.Add(mi)
            Next
        End If

        Dim tss As ToolStripSeparator = New ToolStripSeparator
        Me.miView.DropDownItems.Add(tss)
        Dim miAll As New ToolStripMenuItem
        miAll.Text = "すべて表示"
        AddHandler miAll.Click, AddressOf tsmiViewAll_Click
        Me.miView.DropDownItems.Add(miAll)

    End Sub

#End Region

#Region "Set DataGirdView Column"

    Private Sub SetdgvLapData(ByVal dgv As DataGridViewEX, ByVal dgvLap As DataGridViewEX)
        Dim strSQL As String

        strSQL = "TRANSFORM MIN(ラップタイムDB.ラップタイム) SELECT ラップタイムDB.記録ID, ラップタイムDB.レースID, レースマスタ.レース, ラップタイムDB.風速, 記録DB.記録"
        strSQL += " FROM ((ラップタイムDB LEFT JOIN レースマスタ ON ラップタイムDB.レースID = レースマスタ.レースID) LEFT JOIN 記録DB ON ラップタイムDB.記録ID = 記録DB.記録ID)"
        ' dgvLap.Tag must hold the 記録ID, which is joined into the WHERE clause as text.
        strSQL += " WHERE ラップタイムDB.記録ID = " & dgvLap.Tag.ToString
        strSQL += " GROUP BY ラップタイムDB.記録ID, ラップタイムDB.レースID, レースマスタ.レース, ラップタイムDB.風速, 記録DB.記録"
        strSQL += " ORDER BY ラップタイムDB.記録ID, ラップタイムDB.レースID"
        ' A fixed IN list makes every listed distance a column, in this order, even when no split
        ' was stored for it.
        strSQL += " PIVOT ラップタイムDB.距離 IN ("

        ' The event is the one whose 競技ID is the name of the record grid's current column, so a
        ' cell in an event column must be current.
        Dim intKyori As Integer = CInt(GetValuefromSQL("SELECT 距離 FROM 競技情報 WHERE 競技ID = " & dgv.Columns(dgv.CurrentCell.ColumnIndex).Name))
        Dim intLapNum As Integer = CInt(GetValuefromSQL("SELECT ラップ表示ID FROM 競技情報 WHERE 競技ID = " & dgv.Columns(dgv.CurrentCell.ColumnIndex).Name))

        ' ラップ表示ID picks the split step: 1 gives 400, 2 gives 1000, and any other value gives
        ' 10000.
        If intLapNum = 1 Then
            intLapNum = 400
        ElseIf intLapNum = 2 Then
            intLapNum = 1000
        Else
            intLapNum = 10000
        End If

        For i As Integer = intLapNum To intKyori Step intLapNum
            If Not i = intLapNum Then strSQL += ", "
            strSQL += i.ToString
        Next

        ' A distance that is not a multiple of the step becomes the last column: 1500 with step
        ' 400 gives 400, 800, 1200, 1500. For 200 with step 400 the loop adds nothing, the text
        ' still ends in "(", so no comma is written and the list is IN (200).
        If intKyori Mod intLapNum <> 0 Then
            If Not strSQL.Substring(strSQL.Length - 1, 1) = "(" Then strSQL += ", "
            strSQL += intKyori.ToString
        End If

        strSQL += ")"

        dgvLap.DataSource = GetTableFromSQL(strSQL)
        dgvLap.SetDataGridViewComboBoxColumn("レース")

        For k As Integer = 0 To dgvLap.Columns.Count - 1
            dgvLap.SetDataGridViewColumn(k)
            ' Columns still on the default "0:00.00" format take the record column's format, so
            ' splits display like the record.
            If dgvLap.Columns(k).DefaultCellStyle.Format = "0:00.00" Then
                dgvLap.Columns(k).DefaultCellStyle.Format = dgv.Columns(dgv.CurrentCell.ColumnIndex).DefaultCellStyle.Format
            End If
            ' The first visible cell of row 0 becomes current, and only once, so the grid opens on
            ' a usable cell even when the leading columns are hidden.
            If dgvLap.Rows.Count <> 0 AndAlso dgvLap.CurrentCell Is Nothing AndAlso dgvLap.Columns(k).Visible Then
                dgvLap.CurrentCell = dgvLap.Rows(0).Cells(k)
            End If
        Next

        'set invisible when rule is over 200
        If intKyori > 200 Then dgvLap.Columns("風速").Visible = False

        ' The 記録 column shows the split at the full distance when that column exists. The new row
        ' has no data row behind it yet (Mono throws on a value set there).
        If dgvLap.Columns.Contains(intKyori.ToString) Then
            For Each drLap As DataGridViewRow In dgvLap.Rows
                If Not drLap.IsNewRow Then drLap.Cells("記録").Value = drLap.Cells(intKyori.ToString).Value
            Next
        End If

        ' Accepting turns the loaded rows and the 記録 values just copied into Unchanged rows, so
        ' dgvLap_RowValidated writes only later edits.
        DirectCast(dgvLap.DataSource, DataTable).AcceptChanges()
        ' Freezing 記録 keeps it, and the columns to its left, in view while the distance columns
        ' scroll.
        dgvLap.Columns("記録").Frozen = True
        dgvLap.AlternatingRowsDefaultCellStyle.BackColor = Settings.Instance.RowsDefaultBackColor

    End Sub


    Private Sub SetColumnWidth(ByVal dgv As DataGridViewEX, ByVal intIndex As Integer, ByVal intWidth As Integer)

        For Each dgvCol As DataGridViewColumn In dgv.Columns
            ' Columns up to intIndex keep their width; only those after it are resized.
            If dgvCol.Index <= intIndex Then Continue For

            dgvCol.Width = intWidth
        Next

        ' One width is kept for all grids whose name contains "Lap" and another for all other
        ' grids. The settings file is written on every call.
        If dgv.Name.Contains("Lap") Then
            Settings.Instance.LapColumnWidth = intWidth
        Else
            Settings.Instance.RecordColumnWidth = intWidth
        End If
        Settings.SaveToBinaryFile()

    End Sub

#End Region

    Private Sub ResettsProgressBar(ByVal strInfo As String, ByVal Count As Integer)
        'Set ProgressBar Visible
        Me.tsProgressBar.Visible = strInfo <> ""
        ' The bar is shown only when there is a message. Its range is reset to 0 through Count,
        ' starting at 0.
        Me.tsProgressBar.Minimum = 0
        Me.tsProgressBar.Maximum = Count
        Me.tsProgressBar.Value = 0
        Me.tsStatusLabel.Text = strInfo

        ' Refresh repaints the status strip at once instead of at the next idle repaint.
        Me.ssStatus.Refresh()
    End Sub

    Private Sub SetdgvPrint()
        'tscbSelectView name
        'MaskedTextBox value
        If tscbSelectView.SelectedIndex = 0 Then
            ' Each view index picks the grid to print and puts a string array in its Tag: the view
            ' name first, then the title text. "すべて" is removed, so an all-sexes filter adds no
            ' text. An index outside 0 to 5 leaves dgvPrint as it was.
            dgvPrint = dgvBesttime
            dgvPrint.Tag = New String() {tscbSelectView.Text, cbBesttimeSex.Text.Replace("すべて", "")}
        ElseIf tscbSelectView.SelectedIndex = 1 Then
            dgvPrint = dgvIndivisual
            dgvPrint.Tag = New String() {tscbSelectView.Text, lbIndivisualName.Text}
        ElseIf tscbSelectView.SelectedIndex = 2 Then
            dgvPrint = dgvRace
            Dim strText As String = lbRaceName.Text & "   " & cbRaceSex.Text.Replace("すべて", "")
            dgvPrint.Tag = New String() {tscbSelectView.Text, strText.Trim}
        ElseIf tscbSelectView.SelectedIndex = 3 Then
            dgvPrint = dgvGraphName

            ' The graph view also prints the View menu, which SetmiView fills with one item per
            ' event. Its Tag carries both scope boxes and both record boxes.
            miPrint = Me.miView
            dgvPrint.Tag = New String() {tscbSelectView.Text, mtxtGraphScope1.Text, mtxtGraphScope2.Text, _
                             mtxtGraphRecord1.Text, mtxtGraphRecord2.Text}
        ElseIf tscbSelectView.SelectedIndex = 4 Then
            dgvPrint = dgvEvent
            Dim strName As String = cbEventSex.Text.Replace("すべて", "") & " " & cbEventEvent.Text
            dgvPrint.Tag = New String() {tscbSelectView.Text, strName.Trim}
        ElseIf tscbSelectView.SelectedIndex = 5 Then

            dgvPrint = dgvDatabase
            dgvPrint.Tag = New String() {tscbSelectView.Text, lbDatabaseTable.Text}
        End If
    End Sub

End Class
