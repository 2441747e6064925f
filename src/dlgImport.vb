''' <summary>
''' Imports a CSV file into the view currently chosen in the owning frmMain: 選手別一覧, 大会別一覧, or one
''' master table under データベース管理. Load turns the owner's state into the dialog title and intID. Every
''' later step branches on that title text. Shown starts OpenFileThread, which picks the file, reads
''' it into xTable through the Jet text driver, adds the ID columns, binds the grid and only then
''' enables Import. Import starts ImportFileThread, which runs format, value, master, duplicate and
''' insert stages in that order over xTable. Each stage stops and closes the dialog with Cancel when
''' it finds errors. Both workers reach controls only through Invoke with the delegate types
''' declared at the end, and every close from code sets EndFlag first.
''' </summary>
Public Class dlgImport
    Private intID As Integer
    ''' <summary>
    ''' Folder part of the chosen file, set by ShowdlgOpenFile. It is joined with "\" to xFileName
    ''' for the lock probe and with "\schema.ini" for the schema file, and is also the Jet Data
    ''' Source.
    ''' </summary>
    Private xFilePath As String
    ''' <summary>
    ''' File name with extension, with no folder. It serves as the Jet table name and as the
    ''' schema.ini section name, and its part without the extension must pass IsAlphanumericChar.
    ''' </summary>
    Private xFileName As String
    ''' <summary>
    ''' Filled by OpenFileThread and read by ImportFileThread and the grid. The two threads do not
    ''' run at the same time, because Import is enabled only after conversion ends.
    ''' </summary>
    Private xTable As DataTable
    ''' <summary>
    ''' Must be True before Close, or dlgImport_FormClosing cancels a user close.
    ''' </summary>
    Private EndFlag As Boolean = False
    ''' <summary>
    ''' Holds whichever worker was started last: OpenFileThread from Shown, then ImportFileThread
    ''' from the Import button. Only the reference to the latest thread is kept.
    ''' </summary>
    Private thread As System.Threading.Thread

    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        dgvImport.AllowUserToAddRows = False
        ' The grid only previews xTable, so every user edit, row add, delete and resize is turned
        ' off. What the user sees is exactly what the import stages will read.
        dgvImport.AllowUserToDeleteRows = False
        dgvImport.AllowUserToResizeRows = False
        dgvImport.RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing
        dgvImport.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        dgvImport.ShowEditingIcon = False
        dgvImport.ReadOnly = True
        ' Copying cells from the grid gives only their values, with no header row.
        dgvImport.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
    End Sub


#Region "dlgImport - Form Events"
    ''' <summary>
    ''' CType to frmMain throws if the dialog is shown with any other owner or with none, so callers
    ''' must pass a frmMain as owner.
    ''' </summary>
    Private Sub dlgImport_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        With CType(Me.Owner, frmMain)
            ' Every later branch decides what is imported from this title text through Contains,
            ' so its wording drives the whole import.
            Me.Text = "インポート - " & .tscbSelectView.Text

            ' データベース管理
            If .tscbSelectView.Text = "データベース管理" Then
                ' Example: with table 選手 selected, the title becomes インポート - データベース管理(選手). The
                ' later Replace calls cut 選手 back out of exactly this format.
                Me.Text = Me.Text & "(" & .lbDatabaseTable.Text & ")"
            End If

            ' 選手別一覧
            If Me.Text.Contains("選手別一覧") Then
                ' intID is the athlete ID in 選手別一覧 and the meet ID in 大会別一覧. It is unused for
                ' データベース管理.
                intID = CInt(CType(Me.Owner, frmMain).lbIndivisualName.SelectedValue)
                '大会別一覧
            ElseIf Me.Text.Contains("大会別一覧") Then
                ' CInt of a Nothing SelectedValue gives 0, so with no meet selected intID is 0.
                intID = CInt(CType(Me.Owner, frmMain).lbRaceName.SelectedValue)
            End If
        End With
    End Sub
    ''' <summary>
    ''' Shown runs after the dialog is first on screen, so the warning and the file dialog appear
    ''' over the visible, still empty import dialog.
    ''' </summary>
    Private Sub dlgImport_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' 選手別一覧・大会別一覧の注意
        If Me.Text.Contains("選手別一覧") Or Me.Text.Contains("大会別一覧") Then
            Dim strMessage As String
            ' The four sentences are joined with NewLine into one message box text.
            strMessage = "選手別一覧または大会別一覧にファイルをインポートする場合の記録にご注意ください。" & Microsoft.VisualBasic.ControlChars.NewLine
            strMessage = strMessage & "CSVファイルを Microsoft Excel で編集および保存した場合、記録が自動的に意図としない数値に変換されます。" & Microsoft.VisualBasic.ControlChars.NewLine
            strMessage = strMessage & "XLS形式のファイルを編集し、CSVファイルとして保存したものをインポートされることをお勧めします。" & Microsoft.VisualBasic.ControlChars.NewLine
            strMessage = strMessage & "詳しくはヘルプをご覧ください。"
            ' The message is modal, so the file dialog does not open until the user presses OK.
            MessageBox.Show(strMessage, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If

        ' ファイル取得スレッド開始
        thread = New System.Threading.Thread(AddressOf OpenFileThread)
        ' A background thread does not keep the process alive if the application exits while a
        ' read is running.
        thread.IsBackground = True
        thread.Start()
    End Sub
    ''' <summary>
    ''' Both workers disable Import and Cancel while they run. This handler makes the title bar X
    ''' button do nothing as well, so no close interrupts a running stage.
    ''' </summary>
    Private Sub dlgImport_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' フォームのX（閉じる）ボタンを押して閉じる場合
        If e.CloseReason = CloseReason.UserClosing And EndFlag = False Then
            ' A Close call made from code also reports CloseReason.UserClosing in Windows Forms.
            ' That is why btnCancel_Click, FormClose and ShowdlgOpenFile all set EndFlag before
            ' calling Close.
            e.Cancel = True
        End If
    End Sub
    ''' <summary>
    ''' After this the instance cannot be shown again, so each import needs a new dlgImport.
    ''' </summary>
    Private Sub dlgImport_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' The dialog disposes itself once closed.
        Me.Dispose()
    End Sub
#End Region


#Region "Drawing Form Events"
    ''' <summary>
    ''' xTable is already filled and shown by now, because the button is enabled only at the end of
    ''' OpenFileThread.
    ''' </summary>
    Private Sub btnImport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnImport.Click
        ' Import and Cancel stay disabled while the import runs; each of its ends closes the dialog.
        SetButtonEnabled(False)
        ' ファイル取得スレッド開始
        thread = New System.Threading.Thread(AddressOf ImportFileThread)
        thread.IsBackground = True
        thread.Start()
    End Sub
    ''' <summary>
    ''' Cancel is clickable only between the end of conversion and the start of an import, so no
    ''' worker is running when this closes the form.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        EndFlag = True
        DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
#End Region


#Region "Threads and Delegates"
    ''' <summary>
    ''' Runs on a worker thread. It asks for a file, rejects names that fail IsAlphanumericChar and
    ''' files it cannot open for writing, reads the CSV with every column as text, drops the blank
    ''' tail, appends ID columns, converts non-event columns and binds the result to the grid. Every
    ''' failure shows a message and closes the dialog with Cancel. Success ends by enabling Import.
    ''' </summary>
    Private Sub OpenFileThread()
        ' FILEOPEN
        Dim showdlgOpenFileDelegate As New ShowdlgOpenFileDelegate(AddressOf ShowdlgOpenFile)
        ' Each delegate wraps a UI method for Invoke. Invoke blocks this worker until the UI
        ' thread has run the method, so the steps below happen strictly in order.
        Dim setdgvImportDelegate As New SetdgvImportDelegate(AddressOf SetdgvImport)
        Dim resetpbInfoDelegate As New ResetpbInfoDelegate(AddressOf ResetpbInfo)
        Dim updatepbInfoDelegate As New UpdatepbInfoDelegate(AddressOf UpdatepbInfo)
        Dim setButtonEnabledDelegate As New SetButtonEnabledDelegate(AddressOf SetButtonEnabled)
        Dim formCloseDelegate As New FormCloseDelegate(AddressOf FormClose)

        ' The open-file dialog is shown through Invoke so that it runs on the UI thread. This
        ' worker is a plain new thread, not STA.
        Me.Invoke(showdlgOpenFileDelegate)

        ' On cancel, xFilePath stays Nothing, which equals "" in VB, and ShowdlgOpenFile has
        ' already closed the form.
        If xFilePath = "" Then Exit Sub

        ' ファイル名が半角英数字であることを確認
        If IsAlphanumericChar(IO.Path.GetFileNameWithoutExtension(xFileName)) = False Then
            ' The message is shown from this worker thread. The close that follows still goes
            ' through Invoke.
            MessageBox.Show("インポートするファイルは、ファイル名が半角英数字である必要があります。", "インポートエラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' The form is closed through Invoke so that Close runs on the UI thread.
            Me.Invoke(formCloseDelegate, New Object() {Windows.Forms.DialogResult.Cancel})
            ' The form is closed and disposed by now, so the worker must not touch it again.
            Exit Sub
        End If
        ' ファイルが使用中かどうかの確認
        Try
            ' Opening the file for writing and closing it at once probes whether another program
            ' holds it open. The file's content is not changed.
            Using fs As System.IO.FileStream = IO.File.OpenWrite(xFilePath & "\" & xFileName)
            End Using
        Catch ex As Exception
            ' Any exception from OpenWrite lands here, including a missing permission or a
            ' read-only file, and all of them give the same in-use message.
            MessageBox.Show("このファイルは現在使用中の可能性があります。取り込みたいファイルを閉じ、再度インポートを行ってください。", "インポートエラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Invoke(formCloseDelegate, New Object() {Windows.Forms.DialogResult.Cancel})
            ' Exit Sub keeps the worker from reaching the Jet read after the form has closed.
            Exit Sub
        End Try

        ' 変換中
        Me.Invoke(setButtonEnabledDelegate, New Object() {False})
        ' The bytes of a schema.ini already in the folder are kept in memory before it is
        ' overwritten. Nothing means there was none, and then Finally only deletes the generated
        ' file.
        Dim bytUserSchema() As Byte = If(IO.File.Exists(xFilePath & "\schema.ini"), IO.File.ReadAllBytes(xFilePath & "\schema.ini"), Nothing)
        Try
            ' The adapter is built on OleDbCmd, so both Fill calls below run the same SELECT. Fill
            ' opens the closed connection itself and closes it again afterwards, so no Open call
            ' is needed.
            Using OleDbCon As New System.Data.OleDb.OleDbConnection, OleDbCmd As System.Data.OleDb.OleDbCommand = OleDbCon.CreateCommand, oleDbAtpt As New System.Data.OleDb.OleDbDataAdapter(OleDbCmd)
                ' For the Jet text driver, Data Source is the folder and the file is addressed as
                ' a table. HDR=Yes takes the first line as column names.
                OleDbCon.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & xFilePath & ";Extended Properties=""text;HDR=Yes;FMT=Delimited"""
                ' The brackets let a dotted file name such as data.csv stand as the table name.
                OleDbCmd.CommandText = "SELECT * FROM [" & xFileName & "]"

                ' OleDbで読み込む
                Dim xTemptable As New DataTable
                ' This first read only supplies the column count and the header names. Its typed
                ' values are discarded and re-read below.
                oleDbAtpt.Fill(xTemptable)

                ' schema.ini を作成
                Dim strSchema As String = "[" & xFileName & "]" & Microsoft.VisualBasic.ControlChars.NewLine & _
                "ColNameHeader=True" & Microsoft.VisualBasic.ControlChars.NewLine & _
                "Format=CSVDelimited" & Microsoft.VisualBasic.ControlChars.NewLine
                ' One line is written per column of the first read. The schema therefore always
                ' describes as many columns as the file has.
                For i As Integer = 0 To xTemptable.Columns.Count - 1
                    ' A 5-column file gives the lines Col1=C1 Char through Col5=C5 Char under the
                    ' [file name] section.
                    strSchema = strSchema & "Col" & (i + 1).ToString & "=C" & (i + 1).ToString & " Char" & Microsoft.VisualBasic.ControlChars.NewLine
                Next
                ' The schema.ini is written into the CSV's own folder so the Jet text driver reads
                ' every column as Char text. Without it, Jet guesses column types and may turn
                ' times or dates into numbers. Any schema.ini already in that folder is
                ' overwritten here and put back in Finally.
                IO.File.WriteAllText(xFilePath & "\schema.ini", strSchema)

                ' schema.ini を使用してOleDbで読み込む
                xTable = New DataTable
                ' A fresh DataTable is needed so that its columns are built from the new schema
                ' (C1, C2, ...) rather than reusing the first read's typed columns.
                oleDbAtpt.Fill(xTable)

                ' OleDbで読み込んだデータに列名を設定
                For i As Integer = 0 To xTemptable.Columns.Count - 1
                    ' With schema.ini, the columns come back named C1, C2, ..., so the header
                    ' names from the first read are copied back by position. Later steps look
                    ' columns up by these names.
                    xTable.Columns(i).ColumnName = xTemptable.Columns(i).ColumnName
                Next

                ' 空行を削除
                For Each row As DataRow In xTable.Rows
                    ' strSchema is reused here as a buffer that joins every cell of one row.
                    strSchema = ""

                    ' すべてのセルに空文字が入っているか確認
                    For i As Integer = 0 To xTable.Columns.Count - 1
                        ' Joining all cells means a row counts as blank only if every cell is
                        ' empty. A single value in any column keeps the row.
                        strSchema = strSchema & Convert.ToString(row(i))
                    Next

                    ' The first row whose cells are all empty ends the data. That row and every
                    ' row after it are deleted, even rows holding values. Example: with rows 1-3
                    ' filled, row 4 blank and row 5 filled, rows 4 and 5 are dropped. DBNull
                    ' converts to "", so empty cells count as blank.
                    If strSchema = "" Then
                        ' 最後の行から削除対象の行まで行を選択
                        For j As Integer = xTable.Rows.Count - 1 To xTable.Rows.IndexOf(row) Step -1
                            ' Fill accepts its rows, so Delete only marks them as deleted and the
                            ' collection does not shift. Going from the last row back to the blank
                            ' one deletes exactly that range.
                            xTable.Rows(j).Delete()
                        Next
                        ' The scan stops at the first blank row, because every row after it is
                        ' already deleted.
                        Exit For
                    End If
                Next
                ' Deleted rows stay in Rows until AcceptChanges removes them. Every row count and
                ' row index after this excludes them.
                xTable.AcceptChanges()
            End Using
        Catch ex As Exception
            ' Any failure in either read, in writing the schema or in renaming columns shows the
            ' exception message. Finally still restores the folder's schema.ini before the form
            ' closes.
            MessageBox.Show(ex.Message, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Invoke(formCloseDelegate, New Object() {Windows.Forms.DialogResult.Cancel})
            Exit Sub
        Finally
            ' schema.ini 削除
            IO.File.Delete(xFilePath & "\schema.ini")
            ' Delete runs first, so a schema.ini written by this method never remains. A saved
            ' schema.ini is then written back byte for byte.
            If bytUserSchema IsNot Nothing Then IO.File.WriteAllBytes(xFilePath & "\schema.ini", bytUserSchema)
        End Try

        ' ID列の追加
        If Me.Text.Contains("選手別一覧") Then
            ' ID columns are appended after the CSV columns, so CSV columns keep their indexes
            ' 0..n-1.
            xTable.Columns.Add("会場ID", GetType(Integer))
            ' All three IDs start as DBNull. Stage 3 fills 選手ID from intID and fills 会場ID and 大会ID
            ' when they are found, and stage 5 fills the rest.
            xTable.Columns.Add("大会ID", GetType(Integer))
            xTable.Columns.Add("選手ID", GetType(Integer))
        ElseIf Me.Text.Contains("大会別一覧") Then
            ' Four ID columns are added here. Stage 1 checks events in columns 4 to Count - 5 and
            ' needs at least 9 columns because of them.
            xTable.Columns.Add("性別ID", GetType(Integer))
            xTable.Columns.Add("選手ID", GetType(Integer))
            xTable.Columns.Add("大会ID", GetType(Integer))
            xTable.Columns.Add("グループID", GetType(Integer))
        ElseIf Me.Text.Contains("データベース管理") Then
            ' The table name sits in the title in parentheses, so Contains on 選手, 大会 or 競技 picks
            ' which ID columns that master needs. Other tables get none.
            If Me.Text.Contains("選手") Then
                ' 選手の時
                xTable.Columns.Add("性別ID", GetType(Integer))
                ' 性別ID and グループID are filled in stage 3 from the 性別 and グループ text and are used as
                ' numbers in the stage 5 insert.
                xTable.Columns.Add("グループID", GetType(Integer))
            ElseIf Me.Text.Contains("大会") Then
                ' 大会の時
                xTable.Columns.Add("会場ID", GetType(Integer))
            ElseIf Me.Text.Contains("競技") Then
                ' 競技の時
                xTable.Columns.Add("種目ID", GetType(Integer))
                ' Stage 3 fills these from the 種目 and 距離 text, and stage 4 uses them to compare
                ' against 競技DB.
                xTable.Columns.Add("距離ID", GetType(Integer))
            End If
        End If

        ' 競技ID
        Dim strInfo As String = "変換中..."
        ' The maximum is rows × columns, because the Invoke below runs once per cell, including
        ' cells it does not convert. Example: 10 rows × 8 columns gives 80 steps.
        Me.Invoke(resetpbInfoDelegate, New Object() {strInfo & " ( 0 / " & (xTable.Rows.Count * xTable.Columns.Count).ToString & " )", xTable.Rows.Count * xTable.Columns.Count})
        ' strID is empty when the column header is not a row in 競技DB. That covers the fixed
        ' columns and the appended ID columns.
        Dim strID As String
        ' The appended ID columns are visited as well. They count toward the progress total and,
        ' not being events, also pass through GetDatabaseValue. A ' in a header is doubled so the
        ' lookup query stays valid.
        For i As Integer = 0 To xTable.Columns.Count - 1
            ' 競技IDを取得
            strID = Convert.ToString(GetValuefromSQL("SELECT 競技ID FROM 競技DB WHERE 競技 = '" & xTable.Columns(i).ColumnName.Replace("'", "''") & "'"))

            '競技型を取得して型を変換
            For Each row As DataRow In xTable.Rows
                ' Only columns whose header is not a registered event are converted. Event
                ' (record) columns keep the text as read.
                If strID = "" Then
                    ' 競技なし
                    row(i) = GetDatabaseValue(row(i), xTable.Columns(i).ColumnName, False)
                End If
                ' This runs once for every cell, whether or not the cell was converted, so the bar
                ' ends exactly at rows × columns.
                Me.Invoke(updatepbInfoDelegate, New Object() {strInfo})
            Next
        Next
        ' Resetting to 0 clears the label and bar once conversion ends.
        Me.Invoke(resetpbInfoDelegate, New Object() {"", 0})

        ' The grid is bound only after conversion, so it shows the converted values and the
        ' appended ID columns.
        Me.Invoke(setdgvImportDelegate, New Object() {})
        ' This is the only place where Import becomes enabled after a successful read.
        Me.Invoke(setButtonEnabledDelegate, New Object() {True})
    End Sub
    ''' <summary>
    ''' Shows the table of errors or registered items to the user. It is reached through Invoke from
    ''' ImportFileThread.
    ''' </summary>
    Private Sub ShowdlgImportInfo(ByVal Table As DataTable)
        ' ダイアログを表示する
        Dim dlgSelectObject As New dlgSelectObject(Table)
        ' The dialog is modal with this form as owner, and Invoke waits for it. The worker
        ' therefore stays paused until the user closes the list.
        dlgSelectObject.ShowDialog(Me)
    End Sub
    ''' <summary>
    ''' Used by both workers through Invoke, so Close always runs on the UI thread.
    ''' </summary>
    Private Sub FormClose(ByVal DialogResult As DialogResult)
        ' フォームを閉じる
        EndFlag = True
        ' Me. is needed here because the parameter named DialogResult hides the form property of
        ' the same name.
        Me.DialogResult = DialogResult
        Me.Close()
    End Sub
    ''' <summary>
    ''' Runs on the UI thread through Invoke from OpenFileThread. It either fills xFilePath and
    ''' xFileName or closes the form and leaves them Nothing.
    ''' </summary>
    Private Sub ShowdlgOpenFile()
        With New OpenFileDialog()
            ' The dialog opens on the user's desktop folder, with CSV files listed first by
            ' FilterIndex 1.
            .InitialDirectory = System.Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
            .Filter = "csvファイル(*.csv)|*.csv|すべてのファイル(*.*)|*.*"
            .FilterIndex = 1
            .Title = "ファイルを開く"
            ' RestoreDirectory puts the process's current directory back after the dialog, so
            ' picking a file does not change it.
            .RestoreDirectory = True
            ' The dialog itself rejects names of files or folders that do not exist, so after OK
            ' the chosen path exists.
            .CheckFileExists = True
            .CheckPathExists = True

            ' Cancel and closing the dialog both return Cancel, so both end the import before it
            ' starts.
            If .ShowDialog() = Windows.Forms.DialogResult.Cancel Then
                ' EndFlag is set first so that dlgImport_FormClosing lets this close through.
                EndFlag = True
                ' The close happens inside the Invoke call. When Invoke returns, OpenFileThread
                ' finds xFilePath empty and exits.
                Me.Close()
                ' Exit Sub leaves xFilePath and xFileName unset, which is the signal
                ' OpenFileThread checks.
                Exit Sub
            End If
            ' The path is split because Jet takes the folder as Data Source and the file name as
            ' the table.
            xFilePath = System.IO.Path.GetDirectoryName(.FileName)
            xFileName = System.IO.Path.GetFileName(.FileName)
        End With
    End Sub
    ''' <summary>
    ''' Binds xTable to the grid and prepares each resulting column. Stage 2 of ImportFileThread
    ''' later reads column names from this grid.
    ''' </summary>
    Private Sub SetdgvImport()
        dgvImport.DataSource = xTable

        ' The loop runs over the grid's columns, which the binding created from xTable in the same
        ' order.
        For i As Integer = 0 To dgvImport.Columns.Count - 1
            dgvImport.SetDataGridViewColumn(i)
            ' CurrentCellが null 参照の場合は列を選択
            If dgvImport.Rows.Count <> 0 And dgvImport.CurrentCell Is Nothing Then
                If dgvImport.Columns.Item(i).Visible Then
                    dgvImport.CurrentCell = dgvImport.Rows(0).Cells(i)
                End If
            End If
            '列を並べ替え不能に設定
            dgvImport.Columns(i).SortMode = DataGridViewColumnSortMode.NotSortable
        Next
    End Sub
    ''' <summary>
    ''' Runs on a worker thread. Stages 1 to 4 only read xTable and fill its ID columns, and each
    ''' stage ends with a check of errTable: any error shows the list and closes the dialog with
    ''' Cancel. Stage 5 writes to the database and then reuses errTable as the list of master rows
    ''' it created. Every progress reset is sized to match the number of updates that follow.
    ''' </summary>
    Private Sub ImportFileThread()
        ' ファイルエラー処理
        Dim formCloseDelegate As FormCloseDelegate
        Dim resetpbInfoDelegate As New ResetpbInfoDelegate(AddressOf ResetpbInfo)
        Dim updatepbInfoDelegate As New UpdatepbInfoDelegate(AddressOf UpdatepbInfo)
        Dim showdlgImportInfoDelegate As New ShowdlgImportInfoDelegate(AddressOf ShowdlgImportInfo)

        ' Every error exit ends with an Invoke of this delegate, which closes the dialog with
        ' Cancel.
        formCloseDelegate = New FormCloseDelegate(AddressOf FormClose)

        ' Tableの書式エラー
        Dim errTable As New DataTable
        ' First column: where the problem is, such as ファイル, 3列目 or 5行目. Second column: the
        ' message. Stage 5 renames both before listing registered items.
        errTable.Columns.Add("エラー箇所", GetType(String))
        errTable.Columns.Add("エラー内容", GetType(String))

        '1 ファイル形式チェック
        Dim strID As String
        Dim strInfo As String = "ファイル形式チェック中..."
        ' Stage 1 has a single progress step, matched by the one update after the checks.
        Me.Invoke(resetpbInfoDelegate, New Object() {strInfo & " ( 0 / 1 )", 1})

        ' The 選手別一覧 layout is 大会, 日付, 会場, then one column per event, then the three ID columns
        ' added on read. The event loop therefore stops at Count - 4, and the minimum of 7 is
        ' three fixed columns, one event and three IDs.
        If Me.Text.Contains("選手別一覧") Then
            ' 選手別一覧チェック
            If xTable.Columns.Count < 7 Then
                ' 列が7個未満の時
                errTable.Rows.Add(New Object() {"ファイル", "このファイルは選手別一覧のインポートファイルとして認識されませんでした。"})
            Else
                ' 大会
                If xTable.Columns(0).ColumnName <> "大会" Then errTable.Rows.Add(New Object() {"1列目", "1列目は 大会 である必要があります。"})
                ' 日付
                If xTable.Columns(1).ColumnName <> "日付" Then errTable.Rows.Add(New Object() {"2列目", "2列目は 日付 である必要があります。"})
                ' 会場
                If xTable.Columns(2).ColumnName <> "会場" Then errTable.Rows.Add(New Object() {"3列目", "3列目は 会場 である必要があります。"})

                '4列目以降 競技のチェック
                For i As Integer = 3 To xTable.Columns.Count - 4
                    ' 競技IDを取得
                    strID = GetIDfromName("競技DB", {"競技"}, {xTable.Columns(i).ColumnName}, {GetType(String)})

                    ' 競技として登録されていない時
                    If strID = "" Then
                        ' The column number is shown 1-based. Example: i = 3, the first event
                        ' column, is reported as 4列目.
                        errTable.Rows.Add(New Object() {CStr(i + 1) & "列目", xTable.Columns(i).ColumnName & "は競技として登録されていません。"})
                    Else
                        ' 競技として登録されている時

                    End If
                Next
            End If
        ElseIf Me.Text.Contains("大会別一覧") Then
            ' 大会別一覧チェック
            If xTable.Columns.Count < 9 Then
                ' 列が9個未満の時
                errTable.Rows.Add(New Object() {"ファイル", "このファイルは大会別一覧のインポートファイルとして認識されませんでした。"})
            Else
                ' 氏名
                If xTable.Columns(0).ColumnName <> "氏名" Then errTable.Rows.Add(New Object() {"1列目", "1列目は 氏名 である必要があります。"})
                ' ﾌﾘｶﾞﾅ
                If xTable.Columns(1).ColumnName <> "ﾌﾘｶﾞﾅ" Then errTable.Rows.Add(New Object() {"2列目", "2列目は ﾌﾘｶﾞﾅ である必要があります。"})
                ' 生年月日
                If xTable.Columns(2).ColumnName <> "生年月日" Then errTable.Rows.Add(New Object() {"3列目", "3列目は 生年月日 である必要があります。"})
                ' 性別
                If xTable.Columns(3).ColumnName <> "性別" Then errTable.Rows.Add(New Object() {"4列目", "4列目は 性別 である必要があります。"})

                '5列目以降 競技のチェック
                Dim strOpenID As String
                ' Four ID columns are appended for this view, so Count - 5 is the last CSV column.
                ' The minimum of 9 is four fixed columns, one event column and four ID columns.
                For i As Integer = 4 To xTable.Columns.Count - 5
                    ' 競技IDを取得
                    strID = GetIDfromName("競技DB", {"競技"}, {xTable.Columns(i).ColumnName}, {GetType(String)})

                    ' 競技として登録されていない時
                    If strID = "" Then
                        ' Unregistered events are reported here. Registered ones are also checked
                        ' against the meet intID just below.
                        errTable.Rows.Add(New Object() {CStr(i + 1) & "列目", xTable.Columns(i).ColumnName & "は競技として登録されていません。"})
                    Else
                        ' 競技として登録されている時
                        strOpenID = Convert.ToString(GetValuefromSQL("SELECT 開催競技ID FROM 開催競技DB WHERE 大会ID = " & intID.ToString & " AND 競技ID = " & strID))
                        ' 大会として開催されていない時
                        If strOpenID = "" Then
                            ' An event can exist in 競技DB and still be rejected because the
                            ' selected meet intID has no 開催競技DB row for it.
                            errTable.Rows.Add(New Object() {CStr(i + 1) & "列目", xTable.Columns(i).ColumnName & "は当大会の開催競技として設定されていません。"})
                        End If
                    End If
                Next

            End If
        ElseIf Me.Text.Contains("データベース管理") Then
            ' The table name is cut out of the title built in dlgImport_Load, such as インポート -
            ' データベース管理(選手). Changing that title format breaks every branch that uses Name.
            Dim Name As String = Me.Text.Replace("インポート - データベース管理(", "").Replace(")", "")

            ' A table name matching none of these cases passes stage 1 with no column check.
            Select Case Name
                ' Each of these masters has one CSV column named after the table itself. Example:
                ' a 会場 import must have exactly one column headed 会場.
                Case "グループ", "レース", "会場", "種目", "距離"
                    ' The expected counts include the appended ID columns: none here, two for 競技
                    ' (3 + 2 = 5), two for 選手 (5 + 2 = 7) and one for 大会 (3 + 1 = 4).
                    If xTable.Columns.Count <> 1 Then
                        errTable.Rows.Add(New Object() {"ファイル", "このファイルはデータベース管理(" & Name & ")のインポートファイルとして認識されませんでした。"})
                    Else
                        ' This runs only when the count is exactly 1, so a file with extra columns
                        ' is rejected as a whole and is not reported column by column.
                        If xTable.Columns(0).ColumnName <> Name Then errTable.Rows.Add(New Object() {"1列目", "1列目は " & Name & " である必要があります。"})
                    End If
                Case "競技"
                    ' Only the three CSV headers are checked. Columns 3 and 4 are the appended
                    ' 種目ID and 距離ID.
                    If xTable.Columns.Count <> 5 Then
                        errTable.Rows.Add(New Object() {"ファイル", "このファイルはデータベース管理(" & Name & ")のインポートファイルとして認識されませんでした。"})
                    Else
                        ' 競技
                        If xTable.Columns(0).ColumnName <> "競技" Then errTable.Rows.Add(New Object() {"1列目", "1列目は 競技 である必要があります。"})
                        ' 種目
                        If xTable.Columns(1).ColumnName <> "種目" Then errTable.Rows.Add(New Object() {"2列目", "2列目は 種目 である必要があります。"})
                        ' 距離
                        If xTable.Columns(2).ColumnName <> "距離" Then errTable.Rows.Add(New Object() {"3列目", "3列目は 距離 である必要があります。"})
                    End If
                Case "選手"
                    ' Five CSV headers are checked. The last two columns are the appended 性別ID and
                    ' グループID.
                    If xTable.Columns.Count <> 7 Then
                        errTable.Rows.Add(New Object() {"ファイル", "このファイルはデータベース管理(" & Name & ")のインポートファイルとして認識されませんでした。"})
                    Else
                        ' 氏名
                        If xTable.Columns(0).ColumnName <> "氏名" Then errTable.Rows.Add(New Object() {"1列目", "1列目は 氏名 である必要があります。"})
                        ' ﾌﾘｶﾞﾅ
                        If xTable.Columns(1).ColumnName <> "ﾌﾘｶﾞﾅ" Then errTable.Rows.Add(New Object() {"2列目", "2列目は ﾌﾘｶﾞﾅ である必要があります。"})
                        ' 生年月日
                        If xTable.Columns(2).ColumnName <> "生年月日" Then errTable.Rows.Add(New Object() {"3列目", "3列目は 生年月日 である必要があります。"})
                        ' 性別
                        If xTable.Columns(3).ColumnName <> "性別" Then errTable.Rows.Add(New Object() {"4列目", "4列目は 性別 である必要があります。"})
                        ' グループ
                        If xTable.Columns(4).ColumnName <> "グループ" Then errTable.Rows.Add(New Object() {"5列目", "5列目は グループ である必要があります。"})
                    End If
                Case "大会"
                    ' Three CSV headers are checked. The fourth column is the appended 会場ID.
                    If xTable.Columns.Count <> 4 Then
                        errTable.Rows.Add(New Object() {"ファイル", "このファイルはデータベース管理(" & Name & ")のインポートファイルとして認識されませんでした。"})
                    Else
                        ' 大会
                        If xTable.Columns(0).ColumnName <> "大会" Then errTable.Rows.Add(New Object() {"1列目", "1列目は 大会 である必要があります。"})
                        ' 日付
                        If xTable.Columns(1).ColumnName <> "日付" Then errTable.Rows.Add(New Object() {"2列目", "2列目は 日付 である必要があります。"})
                        ' 会場
                        If xTable.Columns(2).ColumnName <> "会場" Then errTable.Rows.Add(New Object() {"3列目", "3列目は 会場 である必要があります。"})
                    End If
            End Select
        End If
        ' This single update fills the one-step bar set at the start of the stage.
        Me.Invoke(updatepbInfoDelegate, New Object() {strInfo})

        ' 1ファイル形式チェック終了
        If errTable.Rows.Count <> 0 Then
            ' エラー一覧表示
            Me.Invoke(showdlgImportInfoDelegate, New Object() {errTable})
            ' Invoke returns only after the form has closed and been disposed, so the worker has
            ' to exit at once.
            Me.Invoke(formCloseDelegate, New Object() {Windows.Forms.DialogResult.Cancel})
            Exit Sub
        End If


        '2 データ型チェック
        strInfo = "データチェック中..."
        ' One update per cell again, so the maximum is rows × columns, ID columns included.
        Me.Invoke(resetpbInfoDelegate, New Object() {strInfo & " ( 0 / " & (xTable.Rows.Count * xTable.Columns.Count).ToString & " )", xTable.Rows.Count * xTable.Columns.Count})
        Dim strValue As String
        Dim ErrMessage As String
        ' The loop covers every column, the ID columns too. The event lookup reads the name from
        ' the grid and relies on the grid columns matching xTable's columns by index.
        For i As Integer = 0 To xTable.Columns.Count - 1
            ' 競技IDを取得
            strID = Convert.ToString(GetValuefromSQL("SELECT 競技ID FROM 競技DB WHERE 競技 = '" & dgvImport.Columns(i).Name.Replace("'", "''") & "'"))

            ' データ型をチェック
            For Each row As DataRow In xTable.Rows
                ' ErrMessage is cleared for each cell, so an error in one cell is never carried
                ' into the next.
                ErrMessage = ""
                ' The third argument is True only for event columns, so records and other values
                ' are normalised differently before checking.
                strValue = Convert.ToString(GetDatabaseValue(row(i), dgvImport.Columns(i).Name, strID <> ""))
                ' エラーメッセージを取得
                ErrMessage = CheckError(xTable.Columns(i).ColumnName, strValue, strID <> "")
                ' Every failing cell adds its own row to errTable, so one line of the file can be
                ' listed several times.
                If ErrMessage <> "" Then
                    ' The row number is shown 1-based, plus one for the CSV header line. xTable
                    ' index 0 is reported as 2行目, the file's second line.
                    errTable.Rows.Add(New Object() {CStr(xTable.Rows.IndexOf(row) + 1 + 1) & "行目", ErrMessage})
                End If

                ' Once per cell, matching the rows × columns maximum set above.
                Me.Invoke(updatepbInfoDelegate, New Object() {strInfo})
            Next
        Next

        ' 2データ型チェック終了
        If errTable.Rows.Count <> 0 Then
            ' エラー一覧表示
            Me.Invoke(showdlgImportInfoDelegate, New Object() {errTable})
            ' Stage 3 runs only when every value passed, so the CDate calls there get values that
            ' have already been checked.
            Me.Invoke(formCloseDelegate, New Object() {Windows.Forms.DialogResult.Cancel})
            Exit Sub
        End If


        '3 データベースチェック
        strInfo = "データベースチェック中..."
        ' Stage 3 updates once per row, so its maximum is the row count.
        Me.Invoke(resetpbInfoDelegate, New Object() {strInfo & " ( 0 / " & xTable.Rows.Count.ToString & " )", xTable.Rows.Count})

        ' Holds each ID found. It is empty when no match exists, because the lookups return
        ' Nothing or "" and both equal "".
        Dim strMasterID As String
        For Each row As DataRow In xTable.Rows
            ' From here the ID columns are filled. Stages 4 and 5 read them, and stage 5 decides
            ' from each DBNull which master rows to create.
            If Me.Text.Contains("選手別一覧") Then
                ' In this view every row is a record of the athlete selected in the owner, intID.
                row("選手ID") = intID

                ' 会場を取得
                strMasterID = CStr(GetValuefromSQL("SELECT 会場ID FROM 会場マスタ WHERE 会場 = '" & row("会場").ToString.Replace("'", "''") & "'"))
                ' 会場ID and 大会ID stay DBNull when the venue or meet is not found. Stage 5 creates
                ' them and fills the IDs in.
                If strMasterID <> "" Then
                    ' 会場IDを挿入
                    row("会場ID") = strMasterID
                    ' 大会IDを取得
                    strMasterID = CStr(GetValueFromParameters("SELECT 大会ID FROM 大会マスタ WHERE 大会 = ? AND 日付 = ? AND 会場ID = ?", row("大会").ToString, CDate(row("日付")), row("会場ID")))
                    ' The meet is looked up by name, date and the venue ID just found, so a meet
                    ' with the same name at another venue or date does not match.
                    If strMasterID <> "" Then row("大会ID") = strMasterID
                End If
            ElseIf Me.Text.Contains("大会別一覧") Then
                ' An unknown 性別 is a hard error in this view. Unlike athletes, sexes are never
                ' created by the import.
                strMasterID = GetIDfromName("性別マスタ", {"性別"}, {row("性別").ToString}, {GetType(String)})
                ' 性別がない時
                If strMasterID = "" Then
                    errTable.Rows.Add(New Object() {CStr(xTable.Rows.IndexOf(row) + 1 + 1) & "行目", "性別が登録されていません。"})
                Else
                    ' 性別ID is also used in the athlete lookup below and in the stage 4 duplicate
                    ' check.
                    row("性別ID") = strMasterID
                End If
                ' In this view every row is a record of the meet selected in the owner, intID.
                row("大会ID") = intID

                ' 選手IDを取得
                strMasterID = CStr(GetValueFromParameters("SELECT 選手ID FROM 選手マスタ WHERE 氏名 = ? AND ﾌﾘｶﾞﾅ = ? AND 生年月日 = ? AND 性別ID = ?", row("氏名").ToString, row("ﾌﾘｶﾞﾅ").ToString, CDate(row("生年月日")), row("性別ID")))
                ' A found athlete is reused. Otherwise 選手ID stays DBNull, and stage 5 registers
                ' the athlete with the group chosen below.
                If strMasterID <> "" Then
                    ' 選手IDを取得できた時
                    row("選手ID") = strMasterID
                Else
                    ' 選手IDを取得できないとき
                    ' グループを検出
                    strMasterID = CStr(GetValuefromSQL("SELECT グループID FROM グループマスタ ORDER BY グループID"))
                    ' Only new athletes need a group, and one group from グループマスタ is taken for all
                    ' of them. If the table is empty, those rows cannot be imported.
                    If strMasterID = "" Then
                        ' グループが1つも登録されていないとき、選手を登録できない
                        errTable.Rows.Add(New Object() {CStr(xTable.Rows.IndexOf(row) + 1 + 1) & "行目", "グループが登録されていないため、選手を登録することができません。"})
                    Else
                        ' This group is written into 選手マスタ in stage 5 for each new athlete.
                        row("グループID") = strMasterID
                        '選手登録の時は適当なグループをとってきてあげる
                    End If
                End If
            ElseIf Me.Text.Contains("データベース管理") Then
                ' The same table name as in stage 1, cut out of the title again.
                Dim Name As String = Me.Text.Replace("インポート - データベース管理(", "").Replace(")", "")
                Select Case Name
                    ' Both 種目 and 距離 must already exist. A 競技 import never creates them.
                    Case "競技"
                        strMasterID = GetIDfromName("種目マスタ", {"種目"}, {row("種目").ToString}, {GetType(String)})
                        ' 種目がない時
                        If strMasterID = "" Then
                            errTable.Rows.Add(New Object() {CStr(xTable.Rows.IndexOf(row) + 1 + 1) & "行目", "種目が登録されていません。"})
                        Else
                            row("種目ID") = strMasterID
                        End If
                        ' The distance is looked up with GetType(Single), while the text lookups
                        ' use GetType(String).
                        strMasterID = GetIDfromName("距離マスタ", {"距離"}, {row("距離").ToString}, {GetType(Single)})
                        ' 距離がない時
                        If strMasterID = "" Then
                            errTable.Rows.Add(New Object() {CStr(xTable.Rows.IndexOf(row) + 1 + 1) & "行目", "距離が登録されていません。"})
                        Else
                            row("距離ID") = strMasterID
                        End If
                    Case "選手"
                        ' Both 性別 and グループ must already exist. Their IDs go straight into the
                        ' 選手マスタ insert in stage 5.
                        strMasterID = GetIDfromName("性別マスタ", {"性別"}, {row("性別").ToString}, {GetType(String)})
                        ' 性別がない時
                        If strMasterID = "" Then
                            errTable.Rows.Add(New Object() {CStr(xTable.Rows.IndexOf(row) + 1 + 1) & "行目", "性別が登録されていません。"})
                        Else
                            row("性別ID") = strMasterID
                        End If
                        strMasterID = GetIDfromName("グループマスタ", {"グループ"}, {row("グループ").ToString}, {GetType(String)})
                        ' グループがない時
                        If strMasterID = "" Then
                            errTable.Rows.Add(New Object() {CStr(xTable.Rows.IndexOf(row) + 1 + 1) & "行目", "グループが登録されていません。"})
                        Else
                            row("グループID") = strMasterID
                        End If
                    Case "大会"
                        ' The venue must already exist here. Stage 5 uses 会場ID both in the
                        ' duplicate check and in the 大会マスタ insert.
                        strMasterID = GetIDfromName("会場マスタ", {"会場"}, {row("会場").ToString}, {GetType(String)})
                        ' 会場がない時
                        If strMasterID = "" Then
                            errTable.Rows.Add(New Object() {CStr(xTable.Rows.IndexOf(row) + 1 + 1) & "行目", "会場が登録されていません。"})
                        Else
                            row("会場ID") = strMasterID
                        End If
                    ' The single-column masters need no ID lookup.
                    Case Else
                End Select
            End If

            ' One update per row, whatever branch ran.
            Me.Invoke(updatepbInfoDelegate, New Object() {strInfo})
        Next

        ' 3データベースチェック終了
        If errTable.Rows.Count <> 0 Then
            ' エラー一覧表示
            Me.Invoke(showdlgImportInfoDelegate, New Object() {errTable})
            ' Stage 4 runs only when every row found its master IDs, because its filters and
            ' inserts use them.
            Me.Invoke(formCloseDelegate, New Object() {Windows.Forms.DialogResult.Cancel})
            Exit Sub
        End If


        '4 データ重複チェック
        Dim xDatabaseTable As String
        ' xDatabaseTable is the title without its prefix, such as 選手別一覧.
        xDatabaseTable = Me.Text.Replace("インポート - ", "")
        strInfo = "データ重複確認中..."
        ' Both duplicate passes below update once per row, each after its own reset.
        Me.Invoke(resetpbInfoDelegate, New Object() {strInfo & " ( 0 / " & xTable.Rows.Count.ToString & " )", xTable.Rows.Count})
        ' インポートするデータのコピー
        Dim ImportTable As DataTable = xTable.Copy
        Dim rows() As DataRow
        ' Each row is compared with every row of the copy, itself included. More than one match
        ' therefore means at least one other row is a duplicate.
        For Each row As DataRow In xTable.Rows
            ' In 選手別一覧, a row is one meet's records for one athlete, so two rows for the same meet
            ' are duplicates.
            If Me.Text.Contains("選手別一覧") Then
                ' 同じ大会名、同じ日付、同じ会場がないか
                rows = ImportTable.Select("大会 = '" & row("大会").ToString & "' AND 日付 = #" & row("日付").ToString & "# AND 会場 = '" & row("会場").ToString & "'")
                ' 重複するデータがあるとき
                If rows.Length > 1 Then
                    ' A pair is reported only from its earlier row. Example: if rows 0, 2 and 5
                    ' match, row 0 reports 4行目 and 7行目, row 2 reports 7行目, and row 5 reports
                    ' nothing.
                    For Each rowSub As DataRow In rows
                        ' 自分以外のデータがあるとき
                        If xTable.Rows.IndexOf(row) < ImportTable.Rows.IndexOf(rowSub) Then
                            errTable.Rows.Add(New Object() {CStr(xTable.Rows.IndexOf(row) + 1 + 1) & "行目", CStr(ImportTable.Rows.IndexOf(rowSub) + 1 + 1) & " 行目と重複しています。"})
                        End If
                    Next
                End If
            ElseIf Me.Text.Contains("大会別一覧") Then
                ' 同じ氏名、同じフリガナ、同じ生年月日、同じ性別がないか
                rows = ImportTable.Select("氏名 = '" & row("氏名").ToString & "' AND ﾌﾘｶﾞﾅ = '" & row("ﾌﾘｶﾞﾅ").ToString & "' AND 生年月日 = #" & row("生年月日").ToString & "# AND 性別ID = " & row("性別ID").ToString)
                ' 重複するデータがあるとき
                If rows.Length > 1 Then
                    ' Athletes are matched on 性別ID from stage 3, not on the 性別 text.
                    For Each rowSub As DataRow In rows
                        ' 自分以外のデータがあるとき
                        If xTable.Rows.IndexOf(row) < ImportTable.Rows.IndexOf(rowSub) Then
                            errTable.Rows.Add(New Object() {CStr(xTable.Rows.IndexOf(row) + 1 + 1) & "行目", CStr(ImportTable.Rows.IndexOf(rowSub) + 1 + 1) & " 行目と重複しています。"})
                        End If
                    Next
                End If
            ElseIf Me.Text.Contains("データベース管理") Then
                Dim Name As String = Me.Text.Replace("インポート - データベース管理(", "").Replace(")", "")

                Select Case Name
                    ' These rows have only the name column, so the name alone decides a duplicate.
                    Case "グループ", "レース", "会場", "種目", "距離"
                        '名前が同じデータがないか
                        rows = ImportTable.Select(Name & " = '" & row(Name).ToString & "'")
                        ' 重複するデータがあるとき
                        If rows.Length > 1 Then
                            For Each rowSub As DataRow In rows
                                ' 自分以外のデータがあるとき
                                If xTable.Rows.IndexOf(row) < ImportTable.Rows.IndexOf(rowSub) Then
                                    errTable.Rows.Add(New Object() {CStr(xTable.Rows.IndexOf(row) + 1 + 1) & "行目", CStr(ImportTable.Rows.IndexOf(rowSub) + 1 + 1) & " 行目と重複しています。"})
                                End If
                            Next
                        End If
                    ' A row whose name is repeated is not also checked for a repeated 種目 and 距離
                    ' pair. Only rows with a unique name reach the pair check.
                    Case "競技"
                        '名前が同じデータがないか
                        rows = ImportTable.Select("競技 = '" & row("競技").ToString & "'")
                        If rows.Length > 1 Then
                            For Each rowSub As DataRow In rows
                                ' 自分以外のデータがあるとき
                                If xTable.Rows.IndexOf(row) < ImportTable.Rows.IndexOf(rowSub) Then
                                    errTable.Rows.Add(New Object() {CStr(xTable.Rows.IndexOf(row) + 1 + 1) & "行目", CStr(ImportTable.Rows.IndexOf(rowSub) + 1 + 1) & " 行目と重複しています。"})
                                End If
                            Next
                        Else
                            '距離と種目が同じデータがないか
                            rows = ImportTable.Select("種目 = '" & row("種目").ToString & "' AND 距離 = " & row("距離").ToString)
                            ' The pair check filters 距離 as a bare number, with no quotes.
                            If rows.Length > 1 Then
                                For Each rowSub As DataRow In rows
                                    ' 自分以外のデータがあるとき
                                    If xTable.Rows.IndexOf(row) < ImportTable.Rows.IndexOf(rowSub) Then
                                        errTable.Rows.Add(New Object() {CStr(xTable.Rows.IndexOf(row) + 1 + 1) & "行目", CStr(ImportTable.Rows.IndexOf(rowSub) + 1 + 1) & " 行目と重複しています。"})
                                    End If
                                Next
                            End If
                        End If
                    ' In the データベース管理 view, athletes are matched on the 性別 text, while 大会別一覧 uses
                    ' 性別ID.
                    Case "選手"
                        '名前とフリガナ、生年月日、性別が同じデータがないか
                        rows = ImportTable.Select("氏名 = '" & row("氏名").ToString & "' AND ﾌﾘｶﾞﾅ = '" & row("ﾌﾘｶﾞﾅ").ToString & "' AND 生年月日 = #" & row("生年月日").ToString & "# AND 性別 = '" & row("性別").ToString & "'")
                        ' 重複するデータがあるとき
                        If rows.Length > 1 Then
                            For Each rowSub As DataRow In rows
                                ' 自分以外のデータがあるとき
                                If xTable.Rows.IndexOf(row) < ImportTable.Rows.IndexOf(rowSub) Then
                                    errTable.Rows.Add(New Object() {CStr(xTable.Rows.IndexOf(row) + 1 + 1) & "行目", CStr(ImportTable.Rows.IndexOf(rowSub) + 1 + 1) & " 行目と重複しています。"})
                                End If
                            Next
                        End If
                    ' Meets are matched on the 会場 text here, while the database check below uses
                    ' 会場ID.
                    Case "大会"
                        'すべて同じデータがないか 会場IDを除く
                        rows = ImportTable.Select("大会 = '" & row("大会").ToString & "' AND 日付 = #" & row("日付").ToString & "# AND 会場 = '" & row("会場").ToString & "'")
                        ' 重複するデータがあるとき
                        If rows.Length > 1 Then
                            For Each rowSub As DataRow In rows
                                ' 自分以外のデータがあるとき
                                If xTable.Rows.IndexOf(row) < ImportTable.Rows.IndexOf(rowSub) Then
                                    errTable.Rows.Add(New Object() {CStr(xTable.Rows.IndexOf(row) + 1 + 1) & "行目", CStr(ImportTable.Rows.IndexOf(rowSub) + 1 + 1) & " 行目と重複しています。"})
                                End If
                            Next
                        End If
                End Select
            End If

            ' No errTable check follows this loop. Duplicates inside the file are reported
            ' together with the database duplicates found next.
            Me.Invoke(updatepbInfoDelegate, New Object() {strInfo})
        Next


        ' 4データベース重複チェック
        strInfo = "データベース重複確認中..."
        ' Each branch below updates once per row, matching this maximum.
        Me.Invoke(resetpbInfoDelegate, New Object() {strInfo & " ( 0 / " & xTable.Rows.Count.ToString & " )", xTable.Rows.Count})
        Using cnCheck As New System.Data.OleDb.OleDbConnection(Provider), cmCheck As System.Data.OleDb.OleDbCommand = cnCheck.CreateCommand
            If Me.Text.Contains("選手別一覧") Then
                ' All of 記録DB is loaded once and filtered in memory for each cell, so no database
                ' query is made per record.
                Dim xRecordtable As DataTable = GetTableFromName("記録DB")

                ' A row without 大会ID gets a new meet in stage 5, so it cannot collide with stored
                ' records and is skipped.
                For Each row As DataRow In xTable.Rows
                    ' 大会が未定義のとき
                    If row("大会ID") Is DBNull.Value Then Continue For

                    ' 大会で実施される、同じ選手の記録が既にデータベースに登録されていないか
                    For i As Integer = 3 To xTable.Columns.Count - 4
                        ' 記録がないとき
                        If row(i) Is DBNull.Value Then Continue For

                        ' Stage 1 already confirmed that every event column names a registered
                        ' event, so this ID is not empty here.
                        Dim rowRecord() As DataRow = xRecordtable.Select("選手ID = " & row("選手ID").ToString & " AND 大会ID = " & row("大会ID").ToString & " AND 競技ID = " & GetIDfromName("競技DB", {"競技"}, {xTable.Columns(i).ColumnName}, {GetType(String)}))
                        ' 登録されているデータがあるとき
                        If rowRecord.Length >= 1 Then errTable.Rows.Add(New Object() {CStr(xTable.Rows.IndexOf(row) + 1 + 1) & "行目", xTable.Columns(i).ColumnName & " の記録は既にデータベースに登録されています。"})
                    Next

                    ' Updated per row even when the row was skipped, so the bar still ends at the
                    ' row count.
                    Me.Invoke(updatepbInfoDelegate, New Object() {strInfo})
                Next
            ElseIf Me.Text.Contains("大会別一覧") Then
                ' Rows without 選手ID are new athletes created in stage 5. They have no stored
                ' records to collide with and are skipped.
                Dim xRecordtable As DataTable = GetTableFromName("記録DB")

                For Each row As DataRow In xTable.Rows
                    ' 選手が未定義のとき
                    If row("選手ID") Is DBNull.Value Then Continue For

                    ' 大会で実施される、同じ選手の記録が既にデータベースに登録されていないか
                    For i As Integer = 4 To xTable.Columns.Count - 5
                        ' 記録がないとき
                        If row(i) Is DBNull.Value Then Continue For

                        Dim rowRecord() As DataRow = xRecordtable.Select("大会ID = " & row("大会ID").ToString & " AND 選手ID = " & row("選手ID").ToString & " AND 競技ID = " & GetIDfromName("競技DB", {"競技"}, {xTable.Columns(i).ColumnName}, {GetType(String)}))
                        ' 登録されているデータがあるとき
                        If rowRecord.Length >= 1 Then errTable.Rows.Add(New Object() {CStr(xTable.Rows.IndexOf(row) + 1 + 1) & "行目", xTable.Columns(i).ColumnName & " の記録は既にデータベースに登録されています。"})
                    Next

                    ' Once per row, skipped rows included.
                    Me.Invoke(updatepbInfoDelegate, New Object() {strInfo})
                Next
            ElseIf Me.Text.Contains("データベース管理") Then
                Dim Name As String = Me.Text.Replace("インポート - データベース管理(", "").Replace(")", "")
                Select Case Name
                    ' The master table is named after the table with マスタ added. Example: 会場 is
                    ' checked against 会場マスタ.
                    Case "グループ", "レース", "会場", "種目", "距離"
                        ' 同じ名前のデータがデータベースに登録されていないか
                        Dim xTable2 As DataTable = GetTableFromName(Name & "マスタ")

                        For Each row As DataRow In xTable.Rows
                            ' A match on the name column alone counts as already registered.
                            Dim rowRecord() As DataRow = xTable2.Select(Name & " = '" & row(Name).ToString & "'")

                            ' 登録されているデータがあるとき
                            If rowRecord.Length >= 1 Then errTable.Rows.Add(New Object() {CStr(xTable.Rows.IndexOf(row) + 1 + 1) & "行目", row(Name).ToString & " は既にデータベースに登録されています。"})

                            Me.Invoke(updatepbInfoDelegate, New Object() {strInfo})
                        Next
                    ' 競技 rows are checked against 競技DB, which uses DB rather than マスタ in its table
                    ' name.
                    Case "競技"
                        ' 同じ名前のデータがデータベースに登録されていないか
                        Dim xTable2 As DataTable = GetTableFromName("競技DB")

                        For Each row As DataRow In xTable.Rows
                            ' A name clash is reported first. Only rows with a new name are also
                            ' checked for an existing 種目ID and 距離ID pair.
                            Dim rowRecord() As DataRow = xTable2.Select("競技 = '" & row("競技").ToString & "'")

                            ' 登録されているデータがあるとき
                            If rowRecord.Length >= 1 Then
                                ' This message names the event. The pair message below names its
                                ' 種目 and 距離 instead.
                                errTable.Rows.Add(New Object() {CStr(xTable.Rows.IndexOf(row) + 1 + 1) & "行目", row("競技").ToString & " は既にデータベースに登録されています。"})
                            Else
                                '距離と種目が同じデータがないか
                                rowRecord = xTable2.Select("種目ID = " & row("種目ID").ToString & " AND 距離ID = " & row("距離ID").ToString)

                                ' 種目・距離が登録されているデータがあるとき
                                If rowRecord.Length >= 1 Then errTable.Rows.Add(New Object() {CStr(xTable.Rows.IndexOf(row) + 1 + 1) & "行目", row("種目").ToString & ", " & row("距離").ToString & " の競技は既にデータベースに登録されています。"})
                            End If

                            Me.Invoke(updatepbInfoDelegate, New Object() {strInfo})
                        Next
                    ' An athlete counts as registered when name, reading, birth date and 性別ID all
                    ' match.
                    Case "選手"
                        ' 同じ名前のデータがデータベースに登録されていないか
                        Dim xTable2 As DataTable = GetTableFromName("選手マスタ")

                        For Each row As DataRow In xTable.Rows
                            Dim rowRecord() As DataRow = xTable2.Select("氏名 = '" & row("氏名").ToString & "' AND ﾌﾘｶﾞﾅ = '" & row("ﾌﾘｶﾞﾅ").ToString & "' AND 生年月日 = #" & row("生年月日").ToString & "# AND 性別ID = " & row("性別ID").ToString)

                            ' 登録されているデータがあるとき
                            If rowRecord.Length >= 1 Then errTable.Rows.Add(New Object() {CStr(xTable.Rows.IndexOf(row) + 1 + 1) & "行目", row("氏名").ToString & " は既にデータベースに登録されています。"})

                            Me.Invoke(updatepbInfoDelegate, New Object() {strInfo})
                        Next
                    ' A meet counts as registered only with the same name, date and 会場ID. The same
                    ' name at another venue or on another date passes.
                    Case "大会"
                        ' 同じ名前のデータがデータベースに登録されていないか
                        Dim xTable2 As DataTable = GetTableFromName("大会マスタ")

                        For Each row As DataRow In xTable.Rows
                            '名前と日付が同じデータがないか
                            Dim rowRecord() As DataRow = xTable2.Select("大会 = '" & row("大会").ToString & "' AND 日付 = #" & row("日付").ToString & "# AND 会場ID = " & row("会場ID").ToString)

                            ' 登録されているデータがあるとき
                            If rowRecord.Length >= 1 Then errTable.Rows.Add(New Object() {CStr(xTable.Rows.IndexOf(row) + 1 + 1) & "行目", row("大会").ToString & " は既にデータベースに登録されています。"})

                            Me.Invoke(updatepbInfoDelegate, New Object() {strInfo})
                        Next
                End Select
            End If
        End Using


        ' 4データベース重複チェック終了
        If errTable.Rows.Count <> 0 Then
            ' エラー一覧表示
            Me.Invoke(showdlgImportInfoDelegate, New Object() {errTable})
            ' After this point, nothing stops the inserts of stage 5.
            Me.Invoke(formCloseDelegate, New Object() {Windows.Forms.DialogResult.Cancel})
            Exit Sub
        End If


        ' 5データベースのインポート
        If xDatabaseTable.Contains("選手別一覧") Or xDatabaseTable.Contains("大会別一覧") Then
            ' 選手別一覧または大会別一覧の場合、表示列名を変更
            errTable.Columns(0).ColumnName = "登録データ"
            errTable.Columns(1).ColumnName = "登録内容"
        End If
        strInfo = "インポート中..."
        ' Each branch below updates once per row of xTable.
        Me.Invoke(resetpbInfoDelegate, New Object() {strInfo & " ( 0 / " & xTable.Rows.Count.ToString & " )", xTable.Rows.Count})
        ' One connection serves every insert, so GetIdentity can read the ID of the insert just
        ' made on it.
        Using cnInsert As New System.Data.OleDb.OleDbConnection(Provider), cmInsert As System.Data.OleDb.OleDbCommand = cnInsert.CreateCommand
            ' The connection must be open for ExecuteNonQuery and for GetIdentity. It stays open
            ' until every row is written.
            cnInsert.Open()
            If Me.Text.Contains("選手別一覧") Then
                ' Per row: create the venue if missing, then the meet if missing, then one 記録DB
                ' row per filled event cell.
                For Each row As DataRow In xTable.Rows
                    ' 会場IDの設定 会場IDがないとき
                    If row("会場ID") Is DBNull.Value Then
                        Dim ID As String = Convert.ToString(GetValuefromSQL("SELECT 会場ID FROM 会場マスタ WHERE 会場 = '" & row("会場").ToString.Replace("'", "''") & "'"))
                        If ID = "" Then
                            ' Only the venue name is a parameter. The date is written as a #
                            ' literal from Now, and strUserID is added to the text.
                            cmInsert.CommandText = "INSERT INTO 会場マスタ (会場, 登録日時, 登録者ID) VALUES (?, #" & Now.ToString & "#, " & strUserID & ")"
                            cmInsert.Parameters.AddWithValue("?", row("会場").ToString)
                            cmInsert.ExecuteNonQuery()
                            ' Clearing the parameters keeps this command's value from being taken
                            ' by the next command, whose ? marks are counted afresh.
                            cmInsert.Parameters.Clear()
                            ' Each venue created is listed once, with kind 会場 and its name.
                            errTable.Rows.Add(New Object() {"会場", row("会場").ToString})
                            ' The new ID is read on cnInsert, the connection that ran the insert,
                            ' and before any other insert on it.
                            row("会場ID") = GetIdentity(cnInsert)
                        Else
                            ' A venue created by an earlier row is reused, so it is not inserted
                            ' twice.
                            row("会場ID") = ID
                        End If
                    End If
                    ' 大会IDの設定 大会IDがないとき
                    If row("大会ID") Is DBNull.Value Then
                        ' The meet is inserted without a second lookup. Stage 4 has already
                        ' rejected two rows with the same 大会, 日付 and 会場, so each new meet occurs
                        ' once.
                        cmInsert.CommandText = "INSERT INTO 大会マスタ (大会, 日付, 会場ID, 登録日時, 登録者ID) VALUES (?, ?, " & row("会場ID").ToString & ", #" & Now.ToString & "#, " & strUserID & ")"
                        cmInsert.Parameters.AddWithValue("?", row("大会").ToString)
                        ' The date goes in as a typed Date parameter, in the same order as the ?
                        ' marks: 大会, then 日付.
                        cmInsert.Parameters.Add("?", System.Data.OleDb.OleDbType.Date).Value = CDate(row("日付"))
                        cmInsert.ExecuteNonQuery()
                        cmInsert.Parameters.Clear()
                        ' The listed content is 大会, 日付 and 会場 joined with commas.
                        errTable.Rows.Add(New Object() {"大会", row("大会").ToString & ", " & row("日付").ToString & ", " & row("会場").ToString})
                        row("大会ID") = GetIdentity(cnInsert)

                        ' 開催競技DB
                        For Each intEventID As Integer In Settings.Instance.RaceView
                            ' 開催競技DBにデータを追加
                            cmInsert.CommandText = "INSERT INTO 開催競技DB (大会ID, 競技ID, 登録日時, 登録者ID) VALUES (" & row("大会ID").ToString & ", " & intEventID.ToString & ", #" & Now.ToString("yyyy/MM/dd HH:mm:ss") & "#, " & strUserID & ")"
                            ' Each event ID in Settings.Instance.RaceView gets a 開催競技DB row for
                            ' the new meet. These commands carry no parameters because the list
                            ' was cleared above.
                            cmInsert.ExecuteNonQuery()
                        Next
                    End If

                    ' 記録DB
                    For i As Integer = 3 To xTable.Columns.Count - 4
                        ' 記録がないとき
                        If row(i) Is DBNull.Value Then Continue For

                        ' The event ID comes from the column header. Stage 1 made sure it exists
                        ' in 競技DB.
                        Dim strEventID As String = GetIDfromName("競技DB", {"競技"}, {xTable.Columns(i).ColumnName}, {GetType(String)})
                        cmInsert.CommandText = "INSERT INTO 記録DB (大会ID, 選手ID, 競技ID, 記録, 登録日時, 登録者ID) VALUES (?, ?, ?, ?, #" & Now.ToString & "#, " & strUserID & ")"
                        ' The record text is normalised as a record (True) before storing, as in
                        ' stage 2.
                        Dim strRecord As String = CStr(GetDatabaseValue(row(i), "記録", True))
                        ' The four values go in the order of the ? marks: 大会ID, 選手ID, 競技ID, 記録.
                        cmInsert.Parameters.AddWithValue("?", row("大会ID"))
                        cmInsert.Parameters.AddWithValue("?", row("選手ID"))
                        cmInsert.Parameters.AddWithValue("?", strEventID)
                        cmInsert.Parameters.AddWithValue("?", strRecord)
                        cmInsert.ExecuteNonQuery()
                        ' Cleared after each cell, so each record insert starts with exactly four
                        ' parameters.
                        cmInsert.Parameters.Clear()
                    Next

                    ' One update per file row, however many records the row added.
                    Me.Invoke(updatepbInfoDelegate, New Object() {strInfo})
                Next
            ElseIf Me.Text.Contains("大会別一覧") Then
                ' Per row: create the athlete if missing, then one 記録DB row per filled event cell
                ' for the meet intID.
                For Each row As DataRow In xTable.Rows
                    ' 選手IDがないとき
                    If row("選手ID") Is DBNull.Value Then
                        ' 選手を登録
                        cmInsert.CommandText = "INSERT INTO 選手マスタ (氏名, ﾌﾘｶﾞﾅ, 生年月日, 性別ID, グループID, 登録日時, 登録者ID) VALUES (?, ?, ?, "
                        ' 性別ID and グループID come from stage 3 and go into the text as numbers. Only
                        ' 氏名, ﾌﾘｶﾞﾅ and 生年月日 are parameters.
                        cmInsert.CommandText = cmInsert.CommandText & _
                        row("性別ID").ToString & ", " & row("グループID").ToString & ", #" & Now.ToString & "#, " & strUserID & ")"
                        ' The parameters follow the order of the ? marks: 氏名, ﾌﾘｶﾞﾅ, then 生年月日 as
                        ' a typed Date.
                        cmInsert.Parameters.AddWithValue("?", row("氏名").ToString)
                        cmInsert.Parameters.AddWithValue("?", row("ﾌﾘｶﾞﾅ").ToString)
                        cmInsert.Parameters.Add("?", System.Data.OleDb.OleDbType.Date).Value = CDate(row("生年月日"))
                        cmInsert.ExecuteNonQuery()
                        cmInsert.Parameters.Clear()
                        ' Each athlete created is listed with 氏名, ﾌﾘｶﾞﾅ, 生年月日 and 性別.
                        errTable.Rows.Add(New Object() {"選手", row("氏名").ToString & ", " & row("ﾌﾘｶﾞﾅ").ToString & ", " & row("生年月日").ToString & ", " & row("性別").ToString})
                        ' The new ID is stored in the row, so the record inserts below and the
                        ' 表示競技DB rows use it.
                        row("選手ID") = GetIdentity(cnInsert)

                        ' 表示競技DB
                        For Each intEventID As Integer In Settings.Instance.IndivisualView
                            ' 表示競技DBにデータを追加
                            cmInsert.CommandText = "INSERT INTO 表示競技DB (選手ID, 競技ID, 登録日時, 登録者ID) VALUES (" & row("選手ID").ToString & ", " & intEventID.ToString & ", #" & Now.ToString("yyyy/MM/dd HH:mm:ss") & "#, " & strUserID & ")"
                            ' Each event ID in Settings.Instance.IndivisualView gets a 表示競技DB row
                            ' for the new athlete.
                            cmInsert.ExecuteNonQuery()
                        Next
                    End If

                    ' 記録DB
                    For i As Integer = 4 To xTable.Columns.Count - 5
                        ' 記録がないとき
                        If row(i) Is DBNull.Value Then Continue For

                        ' Looked up per cell by header. Stage 1 checked that every event column is
                        ' registered and held at this meet.
                        Dim strEventID As String = GetIDfromName("競技DB", {"競技"}, {xTable.Columns(i).ColumnName}, {GetType(String)})
                        cmInsert.CommandText = "INSERT INTO 記録DB (大会ID, 選手ID, 競技ID, 記録, 登録日時, 登録者ID) VALUES (?, ?, ?, ?, #" & Now.ToString & "#, " & strUserID & ")"
                        ' The record is normalised the same way as in the 選手別一覧 branch before it
                        ' is stored.
                        Dim strRecord As String = CStr(GetDatabaseValue(row(i), "記録", True))
                        cmInsert.Parameters.AddWithValue("?", row("大会ID"))
                        cmInsert.Parameters.AddWithValue("?", row("選手ID"))
                        cmInsert.Parameters.AddWithValue("?", strEventID)
                        cmInsert.Parameters.AddWithValue("?", strRecord)
                        cmInsert.ExecuteNonQuery()
                        cmInsert.Parameters.Clear()
                    Next

                    ' One update per file row.
                    Me.Invoke(updatepbInfoDelegate, New Object() {strInfo})
                Next
            ElseIf Me.Text.Contains("データベース管理") Then
                Dim Name As String = Me.Text.Replace("インポート - データベース管理(", "").Replace(")", "")
                Select Case Name
                    ' Example: for 会場 the command is INSERT INTO 会場マスタ (会場, ...), with the name as
                    ' the only parameter.
                    Case "グループ", "レース", "会場", "種目", "距離"
                        For Each row As DataRow In xTable.Rows
                            ' データ挿入
                            cmInsert.CommandText = "INSERT INTO " & Name & "マスタ (" & Name & ", 登録日時, 登録者ID) VALUES (?, #" & Now.ToString & "#, " & strUserID & ")"
                            cmInsert.Parameters.AddWithValue("?", row(Name).ToString)
                            cmInsert.ExecuteNonQuery()
                            cmInsert.Parameters.Clear()

                            ' One update per inserted row.
                            Me.Invoke(updatepbInfoDelegate, New Object() {strInfo})
                        Next
                    ' 種目ID and 距離ID come from stage 3 and go into the text as numbers. Only the
                    ' name is a parameter.
                    Case "競技"
                        For Each row As DataRow In xTable.Rows
                            ' データ挿入
                            cmInsert.CommandText = "INSERT INTO 競技DB (競技, 種目ID, 距離ID, 登録日時, 登録者ID) VALUES (?, " & row("種目ID").ToString & ", " & row("距離ID").ToString & ", #" & Now.ToString & "#, " & strUserID & ")"
                            cmInsert.Parameters.AddWithValue("?", row("競技").ToString)
                            cmInsert.ExecuteNonQuery()
                            cmInsert.Parameters.Clear()

                            Me.Invoke(updatepbInfoDelegate, New Object() {strInfo})
                        Next
                    ' Each new athlete is inserted, and its identity is then used for its 表示競技DB
                    ' rows.
                    Case "選手"
                        For Each row As DataRow In xTable.Rows
                            ' データ挿入
                            cmInsert.CommandText = "INSERT INTO 選手マスタ (氏名, ﾌﾘｶﾞﾅ, 生年月日, 性別ID, グループID, 登録日時, 登録者ID) VALUES (?, ?, ?, "
                            cmInsert.CommandText = cmInsert.CommandText & row("性別ID").ToString & ", " & row("グループID").ToString & ", #" & Now.ToString & "#, " & strUserID & ")"
                            cmInsert.Parameters.AddWithValue("?", row("氏名").ToString)
                            cmInsert.Parameters.AddWithValue("?", row("ﾌﾘｶﾞﾅ").ToString)
                            cmInsert.Parameters.Add("?", System.Data.OleDb.OleDbType.Date).Value = CDate(row("生年月日"))
                            cmInsert.ExecuteNonQuery()
                            cmInsert.Parameters.Clear()

                            ' 最新の選手IDを取得・表示競技DB
                            Dim ID As String = Convert.ToString(GetIdentity(cnInsert))
                            ' These inserts come after GetIdentity, so the ID read above is the
                            ' athlete's own.
                            For Each intEventID As Integer In Settings.Instance.IndivisualView
                                ' 表示競技DBにデータを追加
                                cmInsert.CommandText = "INSERT INTO 表示競技DB (選手ID, 競技ID, 登録日時, 登録者ID) VALUES (" & ID & ", " & intEventID.ToString & ", #" & Now.ToString("yyyy/MM/dd HH:mm:ss") & "#, " & strUserID & ")"
                                cmInsert.ExecuteNonQuery()
                            Next

                            Me.Invoke(updatepbInfoDelegate, New Object() {strInfo})
                        Next
                    ' Each new meet is inserted, and its identity is then used for its 開催競技DB
                    ' rows.
                    Case "大会"
                        For Each row As DataRow In xTable.Rows
                            ' データ挿入
                            cmInsert.CommandText = "INSERT INTO 大会マスタ (大会, 日付, 会場ID, 登録日時, 登録者ID) VALUES (?, ?, "
                            cmInsert.CommandText = cmInsert.CommandText & row("会場ID").ToString & ", #" & Now.ToString & "#, " & strUserID & ")"
                            cmInsert.Parameters.AddWithValue("?", row("大会").ToString)
                            cmInsert.Parameters.Add("?", System.Data.OleDb.OleDbType.Date).Value = CDate(row("日付"))
                            cmInsert.ExecuteNonQuery()
                            cmInsert.Parameters.Clear()

                            ' 最新の大会IDを取得・開催競技DB
                            Dim ID As String = Convert.ToString(GetIdentity(cnInsert))
                            ' Every meet imported here gets a 開催競技DB row for each event ID in
                            ' Settings.Instance.RaceView.
                            For Each intEventID As Integer In Settings.Instance.RaceView
                                ' 開催競技DBにデータを追加
                                cmInsert.CommandText = "INSERT INTO 開催競技DB (大会ID, 競技ID, 登録日時, 登録者ID) VALUES (" & ID & ", " & intEventID.ToString & ", #" & Now.ToString("yyyy/MM/dd HH:mm:ss") & "#, " & strUserID & ")"
                                cmInsert.ExecuteNonQuery()
                            Next

                            Me.Invoke(updatepbInfoDelegate, New Object() {strInfo})
                        Next
                    ' Any other table name gets no insert.
                    Case Else
                End Select
            End If
            ' Closed explicitly after the last insert. The Using block also disposes it.
            cnInsert.Close()
        End Using

        ' インポート終了
        ' エラーを表示
        If errTable.Rows.Count <> 0 Then
            ' The list holds only master rows created in this import. It is shown only when there
            ' are any.
            Me.Invoke(showdlgImportInfoDelegate, New Object() {errTable})
        End If
        ' The count is every row in the file, not only the newly registered master data.
        MessageBox.Show(xTable.Rows.Count.ToString & " 件の" & Me.Text.Replace("インポート - ", "") & "をインポートしました。", "インポート完了")
        ' The dialog closes with OK only here, after every insert has run.
        Me.Invoke(formCloseDelegate, New Object() {Windows.Forms.DialogResult.OK})
    End Sub
    ''' <summary>
    ''' OleDb parameters are positional, so values must be passed in the order of the ? marks. Dates
    ''' are added as OleDbType.Date and everything else through AddWithValue. When no row matches,
    ''' ExecuteScalar returns Nothing, and callers compare that with "".
    ''' </summary>
    Private Function GetValueFromParameters(ByVal strSQL As String, ByVal ParamArray values() As Object) As Object
        ' パラメータを指定してSQLの結果を取得
        Using cn As New System.Data.OleDb.OleDbConnection(Provider), cm As System.Data.OleDb.OleDbCommand = cn.CreateCommand
            ' The SQL uses ? marks, and values fill them strictly in the order given.
            cm.CommandText = strSQL
            ' Example: the 大会 lookup passes name, date and 会場ID for its three ? marks, in that
            ' order.
            For Each value As Object In values
                ' A Date is added as OleDbType.Date explicitly instead of leaving the type to
                ' AddWithValue.
                If TypeOf value Is Date Then
                    cm.Parameters.Add("?", System.Data.OleDb.OleDbType.Date).Value = value
                Else
                    cm.Parameters.AddWithValue("?", value)
                End If
            Next
            ' Each call opens its own connection, so it never shares the insert connection of
            ' stage 5.
            cn.Open()
            ' Only the first column of the first row is returned. Return inside Using still
            ' disposes the command and connection.
            Return cm.ExecuteScalar()
        End Using
    End Function
    ''' <summary>
    ''' Refresh repaints the label immediately, because the worker thread updates it through Invoke
    ''' while the UI is busy.
    ''' </summary>
    Private Sub ResetpbInfo(ByVal strInfo As String, ByVal Count As Integer)
        ' ProgressBarの最大値と最小値を更新
        lblInfo.Text = strInfo
        ' Refresh repaints the label at once, without waiting for the message loop.
        lblInfo.Refresh()
        pbInfo.Minimum = 0
        pbInfo.Maximum = Count
        ' Value restarts at 0, so exactly Count updates fill the bar. Count 0 gives an empty bar.
        pbInfo.Value = 0
    End Sub
    ''' <summary>
    ''' Value += 1 throws once it passes Maximum, so after each ResetpbInfo there must be no more
    ''' updates than the Count passed in.
    ''' </summary>
    Private Sub UpdatepbInfo(ByVal strInfo As String)

        ' ProgressBarの現在値を更新
        pbInfo.Value += 1
        ' Example: the third update with the text 変換中... and maximum 80 shows 変換中... ( 3 / 80 ).
        lblInfo.Text = strInfo & " ( " & pbInfo.Value.ToString & " / " & pbInfo.Maximum.ToString & " )"
        lblInfo.Refresh()
    End Sub
    ''' <summary>
    ''' Import and Cancel are always switched together.
    ''' </summary>
    Private Sub SetButtonEnabled(ByVal boolFlag As Boolean)
        btnImport.Enabled = boolFlag
        btnCancel.Enabled = boolFlag
    End Sub
#End Region
    ''' <summary>
    ''' Each delegate matches one UI method's parameters, so a worker can pass it to Invoke with its
    ''' arguments in an Object array. Example: ResetpbInfoDelegate takes {text, count}.
    ''' </summary>
    Public Delegate Sub SetdgvImportDelegate()
    Public Delegate Sub FormCloseDelegate(ByVal DialogResult As DialogResult)
    Public Delegate Sub ResetpbInfoDelegate(ByVal strInfo As String, ByVal Count As Integer)
    Public Delegate Sub UpdatepbInfoDelegate(ByVal strInfo As String)
    Public Delegate Sub SetButtonEnabledDelegate(ByVal boolFlag As Boolean)
    Public Delegate Sub ShowdlgOpenFileDelegate()
    Public Delegate Sub ShowdlgImportInfoDelegate(ByVal Table As DataTable)
End Class
