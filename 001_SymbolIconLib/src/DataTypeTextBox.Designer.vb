<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DataTypeTextBox
#Region "Windows フォーム デザイナによって生成されたコード "

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub
    'UserControl は Dispose をオーバーライドしてコンポーネントの一覧をクリーンアップします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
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
    Friend WithEvents txtDataType As System.Windows.Forms.TextBox
    Friend WithEvents picContainer As System.Windows.Forms.PictureBox
    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(DataTypeTextBox))
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
        Me.txtDataType = New System.Windows.Forms.TextBox
        Me.picContainer = New System.Windows.Forms.PictureBox
        Me.SuspendLayout()
        '
        'ToolTip1
        '
        ToolTip1.Active = True
        '
        'DataTypeTextBox
        '
        Me.ClientSize = New System.Drawing.Size(252, 33)
        '
        'txtDataType
        '
        Me.txtDataType.AutoSize = False
        Me.txtDataType.Size = New System.Drawing.Size(249, 20)
        Me.txtDataType.Location = New System.Drawing.Point(0, 0)
        Me.txtDataType.ReadOnly = True
        Me.txtDataType.TabIndex = 0
        Me.txtDataType.AcceptsReturn = True
        Me.txtDataType.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.txtDataType.BackColor = System.Drawing.SystemColors.Window
        Me.txtDataType.CausesValidation = True
        Me.txtDataType.Enabled = True
        Me.txtDataType.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtDataType.HideSelection = True
        Me.txtDataType.MaxLength = 0
        Me.txtDataType.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtDataType.Multiline = False
        Me.txtDataType.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtDataType.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.txtDataType.TabStop = True
        Me.txtDataType.Visible = True
        Me.txtDataType.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtDataType.Name = "txtDataType"
        '
        'picContainer
        '
        Me.picContainer.BackColor = System.Drawing.SystemColors.Window
        Me.picContainer.ForeColor = System.Drawing.SystemColors.WindowText
        Me.picContainer.Size = New System.Drawing.Size(249, 20)
        Me.picContainer.Location = New System.Drawing.Point(0, 0)
        Me.picContainer.TabIndex = 1
        Me.picContainer.TabStop = False
        Me.picContainer.Dock = System.Windows.Forms.DockStyle.None
        Me.picContainer.CausesValidation = True
        Me.picContainer.Enabled = True
        Me.picContainer.Cursor = System.Windows.Forms.Cursors.Default
        Me.picContainer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picContainer.Visible = True
        Me.picContainer.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Normal
        Me.picContainer.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.picContainer.Name = "picContainer"
        Me.Controls.Add(txtDataType)
        Me.Controls.Add(picContainer)
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
#End Region 
End Class
