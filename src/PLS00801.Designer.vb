Partial Class PLS00801
	Inherits System.Windows.Forms.Form
	'フォームが Dispose をオーバーライドしてコンポーネント一覧をクリーンアップします。
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Windows フォーム デザイナで必要です。
	Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
	'注意: 以下のプロシージャは Windows フォーム デザイナで必要です。
	'Windows フォーム デザイナを使用して変更できます。
	'コード エディタを使って変更しないでください。
    Public WithEvents Can As System.Windows.Forms.Button
    Public WithEvents Meisai As System.Windows.Forms.ListView
    Public WithEvents KubunName As System.Windows.Forms.Label
    Public WithEvents KubunNo As System.Windows.Forms.Label
	Friend WithEvents C_NAME_CD As System.Windows.Forms.ColumnHeader
	Friend WithEvents C_NAME_DESC As System.Windows.Forms.ColumnHeader
	Friend WithEvents C_NAME_KANA As System.Windows.Forms.ColumnHeader
	'注意: 以下のプロシージャは Windows フォーム デザイナで必要です。
	'Windows フォーム デザイナを使用して変更できます。
	'コード エディタを使って変更しないでください。
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Can = New System.Windows.Forms.Button
        Me.Meisai = New System.Windows.Forms.ListView
        Me.C_NAME_CD = New System.Windows.Forms.ColumnHeader
        Me.C_NAME_DESC = New System.Windows.Forms.ColumnHeader
        Me.C_NAME_KANA = New System.Windows.Forms.ColumnHeader
        Me.KubunName = New System.Windows.Forms.Label
        Me.KubunNo = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'Can
        '
        Me.Can.BackColor = System.Drawing.SystemColors.Control
        Me.Can.Cursor = System.Windows.Forms.Cursors.Default
        Me.Can.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Can.Location = New System.Drawing.Point(317, 461)
        Me.Can.Name = "Can"
        Me.Can.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Can.Size = New System.Drawing.Size(83, 30)
        Me.Can.TabIndex = 3
        Me.Can.Text = "Can"
        Me.Can.UseVisualStyleBackColor = False
        '
        'Meisai
        '
        Me.Meisai.AllowColumnReorder = True
        Me.Meisai.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.C_NAME_CD, Me.C_NAME_DESC, Me.C_NAME_KANA})
        Me.Meisai.FullRowSelect = True
        Me.Meisai.Location = New System.Drawing.Point(5, 48)
        Me.Meisai.MultiSelect = False
        Me.Meisai.Name = "Meisai"
        Me.Meisai.Size = New System.Drawing.Size(395, 400)
        Me.Meisai.TabIndex = 0
        Me.Meisai.UseCompatibleStateImageBehavior = False
        Me.Meisai.View = System.Windows.Forms.View.Details
        '
        'C_NAME_CD
        '
        Me.C_NAME_CD.Text = "C_NAME_CD"
        '
        'C_NAME_DESC
        '
        Me.C_NAME_DESC.Text = "C_NAME_DESC"
        '
        'C_NAME_KANA
        '
        Me.C_NAME_KANA.Text = "C_NAME_KANA"
        '
        'KubunName
        '
        Me.KubunName.BackColor = System.Drawing.SystemColors.Control
        Me.KubunName.Cursor = System.Windows.Forms.Cursors.Default
        Me.KubunName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.KubunName.Location = New System.Drawing.Point(83, 12)
        Me.KubunName.Name = "KubunName"
        Me.KubunName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.KubunName.Size = New System.Drawing.Size(317, 21)
        Me.KubunName.TabIndex = 2
        '
        'KubunNo
        '
        Me.KubunNo.BackColor = System.Drawing.SystemColors.Control
        Me.KubunNo.Cursor = System.Windows.Forms.Cursors.Default
        Me.KubunNo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.KubunNo.Location = New System.Drawing.Point(5, 12)
        Me.KubunNo.Name = "KubunNo"
        Me.KubunNo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.KubunNo.Size = New System.Drawing.Size(68, 21)
        Me.KubunNo.TabIndex = 1
        '
        'PLS00801
        '
        Me.ClientSize = New System.Drawing.Size(407, 495)
        Me.ControlBox = False
        Me.Controls.Add(Me.Can)
        Me.Controls.Add(Me.Meisai)
        Me.Controls.Add(Me.KubunName)
        Me.Controls.Add(Me.KubunNo)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(786, 219)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PLS00801"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Name Information Search"
        Me.ResumeLayout(False)

    End Sub
End Class
