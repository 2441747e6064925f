<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgSetup
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.chkViewLapFlag = New System.Windows.Forms.CheckBox
        Me.lblRowsDefaultBackColor = New System.Windows.Forms.Label
        Me.pnlRowsDefaultBackColor = New System.Windows.Forms.Panel
        Me.btnRowsDefaultBackColor = New System.Windows.Forms.Button
        Me.chkGraphXLineVisible = New System.Windows.Forms.CheckBox
        Me.chkGraphNameVisible = New System.Windows.Forms.CheckBox
        Me.chkGraphRecordVisible = New System.Windows.Forms.CheckBox
        Me.lblIndivisualView = New System.Windows.Forms.Label
        Me.clbIndivisualView = New System.Windows.Forms.CheckedListBox
        Me.lblRaceView = New System.Windows.Forms.Label
        Me.clbRaceView = New System.Windows.Forms.CheckedListBox
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'chkViewLapFlag
        '
        Me.chkViewLapFlag.AutoSize = True
        Me.chkViewLapFlag.Location = New System.Drawing.Point(16, 16)
        Me.chkViewLapFlag.Name = "chkViewLapFlag"
        Me.chkViewLapFlag.Size = New System.Drawing.Size(136, 16)
        Me.chkViewLapFlag.TabIndex = 0
        Me.chkViewLapFlag.Text = "ラップタイムを表示する"
        Me.chkViewLapFlag.UseVisualStyleBackColor = True
        '
        'lblRowsDefaultBackColor
        '
        Me.lblRowsDefaultBackColor.AutoSize = True
        Me.lblRowsDefaultBackColor.Location = New System.Drawing.Point(16, 45)
        Me.lblRowsDefaultBackColor.Name = "lblRowsDefaultBackColor"
        Me.lblRowsDefaultBackColor.Size = New System.Drawing.Size(161, 12)
        Me.lblRowsDefaultBackColor.TabIndex = 11
        Me.lblRowsDefaultBackColor.Text = "一覧の背景色（一行おき）"
        '
        'pnlRowsDefaultBackColor
        '
        Me.pnlRowsDefaultBackColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlRowsDefaultBackColor.Location = New System.Drawing.Point(184, 40)
        Me.pnlRowsDefaultBackColor.Name = "pnlRowsDefaultBackColor"
        Me.pnlRowsDefaultBackColor.Size = New System.Drawing.Size(48, 22)
        Me.pnlRowsDefaultBackColor.TabIndex = 12
        '
        'btnRowsDefaultBackColor
        '
        Me.btnRowsDefaultBackColor.Location = New System.Drawing.Point(240, 38)
        Me.btnRowsDefaultBackColor.Name = "btnRowsDefaultBackColor"
        Me.btnRowsDefaultBackColor.Size = New System.Drawing.Size(80, 25)
        Me.btnRowsDefaultBackColor.TabIndex = 1
        Me.btnRowsDefaultBackColor.Text = "変更..."
        Me.btnRowsDefaultBackColor.UseVisualStyleBackColor = True
        '
        'chkGraphXLineVisible
        '
        Me.chkGraphXLineVisible.AutoSize = True
        Me.chkGraphXLineVisible.Location = New System.Drawing.Point(16, 76)
        Me.chkGraphXLineVisible.Name = "chkGraphXLineVisible"
        Me.chkGraphXLineVisible.Size = New System.Drawing.Size(184, 16)
        Me.chkGraphXLineVisible.TabIndex = 2
        Me.chkGraphXLineVisible.Text = "グラフに月の区切り線を表示する"
        Me.chkGraphXLineVisible.UseVisualStyleBackColor = True
        '
        'chkGraphNameVisible
        '
        Me.chkGraphNameVisible.AutoSize = True
        Me.chkGraphNameVisible.Location = New System.Drawing.Point(16, 100)
        Me.chkGraphNameVisible.Name = "chkGraphNameVisible"
        Me.chkGraphNameVisible.Size = New System.Drawing.Size(172, 16)
        Me.chkGraphNameVisible.TabIndex = 3
        Me.chkGraphNameVisible.Text = "グラフに氏名と競技を表示する"
        Me.chkGraphNameVisible.UseVisualStyleBackColor = True
        '
        'chkGraphRecordVisible
        '
        Me.chkGraphRecordVisible.AutoSize = True
        Me.chkGraphRecordVisible.Location = New System.Drawing.Point(16, 124)
        Me.chkGraphRecordVisible.Name = "chkGraphRecordVisible"
        Me.chkGraphRecordVisible.Size = New System.Drawing.Size(136, 16)
        Me.chkGraphRecordVisible.TabIndex = 4
        Me.chkGraphRecordVisible.Text = "グラフに記録を表示する"
        Me.chkGraphRecordVisible.UseVisualStyleBackColor = True
        '
        'lblIndivisualView
        '
        Me.lblIndivisualView.AutoSize = True
        Me.lblIndivisualView.Location = New System.Drawing.Point(16, 156)
        Me.lblIndivisualView.Name = "lblIndivisualView"
        Me.lblIndivisualView.Size = New System.Drawing.Size(113, 12)
        Me.lblIndivisualView.TabIndex = 13
        Me.lblIndivisualView.Text = "新規選手の表示競技"
        '
        'clbIndivisualView
        '
        Me.clbIndivisualView.CheckOnClick = True
        Me.clbIndivisualView.FormattingEnabled = True
        Me.clbIndivisualView.Location = New System.Drawing.Point(16, 176)
        Me.clbIndivisualView.Name = "clbIndivisualView"
        Me.clbIndivisualView.Size = New System.Drawing.Size(200, 200)
        Me.clbIndivisualView.TabIndex = 5
        '
        'lblRaceView
        '
        Me.lblRaceView.AutoSize = True
        Me.lblRaceView.Location = New System.Drawing.Point(232, 156)
        Me.lblRaceView.Name = "lblRaceView"
        Me.lblRaceView.Size = New System.Drawing.Size(113, 12)
        Me.lblRaceView.TabIndex = 14
        Me.lblRaceView.Text = "新規大会の開催競技"
        '
        'clbRaceView
        '
        Me.clbRaceView.CheckOnClick = True
        Me.clbRaceView.FormattingEnabled = True
        Me.clbRaceView.Location = New System.Drawing.Point(232, 176)
        Me.clbRaceView.Name = "clbRaceView"
        Me.clbRaceView.Size = New System.Drawing.Size(200, 200)
        Me.clbRaceView.TabIndex = 6
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(232, 392)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(96, 25)
        Me.btnOK.TabIndex = 7
        Me.btnOK.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(336, 392)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(96, 25)
        Me.btnCancel.TabIndex = 8
        Me.btnCancel.Text = "キャンセル"
        '
        'dlgSetup
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(448, 429)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.clbRaceView)
        Me.Controls.Add(Me.lblRaceView)
        Me.Controls.Add(Me.clbIndivisualView)
        Me.Controls.Add(Me.lblIndivisualView)
        Me.Controls.Add(Me.chkGraphRecordVisible)
        Me.Controls.Add(Me.chkGraphNameVisible)
        Me.Controls.Add(Me.chkGraphXLineVisible)
        Me.Controls.Add(Me.btnRowsDefaultBackColor)
        Me.Controls.Add(Me.pnlRowsDefaultBackColor)
        Me.Controls.Add(Me.lblRowsDefaultBackColor)
        Me.Controls.Add(Me.chkViewLapFlag)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgSetup"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "設定"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents chkViewLapFlag As System.Windows.Forms.CheckBox
    Friend WithEvents lblRowsDefaultBackColor As System.Windows.Forms.Label
    Friend WithEvents pnlRowsDefaultBackColor As System.Windows.Forms.Panel
    Friend WithEvents btnRowsDefaultBackColor As System.Windows.Forms.Button
    Friend WithEvents chkGraphXLineVisible As System.Windows.Forms.CheckBox
    Friend WithEvents chkGraphNameVisible As System.Windows.Forms.CheckBox
    Friend WithEvents chkGraphRecordVisible As System.Windows.Forms.CheckBox
    Friend WithEvents lblIndivisualView As System.Windows.Forms.Label
    Friend WithEvents clbIndivisualView As System.Windows.Forms.CheckedListBox
    Friend WithEvents lblRaceView As System.Windows.Forms.Label
    Friend WithEvents clbRaceView As System.Windows.Forms.CheckedListBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
