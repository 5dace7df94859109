<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class NodeListBox
#Region "Windows フォーム デザイナによって生成されたコード"

	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'この呼び出しは Windows フォーム デザイナで必要です。
		InitializeComponent()
	End Sub
	'UserControl はコンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			UserControl_Terminate()
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Windows フォーム デザイナで必要です。
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Friend WithEvents lstNode As System.Windows.Forms.ComboBox
	Friend WithEvents picContainer As System.Windows.Forms.Panel
	'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
	'Windows フォーム デザイナを使用して変更できます。  
	'コード エディタを使って変更しないでください。
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(NodeListBox))
		Me.components = New System.ComponentModel.Container
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.picContainer = New System.Windows.Forms.Panel
		Me.lstNode = New System.Windows.Forms.ComboBox
		Me.picContainer.SuspendLayout()
		Me.SuspendLayout()
		'ToolTip1
		Me.ToolTip1.Active = True
		'NodeListBox
		Me.ClientSize = New System.Drawing.Size(164, 35)
		'picContainer
		Me.picContainer.BackColor = System.Drawing.SystemColors.WindowFrame
		Me.picContainer.ForeColor = System.Drawing.SystemColors.WindowText
		Me.picContainer.Size = New System.Drawing.Size(161, 20)
		Me.picContainer.Location = New System.Drawing.Point(0, 0)
		Me.picContainer.TabIndex = 1
		Me.picContainer.TabStop = False
		Me.picContainer.Dock = System.Windows.Forms.DockStyle.None
		Me.picContainer.CausesValidation = True
		Me.picContainer.Enabled = True
		Me.picContainer.Cursor = System.Windows.Forms.Cursors.Default
		Me.picContainer.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.picContainer.Visible = True
		Me.picContainer.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.picContainer.Name = "picContainer"
		'lstNode
		Me.lstNode.Size = New System.Drawing.Size(161, 20)
		Me.lstNode.Location = New System.Drawing.Point(0, 0)
		Me.lstNode.Sorted = True
		Me.lstNode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.lstNode.TabIndex = 0
		Me.lstNode.BackColor = System.Drawing.SystemColors.Window
		Me.lstNode.CausesValidation = True
		Me.lstNode.Enabled = True
		Me.lstNode.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lstNode.IntegralHeight = True
		Me.lstNode.Cursor = System.Windows.Forms.Cursors.Default
		Me.lstNode.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lstNode.TabStop = True
		Me.lstNode.Visible = True
		Me.lstNode.Name = "lstNode"
		Me.Controls.Add(picContainer)
		Me.picContainer.Controls.Add(lstNode)
		Me.picContainer.ResumeLayout(False)
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
#End Region
End Class
