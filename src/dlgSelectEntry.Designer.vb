<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgSelectEntry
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
        Me.btnSelectEntry1 = New System.Windows.Forms.Button
        Me.btnSelectEntry2 = New System.Windows.Forms.Button
        Me.btnSelectEntry3 = New System.Windows.Forms.Button
        Me.lblSelectEntry = New System.Windows.Forms.Label
        Me.pnlSelectEntry = New System.Windows.Forms.Panel
        Me.pbSelectEntry = New System.Windows.Forms.PictureBox
        Me.pnlSelectEntry.SuspendLayout()
        CType(Me.pbSelectEntry, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnSelectEntry1
        '
        Me.btnSelectEntry1.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnSelectEntry1.Location = New System.Drawing.Point(16, 8)
        Me.btnSelectEntry1.Name = "btnSelectEntry1"
        Me.btnSelectEntry1.Size = New System.Drawing.Size(128, 24)
        Me.btnSelectEntry1.TabIndex = 0
        Me.btnSelectEntry1.UseVisualStyleBackColor = True
        '
        'btnSelectEntry2
        '
        Me.btnSelectEntry2.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnSelectEntry2.Location = New System.Drawing.Point(160, 8)
        Me.btnSelectEntry2.Name = "btnSelectEntry2"
        Me.btnSelectEntry2.Size = New System.Drawing.Size(128, 24)
        Me.btnSelectEntry2.TabIndex = 1
        Me.btnSelectEntry2.UseVisualStyleBackColor = True
        '
        'btnSelectEntry3
        '
        Me.btnSelectEntry3.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnSelectEntry3.Location = New System.Drawing.Point(304, 8)
        Me.btnSelectEntry3.Name = "btnSelectEntry3"
        Me.btnSelectEntry3.Size = New System.Drawing.Size(128, 24)
        Me.btnSelectEntry3.TabIndex = 2
        Me.btnSelectEntry3.UseVisualStyleBackColor = True
        '
        'lblSelectEntry
        '
        Me.lblSelectEntry.AutoSize = True
        Me.lblSelectEntry.Location = New System.Drawing.Point(64, 16)
        Me.lblSelectEntry.Name = "lblSelectEntry"
        Me.lblSelectEntry.Size = New System.Drawing.Size(0, 12)
        Me.lblSelectEntry.TabIndex = 3
        '
        'pnlSelectEntry
        '
        Me.pnlSelectEntry.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.pnlSelectEntry.Controls.Add(Me.btnSelectEntry3)
        Me.pnlSelectEntry.Controls.Add(Me.btnSelectEntry2)
        Me.pnlSelectEntry.Controls.Add(Me.btnSelectEntry1)
        Me.pnlSelectEntry.Location = New System.Drawing.Point(16, 48)
        Me.pnlSelectEntry.Name = "pnlSelectEntry"
        Me.pnlSelectEntry.Size = New System.Drawing.Size(450, 40)
        Me.pnlSelectEntry.TabIndex = 4
        '
        'pbSelectEntry
        '
        Me.pbSelectEntry.Location = New System.Drawing.Point(16, 8)
        Me.pbSelectEntry.Name = "pbSelectEntry"
        Me.pbSelectEntry.Size = New System.Drawing.Size(32, 24)
        Me.pbSelectEntry.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbSelectEntry.TabIndex = 5
        Me.pbSelectEntry.TabStop = False
        '
        'dlgSelectEntry
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(482, 98)
        Me.Controls.Add(Me.pbSelectEntry)
        Me.Controls.Add(Me.pnlSelectEntry)
        Me.Controls.Add(Me.lblSelectEntry)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgSelectEntry"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "選択"
        Me.pnlSelectEntry.ResumeLayout(False)
        CType(Me.pbSelectEntry, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnSelectEntry1 As System.Windows.Forms.Button
    Friend WithEvents btnSelectEntry2 As System.Windows.Forms.Button
    Friend WithEvents btnSelectEntry3 As System.Windows.Forms.Button
    Friend WithEvents lblSelectEntry As System.Windows.Forms.Label
    Friend WithEvents pnlSelectEntry As System.Windows.Forms.Panel
    Friend WithEvents pbSelectEntry As System.Windows.Forms.PictureBox
End Class
