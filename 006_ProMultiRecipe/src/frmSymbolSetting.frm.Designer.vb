Partial Friend Class frmSymbolSetting
	Inherits System.Windows.Forms.Form

    'フォームのオーバーライド DisposeForm は、コンポーネントの一覧をクリーンアップするために使用されます。 
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
            If Not components Is Nothing Then components.Dispose()
		End If
		MyBase.Dispose(Disposing)
	End Sub

	'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip

    'メモ: 以下のプロシージャは、Windows フォーム デザイナで必要です。
    '変更するには、Windows フォーム デザイナを使用してください。
    'コード エディタを使って変更しないで下さい。
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents NumericUpDown As SymbolIconLib.NumericUpDown
    Public WithEvents DataTypeTextBox As SymbolIconLib.DataTypeTextBox
    Public WithEvents SymbolTreeBox As SymbolIconLib.SymbolTreeBox
    Public WithEvents MachineListBox As SymbolIconLib.MachineListBox
    Public WithEvents NodeListBox As SymbolIconLib.NodeListBox
    Public WithEvents lblNodeNameLabel As System.Windows.Forms.Label
    Public WithEvents lblMachineNameLabel As System.Windows.Forms.Label
    Public WithEvents lblSymbolFullPathLabel As System.Windows.Forms.Label
    Public WithEvents lblDataTypeLabel As System.Windows.Forms.Label
    Public WithEvents lblDataSizeLabel As System.Windows.Forms.Label
    Public WithEvents fraSymbolDevice As System.Windows.Forms.GroupBox
    '注意: 以下のプロシージャは、Windows フォーム デザイナで必要です。
    'Windows フォームデザイナを使用して変更できます。
    'コードエディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmSymbolSetting))
        Me.components = New System.ComponentModel.Container
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ToolTip1.Active = True
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.fraSymbolDevice = New System.Windows.Forms.GroupBox
        Me.NumericUpDown = New SymbolIconLib.NumericUpDown
        Me.DataTypeTextBox = New SymbolIconLib.DataTypeTextBox
        Me.SymbolTreeBox = New SymbolIconLib.SymbolTreeBox
        Me.MachineListBox = New SymbolIconLib.MachineListBox
        Me.NodeListBox = New SymbolIconLib.NodeListBox
        Me.lblNodeNameLabel = New System.Windows.Forms.Label
        Me.lblMachineNameLabel = New System.Windows.Forms.Label
        Me.lblSymbolFullPathLabel = New System.Windows.Forms.Label
        Me.lblDataTypeLabel = New System.Windows.Forms.Label
        Me.lblDataSizeLabel = New System.Windows.Forms.Label
        Me.Text = "シンボル／デバイスアドレス設定"
        Me.ClientSize = New System.Drawing.Size(349, 236)
        Me.Location = New System.Drawing.Point(3, 22)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ControlBox = True
        Me.Enabled = True
        Me.KeyPreview = False
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.HelpButton = False
        Me.WindowState = System.Windows.Forms.FormWindowState.Normal
        Me.Name = "frmSymbolSetting"
        Me.cmdOK.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.cmdOK.Text = "OK"
        Me.cmdOK.Size = New System.Drawing.Size(65, 23)
        Me.cmdOK.Location = New System.Drawing.Point(74, 202)
        Me.cmdOK.TabIndex = 0
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.CausesValidation = True
        Me.cmdOK.Enabled = True
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.TabStop = True
        Me.cmdOK.Name = "cmdOK"
        Me.cmdCancel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.cmdCancel.Text = "キャンセル"
        Me.cmdCancel.Size = New System.Drawing.Size(65, 23)
        Me.cmdCancel.Location = New System.Drawing.Point(204, 202)
        Me.cmdCancel.TabIndex = 1
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.CausesValidation = True
        Me.cmdCancel.Enabled = True
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.TabStop = True
        Me.cmdCancel.Name = "cmdCancel"
        Me.fraSymbolDevice.Text = "シンボル／デバイスアドレス"
        Me.fraSymbolDevice.Size = New System.Drawing.Size(333, 185)
        Me.fraSymbolDevice.Location = New System.Drawing.Point(8, 6)
        Me.fraSymbolDevice.TabIndex = 7
        Me.fraSymbolDevice.BackColor = System.Drawing.SystemColors.Control
        Me.fraSymbolDevice.Enabled = True
        Me.fraSymbolDevice.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraSymbolDevice.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraSymbolDevice.Visible = True
        Me.fraSymbolDevice.Name = "fraSymbolDevice"
        Me.NumericUpDown.Size = New System.Drawing.Size(55, 19)
        Me.NumericUpDown.Location = New System.Drawing.Point(268, 146)
        Me.NumericUpDown.TabIndex = 6
        Me.NumericUpDown.Name = "NumericUpDown"
        Me.DataTypeTextBox.Size = New System.Drawing.Size(125, 20)
        Me.DataTypeTextBox.Location = New System.Drawing.Point(78, 144)
        Me.DataTypeTextBox.TabIndex = 5
        Me.DataTypeTextBox.Name = "DataTypeTextBox"
        Me.SymbolTreeBox.Size = New System.Drawing.Size(313, 20)
        Me.SymbolTreeBox.Location = New System.Drawing.Point(10, 112)
        Me.SymbolTreeBox.TabIndex = 4
        Me.SymbolTreeBox.Name = "SymbolTreeBox"
        Me.MachineListBox.Size = New System.Drawing.Size(313, 20)
        Me.MachineListBox.Location = New System.Drawing.Point(10, 70)
        Me.MachineListBox.TabIndex = 3
        Me.MachineListBox.Name = "MachineListBox"
        Me.NodeListBox.Size = New System.Drawing.Size(313, 20)
        Me.NodeListBox.Location = New System.Drawing.Point(10, 30)
        Me.NodeListBox.TabIndex = 2
        Me.NodeListBox.Name = "NodeListBox"
        Me.lblNodeNameLabel.Text = "局名："
        Me.lblNodeNameLabel.Size = New System.Drawing.Size(30, 12)
        Me.lblNodeNameLabel.Location = New System.Drawing.Point(10, 16)
        Me.lblNodeNameLabel.TabIndex = 12
        Me.lblNodeNameLabel.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblNodeNameLabel.BackColor = System.Drawing.SystemColors.Control
        Me.lblNodeNameLabel.Enabled = True
        Me.lblNodeNameLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblNodeNameLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblNodeNameLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblNodeNameLabel.UseMnemonic = True
        Me.lblNodeNameLabel.Visible = True
        Me.lblNodeNameLabel.AutoSize = True
        Me.lblNodeNameLabel.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblNodeNameLabel.Name = "lblNodeNameLabel"
        Me.lblMachineNameLabel.Text = "機器名："
        Me.lblMachineNameLabel.Size = New System.Drawing.Size(42, 12)
        Me.lblMachineNameLabel.Location = New System.Drawing.Point(10, 56)
        Me.lblMachineNameLabel.TabIndex = 11
        Me.lblMachineNameLabel.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblMachineNameLabel.BackColor = System.Drawing.SystemColors.Control
        Me.lblMachineNameLabel.Enabled = True
        Me.lblMachineNameLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblMachineNameLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblMachineNameLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblMachineNameLabel.UseMnemonic = True
        Me.lblMachineNameLabel.Visible = True
        Me.lblMachineNameLabel.AutoSize = True
        Me.lblMachineNameLabel.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblMachineNameLabel.Name = "lblMachineNameLabel"
        Me.lblSymbolFullPathLabel.Text = "デバイスアドレス："
        Me.lblSymbolFullPathLabel.Size = New System.Drawing.Size(80, 12)
        Me.lblSymbolFullPathLabel.Location = New System.Drawing.Point(10, 98)
        Me.lblSymbolFullPathLabel.TabIndex = 10
        Me.lblSymbolFullPathLabel.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblSymbolFullPathLabel.BackColor = System.Drawing.SystemColors.Control
        Me.lblSymbolFullPathLabel.Enabled = True
        Me.lblSymbolFullPathLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSymbolFullPathLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSymbolFullPathLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblSymbolFullPathLabel.UseMnemonic = True
        Me.lblSymbolFullPathLabel.Visible = True
        Me.lblSymbolFullPathLabel.AutoSize = True
        Me.lblSymbolFullPathLabel.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblSymbolFullPathLabel.Name = "lblSymbolFullPathLabel"
        Me.lblDataTypeLabel.Text = "データタイプ："
        Me.lblDataTypeLabel.Size = New System.Drawing.Size(60, 12)
        Me.lblDataTypeLabel.Location = New System.Drawing.Point(10, 148)
        Me.lblDataTypeLabel.TabIndex = 9
        Me.lblDataTypeLabel.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblDataTypeLabel.BackColor = System.Drawing.SystemColors.Control
        Me.lblDataTypeLabel.Enabled = True
        Me.lblDataTypeLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDataTypeLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDataTypeLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDataTypeLabel.UseMnemonic = True
        Me.lblDataTypeLabel.Visible = True
        Me.lblDataTypeLabel.AutoSize = True
        Me.lblDataTypeLabel.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblDataTypeLabel.Name = "lblDataTypeLabel"
        Me.lblDataSizeLabel.Text = "データ個数："
        Me.lblDataSizeLabel.Size = New System.Drawing.Size(58, 12)
        Me.lblDataSizeLabel.Location = New System.Drawing.Point(206, 148)
        Me.lblDataSizeLabel.TabIndex = 8
        Me.lblDataSizeLabel.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblDataSizeLabel.BackColor = System.Drawing.SystemColors.Control
        Me.lblDataSizeLabel.Enabled = True
        Me.lblDataSizeLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDataSizeLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDataSizeLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDataSizeLabel.UseMnemonic = True
        Me.lblDataSizeLabel.Visible = True
        Me.lblDataSizeLabel.AutoSize = True
        Me.lblDataSizeLabel.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblDataSizeLabel.Name = "lblDataSizeLabel"
        Me.Controls.Add(cmdOK)
        Me.Controls.Add(cmdCancel)
        Me.Controls.Add(fraSymbolDevice)
        Me.fraSymbolDevice.Controls.Add(NumericUpDown)
        Me.fraSymbolDevice.Controls.Add(DataTypeTextBox)
        Me.fraSymbolDevice.Controls.Add(SymbolTreeBox)
        Me.fraSymbolDevice.Controls.Add(MachineListBox)
        Me.fraSymbolDevice.Controls.Add(NodeListBox)
        Me.fraSymbolDevice.Controls.Add(lblNodeNameLabel)
        Me.fraSymbolDevice.Controls.Add(lblMachineNameLabel)
        Me.fraSymbolDevice.Controls.Add(lblSymbolFullPathLabel)
        Me.fraSymbolDevice.Controls.Add(lblDataTypeLabel)
        Me.fraSymbolDevice.Controls.Add(lblDataSizeLabel)
    End Sub

End Class
