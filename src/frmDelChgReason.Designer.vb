<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDelChgReason
#Region "バックアップ情報を生成するための Windows フォーム デザイナ サポート コード"

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.I_REASON = New System.Windows.Forms.TextBox()
        Me.I_DETAIL = New System.Windows.Forms.TextBox()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.L_REASON = New System.Windows.Forms.Label()
        Me.L_DETAIL = New System.Windows.Forms.Label()
        Me.H_REASON = New System.Windows.Forms.Button()
        Me.D_REASON = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(363, 235)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(83, 29)
        Me.cmdOK.TabIndex = 3
        Me.cmdOK.Text = "cmdOK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'I_REASON
        '
        Me.I_REASON.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.I_REASON.Location = New System.Drawing.Point(90, 8)
        Me.I_REASON.MaxLength = 6
        Me.I_REASON.Name = "I_REASON"
        Me.I_REASON.Size = New System.Drawing.Size(88, 22)
        Me.I_REASON.TabIndex = 0
        '
        'I_DETAIL
        '
        Me.I_DETAIL.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.I_DETAIL.Location = New System.Drawing.Point(91, 36)
        Me.I_DETAIL.MaxLength = 2000
        Me.I_DETAIL.Multiline = True
        Me.I_DETAIL.Name = "I_DETAIL"
        Me.I_DETAIL.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.I_DETAIL.Size = New System.Drawing.Size(444, 191)
        Me.I_DETAIL.TabIndex = 2
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(452, 235)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(83, 29)
        Me.cmdCancel.TabIndex = 4
        Me.cmdCancel.Text = "cmdCancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'L_REASON
        '
        Me.L_REASON.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.L_REASON.Location = New System.Drawing.Point(10, 8)
        Me.L_REASON.Name = "L_REASON"
        Me.L_REASON.Size = New System.Drawing.Size(74, 20)
        Me.L_REASON.TabIndex = 6
        Me.L_REASON.Text = "L_REASON"
        Me.L_REASON.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'L_DETAIL
        '
        Me.L_DETAIL.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.L_DETAIL.Location = New System.Drawing.Point(10, 38)
        Me.L_DETAIL.Name = "L_DETAIL"
        Me.L_DETAIL.Size = New System.Drawing.Size(74, 20)
        Me.L_DETAIL.TabIndex = 7
        Me.L_DETAIL.Text = "L_DETAIL"
        Me.L_DETAIL.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'H_REASON
        '
        Me.H_REASON.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.H_REASON.Location = New System.Drawing.Point(182, 8)
        Me.H_REASON.Name = "H_REASON"
        Me.H_REASON.Size = New System.Drawing.Size(21, 21)
        Me.H_REASON.TabIndex = 1
        Me.H_REASON.Text = "?"
        Me.H_REASON.UseVisualStyleBackColor = True
        '
        'D_REASON
        '
        Me.D_REASON.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.D_REASON.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.D_REASON.Location = New System.Drawing.Point(206, 8)
        Me.D_REASON.Name = "D_REASON"
        Me.D_REASON.Size = New System.Drawing.Size(328, 22)
        Me.D_REASON.TabIndex = 9
        Me.D_REASON.Text = "D_REASON"
        Me.D_REASON.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'frmDelChgReason
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.ClientSize = New System.Drawing.Size(545, 272)
        Me.ControlBox = False
        Me.Controls.Add(Me.D_REASON)
        Me.Controls.Add(Me.H_REASON)
        Me.Controls.Add(Me.L_DETAIL)
        Me.Controls.Add(Me.L_REASON)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.I_DETAIL)
        Me.Controls.Add(Me.I_REASON)
        Me.Controls.Add(Me.cmdOK)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "frmDelChgReason"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmDelChgReason"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents I_REASON As System.Windows.Forms.TextBox
    Friend WithEvents I_DETAIL As System.Windows.Forms.TextBox
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents L_REASON As System.Windows.Forms.Label
    Friend WithEvents L_DETAIL As System.Windows.Forms.Label
    Friend WithEvents H_REASON As System.Windows.Forms.Button
    Friend WithEvents D_REASON As System.Windows.Forms.Label
#End Region
End Class
