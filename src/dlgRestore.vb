Imports System.Data.OleDb
Imports System.Threading

Public Class dlgRestore

#Region "変数宣言"
    ''' <summary>
    ''' Path of the source database file passed to the constructor; RestoreProcess uses it to build
    ''' the connection string for every read.
    ''' </summary>
    Private strFilePath As String
    ''' <summary>
    ''' Set to True only by CloseDialog; until then FormClosing refuses a user close, so the dialog
    ''' cannot be dismissed while the worker thread is still writing.
    ''' </summary>
    Private EndFlag As Boolean = False
    ''' <summary>
    ''' Worker thread that runs RestoreProcess. The form only starts it and never joins or stops it.
    ''' </summary>
    Private restoreThread As Thread
#End Region

#Region "フォームイベント"
    ''' <summary>
    ''' Receives the file chosen for restore and stores it for RestoreProcess. No database access
    ''' happens here; the work begins only once the form is shown.
    ''' </summary>
    Public Sub New(ByVal FilePath As String)

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        strFilePath = FilePath
        Me.Text = "リストア（Ver.1.00データ）"
    End Sub

    ''' <summary>
    ''' Starts the restore from Shown rather than Load, so the dialog is already on screen when
    ''' progress updates arrive through Invoke.
    ''' </summary>
    Private Sub dlgRestore_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        restoreThread = New Thread(New ThreadStart(AddressOf RestoreProcess))
        ' As a background thread it does not keep the process alive if the application exits while
        ' a restore is still running.
        restoreThread.IsBackground = True
        restoreThread.Start()
    End Sub

    Private Sub dlgRestore_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Cancels closes with reason UserClosing while EndFlag is False. CloseDialog sets EndFlag
        ' before it calls Close, so its own close passes this check.
        If e.CloseReason = CloseReason.UserClosing And Not EndFlag Then
            e.Cancel = True
        End If
    End Sub

    Private Sub dlgRestore_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        Me.Dispose()
    End Sub
#End Region

#Region "処理"
    ''' <summary>
    ''' Copies the old-format data into the current tables in a fixed order. For each section it
    ''' reads the source rows through strProvider into dt, resets the progress display, then opens
    ''' the destination through Provider and inserts each row that the existence check does not
    ''' find. Later sections look up IDs that earlier sections created, so the order matters: for
    ''' example 競技DB needs 種目マスタ and 距離マスタ, and 記録DB needs 大会, 選手 and 競技. Every UI change goes
    ''' through Me.Invoke because this runs on restoreThread.
    ''' </summary>
    Private Sub RestoreProcess()
        ' These delegates let the worker thread run ResetInfo, UpdateInfo and CloseDialog on the
        ' UI thread through Me.Invoke. Their signatures match the Delegate declarations at the end
        ' of the class.
        Dim ResetInfoDelegate As New ResetInfoDelegate(AddressOf ResetInfo)
        Dim UpdateInfoDelegate As New UpdateInfoDelegate(AddressOf UpdateInfo)
        Dim CloseDialogDelegate As New CloseDialogDelegate(AddressOf CloseDialog)
        ' strProvider opens the selected source file with the Jet 4.0 OLE DB provider. All writes
        ' use the separate Provider connection string instead, so reads and writes go to different
        ' databases.
        Dim strProvider As String = _
            "Provider=Microsoft.Jet.OLEDB.4.0;Jet OLEDB:database Password=DB_PASSWORD_PLACEHOLDER;Data Source=" & _
            strFilePath

        ' This probe checks that the file opens and contains a DataTable table. If the open or the
        ' query fails for any reason, the file is reported as not being Ver.1.00 data and the
        ' dialog closes with Cancel before anything is written.
        Try
            'データベースオープンＴＥＳＴ
            Using cnTest As OleDbConnection = New OleDbConnection(strProvider)
                Using cmdTest As OleDbCommand = cnTest.CreateCommand
                    cnTest.Open()
                    cmdTest.CommandText = "SELECT * FROM DataTable"
                    cmdTest.ExecuteNonQuery()
                    cnTest.Close()
                End Using
            End Using
        Catch ex As Exception
            MessageBox.Show( _
                "選択されたファイルはVer.1.00のデータとして認識されませんでした。", "エラー", _
                MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' Passing False makes CloseDialog set DialogResult.Cancel. Exit Sub keeps the import
            ' below from running.
            Me.Invoke(CloseDialogDelegate, New Object() {False})
            Exit Sub
        End Try

        ' dt is refilled by each section with that section's source rows. Each section's loop
        ' reads only the contents loaded just before it.
        Dim dt As DataTable

        ' Any exception from here to the end of the ラップタイム section jumps to the single Catch,
        ' shows its message and closes with Cancel. Rows already inserted stay in the destination.
        ' A rerun skips them because every section checks for an existing row first.
        Try
            '===レースマスタ更新===
            'レース取得
            Using cn As OleDbConnection = New OleDbConnection(strProvider)
                Using cmd As OleDbCommand = cn.CreateCommand
                    Using da As OleDbDataAdapter = New OleDbDataAdapter(cmd)
                        dt = New DataTable
                        ' Only rows with View = 1 are taken from the source; the same filter is
                        ' applied in every section. The DetailName values become the レースマスタ
                        ' entries that the ラップタイム section later looks up by name.
                        cmd.CommandText = "SELECT * FROM DetailNameTable WHERE [View] = 1 ORDER BY DetailNameID"
                        da.Fill(dt)
                    End Using
                End Using
            End Using
            ' The count shown and the progress maximum are both dt.Rows.Count. With 5 rows the
            ' label reads "( 0 / 5 )" and the bar runs from 0 to 5.
            Me.Invoke(ResetInfoDelegate, New Object() {"レースの更新中... ( 0 / " & dt.Rows.Count.ToString & " )", dt.Rows.Count})
            'レース登録
            Using cn As OleDbConnection = New OleDbConnection(Provider)
                Using cmd As OleDbCommand = cn.CreateCommand
                    cn.Open()
                    ' Rows are matched by name alone. A name already in レースマスタ, or repeated within
                    ' the source, is inserted only once.
                    For Each dr As DataRow In dt.Rows
                        cmd.CommandText = "SELECT レースID FROM レースマスタ WHERE レース = ?"
                        cmd.Parameters.Clear()
                        cmd.Parameters.AddWithValue("@レース", dr("DetailName").ToString)
                        ' UpdateInfo runs before the existence check, so the counter advances for
                        ' every source row, including those that are skipped. The current bar
                        ' value is passed so UpdateInfo can find the "( n" text to replace.
                        Me.Invoke(UpdateInfoDelegate, New Object() {pbInfo.Value})
                        ' Convert.ToString turns both Nothing and DBNull into "", so "" here means
                        ' no matching row exists and the insert below runs.
                        If Convert.ToString(cmd.ExecuteScalar) = "" Then
                            cmd.CommandText = "INSERT INTO レースマスタ (レース, 登録日時, 登録者ID) VALUES (" & _
                                "?, " & _
                                "#" & Now.ToString & "#, " & _
                                strUserID & ")"
                            ' The SELECT's parameter is cleared and added again because the
                            ' INSERT's single ? placeholder reuses the same command object.
                            cmd.Parameters.Clear()
                            cmd.Parameters.AddWithValue("@レース", dr("DetailName").ToString)
                            cmd.ExecuteNonQuery()
                        End If
                    Next
                    cn.Close()
                End Using
            End Using

            '===距離マスタ更新===
            '距離取得
            Using cn As OleDbConnection = New OleDbConnection(strProvider)
                Using cmd As OleDbCommand = cn.CreateCommand
                    Using da As OleDbDataAdapter = New OleDbDataAdapter(cmd)
                        dt = New DataTable
                        cmd.CommandText = "SELECT * FROM EventCategoryTable WHERE [View] = 1 ORDER BY EventCategoryID"
                        da.Fill(dt)
                    End Using
                End Using
            End Using
            ' 距離 is handled like レース, except that the value is written straight into the SQL as a
            ' number and no parameter is used.
            Me.Invoke(ResetInfoDelegate, New Object() {"距離の更新中... ( 0 / " & dt.Rows.Count.ToString & " )", dt.Rows.Count})
            '距離登録
            Using cn As OleDbConnection = New OleDbConnection(Provider)
                Using cmd As OleDbCommand = cn.CreateCommand
                    cn.Open()
                    For Each dr As DataRow In dt.Rows
                        ' No parameter is added here, and none remains from the previous section
                        ' because a new command object is created for each section.
                        cmd.CommandText = "SELECT 距離ID FROM 距離マスタ WHERE 距離 = " & dr("EventCategory").ToString
                        Me.Invoke(UpdateInfoDelegate, New Object() {pbInfo.Value})
                        If Convert.ToString(cmd.ExecuteScalar) = "" Then
                            cmd.CommandText = "INSERT INTO 距離マスタ (距離, 登録日時, 登録者ID) VALUES (" & _
                                dr("EventCategory").ToString & ", " & _
                                "#" & Now.ToString & "#, " & _
                                strUserID & ")"
                            cmd.ExecuteNonQuery()
                        End If
                    Next
                    cn.Close()
                End Using
            End Using

            '===種目マスタ更新===
            '種目取得
            Using cn As OleDbConnection = New OleDbConnection(strProvider)
                Using cmd As OleDbCommand = cn.CreateCommand
                    Using da As OleDbDataAdapter = New OleDbDataAdapter(cmd)
                        dt = New DataTable
                        ' Only names with EventTypeID = 1 are imported. The 競技 query and the
                        ' record section apply the same filter, so events of other types never
                        ' reach the destination.
                        cmd.CommandText = "SELECT * FROM EventNameTable WHERE [View] = 1 AND EventTypeID = 1 ORDER BY EventNameID"
                        da.Fill(dt)
                    End Using
                End Using
            End Using
            Me.Invoke(ResetInfoDelegate, New Object() {"種目の更新中... ( 0 / " & dt.Rows.Count.ToString & " )", dt.Rows.Count})
            '種目登録
            Using cn As OleDbConnection = New OleDbConnection(Provider)
                Using cmd As OleDbCommand = cn.CreateCommand
                    cn.Open()
                    For Each dr As DataRow In dt.Rows
                        cmd.CommandText = "SELECT 種目ID FROM 種目マスタ WHERE 種目 = ?"
                        cmd.Parameters.Clear()
                        cmd.Parameters.AddWithValue("@種目", dr("EventName").ToString)
                        Me.Invoke(UpdateInfoDelegate, New Object() {pbInfo.Value})
                        If Convert.ToString(cmd.ExecuteScalar) = "" Then
                            cmd.CommandText = "INSERT INTO 種目マスタ (種目, 登録日時, 登録者ID) VALUES (" & _
                                "?, " & _
                                "#" & Now.ToString & "#, " & _
                                strUserID & ")"
                            cmd.Parameters.Clear()
                            cmd.Parameters.AddWithValue("@種目", dr("EventName").ToString)
                            cmd.ExecuteNonQuery()
                        End If
                    Next
                    cn.Close()
                End Using
            End Using

            '===競技DB更新===
            '競技取得
            Using cn As OleDbConnection = New OleDbConnection(strProvider)
                Using cmd As OleDbCommand = cn.CreateCommand
                    Using da As OleDbDataAdapter = New OleDbDataAdapter(cmd)
                        dt = New DataTable
                        ' Each source event is joined to its name and distance so that the event
                        ' can be identified in the destination by the 種目 and 距離 pair.
                        cmd.CommandText = "SELECT EventTable.Event, EventNameTable.EventName, EventCategoryTable.EventCategory"
                        cmd.CommandText &= " FROM ((EventTable LEFT JOIN EventNameTable ON EventTable.EventNameID=EventNameTable.EventNameID) LEFT JOIN EventCategoryTable ON EventTable.EventCategoryID=EventCategoryTable.EventCategoryID)"
                        cmd.CommandText &= " WHERE EventTable.[View] = 1 AND EventNameTable.EventTypeID = 1 ORDER BY EventTable.EventID"
                        da.Fill(dt)
                    End Using
                End Using
            End Using
            Me.Invoke(ResetInfoDelegate, New Object() {"競技の更新中... ( 0 / " & dt.Rows.Count.ToString & " )", dt.Rows.Count})
            '競技登録
            Using cn As OleDbConnection = New OleDbConnection(Provider)
                Using cmd As OleDbCommand = cn.CreateCommand
                    cn.Open()
                    For Each dr As DataRow In dt.Rows
                        ' An event counts as existing when 競技情報 has the same 種目 and 距離. The
                        ' event's own label is not compared.
                        cmd.CommandText = "SELECT 競技ID FROM 競技情報 WHERE 種目 = ? AND 距離 = " & dr("EventCategory").ToString
                        cmd.Parameters.Clear()
                        cmd.Parameters.AddWithValue("@種目", dr("EventName").ToString)
                        Me.Invoke(UpdateInfoDelegate, New Object() {pbInfo.Value})
                        If Convert.ToString(cmd.ExecuteScalar) = "" Then
                            cmd.CommandText = "SELECT 種目ID FROM 種目マスタ WHERE 種目 = ?"
                            cmd.Parameters.Clear()
                            cmd.Parameters.AddWithValue("@種目", dr("EventName").ToString)
                            ' Both IDs come from the master tables filled by the two previous
                            ' sections. That is why 種目 and 距離 must be imported before 競技.
                            Dim strEventNameID As String = Convert.ToString(cmd.ExecuteScalar)
                            cmd.CommandText = "SELECT 距離ID FROM 距離マスタ WHERE 距離 = " & dr("EventCategory").ToString
                            cmd.Parameters.Clear()
                            ' Parameters.Clear is still needed here because the 距離 query has no
                            ' placeholders, and the leftover 種目 value would otherwise be sent with
                            ' it.
                            Dim strEventCategoryID As String = Convert.ToString(cmd.ExecuteScalar)
                            '競技DB登録
                            cmd.CommandText = "INSERT INTO 競技DB (競技, 種目ID, 距離ID, ラップ表示ID, 登録日時, 登録者ID) VALUES (?, " & _
                                strEventNameID & ", " & _
                                strEventCategoryID & ", " & _
                                "1, " & _
                                "#" & Now.ToString & "#, " & _
                                strUserID & ")"
                            ' Every inserted 競技 is given the fixed ラップ表示ID 1. Only the 競技 label is
                            ' parameterised; the two IDs are written into the SQL text as numbers.
                            cmd.Parameters.Clear()
                            cmd.Parameters.AddWithValue("@競技", dr("Event").ToString)
                            cmd.ExecuteNonQuery()
                        End If
                    Next
                    cn.Close()
                End Using
            End Using

            '===会場マスタ更新===
            '会場取得
            Using cn As OleDbConnection = New OleDbConnection(strProvider)
                Using cmd As OleDbCommand = cn.CreateCommand
                    Using da As OleDbDataAdapter = New OleDbDataAdapter(cmd)
                        dt = New DataTable
                        ' 会場 follows the same pattern as レース: the name is matched by parameter and
                        ' inserted once.
                        cmd.CommandText = "SELECT * FROM PlaceTable WHERE [View] = 1 ORDER BY PlaceID"
                        da.Fill(dt)
                    End Using
                End Using
            End Using
            Me.Invoke(ResetInfoDelegate, New Object() {"会場の更新中... ( 0 / " & dt.Rows.Count.ToString & " )", dt.Rows.Count})
            '会場登録
            Using cn As OleDbConnection = New OleDbConnection(Provider)
                Using cmd As OleDbCommand = cn.CreateCommand
                    cn.Open()
                    For Each dr As DataRow In dt.Rows
                        cmd.CommandText = "SELECT 会場ID FROM 会場マスタ WHERE 会場 = ?"
                        cmd.Parameters.Clear()
                        cmd.Parameters.AddWithValue("@会場", dr("Place").ToString)
                        Me.Invoke(UpdateInfoDelegate, New Object() {pbInfo.Value})
                        If Convert.ToString(cmd.ExecuteScalar) = "" Then
                            cmd.CommandText = "INSERT INTO 会場マスタ (会場, 登録日時, 登録者ID) VALUES (" & _
                                "?, " & _
                                "#" & Now.ToString & "#, " & _
                                strUserID & ")"
                            cmd.Parameters.Clear()
                            cmd.Parameters.AddWithValue("@会場", dr("Place").ToString)
                            cmd.ExecuteNonQuery()
                        End If
                    Next
                    cn.Close()
                End Using
            End Using

            '===大会マスタ、開催競技DB更新===
            Dim dtEventTable As DataTable
            '大会取得
            Using cn As OleDbConnection = New OleDbConnection(strProvider)
                Using cmd As OleDbCommand = cn.CreateCommand
                    Using da As OleDbDataAdapter = New OleDbDataAdapter(cmd)
                        dt = New DataTable
                        ' Each race comes with its place name, because a 大会 is matched in the
                        ' destination by name, date and venue rather than by its source RaceID.
                        cmd.CommandText = "SELECT RaceTable.Race, RaceTable.Date, PlaceTable.Place, RaceTable.Event FROM RaceTable LEFT JOIN PlaceTable ON RaceTable.PlaceID=PlaceTable.PlaceID WHERE RaceTable.[View] = 1 ORDER BY RaceID"
                        da.Fill(dt)
                        ' dtEventTable holds the full source EventTable, including rows with View
                        ' other than 1. It is used to turn the two-character codes in
                        ' RaceTable.Event into event labels.
                        dtEventTable = New DataTable
                        cmd.CommandText = "SELECT * FROM EventTable ORDER BY EventID"
                        da.Fill(dtEventTable)
                    End Using
                End Using
            End Using
            Me.Invoke(ResetInfoDelegate, New Object() {"大会の更新中... ( 0 / " & dt.Rows.Count.ToString & " )", dt.Rows.Count})
            '大会登録
            Using cn As OleDbConnection = New OleDbConnection(Provider)
                Using cmd As OleDbCommand = cn.CreateCommand
                    cn.Open()
                    For Each dr As DataRow In dt.Rows
                        ' The date goes into the SQL text inside # delimiters. The name and venue
                        ' are the two ? parameters, added in placeholder order.
                        cmd.CommandText = "SELECT 大会ID FROM 大会情報 WHERE 大会 = ? AND 日付 = #" & dr("Date").ToString & "# AND 会場 = ?"
                        cmd.Parameters.Clear()
                        cmd.Parameters.AddWithValue("@大会", dr("Race").ToString)
                        cmd.Parameters.AddWithValue("@会場", dr("Place").ToString)
                        Me.Invoke(UpdateInfoDelegate, New Object() {pbInfo.Value})
                        If Convert.ToString(cmd.ExecuteScalar) = "" Then
                            ' strRaceID first holds the 会場ID found just below. After the insert it
                            ' is overwritten with the new 大会 ID, which the 開催競技DB rows need.
                            Dim strRaceID As String

                            cmd.CommandText = "SELECT 会場ID FROM 会場マスタ WHERE 会場 = ?"
                            cmd.Parameters.Clear()
                            cmd.Parameters.AddWithValue("@会場", dr("Place").ToString)
                            strRaceID = Convert.ToString(cmd.ExecuteScalar)
                            '大会DB登録
                            cmd.CommandText = "INSERT INTO 大会マスタ (大会, 日付, 会場ID, 登録日時, 登録者ID) VALUES (?, #" & _
                                dr("Date").ToString & "# , " & _
                                strRaceID & ", #" & _
                                Now.ToString & "#, " & _
                                strUserID & ")"
                            cmd.Parameters.Clear()
                            cmd.Parameters.AddWithValue("@大会", dr("Race").ToString)
                            cmd.ExecuteNonQuery()
                            ' The new 大会 ID comes from GetIdentity on the same connection, read
                            ' straight after the 大会マスタ insert and before any 開催競技DB insert runs on
                            ' it.
                            strRaceID = Convert.ToString(GetIdentity(cn))
                            '開催競技DB登録
                            For i As Integer = 0 To dr("Event").ToString.Length - 1 Step 2
                                Dim strEventName As String
                                Dim strEventID As String
                                ' Convert.ToInt16 removes leading zeros, so "07" gives the numeric
                                ' filter "EventID = 7". A pair that is not a number throws.
                                Dim drEvents() As DataRow = dtEventTable.Select("EventID = " & Convert.ToInt16(dr("Event").ToString.Substring(i, 2)).ToString)
                                ' Codes that have no source event, or whose label has no 競技 in the
                                ' destination, are skipped silently. They do not stop the race
                                ' from being imported.
                                If drEvents.Length = 0 Then Continue For
                                strEventName = drEvents(0)("Event")
                                ' The link is made by the 競技 label found in the source EventTable.
                                ' The label therefore has to match a 競技 created by the 競技 section.
                                cmd.CommandText = "SELECT 競技ID FROM 競技情報 WHERE 競技 = ?"
                                cmd.Parameters.Clear()
                                cmd.Parameters.AddWithValue("@競技", strEventName)
                                strEventID = Convert.ToString(cmd.ExecuteScalar)
                                If strEventID = "" Then Continue For
                                cmd.CommandText = "INSERT INTO 開催競技DB (大会ID, 競技ID, 登録日時, 登録者ID) VALUES (" & _
                                    strRaceID & ", " & _
                                    strEventID & ", #" & _
                                    Now.ToString & "#, " & _
                                    strUserID & ")"
                                cmd.Parameters.Clear()
                                cmd.ExecuteNonQuery()
                            Next
                        End If
                    Next
                    cn.Close()
                End Using
            End Using

            '===グループマスタ更新===
            'グループ取得
            Using cn As OleDbConnection = New OleDbConnection(strProvider)
                Using cmd As OleDbCommand = cn.CreateCommand
                    Using da As OleDbDataAdapter = New OleDbDataAdapter(cmd)
                        dt = New DataTable
                        ' Groups are imported before members because each 選手マスタ row stores the
                        ' グループID looked up by group name.
                        cmd.CommandText = "SELECT * FROM GroupTable WHERE [View] = 1 ORDER BY GroupID"
                        da.Fill(dt)
                    End Using
                End Using
            End Using
            Me.Invoke(ResetInfoDelegate, New Object() {"グループの更新中... ( 0 / " & dt.Rows.Count.ToString & " )", dt.Rows.Count})
            'グループ登録
            Using cn As OleDbConnection = New OleDbConnection(Provider)
                Using cmd As OleDbCommand = cn.CreateCommand
                    cn.Open()
                    For Each dr As DataRow In dt.Rows
                        cmd.CommandText = "SELECT グループID FROM グループマスタ WHERE グループ = ?"
                        cmd.Parameters.Clear()
                        cmd.Parameters.AddWithValue("@グループ", dr("Group").ToString)
                        Me.Invoke(UpdateInfoDelegate, New Object() {pbInfo.Value})
                        If Convert.ToString(cmd.ExecuteScalar) = "" Then
                            cmd.CommandText = "INSERT INTO グループマスタ (グループ, 登録日時, 登録者ID) VALUES (" & _
                                "?, " & _
                                "#" & Now.ToString & "#, " & _
                                strUserID & ")"
                            cmd.Parameters.Clear()
                            cmd.Parameters.AddWithValue("@グループ", dr("Group").ToString)
                            cmd.ExecuteNonQuery()
                        End If
                    Next
                    cn.Close()
                End Using
            End Using

            '===選手マスタ、表示競技DB更新===
            '選手取得
            Using cn As OleDbConnection = New OleDbConnection(strProvider)
                Using cmd As OleDbCommand = cn.CreateCommand
                    Using da As OleDbDataAdapter = New OleDbDataAdapter(cmd)
                        dt = New DataTable
                        ' The group name is joined in because a member's group is matched in the
                        ' destination by name rather than by the source GroupID.
                        cmd.CommandText = "SELECT MemberTable.MemberID, MemberTable.Name, MemberTable.Phonetic, MemberTable.SexID, MemberTable.Birthday, MemberTable.GroupID, GroupTable.Group, MemberTable.Event"
                        cmd.CommandText &= " FROM MemberTable LEFT JOIN GroupTable ON MemberTable.GroupID=GroupTable.GroupID"
                        cmd.CommandText &= " WHERE MemberTable.[View] = 1 ORDER BY MemberTable.MemberID"
                        da.Fill(dt)
                        ' EventTable is reloaded here so that the member loop can decode
                        ' MemberTable.Event codes the same way the race loop decodes race codes.
                        dtEventTable = New DataTable
                        cmd.CommandText = "SELECT * FROM EventTable ORDER BY EventID"
                        da.Fill(dtEventTable)
                    End Using
                End Using
            End Using
            Me.Invoke(ResetInfoDelegate, New Object() {"選手の更新中... ( 0 / " & dt.Rows.Count.ToString & " )", dt.Rows.Count})
            '選手、表示競技登録
            Using cn As OleDbConnection = New OleDbConnection(Provider)
                Using cmd As OleDbCommand = cn.CreateCommand
                    cn.Open()
                    For Each dr As DataRow In dt.Rows
                        Dim strMemberID As String
                        ' A member counts as existing when name, phonetic name, birthday and sex
                        ' all match. Birthday and sex go into the SQL text; the two names are
                        ' parameters.
                        cmd.CommandText = "SELECT 選手ID FROM 選手情報 WHERE 氏名 = ? AND ﾌﾘｶﾞﾅ = ? AND 生年月日 = #" & dr("Birthday").ToString & "# AND 性別ID = " & dr("SexID").ToString
                        cmd.Parameters.Clear()
                        cmd.Parameters.AddWithValue("@氏名", dr("Name").ToString)
                        cmd.Parameters.AddWithValue("@ﾌﾘｶﾞﾅ", dr("Phonetic").ToString)
                        Me.Invoke(UpdateInfoDelegate, New Object() {pbInfo.Value})
                        If Convert.ToString(cmd.ExecuteScalar) = "" Then
                            Dim strGroupID As String

                            cmd.CommandText = "SELECT グループID FROM グループマスタ WHERE グループ = ?"
                            cmd.Parameters.Clear()
                            cmd.Parameters.AddWithValue("@グループ", dr("Group").ToString)
                            ' This lookup depends on the グループ section having run first. A member
                            ' whose group name is not found gets "" here.
                            strGroupID = Convert.ToString(cmd.ExecuteScalar)
                            '選手マスタ登録
                            cmd.CommandText = "INSERT INTO 選手マスタ (氏名, ﾌﾘｶﾞﾅ, 生年月日, 性別ID, グループID, 登録日時, 登録者ID) VALUES (?, ?, #" & _
                                dr("Birthday").ToString & "# , " & _
                                dr("SexID").ToString & ", " & _
                                strGroupID & ", #" & _
                                Now.ToString & "#, " & _
                                strUserID & ")"
                            cmd.Parameters.Clear()
                            cmd.Parameters.AddWithValue("@氏名", dr("Name").ToString)
                            cmd.Parameters.AddWithValue("@ﾌﾘｶﾞﾅ", dr("Phonetic").ToString)
                            cmd.ExecuteNonQuery()
                            ' The new 選手 ID comes from GetIdentity on the same connection, read
                            ' straight after the 選手マスタ insert. Each 表示競技DB row below is linked to
                            ' it.
                            strMemberID = Convert.ToString(GetIdentity(cn))
                            '表示競技DB登録
                            For i As Integer = 0 To dr("Event").ToString.Length - 1 Step 2
                                Dim strEventName As String
                                Dim strEventID As String
                                Dim drEvents() As DataRow = dtEventTable.Select("EventID = " & Convert.ToInt16(dr("Event").ToString.Substring(i, 2)).ToString)
                                If drEvents.Length = 0 Then Continue For
                                strEventName = drEvents(0)("Event")
                                cmd.CommandText = "SELECT 競技ID FROM 競技情報 WHERE 競技 = ?"
                                cmd.Parameters.Clear()
                                cmd.Parameters.AddWithValue("@競技", strEventName)
                                strEventID = Convert.ToString(cmd.ExecuteScalar)
                                If strEventID = "" Then Continue For
                                cmd.CommandText = "INSERT INTO 表示競技DB (選手ID, 競技ID, 登録日時, 登録者ID) VALUES (" & _
                                    strMemberID & ", " & _
                                    strEventID & ", #" & _
                                    Now.ToString & "#, " & _
                                    strUserID & ")"
                                cmd.Parameters.Clear()
                                cmd.ExecuteNonQuery()
                            Next
                        End If
                    Next
                    cn.Close()
                End Using
            End Using

            '===記録DB、ラップタイムDB更新===
            '記録取得
            Dim dtDetailTable As DataTable
            Dim dtMemberTable As DataTable
            Dim dtEvents As DataTable
            Dim dtRemarks As DataTable
            Using cn As OleDbConnection = New OleDbConnection(strProvider)
                Using cmd As OleDbCommand = cn.CreateCommand
                    Using da As OleDbDataAdapter = New OleDbDataAdapter(cmd)
                        dt = New DataTable
                        cmd.CommandText = "SELECT * FROM DataTable WHERE [View] = 1 ORDER BY DataID"
                        da.Fill(dt)
                        ' dtEventTable is reused here to hold the source races (RaceTable joined
                        ' to PlaceTable), not events. From this point every Select on it filters
                        ' by RaceID.
                        dtEventTable = New DataTable
                        cmd.CommandText = "SELECT RaceTable.RaceID, RaceTable.Race, RaceTable.Date, PlaceTable.Place, RaceTable.Event FROM RaceTable LEFT JOIN PlaceTable ON RaceTable.PlaceID=PlaceTable.PlaceID WHERE RaceTable.[View] = 1 ORDER BY RaceID"
                        da.Fill(dtEventTable)
                        dtMemberTable = New DataTable
                        cmd.CommandText = "SELECT * FROM MemberTable WHERE [View] = 1 ORDER BY MemberID"
                        da.Fill(dtMemberTable)
                        dtEvents = New DataTable
                        ' This event query uses the same EventTypeID = 1 filter as the 競技 section.
                        ' A record of any other event type finds no row here and is skipped.
                        cmd.CommandText = "SELECT EventTable.EventID, EventTable.Event, EventNameTable.EventName, EventCategoryTable.EventCategory"
                        cmd.CommandText &= " FROM ((EventTable LEFT JOIN EventNameTable ON EventTable.EventNameID=EventNameTable.EventNameID) LEFT JOIN EventCategoryTable ON EventTable.EventCategoryID=EventCategoryTable.EventCategoryID)"
                        cmd.CommandText &= " WHERE EventTable.[View] = 1 AND EventNameTable.EventTypeID = 1 ORDER BY EventTable.EventID"
                        da.Fill(dtEvents)
                        ' Lap details come joined to DetailName so that each lap can be matched to
                        ' a レースマスタ entry by name.
                        dtDetailTable = New DataTable
                        cmd.CommandText = "SELECT DetailTable.DetailID, DetailTable.DataID, DetailTable.Detail, DetailTable.DetailNameID, DetailNameTable.DetailName"
                        cmd.CommandText &= " FROM DetailTable LEFT JOIN DetailNameTable ON DetailTable.DetailNameID=DetailNameTable.DetailNameID"
                        cmd.CommandText &= " WHERE DetailTable.[View] = 1 ORDER BY DetailTable.DetailID"
                        da.Fill(dtDetailTable)
                        dtRemarks = New DataTable
                        cmd.CommandText = "SELECT * FROM RemarksTable WHERE [View] = 1 ORDER BY RemarksID"
                        da.Fill(dtRemarks)
                    End Using
                End Using
            End Using
            ' The record count is the number of DataTable rows. The lap section resets the display
            ' a second time with its own total.
            Me.Invoke(ResetInfoDelegate, New Object() {"記録の更新中... ( 0 / " & dt.Rows.Count.ToString & " )", dt.Rows.Count})
            'RecordDBID
            Using cn As OleDbConnection = New OleDbConnection(Provider)
                Using cmd As OleDbCommand = cn.CreateCommand
                    cn.Open()
                    ' Each source record is mapped to destination IDs in turn: race by name, date
                    ' and venue; member by name, phonetic name, birthday and sex; event by 種目 and
                    ' 距離. A record whose race, member or event is missing from the source tables
                    ' is skipped.
                    For Each drData As DataRow In dt.Rows
                        Dim strRaceID As String
                        Dim strMemberID As String
                        Dim strEventID As String
                        Dim drtmp() As DataRow
                        Me.Invoke(UpdateInfoDelegate, New Object() {pbInfo.Value})
                        drtmp = dtEventTable.Select("RaceID = " & drData("RaceID").ToString)
                        If drtmp.Length = 0 Then Continue For
                        cmd.CommandText = "SELECT 大会ID FROM 大会情報 WHERE 大会 = ? AND 日付 = #" & drtmp(0)("Date").ToString & "# AND 会場 = ?"
                        cmd.Parameters.Clear()
                        cmd.Parameters.AddWithValue("@大会", drtmp(0)("Race").ToString)
                        cmd.Parameters.AddWithValue("@会場", drtmp(0)("Place").ToString)
                        ' The 大会 and 選手 lookups are not checked for "" before use, unlike the 競技
                        ' lookup at the next check.
                        strRaceID = Convert.ToString(cmd.ExecuteScalar)
                        drtmp = dtMemberTable.Select("MemberID = " & drData("MemberID").ToString)
                        If drtmp.Length = 0 Then Continue For
                        cmd.CommandText = "SELECT 選手ID FROM 選手マスタ WHERE 氏名 = ? AND ﾌﾘｶﾞﾅ = ? AND 生年月日 = #" & drtmp(0)("Birthday").ToString & "# AND 性別ID = " & drtmp(0)("SexID").ToString
                        cmd.Parameters.Clear()
                        cmd.Parameters.AddWithValue("@氏名", drtmp(0)("Name").ToString)
                        cmd.Parameters.AddWithValue("@ﾌﾘｶﾞﾅ", drtmp(0)("Phonetic").ToString)
                        strMemberID = Convert.ToString(cmd.ExecuteScalar)
                        drtmp = dtEvents.Select("EventID = " & drData("EventID").ToString)
                        If drtmp.Length = 0 Then Continue For
                        cmd.CommandText = "SELECT 競技ID FROM 競技情報 WHERE 種目 = ? AND 距離 = " & drtmp(0)("EventCategory")
                        cmd.Parameters.Clear()
                        cmd.Parameters.AddWithValue("@種目", drtmp(0)("EventName").ToString)
                        strEventID = Convert.ToString(cmd.ExecuteScalar)
                        If strEventID = "" Then Continue For
                        ' A record is unique per 大会, 選手 and 競技. If one already exists the source
                        ' row is skipped, so each combination is inserted at most once.
                        cmd.CommandText = "SELECT 記録ID FROM 記録DB WHERE 大会ID = " & strRaceID & " AND 選手ID = " & strMemberID & " AND 競技ID = " & strEventID
                        cmd.Parameters.Clear()
                        If Convert.ToString(cmd.ExecuteScalar) <> "" Then Continue For
                        ' The record text is converted by GetDatabaseValue with "記録" and True,
                        ' then placed unquoted into the INSERT.
                        Dim strRecord As String = GetDatabaseValue(drData("Record").ToString, "記録", True).ToString
                        cmd.CommandText = "INSERT INTO 記録DB (大会ID, 選手ID, 競技ID, 記録, 登録日時, 登録者ID) VALUES (" & _
                            strRaceID & ", " & _
                            strMemberID & ", " & _
                            strEventID & " , " & _
                            strRecord & ", #" & _
                            Now.ToString & "#, " & _
                            strUserID & ")"
                        cmd.ExecuteNonQuery()
                    Next
                    cn.Close()
                End Using
            End Using

            'ラップタイム登録
            Me.Invoke(ResetInfoDelegate, New Object() {"ラップタイムの更新中... ( 0 / " & dtDetailTable.Rows.Count.ToString & " )", dtDetailTable.Rows.Count})
            'RecordDBID
            Using cn As OleDbConnection = New OleDbConnection(Provider)
                Using cmd As OleDbCommand = cn.CreateCommand
                    cn.Open()
                    ' Every lap inserted in this run is stamped with this single time. The check
                    ' further down can then tell rows from this run apart from older ones.
                    Dim dtRegistered As Date = Now
                    For Each drDetail As DataRow In dtDetailTable.Rows
                        Dim drDatas() As DataRow
                        Dim strRaceID As String = ""
                        Dim strMemberID As String = ""
                        Dim strEventID As String = ""
                        Me.Invoke(UpdateInfoDelegate, New Object() {pbInfo.Value})
                        ' OrElse keeps the string comparison from running when Detail is DBNull.
                        ' Empty details produce no lap row.
                        If drDetail("Detail") Is DBNull.Value OrElse drDetail("Detail") = "" Then Continue For
                        ' Details link to records by DataID. The source record's RaceID, MemberID
                        ' and EventID are then mapped to destination IDs the same way as in the
                        ' record section.
                        drDatas = dt.Select("DataID = " & drDetail("DataID").ToString)
                        If drDatas.Length = 0 Then Continue For
                        strRaceID = drDatas(0)("RaceID").ToString
                        strMemberID = drDatas(0)("MemberID").ToString
                        strEventID = drDatas(0)("EventID").ToString
                        ' strRaceID changes from the source RaceID to the destination 大会ID.
                        ' strMemberID and strEventID are converted in the same way below.
                        drDatas = dtEventTable.Select("RaceID = " & strRaceID)
                        If drDatas.Length = 0 Then Continue For
                        cmd.CommandText = "SELECT 大会ID FROM 大会情報 WHERE 大会 = ? AND 日付 = #" & drDatas(0)("Date").ToString & "# AND 会場 = ?"
                        cmd.Parameters.Clear()
                        cmd.Parameters.AddWithValue("@大会", drDatas(0)("Race").ToString)
                        cmd.Parameters.AddWithValue("@会場", drDatas(0)("Place").ToString)
                        strRaceID = Convert.ToString(cmd.ExecuteScalar)
                        drDatas = dtMemberTable.Select("MemberID = " & strMemberID)
                        If drDatas.Length = 0 Then Continue For
                        cmd.CommandText = "SELECT 選手ID FROM 選手マスタ WHERE 氏名 = ? AND ﾌﾘｶﾞﾅ = ? AND 生年月日 = #" & drDatas(0)("Birthday").ToString & "# AND 性別ID = " & drDatas(0)("SexID").ToString
                        cmd.Parameters.Clear()
                        cmd.Parameters.AddWithValue("@氏名", drDatas(0)("Name").ToString)
                        cmd.Parameters.AddWithValue("@ﾌﾘｶﾞﾅ", drDatas(0)("Phonetic").ToString)
                        strMemberID = Convert.ToString(cmd.ExecuteScalar)
                        drDatas = dtEvents.Select("EventID = " & strEventID)
                        If drDatas.Length = 0 Then Continue For
                        cmd.CommandText = "SELECT 競技ID FROM 競技情報 WHERE 種目 = ? AND 距離 = " & drDatas(0)("EventCategory").ToString
                        cmd.Parameters.Clear()
                        cmd.Parameters.AddWithValue("@種目", drDatas(0)("EventName").ToString)
                        strEventID = Convert.ToString(cmd.ExecuteScalar)
                        If strEventID = "" Then Continue For
                        cmd.CommandText = "SELECT 記録ID FROM 記録DB WHERE 大会ID = " & strRaceID & " AND 選手ID = " & strMemberID & " AND 競技ID = " & strEventID
                        cmd.Parameters.Clear()
                        ' This returns the record inserted by the record section, or the one that
                        ' already existed. If there is no such record, the value is "".
                        Dim strRecordID As String = Convert.ToString(cmd.ExecuteScalar)
                        ' The lap insert is skipped only when the record already has laps stamped
                        ' with a different time, meaning laps from an earlier import. Laps added
                        ' earlier in this same run share dtRegistered, so a record's second and
                        ' later details are still inserted.
                        cmd.CommandText = "SELECT ラップタイムID FROM ラップタイムDB WHERE 記録ID = " & strRecordID & " AND 登録日時 <> #" & dtRegistered.ToString & "#"
                        If Convert.ToString(cmd.ExecuteScalar) <> "" Then Continue For
                        Dim strDetail As String = GetDatabaseValue(drDetail("Detail").ToString, "記録", True).ToString
                        ' The event's distance is the default 距離 for a lap that has no remarks.
                        Dim strLength As String = drDatas(0)("EventCategory").ToString
                        cmd.CommandText = "SELECT レースID FROM レースマスタ WHERE レース = ?"
                        cmd.Parameters.Clear()
                        cmd.Parameters.AddWithValue("@レース", drDetail("DetailName").ToString)
                        ' This looks up the レースマスタ entry created in the first section from the
                        ' detail's DetailName.
                        Dim strRaceNameID As String = Convert.ToString(cmd.ExecuteScalar)
                        ' Parameters are cleared so that the レース value is not sent with the
                        ' INSERTs below, which have no placeholders.
                        cmd.Parameters.Clear()
                        ' Remarks decide how many rows are written. With no remark, one row uses
                        ' the event distance. Otherwise one row is written per remark, with 距離 set
                        ' to its RemarksIndex and the same lap time. For example, 2 remarks
                        ' produce 2 rows.
                        drDatas = dtRemarks.Select("DetailID = " & drDetail("DetailID").ToString)
                        If drDatas.Length = 0 Then
                            cmd.CommandText = "INSERT INTO ラップタイムDB (記録ID, レースID, 距離, ラップタイム, 風速, 登録日時, 登録者ID) VALUES (" & _
                                strRecordID & ", " & _
                                strRaceNameID & ", " & _
                                strLength & ", " & _
                                strDetail & ", " & _
                                "NULL, #" & _
                                dtRegistered.ToString & "#, " & _
                                strUserID & ")"
                            cmd.ExecuteNonQuery()
                        Else
                            For cnt As Integer = 0 To drDatas.Length - 1
                                cmd.CommandText = "INSERT INTO ラップタイムDB (記録ID, レースID, 距離, ラップタイム, 風速, 登録日時, 登録者ID) VALUES (" & _
                                    strRecordID & ", " & _
                                    strRaceNameID & ", " & _
                                    drDatas(cnt)("RemarksIndex").ToString & ", " & _
                                    strDetail & ", " & _
                                    "NULL, #" & _
                                    dtRegistered.ToString & "#, " & _
                                    strUserID & ")"
                                cmd.ExecuteNonQuery()
                            Next
                        End If
                    Next
                    cn.Close()
                End Using
            End Using
        Catch ex As Exception
            ' Only the exception's message is shown. The dialog then closes with Cancel, leaving
            ' whatever was already inserted.
            MessageBox.Show(ex.Message, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Invoke(CloseDialogDelegate, New Object() {False})
            Exit Sub
        End Try

        ' This is reached only after every section has finished without an exception, so
        ' DialogResult.OK means the whole import ran.
        Me.Invoke(CloseDialogDelegate, New Object() {True})
    End Sub

    '情報更新
    Private Sub ResetInfo(ByVal strInfo As String, ByVal Count As Integer)
        pbInfo.Minimum = 0
        pbInfo.Maximum = Count
        pbInfo.Value = 0
        lblInfo.Text = strInfo
        Me.Refresh()
    End Sub

    '情報更新カウントアップ
    Private Sub UpdateInfo(ByVal Count As Integer)
        ' Replaces the first "( n" with "( n+1", relying on the label and pbInfo.Value staying in
        ' step. For example, Count 2 turns "… ( 2 / 5 )" into "… ( 3 / 5 )".
        lblInfo.Text = lblInfo.Text.Replace("( " & Count.ToString, "( " & (Count + 1).ToString)
        ' This is called once per source row and a section's rows equal its Maximum, so the value
        ' reaches Maximum and never goes past it.
        pbInfo.Value += 1
        Me.Refresh()
    End Sub

    '終了処理
    Private Sub CloseDialog(ByVal FinishFlag As Boolean)
        ' EndFlag must be set before Close, or FormClosing would cancel this close as a user
        ' close.
        EndFlag = True
        If FinishFlag Then
            Me.DialogResult = DialogResult.OK
        Else
            Me.DialogResult = DialogResult.Cancel
        End If
        Me.Close()
    End Sub
#End Region

    ''' <summary>
    ''' The delegate signatures match CloseDialog, ResetInfo and UpdateInfo. RestoreProcess builds
    ''' delegates of these types and passes them to Me.Invoke with argument arrays in the same
    ''' order.
    ''' </summary>
    Public Delegate Sub CloseDialogDelegate(ByVal FinishFlag As Boolean)
    Public Delegate Sub ResetInfoDelegate(ByVal strInfo As String, ByVal Count As Integer)
    Public Delegate Sub UpdateInfoDelegate(ByVal Count As Integer)

End Class
