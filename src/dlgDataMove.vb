''' <summary>
''' A dialog that moves every record in 記録DB from one player or tournament, taken from the calling
''' ListBox, onto another chosen in cbSelect2, and can then delete the source master rows. The
''' constructor stores the list's name, caption and selected ID, and every later branch keys off
''' that stored name. Load binds both combo boxes, and cbSelect1's handlers narrow cbSelect2 through
''' its DataTable's DefaultView.RowFilter, by group for players and by calendar year for
''' tournaments. The move button first scans 記録情報 for clashing rows and writes nothing if it finds
''' any; otherwise it runs the UPDATE and optional DELETEs.
''' </summary>
Public Class dlgDataMove

    Dim strName As String = ""

    Public Sub New(ByVal lb As ListBox)
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        strName = lb.Name
        lblDataMove.Text = lb.Text & "　→"
        ' The source ID is kept in the label's Tag and read back later both in the conflict
        ' filters and as the @oldID parameter.
        lblDataMove.Tag = lb.SelectedValue
        chkDeleteTarget.Text = "移動後、移動元（ " & lb.Text & " ）を削除"
    End Sub

    Private Sub dlgDataMove_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If strName = "lbIndivisualName" Then
            ' 個人名リストから呼ばれる場合
            cbSelect2.DisplayMember = "氏名"
            cbSelect2.ValueMember = "選手ID"
            ' cbSelect2 is bound before cbSelect1 because binding cbSelect1 can raise its
            ' selection events, whose handler reads cbSelect2.DataSource to apply the group
            ' filter.
            cbSelect2.DataSource = GetTableFromName("選手マスタ")
            cbSelect1.DisplayMember = "グループ"
            cbSelect1.ValueMember = "グループID"
            cbSelect1.DataSource = GetTableFromName("グループマスタ")
        Else
            ' 大会リストから呼ばれる場合
            Dim dt As DataTable = GetTableFromSQL("SELECT * FROM 大会マスタ ORDER BY 日付")
            cbSelect2.DisplayMember = "大会"
            cbSelect2.ValueMember = "大会ID"
            cbSelect2.DataSource = dt
            ' Rows are ordered by 日付, so the first and last rows give the year range; dates in
            ' 2018 and 2021 produce the four items "2018 年" through "2021 年".
            Dim iStart As Integer = Convert.ToDateTime(dt.Rows(0)("日付")).Year
            Dim iEnd As Integer = Convert.ToDateTime(dt.Rows(dt.Rows.Count - 1)("日付")).Year
            For i As Integer = iStart To iEnd
                cbSelect1.Items.Add(i.ToString & " 年")
            Next
            ' Selecting the first year raises SelectedIndexChanged, which filters cbSelect2 to
            ' that year's tournaments as soon as the form opens.
            cbSelect1.SelectedIndex = 0
        End If
    End Sub
    Private Sub dlgDataMove_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        Me.Dispose()
    End Sub

    Private Sub btnDataMove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDataMove.Click
        ' A year or group with no entries leaves no target to move to.
        If cbSelect2.SelectedValue Is Nothing Then Exit Sub
        If MessageBox.Show(lblDataMove.Text.Replace("　→", "") & " から " & cbSelect2.Text & " へデータを移動します。", "データ移動", MessageBoxButtons.OKCancel, MessageBoxIcon.Information) = Windows.Forms.DialogResult.Cancel Then Exit Sub
        '
        Dim dt As DataTable = GetTableFromName("記録情報")
        If strName = "lbIndivisualName" Then
            ' 選手データの場合
            Dim dra() As DataRow = dt.Select("選手ID = " & lblDataMove.Tag.ToString)
            For Each dr As DataRow In dra
                ' A clash is an existing target row with the same 大会ID and 競技ID as a source row.
                ' The first clash found aborts the move before any database write.
                Dim drcm() As DataRow = dt.Select("大会ID = " & dr("大会ID").ToString & " AND 選手ID = " & cbSelect2.SelectedValue.ToString & " AND 競技ID = " & dr("競技ID").ToString)
                If drcm.Length > 0 Then
                    ' The event name is looked up only so the error message can show it.
                    Dim strKyogi As String = GetValuefromSQL("SELECT 競技 FROM 競技DB WHERE 競技ID = " & dr("競技ID").ToString)
                    MessageBox.Show("移動先に以下のデータが既に登録されています。" & vbCrLf & vbCrLf & _
                            "大会 " & dr("大会").ToString & vbCrLf & _
                            "競技 " & strKyogi, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End If
            Next
            ' DBを更新
            Using cn As New OleDb.OleDbConnection(Provider)
                Using cm As OleDb.OleDbCommand = cn.CreateCommand
                    cn.Open()
                    ' 記録DB更新
                    cm.CommandText = "UPDATE 記録DB SET 選手ID = ? WHERE 選手ID = ?"
                    cm.Parameters.AddWithValue("@newID", cbSelect2.SelectedValue)
                    cm.Parameters.AddWithValue("@oldID", lblDataMove.Tag)
                    cm.ExecuteNonQuery()
                    If chkDeleteTarget.Checked = True Then
                        ' 移動元を削除
                        cm.Parameters.Clear()
                        cm.Parameters.AddWithValue("@oldID", lblDataMove.Tag)
                        cm.CommandText = "DELETE FROM 選手マスタ WHERE 選手ID = ?"
                        cm.ExecuteNonQuery()
                        cm.CommandText = "DELETE FROM 表示競技DB WHERE 選手ID = ?"
                        cm.ExecuteNonQuery()
                    End If
                    cn.Close()
                End Using
            End Using
        Else
            ' 大会データの場合
            Dim dra() As DataRow = dt.Select("大会ID = " & lblDataMove.Tag.ToString)
            For Each dr As DataRow In dra
                ' This mirrors the player check: a clash is a row for the same player and event
                ' already under the target tournament.
                Dim drcm() As DataRow = dt.Select("選手ID = " & dr("選手ID").ToString & " AND 大会ID = " & cbSelect2.SelectedValue.ToString & " AND 競技ID = " & dr("競技ID").ToString)
                If drcm.Length > 0 Then
                    Dim strKyogi As String = GetValuefromSQL("SELECT 競技 FROM 競技DB WHERE 競技ID = " & dr("競技ID").ToString)
                    MessageBox.Show("移動先に以下のデータが既に登録されています。" & vbCrLf & vbCrLf & _
                            "選手 " & dr("氏名").ToString & vbCrLf & _
                            "競技 " & strKyogi, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End If
            Next
            ' DBを更新
            Using cn As New OleDb.OleDbConnection(Provider)
                Using cm As OleDb.OleDbCommand = cn.CreateCommand
                    cn.Open()
                    ' 記録DB更新
                    cm.CommandText = "UPDATE 記録DB SET 大会ID = ? WHERE 大会ID = ?"
                    cm.Parameters.AddWithValue("@newID", cbSelect2.SelectedValue)
                    cm.Parameters.AddWithValue("@oldID", lblDataMove.Tag)
                    cm.ExecuteNonQuery()
                    If chkDeleteTarget.Checked = True Then
                        ' 移動元を削除
                        cm.Parameters.Clear()
                        cm.Parameters.AddWithValue("@oldID", lblDataMove.Tag)
                        cm.CommandText = "DELETE FROM 大会マスタ WHERE 大会ID = ?"
                        cm.ExecuteNonQuery()
                        cm.CommandText = "DELETE FROM 開催競技DB WHERE 大会ID = ?"
                        cm.ExecuteNonQuery()
                    End If
                    cn.Close()
                End Using
            End Using
        End If
        '
        MessageBox.Show("データの移動が完了しました。", "データ移動")
        ' OK tells the caller that records were moved.
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub cbSelect1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbSelect1.SelectedIndexChanged
        If strName = "lbIndivisualName" Then
            ' 個人データの場合
        Else
            ' 大会データの場合
            Dim dt As DataTable = cbSelect2.DataSource
            ' The year is recovered from the item text. For "2019 年" this gives 2019, and the
            ' filter keeps dates from #2019/1/1# up to, but not including, #2020/1/1#.
            Dim iYear As Integer = Convert.ToInt32(cbSelect1.Text.Replace(" 年", ""))
            dt.DefaultView.RowFilter = "日付 >= #" & iYear.ToString & "/1/1# AND 日付 < #" & (iYear + 1).ToString & "/1/1#"
        End If
    End Sub

    Private Sub cbSelect1_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbSelect1.SelectedValueChanged
        If strName = "lbRaceName" Then
        Else
            If cbSelect1.SelectedValue Is Nothing Then Exit Sub
            Dim dt As DataTable = cbSelect2.DataSource
            ' cbSelect2 then shows only the players whose グループID matches the selected group; the
            ' check above skips the moment before cbSelect1 has a bound value.
            dt.DefaultView.RowFilter = "グループID = " & cbSelect1.SelectedValue.ToString
        End If
    End Sub
End Class
