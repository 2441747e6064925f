''' <summary>
''' Shows a DataTable in a read-only, full-row grid in one of three modes chosen from the first
''' column's header: import errors, an auto-registration report, or a candidate picker. The mode is
''' kept only as the caption Text, which Load and FormClosing compare with literal strings to show
''' the export or new button and to check the selection. User-started closes are refused until the
''' OK or New button sets EndFlag.
''' </summary>
Public Class dlgSelectObject

    ''' <summary>
    ''' Set only by the OK and New buttons; while it is False, FormClosing cancels any close the
    ''' user starts.
    ''' </summary>
    Private EndFlag As Boolean
    Private Table As DataTable
    Public Sub New(ByVal dt As DataTable)

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。

        Table = dt
        ' A first column whose header holds neither marker falls to selection mode, which reads
        ' Columns(1) and so needs at least two columns.
        If Table.Columns(0).ColumnName.Contains("エラー") Then
            'インポートの場合
            Text = "インポートエラー"
            lblInfo1.Text = Table.Rows.Count & " 件のエラーが確認されました。"
            lblInfo2.Text = "内容を確認し、ファイルを更新して再度インポートを行ってください。"
        ElseIf Table.Columns(0).ColumnName.Contains("登録データ") Then
            Text = "自動登録"
            lblInfo1.Text = Table.Rows.Count & " 件のデータの自動登録を行いました。"
            lblInfo2.Text = "以下がその内容です。"
        Else
            'インデックスの場合"
            Text = "選択"
            Dim strEntry As String = Table.Columns(1).ColumnName
            lblInfo1.Text = Table.Rows.Count & " 件の候補が見つかりました。"
            lblInfo2.Text = "対象となる" & strEntry & "を選択し、OKボタンを押してください。新しい" & strEntry & "として登録する場合は新規作成ボタンを押してください。"

        End If

        dgvSelectObject.AllowUserToAddRows = False
        dgvSelectObject.AllowUserToDeleteRows = False
        dgvSelectObject.AllowUserToResizeRows = False
        dgvSelectObject.RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing
        dgvSelectObject.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        dgvSelectObject.ShowEditingIcon = False
        dgvSelectObject.ReadOnly = True
        dgvSelectObject.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
        dgvSelectObject.SelectionMode = DataGridViewSelectionMode.FullRowSelect
    End Sub

    Private Sub dlgSelectObject_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        dgvSelectObject.DataSource = Table

        'カラムの設定
        For i As Integer = 0 To dgvSelectObject.Columns.Count - 1
            dgvSelectObject.SetDataGridViewColumn(i)
            ' Puts the current cell on the first visible column of row 0, so a hidden leading
            ' column never takes focus.
            If dgvSelectObject.Rows.Count <> 0 And dgvSelectObject.CurrentCell Is Nothing And dgvSelectObject.Columns(i).Visible Then
                dgvSelectObject.CurrentCell = dgvSelectObject.Rows(0).Cells(i)
            End If
        Next

        btnExport.Visible = (Text = "インポートエラー")
        btnNew.Visible = (Text = "選択")
        dgvSelectObject.StandardTab = True
        EndFlag = False
    End Sub
    Private Sub dlgSelectObject_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' With no current row in selection mode, OK shows an error and stays open; any other
        ' result returns at once, which also skips the EndFlag check below.
        If Text = "選択" AndAlso dgvSelectObject.CurrentRow Is Nothing Then
            If DialogResult <> Windows.Forms.DialogResult.OK Then
                Return
            End If
            MessageBox.Show("対象を選択してください。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            e.Cancel = True
        End If

        If e.CloseReason = CloseReason.UserClosing And Not EndFlag Then
            e.Cancel = True
        End If

    End Sub

    Private Sub btnExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExport.Click
        ' The name joins the caption, six yyMMdd digits and .xls; a False result from FileExport
        ' ends here without the message.
        Dim strFileName As String = Text & Now.ToString("yyMMdd") & ".xls"
        If Not FileExport(dgvSelectObject, strFileName) Then Return
        MessageBox.Show("デスクトップにExcelファイル " & strFileName & " を出力しました。", "エクスポート")
    End Sub

    Private Sub btnNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNew.Click
        EndFlag = True
        ' New closes with Cancel, the same result the caller gets from any other non-OK close.
        DialogResult = Windows.Forms.DialogResult.Cancel
        Close()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        EndFlag = True
        DialogResult = Windows.Forms.DialogResult.OK
        Close()
    End Sub
End Class
