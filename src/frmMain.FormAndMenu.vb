' Sets up and runs the main window: the constructor fixes how each grid behaves, and Load prepares
' the settings file, the working database copy in My Documents with its Backup folder, the shared
' connection string, printing, the graph colour menu and the view selector. The selector's index
' (0 to 5) picks the one panel shown, and most menu handlers branch on that same index. Handlers
' that change data refresh the current view by setting the index to -1 and back, which re-raises
' SelectedIndexChanged. Closing writes a backup and stores the chosen view for the next start, and
' View menu items show or hide event columns, storing the choice in 表示競技DB.
Imports System.IO
Imports System.Data.OleDb

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    Private acSource1 As New AutoCompleteStringCollection
    Private acSource2 As New AutoCompleteStringCollection

    ''' <summary>
    ''' InitializeComponent must run before anything else here, because the designer creates every
    ''' grid and menu that the lines below configure.
    ''' </summary>
    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()
        ' Mono sizes the status bar by its label, to no height while the label is empty, so the views above it moved
        ' with each message (a click then hit the row below): it keeps its designed height, 22, as in .NET.
        ssStatus.MinimumSize = New Size(0, 22)

        '状態設定
        With dgvBesttime
            ' The best-time list is read-only: users can't add, delete or resize rows, the shared
            ' context menu cmsMenu is attached, and clipboard copies leave out header text.
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .AllowUserToResizeRows = False
            .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing
            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
            .ShowEditingIcon = False
            .ReadOnly = True
            .ContextMenuStrip = cmsMenu
            .ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
        End With

        ' Unlike the best-time grid, this one is not ReadOnly and leaves AllowUserToDeleteRows at
        ' its default, so member rows stay editable and deletable.
        With dgvIndivisual
            .AllowUserToAddRows = False
            .AllowUserToResizeRows = False
            .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing
            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
            .ShowEditingIcon = False
            .ContextMenuStrip = cmsMenu
            .ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
        End With

        With dgvRace
            .AllowUserToAddRows = False
            .AllowUserToResizeRows = False
            .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing
            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
            .ShowEditingIcon = False
            .ContextMenuStrip = cmsMenu
            .ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
        End With

        With dgvBesttimeLap
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .AllowUserToResizeRows = False
            .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing
            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
            .ShowEditingIcon = False
            .ReadOnly = True
            .ContextMenuStrip = cmsMenu
            .ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
        End With

        ' Only deletion is blocked here; AllowUserToAddRows keeps its default, so the lap grid
        ' shows a new-row line for entering laps.
        With dgvIndivisualLap
            .AllowUserToDeleteRows = False
            .AllowUserToResizeRows = False
            .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing
            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
            .ShowEditingIcon = False
            .ContextMenuStrip = cmsMenu
            .ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
        End With

        With dgvRaceLap
            .AllowUserToDeleteRows = False
            .AllowUserToResizeRows = False
            .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing
            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
            .ShowEditingIcon = False
            .ContextMenuStrip = cmsMenu
            .ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
        End With

        ' Row headers are hidden on the graph name list, and unlike the other grids it keeps the
        ' default clipboard copy mode.
        With dgvGraphName
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .AllowUserToResizeRows = False
            .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing
            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
            .ShowEditingIcon = False
            .RowHeadersVisible = False
            .ContextMenuStrip = cmsMenu
        End With

        With dgvEvent
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .AllowUserToResizeRows = False
            .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing
            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
            .ShowEditingIcon = False
            .ReadOnly = True
            .ContextMenuStrip = cmsMenu
            .ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
        End With

        ' The database grid keeps adding and deleting at their defaults, since this view is where
        ' raw table rows are edited.
        With dgvDatabase
            .AllowUserToResizeRows = False
            .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing
            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
            .ShowEditingIcon = False
            .ContextMenuStrip = cmsMenu
            .ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
        End With

        ' This grid gets no context menu, so neither cmsMenu nor the colour items are offered on
        ' it.
        With dgvDatabaseView
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .AllowUserToResizeRows = False
            .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing
            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
            .ShowEditingIcon = False
        End With
    End Sub

    Private Sub frmMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        '設定データの読み込み

        'アプリケーションデータフォルダが存在しない場合
        strDataPath = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), Application.CompanyName & "\" & Application.ProductName)
        ' CreateDirectory also creates any missing parent folders, so a first run needs only the
        ' ApplicationData root to exist.
        If Not Directory.Exists(strDataPath) Then
            'フォルダを生成
            Directory.CreateDirectory(strDataPath)
        End If

        ' On a first run with no settings file, the current in-memory settings are written out so
        ' the file exists from then on.
        If Not File.Exists(Settings.GetSettingPath) Then
            Settings.SaveToBinaryFile()
        End If

        '起動後初めてのバージョン確認
        CheckApplicationVersion()

        'データベースファイルのパスを設定
        Dim strFolderPath As String
        ' The working database lives in My Documents under the product name; a later restore
        ' overwrites this same path.
        strFolderPath = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), My.Application.Info.ProductName)

        'データベースファイルが存在しない場合

        If Not File.Exists(Path.Combine(strFolderPath, "Data.mdb")) Then
            'コピー先のフォルダが存在しない場合
            If Not Directory.Exists(strFolderPath) Then
                '生成
                Directory.CreateDirectory(strFolderPath)
            End If

            'データベースファイルをコピー
            File.Copy(Application.StartupPath & "\Data.mdb", strFolderPath & "\Data.mdb")
        End If

        'Backupフォルダが存在しない場合
        If Not Directory.Exists(Path.Combine(strFolderPath, "Backup")) Then
            'フォルダを生成
            Directory.CreateDirectory(Path.Combine(strFolderPath, "Backup"))
        End If

        ' Provider is the connection string used by every OleDbConnection in this form; it points
        ' Jet 4.0 at the copied Data.mdb, not the template beside the executable.
        Provider = "Provider=Microsoft.Jet.OLEDB.4.0;Jet OLEDB:database Password=YOUR_DB_PASSWORD;Data Source=" & strFolderPath & "\Data.mdb"

        'Printer設定
        SetpdDocument()

        'Graph色選択メニュー生成
        Dim tsmi As ToolStripMenuItem
        ' One context-menu item per configured graph colour, named by its index (the third colour
        ' becomes cmsGraphColor2) and captioned with the colour's Name; every item shares the same
        ' Paint and Click handlers.
        For i As Integer = 0 To Settings.Instance.GraphColor.Length - 1 Step 1
            tsmi = New ToolStripMenuItem
            tsmi.Name = "cmsGraphColor" & i.ToString
            tsmi.Text = Settings.Instance.GraphColor(i).Name
            AddHandler tsmi.Paint, AddressOf cmsGraphColor_Paint
            AddHandler tsmi.Click, AddressOf cmsGraphColor_Click
            cmsMenu.Items.Add(tsmi)
        Next

        Me.WindowState = FormWindowState.Maximized

        'データビュー選択コンボボックス生成
        tscbSelectView.Items.Add("ベストタイム一覧")
        tscbSelectView.Items.Add("選手別一覧")
        tscbSelectView.Items.Add("大会別一覧")
        tscbSelectView.Items.Add("グラフ")
        tscbSelectView.Items.Add("競技別ランキング")
        tscbSelectView.Items.Add("データベース管理")

        ' Setting the index raises SelectedIndexChanged, so the panel saved at the last close is
        ' shown at startup.
        tscbSelectView.SelectedIndex = Settings.Instance.DefaultViewIndex

    End Sub

    Private Sub frmMain_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' Runs after the window is first displayed, so the key dialog opens owned by the main
        ' form; cancelling it closes the application, and the dialog is disposed either way.
        If Not KeyModule.KeyCheck("U") Then
            Dim dlg As New dlgLicenceKey
            If dlg.ShowDialog(Me) = Windows.Forms.DialogResult.Cancel Then
                Me.Close()
            End If
            dlg.Dispose()
        End If
    End Sub

    ' Mono's Form validates all its controls as it closes, those of the hidden views too (グラフ's empty record and
    ' range boxes then refuse the close); .NET validates only the focused one: here the shown ones are validated.
    Public Overrides Function ValidateChildren() As Boolean
        Return ValidateChildren(ValidationConstraints.Visible)
    End Function

    ''' <summary>
    ''' The backup is made before the settings save; the stored view index is what Load reapplies on
    ''' the next start.
    ''' </summary>
    Private Sub frmMain_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        CreateBackup()

        Settings.Instance.DefaultViewIndex = tscbSelectView.SelectedIndex
        Settings.SaveToBinaryFile()
    End Sub

    Private Sub miFile_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles miFile.DropDownOpening
        ' On the per-member or per-meet view with nothing selected in its list, both import and
        ' export are turned off.
        If (tscbSelectView.SelectedIndex = 1 AndAlso lbIndivisualName.SelectedValue Is Nothing) OrElse (tscbSelectView.SelectedIndex = 2 AndAlso lbRaceName.SelectedValue Is Nothing) Then
            tsmiImport.Enabled = False
            tsmiExport.Enabled = False
        Else
            ' Otherwise import is offered on views 1, 2 and 5 and export on every view but the
            ' graph; for example, on view 4 import is off and export is on.
            tsmiImport.Enabled = tscbSelectView.SelectedIndex <> 0 And tscbSelectView.SelectedIndex <> 3 And tscbSelectView.SelectedIndex <> 4
            tsmiExport.Enabled = tscbSelectView.SelectedIndex <> 3
        End If

    End Sub

    Private Sub tsmiImport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsmiImport.Click
        Dim dlg As New dlgImport

        ' Only a confirmed import refreshes the view.
        If dlg.ShowDialog(Me) = Windows.Forms.DialogResult.Cancel Then Exit Sub

        Dim index As Integer = tscbSelectView.SelectedIndex
        ' Setting the same index again would raise no event; passing through -1 hides every panel
        ' and then shows the current one again, forcing a reload.
        tscbSelectView.SelectedIndex = -1
        tscbSelectView.SelectedIndex = index
    End Sub

    Private Sub tsmiExport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsmiExport.Click
        Dim strDefFileName As String = ""
        Dim dgv As DataGridViewEX = Nothing

        ' The default file name is the view's label, the selected member, meet, event or table in
        ' parentheses, a six-digit year-month-day stamp, and .xls.
        If tscbSelectView.SelectedIndex = 0 Then
            strDefFileName = tscbSelectView.Text & Now.ToString("yyMMdd") & ".xls"
            dgv = dgvBesttime
        ElseIf tscbSelectView.SelectedIndex = 1 Then
            strDefFileName = tscbSelectView.Text & "(" & lbIndivisualName.Text & ")" & Now.ToString("yyMMdd") & ".xls"
            dgv = dgvIndivisual
        ElseIf tscbSelectView.SelectedIndex = 2 Then
            strDefFileName = tscbSelectView.Text & "(" & lbRaceName.Text & ")" & Now.ToString("yyMMdd") & ".xls"
            dgv = dgvRace
        ElseIf tscbSelectView.SelectedIndex = 3 Then
            ' The graph view has no grid to export, so nothing is written.
            Exit Sub
        ElseIf tscbSelectView.SelectedIndex = 4 Then
            strDefFileName = tscbSelectView.Text & "(" & cbEventEvent.Text & ")" & Now.ToString("yyMMdd") & ".xls"
            dgv = dgvEvent
        ElseIf tscbSelectView.SelectedIndex = 5 Then
            strDefFileName = tscbSelectView.Text & "(" & lbDatabaseTable.Text & ")" & Now.ToString("yyMMdd") & ".xls"
            dgv = dgvDatabase
        End If

        FileExport(dgv, strDefFileName)
    End Sub


    Private Sub tsmiPrintSetup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmiPrintSetup.Click
        PrintSetupDialogShow()
    End Sub

    Private Sub tsmiPrintPreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmiPrintPreview.Click
        ' SetdgvPrint runs first so preview and print both work on the current view's grid; the
        ' preview opens only when CheckPrinter succeeds, and the dialog is disposed either way.
        SetdgvPrint()

        Dim dlg As New dlgPreview

        If CheckPrinter() Then
            dlg.ShowDialog()
        End If
        dlg.Dispose()
    End Sub

    Private Sub tsmiPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmiPrint.Click

        ' Same order as the preview: pick the grid to print, then print it.
        SetdgvPrint()

        Print()

    End Sub

    Private Sub tsmiRestore_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsmiRestore.Click
        ' The user confirms first; the message promises that the current data goes to a backup
        ' before it is replaced.
        If MessageBox.Show("バックアップデータを復元します。現在のデータはバックアップに保存されます。", "リストア", MessageBoxButtons.OKCancel, MessageBoxIcon.Information) = Windows.Forms.DialogResult.Cancel Then Exit Sub

        Dim strFolderPath As String
        strFolderPath = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), My.Application.Info.ProductName)

        Dim dlgFile As New OpenFileDialog
        ' The file dialog opens in the Backup folder where backups are kept, with .dat files as
        ' the default filter.
        dlgFile.InitialDirectory = Path.Combine(strFolderPath, "Backup")
        dlgFile.Filter = "datファイル(*.dat)|*.dat|Microsoft Office Access (*.mdb)|*.mdb|すべてのファイル(*.*)|*.*"
        dlgFile.FilterIndex = 1
        dlgFile.Title = "リストア"
        dlgFile.RestoreDirectory = True
        dlgFile.CheckFileExists = True
        dlgFile.CheckPathExists = True

        '「開く」ボタンが選択されたときの処理
        If dlgFile.ShowDialog = Windows.Forms.DialogResult.Cancel Then Exit Sub

        'バックアップ処理
        CreateBackup()

        'zipからの復元
        If Path.GetExtension(dlgFile.FileName) = ".dat" Then
            ' A .dat file is unpacked straight over the working Data.mdb; if that fails, the error
            ' is shown and the main window closes, skipping the refresh.
            Try
                ZipOpen(dlgFile.FileName, Path.Combine(strFolderPath, "Data.mdb"))

            Catch ex As Exception
                MessageBox.Show(ex.Message, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Me.Close()
                Exit Sub
            End Try
            MessageBox.Show("バックアップデータの復元に成功しました。", "リストア")
            'mdbファイルからの復元
        Else
            ' Any other extension, .mdb or otherwise, goes to dlgRestore with the chosen path; the
            ' success message appears only when that dialog returns OK.
            Dim dlg As New dlgRestore(dlgFile.FileName)
            If dlg.ShowDialog = Windows.Forms.DialogResult.OK Then
                MessageBox.Show("バックアップデータの復元に成功しました。", "リストア")
            End If
        End If

        ' The view is refreshed whether or not dlgRestore reported success.
        Dim index As Integer = tscbSelectView.SelectedIndex
        tscbSelectView.SelectedIndex = -1
        tscbSelectView.SelectedIndex = index
    End Sub

    Private Sub tsmiExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmiExit.Click
        Me.Close()
    End Sub

    Private Sub tsmiSetup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmiSetup.Click
        Dim dlg As New dlgSetup

        Dim ret As DialogResult = dlg.ShowDialog()

        ' Any result other than Cancel counts as a settings change and refreshes the current view.
        If ret = Windows.Forms.DialogResult.Cancel Then
        Else
            Dim index As Integer = tscbSelectView.SelectedIndex
            tscbSelectView.SelectedIndex = -1
            tscbSelectView.SelectedIndex = index
        End If
    End Sub

    Private Sub miView_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles miView.DropDownOpening
        ' The last item in the View menu is treated as the show-all/hide-all toggle; separators
        ' and other non-menu items are skipped by exact type.
        If miView.DropDownItems.Count = 0 Then Exit Sub

        Dim tsmiLast As ToolStripMenuItem = CType(miView.DropDownItems(miView.DropDownItems.Count - 1), ToolStripMenuItem)


        For i As Integer = 0 To miView.DropDownItems.Count - 1
            If miView.DropDownItems(i).GetType IsNot GetType(ToolStripMenuItem) Then Continue For

            Dim tsmi As ToolStripMenuItem = CType(miView.DropDownItems(i), ToolStripMenuItem)

            ' Reaching the toggle means every item before it is checked, so it is relabelled to
            ' hide all; one unchecked item leaves its label as it is.
            If tsmi Is tsmiLast Then
                Exit For
            ElseIf tsmi.Checked = False Then
                Exit Sub
            End If

        Next

        tsmiLast.Text = "すべて非表示"
    End Sub

    ''' <summary>
    ''' Has no Handles clause, so it runs for whichever View menu items it is attached to; each
    ''' item's text is an event name.
    ''' </summary>
    Private Sub tsmiView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim dgv As DataGridViewEX = Nothing

        ' The grid is chosen from the current view, and views 4 and 5 have no per-event columns,
        ' so nothing happens there.
        If tscbSelectView.SelectedIndex = 0 Then
            dgv = dgvBesttime
        ElseIf tscbSelectView.SelectedIndex = 1 Then
            dgv = dgvIndivisual
        ElseIf tscbSelectView.SelectedIndex = 2 Then
            dgv = dgvRace
        ElseIf tscbSelectView.SelectedIndex = 3 Then
            dgv = dgvGraphName
        Else
            Exit Sub
        End If

        Dim tsmi As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        ' The event name is looked up in 競技DB to get its ID, which is also the column name in the
        ' time grids.
        Dim strID As String = GetIDfromName("競技DB", New String() {"競技"}, New String() {tsmi.Text}, New Type() {GetType(String)})

        If dgv IsNot dgvGraphName Then
            ' Column visibility follows the item's Checked state as read after the click; the
            ' graph name list has no event columns, so it is skipped.
            dgv.Columns(strID).Visible = tsmi.Checked
        End If

        Dim strMemberID As String = ""

        If dgv Is dgvRace Then
            '何もしない

        ElseIf dgv Is dgvGraphName Then
            ' For the graph, the checked events change what is drawn, so the picture is repainted
            ' only while its panel is visible.
            If pnlGraph.Visible Then
                picGraphView.Refresh()
            End If
        Else
            ' The choice is stored per member in 表示競技DB; the best-time view uses member ID "0" as
            ' its key.
            If dgv Is dgvIndivisual Then
                strMemberID = lbIndivisualName.SelectedValue.ToString
            Else
                strMemberID = "0"
            End If

            Using cn As New OleDbConnection(Provider)
                Using cm As OleDbCommand = cn.CreateCommand
                    cn.Open()

                    ' A checked item inserts a row and an unchecked one deletes the matching rows.
                    ' OleDb binds ? placeholders by position, so the parameters must be added in
                    ' column order; the time is typed explicitly as a Date.
                    If tsmi.Checked Then
                        cm.CommandText = "INSERT INTO 表示競技DB (選手ID, 競技ID, 登録日時, 登録者ID) VALUES (?, ?, ?, ?)"
                        cm.Parameters.AddWithValue("?", strMemberID)
                        cm.Parameters.AddWithValue("?", strID)
                        cm.Parameters.Add("?", OleDbType.Date).Value = Now
                        cm.Parameters.AddWithValue("?", strUserID)
                    Else
                        cm.CommandText = "DELETE FROM 表示競技DB WHERE 選手ID = ? AND 競技ID = ?"
                        cm.Parameters.AddWithValue("?", strMemberID)
                        cm.Parameters.AddWithValue("?", strID)
                    End If

                    cm.ExecuteNonQuery()
                    cn.Close()
                End Using
            End Using
        End If

    End Sub

    ''' <summary>
    ''' The toggle's label names the target: "すべて表示" means every item should end up checked,
    ''' "すべて非表示" unchecked.
    ''' </summary>
    Private Sub tsmiViewAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim tsmiAll As ToolStripMenuItem = CType(sender, ToolStripMenuItem)

        '全表示or非表示にする
        ResettsProgressBar("画面更新中...", miView.DropDownItems.Count)
        For i As Integer = 0 To miView.DropDownItems.Count - 1
            If miView.DropDownItems(i).GetType Is GetType(ToolStripMenuItem) Then
                Dim tsmi As ToolStripMenuItem = CType(miView.DropDownItems(i), ToolStripMenuItem)

                If Not tsmi Is tsmiAll Then
                    If tsmi.Checked <> (tsmiAll.Text = "すべて表示") Then
                        ' PerformClick runs each item's own click handling, so columns, stored
                        ' rows and the graph follow, the same as clicking the items one by one;
                        ' items already in the target state are left alone.
                        tsmi.PerformClick()
                    End If
                End If
            End If
            tsProgressBar.Value += 1
        Next
        ResettsProgressBar("", 0)

        ' After the pass the label flips: "すべて非表示" contains 非, so it becomes "すべて表示", and the
        ' other way round.
        If tsmiAll.Text.Contains("非") Then
            tsmiAll.Text = "すべて表示"
        Else
            tsmiAll.Text = "すべて非表示"
        End If
    End Sub

    Private Sub tsmiHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmiHelp.Click
        LoadHelp()
    End Sub

    Private Sub tsmiAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmiAbout.Click
        Dim dlg As New dlgAbout

        dlg.ShowDialog()
        dlg.Dispose()
    End Sub

    Private Sub tscbSelectView_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tscbSelectView.SelectedIndexChanged
        ' Exactly one panel is visible for indexes 0 to 5; at -1 all are hidden, which the refresh
        ' trick relies on.
        pnlBesttime.Visible = tscbSelectView.SelectedIndex = 0
        pnlIndivisual.Visible = tscbSelectView.SelectedIndex = 1
        pnlRace.Visible = tscbSelectView.SelectedIndex = 2
        pnlGraph.Visible = tscbSelectView.SelectedIndex = 3
        pnlEvent.Visible = tscbSelectView.SelectedIndex = 4
        pnlDatabase.Visible = tscbSelectView.SelectedIndex = 5

    End Sub

End Class
