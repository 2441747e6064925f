' Builds the form's right-click menu for its list boxes and grids. Before the menu opens, the
' Opening handler finds the control and cell under the mouse and moves the selection there. It
' stores the clicked row and column in intRowIndex and intColumnIndex, shows only the items that
' fit that spot, and cancels the menu where none do. Closed makes the shared items visible again,
' so each Opening starts from the same state. The click handlers run after the menu has closed and
' rely on that stored position and on which grid has focus: Hide Column forwards to a View-menu
' item, Copy fills the clipboard, and Clear deletes rows through OleDb and mirrors the change in
' the grid.
Imports System.Data
Imports System.Data.OleDb
Imports Microsoft.VisualBasic.FileIO
Imports System.ComponentModel

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ' The row of the cell that the context menu was opened on, as intColumnIndex keeps its column.
    Private intRowIndex As Integer

    'ポップアップメニュー表示前処理
    Private Sub cmsMenu_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles cmsMenu.Opening

        Dim pntMenu As Point
        Dim lsbMenu As ListBox
        Dim intIndex As Integer
        Dim pntCell As Point
        Dim dgvMenu As DataGridViewEX
        Dim hitCell As DataGridView.HitTestInfo
        Dim intGraphColorIndex As Integer

        ' List boxes select the item under the mouse, so a later command acts on it.
        ' IndexFromPoint gives ListBox.NoMatches (-1) on empty space, which clears the selection.
        ' Only cmsDataMove stays visible; every grid item and every graph-colour item is hidden.
        If CType(sender, ContextMenuStrip).SourceControl Is lbIndivisualName Or CType(sender, ContextMenuStrip).SourceControl Is lbRaceName Then
            lsbMenu = CType(CType(sender, ContextMenuStrip).SourceControl, ListBox)

            pntMenu = lsbMenu.PointToClient(Control.MousePosition)
            lsbMenu.SelectedIndex = lsbMenu.IndexFromPoint(pntMenu)
            cmsHideColumn.Visible = False
            cmsCopy.Visible = False
            cmsSeparator.Visible = False
            cmsClear.Visible = False
            cmsRowDelete.Visible = False
            cmsDataMove.Visible = True
            For intIndex = 0 To Settings.Instance.GraphColor.Length - 1 Step 1
                cmsMenu.Items("cmsGraphColor" & intIndex.ToString()).Visible = False
            Next
            cmsHideColumn.Enabled = True

        Else
            ' Every source control other than the two list boxes is cast to DataGridViewEX.
            ' Calling Select gives the grid focus, and cmsCopy_Click and cmsClear_Click later
            ' decide which grid to act on by checking focus.
            dgvMenu = CType(CType(sender, ContextMenuStrip).SourceControl, DataGridViewEX)
            dgvMenu.Select()
            pntCell = dgvMenu.PointToClient(Control.MousePosition)
            ' HitTest reports RowIndex -1 on a column header and ColumnIndex -1 on a row header.
            ' The branches below use these two signs to tell headers from data cells.
            hitCell = dgvMenu.HitTest(pntCell.X, pntCell.Y)
            ' Kept for cmsHideColumn_Click and cmsClear_Click, which run after the menu has closed.
            intColumnIndex = hitCell.ColumnIndex
            intRowIndex = hitCell.RowIndex

            If dgvMenu Is dgvGraphName Then
                ' dgvGraphName only gets a menu on data cells of its "色" column. There the menu
                ' shows nothing but the graph-colour items, without an image margin.
                If hitCell.ColumnIndex <> dgvGraphName.Columns("色").Index Or hitCell.RowIndex < 0 Then
                    e.Cancel = True
                    Exit Sub
                End If
                ' Right-clicking inside an existing multi-cell selection keeps that selection for
                ' Copy. Right-clicking outside it moves the current cell to the clicked one. The
                ' same test recurs in each grid branch below.
                If dgvMenu.SelectedCells.Contains(dgvMenu.Rows(hitCell.RowIndex).Cells(hitCell.ColumnIndex)) = False Then
                    dgvMenu.CurrentCell = dgvMenu.Rows(hitCell.RowIndex).Cells(hitCell.ColumnIndex)
                End If

                cmsHideColumn.Visible = False
                cmsCopy.Visible = False
                cmsSeparator.Visible = False
                cmsClear.Visible = False
                cmsRowDelete.Visible = False
                cmsHideColumn.Enabled = True

            ElseIf dgvMenu Is dgvBesttime Then
                ' This cancels on the row-header column and on headers of columns up to
                ' intFrozenIndex. For example, with intFrozenIndex = 2, the header of column 3
                ' shows Hide Column, the header of column 2 shows no menu, and a data cell shows
                ' only Copy.
                If hitCell.ColumnIndex < 0 Or (hitCell.RowIndex < 0 And hitCell.ColumnIndex <= intFrozenIndex) Then
                    e.Cancel = True
                    Exit Sub
                End If
                If hitCell.RowIndex >= 0 AndAlso dgvMenu.SelectedCells.Contains(dgvMenu.Rows(hitCell.RowIndex).Cells(hitCell.ColumnIndex)) = False Then
                    dgvMenu.CurrentCell = dgvMenu.Rows(hitCell.RowIndex).Cells(hitCell.ColumnIndex)
                End If

                cmsHideColumn.Visible = hitCell.RowIndex < 0
                cmsCopy.Visible = hitCell.ColumnIndex >= 0 And hitCell.RowIndex >= 0
                cmsSeparator.Visible = False
                cmsClear.Visible = False
                cmsRowDelete.Visible = False
                cmsHideColumn.Enabled = True

            ElseIf dgvMenu Is dgvDatabase Then
                ' Only existing data rows qualify; the new-row placeholder is excluded. A click on
                ' the row header selects that whole row, puts the current cell in column 1 and
                ' shows only Row Delete. A click on a cell shows only Copy.
                If (hitCell.RowIndex >= 0) = False OrElse dgvMenu.Rows(hitCell.RowIndex).IsNewRow = True Then
                    e.Cancel = True
                    Exit Sub
                End If
                If hitCell.ColumnIndex < 0 Then
                    dgvMenu.ClearSelection()
                    dgvMenu.Rows(hitCell.RowIndex).Selected = True
                    dgvMenu.CurrentCell = dgvMenu.Rows(hitCell.RowIndex).Cells(1)
                Else
                    If dgvMenu.SelectedCells.Contains(dgvMenu.Rows(hitCell.RowIndex).Cells(hitCell.ColumnIndex)) = False Then
                        dgvMenu.CurrentCell = dgvMenu.Rows(hitCell.RowIndex).Cells(hitCell.ColumnIndex)
                    End If
                End If

                cmsHideColumn.Visible = False
                cmsCopy.Visible = hitCell.ColumnIndex >= 0 And hitCell.RowIndex >= 0
                cmsSeparator.Visible = False
                cmsClear.Visible = False
                cmsRowDelete.Visible = hitCell.ColumnIndex < 0
                cmsHideColumn.Enabled = True

            ElseIf dgvMenu Is dgvBesttimeLap Then
                ' It needs a real data cell, not a header or the new row, and offers only Copy.
                If ((hitCell.RowIndex >= 0) = False Or hitCell.ColumnIndex < 0) OrElse dgvMenu.Rows(hitCell.RowIndex).IsNewRow = True Then
                    e.Cancel = True
                    Exit Sub
                End If
                If dgvMenu.SelectedCells.Contains(dgvMenu.Rows(hitCell.RowIndex).Cells(hitCell.ColumnIndex)) = False Then
                    dgvMenu.CurrentCell = dgvMenu.Rows(hitCell.RowIndex).Cells(hitCell.ColumnIndex)
                End If

                cmsHideColumn.Visible = False
                cmsCopy.Visible = hitCell.ColumnIndex >= 0 And hitCell.RowIndex >= 0
                cmsClear.Visible = False
                cmsSeparator.Visible = False
                cmsRowDelete.Visible = False
                cmsHideColumn.Enabled = True

            ElseIf dgvMenu Is dgvIndivisualLap Or dgvMenu Is dgvRaceLap Then
                ' The row header selects the row with the current cell in column 2 and shows Row
                ' Delete. Clear is offered only in columns right of "記録", the split columns that
                ' cmsClear_Click treats as distances. The separator appears only when both Copy
                ' and Clear show.
                If (hitCell.RowIndex >= 0) = False OrElse dgvMenu.Rows(hitCell.RowIndex).IsNewRow = True Then
                    e.Cancel = True
                    Exit Sub
                End If
                If hitCell.ColumnIndex < 0 Then
                    dgvMenu.ClearSelection()
                    dgvMenu.Rows(hitCell.RowIndex).Selected = True
                    dgvMenu.CurrentCell = dgvMenu.Rows(hitCell.RowIndex).Cells(2)
                Else
                    If dgvMenu.SelectedCells.Contains(dgvMenu.Rows(hitCell.RowIndex).Cells(hitCell.ColumnIndex)) = False Then
                        dgvMenu.CurrentCell = dgvMenu.Rows(hitCell.RowIndex).Cells(hitCell.ColumnIndex)
                    End If
                End If

                cmsHideColumn.Visible = False
                cmsCopy.Visible = hitCell.ColumnIndex >= 0 And hitCell.RowIndex >= 0
                cmsClear.Visible = (hitCell.RowIndex >= 0 And hitCell.ColumnIndex > dgvMenu.Columns("記録").Index)
                cmsSeparator.Visible = ((hitCell.ColumnIndex >= 0 And hitCell.RowIndex >= 0) And (hitCell.RowIndex >= 0 And hitCell.ColumnIndex > dgvMenu.Columns("記録").Index))
                cmsRowDelete.Visible = hitCell.ColumnIndex < 0
                cmsHideColumn.Enabled = True
            Else
                ' The rest of the grids share one rule. Frozen-column headers and the new row get
                ' no menu.
                If (hitCell.RowIndex < 0 And hitCell.ColumnIndex <= intFrozenIndex) Or (hitCell.RowIndex >= 0 AndAlso dgvMenu.Rows(hitCell.RowIndex).IsNewRow = True) Then
                    e.Cancel = True
                    Exit Sub
                End If
                If hitCell.ColumnIndex < 0 Then
                    dgvMenu.ClearSelection()
                    dgvMenu.Rows(hitCell.RowIndex).Selected = True
                    dgvMenu.CurrentCell = dgvMenu.Rows(hitCell.RowIndex).Cells(1)
                Else
                    If hitCell.RowIndex >= 0 AndAlso dgvMenu.SelectedCells.Contains(dgvMenu.Rows(hitCell.RowIndex).Cells(hitCell.ColumnIndex)) = False Then
                        dgvMenu.CurrentCell = dgvMenu.Rows(hitCell.RowIndex).Cells(hitCell.ColumnIndex)
                    End If
                End If

                ' For example, with intFrozenIndex = 1, the header of column 4 shows Hide Column.
                ' A data cell in column 4 shows Copy, the separator and Clear, one in column 1
                ' shows only Copy, and a row header shows Row Delete.
                cmsHideColumn.Visible = hitCell.RowIndex < 0 And hitCell.ColumnIndex > intFrozenIndex
                cmsCopy.Visible = hitCell.ColumnIndex >= 0 And hitCell.RowIndex >= 0
                cmsClear.Visible = (hitCell.RowIndex >= 0 And hitCell.ColumnIndex > intFrozenIndex)
                cmsSeparator.Visible = ((hitCell.ColumnIndex >= 0 And hitCell.RowIndex >= 0) And (hitCell.RowIndex >= 0 And hitCell.ColumnIndex > intFrozenIndex))
                cmsRowDelete.Visible = hitCell.ColumnIndex < 0
                ' Hide Column follows the enabled state of the first item in the View menu; the
                ' ranking view has no items, so nothing to hide there.
                cmsHideColumn.Enabled = miView.DropDownItems.Count <> 0 AndAlso miView.DropDownItems.Item(0).Enabled
            End If

            ' cmsDataMove is meant only for the list boxes, so every grid hides it.
            cmsDataMove.Visible = False

            ' Each GraphColor entry needs a menu item named "cmsGraphColor" plus its index. They
            ' appear only for dgvGraphName, and because every path through Opening sets them,
            ' Closed leaves them alone.
            For intGraphColorIndex = 0 To Settings.Instance.GraphColor.Length - 1 Step 1
                cmsMenu.Items("cmsGraphColor" & intGraphColorIndex.ToString).Visible = dgvMenu Is dgvGraphName
            Next

            cmsMenu.ShowImageMargin = Not dgvMenu Is dgvGraphName
        End If
    End Sub

    '実行後処理
    Private Sub cmsMenu_Closed(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripDropDownClosedEventArgs) Handles cmsMenu.Closed
        ' This undoes the hiding done in Opening. A later Opening only hides what it must and can
        ' count on these items starting visible.
        cmsHideColumn.Visible = True
        cmsCopy.Visible = True
        cmsClear.Visible = True
        cmsSeparator.Visible = True
        cmsRowDelete.Visible = True
        cmsDataMove.Visible = True
    End Sub

    '表示切り替え
    Private Sub cmsHideColumn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmsHideColumn.Click

        Dim dgvData As DataGridViewEX
        Dim intIndex As Integer
        Dim miColumn As ToolStripMenuItem

        ' By this time the menu has closed, but SourceControl still points at the clicked grid.
        ' intColumnIndex, saved in Opening, tells which column was clicked.
        dgvData = CType(cmsMenu.SourceControl, DataGridViewEX)
        For intIndex = 0 To miView.DropDownItems.Count - 1 Step 1
            ' The exact-type test skips separators and any other kind of View-menu entry.
            If Not miView.DropDownItems(intIndex).GetType Is GetType(ToolStripMenuItem) Then
                Continue For
            End If
            miColumn = CType(miView.DropDownItems(intIndex), ToolStripMenuItem)
            ' A column is matched to its View-menu item by header text. The first matching item's
            ' own click handler does the toggling, and if nothing matches nothing happens.
            If miColumn.Text <> dgvData.Columns(intColumnIndex).HeaderText Then
                Continue For
            End If
            miColumn.PerformClick()
            Exit Sub
        Next
    End Sub

    'コピー処理
    Private Sub cmsCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmsCopy.Click

        Dim dgvData As DataGridViewEX = Nothing

        ' Opening gave the clicked grid focus, so the focused grid is the one that was
        ' right-clicked. dgvGraphName has nothing to copy.
        If dgvBesttime.Focused Then
            dgvData = dgvBesttime
        ElseIf dgvBesttimeLap.Focused Then
            dgvData = dgvBesttimeLap
        ElseIf dgvIndivisual.Focused Then
            dgvData = dgvIndivisual
        ElseIf dgvIndivisualLap.Focused Then
            dgvData = dgvIndivisualLap
        ElseIf dgvRace.Focused Then
            dgvData = dgvRace
        ElseIf dgvRaceLap.Focused Then
            dgvData = dgvRaceLap
        ElseIf dgvGraphName.Focused Then
            Exit Sub
        ElseIf dgvEvent.Focused Then
            dgvData = dgvEvent
        ElseIf dgvDatabase.Focused Then
            dgvData = dgvDatabase
        End If

        ' GetClipboardContent returns Nothing when no cells are selected, and the clipboard is
        ' left unchanged.
        If dgvData.GetClipboardContent Is Nothing Then Exit Sub

        Clipboard.SetDataObject(dgvData.GetClipboardContent)
        ' Replaces the clipboard contents with only their plain-text form, so a paste gives
        ' tab-separated text rather than the grid's other clipboard formats. The Unicode form keeps
        ' Japanese text (Mono hands the 8-bit Text form back as "?"); an empty cell's is empty (Mono hands back Nothing).
        Clipboard.SetDataObject(If(Clipboard.GetData(DataFormats.UnicodeText), ""))
    End Sub

    'データクリア
    Private Sub cmsClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmsClear.Click

        Dim dgvData As DataGridViewEX
        Dim intDistance As Integer
        Dim strID As String

        ' On these grids the current cell holds a record. Its ID comes from the Tag of the
        ' matching lap grid, and an empty Tag means there is nothing to delete.
        If dgvIndivisual.Focused Or dgvRace.Focused Then
            dgvData = Nothing
            strID = ""
            If dgvIndivisual.Focused Then
                dgvData = dgvIndivisual
                strID = dgvIndivisualLap.Tag
            ElseIf dgvRace.Focused Then
                dgvData = dgvRace
                strID = dgvRaceLap.Tag
            End If
            If strID = "" Then Exit Sub

            Using cnData As New OleDbConnection(Provider)
                ' The lap times go first, then the record itself. The 記録ID parameter added once
                ' stays on the command, so the second DELETE reuses it. CInt requires the Tag to
                ' be numeric.
                Using cmdData As OleDbCommand = cnData.CreateCommand
                    cnData.Open()
                    cmdData.CommandText = "DELETE FROM ラップタイムDB WHERE 記録ID = ?"
                    cmdData.Parameters.AddWithValue("@記録ID", CInt(strID))
                    cmdData.ExecuteNonQuery()
                    cmdData.CommandText = "DELETE FROM 記録DB WHERE 記録ID = ?"
                    cmdData.ExecuteNonQuery()
                    cnData.Close()
                End Using
            End Using

            ' Only the clicked cell is emptied in the grid; the data in the rest of the row stays.
            dgvData.CurrentCell.Value = DBNull.Value
            ' The record is gone already: the row keeps no change for RowValidated to delete again.
            DirectCast(dgvData.CurrentRow.DataBoundItem, DataRowView).Row.AcceptChanges()
            Dim cell As DataGridViewCell
            cell = dgvData.CurrentCell
            ' Setting CurrentCell to Nothing and back makes the grid leave and re-enter the same
            ' cell. Its current-cell events then run again with the cleared value.
            dgvData.CurrentCell = Nothing
            dgvData.CurrentCell = cell

        ElseIf dgvIndivisualLap.Focused Or dgvRaceLap.Focused Then
            Dim dgvlap As DataGridViewEX
            dgvlap = Nothing
            intDistance = 0

            If dgvIndivisualLap.Focused Then
                dgvlap = dgvIndivisualLap
                ' The event's distance is looked up by the header text of the selected column in
                ' the record grid. Single quotes are doubled so the name stays one SQL string
                ' literal.
                intDistance = GetValuefromSQL("SELECT 距離 FROM 競技情報 WHERE 競技 = '" & dgvIndivisual.Columns(dgvIndivisual.CurrentCell.ColumnIndex).HeaderText.Replace("'", "''") & "'")
            ElseIf dgvRaceLap.Focused Then
                dgvlap = dgvRaceLap
                intDistance = GetValuefromSQL("SELECT 距離 FROM 競技情報 WHERE 競技 = '" & dgvRace.Columns(dgvRace.CurrentCell.ColumnIndex).HeaderText.Replace("'", "''") & "'")
            End If

            Using cnData As New OleDbConnection(Provider)
                Using cmdData As OleDbCommand = cnData.CreateCommand
                    cnData.Open()
                    ' Lap columns are named by distance. The clicked cell is cleared (a click inside
                    ' a selection leaves the current cell elsewhere). When the clicked column is the
                    ' event's full distance (for example column "400" for a 400 m event), the whole
                    ' lap row is removed from both the database and the bound DataTable. Otherwise
                    ' only that one split is deleted and its cell emptied.
                    If intColumnIndex = dgvlap.Columns(intDistance.ToString).Index Then
                        cmdData.CommandText = "DELETE FROM ラップタイムDB WHERE 記録ID = ? AND レースID = ?"
                        cmdData.Parameters.AddWithValue("@記録ID", dgvlap.Rows(intRowIndex).Cells("記録ID").Value)
                        cmdData.Parameters.AddWithValue("@レースID", dgvlap.Rows(intRowIndex).Cells("レース").Value)
                        ' The bound DataTable row with the same 記録ID and レース value is found and
                        ' deleted. The whole lap row disappears from the grid without a reload.
                        Dim dr() As DataRow = CType(dgvlap.DataSource, DataTable).Select("記録ID = " & dgvlap.Rows(intRowIndex).Cells("記録ID").Value.ToString & " AND レースID = " & dgvlap.Rows(intRowIndex).Cells("レース").Value.ToString)
                        dr(0).Delete()
                    Else
                        cmdData.CommandText = "DELETE FROM ラップタイムDB WHERE 記録ID = ? AND レースID = ? AND 距離 = ?"
                        cmdData.Parameters.AddWithValue("@記録ID", dgvlap.Rows(intRowIndex).Cells("記録ID").Value)
                        cmdData.Parameters.AddWithValue("@レースID", dgvlap.Rows(intRowIndex).Cells("レース").Value)
                        ' Split columns are named by their distance, so the column Name must parse
                        ' as an integer. For example, column "200" deletes the 200 m split.
                        cmdData.Parameters.AddWithValue("@距離", CInt(dgvlap.Columns(intColumnIndex).Name))
                        dgvlap.Rows(intRowIndex).Cells(intColumnIndex).Value = DBNull.Value
                    End If
                    ' One execute runs whichever DELETE the branch above prepared.
                    cmdData.ExecuteNonQuery()
                    cnData.Close()
                End Using
            End Using
        End If
    End Sub

End Class
