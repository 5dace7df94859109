<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDataType
#Region "Windows フォーム デザイナによって生成されたコード "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'この呼び出しは、Windows フォーム デザイナで必要です。
		InitializeComponent()
	End Sub
	'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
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
	Public WithEvents _Label1_12 As System.Windows.Forms.Label
	Public WithEvents _Label1_11 As System.Windows.Forms.Label
	Public WithEvents _Label1_10 As System.Windows.Forms.Label
	Public WithEvents _Label1_9 As System.Windows.Forms.Label
	Public WithEvents _Label1_8 As System.Windows.Forms.Label
	Public WithEvents _Label1_7 As System.Windows.Forms.Label
	Public WithEvents _Label1_6 As System.Windows.Forms.Label
	Public WithEvents _Label1_5 As System.Windows.Forms.Label
	Public WithEvents _Label1_4 As System.Windows.Forms.Label
	Public WithEvents _Label1_3 As System.Windows.Forms.Label
	Public WithEvents _Label1_2 As System.Windows.Forms.Label
	Public WithEvents _Label1_1 As System.Windows.Forms.Label
	Public WithEvents _Label1_0 As System.Windows.Forms.Label
	Public WithEvents Label1 As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
	'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
	'Windows フォーム デザイナを使用して変更できます。
	'コード エディタを使って変更しないでください。
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me._Label1_12 = New System.Windows.Forms.Label
		Me._Label1_11 = New System.Windows.Forms.Label
		Me._Label1_10 = New System.Windows.Forms.Label
		Me._Label1_9 = New System.Windows.Forms.Label
		Me._Label1_8 = New System.Windows.Forms.Label
		Me._Label1_7 = New System.Windows.Forms.Label
		Me._Label1_6 = New System.Windows.Forms.Label
		Me._Label1_5 = New System.Windows.Forms.Label
		Me._Label1_4 = New System.Windows.Forms.Label
		Me._Label1_3 = New System.Windows.Forms.Label
		Me._Label1_2 = New System.Windows.Forms.Label
		Me._Label1_1 = New System.Windows.Forms.Label
		Me._Label1_0 = New System.Windows.Forms.Label
		Me.Label1 = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(components)
		CType(Me.Label1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		Me._Label1_12.BackColor = System.Drawing.SystemColors.Control
		Me._Label1_12.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me._Label1_12.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label1_12.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Label1.SetIndex(Me._Label1_12, CType(12, Short))
		Me._Label1_12.Location = New System.Drawing.Point(0, 0)
		Me._Label1_12.Name = "_Label1_12"
		Me._Label1_12.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label1_12.Size = New System.Drawing.Size(337, 17)
		Me._Label1_12.TabIndex = 12
		Me._Label1_12.Text = "Cancel"
		Me._Label1_12.TextAlign = System.Drawing.ContentAlignment.TopCenter
		Me._Label1_11.BackColor = System.Drawing.SystemColors.Control
		Me._Label1_11.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me._Label1_11.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label1_11.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Label1.SetIndex(Me._Label1_11, CType(11, Short))
		Me._Label1_11.Location = New System.Drawing.Point(224, 64)
		Me._Label1_11.Name = "_Label1_11"
		Me._Label1_11.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label1_11.Size = New System.Drawing.Size(113, 17)
		Me._Label1_11.TabIndex = 11
		Me._Label1_11.Text = " String"
		Me._Label1_10.BackColor = System.Drawing.SystemColors.Control
		Me._Label1_10.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me._Label1_10.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label1_10.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Label1.SetIndex(Me._Label1_10, CType(10, Short))
		Me._Label1_10.Location = New System.Drawing.Point(112, 64)
		Me._Label1_10.Name = "_Label1_10"
		Me._Label1_10.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label1_10.Size = New System.Drawing.Size(113, 17)
		Me._Label1_10.TabIndex = 10
		Me._Label1_10.Text = " 32Bit(BCD)"
		Me._Label1_9.BackColor = System.Drawing.SystemColors.Control
		Me._Label1_9.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me._Label1_9.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label1_9.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Label1.SetIndex(Me._Label1_9, CType(9, Short))
		Me._Label1_9.Location = New System.Drawing.Point(0, 64)
		Me._Label1_9.Name = "_Label1_9"
		Me._Label1_9.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label1_9.Size = New System.Drawing.Size(113, 17)
		Me._Label1_9.TabIndex = 9
		Me._Label1_9.Text = " 16Bit(BCD)"
		Me._Label1_8.BackColor = System.Drawing.SystemColors.Control
		Me._Label1_8.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me._Label1_8.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label1_8.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Label1.SetIndex(Me._Label1_8, CType(8, Short))
		Me._Label1_8.Location = New System.Drawing.Point(224, 48)
		Me._Label1_8.Name = "_Label1_8"
		Me._Label1_8.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label1_8.Size = New System.Drawing.Size(113, 17)
		Me._Label1_8.TabIndex = 8
		Me._Label1_8.Text = " Double"
		Me._Label1_7.BackColor = System.Drawing.SystemColors.Control
		Me._Label1_7.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me._Label1_7.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label1_7.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Label1.SetIndex(Me._Label1_7, CType(7, Short))
		Me._Label1_7.Location = New System.Drawing.Point(112, 48)
		Me._Label1_7.Name = "_Label1_7"
		Me._Label1_7.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label1_7.Size = New System.Drawing.Size(113, 17)
		Me._Label1_7.TabIndex = 7
		Me._Label1_7.Text = " 32Bit(HEX)"
		Me._Label1_6.BackColor = System.Drawing.SystemColors.Control
		Me._Label1_6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me._Label1_6.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label1_6.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Label1.SetIndex(Me._Label1_6, CType(6, Short))
		Me._Label1_6.Location = New System.Drawing.Point(0, 48)
		Me._Label1_6.Name = "_Label1_6"
		Me._Label1_6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label1_6.Size = New System.Drawing.Size(113, 17)
		Me._Label1_6.TabIndex = 6
		Me._Label1_6.Text = " 16Bit(HEX)"
		Me._Label1_5.BackColor = System.Drawing.SystemColors.Control
		Me._Label1_5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me._Label1_5.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label1_5.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Label1.SetIndex(Me._Label1_5, CType(5, Short))
		Me._Label1_5.Location = New System.Drawing.Point(224, 32)
		Me._Label1_5.Name = "_Label1_5"
		Me._Label1_5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label1_5.Size = New System.Drawing.Size(113, 17)
		Me._Label1_5.TabIndex = 5
		Me._Label1_5.Text = " Float"
		Me._Label1_4.BackColor = System.Drawing.SystemColors.Control
		Me._Label1_4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me._Label1_4.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label1_4.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Label1.SetIndex(Me._Label1_4, CType(4, Short))
		Me._Label1_4.Location = New System.Drawing.Point(112, 32)
		Me._Label1_4.Name = "_Label1_4"
		Me._Label1_4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label1_4.Size = New System.Drawing.Size(113, 17)
		Me._Label1_4.TabIndex = 4
		Me._Label1_4.Text = " 32Bit(Unsigned)"
		Me._Label1_3.BackColor = System.Drawing.SystemColors.Control
		Me._Label1_3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me._Label1_3.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label1_3.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Label1.SetIndex(Me._Label1_3, CType(3, Short))
		Me._Label1_3.Location = New System.Drawing.Point(0, 32)
		Me._Label1_3.Name = "_Label1_3"
		Me._Label1_3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label1_3.Size = New System.Drawing.Size(113, 17)
		Me._Label1_3.TabIndex = 3
		Me._Label1_3.Text = " 16Bit(Unsigned)"
		Me._Label1_2.BackColor = System.Drawing.SystemColors.Control
		Me._Label1_2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me._Label1_2.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label1_2.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Label1.SetIndex(Me._Label1_2, CType(2, Short))
		Me._Label1_2.Location = New System.Drawing.Point(224, 16)
		Me._Label1_2.Name = "_Label1_2"
		Me._Label1_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label1_2.Size = New System.Drawing.Size(113, 17)
		Me._Label1_2.TabIndex = 2
		Me._Label1_2.Text = " Bit"
		Me._Label1_1.BackColor = System.Drawing.SystemColors.Control
		Me._Label1_1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me._Label1_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label1_1.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Label1.SetIndex(Me._Label1_1, CType(1, Short))
		Me._Label1_1.Location = New System.Drawing.Point(112, 16)
		Me._Label1_1.Name = "_Label1_1"
		Me._Label1_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label1_1.Size = New System.Drawing.Size(113, 17)
		Me._Label1_1.TabIndex = 1
		Me._Label1_1.Text = " 32Bit(Signed)"
		Me._Label1_0.BackColor = System.Drawing.SystemColors.Control
		Me._Label1_0.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me._Label1_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label1_0.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Label1.SetIndex(Me._Label1_0, CType(0, Short))
		Me._Label1_0.Location = New System.Drawing.Point(0, 16)
		Me._Label1_0.Name = "_Label1_0"
		Me._Label1_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label1_0.Size = New System.Drawing.Size(113, 17)
		Me._Label1_0.TabIndex = 0
		Me._Label1_0.Text = " 16Bit(Signed)"
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(337, 81)
		Me.Controls.Add(_Label1_12)
		Me.Controls.Add(_Label1_11)
		Me.Controls.Add(_Label1_10)
		Me.Controls.Add(_Label1_9)
		Me.Controls.Add(_Label1_8)
		Me.Controls.Add(_Label1_7)
		Me.Controls.Add(_Label1_6)
		Me.Controls.Add(_Label1_5)
		Me.Controls.Add(_Label1_4)
		Me.Controls.Add(_Label1_3)
		Me.Controls.Add(_Label1_2)
		Me.Controls.Add(_Label1_1)
		Me.Controls.Add(_Label1_0)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
		Me.Location = New System.Drawing.Point(3, 21)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmDataType"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
		CType(Me.Label1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
	End Sub
#End Region 
End Class
