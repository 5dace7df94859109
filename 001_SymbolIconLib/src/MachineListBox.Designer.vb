Option Strict Off
Option Explicit On

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class MachineListBox
#Region "Windows フォームでサポートされているコード"
    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        MyBase.New()
        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()
    End Sub
    'ユーザー コントロールが、コンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> Protected Overrides Overloads Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer
    '  ToolTip の作成先は Windows フォーム デザイナで必要です。
    '同じように変更できます。
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents lstMachine As System.Windows.Forms.ComboBox
    Friend WithEvents picContainer As System.Windows.Forms.Panel
    '注意 : 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(MachineListBox))
        Me.components = New System.ComponentModel.Container
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
        Me.picContainer = New System.Windows.Forms.Panel
        Me.lstMachine = New System.Windows.Forms.ComboBox
        Me.picContainer.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolTip1
        '
        Me.ToolTip1.Active = True
        '
        'MachineListBox
        '
        Me.ClientSize = New System.Drawing.Size(333, 116)
        '
        'picContainer
        '
        Me.picContainer.BackColor = System.Drawing.SystemColors.Window
        Me.picContainer.ForeColor = System.Drawing.SystemColors.WindowText
        Me.picContainer.Size = New System.Drawing.Size(224, 32)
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
        '
        'lstMachine
        '
        Me.lstMachine.Size = New System.Drawing.Size(217, 20)
        Me.lstMachine.Location = New System.Drawing.Point(0, 0)
        Me.lstMachine.Sorted = True
        Me.lstMachine.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstMachine.TabIndex = 0
        Me.lstMachine.BackColor = System.Drawing.SystemColors.Window
        Me.lstMachine.CausesValidation = True
        Me.lstMachine.Enabled = True
        Me.lstMachine.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstMachine.IntegralHeight = True
        Me.lstMachine.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstMachine.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstMachine.TabStop = True
        Me.lstMachine.Visible = True
        Me.lstMachine.Name = "lstMachine"
        Me.Controls.Add(picContainer)
        Me.picContainer.Controls.Add(lstMachine)
        Me.picContainer.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
#End Region
End Class
