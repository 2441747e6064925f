' Backs three panels of the main form: a graph of checked players, an event ranking list and a
' table editor. On the graph panel, SetpnlGraph rebuilds the player grid, its check and colour
' columns and the view menu, and the scope boxes are checked in Validating and then saved to
' Settings in Validated. Paint passes the grid and the view menu to DrawGraph through the shared
' dgvPrint and miPrint fields, and the shared boolGraphRefresh flag holds off drawing while a
' rebuild runs. The event panel is rebuilt each time it is shown, and every filter control funnels
' into SetdgvEventFilter, which writes one DataView RowFilter. On the database panel, the selected
' table name picks the query, the combo columns and the per-row lock rules.
Imports System.ComponentModel

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Field"

#End Region

#Region "Method"
#Region "pnlGraph"
#Region "Event"
    ''' <summary>
    ''' Shared by both scope boxes, so it works on the sender. The text is read as a year in
    ''' characters 0-3 and a month in characters 5-6, skipping character 4 as a separator: "2012/07"
    ''' gives 2012 and 07. Setting e.Cancel keeps focus in the box, and Validated, which stores the
    ''' value, does not run.
    ''' </summary>
    Private Sub mtxtGraphScope_Validating(ByVal sender As Object, ByVal e As CancelEventArgs) Handles mtxtGraphScope1.Validating, mtxtGraphScope2.Validating
        With DirectCast(sender, MaskedTextBox)
            Dim strYear As String = .Text.Substring(0, 4)
            Dim strMonth As String = .Text.Substring(5, 2)

            ' The first branch rejects non-numeric parts. The second branch rejects a year outside
            ' MIN_YEAR..MAX_YEAR or a month outside 1..12, such as "2012/13".
            If Not IsInteger(strYear) Or Not IsInteger(strMonth) Then

                MessageBox.Show("範囲の入力が正しくありません。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                e.Cancel = True

            ElseIf Convert.ToInt32(strYear) > MAX_YEAR Or
               Convert.ToInt32(strYear) < MIN_YEAR Or
               Convert.ToInt32(strMonth) > 12 Or
               Convert.ToInt32(strMonth) < 1 Then

                MessageBox.Show("範囲の入力が正しくありません。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                e.Cancel = True

            Else
                'エラー無しの場合
                ' Painted once Validated has saved the text, which the graph is drawn from.
                picGraphView.Invalidate()
            End If
        End With
    End Sub

    ''' <summary>
    ''' Runs only after Validating accepted the text. The value goes into slot 0 of GraphScope and
    ''' is written to disk at once, so the range survives a restart.
    ''' </summary>
    Private Sub mtxtGraphScope1_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles mtxtGraphScope1.Validated

        Settings.Instance.GraphScope(0) = mtxtGraphScope1.Text
        Settings.SaveToBinaryFile()

    End Sub

    ''' <summary>
    ''' Same as the first scope box, but stores into slot 1 of GraphScope.
    ''' </summary>
    Private Sub mtxtGraphScope2_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles mtxtGraphScope2.Validated

        Settings.Instance.GraphScope(1) = mtxtGraphScope2.Text
        Settings.SaveToBinaryFile()

    End Sub

    ''' <summary>
    ''' Keeps the player grid ending 16 pixels above the first record label. For example, with the
    ''' label top at 400 and the grid top at 40, the height becomes 344.
    ''' </summary>
    Private Sub pnlGraphView_SizeChanged(sender As Object, e As EventArgs) Handles pnlGraphView.SizeChanged
        dgvGraphName.Height = lblGraphRecord1.Top - dgvGraphName.Top - 16
    End Sub

    Private Sub picGraphView_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles picGraphView.Paint
        ' boolGraphRefresh is False while SetpnlGraph or the colour refresh is rebuilding the
        ' grid, so no half-built grid is drawn.
        If Not boolGraphRefresh Then Exit Sub

        ' DrawGraph takes only the Graphics and the bounds, and reads the grid and the view menu
        ' from these form fields, so both fields must be set before the call.
        dgvPrint = dgvGraphName
        miPrint = miView

        ' The Tag is rebuilt on every paint, so it always carries the current view name, both
        ' scopes and both records as last accepted (Validated saves them), in this order: a text
        ' that Validating refused stays out of the graph, which Mono repaints under its message box.
        dgvPrint.Tag = New String() {tscbSelectView.Text, _
                                     Settings.Instance.GraphScope(0), _
                                     Settings.Instance.GraphScope(1), _
                                     Settings.Instance.GraphRecord(0), _
                                     Settings.Instance.GraphRecord(1)}

        'フィールド変数dgvPrintを参照するため
        'フィールド変数dgvPrintはpnlGraph～、cbGraph～のメソッドで設定する
        DrawGraph(e.Graphics, picGraphView.ClientRectangle)
    End Sub

    ''' <summary>
    ''' Rebuilds the graph panel from the database and from Settings. The grid ends up with the
    ''' check column first, then the player columns from the query, then the colour column. Drawing
    ''' is switched off at the start and switched back on just before the final synchronous Refresh.
    ''' </summary>
    Private Sub SetpnlGraph()
        Dim drRow As DataRow
        Dim miItem As ToolStripMenuItem
        Dim checked As Boolean

        boolGraphRefresh = False

        ' タブページの内容を初期化
        cbGraphSex.Items.Clear()
        ' Clearing DataSource before ValueMember lets the bindings be rebuilt without ValueMember
        ' pointing at a column of the old table.
        cbGraphGroup.DataSource = Nothing
        cbGraphGroup.ValueMember = ""

        dgvGraphName.Columns.Clear()
        dgvGraphName.DataSource = Nothing

        '******************
        '*
        '* チェックカラムをdgvGraphNameに追加
        '*
        '******************
        Dim chkColumn As New DataGridViewCheckBoxColumn()
        ' The column name is how later code finds this column, for example to place the header
        ' check box.
        chkColumn.Name = "チェック"
        chkColumn.HeaderText = "C"
        dgvGraphName.Columns.Add(chkColumn)

        dgvGraphName.DataSource = GetTableFromSQL("SELECT 選手ID, 氏名, 性別ID, グループID FROM 選手マスタ ORDER BY 選手ID")

        Dim colColumn As New DataGridViewTextBoxColumn()
        colColumn.Name = "色"
        colColumn.HeaderText = "色"
        dgvGraphName.Columns.Add(colColumn)


        '******************
        '*
        '* dgvGraphNameの列の表示・非表示と順序を読込み
        '*
        '******************
        For i As Integer = 0 To dgvGraphName.Columns.Count - 1
            ' SetDataGridViewColumn applies the stored visibility and order for each column. The
            ' first visible column of row 0 becomes the current cell, and only when there are rows
            ' and no cell is current yet.
            dgvGraphName.SetDataGridViewColumn(i)

            'SetDataGridViewColumn()のCurrentCellを設定するタイミングを逃す
            '列の再設定(非表示、順序)を受けてRowState.Unshared から RowState.Shared に遷移しないため
            'dgvGraphNameの列を手動で再設定しないとCurrentCellを設定できやしない
            'そのため、SetDataGridViewColumn()メソッド実行後にCurrentCellを設定する
            If dgvGraphName.Rows.Count <> 0 AndAlso _
                dgvGraphName.CurrentCell Is Nothing AndAlso _
                dgvGraphName.Columns(i).Visible Then

                dgvGraphName.CurrentCell = dgvGraphName.Rows(0).Cells(i)
            End If
        Next

        '******************
        '*
        '* 交互色を設定
        '*
        '******************
        dgvGraphName.AlternatingRowsDefaultCellStyle.BackColor = Settings.Instance.RowsDefaultBackColor

        '******************
        '*
        '* ヘッダの全チェックボタンをdgvGraphNameに追加
        '*
        '******************
        Dim chkBox As New CheckBox

        chkBox.Text = ""
        chkBox.AutoSize = True
        chkBox.TabStop = False
        ' The check box sits inside the grid's own control collection, so it moves with the grid.
        ' CheckBox_CheckedChanged handles the all-check action.
        dgvGraphName.Controls.Add(chkBox)
        AddHandler chkBox.CheckedChanged, AddressOf CheckBox_CheckedChanged

        Dim columnCount As Integer = 0

        ' Row index -1 asks for the header cell of the check column. The box is centred in it: for
        ' a header at X=0 and 30 wide and a box 14 wide, X = 0 + (30-14)\2 = 8.
        Dim rct As System.Drawing.Rectangle = dgvGraphName.GetCellDisplayRectangle(dgvGraphName.Columns("チェック").Index, -1, True)
        Dim rctBox As System.Drawing.Rectangle = chkBox.DisplayRectangle
        chkBox.SetBounds(rct.X + (rct.Width - rctBox.Width) \ 2, rct.Y + (rct.Height - rctBox.Height) \ 2, rctBox.Width, rctBox.Height)

        ' オプションから設定部品等の内容を設定
        mtxtGraphRecord1.Text = Settings.Instance.GraphRecord(0)
        mtxtGraphRecord2.Text = Settings.Instance.GraphRecord(1)

        mtxtGraphScope1.Text = Settings.Instance.GraphScope(0)
        mtxtGraphScope2.Text = Settings.Instance.GraphScope(1)

        Dim dtSex As DataTable

        dtSex = GetTableFromName("性別マスタ")

        ' "すべて" sits at index 0, so the sex at index n is row n-1 of 性別マスタ. SetdgvGraphNameFilter
        ' uses the index itself as 性別ID, so the table's row order must match its IDs.
        cbGraphSex.Items.Add("すべて")
        For Each drRow In dtSex.Rows
            cbGraphSex.Items.Add(drRow("性別"))
        Next

        cbGraphSex.SelectedIndex = 0

        ' ValueMember and DisplayMember are set before DataSource, so the first selected value is
        ' already a group ID.
        cbGraphGroup.ValueMember = "グループID"
        cbGraphGroup.DisplayMember = "グループ"
        cbGraphGroup.DataSource = GetTableFromName("グループ情報")


        'ビューの設定
        Call SetmiView(dgvGraphName, 0)

        ' Loads the displayed-event rows stored under 選手ID 0, which decide which view menu entries
        ' are ticked.
        Dim miTable As DataTable = GetTableFromSQL("SELECT * FROM 表示競技DB LEFT JOIN 競技DB ON 表示競技DB.競技ID = 競技DB.競技ID WHERE 選手ID = 0")

        'チェックマークの設定
        For i As Integer = 0 To miView.DropDownItems.Count - 1
            ' Entries that are not menu items, such as separators, have no tick state and are
            ' skipped.
            If Not miView.DropDownItems(i).GetType() = GetType(ToolStripMenuItem) Then Continue For

            miItem = DirectCast(miView.DropDownItems(i), ToolStripMenuItem)
            checked = False

            For Each drRow In miTable.Rows()
                ' An entry is ticked when its text equals the 競技 name of any loaded row. Otherwise
                ' it is cleared, so ticks from an earlier build do not linger.
                If miItem.Text = Convert.ToString(drRow("競技")) Then
                    checked = True
                    Exit For
                End If
            Next

            miItem.Checked = checked

        Next

        boolGraphRefresh = True
        ' Refresh paints at once rather than queueing an Invalidate, so the graph matches the
        ' rebuilt grid before this method returns.
        picGraphView.Refresh()

    End Sub

    ''' <summary>
    ''' Narrows the player grid to the selected group and, unless "すべて" is chosen, to the selected
    ''' sex. Then it recolours the rows and repaints. Example filter: group 3 with sex index 2 gives
    ''' "グループID = 3 AND 性別ID = 2".
    ''' </summary>
    Private Sub SetdgvGraphNameFilter()
        Dim RowFilter As String
        Dim dt As DataTable

        'データグリッドフィルタの設定
        'ここにあるbcSelect.SelectedIndexChangedイベントはpnlGraph_VisibleChangedイベントの中で呼ばれる
        'ため、アクティブになったときと競技を選びなおしたときに呼ばれる
        'bcSelect.Items.Clear()を実行すると、SelectedIndexチェンジイベントが発生する

        ' 有効なグループが一つもない場合スルー
        If cbGraphGroup.SelectedValue Is Nothing Then Exit Sub

        ' The filter is set on the DataTable's DefaultView, which is what the grid displays, so
        ' hidden rows stay in the table.
        dt = DirectCast(dgvGraphName.DataSource, DataTable)

        RowFilter = "グループID = " & cbGraphGroup.SelectedValue.ToString

        If Not cbGraphSex.SelectedIndex = 0 Then
            RowFilter &= " AND 性別ID = " & cbGraphSex.SelectedIndex.ToString
        End If

        dt.DefaultView.RowFilter = RowFilter

        ' Colours are given by visible row position, so they must be reassigned after every filter
        ' change. Painting is held off while the cells change.
        boolGraphRefresh = False
        SetdgvGraphNameColorColumn()
        boolGraphRefresh = True

        'ビューが無い場合スルー
        If miView.DropDownItems.Count = 0 Then Exit Sub

        picGraphView.Refresh()

    End Sub

    ''' <summary>
    ''' Cycles through the palette by display row index and stores the colour's Name in the 色 cell.
    ''' With 5 colours, row 7 gets colour 7 Mod 5 = 2.
    ''' </summary>
    Private Sub SetdgvGraphNameColorColumn()
        Dim dgvrRow As DataGridViewRow

        For Each dgvrRow In dgvGraphName.Rows
            dgvrRow.Cells("色").Value = Settings.Instance.GraphColor(dgvrRow.Index Mod Settings.Instance.GraphColor.Length).Name
        Next
    End Sub

#End Region
#End Region

#Region "pnlEvent"
#Region "Event"
    Private Sub pnlEvent_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs) Handles pnlEvent.VisibleChanged
        ' The panel is rebuilt on every show, so changes made on other panels appear here.
        If pnlEvent.Visible Then SetpnlEvent()
    End Sub

    ''' <summary>
    ''' Each filter control on this panel calls the same method, which rebuilds the whole filter
    ''' from every control's current state.
    ''' </summary>
    Private Sub cbEventEvent_SelectedValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cbEventEvent.SelectedValueChanged
        SetdgvEventFilter()
    End Sub

    Private Sub cbEventSex_SelectedIndexChanged( _
                                        ByVal sender As Object, _
                                        ByVal e As EventArgs) _
                                        Handles cbEventSex.SelectedIndexChanged

        SetdgvEventFilter()
    End Sub

    Private Sub clbEventGroup_SelectedIndexChanged( _
                                        ByVal sender As Object, _
                                        ByVal e As EventArgs) _
                                        Handles clbEventGroup.SelectedIndexChanged

        SetdgvEventFilter()
    End Sub

    Private Sub cbEventLaneType_SelectedIndexChanged( _
                                        ByVal sender As Object, _
                                        ByVal e As EventArgs)

        SetdgvEventFilter()
    End Sub

    Private Sub dtpEventBirthScope1_ValueChanged( _
                                        ByVal sender As Object, _
                                        ByVal e As EventArgs) _
                                        Handles dtpEventBirthScope1.ValueChanged

        ' Keeps the birth range ordered by pulling the upper bound up. For example, an upper bound
        ' of 2000/01/01 and a new lower bound of 2005/01/01 move the upper bound to 2005/01/01.
        ' That assignment raises the other picker's event, which finds the order correct and
        ' filters again.
        If dtpEventBirthScope1.Value > dtpEventBirthScope2.Value Then dtpEventBirthScope2.Value = dtpEventBirthScope1.Value

        SetdgvEventFilter()
    End Sub

    Private Sub dtpEventBirthScope2_ValueChanged( _
                                        ByVal sender As Object, _
                                        ByVal e As EventArgs) _
                                        Handles dtpEventBirthScope2.ValueChanged

        ' Mirror of the lower-bound handler: a new upper bound below the lower bound pulls the
        ' lower bound down to it.
        If dtpEventBirthScope1.Value > dtpEventBirthScope2.Value Then dtpEventBirthScope1.Value = dtpEventBirthScope2.Value

        SetdgvEventFilter()
    End Sub

    Private Sub dtpEventDateScope1_ValueChanged( _
                                        ByVal sender As Object, _
                                        ByVal e As EventArgs) _
                                        Handles dtpEventDateScope1.ValueChanged

        ' Same ordering rule for the date range: a later lower bound pushes the upper bound up to
        ' match.
        If dtpEventDateScope1.Value > dtpEventDateScope2.Value Then dtpEventDateScope2.Value = dtpEventDateScope1.Value

        SetdgvEventFilter()
    End Sub

    Private Sub dtpEventDateScope2_ValueChanged( _
                                        ByVal sender As Object, _
                                        ByVal e As EventArgs) _
                                        Handles dtpEventDateScope2.ValueChanged

        ' A new upper date earlier than the lower date drags the lower date down to it.
        If dtpEventDateScope1.Value > dtpEventDateScope2.Value Then dtpEventDateScope1.Value = dtpEventDateScope2.Value

        SetdgvEventFilter()
    End Sub

    Private Sub lblEventBirthScope1_LocationChanged( _
                                        ByVal sender As Object, _
                                        ByVal e As EventArgs) _
                                        Handles lblEventBirthScope1.LocationChanged

        ' Keeps the group list ending 16 pixels above the birth-range label whenever that label
        ' moves.
        clbEventGroup.Height = lblEventBirthScope1.Top - clbEventGroup.Top - 16
    End Sub
#End Region

#Region "Method"
    ''' <summary>
    ''' Rebuilds the ranking panel. cbEventEvent's DataSource is cleared first and bound last, so
    ''' the many ValueChanged and SelectedIndexChanged events raised during setup reach
    ''' SetdgvEventFilter while it exits early. Binding the event list at the end fires the one real
    ''' filter.
    ''' </summary>
    Private Sub SetpnlEvent()
        Dim dtEvent As DataTable
        Dim dtGroup As DataTable
        Dim dtSex As DataTable
        Dim drRowGroup As DataRow
        Dim drRowSex As DataRow

        ' 初期化
        cbEventSex.Items.Clear()
        clbEventGroup.Items.Clear()
        cbEventEvent.DataSource = Nothing
        cbEventEvent.ValueMember = ""

        '******************
        '*
        '* dgvEventデータソースの設定
        '*
        '******************
        dgvEvent.DataSource = Nothing

        ' The ranking table is loaded in full, and every later narrowing is done through its
        ' DefaultView filter.
        dtEvent = GetTableFromName("競技ランキング")
        dgvEvent.DataSource = dtEvent

        '******************
        '*
        '* dgvEventの列の表示・非表示と順序を読込み
        '*
        '******************
        For i As Integer = 0 To dgvEvent.Columns.Count - 1
            ' Same column restore as on the graph panel, including the manual first-cell
            ' selection.
            dgvEvent.SetDataGridViewColumn(i)

            'SetDataGridViewColumn()のCurrentCellを設定するタイミングを逃す
            '列の再設定(非表示、順序)を受けてRowState.Unshared から RowState.Shared に遷移しないため
            'dgvEventの列を手動で再設定しないとCurrentCellを設定できやしない
            'そのため、SetDataGridViewColumn()メソッド実行後にCurrentCellを設定する
            If dgvEvent.Rows.Count <> 0 AndAlso _
                dgvEvent.CurrentCell Is Nothing AndAlso _
                dgvEvent.Columns(i).Visible Then

                dgvEvent.CurrentCell = dgvEvent.Rows(0).Cells(i)
            End If
        Next

        '******************
        '*
        '* 交互色を設定
        '*
        '******************
        dgvEvent.AlternatingRowsDefaultCellStyle.BackColor = Settings.Instance.RowsDefaultBackColor

        '******************
        '*
        '* 生年月日用日付コントロール設定
        '*
        '******************
        dtpEventBirthScope1.MinDate = Convert.ToDateTime(MIN_YEAR.ToString & "/01/01")
        ' Both pickers span 1 January of MIN_YEAR to 31 December of MAX_YEAR, the same year bounds
        ' the graph scope boxes accept.
        dtpEventBirthScope1.MaxDate = Convert.ToDateTime(MAX_YEAR.ToString & "/12/31")

        dtpEventBirthScope2.MinDate = Convert.ToDateTime(MIN_YEAR.ToString & "/01/01")
        dtpEventBirthScope2.MaxDate = Convert.ToDateTime(MAX_YEAR.ToString & "/12/31")

        '******************
        '*
        '* 日付用日付コントロール設定
        '*
        '******************
        dtpEventDateScope1.MinDate = Convert.ToDateTime(MIN_YEAR.ToString & "/01/01")
        dtpEventDateScope1.MaxDate = Convert.ToDateTime(MAX_YEAR.ToString & "/12/31")

        dtpEventDateScope2.MinDate = Convert.ToDateTime(MIN_YEAR.ToString & "/01/01")
        dtpEventDateScope2.MaxDate = Convert.ToDateTime(MAX_YEAR.ToString & "/12/31")

        ' The start values are set to the widest range, so the first filter keeps every birth date
        ' and every event date.
        dtpEventBirthScope1.Value = dtpEventBirthScope1.MinDate
        dtpEventBirthScope2.Value = dtpEventBirthScope2.MaxDate

        dtpEventDateScope1.Value = dtpEventDateScope1.MinDate
        dtpEventDateScope2.Value = dtpEventDateScope2.MaxDate

        '******************
        '*
        '* グループ設定
        '*
        '******************
        dtGroup = GetTableFromName("グループマスタ")
        For Each drRowGroup In dtGroup.Rows
            clbEventGroup.Items.Add(drRowGroup("グループ"))
            ' Each group is added already checked, so by default no group is filtered out.
            clbEventGroup.SetItemCheckState(clbEventGroup.Items.Count - 1, CheckState.Checked)
        Next
        clbEventGroup.CheckOnClick = True

        '******************
        '*
        '* 性別コンボボックス設定
        '*
        '******************
        dtSex = GetTableFromName("性別マスタ")
        cbEventSex.Items.Add("すべて")
        For Each drRowSex In dtSex.Rows
            cbEventSex.Items.Add(drRowSex("性別"))
        Next
        ' Index 0, "すべて", adds no sex condition. As on the graph panel, any other index is used
        ' directly as 性別ID.
        cbEventSex.SelectedIndex = 0

        '******************
        '*
        '* 競技コンボボックス設定
        '*
        '******************
        cbEventEvent.ValueMember = "競技ID"
        cbEventEvent.DisplayMember = "競技"
        cbEventEvent.DataSource = GetTableFromName("競技情報")

        'ビューの設定
        Call SetmiView(dgvEvent, intFrozenIndex)

    End Sub

    ''' <summary>
    ''' Builds one RowFilter from the checked groups, the selected event, the sex and both date
    ''' ranges. It then picks the time format of the 記録 column from the event's distance.
    ''' </summary>
    Private Sub SetdgvEventFilter()
        Dim drArray() As DataRow
        Dim BaseFilter As String
        Dim dt As DataTable

        'データグリッドフィルタの設定
        'ここにあるbcSelect.SelectedIndexChangedイベントはpnlEvent_VisibleChangedイベントの中で呼ばれる
        'ため、アクティブになったときと競技を選びなおしたときに呼ばれる
        'cbEvent.Items.Clear()を実行すると、SelectedIndexチェンジイベントが発生する

        ' 競技が設定されていない場合スルー
        If cbEventEvent.DataSource Is Nothing Then Exit Sub

        dt = DirectCast(dgvEvent.DataSource, DataTable)

        BaseFilter = ""
        ' Each checked group name is mapped back to its ID. With groups of ID 1 and 3 checked,
        ' this gives "(グループID = 1 OR グループID = 3)".
        For i As Integer = 0 To clbEventGroup.Items.Count - 1
            If Not clbEventGroup.GetItemChecked(i) Then Continue For

            If BaseFilter = "" Then
                BaseFilter = "("
            Else
                BaseFilter &= " OR "
            End If

            BaseFilter &= "グループID = " & GetIDfromName("グループマスタ", _
                                               New String() {"グループ"}, _
                                               New String() {CType(clbEventGroup.Items(i), String)}, _
                                               New Type() {GetType(String)})
        Next

        If BaseFilter <> "" Then
            BaseFilter &= ")"
        Else
            ' With no group checked, the condition asks for グループID -1, so no row matches unless a
            ' group has that ID.
            BaseFilter = "グループID = -1"
        End If

        BaseFilter &= " AND 競技ID = " & cbEventEvent.SelectedValue.ToString

        If Not cbEventSex.SelectedIndex = 0 Then
            BaseFilter &= " AND 性別ID = " & cbEventSex.SelectedIndex.ToString
        End If

        ' Dates are written between # marks as DataView date literals in year/month/day order, and
        ' both range ends are inclusive.
        BaseFilter &= " AND 生年月日 >= #" & dtpEventBirthScope1.Value.ToString("yyyy/MM/dd") & "#" & _
                      " AND 生年月日 <= #" & dtpEventBirthScope2.Value.ToString("yyyy/MM/dd") & "#"

        BaseFilter &= " AND 日付 >= #" & dtpEventDateScope1.Value.ToString("yyyy/MM/dd") & "#" & _
                     " AND 日付 <= #" & dtpEventDateScope2.Value.ToString("yyyy/MM/dd") & "#"

        dt.DefaultView.RowFilter = BaseFilter

        drArray = DirectCast(cbEventEvent.DataSource, DataTable).Select("競技ID = " & cbEventEvent.SelectedValue.ToString)

        ' Events longer than 10000 get the format with an hours field. The ":" marks in these
        ' custom numeric formats are printed as literal characters.
        If drArray(0)("距離") > 10000 Then
            dgvEvent.Columns("記録").DefaultCellStyle.Format = "0:00:00.00"
        Else
            dgvEvent.Columns("記録").DefaultCellStyle.Format = "0:00.00"
        End If

    End Sub
#End Region
#End Region

#Region "pnlDatabase"
#Region "Event"
    ''' <summary>
    ''' The table list and grids are refreshed on every show of the panel.
    ''' </summary>
    Private Sub pnlDatabase_VisibleChanged( _
                        ByVal sender As Object, _
                        ByVal e As EventArgs) _
                        Handles pnlDatabase.VisibleChanged

        If pnlDatabase.Visible Then SetpnlDatabase()
    End Sub

    Private Sub lbDatabaseTable_SelectedIndexChanged( _
                        ByVal sender As Object, _
                        ByVal e As EventArgs) Handles lbDatabaseTable.SelectedIndexChanged
        Dim dt As DataTable

        dgvDatabase.DataSource = Nothing
        dgvDatabaseView.DataSource = Nothing

        ' The side panel with the event check list is shown only for the 選手 and 大会 tables.
        scDatabase.Panel2Collapsed = Not (lbDatabaseTable.Text = "選手" Or lbDatabaseTable.Text = "大会")

        If Not scDatabase.Panel2Collapsed Then
            dt = GetTableFromSQL("SELECT 競技ID, 競技 FROM 競技情報 ORDER BY 種目ID, 距離")
            ' A Boolean チェック column is added to the loaded table, so each event row can hold a
            ' tick in the grid.
            dt.Columns.Add("チェック", GetType(Boolean))
            dgvDatabaseView.DataSource = dt
            '******************
            '*
            '* dgvDatabaseViewの列の表示・非表示と順序を読込み
            '*
            '******************
            For i As Integer = 0 To dgvDatabaseView.Columns.Count - 1
                dgvDatabaseView.SetDataGridViewColumn(i)

                'SetDataGridViewColumn()のCurrentCellを設定するタイミングを逃す
                '列の再設定(非表示、順序)を受けてRowState.Unshared から RowState.Shared に遷移しないため
                'dgvDatabaseViewの列を手動で再設定しないとCurrentCellを設定できやしない
                'そのため、SetDataGridViewColumn()メソッド実行後にCurrentCellを設定する
                If dgvDatabaseView.Rows.Count <> 0 AndAlso _
                    dgvDatabaseView.CurrentCell Is Nothing AndAlso _
                    dgvDatabaseView.Columns(i).Visible Then

                    dgvDatabaseView.CurrentCell = dgvDatabaseView.Rows(0).Cells(i)
                End If
            Next
        End If
        ' The list text names the source: "選手" reads 選手情報.
        dgvDatabase.DataSource = GetTableFromSQL("SELECT * FROM " & lbDatabaseTable.Text & "情報")

        If lbDatabaseTable.Text = "選手" Then
            ' Each table gets its own lookup columns shown as combo boxes, such as 性別 and グループ for
            ' players.
            dgvDatabase.SetDataGridViewComboBoxColumn("性別")
            dgvDatabase.SetDataGridViewComboBoxColumn("グループ")
        ElseIf lbDatabaseTable.Text = "大会" Then
            dgvDatabase.SetDataGridViewComboBoxColumn("会場")
        ElseIf lbDatabaseTable.Text = "競技" Then
            dgvDatabase.SetDataGridViewComboBoxColumn("種目")
            dgvDatabase.SetDataGridViewComboBoxColumn("距離")
            dgvDatabase.SetDataGridViewComboBoxColumn("ラップ表示")
        End If

        '******************
        '*
        '* カーソルの設定
        '*
        '******************
        For i As Integer = 0 To dgvDatabase.Columns.Count - 1
            ' Unlike the other grids, row 0 is also skipped when it is the new-row placeholder,
            ' which is the only row of an empty table.
            dgvDatabase.SetDataGridViewColumn(i)

            'SetDataGridViewColumn()のCurrentCellを設定するタイミングを逃す
            'RowState.Unshared から RowState.Shared に遷移しないため
            'dgvDatabaseの列を手動で再設定しないとCurrentCellを設定できやしない
            'そのため、SetDataGridViewColumn()メソッド実行後にCurrentCellを設定する
            If dgvDatabase.Rows.Count <> 0 AndAlso _
                dgvDatabase.CurrentCell Is Nothing AndAlso _
                dgvDatabase.Columns(i).Visible AndAlso _
                Not dgvDatabase.Rows(0).IsNewRow Then

                dgvDatabase.CurrentCell = dgvDatabase.Rows(0).Cells(i)
            End If
        Next

        Call SetFilterLocation()

    End Sub

    Private Sub txtFilter_Enter(ByVal sender As Object, ByVal e As EventArgs)
        With DirectCast(sender, RichTextBox)
            ' Selects the whole filter text on entry, so typing replaces it.
            .Select(0, .Text.Length)
        End With
    End Sub

    Private Sub txtFilter_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' Both filter inputs share SetRowFilter, so the filter always reflects the text and the
        ' chosen column together.
        Call SetRowFilter()
    End Sub

    Private Sub cbFilter_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
        Call SetRowFilter()
    End Sub

    Private Sub dgvDatabase_CellBeginEdit( _
                ByVal sender As Object, _
                ByVal e As DataGridViewCellCancelEventArgs) _
                Handles dgvDatabase.CellBeginEdit
        ' Before a cell is edited, missing foreign keys are given defaults, so a new row has valid
        ' lookups. Sex defaults to 1. Group and venue take the value GetValuefromSQL returns for a
        ' query ordered by ID.
        Dim intID As Integer

        '選手DB用
        If lbDatabaseTable.Text = "選手" Then
            If dgvDatabase.Rows(e.RowIndex).Cells("性別ID").Value Is DBNull.Value Then
                dgvDatabase.Rows(e.RowIndex).Cells("性別ID").Value = 1
            End If

            If dgvDatabase.Rows(e.RowIndex).Cells("グループID").Value Is DBNull.Value Then
                intID = CInt(GetValuefromSQL("SELECT グループID FROM グループ情報 ORDER BY グループID"))
                dgvDatabase.Rows(e.RowIndex).Cells("グループID").Value = intID
            End If

            '大会DB用
        ElseIf lbDatabaseTable.Text = "大会" Then
            If dgvDatabase.Rows(e.RowIndex).Cells("会場ID").Value Is DBNull.Value Then
                intID = CInt(GetValuefromSQL("SELECT 会場ID FROM 会場情報 ORDER BY 会場ID"))
                dgvDatabase.Rows(e.RowIndex).Cells("会場ID").Value = intID
            End If

            '競技DB用
        ElseIf lbDatabaseTable.Text = "競技" Then
        End If

        ' Any edit start sets the status bar to CANCEL_STRING.
        tsStatusLabel.Text = CANCEL_STRING

    End Sub

    Private Sub dgvDatabase_CellEnter( _
                        ByVal sender As Object, _
                        ByVal e As DataGridViewCellEventArgs) _
                        Handles dgvDatabase.CellEnter

        ' The new-row placeholder has no ID yet and is left editable.
        If dgvDatabase.CurrentRow.IsNewRow Then Exit Sub

        ' Rows of 種目 with ID 1-5 are locked. A row whose ID is still DBNull stays editable.
        If lbDatabaseTable.Text = "種目" Then
            '種目IDが5以下の場合読み取り専用
            dgvDatabase.CurrentCell.ReadOnly = (Not dgvDatabase.Rows(e.RowIndex).Cells("種目ID").Value Is DBNull.Value _
                                                    AndAlso _
                                                Convert.ToBoolean(dgvDatabase.Rows(e.RowIndex).Cells("種目ID").Value <= 5))

        ElseIf lbDatabaseTable.Text = "距離" Then
            '距離IDが7以下の場合読み取り専用
            dgvDatabase.CurrentCell.ReadOnly = (Not dgvDatabase.Rows(e.RowIndex).Cells("距離ID").Value Is DBNull.Value _
                                                   AndAlso _
                                                Convert.ToBoolean(dgvDatabase.Rows(e.RowIndex).Cells("距離ID").Value <= 7))


        ElseIf lbDatabaseTable.Text = "競技" Then
            ' This exits until all three combo columns exist, since the column lookups below would
            ' fail without them.
            If Not (dgvDatabase.Columns.Contains("種目") And _
                dgvDatabase.Columns.Contains("距離") And _
                dgvDatabase.Columns.Contains("ラップ表示")) Then
                Exit Sub
            End If
            '競技カラムとラップ表示カラムは編集可能
            'それ以外のカラムは競技IDが18以下の場合編集不可
            dgvDatabase.CurrentCell.ReadOnly = (e.ColumnIndex <> dgvDatabase.Columns("競技").Index AndAlso _
                                                                  e.ColumnIndex <> dgvDatabase.Columns("ラップ表示").Index AndAlso _
                                                                  Not (dgvDatabase.Rows(e.RowIndex).Cells("競技ID").Value Is DBNull.Value)) AndAlso _
                                                                  Convert.ToBoolean(dgvDatabase.Rows(e.RowIndex).Cells("競技ID").Value <= 18)
        ElseIf lbDatabaseTable.Text = "レース" Then
            'レースIDが5以下の場合読み取り専用
            dgvDatabase.CurrentCell.ReadOnly = (Not dgvDatabase.Rows(e.RowIndex).Cells("レースID").Value Is DBNull.Value _
                                                    AndAlso _
                                                Convert.ToBoolean(dgvDatabase.Rows(e.RowIndex).Cells("レースID").Value <= 5))

        End If
    End Sub

#End Region

#Region "Method"
#End Region
#End Region

#End Region


End Class
