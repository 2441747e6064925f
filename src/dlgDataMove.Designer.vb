<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgDataMove
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnDataMove = New System.Windows.Forms.Button
        Me.cbSelect1 = New System.Windows.Forms.ComboBox
        Me.cbSelect2 = New System.Windows.Forms.ComboBox
        Me.lblDataMove = New System.Windows.Forms.Label
        Me.chkDeleteTarget = New System.Windows.Forms.CheckBox
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(256, 48)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(88, 25)
        Me.btnCancel.TabIndex = 5
        Me.btnCancel.Text = "キャンセル"
        '
        'btnDataMove
        '
        Me.btnDataMove.Location = New System.Drawing.Point(256, 16)
        Me.btnDataMove.Name = "btnDataMove"
        Me.btnDataMove.Size = New System.Drawing.Size(88, 25)
        Me.btnDataMove.TabIndex = 4
        Me.btnDataMove.Text = "移動"
        '
        'cbSelect1
        '
        Me.cbSelect1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbSelect1.FormattingEnabled = True
        Me.cbSelect1.Location = New System.Drawing.Point(16, 40)
        Me.cbSelect1.Name = "cbSelect1"
        Me.cbSelect1.Size = New System.Drawing.Size(216, 20)
        Me.cbSelect1.TabIndex = 1
        '
        'cbSelect2
        '
        Me.cbSelect2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbSelect2.FormattingEnabled = True
        Me.cbSelect2.Location = New System.Drawing.Point(16, 72)
        Me.cbSelect2.Name = "cbSelect2"
        Me.cbSelect2.Size = New System.Drawing.Size(216, 20)
        Me.cbSelect2.TabIndex = 2
        '
        'lblDataMove
        '
        Me.lblDataMove.AutoSize = True
        Me.lblDataMove.Location = New System.Drawing.Point(16, 16)
        Me.lblDataMove.Name = "lblDataMove"
        Me.lblDataMove.Size = New System.Drawing.Size(0, 12)
        Me.lblDataMove.TabIndex = 15
        '
        'chkDeleteTarget
        '
        Me.chkDeleteTarget.AutoSize = True
        Me.chkDeleteTarget.Location = New System.Drawing.Point(16, 112)
        Me.chkDeleteTarget.Name = "chkDeleteTarget"
        Me.chkDeleteTarget.Size = New System.Drawing.Size(15, 14)
        Me.chkDeleteTarget.TabIndex = 3
        Me.chkDeleteTarget.UseVisualStyleBackColor = True
        '
        'dlgDataMove
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(361, 144)
        Me.Controls.Add(Me.chkDeleteTarget)
        Me.Controls.Add(Me.lblDataMove)
        Me.Controls.Add(Me.cbSelect2)
        Me.Controls.Add(Me.cbSelect1)
        Me.Controls.Add(Me.btnDataMove)
        Me.Controls.Add(Me.btnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgDataMove"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "データ移動"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnDataMove As System.Windows.Forms.Button
    Friend WithEvents cbSelect1 As System.Windows.Forms.ComboBox
    Friend WithEvents cbSelect2 As System.Windows.Forms.ComboBox
    Friend WithEvents lblDataMove As System.Windows.Forms.Label
    Friend WithEvents chkDeleteTarget As System.Windows.Forms.CheckBox
End Class
