Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Friend Class frmSymbol
#Region "Windows フォーム デザイナで生成されたコード "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'この呼び出しは、Windows フォーム デザイナで必要です。
		InitializeComponent()
	End Sub
	'Form は、コンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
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
	Public WithEvents tvSymbol As System.Windows.Forms.TreeView
	'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
	'Windows フォーム デザイナを使用して変更できます。
	'コード エディタを使って変更しないでください。
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.tvSymbol = New System.Windows.Forms.TreeView
        Me.ibIndex = New SymbolIconLib.IndexBox
        Me.SuspendLayout()
        '
        'tvSymbol
        '
        Me.tvSymbol.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tvSymbol.CausesValidation = False
        Me.tvSymbol.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.tvSymbol.HideSelection = False
        Me.tvSymbol.Indent = 2
        Me.tvSymbol.Location = New System.Drawing.Point(2, 4)
        Me.tvSymbol.Name = "tvSymbol"
        Me.tvSymbol.PathSeparator = "."
        Me.tvSymbol.Size = New System.Drawing.Size(261, 175)
        Me.tvSymbol.Sorted = True
        Me.tvSymbol.TabIndex = 0
        '
        'ibIndex
        '
        Me.ibIndex.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ibIndex.BackColor = System.Drawing.SystemColors.Control
        Me.ibIndex.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ibIndex.Location = New System.Drawing.Point(2, 259)
        Me.ibIndex.Max = 10
        Me.ibIndex.Min = 0
        Me.ibIndex.Name = "ibIndex"
        Me.ibIndex.Padding = New System.Windows.Forms.Padding(2)
        Me.ibIndex.Size = New System.Drawing.Size(261, 24)
        Me.ibIndex.TabIndex = 3
        Me.ibIndex.value = 1
        '
        'frmSymbol
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(269, 286)
        Me.Controls.Add(Me.ibIndex)
        Me.Controls.Add(Me.tvSymbol)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Location = New System.Drawing.Point(4, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSymbol"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ibIndex As SymbolIconLib.IndexBox
#End Region 
End Class
