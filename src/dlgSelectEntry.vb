''' <summary>
''' A modal prompt asking how changed information about the item named by strTarget should be
''' applied. Each of its three buttons closes the form with a distinct DialogResult for the caller
''' to inspect after ShowDialog.
''' </summary>
Public Class dlgSelectEntry

    Public Sub New(ByVal strTarget As String)

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        lblSelectEntry.Text = strTarget & "の情報が変更されました。適用する方法を選択してください。"
        btnSelectEntry1.Text = "新規" & strTarget & "として登録"
        btnSelectEntry2.Text = "既存" & strTarget & "の情報を変更"
        btnSelectEntry3.Text = "登録をキャンセル"
    End Sub

    Private Sub dlgSelectEntry_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        pbSelectEntry.SizeMode = PictureBoxSizeMode.AutoSize
        pbSelectEntry.Image = SystemIcons.Question.ToBitmap
    End Sub

    Private Sub btnSelectEntry1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectEntry1.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnSelectEntry2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectEntry2.Click
        ' Abort stands for "change the existing entry", so callers must tell apart OK (register as
        ' new), Abort (update existing) and Cancel (abandon registration).
        Me.DialogResult = Windows.Forms.DialogResult.Abort
        Me.Close()
    End Sub

    Private Sub btnSelectEntry3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectEntry3.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
End Class
