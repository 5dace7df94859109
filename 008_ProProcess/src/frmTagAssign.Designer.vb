Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Partial Class frmTagAssign
#Region "Windows フォーム デザイナ"
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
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
    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents cmdOK As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmTagAssign))
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
        Me.ToolTip1.Active = True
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
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Text = "タグ選択"
        Me.ClientSize = New System.Drawing.Size(551, 239)
        Me.Location = New System.Drawing.Point(3, 22)
        Me.ControlBox = False
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Enabled = True
        Me.KeyPreview = False
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.HelpButton = False
        Me.WindowState = System.Windows.Forms.FormWindowState.Normal
        Me.Name = "frmTagAssign"
        Me.cmdCancel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.cmdCancel.Text = "キャンセル"
        Me.cmdCancel.Size = New System.Drawing.Size(65, 23)
        Me.cmdCancel.Location = New System.Drawing.Point(308, 202)
        Me.cmdCancel.TabIndex = 1
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.CausesValidation = True
        Me.cmdCancel.Enabled = True
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.TabStop = True
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdOK.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.cmdOK.Text = "OK"
        Me.cmdOK.Size = New System.Drawing.Size(65, 23)
        Me.cmdOK.Location = New System.Drawing.Point(178, 202)
        Me.cmdOK.TabIndex = 0
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.CausesValidation = True
        Me.cmdOK.Enabled = True
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.TabStop = True
        Me.cmdOK.Name = "cmdOK"
        Me.fraEntryTag.Text = "データベース登録タグ"
        Me.fraEntryTag.Size = New System.Drawing.Size(213, 179)
        Me.fraEntryTag.Location = New System.Drawing.Point(4, 4)
        Me.fraEntryTag.TabIndex = 14
        Me.fraEntryTag.BackColor = System.Drawing.SystemColors.Control
        Me.fraEntryTag.Enabled = True
        Me.fraEntryTag.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraEntryTag.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraEntryTag.Visible = True
        Me.fraEntryTag.Name = "fraEntryTag"
        Me.cmbTagName.Size = New System.Drawing.Size(201, 20)
        Me.cmbTagName.Location = New System.Drawing.Point(6, 30)
        Me.cmbTagName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTagName.TabIndex = 2
        Me.cmbTagName.BackColor = System.Drawing.SystemColors.Window
        Me.cmbTagName.CausesValidation = True
        Me.cmbTagName.Enabled = True
        Me.cmbTagName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbTagName.IntegralHeight = True
        Me.cmbTagName.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbTagName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbTagName.Sorted = False
        Me.cmbTagName.TabStop = True
        Me.cmbTagName.Visible = True
        Me.cmbTagName.Name = "cmbTagName"
        Me.txtDescription.AutoSize = False
        Me.txtDescription.BackColor = System.Drawing.SystemColors.Control
        Me.txtDescription.Size = New System.Drawing.Size(201, 59)
        Me.txtDescription.Location = New System.Drawing.Point(6, 112)
        Me.txtDescription.ReadOnly = True
        Me.txtDescription.Multiline = True
        Me.txtDescription.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtDescription.TabIndex = 19
        Me.txtDescription.TabStop = False
        Me.txtDescription.AcceptsReturn = True
        Me.txtDescription.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.txtDescription.CausesValidation = True
        Me.txtDescription.Enabled = True
        Me.txtDescription.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtDescription.HideSelection = True
        Me.txtDescription.MaxLength = 0
        Me.txtDescription.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtDescription.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtDescription.Visible = True
        Me.txtDescription.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtDescription.Name = "txtDescription"
        Me.lblDescriptionLabel.Text = "説明："
        Me.lblDescriptionLabel.Size = New System.Drawing.Size(30, 12)
        Me.lblDescriptionLabel.Location = New System.Drawing.Point(8, 98)
        Me.lblDescriptionLabel.TabIndex = 18
        Me.lblDescriptionLabel.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblDescriptionLabel.BackColor = System.Drawing.SystemColors.Control
        Me.lblDescriptionLabel.Enabled = True
        Me.lblDescriptionLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDescriptionLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDescriptionLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDescriptionLabel.UseMnemonic = True
        Me.lblDescriptionLabel.Visible = True
        Me.lblDescriptionLabel.AutoSize = True
        Me.lblDescriptionLabel.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblDescriptionLabel.Name = "lblDescriptionLabel"
        Me.lblType.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblType.Size = New System.Drawing.Size(199, 19)
        Me.lblType.Location = New System.Drawing.Point(6, 70)
        Me.lblType.TabIndex = 17
        Me.lblType.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblType.BackColor = System.Drawing.SystemColors.Control
        Me.lblType.Enabled = True
        Me.lblType.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblType.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblType.UseMnemonic = True
        Me.lblType.Visible = True
        Me.lblType.AutoSize = False
        Me.lblType.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblType.Name = "lblType"
        Me.lblTypeLabel.Text = "タイプ："
        Me.lblTypeLabel.Size = New System.Drawing.Size(32, 12)
        Me.lblTypeLabel.Location = New System.Drawing.Point(8, 56)
        Me.lblTypeLabel.TabIndex = 16
        Me.lblTypeLabel.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblTypeLabel.BackColor = System.Drawing.SystemColors.Control
        Me.lblTypeLabel.Enabled = True
        Me.lblTypeLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTypeLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTypeLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTypeLabel.UseMnemonic = True
        Me.lblTypeLabel.Visible = True
        Me.lblTypeLabel.AutoSize = True
        Me.lblTypeLabel.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblTypeLabel.Name = "lblTypeLabel"
        Me.lblTagNameLabel.Text = "タグ名："
        Me.lblTagNameLabel.Size = New System.Drawing.Size(35, 12)
        Me.lblTagNameLabel.Location = New System.Drawing.Point(6, 14)
        Me.lblTagNameLabel.TabIndex = 15
        Me.lblTagNameLabel.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblTagNameLabel.BackColor = System.Drawing.SystemColors.Control
        Me.lblTagNameLabel.Enabled = True
        Me.lblTagNameLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTagNameLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTagNameLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTagNameLabel.UseMnemonic = True
        Me.lblTagNameLabel.Visible = True
        Me.lblTagNameLabel.AutoSize = True
        Me.lblTagNameLabel.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblTagNameLabel.Name = "lblTagNameLabel"
        Me.fraSymbolDevice.Text = "タグ割付けするシンボル／デバイスアドレス"
        Me.fraSymbolDevice.Size = New System.Drawing.Size(327, 179)
        Me.fraSymbolDevice.Location = New System.Drawing.Point(220, 4)
        Me.fraSymbolDevice.TabIndex = 8
        Me.fraSymbolDevice.BackColor = System.Drawing.SystemColors.Control
        Me.fraSymbolDevice.Enabled = True
        Me.fraSymbolDevice.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraSymbolDevice.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraSymbolDevice.Visible = True
        Me.fraSymbolDevice.Name = "fraSymbolDevice"
        Me.NumericUpDown.Size = New System.Drawing.Size(55, 19)
        Me.NumericUpDown.Location = New System.Drawing.Point(266, 146)
        Me.NumericUpDown.TabIndex = 7
        Me.NumericUpDown.Name = "NumericUpDown"
        Me.DataTypeTextBox.Size = New System.Drawing.Size(125, 20)
        Me.DataTypeTextBox.Location = New System.Drawing.Point(76, 144)
        Me.DataTypeTextBox.TabIndex = 6
        Me.DataTypeTextBox.Name = "DataTypeTextBox"
        Me.SymbolTreeBox.Size = New System.Drawing.Size(313, 20)
        Me.SymbolTreeBox.Location = New System.Drawing.Point(8, 112)
        Me.SymbolTreeBox.TabIndex = 5
        Me.SymbolTreeBox.Name = "SymbolTreeBox"
        Me.MachineListBox.Size = New System.Drawing.Size(313, 20)
        Me.MachineListBox.Location = New System.Drawing.Point(8, 70)
        Me.MachineListBox.TabIndex = 4
        Me.MachineListBox.Name = "MachineListBox"
        Me.NodeListBox.Size = New System.Drawing.Size(313, 20)
        Me.NodeListBox.Location = New System.Drawing.Point(8, 30)
        Me.NodeListBox.TabIndex = 3
        Me.NodeListBox.Name = "NodeListBox"
        Me.lblDataSizeLabel.Text = "データ個数："
        Me.lblDataSizeLabel.Size = New System.Drawing.Size(58, 12)
        Me.lblDataSizeLabel.Location = New System.Drawing.Point(204, 148)
        Me.lblDataSizeLabel.TabIndex = 13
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
        Me.lblDataTypeLabel.Text = "データタイプ："
        Me.lblDataTypeLabel.Size = New System.Drawing.Size(60, 12)
        Me.lblDataTypeLabel.Location = New System.Drawing.Point(8, 148)
        Me.lblDataTypeLabel.TabIndex = 12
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
        Me.lblSymbolFullPathLabel.Text = "デバイスアドレス："
        Me.lblSymbolFullPathLabel.Size = New System.Drawing.Size(80, 12)
        Me.lblSymbolFullPathLabel.Location = New System.Drawing.Point(8, 98)
        Me.lblSymbolFullPathLabel.TabIndex = 11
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
        Me.lblMachineNameLabel.Text = "機器名："
        Me.lblMachineNameLabel.Size = New System.Drawing.Size(42, 12)
        Me.lblMachineNameLabel.Location = New System.Drawing.Point(8, 56)
        Me.lblMachineNameLabel.TabIndex = 10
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
        Me.lblNodeNameLabel.Text = "局名："
        Me.lblNodeNameLabel.Size = New System.Drawing.Size(30, 12)
        Me.lblNodeNameLabel.Location = New System.Drawing.Point(8, 16)
        Me.lblNodeNameLabel.TabIndex = 9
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
        Me.Controls.Add(cmdCancel)
        Me.Controls.Add(cmdOK)
        Me.Controls.Add(fraEntryTag)
        Me.Controls.Add(fraSymbolDevice)
        Me.fraEntryTag.Controls.Add(cmbTagName)
        Me.fraEntryTag.Controls.Add(txtDescription)
        Me.fraEntryTag.Controls.Add(lblDescriptionLabel)
        Me.fraEntryTag.Controls.Add(lblType)
        Me.fraEntryTag.Controls.Add(lblTypeLabel)
        Me.fraEntryTag.Controls.Add(lblTagNameLabel)
        Me.fraSymbolDevice.Controls.Add(NumericUpDown)
        Me.fraSymbolDevice.Controls.Add(DataTypeTextBox)
        Me.fraSymbolDevice.Controls.Add(SymbolTreeBox)
        Me.fraSymbolDevice.Controls.Add(MachineListBox)
        Me.fraSymbolDevice.Controls.Add(NodeListBox)
        Me.fraSymbolDevice.Controls.Add(lblDataSizeLabel)
        Me.fraSymbolDevice.Controls.Add(lblDataTypeLabel)
        Me.fraSymbolDevice.Controls.Add(lblSymbolFullPathLabel)
        Me.fraSymbolDevice.Controls.Add(lblMachineNameLabel)
        Me.fraSymbolDevice.Controls.Add(lblNodeNameLabel)
    End Sub
    Public WithEvents fraEntryTag As System.Windows.Forms.GroupBox
    Public WithEvents cmbTagName As System.Windows.Forms.ComboBox
    Public WithEvents txtDescription As System.Windows.Forms.TextBox
    Public WithEvents lblDescriptionLabel As System.Windows.Forms.Label
    Public WithEvents lblType As System.Windows.Forms.Label
    Public WithEvents lblTypeLabel As System.Windows.Forms.Label
    Public WithEvents lblTagNameLabel As System.Windows.Forms.Label
    Public WithEvents fraSymbolDevice As System.Windows.Forms.GroupBox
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
#End Region
End Class
