' Drives the database-editing panel: dgvDatabase shows the table picked in lbDatabaseTable, and
' for 選手 and 大会 the grid dgvDatabaseView lists 競技 rows whose チェック column mirrors the link tables
' 表示競技DB and 開催競技DB. Edits pass cell by cell through CellParsing and CellValidating, then row by
' row through RowValidating, which stores the key in intKeyID, and RowValidated, which finds the
' row by that key and writes an INSERT or UPDATE over OleDb. CellValidating gives a new row the
' key -1 once its required cells are filled, which lets RowValidating accept it and RowValidated
' treat it as an Added row. AcceptChanges after each load or save keeps rows Unchanged, so leaving
' a row that was only refreshed writes nothing. SetFilterLocation rebuilds the filter boxes for
' the current table's visible text columns.
Imports System.Data.OleDb

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region ""

#End Region

#Region "データグリッドイベント"
    ''' <summary>
    ''' Loads the check column of dgvDatabaseView for the master row just entered: every check is
    ''' cleared, then set for each 競技ID that has a link row for this master ID. Each change is
    ''' followed by AcceptChanges, so dgvDatabaseView_RowValidated sees the row as Unchanged and
    ''' does not write the refreshed checks back.
    ''' </summary>
    Private Sub dgvDatabase_RowEnter( _
            ByVal sender As Object, _
            ByVal e As System.Windows.Forms.DataGridViewCellEventArgs _
            ) Handles dgvDatabase.RowEnter
        Dim dtbTmpDB As DataTable
        If lbDatabaseTable.Text = "選手" Or lbDatabaseTable.Text = "大会" Then
            Dim loopRow As DataRow

            'チェックボックスを一旦解除
            For Each loopRow In CType(dgvDatabaseView.DataSource, DataTable).Rows
                loopRow.Item("チェック") = False
                ' Without this commit the cleared value would count as a user edit, and the next
                ' validation of that view row would run a DELETE on the link table.
                loopRow.AcceptChanges()
            Next
            '新規行のときは、チェックボックスフィールドを隠す
            If dgvDatabase.Rows(e.RowIndex).IsNewRow Then
                ' A new row has no ID yet, so there is nothing to link; the check panel stays
                ' hidden until a saved row is entered.
                scDatabase.Panel2Collapsed = True
            Else
                scDatabase.Panel2Collapsed = False
            End If
        End If

        '新規行なら処理を抜ける
        If dgvDatabase.Rows(e.RowIndex).IsNewRow Then Exit Sub

        'グリッドのIDが空なら抜ける
        ' Empty is DBNull, or Nothing on the row that Mono adds when a deleted last row hands the
        ' current cell to the new row.
        If Convert.ToString(dgvDatabase.Rows(e.RowIndex).Cells(lbDatabaseTable.Text + "ID").Value) = "" Then Exit Sub
        'マイナスなら抜ける
        If e.RowIndex < 0 Or e.ColumnIndex < 0 Then Exit Sub

        'データベース設定
        '-----------------------------------
        If lbDatabaseTable.Text = "選手" Then
            ' Only the 競技ID values of these link rows are used below.
            dtbTmpDB = GetTableFromSQL("SELECT * FROM 表示競技DB WHERE 選手ID = " _
                    + dgvDatabase.Rows(e.RowIndex).Cells("選手ID").Value.ToString)
        ElseIf lbDatabaseTable.Text = "大会" Then
            dtbTmpDB = GetTableFromSQL("SELECT * FROM 開催競技DB WHERE 大会ID = " _
                    + dgvDatabase.Rows(e.RowIndex).Cells("大会ID").Value.ToString)
        Else
            ' Other tables have no link table, so the view grid is left alone.
            Exit Sub
        End If

        Dim loop2Row As DataRow
        Dim loop2DBRow() As DataRow
        For Each loop2Row In CType(dgvDatabaseView.DataSource, DataTable).Rows
            ' A view row is checked exactly when at least one link row carries its 競技ID; e.g. link
            ' rows with 競技ID 2 and 5 check those two rows and leave the rest False.
            loop2DBRow = dtbTmpDB.Select("競技ID = " + loop2Row.Item("競技ID").ToString)
            loop2Row.Item("チェック") = CType(IIf( _
                    loop2DBRow.Length = 0, False, True), Boolean)
            loop2Row.AcceptChanges()
        Next

    End Sub
    ''' <summary>
    ''' Fills a new row's cells when the user enters it; each ID column and its paired display
    ''' column receive the same value.
    ''' </summary>
    Private Sub dgvDatabase_DefaultValuesNeeded( _
            ByVal sender As Object, _
            ByVal e As System.Windows.Forms.DataGridViewRowEventArgs _
            ) Handles dgvDatabase.DefaultValuesNeeded
        If lbDatabaseTable.Text = "選手" Then       '選手テーブルの場合
            e.Row.Cells("性別ID").Value = 1
            e.Row.Cells("性別").Value = 1
            ' The query lists グループID in ascending order; the value GetValuefromSQL returns for it
            ' becomes the default for both group cells.
            Dim intDefault As Integer = CType(GetValuefromSQL( _
                     "SELECT グループID FROM グループ情報 ORDER BY グループID"), Integer)
            e.Row.Cells("グループID").Value = intDefault
            e.Row.Cells("グループ").Value = intDefault

        ElseIf lbDatabaseTable.Text = "大会" Then   '大会テーブルの場合
            Dim intDefault As Integer = CType(GetValuefromSQL( _
                     "SELECT 会場ID FROM 会場情報 ORDER BY 会場ID"), Integer)
            e.Row.Cells("会場ID").Value = intDefault
            e.Row.Cells("会場").Value = intDefault


        ElseIf lbDatabaseTable.Text = "競技" Then   '競技テーブルの場合
            '読み取り専用を解除
            e.Row.ReadOnly = False

            ' For 競技 the default is the first 種目ID and 距離ID pair, in 種目情報 then 距離情報 row order,
            ' that has no row in the grid's table yet.
            Dim dtbDatabase As DataTable = CType(dgvDatabase.DataSource, DataTable)
            Dim dtbSyubetu As DataTable = GetTableFromName("種目情報")
            Dim dtbKyori As DataTable = GetTableFromName("距離情報")
            Dim DBRow() As DataRow      'DB検証用
            Dim Add_flg As Boolean = False

            For Each syuRow As DataRow In dtbSyubetu.Rows
                For Each kyoRow As DataRow In dtbKyori.Rows
                    DBRow = dtbDatabase.Select("種目ID = " + _
                            syuRow.Item("種目ID").ToString + " AND 距離ID = " + _
                            kyoRow.Item("距離ID").ToString)
                    ' Example: with 種目ID 1 and 2, 距離ID 1 and 2, and pairs (1,1), (1,2), (2,1)
                    ' present, the outer loop reaches 種目ID 2 and the inner loop stops at 距離ID 2.
                    If DBRow.Length = 0 Then    'DBに登録されていない場合
                        e.Row.Cells("種目ID").Value = syuRow.Item("種目ID")
                        e.Row.Cells("種目").Value = syuRow.Item("種目ID")
                        e.Row.Cells("距離ID").Value = kyoRow.Item("距離ID")
                        e.Row.Cells("距離").Value = kyoRow.Item("距離ID")
                        e.Row.Cells("ラップ表示ID").Value = 1
                        e.Row.Cells("ラップ表示").Value = 1
                        Add_flg = True
                        ' Exit For leaves only the inner loop; Add_flg carries the hit out so the
                        ' outer loop and the Sub end as well.
                        Exit For
                    End If
                Next
                If Add_flg Then Exit Sub
            Next

            '新規種目がない場合読み取り専用にする
            If e.Row.Cells("種目ID").Value Is Nothing And e.Row.Cells("距離ID").Value Is Nothing Then
                ' Both cells are still Nothing only when every pair already exists or either
                ' lookup table is empty; the row is then made read-only so nothing can be typed
                ' into it.
                MessageBox.Show(
                        "追加できる種目および距離の組み合わせがありません。" +
                        "種目および距離の登録後、再度実行してください。",
                        "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                e.Row.ReadOnly = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' Refuses to leave a non-new row whose key is still DBNull, meaning CellValidating has not yet
    ''' seen all required cells filled. Otherwise the key goes into intKeyID, which RowValidated
    ''' uses to find the row; a row being saved for the first time carries -1 here.
    ''' </summary>
    Private Sub dgvDatabase_RowValidating( _
            ByVal sender As Object, _
            ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs _
            ) Handles dgvDatabase.RowValidating
        ' Column 0 is taken as the key column; the message strips "ID" from its name, so 選手ID is
        ' shown as 選手.
        Dim strLabel As String = dgvDatabase.Columns(0).Name
        If dgvDatabase.CurrentRow.IsNewRow Then Exit Sub
        If dgvDatabase.CurrentRow.Cells(strLabel).Value Is DBNull.Value Then
            MessageBox.Show( _
                    strLabel.Replace("ID", "") + "の入力が完了していません。（ESCキーでキャンセル）", _
                    "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            e.Cancel = True
        Else
            If dgvDatabase.CurrentRow.Cells(strLabel).Value IsNot Nothing Then
                intKeyID = CType(dgvDatabase.CurrentRow.Cells(strLabel).Value, Integer)
            End If
        End If

    End Sub
    ''' <summary>
    ''' Converts the typed text through GetDatabaseValue, then casts date columns to Date and 距離 to
    ''' Single to match the column type. ParsingApplied tells the grid to use this value instead of
    ''' parsing the text itself.
    ''' </summary>
    Private Sub dgvDatabase_CellParsing( _
            ByVal sender As Object, _
            ByVal e As System.Windows.Forms.DataGridViewCellParsingEventArgs _
            ) Handles dgvDatabase.CellParsing
        'セルの値を変換
        e.Value = GetDatabaseValue(e.Value, dgvDatabase.Columns(e.ColumnIndex).Name, False)
        If dgvDatabase.Columns(e.ColumnIndex).Name = "日付" _
                Or dgvDatabase.Columns(e.ColumnIndex).Name = "生年月日" Then
            e.Value = CType(e.Value, Date)
        ElseIf dgvDatabase.Columns(e.ColumnIndex).Name = "距離" Then
            e.Value = CType(e.Value, Single)
        End If
        e.ParsingApplied = True
    End Sub
    ''' <summary>
    ''' Checks an edited cell and, once the rest of the row is filled, its uniqueness; cells the
    ''' user has not changed pass straight through.
    ''' </summary>
    Private Sub dgvDatabase_CellValidating( _
            ByVal sender As Object, _
            ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs _
            ) Handles dgvDatabase.CellValidating
        If Not dgvDatabase.IsCurrentCellDirty Then Exit Sub

        Dim strError As String
        Dim strValue As String = CType( _
                GetDatabaseValue(e.FormattedValue, dgvDatabase.Columns(e.ColumnIndex).Name, False) _
                , String)
        ' CheckError returns "" for a valid value; any other text is shown and the edit is
        ' cancelled so the cell keeps focus.
        strError = CheckError(dgvDatabase.Columns(e.ColumnIndex).Name, strValue, False)
        If strError <> "" Then
            MessageBox.Show(strError, "入力エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            e.Cancel = True
            Exit Sub
        End If

        '現在行の列挿入判定
        For i As Integer = 0 To dgvDatabase.Columns.Count - 1
            ' The key column, the edited cell and the registration columns are skipped by the
            ' empty branches; any other DBNull cell means the row is incomplete, so the duplicate
            ' check and the -1 key wait until the last required cell is entered.
            If i = dgvDatabase.Columns(lbDatabaseTable.Text + "ID").Index Then
            ElseIf i = e.ColumnIndex Then
            ElseIf i = dgvDatabase.Columns("登録日時").Index _
                    Or i = dgvDatabase.Columns("登録者ID").Index _
                    Or i = dgvDatabase.Columns("登録者").Index _
                    Then
            ElseIf dgvDatabase.Rows(e.RowIndex).Cells(i).Value Is DBNull.Value Then
                'null判定
                Exit Sub
            End If
        Next

        '重複判定
        e.Cancel = CheckDuplication(strValue, _
                dgvDatabase.Columns(e.ColumnIndex).Name, _
                dgvDatabase.Columns(e.ColumnIndex).ValueType)
        ' CheckDuplication returning True cancels the edit and stops here before any key is
        ' assigned.
        If e.Cancel Then Exit Sub

        If dgvDatabase.CurrentRow.Cells(lbDatabaseTable.Text + "ID").Value Is DBNull.Value Then
            ' A complete new row gets -1 as a provisional key: RowValidating then accepts it and
            ' stores -1 in intKeyID, and RowValidated finds it by that key, inserts it and
            ' replaces -1 with the database identity.
            dgvDatabase.CurrentRow.Cells(lbDatabaseTable.Text + "ID").Value = -1
        End If

    End Sub

    ''' <summary>
    ''' Writes the row the user just left to its database table, only when column 0 is the current
    ''' table's key column and the row is not Unchanged.
    ''' </summary>
    Private Sub dgvDatabase_RowValidated( _
            ByVal sender As Object, _
            ByVal e As System.Windows.Forms.DataGridViewCellEventArgs _
            ) Handles dgvDatabase.RowValidated

        If dgvDatabase.Columns(0).Name _
                <> lbDatabaseTable.Text + "ID" Then Exit Sub

        'データの反映
        Dim dtbDatabase As DataTable
        dtbDatabase = CType(dgvDatabase.DataSource, DataTable)
        Dim DBRow() As DataRow

        ' intKeyID was set by RowValidating for the same row; -1 selects a row just completed and
        ' not yet inserted.
        DBRow = dtbDatabase.Select(lbDatabaseTable.Text + "ID = " + intKeyID.ToString)
        If DBRow.Length = 0 Then Exit Sub
        If DBRow(0).RowState = DataRowState.Unchanged Then Exit Sub

        ' The registration stamps go into the DataRow before the SQL is built, so both the INSERT
        ' and the UPDATE carry them.
        DBRow(0).Item("登録日時") = Date.Now
        DBRow(0).Item("登録者ID") = strUserID
        DBRow(0).Item("登録者") = strUserName

        Using MyOleDb As New OleDbConnection(Provider)
        Using MyCommand As OleDbCommand = MyOleDb.CreateCommand

            ' The target is the table name plus マスタ, except 競技 whose table is 競技DB; e.g. 選手 gives
            ' 選手マスタ.
            Dim strDBName As String = (lbDatabaseTable.Text + "マスタ").Replace("競技マスタ", "競技DB")
            MyOleDb.Open()

            If DBRow(0).RowState = DataRowState.Added Then  'カレント行が新規レコードの場合
                Dim dtbDB As DataTable
                ' GetTableFromName supplies the target's column list; the loop starts at column 1,
                ' so column 0 is not written, and each value is read from the DataRow by column
                ' name and formatted by GetDataString. E.g. columns ID, A, B give INSERT INTO
                ' target (A, B) VALUES (a, b).
                dtbDB = GetTableFromName(strDBName)

                Dim strSQL1 As String = "INSERT INTO " + strDBName + " ("
                Dim strSQL2 As String = ") VALUES ("
                For i As Integer = 1 To dtbDB.Columns.Count - 1
                    If i <> 1 Then strSQL1 += ", "
                    strSQL1 += dtbDB.Columns(i).ColumnName
                    If i <> 1 Then strSQL2 += ", "
                    strSQL2 += GetDataString( _
                            DBRow(0).Item(dtbDB.Columns(i).ColumnName), _
                            DBRow(0).Item(dtbDB.Columns(i).ColumnName).GetType)
                Next
                MyCommand.CommandText = strSQL1 + strSQL2 + ")"
                ' After the INSERT, GetIdentity receives the same open connection and its result
                ' replaces the provisional -1 key in the DataRow; the link inserts below use that
                ' key.
                MyCommand.ExecuteNonQuery()

                'IDの割り振り
                DBRow(0).Item(lbDatabaseTable.Text + "ID") = GetIdentity(MyOleDb)
                '場合によってチェックボックスにチェックを入れる必要あり
                If lbDatabaseTable.Text = "選手" Then
                    ' A new 選手 is linked at once to each 競技ID in Settings.Instance.IndivisualView,
                    ' and the matching row of the view grid is checked.
                    For Each intEventID As Integer In Settings.Instance.IndivisualView
                        ' OleDb binds ? placeholders by position, not by name, so parameters must
                        ' be added in column-list order; Clear drops the previous pass's set.
                        MyCommand.CommandText = "INSERT INTO 表示競技DB (選手ID, 競技ID, 登録日時, 登録者ID) VALUES (?, ?, ?, ?)"
                        MyCommand.Parameters.Clear()
                        MyCommand.Parameters.AddWithValue("選手ID", DBRow(0).Item("選手ID"))
                        MyCommand.Parameters.AddWithValue("競技ID", intEventID)
                        MyCommand.Parameters.Add("登録日時", OleDbType.Date).Value = DBRow(0).Item("登録日時")
                        MyCommand.Parameters.AddWithValue("登録者ID", strUserID)
                        MyCommand.ExecuteNonQuery()

                        Dim bs As New BindingSource
                        bs.DataSource = dgvDatabaseView.DataSource
                        ' BindingSource.Find gives the position of the row with this 競技ID in the
                        ' view's DataTable, which is then used as the grid row index.
                        Dim intRowNum As Integer = bs.Find("競技ID", intEventID)
                        dgvDatabaseView.Rows(intRowNum).Cells("チェック").Value = True
                    Next
                ElseIf lbDatabaseTable.Text = "大会" Then
                    ' Same as for 選手, using Settings.Instance.RaceView and 開催競技DB.
                    For Each intEventID As Integer In Settings.Instance.RaceView
                        MyCommand.CommandText = "INSERT INTO 開催競技DB (大会ID, 競技ID, 登録日時, 登録者ID) VALUES (?, ?, ?, ?)"
                        MyCommand.Parameters.Clear()
                        MyCommand.Parameters.AddWithValue("大会ID", DBRow(0).Item("大会ID"))
                        MyCommand.Parameters.AddWithValue("競技ID", intEventID)
                        MyCommand.Parameters.Add("登録日時", OleDbType.Date).Value = DBRow(0).Item("登録日時")
                        MyCommand.Parameters.AddWithValue("登録者ID", strUserID)
                        MyCommand.ExecuteNonQuery()

                        Dim bs As New BindingSource
                        bs.DataSource = dgvDatabaseView.DataSource
                        Dim intRowNum As Integer = bs.Find("競技ID", intEventID)
                        dgvDatabaseView.Rows(intRowNum).Cells("チェック").Value = True
                    Next

                End If

            ElseIf DBRow(0).RowState = DataRowState.Modified Then    '既存レコードの修正の場合
                Dim dtbDB As DataTable
                dtbDB = GetTableFromName(strDBName)

                Dim strValue As String = ""
                ' Only columns whose current value differs from the Original version go into SET;
                ' e.g. a row where two columns differ yields "SET A = a, B = b". DBNull.Value
                ' equals itself, so a column null before and after is left out.
                For Each col As DataColumn In dtbDB.Columns
                    If Not DBRow(0).Item(col.ColumnName).Equals(DBRow(0).Item(col.ColumnName, DataRowVersion.Original)) Then
                        If strValue <> "" Then strValue += ", "
                        strValue += col.ColumnName + " = " + _
                                GetDataString( _
                                        DBRow(0).Item(col.ColumnName), _
                                        DBRow(0).Item(col.ColumnName).GetType)
                    End If
                Next

                'DB反映
                MyCommand.CommandText = "UPDATE " + strDBName + " SET " + strValue
                MyCommand.CommandText += " WHERE " + lbDatabaseTable.Text + "ID = " + DBRow(0).Item(lbDatabaseTable.Text + "ID").ToString
                MyCommand.ExecuteNonQuery()
            End If
            '文字データをテーブルに反映
            DBRow(0).AcceptChanges()

            ' At this point AcceptChanges has made the row Unchanged, so leaving it again without
            ' edits writes nothing.
            tsStatusLabel.Text = ""

            MyOleDb.Close()
        End Using
        End Using
    End Sub
    ''' <summary>
    ''' Deletion by the Delete key is routed to the cmsRowDelete menu item, and the grid's own
    ''' removal is cancelled so the grid does not remove the row itself.
    ''' </summary>
    Private Sub dgvDatabase_UserDeletingRow( _
            ByVal sender As Object, _
            ByVal e As System.Windows.Forms.DataGridViewRowCancelEventArgs _
            ) Handles dgvDatabase.UserDeletingRow
        cmsRowDelete.PerformClick()
        e.Cancel = True
    End Sub

    ''' <summary>
    ''' Converts check-grid values only while a master row with a key is current; with no current
    ''' row or a DBNull key the grid parses the value with its own rules.
    ''' </summary>
    Private Sub dgvDatabaseView_CellParsing( _
            ByVal sender As Object, _
            ByVal e As System.Windows.Forms.DataGridViewCellParsingEventArgs _
            ) Handles dgvDatabaseView.CellParsing
        If dgvDatabase.CurrentRow Is Nothing Then Exit Sub
        If dgvDatabase.CurrentRow.Cells(lbDatabaseTable.Text + "ID").Value Is DBNull.Value Then
            Exit Sub
        Else

            e.Value = GetDatabaseValue(e.Value, dgvDatabaseView.Columns(e.ColumnIndex).Name, False)
            e.ParsingApplied = True

        End If
    End Sub
    ''' <summary>
    ''' Saves one changed check: a checked row inserts the master ID, 競技ID, time and user into
    ''' 表示競技DB, or 開催競技DB for 大会, and an unchecked row deletes that pair. Rows left Unchanged by
    ''' RowEnter or an earlier save are skipped.
    ''' </summary>
    Private Sub dgvDatabaseView_RowValidated( _
          ByVal sender As Object, _
          ByVal e As System.Windows.Forms.DataGridViewCellEventArgs _
          ) Handles dgvDatabaseView.RowValidated
        If dgvDatabase.DataSource Is Nothing Then Exit Sub

        If dgvDatabase.Columns(0).Name _
                <> lbDatabaseTable.Text + "ID" Then Exit Sub

        'データの反映
        Dim dtbDatabase As DataTable
        dtbDatabase = CType(dgvDatabaseView.DataSource, DataTable)
        Dim DBRow() As DataRow
        'リンク先DBチェック
        Dim jointdb As String
        ' The DataRow is found by the 競技ID of the view grid's current row.
        DBRow = dtbDatabase.Select("競技ID = " + dgvDatabaseView.CurrentRow.Cells("競技ID").Value.ToString)
        If DBRow(0).RowState = DataRowState.Unchanged Then Exit Sub

        Using MyOleDb As New OleDbConnection(Provider)
        Using MyCommand As OleDbCommand = MyOleDb.CreateCommand

            jointdb = "表示競技DB"
            If lbDatabaseTable.Text = "大会" Then jointdb = "開催競技DB"
            If CType(DBRow(0).Item("チェック"), Boolean) Then   'チェック済みならデータベース追加
                MyCommand.CommandText = "INSERT INTO " + jointdb + _
                        " (" + lbDatabaseTable.Text + "ID, 競技ID, 登録日時, 登録者ID)" + _
                        " VALUES (?, ?, ?, ?)"
                ' Parameters are added in the order of the ? placeholders, since OleDb binds them
                ' by position.
                MyCommand.Parameters.AddWithValue(lbDatabaseTable.Text + "ID", dgvDatabase.CurrentRow.Cells(lbDatabaseTable.Text + "ID").Value)
                MyCommand.Parameters.AddWithValue("競技ID", DBRow(0).Item("競技ID"))
                MyCommand.Parameters.Add("登録日時", OleDbType.Date).Value = Date.Now
                MyCommand.Parameters.AddWithValue("登録者ID", strUserID)
            Else        'チェックされてなければ削除
                MyCommand.CommandText = "DELETE FROM " + jointdb + _
                        " WHERE " + lbDatabaseTable.Text + "ID = ?" _
                        + " AND 競技ID = ?"
                MyCommand.Parameters.AddWithValue(lbDatabaseTable.Text + "ID", dgvDatabase.CurrentRow.Cells(lbDatabaseTable.Text + "ID").Value)
                MyCommand.Parameters.AddWithValue("競技ID", DBRow(0).Item("競技ID"))
            End If

            MyOleDb.Open()
            MyCommand.ExecuteNonQuery()
            ' Saved: the row is Unchanged again, so leaving it once more writes nothing.
            DBRow(0).AcceptChanges()

            MyOleDb.Close()
        End Using
        End Using
    End Sub
#End Region

#Region "Extended Event"
    ''' <summary>
    ''' Fills the table list in fixed order and selects entry 0, グループ, then applies SetmiView to
    ''' dgvDatabase with 0 and the configured alternating row colour to both grids.
    ''' </summary>
    Private Sub SetpnlDatabase()
        lbDatabaseTable.Items.Clear()
        lbDatabaseTable.Items.Add("グループ")
        lbDatabaseTable.Items.Add("選手")
        lbDatabaseTable.Items.Add("会場")
        lbDatabaseTable.Items.Add("大会")
        lbDatabaseTable.Items.Add("種目")
        lbDatabaseTable.Items.Add("距離")
        lbDatabaseTable.Items.Add("競技")
        lbDatabaseTable.Items.Add("レース")

        lbDatabaseTable.SelectedIndex = 0
        SetmiView(dgvDatabase, 0)

        dgvDatabase.AlternatingRowsDefaultCellStyle.BackColor = Settings.Instance.RowsDefaultBackColor
        dgvDatabaseView.AlternatingRowsDefaultCellStyle.BackColor = Settings.Instance.RowsDefaultBackColor
    End Sub

    ''' <summary>
    ''' Rebuilds the filter group box from dgvDatabase: one label and one RichTextBox per visible
    ''' String column other than 登録日時 and 登録者, stacked 40 pixels apart, plus a group combo for 選手.
    ''' </summary>
    Private Sub SetFilterLocation()
        ' The filters of the table shown before are disposed, not only removed.
        For Each c As Control In gbDatabaseFilter.Controls.Cast(Of Control).ToArray
            c.Dispose()
        Next
        gbDatabaseFilter.Controls.Clear()

        '列数をカウント
        Dim lblFilter() As Label
        ' Both arrays keep one empty slot at the end: each accepted column fills the last slot and
        ' then grows the array by one.
        ReDim Preserve lblFilter(0)
        Dim txtFilter() As RichTextBox
        ReDim Preserve txtFilter(0)
        For Each col As DataGridViewColumn In dgvDatabase.Columns
            If col.Visible = False Then Continue For
            '詳細削除
            If col.Name = "登録日時" Or col.Name = "登録者" Then Continue For
            'テキスト以外削除
            If col.ValueType IsNot GetType(String) Then Continue For
            'フィルタ欄設置
            lblFilter(lblFilter.Length - 1) = New Label
            txtFilter(txtFilter.Length - 1) = New RichTextBox
            lblFilter(lblFilter.Length - 1).Text = col.Name
            ReDim Preserve lblFilter(lblFilter.Length)
            ReDim Preserve txtFilter(txtFilter.Length)
        Next
        ' ReDim takes an upper bound, so Length - 2 drops the spare slot: three columns leave
        ' Length 4 and bound 2, three items; no columns leave Length 1 and bound -1, an empty
        ' array.
        ReDim Preserve lblFilter(lblFilter.Length - 2)
        ReDim Preserve txtFilter(txtFilter.Length - 2)

        '設置
        For i As Integer = 0 To lblFilter.Length - 1
            lblFilter(i).AutoSize = True
            txtFilter(i).Size = New Size(FILTER_WIDTH, FILTER_HEIGHT)
            ' Each filter takes 40 pixels, label at 24 + 40i and box 16 below; e.g. two filters
            ' put labels at 24 and 64, boxes at 40 and 80, and the group box height becomes 40 +
            ' 40 × 2 = 120.
            lblFilter(i).Location = New Point(8, 24 + 40 * i)
            txtFilter(i).Location = New Point(8, 40 + 40 * i)
            txtFilter(i).TabIndex = i
            txtFilter(i).Multiline = False
            ' Tag carries the column name the box filters, for the shared Enter and TextChanged
            ' handlers.
            txtFilter(i).Tag = lblFilter(i).Text
            lblFilter(i).Parent = gbDatabaseFilter
            txtFilter(i).Parent = gbDatabaseFilter

            '追加イベント
            AddHandler txtFilter(i).Enter, AddressOf txtFilter_Enter
            AddHandler txtFilter(i).TextChanged, AddressOf txtFilter_TextChanged
        Next
        gbDatabaseFilter.Height = 40 + 40 * lblFilter.Length

        '選手タブならコンボボックス追加
        If lbDatabaseTable.Text = "選手" Then
            Dim lblGroup As New Label
            lblGroup.AutoSize = True
            ' The combo takes the slot after the last text filter, using lblFilter.Length as its
            ' index.
            lblGroup.Location = New Point(8, 24 + 40 * lblFilter.Length)
            lblGroup.Text = "グループ"
            lblGroup.Parent = gbDatabaseFilter

            Dim cbFilter As New ComboBox
            cbFilter.Name = "cbFilter"
            cbFilter.Size = New Size(FILTER_WIDTH, FILTER_HEIGHT)
            cbFilter.Location = New Point(8, 40 + 40 * lblFilter.Length)
            cbFilter.DropDownStyle = ComboBoxStyle.DropDownList
            cbFilter.TabIndex = lblFilter.Length
            ' "すべて" is entry 0 and selected by default; group names follow in the row order of
            ' グループマスタ.
            cbFilter.Items.Add("すべて")

            Dim dtbTarget As DataTable = GetTableFromName("グループマスタ")
            For Each dtrTarget As DataRow In dtbTarget.Rows
                cbFilter.Items.Add(dtrTarget("グループ").ToString)
            Next
            cbFilter.SelectedIndex = 0

            cbFilter.Parent = gbDatabaseFilter

            '追加イベント
            AddHandler cbFilter.SelectedIndexChanged, AddressOf cbFilter_SelectedIndexChanged

            gbDatabaseFilter.Height += 40
        End If


    End Sub

#End Region

#Region "Windows Form Designer generated code "
#End Region

End Class
