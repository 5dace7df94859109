Option Strict Off
Option Explicit On

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Friend Class frmNodeSetting
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		If m_vb6FormDefInstance Is Nothing Then
			If m_InitializingDefInstance Then
				m_vb6FormDefInstance = Me
			Else
				Try 
					'For the start-up form, the first instance created is the default instance.
					If System.Reflection.Assembly.GetExecutingAssembly.EntryPoint.DeclaringType Is Me.GetType Then
						m_vb6FormDefInstance = Me
					End If
				Catch
				End Try
			End If
		End If
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents cmbNodeName As System.Windows.Forms.ComboBox
	Public WithEvents lblNodeNameLabel As System.Windows.Forms.Label
    Public WithEvents fraNodeName As System.Windows.Forms.GroupBox
    'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.fraNodeName = New System.Windows.Forms.GroupBox
        Me.cmbNodeName = New System.Windows.Forms.ComboBox
        Me.lblNodeNameLabel = New System.Windows.Forms.Label
        Me.fraNodeName.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(208, 94)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(65, 23)
        Me.cmdCancel.TabIndex = 1
        Me.cmdCancel.Text = "キャンセル"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(78, 94)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(65, 23)
        Me.cmdOK.TabIndex = 0
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = False
        '
        'fraNodeName
        '
        Me.fraNodeName.BackColor = System.Drawing.SystemColors.Control
        Me.fraNodeName.Controls.Add(Me.cmbNodeName)
        Me.fraNodeName.Controls.Add(Me.lblNodeNameLabel)
        Me.fraNodeName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraNodeName.Location = New System.Drawing.Point(8, 6)
        Me.fraNodeName.Name = "fraNodeName"
        Me.fraNodeName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraNodeName.Size = New System.Drawing.Size(333, 73)
        Me.fraNodeName.TabIndex = 3
        Me.fraNodeName.TabStop = False
        Me.fraNodeName.Text = "参加局"
        '
        'cmbNodeName
        '
        Me.cmbNodeName.BackColor = System.Drawing.SystemColors.Window
        Me.cmbNodeName.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbNodeName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbNodeName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbNodeName.Location = New System.Drawing.Point(10, 34)
        Me.cmbNodeName.Name = "cmbNodeName"
        Me.cmbNodeName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbNodeName.Size = New System.Drawing.Size(313, 20)
        Me.cmbNodeName.TabIndex = 2
        '
        'lblNodeNameLabel
        '
        Me.lblNodeNameLabel.AutoSize = True
        Me.lblNodeNameLabel.BackColor = System.Drawing.SystemColors.Control
        Me.lblNodeNameLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblNodeNameLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblNodeNameLabel.Location = New System.Drawing.Point(10, 18)
        Me.lblNodeNameLabel.Name = "lblNodeNameLabel"
        Me.lblNodeNameLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblNodeNameLabel.Size = New System.Drawing.Size(35, 12)
        Me.lblNodeNameLabel.TabIndex = 4
        Me.lblNodeNameLabel.Text = "局名："
        '
        'frmNodeSetting
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(350, 128)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.fraNodeName)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmNodeSetting"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "参加局設定"
        Me.fraNodeName.ResumeLayout(False)
        Me.fraNodeName.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
#End Region 
End Class
