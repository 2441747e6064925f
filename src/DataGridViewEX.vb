''' <summary>
''' The grid that every grid of the program uses: Enter can move to the right, and bound columns
''' are set up as the views show them.
''' </summary>
Public Class DataGridViewEX
    Inherits DataGridView

    ''' <summary>
    ''' False makes Enter move the current cell to the right, as Tab does; True keeps the usual
    ''' downward move.
    ''' </summary>
    Public Property CellMoveVertical As Boolean = True

    ' Mono brings Enter here both while a cell is edited and while it is not.
    Protected Overrides Function ProcessDataGridViewKey(ByVal e As KeyEventArgs) As Boolean
        ' Tab from the last shown column: Mono goes on to the hidden columns after it, where no cell can be current, and
        ' drops the edit with the current cell; .NET goes on to the first shown cell of the next row.
        If (e.KeyCode = Keys.Tab OrElse (Not CellMoveVertical AndAlso e.KeyCode = Keys.Enter)) AndAlso Not e.Shift AndAlso CurrentCell IsNot Nothing AndAlso CurrentCell.OwningColumn Is ShownColumns().Last AndAlso CurrentCellAddress.Y < Rows.Count - 1 Then
            CurrentCell = Rows(CurrentCellAddress.Y + 1).Cells(ShownColumns().First.Index)
            Return True
        End If
        If Not CellMoveVertical AndAlso e.KeyCode = Keys.Enter Then Return ProcessTabKey(e.KeyData)
        ' Home, End, Left and Right: Mono goes by the display order of all the columns to a hidden one, and then leaves no
        ' cell current or stays; .NET goes to the row's first, last, previous or next shown cell.
        If CurrentCell IsNot Nothing AndAlso Not e.Control AndAlso {Keys.Home, Keys.End, Keys.Left, Keys.Right}.Contains(e.KeyCode) Then
            Dim lstShown As List(Of DataGridViewColumn) = ShownColumns().ToList
            Dim intShown As Integer = lstShown.IndexOf(CurrentCell.OwningColumn) + If(e.KeyCode = Keys.Left, -1, 1)
            If e.KeyCode = Keys.Home Then intShown = 0 Else If e.KeyCode = Keys.End Then intShown = lstShown.Count - 1
            CurrentCell = Rows(CurrentCellAddress.Y).Cells(lstShown(Math.Max(0, Math.Min(intShown, lstShown.Count - 1))).Index)
            Return True
        End If
        ' Delete: Mono removes the selected rows without UserDeletingRow, by which the views delete (or keep) them.
        If e.KeyCode = Keys.Delete AndAlso AllowUserToDeleteRows AndAlso Not IsCurrentCellInEditMode Then
            For Each row As DataGridViewRow In SelectedRows.Cast(Of DataGridViewRow).ToList
                Dim args As New DataGridViewRowCancelEventArgs(row)
                If Not row.IsNewRow Then OnUserDeletingRow(args)
                If args.Cancel Then Return True
            Next
        End If
        ' Escape: the grid is made the active control first, which Mono's cancelled edit box would hand on to the next
        ' control; out of an edit, a row that the user added and that is not saved is dropped (not the new row behind
        ' which Mono keeps a data row), as .NET cancels its new row.
        If e.KeyCode = Keys.Escape AndAlso IsCurrentCellInEditMode Then
            CancelCellEdit()
            Return True
        ElseIf e.KeyCode = Keys.Escape AndAlso TypeOf CurrentRow?.DataBoundItem Is DataRowView Then
            Dim drv As DataRowView = DirectCast(CurrentRow.DataBoundItem, DataRowView)
            If Not CurrentRow.IsNewRow AndAlso (drv.IsNew OrElse drv.Row.RowState = DataRowState.Added) Then drv.Delete()
        End If
        Return MyBase.ProcessDataGridViewKey(e)
    End Function

    ' The shown columns, in the order they are shown.
    Private Function ShownColumns() As IEnumerable(Of DataGridViewColumn)
        Return Columns.Cast(Of DataGridViewColumn).Where(Function(c) c.Visible).OrderBy(Function(c) c.DisplayIndex)
    End Function

    ' The edit is cancelled, the grid made the active control first, and CellEndEdit raised, as .NET raises it (Mono
    ' does not).
    Private Sub CancelCellEdit()
        [Select]()
        ' The new row's edit cancelled, Mono shows the new row again and makes it current, but fails where it was the
        ' grid's only row: its current cell is gone with the row. The cell is made current again.
        Dim args As New DataGridViewCellEventArgs(CurrentCellAddress.X, CurrentCellAddress.Y)
        Try
            CancelEdit()
        Catch ex As NullReferenceException When CurrentCell Is Nothing
            CurrentCell = Rows(NewRowIndex).Cells(args.ColumnIndex)
        End Try
        MyBase.OnCellEndEdit(args)
    End Sub

    ' Mono begins the edit on each message of a key (down, character, up), the later ones also while the message box
    ' of CellBeginEdit is open: the key asks CellBeginEdit once.
    Private blnInKey, blnKeyAsked As Boolean
    Protected Overrides Function ProcessKeyEventArgs(ByRef m As Message) As Boolean
        Dim blnOuter As Boolean = blnInKey
        If m.Msg = &H100 Then blnKeyAsked = False
        blnInKey = True
        ProcessKeyEventArgs = MyBase.ProcessKeyEventArgs(m)
        blnInKey = blnOuter
    End Function

    Protected Overrides Sub OnCellBeginEdit(ByVal e As DataGridViewCellCancelEventArgs)
        e.Cancel = blnInKey AndAlso blnKeyAsked
        blnKeyAsked = blnInKey
        If Not e.Cancel Then MyBase.OnCellBeginEdit(e)
    End Sub

    ' Mono focuses a selected control only while its window holds the focus, which the window does not get back
    ' from a closed dialog where no window manager hands it on: the grid takes it, as .NET's Select gives it.
    Protected Overrides Sub [Select](ByVal directed As Boolean, ByVal forward As Boolean)
        MyBase.Select(directed, forward)
        If Not ContainsFocus Then Focus()
    End Sub

    ' Mono's grid raises none of CellParsing, RowValidating, RowValidated and DefaultValuesNeeded, by
    ' which the views parse, save and fill their rows; they are raised here where .NET raises them.

    ' Mono never marks the current cell dirty (the CellValidating handlers check it first): it is while its
    ' edit differs from what it shows.
    Public Shadows ReadOnly Property IsCurrentCellDirty As Boolean
        Get
            Return IsCurrentCellInEditMode AndAlso Not Equals(CurrentCell.EditedFormattedValue, CurrentCell.FormattedValue)
        End Get
    End Property

    ' The current cell moves to another row: the row it leaves is validated first.
    Protected Overrides Function SetCurrentCellAddressCore(ByVal columnIndex As Integer, ByVal rowIndex As Integer, ByVal setAnchorCellAddress As Boolean, ByVal validateCurrentCell As Boolean, ByVal throughMouseClick As Boolean) As Boolean
        If blnNewRowEnded Then
            blnNewRowEnded = False
            Return False
        End If
        If CommitRefused() Then Return False
        ' The current row's data is deleted (Mono moves the current cell off the row before the row leaves): the row
        ' is not validated, and the cell goes to the row before rather than into the new row, where Mono would add a
        ' data row, as .NET's current row does. The row after it is entered once the row is gone (OnRowsRemoved), as
        ' in .NET: entered before, it would read the data of the row after it, and the cell keep its old index.
        If rowIndex >= 0 AndAlso DataSource IsNot Nothing AndAlso Rows.Count - If(AllowUserToAddRows, 1, 0) > BindingContext(DataSource, DataMember).Count Then
            If rowIndex = CurrentCellAddress.Y + 1 AndAlso rowIndex <> NewRowIndex Then
                intColumnAfterDelete = columnIndex
                MyBase.SetCurrentCellAddressCore(-1, -1, setAnchorCellAddress, False, throughMouseClick)
                Return False
            End If
            If rowIndex <> NewRowIndex Then Return MyBase.SetCurrentCellAddressCore(columnIndex, rowIndex, setAnchorCellAddress, False, throughMouseClick)
            If rowIndex < 2 Then columnIndex = -1
            MyBase.SetCurrentCellAddressCore(columnIndex, rowIndex - 2, setAnchorCellAddress, False, throughMouseClick)
            Return False
        End If
        If Not blnAdding AndAlso rowIndex >= 0 AndAlso CurrentCell IsNot Nothing AndAlso rowIndex <> CurrentCell.RowIndex Then
            If Not ValidateCurrentRow() Then Return False
            ' The new row left, its data row dropped, Mono's current cell may have gone to the cell clicked: a click
            ' there would begin its edit.
            If CurrentCellAddress = New Point(columnIndex, rowIndex) Then Return True
        End If
        ' A move along the new row, nothing typed: Mono would drop the row's data row first and then enter the cell it
        ' had taken from the dropped row; .NET keeps the row, as it is kept here.
        Dim blnAlongNewRow As Boolean = rowIndex = CurrentCellAddress.Y AndAlso CurrentRow IsNot Nothing AndAlso CurrentRow.IsNewRow AndAlso Not IsCurrentCellInEditMode AndAlso CBool(fldNewRowEditing.GetValue(Me))
        If blnAlongNewRow Then fldNewRowEditing.SetValue(Me, False)
        SetCurrentCellAddressCore = MyBase.SetCurrentCellAddressCore(columnIndex, rowIndex, setAnchorCellAddress, validateCurrentCell, throughMouseClick)
        If blnAlongNewRow Then fldNewRowEditing.SetValue(Me, True)
    End Function

    ' Mono's grid's flag for a new row it has added a data row for.
    Private Shared ReadOnly fldNewRowEditing As Reflection.FieldInfo = GetType(DataGridView).GetField("new_row_editing", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)

    Private intColumnAfterDelete As Integer = -1
    Protected Overrides Sub OnRowsRemoved(ByVal e As DataGridViewRowsRemovedEventArgs)
        MyBase.OnRowsRemoved(e)
        If intColumnAfterDelete >= 0 Then CurrentCell = Rows(BindingContext(DataSource, DataMember).Position).Cells(intColumnAfterDelete)
        intColumnAfterDelete = -1
    End Sub

    ' A refused edit keeps its cell here, the edit box holding the focus: Mono's EndEdit would commit the data
    ' source's current row all the same, and a row being added would then show twice.
    ' A committed edit makes the grid the active control again, as .NET does before the edit box goes: Mono would hand
    ' on to the next control, which validates the row in the middle of the move.
    Private Function CommitRefused() As Boolean
        If Not IsCurrentCellInEditMode Then Return False
        If Not CommitEdit(DataGridViewDataErrorContexts.Commit) Then
            EditingControl.Focus()
            Return True
        End If
        If GetContainerControl().ActiveControl Is EditingControl Then [Select]()
        Return False
    End Function

    ' Mono's grid ends its edit on Leave, ahead of Validating, and commits the row being added even when the edit is
    ' refused: the edit is left to OnValidating, as .NET leaves it.
    Protected Overrides Sub OnLeave(ByVal e As EventArgs)
        If Not IsCurrentCellInEditMode Then MyBase.OnLeave(e)
    End Sub

    ' A click ends the edit in Mono's grid first (a refused one stops it here); on a row header it makes its row the
    ' current one, as in .NET (the row-delete command reads it): Mono's grid only selects the row.
    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        ' A right-click leaves the current cell and its edit as they are, as in .NET (the context menu makes the clicked
        ' cell current where it is not selected): Mono's would begin an edit on the current cell.
        If e.Button = MouseButtons.Right Then Return
        ' An edit of the new row with nothing typed is cancelled: Mono's EndEdit would make the new row a row typed in.
        If IsCurrentCellInEditMode AndAlso CurrentRow.IsNewRow AndAlso Not IsCurrentCellDirty Then CancelCellEdit()
        If CommitRefused() Then Return
        Dim hit As HitTestInfo = HitTest(e.X, e.Y)
        If e.Button = MouseButtons.Left AndAlso hit.Type = DataGridViewHitTestType.RowHeader AndAlso hit.RowIndex <> CurrentCellAddress.Y Then
            SetCurrentCellAddressCore(ShownColumns().First.Index, hit.RowIndex, False, True, False)
        End If
        MyBase.OnMouseDown(e)
    End Sub

    ' The focus leaves the grid: its current row is validated too.
    Protected Overrides Sub OnValidating(ByVal e As System.ComponentModel.CancelEventArgs)
        If CurrentCell IsNot Nothing AndAlso (CommitRefused() OrElse Not ValidateCurrentRow()) Then e.Cancel = True
        MyBase.OnValidating(e)
    End Sub

    ' The cell's edit is ended, RowValidating may keep the row, its edit is handed to the data source
    ' (RowValidated reads it there, as .NET's order gives), then RowValidated.
    Private Function ValidateCurrentRow() As Boolean
        If Not EndEdit() Then Return False
        Dim args As New DataGridViewCellCancelEventArgs(CurrentCell.ColumnIndex, CurrentCell.RowIndex)
        OnRowValidating(args)
        ' A kept row keeps the focus too, which Mono's window may not have got back from the handler's message.
        If args.Cancel Then
            Focus()
            Return False
        End If
        If DataSource Is Nothing Then
        ElseIf Not CurrentRow.IsNewRow Then
            Dim cm As CurrencyManager = DirectCast(BindingContext(DataSource, DataMember), CurrencyManager)
            Dim intRows As Integer = Rows.Count
            cm.EndCurrentEdit()
            ' A row that the user added is shown a second time by Mono once it is committed: the rows are shown
            ' again from the data.
            If Rows.Count > intRows Then cm.Refresh()
        ElseIf TypeOf CurrentRow.DataBoundItem Is DataRowView Then
            ' The new row left untouched is no data row in .NET: Mono's is dropped, and a new row shown again.
            DirectCast(CurrentRow.DataBoundItem, DataRowView).CancelEdit()
            AllowUserToAddRows = False
            AllowUserToAddRows = True
        End If
        OnRowValidated(New DataGridViewCellEventArgs(args.ColumnIndex, args.RowIndex))
        Return True
    End Function

    ' Mono adds the data row when the current cell enters the new row: its defaults are asked for then.
    ' The position change of that AddNew enters here again, which would add a second row; so does each move along
    ' the new row once its data row is added (Mono's own move in AddNew forgets that it is).
    Private blnAdding As Boolean
    Protected Overrides Sub OnUserAddedRow(ByVal e As DataGridViewRowEventArgs)
        If blnAdding OrElse TypeOf Rows(NewRowIndex).DataBoundItem Is DataRowView Then Return
        Dim intColumn As Integer = CurrentCellAddress.X
        blnAdding = True
        MyBase.OnUserAddedRow(e)
        blnAdding = False
        ' In a grid of no other row, Mono's AddNew takes the current cell to the first column.
        If CurrentCellAddress.X <> intColumn Then CurrentCell = Rows(NewRowIndex).Cells(intColumn)
        OnDefaultValuesNeeded(New DataGridViewRowEventArgs(CurrentRow))
    End Sub

    ' A cell of the new row is committed: Mono moves on to the next new row (SetCurrentCellAddressCore keeps the
    ' cell); .NET stays in the row, which the user goes on filling.
    Private blnNewRowEnded As Boolean
    Protected Overrides Sub OnCellEndEdit(ByVal e As DataGridViewCellEventArgs)
        blnNewRowEnded = (e.RowIndex = NewRowIndex)
        MyBase.OnCellEndEdit(e)
    End Sub

    ' Mono reads the cells of the new row as Nothing even once its data row is added, which .NET reads.
    Private Shared Function NewRowValue(ByVal cell As DataGridViewCell, ByVal value As Object) As Object
        If value Is Nothing AndAlso TypeOf cell.OwningRow.DataBoundItem Is DataRowView AndAlso cell.OwningColumn.DataPropertyName <> "" Then Return DirectCast(cell.OwningRow.DataBoundItem, DataRowView)(cell.OwningColumn.DataPropertyName)
        Return value
    End Function

    ' Bound and added text columns get the cell that raises CellParsing.
    Protected Overrides Sub OnColumnAdded(ByVal e As DataGridViewColumnEventArgs)
        If e.Column.CellTemplate IsNot Nothing AndAlso e.Column.CellTemplate.GetType() Is GetType(DataGridViewTextBoxCell) Then e.Column.CellTemplate = New ParsingTextBoxCell
        MyBase.OnColumnAdded(e)
    End Sub

    ''' <summary>
    ''' Sets up column i after binding: ID columns are hidden, dates show as yyyy/MM/dd, and record
    ''' columns (記録, and the columns named by a number: 競技ID in the record grids, the distance in
    ''' the lap grids) show a record such as 123.45 as 1:23.45, with the saved record or lap width.
    ''' </summary>
    Public Sub SetDataGridViewColumn(ByVal i As Integer)
        Dim col As DataGridViewColumn = Columns(i)

        If col.Name.EndsWith("ID") Then
            ' A hidden cell cannot stay current (Mono leaves it so); the callers then make the
            ' first shown cell current.
            If CurrentCell IsNot Nothing AndAlso CurrentCell.ColumnIndex = i Then CurrentCell = Nothing
            col.Visible = False
        End If
        If col.ValueType Is GetType(DateTime) Then col.DefaultCellStyle.Format = "yyyy/MM/dd"
        If col.Name <> "記録" AndAlso Not IsInteger(col.Name) Then Exit Sub

        col.DefaultCellStyle.Format = "0:00.00"
        ' Lap grids are told apart by their name, as SetColumnWidth does.
        If Name.Contains("Lap") Then
            col.Width = Settings.Instance.LapColumnWidth
        Else
            col.Width = Settings.Instance.RecordColumnWidth
            ' Events over 10000 m take hours as well.
            If IsInteger(col.Name) AndAlso GetValuefromSQL("SELECT 距離 FROM 競技情報 WHERE 競技ID = " & col.Name) > 10000 Then col.DefaultCellStyle.Format = "0:00:00.00"
        End If
    End Sub

    ''' <summary>
    ''' Replaces the bound column strName with a combo-box column of the same name at the same
    ''' place. Its value is the row's strName & "ID"; it lists strName & "マスタ" by name.
    ''' </summary>
    Public Sub SetDataGridViewComboBoxColumn(ByVal strName As String)
        Dim cmb As New DataGridViewComboBoxColumn
        cmb.CellTemplate = New MasterComboBoxCell
        cmb.Name = strName
        cmb.HeaderText = strName
        cmb.DataPropertyName = strName & "ID"
        cmb.DataSource = GetTableFromName(strName & "マスタ")
        cmb.ValueMember = strName & "ID"
        cmb.DisplayMember = strName

        Dim intIndex As Integer = Columns(strName).Index
        Columns.RemoveAt(intIndex)
        Columns.Insert(intIndex, cmb)
    End Sub

    ' A cleared data source takes its combo columns along (code-added columns stay otherwise), so the
    ' next source binds its strName & "ID" column again and gets a combo of its own.
    ' Mono's grid scrolls past the widths of its hidden columns too, and keeps the first column it shows when its
    ' columns go, which its painting then reads: a grid bound anew starts unscrolled.
    Protected Overrides Sub OnDataSourceChanged(ByVal e As EventArgs)
        If DataSource Is Nothing Then
            For Each col As DataGridViewColumn In Columns.Cast(Of DataGridViewColumn)().Where(Function(c) TypeOf c.CellTemplate Is MasterComboBoxCell).ToList()
                Columns.Remove(col)
            Next
        End If
        Unscroll()
        MyBase.OnDataSourceChanged(e)
    End Sub

    Private Sub Unscroll()
        HorizontalScrollBar.Value = 0
        HorizontalScrollingOffset = 0
        GetType(DataGridView).GetField("first_col_index", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)?.SetValue(Me, 0)
    End Sub

    ' A grid grown wide enough for all its columns (the event panel beside it closed) loses its scroll bar in Mono's
    ' painting but stays scrolled, the columns scrolled past out of reach: it goes back to its first column, as in .NET.
    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        If HorizontalScrollBar.Visible OrElse HorizontalScrollingOffset = 0 Then Return
        Unscroll()
        Invalidate()
    End Sub

    ''' <summary>The column shown at display position i.</summary>
    Public Function GetColumnFromDisplayIndex(ByVal i As Integer) As DataGridViewColumn
        Return Columns.Cast(Of DataGridViewColumn)().First(Function(c) c.DisplayIndex = i)
    End Function

    ''' <summary>
    ''' The cell of bound and added text columns. Mono's CommitEdit, the one caller of ParseFormattedValue,
    ''' parses the edit before CellValidating and raises no CellParsing: the text goes on as typed, so that
    ''' CellValidating reads it as in .NET, and is parsed when the edit is set, CellParsing first, whose
    ''' value is taken when it fits the column (DBNull, an empty entry, too).
    ''' </summary>
    Private Class ParsingTextBoxCell
        Inherits DataGridViewTextBoxCell

        Public Overrides Function ParseFormattedValue(ByVal formattedValue As Object, ByVal cellStyle As DataGridViewCellStyle, ByVal formattedValueTypeConverter As System.ComponentModel.TypeConverter, ByVal valueTypeConverter As System.ComponentModel.TypeConverter) As Object
            Return formattedValue
        End Function

        ' The edit box's text is read now: CellValidating may have replaced it. Mono's CommitEdit sets an edit left as
        ' it was too, which marks the data row changed (saved again with a new 登録日時); .NET sets no such edit.
        Protected Overrides Function SetValue(ByVal rowIndex As Integer, ByVal value As Object) As Boolean
            If IsInEditMode AndAlso Not DirectCast(DataGridView, DataGridViewEX).IsCurrentCellDirty Then Return True
            If IsInEditMode Then
                Dim args As New DataGridViewCellParsingEventArgs(rowIndex, ColumnIndex, EditedFormattedValue, ValueType, InheritedStyle)
                DirectCast(DataGridView, DataGridViewEX).OnCellParsing(args)
                If args.ParsingApplied AndAlso (args.Value Is DBNull.Value OrElse ValueType.IsInstanceOfType(args.Value)) Then
                    value = args.Value
                Else
                    value = MyBase.ParseFormattedValue(EditedFormattedValue, args.InheritedCellStyle, Nothing, Nothing)
                End If
            End If
            Return MyBase.SetValue(rowIndex, value)
        End Function

        Protected Overrides Function GetValue(ByVal rowIndex As Integer) As Object
            Return NewRowValue(Me, MyBase.GetValue(rowIndex))
        End Function
    End Class

    ''' <summary>
    ''' A combo cell that shows the name of its ID and takes a picked name back as the ID, which
    ''' Mono's combo cell does not do: it shows and parses the raw value.
    ''' </summary>
    Private Class MasterComboBoxCell
        Inherits DataGridViewComboBoxCell

        Protected Overrides Function GetFormattedValue(ByVal value As Object, ByVal rowIndex As Integer, ByRef cellStyle As DataGridViewCellStyle, ByVal valueTypeConverter As System.ComponentModel.TypeConverter, ByVal formattedValueTypeConverter As System.ComponentModel.TypeConverter, ByVal context As DataGridViewDataErrorContexts) As Object
            Return Convert.ToString(Lookup(ValueMember, value, DisplayMember))
        End Function

        ' The picked name goes on to CellValidating, as in ParsingTextBoxCell, and is taken back as the ID when set.
        Public Overrides Function ParseFormattedValue(ByVal formattedValue As Object, ByVal cellStyle As DataGridViewCellStyle, ByVal formattedValueTypeConverter As System.ComponentModel.TypeConverter, ByVal valueTypeConverter As System.ComponentModel.TypeConverter) As Object
            Return formattedValue
        End Function

        Protected Overrides Function SetValue(ByVal rowIndex As Integer, ByVal value As Object) As Boolean
            If IsInEditMode AndAlso Not DirectCast(DataGridView, DataGridViewEX).IsCurrentCellDirty Then Return True
            If IsInEditMode Then value = Lookup(DisplayMember, EditedFormattedValue, ValueMember)
            Return MyBase.SetValue(rowIndex, value)
        End Function

        ' Mono opens the drop-down on the first item; it starts on the cell's own name.
        Public Overrides Sub InitializeEditingControl(ByVal rowIndex As Integer, ByVal initialFormattedValue As Object, ByVal dataGridViewCellStyle As DataGridViewCellStyle)
            MyBase.InitializeEditingControl(rowIndex, initialFormattedValue, dataGridViewCellStyle)
            DataGridView.EditingControl.Text = Convert.ToString(initialFormattedValue)
        End Sub

        Protected Overrides Function GetValue(ByVal rowIndex As Integer) As Object
            Return NewRowValue(Me, MyBase.GetValue(rowIndex))
        End Function

        ' The master row whose strFrom column reads as value gives its strTo column.
        Private Function Lookup(ByVal strFrom As String, ByVal value As Object, ByVal strTo As String) As Object
            For Each dr As DataRow In DirectCast(DataSource, DataTable).Rows
                If Convert.ToString(dr(strFrom)) = Convert.ToString(value) Then Return dr(strTo)
            Next
            Return DBNull.Value
        End Function
    End Class
End Class
