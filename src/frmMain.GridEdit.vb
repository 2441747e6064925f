' Handles editing in the form's grids. It checks new values in the database grid against stored
' rows for duplicates and builds that grid's row filter from the filter group box. It keeps the
' lower lap pane the same height in three split views. It also drives the edit cycle of the
' individual and race grids and of their lap sub-grids. The lap handlers read the master grid's
' current cell: its column gives the event and its value gives the time. A lap grid's Tag caches
' the record ID between its events, and the status label holds CANCEL_STRING from the start of an
' edit until CellEndEdit clears it.
Imports System.Xml.Serialization
Imports BESTTIME_MASTER_for_TRACK.MainModule
Imports System.Data.OleDb
Imports BESTTIME_MASTER_for_TRACK.DataSetDatabase

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "定数"
#End Region

#Region "変数"
#End Region

#Region "コントロール"
#End Region

#Region "データベースタブ関連"
    ''' <summary>
    ''' 重複を確認する
    ''' </summary>
    ''' <param name="strValue">入力された値</param>
    ''' <param name="strColumnName">対象のフィールド名</param>
    ''' <param name="t">チェックを行う値の型</param>
    ''' <returns>重複のある場合はTrue、なしの場合はFalseを返す</returns>
    Private Function CheckDuplication(ByVal strValue As String, ByVal strColumnName As String, ByVal t As Type) As Boolean
        ' An empty value never counts as a duplicate, so a blank cell passes without a query.
        If strValue = "" Then Return False
        ' The ID column comes from the table label. For example, "選手" gives "選手ID". Every branch
        ' uses it to keep the row being edited from matching itself.
        Dim strIDColumn As String = lbDatabaseTable.Text & "ID"
        ' For players, a duplicate means all four of 氏名, ﾌﾘｶﾞﾅ, 生年月日 and 性別 match one stored row.
        ' A single matching field is not a duplicate.
        If lbDatabaseTable.Text = "選手" Then
            Dim strName As String = dgvDatabase.CurrentRow.Cells("氏名").Value.ToString()
            Dim strKana As String = dgvDatabase.CurrentRow.Cells("ﾌﾘｶﾞﾅ").Value.ToString()
            ' The birthday and gender cells are read through FormattedValue, so their displayed
            ' text is compared rather than the raw cell value.
            Dim strBirthday As String = dgvDatabase.CurrentRow.Cells("生年月日").FormattedValue.ToString()
            Dim strGender As String = dgvDatabase.CurrentRow.Cells("性別").FormattedValue.ToString()

            '現在編集中のセルなら選択された値や記入された値に変換し抽出
            Select Case strColumnName
                ' The edited cell still holds its old value while it is validated, so the column
                ' named by strColumnName takes the new input instead.
                Case "氏名"
                    strName = strValue
                Case "ﾌﾘｶﾞﾅ"
                    strKana = strValue
                Case "生年月日"
                    ' Convert.ToDateTime throws on text it cannot parse. The parsed date is
                    ' rewritten as yyyy/MM/dd for the # date literal, so "2020-4-1" becomes
                    ' 2020/04/01.
                    Dim dtBirthDay As DateTime = Convert.ToDateTime(strValue)
                    strBirthday = dtBirthDay.ToString("yyyy/MM/dd")
                Case "性別"
                    strGender = strValue
            End Select

            Dim strIDFilter As String = ""
            ' A new row has no ID yet (DBNull), so nothing is excluded. A stored row with ID 12
            ' adds " AND 選手ID <> 12".
            If dgvDatabase.CurrentRow.Cells(strIDColumn).Value IsNot DBNull.Value Then
                strIDFilter = " AND " & strIDColumn & " <> " & dgvDatabase.CurrentRow.Cells(strIDColumn).Value.ToString()
            End If

            ' Single quotes are doubled, so O'Neil is written as O''Neil inside the literal. The
            ' birthday is enclosed in # as a date literal.
            Dim dt As DataTable = GetTableFromSQL("SELECT 選手ID FROM 選手情報 " & _
                                                        "WHERE 氏名 = '" & strName.Replace("'", "''") & "' " & _
                                                        "AND ﾌﾘｶﾞﾅ = '" & strKana.Replace("'", "''") & "' " & _
                                                        "AND 生年月日 = #" & strBirthday & "# " & _
                                                        "AND 性別 = '" & strGender.Replace("'", "''") & "'" & _
                                                        strIDFilter)

            ' Any returned row means another record already has the same combination, so the
            ' message lists the values and True is returned.
            If dt.Rows.Count <> 0 Then
                MessageBox.Show("氏名 " & strName & ", ﾌﾘｶﾞﾅ " & strKana & ", 生年月日 " & strBirthday & ", 性別 " & strGender & " は既に登録されています。", "入力エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return True
            End If
        ElseIf lbDatabaseTable.Text = "大会" Then
            ' For meets, a duplicate means the same 大会, 日付 and 会場 together, read and overridden
            ' the same way as for players.
            Dim strMeet As String = dgvDatabase.CurrentRow.Cells("大会").Value.ToString()
            Dim strDay As String = dgvDatabase.CurrentRow.Cells("日付").Value.ToString()
            Dim strPlace As String = dgvDatabase.CurrentRow.Cells("会場").FormattedValue.ToString()

            Select Case strColumnName
                Case "大会"
                    strMeet = strValue
                Case "日付"
                    Dim dtDay As DateTime = Convert.ToDateTime(strValue)
                    strDay = dtDay.ToString("yyyy/MM/dd")
                Case "会場"
                    strPlace = strValue
            End Select

            Dim strIDFilter As String = ""
            If dgvDatabase.CurrentRow.Cells(strIDColumn).Value IsNot DBNull.Value Then
                strIDFilter = " AND " & strIDColumn & " <> " & dgvDatabase.CurrentRow.Cells(strIDColumn).Value.ToString()
            End If

            Dim dt As DataTable = GetTableFromSQL("SELECT 大会ID FROM 大会情報 " & _
                                                        "WHERE 大会 = '" & strMeet.Replace("'", "''") & "' AND 日付 = #" & strDay & "# AND 会場 = '" & strPlace.Replace("'", "''") & "'" & _
                                                        strIDFilter)

            If dt.Rows.Count <> 0 Then
                MessageBox.Show("大会 " & strMeet & ", 日付 " & strDay & ", 会場 " & strPlace & " は既に登録されています。", "入力エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return True
            End If
        ElseIf lbDatabaseTable.Text = "競技" Then
            ' In the 競技 table, editing the name column checks the name alone against 競技DB. Any
            ' other column checks the 種目 and 距離 pair against 競技情報.
            If strColumnName = "競技" Then
                Dim strIDFilter As String = ""
                If dgvDatabase.CurrentRow.Cells(strIDColumn).Value IsNot DBNull.Value Then
                    strIDFilter = " AND " & strIDColumn & " <> " & dgvDatabase.CurrentRow.Cells(strIDColumn).Value.ToString()
                End If

                Dim dt As DataTable = GetTableFromSQL("SELECT 競技ID FROM 競技DB " & _
                                                            "WHERE 競技 = '" & strValue.Replace("'", "''") & "'" & _
                                                            strIDFilter)

                If dt.Rows.Count <> 0 Then
                    MessageBox.Show("競技 " & strValue & " は既に登録されています。", "入力エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return True
                End If
            Else
                ' Both cells are read as displayed text. The one being edited is then replaced by
                ' the new value.
                Dim strDiscipline As String = dgvDatabase.CurrentRow.Cells("種目").FormattedValue.ToString()
                Dim strDistance As String = dgvDatabase.CurrentRow.Cells("距離").FormattedValue.ToString()
                Select Case strColumnName
                    Case "種目"
                        strDiscipline = strValue
                    Case "距離"
                        strDistance = strValue
                End Select

                Dim strIDFilter As String = ""
                If dgvDatabase.CurrentRow.Cells(strIDColumn).Value IsNot DBNull.Value Then
                    strIDFilter = " AND " & strIDColumn & " <> " & dgvDatabase.CurrentRow.Cells(strIDColumn).Value.ToString()
                End If

                ' The distance is parsed as a Decimal and written with the invariant culture, so
                ' the SQL always uses "." as the decimal point. For example, 1500.5 stays 1500.5.
                ' Text that is not numeric throws here.
                Dim dt As DataTable = GetTableFromSQL("SELECT 競技ID FROM 競技情報 " & _
                                                            "WHERE 種目 = '" & strDiscipline.Replace("'", "''") & "' AND 距離 = " & Convert.ToDecimal(strDistance).ToString(System.Globalization.CultureInfo.InvariantCulture) & strIDFilter)

                If dt.Rows.Count <> 0 Then
                    MessageBox.Show("種目 " & strDiscipline & ", 距離 " & strDistance & " は既に登録されています。", "入力エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return True
                End If
            End If
        Else
            ' For any other table, only these five columns are checked, each against the master
            ' table named after it. For example, "会場" queries 会場ID FROM 会場マスタ WHERE 会場 = the
            ' literal that GetDataString builds from the value and t. Other columns return False
            ' without a query.
            Select Case strColumnName
                Case "グループ", "会場", "種目", "距離", "レース"
                    Dim strIDFilter As String = ""
                    If dgvDatabase.CurrentRow.Cells(strIDColumn).Value IsNot DBNull.Value Then
                        strIDFilter = " AND " & strIDColumn & " <> " & dgvDatabase.CurrentRow.Cells(strIDColumn).Value.ToString()
                    End If

                    Dim dt As DataTable = GetTableFromSQL("SELECT " & strColumnName & "ID FROM " & strColumnName & "マスタ " & _
                                                                "WHERE " & strColumnName & " = " & GetDataString(strValue, t) & _
                                                                strIDFilter)

                    If dt.Rows.Count <> 0 Then
                        MessageBox.Show(strValue & " は既に登録されています。", "入力エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Return True
                    End If
            End Select
        End If
        ' Reached when no branch found a matching row.
        Return False
    End Function

    ''' <summary>
    ''' フィルター条件を設定する
    ''' </summary>
    Private Sub SetRowFilter()
        ' Builds a DataView RowFilter expression. Each non-empty RichTextBox in the filter group
        ' adds a substring match on the column named by its Tag, and the matches are joined with
        ' AND. For example, Tag 氏名 with text 田 gives "氏名 LIKE '%田%'".
        Dim strFilter As String = ""
        For Each c In gbDatabaseFilter.Controls
            ' Only RichTextBox controls act as text filters. Other controls, such as the group
            ' combo box, are skipped in this loop.
            If c.GetType() IsNot GetType(RichTextBox) Then Continue For
            Dim rtb As RichTextBox = c

            If rtb.Text = "" Then Continue For
            If strFilter <> "" Then strFilter &= " AND "
            strFilter &= rtb.Tag.ToString() & " LIKE '%" & rtb.Text.Replace("'", "''") & "%'"
        Next

        If lbDatabaseTable.Text = "選手" Then
            Dim cbFilter As ComboBox = gbDatabaseFilter.Controls("cbFilter")

            ' Index 0 of the combo box means no group filter. Otherwise the selected group name is
            ' turned into its グループID through グループマスタ.
            If cbFilter.SelectedIndex <> 0 Then
                If strFilter <> "" Then strFilter &= " AND "
                strFilter &= "グループID = " & GetValuefromSQL("SELECT グループID FROM グループマスタ WHERE グループ = '" & cbFilter.Text.Replace("'", "''") & "'").ToString()
            End If
        End If

        ' An empty string clears the filter and shows every row. The grid's DataSource must be a
        ' DataTable here.
        CType(dgvDatabase.DataSource, DataTable).DefaultView.RowFilter = strFilter
    End Sub
#End Region

#Region "タイム一覧タブ関連"
    ''' <summary>
    ''' SplitterMovedイベント(分割バーが移動したときに発生イベント)
    ''' </summary>
    Private Sub SplitContainer_SplitterMoved(ByVal sender As System.Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles scBesttimeView1.SplitterMoved
        ' Nothing happens until the view list has items, so moves during setup are not saved.
        If tscbSelectView.Items.Count = 0 Then Exit Sub
        Dim sc As SplitContainer = CType(sender, SplitContainer)
        ' The value is the height of the lower pane, capped at 200. For example, a height of 600
        ' with the splitter at 350 gives 250, which becomes 200.
        Dim intNewValue As Integer = sc.Height - sc.SplitterDistance
        If intNewValue > 200 Then intNewValue = 200

        ' The setting is saved to file on every move.
        Settings.Instance.ViewLapHeight = intNewValue
        Settings.SaveToBinaryFile()

        ' All three split containers get the same lower-pane height, measured from their own
        ' heights.
        scBesttimeView1.SplitterDistance = scBesttimeView1.Height - intNewValue
        scIndivisualView1.SplitterDistance = scIndivisualView1.Height - intNewValue
        scRaceView1.SplitterDistance = scRaceView1.Height - intNewValue
    End Sub
#End Region

#Region "各個人データタブ関連"
    ''' <summary>
    ''' Shared by the individual and race grids. Individual rows need 大会ID before times can be
    ''' entered, and race rows need 選手ID.
    ''' </summary>
    Private Sub dgv_CellBeginEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles dgvIndivisual.CellBeginEdit, dgvRace.CellBeginEdit
        Dim dgv As DataGridViewEX = sender
        Dim strName As String = ""

        If dgv Is dgvIndivisual Then
            strName = "大会"
        Else
            strName = "選手"
        End If

        ' Columns after intFrozenIndex cannot be edited while the row's key ID is empty. Columns
        ' up to that index stay editable, so the key information can be entered first.
        If dgv.CurrentCell.ColumnIndex > intFrozenIndex And dgv.CurrentRow.Cells(strName & "ID").Value Is DBNull.Value Then
            MessageBox.Show(strName & "情報が入力されていません。入力後、記録の入力を行ってください。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            e.Cancel = True
        Else
            ' Missing keys are filled from the list selection. Individual rows take the selected
            ' player and race rows take the selected meet. A race row's 性別ID defaults to 1.
            If dgv Is dgvIndivisual Then
                If dgv.Rows(e.RowIndex).Cells("選手ID").Value Is DBNull.Value Then
                    dgv.Rows(e.RowIndex).Cells("選手ID").Value = lbIndivisualName.SelectedValue
                End If
            Else
                If dgv.Rows(e.RowIndex).Cells("性別ID").Value Is DBNull.Value Then
                    dgv.Rows(e.RowIndex).Cells("性別ID").Value = 1
                End If
                If dgv.Rows(e.RowIndex).Cells("大会ID").Value Is DBNull.Value Then
                    dgv.Rows(e.RowIndex).Cells("大会ID").Value = lbRaceName.SelectedValue
                End If
            End If
            ' The status label shows CANCEL_STRING during the edit. DataGridViewEX_CellEndEdit
            ' clears it.
            tsStatusLabel.Text = CANCEL_STRING
        End If
    End Sub

    ''' <summary>
    ''' Attaches suggest-mode auto-complete. The 大会 column of the individual grid and the 氏名 column
    ''' of the race grid use acSource1, and the individual grid's 会場 column uses acSource2. These
    ''' columns must be text box columns, because e.Control is cast to a text box editing control.
    ''' </summary>
    Private Sub dgv_EditingControlShowing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles dgvIndivisual.EditingControlShowing, dgvRace.EditingControlShowing
        Dim dgv As DataGridViewEX = sender
        Dim strName As String = ""

        If dgv Is dgvIndivisual Then
            strName = "大会"
        Else
            strName = "氏名"
        End If

        If dgv.CurrentCell.ColumnIndex = dgv.Columns(strName).Index Then
            Dim c As DataGridViewTextBoxEditingControl = e.Control

            c.AutoCompleteMode = AutoCompleteMode.Suggest
            c.AutoCompleteSource = AutoCompleteSource.CustomSource
            c.AutoCompleteCustomSource = acSource1
        ElseIf dgv Is dgvIndivisual AndAlso dgv.CurrentCell.ColumnIndex = dgvIndivisual.Columns("会場").Index Then
            Dim c As DataGridViewTextBoxEditingControl = e.Control

            c.AutoCompleteMode = AutoCompleteMode.Suggest
            c.AutoCompleteSource = AutoCompleteSource.CustomSource
            c.AutoCompleteCustomSource = acSource2
        End If
    End Sub

    Private Sub dgv_RowValidating(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles dgvIndivisual.RowValidating, dgvRace.RowValidating
        Dim dgv As DataGridViewEX = sender
        Dim strName As String = ""

        If dgv Is dgvIndivisual Then
            strName = "大会"
        Else
            strName = "選手"
        End If

        ' The placeholder new row is skipped because it holds no data yet.
        If dgv.CurrentRow.IsNewRow Then Exit Sub
        ' The user cannot leave a row whose key ID is empty. Escape cancels the row.
        If dgv.CurrentRow.Cells(strName & "ID").Value Is DBNull.Value Then
            MessageBox.Show(strName & "情報の入力が完了していません。（ESCキーでキャンセル）", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            e.Cancel = True
        Else
            ' The row's key ID is kept in intKeyID when validation passes.
            If dgv.CurrentRow.Cells(strName & "ID").Value IsNot Nothing Then intKeyID = CInt(dgv.CurrentRow.Cells(strName & "ID").Value)
        End If
    End Sub
#End Region

#Region "各個人データ、選手データ レース(ラップ)関連"
    ''' <summary>
    ''' Fills default values for a new lap row. A Tag of "-1" means the record ID has not been
    ''' looked up yet. The 競技ID is found from the master column's header text, and then the 記録ID for
    ''' the meet, player and event.
    ''' </summary>
    Private Sub dgvLap_DefaultValuesNeeded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowEventArgs) Handles dgvRaceLap.DefaultValuesNeeded, dgvIndivisualLap.DefaultValuesNeeded
        Dim dgvM As DataGridViewEX
        Dim dgvS As DataGridViewEX = sender

        If dgvS.Name = "dgvIndivisualLap" Then
            dgvM = dgvIndivisual
        Else
            dgvM = dgvRace
        End If

        If dgvS.Tag.ToString() = "-1" Then
            Dim strEventID As String

            strEventID = GetIDfromName("競技DB", {"競技"}, {dgvM.Columns(dgvM.CurrentCell.ColumnIndex).HeaderText}, {GetType(String)})
            dgvS.Tag = Convert.ToString(GetValuefromSQL("SELECT 記録ID FROM 記録DB WHERE 大会ID = " & dgvM.CurrentRow.Cells("大会ID").Value.ToString() & " AND 選手ID = " & dgvM.CurrentRow.Cells("選手ID").Value.ToString() & " AND 競技ID = " & strEventID))
            ' Convert.ToString turns a missing result into "". The Tag is then reset to "-1", so
            ' the next new row tries the lookup again.
            If dgvS.Tag = "" Then
                dgvS.Tag = "-1"
            End If
        End If

        ' A new row gets the cached record ID, which may still be "-1".
        e.Row.Cells("記録ID").Value = dgvS.Tag

        If dgvS Is dgvIndivisualLap Then
            If dgvIndivisual.CurrentCell Is Nothing Then Exit Sub
            e.Row.Cells("記録").Value = dgvIndivisual.CurrentCell.Value
            ' Lap columns are named by distance. For example, if the event's distance is 400, the
            ' cell in column "400" also gets the master time. If no such column exists, only 記録 is
            ' filled.
            Dim intDistance As Integer = GetValuefromSQL("SELECT 距離 FROM 競技情報 WHERE 競技 = '" & dgvIndivisual.Columns(dgvIndivisual.CurrentCell.ColumnIndex).HeaderText.Replace("'", "''") & "'")
            If dgvS.Columns.Contains(intDistance.ToString()) Then
                e.Row.Cells(intDistance.ToString()).Value = dgvIndivisual.CurrentCell.Value
            End If
        Else
            If dgvRace.CurrentCell Is Nothing Then Exit Sub
            e.Row.Cells("記録").Value = dgvRace.CurrentCell.Value
            Dim intDistance As Integer = GetValuefromSQL("SELECT 距離 FROM 競技情報 WHERE 競技 = '" & dgvRace.Columns(dgvRace.CurrentCell.ColumnIndex).HeaderText.Replace("'", "''") & "'")
            If dgvS.Columns.Contains(intDistance.ToString()) Then
                e.Row.Cells(intDistance.ToString()).Value = dgvRace.CurrentCell.Value
            End If
        End If
    End Sub

    Private Sub dgvLap_CellBeginEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles dgvRaceLap.CellBeginEdit, dgvIndivisualLap.CellBeginEdit
        Dim dgvS As DataGridViewEX = sender

        ' Lap columns after 記録 need a race chosen in the row first.
        If e.ColumnIndex > dgvS.Columns("記録").Index And dgvS.CurrentRow.Cells("レースID").Value Is DBNull.Value Then
            MessageBox.Show("レース情報が入力されていません。入力後、記録の入力を行ってください。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            e.Cancel = True
        Else
            Dim dgvM As DataGridViewEX = Nothing
            If dgvS Is dgvIndivisualLap Then
                dgvM = dgvIndivisual
            Else
                dgvM = dgvRace
            End If

            ' Empty key and time cells are filled from the Tag and from the master grid's current
            ' cell.
            If dgvS.Rows(e.RowIndex).Cells("記録ID").Value Is DBNull.Value Then
                dgvS.Rows(e.RowIndex).Cells("記録ID").Value = dgvS.Tag
            End If

            If dgvS.Rows(e.RowIndex).Cells("記録").Value Is DBNull.Value Then
                dgvS.Rows(e.RowIndex).Cells("記録").Value = dgvM.CurrentCell.Value
            End If

            ' The last lap column is filled with the master time as well.
            If dgvS.Rows(e.RowIndex).Cells(dgvS.Columns.Count - 1).Value Is DBNull.Value Then
                dgvS.Rows(e.RowIndex).Cells(dgvS.Columns.Count - 1).Value = dgvM.CurrentCell.Value
            End If

            tsStatusLabel.Text = CANCEL_STRING
        End If
    End Sub

    Private Sub DataGridViewEX_CellEndEdit(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvDatabase.CellEndEdit, dgvRaceLap.CellEndEdit, dgvIndivisualLap.CellEndEdit, dgvIndivisual.CellEndEdit, dgvRace.CellEndEdit
        tsStatusLabel.Text = ""
    End Sub

    Private Sub dgvLap_CellParsing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellParsingEventArgs) Handles dgvRaceLap.CellParsing, dgvIndivisualLap.CellParsing
        Dim dgv As DataGridViewEX = sender
        ' The typed text is converted by GetDatabaseValue. The third argument is True only for lap
        ' columns after 記録.
        e.Value = GetDatabaseValue(e.Value, dgv.Columns(e.ColumnIndex).Name, (dgv.CurrentCell.ColumnIndex > dgv.Columns("記録").Index))
        ' An empty result is stored as DBNull.
        If e.Value = "" Then
            e.Value = DBNull.Value
        Else
            If dgv.CurrentCell.ColumnIndex > dgv.Columns("記録").Index Then
                ' In columns formatted "0:00.00", the first two characters are dropped before the
                ' value is converted to Single.
                If dgv.Columns(e.ColumnIndex).DefaultCellStyle.Format = "0:00.00" Then
                    e.Value = e.Value.ToString().Substring(2)
                End If
                e.Value = Convert.ToSingle(e.Value)
            End If
        End If
        ' ParsingApplied tells the grid that e.Value is already final and needs no further
        ' parsing.
        e.ParsingApplied = True
    End Sub

    Private Sub dgvLap_CellValidating(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles dgvRaceLap.CellValidating, dgvIndivisualLap.CellValidating
        Dim dgv As DataGridViewEX = sender

        ' Only cells the user changed are checked. The value goes through the same conversion as
        ' CellParsing, so CheckError sees the form that will be stored.
        If dgv.IsCurrentCellDirty = False Then Exit Sub

        Dim strValue As String = Convert.ToString(GetDatabaseValue(e.FormattedValue, dgv.Columns(e.ColumnIndex).Name, (dgv.CurrentCell.ColumnIndex > dgv.Columns("記録").Index)))

        Dim strErrMsg As String = CheckError(dgv.Columns(e.ColumnIndex).Name, strValue, (dgv.CurrentCell.ColumnIndex > dgv.Columns("記録").Index))

        If strErrMsg <> "" Then
            MessageBox.Show(strErrMsg, "入力エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            e.Cancel = True
        End If

        If e.Cancel Then Exit Sub
        ' Each race may appear only once per lap grid. It is compared by displayed text against
        ' every other row. When no duplicate is found, the race name is resolved into レースID.
        If dgv.CurrentCell.ColumnIndex = dgv.Columns("レース").Index Then
            For Each dgvr As DataGridViewRow In dgv.Rows
                If dgvr Is dgv.CurrentRow Then
                Else
                    If dgvr.Cells("レース").FormattedValue = e.FormattedValue Then
                        MessageBox.Show("このレースは既に一覧に存在します。（ESCキーでキャンセル）", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        e.Cancel = True
                        Exit Sub
                    End If
                End If
            Next
            dgv.CurrentRow.Cells("レースID").Value = GetIDfromName("レースマスタ", {"レース"}, {e.FormattedValue}, {GetType(String)})
        End If
    End Sub

    Private Sub dgvLap_RowValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles dgvRaceLap.RowValidating, dgvIndivisualLap.RowValidating
        Dim dgvS As DataGridViewEX = sender

        ' An empty Tag skips validation.
        If dgvS.Tag.ToString() = "" Then Exit Sub

        Dim dgvM As DataGridViewEX = Nothing
        If dgvS Is dgvIndivisualLap Then
            dgvM = dgvIndivisual
        Else
            dgvM = dgvRace
        End If

        If dgvM.CurrentCell Is Nothing Then Exit Sub
        ' intLapKeyID is reset to 0 first, so it holds the current row's race ID or stays 0.
        intLapKeyID = 0
        If dgvS.CurrentRow.Cells("レースID").Value IsNot DBNull.Value Then intLapKeyID = CInt(dgvS.CurrentRow.Cells("レースID").Value)

        If dgvS.CurrentRow.Cells("レースID").Value Is DBNull.Value Then Exit Sub
        ' Here the master column's Name is used as the 競技ID. The distance it returns names the lap
        ' column that must hold the final time.
        Dim strDistance As String = Convert.ToString(GetValuefromSQL("SELECT 距離 FROM 競技情報 WHERE 競技ID = " & dgvM.Columns(dgvM.CurrentCell.ColumnIndex).Name))

        ' A row cannot be left until its final-distance lap time is entered. Escape cancels the
        ' row.
        If dgvS.CurrentRow.Cells(strDistance).Value Is DBNull.Value Then
            MessageBox.Show("ラップタイムの最終記録が入力されていません。（ESCキーでキャンセル）", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            e.Cancel = True
        Else

        End If

    End Sub
#End Region
End Class
