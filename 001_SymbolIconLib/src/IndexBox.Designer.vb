<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class IndexBox
    Inherits System.Windows.Forms.UserControl
#Region "Windows 窗体设计器生成的代码 "
    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub
    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents udIndex As NumericUpDown
    Friend WithEvents lblIndex As System.Windows.Forms.Label
    Friend WithEvents picContainer As System.Windows.Forms.Panel
    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.picContainer = New System.Windows.Forms.Panel
        Me.udIndex = New SymbolIconLib.NumericUpDown
        Me.lblIndex = New System.Windows.Forms.Label
        Me.picContainer.SuspendLayout()
        Me.SuspendLayout()
        '
        'picContainer
        '
        Me.picContainer.BackColor = System.Drawing.SystemColors.Control
        Me.picContainer.Controls.Add(Me.udIndex)
        Me.picContainer.Controls.Add(Me.lblIndex)
        Me.picContainer.Cursor = System.Windows.Forms.Cursors.Default
        Me.picContainer.ForeColor = System.Drawing.SystemColors.WindowText
        Me.picContainer.Location = New System.Drawing.Point(10, 5)
        Me.picContainer.Name = "picContainer"
        Me.picContainer.Padding = New System.Windows.Forms.Padding(2)
        Me.picContainer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picContainer.Size = New System.Drawing.Size(96, 19)
        Me.picContainer.TabIndex = 0
        '
        'udIndex
        '
        Me.udIndex.BackColor = System.Drawing.SystemColors.Window
        Me.udIndex.Increment = 1
        Me.udIndex.Location = New System.Drawing.Point(36, 0)
        Me.udIndex.Margin = New System.Windows.Forms.Padding(0)
        Me.udIndex.Max = 64
        Me.udIndex.Min = 1
        Me.udIndex.Name = "udIndex"
        Me.udIndex.Size = New System.Drawing.Size(55, 19)
        Me.udIndex.TabIndex = 2
        Me.udIndex.value = 1
        '
        'lblIndex
        '
        Me.lblIndex.BackColor = System.Drawing.SystemColors.Control
        Me.lblIndex.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblIndex.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblIndex.Location = New System.Drawing.Point(0, 0)
        Me.lblIndex.Margin = New System.Windows.Forms.Padding(0)
        Me.lblIndex.Name = "lblIndex"
        Me.lblIndex.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblIndex.Size = New System.Drawing.Size(35, 19)
        Me.lblIndex.TabIndex = 1
        Me.lblIndex.Text = "Index:"
        Me.lblIndex.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'IndexBox
        '
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Controls.Add(Me.picContainer)
        Me.Name = "IndexBox"
        Me.Size = New System.Drawing.Size(118, 30)
        Me.picContainer.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
#End Region
End Class
