<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTagAssign
#Region "Windows フォーム デザイナによって生成されたコード "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'この呼び出しは、「Windows フォーム デザイナで必要です。
		InitializeComponent()
		AddHandler cmdOK.Click, AddressOf cmdOK_Click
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
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents cmbTagName As System.Windows.Forms.ComboBox
	Public WithEvents txtDescription As System.Windows.Forms.TextBox
	Public WithEvents lblDescriptionLabel As System.Windows.Forms.Label
	Public WithEvents lblType As System.Windows.Forms.Label
	Public WithEvents lblTypeLabel As System.Windows.Forms.Label
	Public WithEvents lblTagNameLabel As System.Windows.Forms.Label
	Public WithEvents fraEntryTag As System.Windows.Forms.GroupBox
	Public WithEvents NumericUpDown As SymbolIconLib.NumericUpDown
	Public WithEvents DataTypeTextBox As SymbolIconLib.DataTypeTextBox
	Public WithEvents SymbolTreeBox As SymbolIconLib.SymbolTreeBox
	Public WithEvents MachineListBox As SymbolIconLib.MachineListBox
	Public WithEvents NodeListBox As SymbolIconLib.NodeListBox
	Public WithEvents lblDataSizeLabel As System.Windows.Forms.Label
	Public WithEvents lblDataTypeLabel As System.Windows.Forms.Label
	Public WithEvents lblSymbolFullPathLabel As System.Windows.Forms.Label
	Public WithEvents lblMachineNameLabel As System.Windows.Forms.Label
	Public WithEvents lblNodeNameLabel As System.Windows.Forms.Label
	Public WithEvents fraSymbolDevice As System.Windows.Forms.GroupBox
	'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
	'Windows フォーム デザイナを使用して変更できます。
	'コード エディタを使って変更しないでください。
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.fraEntryTag = New System.Windows.Forms.GroupBox
        Me.cmbTagName = New System.Windows.Forms.ComboBox
        Me.txtDescription = New System.Windows.Forms.TextBox
        Me.lblDescriptionLabel = New System.Windows.Forms.Label
        Me.lblType = New System.Windows.Forms.Label
        Me.lblTypeLabel = New System.Windows.Forms.Label
        Me.lblTagNameLabel = New System.Windows.Forms.Label
        Me.fraSymbolDevice = New System.Windows.Forms.GroupBox
        Me.NumericUpDown = New SymbolIconLib.NumericUpDown
        Me.DataTypeTextBox = New SymbolIconLib.DataTypeTextBox
        Me.SymbolTreeBox = New SymbolIconLib.SymbolTreeBox
        Me.MachineListBox = New SymbolIconLib.MachineListBox
        Me.NodeListBox = New SymbolIconLib.NodeListBox
        Me.lblDataSizeLabel = New System.Windows.Forms.Label
        Me.lblDataTypeLabel = New System.Windows.Forms.Label
        Me.lblSymbolFullPathLabel = New System.Windows.Forms.Label
        Me.lblMachineNameLabel = New System.Windows.Forms.Label
        Me.lblNodeNameLabel = New System.Windows.Forms.Label
        Me.fraEntryTag.SuspendLayout()
        Me.fraSymbolDevice.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(308, 202)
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
        Me.cmdOK.Location = New System.Drawing.Point(178, 202)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(65, 23)
        Me.cmdOK.TabIndex = 0
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = False
        '
        'fraEntryTag
        '
        Me.fraEntryTag.BackColor = System.Drawing.SystemColors.Control
        Me.fraEntryTag.Controls.Add(Me.cmbTagName)
        Me.fraEntryTag.Controls.Add(Me.txtDescription)
        Me.fraEntryTag.Controls.Add(Me.lblDescriptionLabel)
        Me.fraEntryTag.Controls.Add(Me.lblType)
        Me.fraEntryTag.Controls.Add(Me.lblTypeLabel)
        Me.fraEntryTag.Controls.Add(Me.lblTagNameLabel)
        Me.fraEntryTag.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraEntryTag.Location = New System.Drawing.Point(4, 4)
        Me.fraEntryTag.Name = "fraEntryTag"
        Me.fraEntryTag.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraEntryTag.Size = New System.Drawing.Size(213, 179)
        Me.fraEntryTag.TabIndex = 14
        Me.fraEntryTag.TabStop = False
        Me.fraEntryTag.Text = "データベース登録タグ"
        '
        'cmbTagName
        '
        Me.cmbTagName.BackColor = System.Drawing.SystemColors.Window
        Me.cmbTagName.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbTagName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTagName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbTagName.Location = New System.Drawing.Point(6, 30)
        Me.cmbTagName.Name = "cmbTagName"
        Me.cmbTagName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbTagName.Size = New System.Drawing.Size(201, 20)
        Me.cmbTagName.TabIndex = 2
        '
        'txtDescription
        '
        Me.txtDescription.AcceptsReturn = True
        Me.txtDescription.BackColor = System.Drawing.SystemColors.Control
        Me.txtDescription.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtDescription.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtDescription.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtDescription.Location = New System.Drawing.Point(6, 112)
        Me.txtDescription.MaxLength = 0
        Me.txtDescription.Multiline = True
        Me.txtDescription.Name = "txtDescription"
        Me.txtDescription.ReadOnly = True
        Me.txtDescription.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtDescription.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtDescription.Size = New System.Drawing.Size(201, 59)
        Me.txtDescription.TabIndex = 19
        Me.txtDescription.TabStop = False
        '
        'lblDescriptionLabel
        '
        Me.lblDescriptionLabel.AutoSize = True
        Me.lblDescriptionLabel.BackColor = System.Drawing.SystemColors.Control
        Me.lblDescriptionLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDescriptionLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDescriptionLabel.Location = New System.Drawing.Point(8, 98)
        Me.lblDescriptionLabel.Name = "lblDescriptionLabel"
        Me.lblDescriptionLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDescriptionLabel.Size = New System.Drawing.Size(35, 12)
        Me.lblDescriptionLabel.TabIndex = 18
        Me.lblDescriptionLabel.Text = "説明："
        '
        'lblType
        '
        Me.lblType.BackColor = System.Drawing.SystemColors.Control
        Me.lblType.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblType.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblType.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblType.Location = New System.Drawing.Point(6, 70)
        Me.lblType.Name = "lblType"
        Me.lblType.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblType.Size = New System.Drawing.Size(199, 19)
        Me.lblType.TabIndex = 17
        '
        'lblTypeLabel
        '
        Me.lblTypeLabel.AutoSize = True
        Me.lblTypeLabel.BackColor = System.Drawing.SystemColors.Control
        Me.lblTypeLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTypeLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTypeLabel.Location = New System.Drawing.Point(8, 56)
        Me.lblTypeLabel.Name = "lblTypeLabel"
        Me.lblTypeLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTypeLabel.Size = New System.Drawing.Size(37, 12)
        Me.lblTypeLabel.TabIndex = 16
        Me.lblTypeLabel.Text = "タイプ："
        '
        'lblTagNameLabel
        '
        Me.lblTagNameLabel.AutoSize = True
        Me.lblTagNameLabel.BackColor = System.Drawing.SystemColors.Control
        Me.lblTagNameLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTagNameLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTagNameLabel.Location = New System.Drawing.Point(6, 14)
        Me.lblTagNameLabel.Name = "lblTagNameLabel"
        Me.lblTagNameLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTagNameLabel.Size = New System.Drawing.Size(40, 12)
        Me.lblTagNameLabel.TabIndex = 15
        Me.lblTagNameLabel.Text = "タグ名："
        '
        'fraSymbolDevice
        '
        Me.fraSymbolDevice.BackColor = System.Drawing.SystemColors.Control
        Me.fraSymbolDevice.Controls.Add(Me.NumericUpDown)
        Me.fraSymbolDevice.Controls.Add(Me.DataTypeTextBox)
        Me.fraSymbolDevice.Controls.Add(Me.SymbolTreeBox)
        Me.fraSymbolDevice.Controls.Add(Me.MachineListBox)
        Me.fraSymbolDevice.Controls.Add(Me.NodeListBox)
        Me.fraSymbolDevice.Controls.Add(Me.lblDataSizeLabel)
        Me.fraSymbolDevice.Controls.Add(Me.lblDataTypeLabel)
        Me.fraSymbolDevice.Controls.Add(Me.lblSymbolFullPathLabel)
        Me.fraSymbolDevice.Controls.Add(Me.lblMachineNameLabel)
        Me.fraSymbolDevice.Controls.Add(Me.lblNodeNameLabel)
        Me.fraSymbolDevice.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraSymbolDevice.Location = New System.Drawing.Point(220, 4)
        Me.fraSymbolDevice.Name = "fraSymbolDevice"
        Me.fraSymbolDevice.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraSymbolDevice.Size = New System.Drawing.Size(327, 179)
        Me.fraSymbolDevice.TabIndex = 8
        Me.fraSymbolDevice.TabStop = False
        Me.fraSymbolDevice.Text = "タグ割付けするシンボル／デバイスアドレス"
        '
        'NumericUpDown
        '
        Me.NumericUpDown.BackColor = System.Drawing.SystemColors.Control
        Me.NumericUpDown.Increment = 1
        Me.NumericUpDown.Location = New System.Drawing.Point(266, 146)
        Me.NumericUpDown.Margin = New System.Windows.Forms.Padding(0)
        Me.NumericUpDown.Max = 10
        Me.NumericUpDown.Min = 0
        Me.NumericUpDown.Name = "NumericUpDown"
        Me.NumericUpDown.Size = New System.Drawing.Size(55, 19)
        Me.NumericUpDown.TabIndex = 7
        Me.NumericUpDown.value = 0
        '
        'DataTypeTextBox
        '
        Me.DataTypeTextBox.DataType = SymbolIconLib.DataTypeTextBox.easyAppKind.easyNULL
        Me.DataTypeTextBox.DlgModal = SymbolIconLib.DataTypeTextBox.DlgModalType.DlgModelessMode
        Me.DataTypeTextBox.Location = New System.Drawing.Point(76, 144)
        Me.DataTypeTextBox.Name = "DataTypeTextBox"
        Me.DataTypeTextBox.Size = New System.Drawing.Size(125, 20)
        Me.DataTypeTextBox.SupportLevel = SymbolIconLib.DataTypeTextBox.SupportLevelType.SupportLevelDefault
        Me.DataTypeTextBox.TabIndex = 6
        '
        'SymbolTreeBox
        '
        Me.SymbolTreeBox.DataCount = 1
        Me.SymbolTreeBox.DataType = SymbolIconLib.DataTypeTextBox.easyAppKind.easyNULL
        Me.SymbolTreeBox.DataTypeTextControl = Nothing
        Me.SymbolTreeBox.Description = Nothing
        Me.SymbolTreeBox.DevAddrType = SymbolIconLib.SymbolTreeBox.DevType.non
        Me.SymbolTreeBox.DeviceAddress = Nothing
        Me.SymbolTreeBox.DlgModal = SymbolIconLib.DataTypeTextBox.DlgModalType.DlgModelessMode
        Me.SymbolTreeBox.EnableGroup = False
        Me.SymbolTreeBox.EnableGroupArraySymbol = False
        Me.SymbolTreeBox.GroupStyle = SymbolIconLib.SymbolTreeBox.SymbolTreeBoxStyleType.ArrayStyle
        Me.SymbolTreeBox.InputMode = SymbolIconLib.SymbolTreeBox.InputModeType.Inp_Symbol
        Me.SymbolTreeBox.Location = New System.Drawing.Point(8, 112)
        Me.SymbolTreeBox.MachineListControl = Nothing
        Me.SymbolTreeBox.MachineName = Nothing
        Me.SymbolTreeBox.Name = "SymbolTreeBox"
        Me.SymbolTreeBox.NodeName = Nothing
        Me.SymbolTreeBox.NumericUpDownControl = Nothing
        Me.SymbolTreeBox.SelectFirstSymbol = False
        Me.SymbolTreeBox.Size = New System.Drawing.Size(313, 20)
        Me.SymbolTreeBox.SymbolCheckResult = False
        Me.SymbolTreeBox.SymbolName = Nothing
        Me.SymbolTreeBox.SymbolStyle = SymbolIconLib.SymbolTreeBox.SymbolTreeBoxStyleType.ArrayStyle
        Me.SymbolTreeBox.SymbolText = ""
        Me.SymbolTreeBox.SymbolTextEnabled = True
        Me.SymbolTreeBox.TabIndex = 5
        Me.SymbolTreeBox.TargetSheet = Nothing
        '
        'MachineListBox
        '
        Me.MachineListBox.Location = New System.Drawing.Point(8, 70)
        Me.MachineListBox.MachineName = Nothing
        Me.MachineListBox.Name = "MachineListBox"
        Me.MachineListBox.NodeControl = Nothing
        Me.MachineListBox.NodeName = Nothing
        Me.MachineListBox.Size = New System.Drawing.Size(313, 20)
        Me.MachineListBox.TabIndex = 4
        '
        'NodeListBox
        '
        Me.NodeListBox.Location = New System.Drawing.Point(8, 30)
        Me.NodeListBox.Name = "NodeListBox"
        Me.NodeListBox.NodeName = Nothing
        Me.NodeListBox.Size = New System.Drawing.Size(313, 20)
        Me.NodeListBox.TabIndex = 3
        '
        'lblDataSizeLabel
        '
        Me.lblDataSizeLabel.AutoSize = True
        Me.lblDataSizeLabel.BackColor = System.Drawing.SystemColors.Control
        Me.lblDataSizeLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDataSizeLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDataSizeLabel.Location = New System.Drawing.Point(204, 148)
        Me.lblDataSizeLabel.Name = "lblDataSizeLabel"
        Me.lblDataSizeLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDataSizeLabel.Size = New System.Drawing.Size(63, 12)
        Me.lblDataSizeLabel.TabIndex = 13
        Me.lblDataSizeLabel.Text = "データ個数："
        '
        'lblDataTypeLabel
        '
        Me.lblDataTypeLabel.AutoSize = True
        Me.lblDataTypeLabel.BackColor = System.Drawing.SystemColors.Control
        Me.lblDataTypeLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDataTypeLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDataTypeLabel.Location = New System.Drawing.Point(8, 148)
        Me.lblDataTypeLabel.Name = "lblDataTypeLabel"
        Me.lblDataTypeLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDataTypeLabel.Size = New System.Drawing.Size(65, 12)
        Me.lblDataTypeLabel.TabIndex = 12
        Me.lblDataTypeLabel.Text = "データタイプ："
        '
        'lblSymbolFullPathLabel
        '
        Me.lblSymbolFullPathLabel.AutoSize = True
        Me.lblSymbolFullPathLabel.BackColor = System.Drawing.SystemColors.Control
        Me.lblSymbolFullPathLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSymbolFullPathLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSymbolFullPathLabel.Location = New System.Drawing.Point(8, 98)
        Me.lblSymbolFullPathLabel.Name = "lblSymbolFullPathLabel"
        Me.lblSymbolFullPathLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblSymbolFullPathLabel.Size = New System.Drawing.Size(85, 12)
        Me.lblSymbolFullPathLabel.TabIndex = 11
        Me.lblSymbolFullPathLabel.Text = "デバイスアドレス："
        '
        'lblMachineNameLabel
        '
        Me.lblMachineNameLabel.AutoSize = True
        Me.lblMachineNameLabel.BackColor = System.Drawing.SystemColors.Control
        Me.lblMachineNameLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblMachineNameLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblMachineNameLabel.Location = New System.Drawing.Point(8, 56)
        Me.lblMachineNameLabel.Name = "lblMachineNameLabel"
        Me.lblMachineNameLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblMachineNameLabel.Size = New System.Drawing.Size(47, 12)
        Me.lblMachineNameLabel.TabIndex = 10
        Me.lblMachineNameLabel.Text = "機器名："
        '
        'lblNodeNameLabel
        '
        Me.lblNodeNameLabel.AutoSize = True
        Me.lblNodeNameLabel.BackColor = System.Drawing.SystemColors.Control
        Me.lblNodeNameLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblNodeNameLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblNodeNameLabel.Location = New System.Drawing.Point(8, 16)
        Me.lblNodeNameLabel.Name = "lblNodeNameLabel"
        Me.lblNodeNameLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblNodeNameLabel.Size = New System.Drawing.Size(35, 12)
        Me.lblNodeNameLabel.TabIndex = 9
        Me.lblNodeNameLabel.Text = "局名："
        '
        'frmTagAssign
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.ClientSize = New System.Drawing.Size(551, 239)
        Me.ControlBox = False
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.fraEntryTag)
        Me.Controls.Add(Me.fraSymbolDevice)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Location = New System.Drawing.Point(3, 24)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmTagAssign"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "タグ選択"
        Me.fraEntryTag.ResumeLayout(False)
        Me.fraEntryTag.PerformLayout()
        Me.fraSymbolDevice.ResumeLayout(False)
        Me.fraSymbolDevice.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
#End Region 
End Class
