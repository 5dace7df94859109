Partial Class frmTagSelectTable
#Region "Windows フォーム デザイナで必要です。"
    Inherits System.Windows.Forms.Form

    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    Private components As System.ComponentModel.IContainer
    Public WithEvents StatusBar As AxMSComctlLib.AxStatusBar
    Public WithEvents grdTagAssignTable As AxMSFlexGridLib.AxMSFlexGrid
    Public WithEvents lblTagAssignTableLabel As System.Windows.Forms.Label
    Public WithEvents picButtonPanel1 As System.Windows.Forms.Panel
    Public WithEvents fraDeviceCache As System.Windows.Forms.GroupBox

    Friend WithEvents NumUdSampleRate As System.Windows.Forms.NumericUpDown
    Public WithEvents _optDeviceCache_1 As System.Windows.Forms.RadioButton
    Public WithEvents _optDeviceCache_0 As System.Windows.Forms.RadioButton
    Public WithEvents lblMilliSecond As System.Windows.Forms.Label
    Public WithEvents lblSampleRateLabel As System.Windows.Forms.Label
    Public WithEvents SymbolTreeBox As SymbolIconLib.SymbolTreeBox
    Public WithEvents cmdModify As System.Windows.Forms.Button
    Public WithEvents cmdAdd As System.Windows.Forms.Button
    Public WithEvents cmdRemove As System.Windows.Forms.Button
    Public WithEvents lblRowMove As System.Windows.Forms.Label
    Public WithEvents picButtonPanel2 As System.Windows.Forms.Panel
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents optDeviceCache As Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray
    '注意: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTagSelectTable))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.StatusBar = New AxMSComctlLib.AxStatusBar
        Me.grdTagAssignTable = New AxMSFlexGridLib.AxMSFlexGrid
        Me.lblTagAssignTableLabel = New System.Windows.Forms.Label
        Me.optDeviceCache = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(Me.components)
        Me._optDeviceCache_1 = New System.Windows.Forms.RadioButton
        Me._optDeviceCache_0 = New System.Windows.Forms.RadioButton
        Me.picButtonPanel1 = New System.Windows.Forms.Panel
        Me.fraDeviceCache = New System.Windows.Forms.GroupBox
        Me.NumUdSampleRate = New System.Windows.Forms.NumericUpDown
        Me.lblMilliSecond = New System.Windows.Forms.Label
        Me.lblSampleRateLabel = New System.Windows.Forms.Label
        Me.SymbolTreeBox = New SymbolIconLib.SymbolTreeBox
        Me.cmdModify = New System.Windows.Forms.Button
        Me.cmdAdd = New System.Windows.Forms.Button
        Me.cmdRemove = New System.Windows.Forms.Button
        Me.lblRowMove = New System.Windows.Forms.Label
        Me.picButtonPanel2 = New System.Windows.Forms.Panel
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        CType(Me.StatusBar, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grdTagAssignTable, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.optDeviceCache, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.picButtonPanel1.SuspendLayout()
        Me.fraDeviceCache.SuspendLayout()
        CType(Me.NumUdSampleRate, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.picButtonPanel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'StatusBar
        '
        Me.StatusBar.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.StatusBar.Location = New System.Drawing.Point(0, 440)
        Me.StatusBar.Name = "StatusBar"
        Me.StatusBar.OcxState = CType(resources.GetObject("StatusBar.OcxState"), System.Windows.Forms.AxHost.State)
        Me.StatusBar.Size = New System.Drawing.Size(711, 26)
        Me.StatusBar.TabIndex = 11
        '
        'grdTagAssignTable
        '
        Me.grdTagAssignTable.Cols = 6
        Me.grdTagAssignTable.Rows = 1
        Me.grdTagAssignTable.Location = New System.Drawing.Point(4, 18)
        Me.grdTagAssignTable.Name = "grdTagAssignTable"
        Me.grdTagAssignTable.OcxState = CType(resources.GetObject("grdTagAssignTable.OcxState"), System.Windows.Forms.AxHost.State)
        Me.grdTagAssignTable.Size = New System.Drawing.Size(587, 392)
        Me.grdTagAssignTable.TabIndex = 8
        '
        'lblTagAssignTableLabel
        '
        Me.lblTagAssignTableLabel.BackColor = System.Drawing.SystemColors.Control
        Me.lblTagAssignTableLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTagAssignTableLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTagAssignTableLabel.Location = New System.Drawing.Point(6, 2)
        Me.lblTagAssignTableLabel.Name = "lblTagAssignTableLabel"
        Me.lblTagAssignTableLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTagAssignTableLabel.Size = New System.Drawing.Size(153, 17)
        Me.lblTagAssignTableLabel.TabIndex = 12
        Me.lblTagAssignTableLabel.Text = "タグ割付テーブル"
        '
        '_optDeviceCache_1
        '
        Me._optDeviceCache_1.BackColor = System.Drawing.SystemColors.Control
        Me._optDeviceCache_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._optDeviceCache_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optDeviceCache.SetIndex(Me._optDeviceCache_1, CType(1, Short))
        Me._optDeviceCache_1.Location = New System.Drawing.Point(6, 50)
        Me._optDeviceCache_1.Name = "_optDeviceCache_1"
        Me._optDeviceCache_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optDeviceCache_1.Size = New System.Drawing.Size(85, 16)
        Me._optDeviceCache_1.TabIndex = 6
        Me._optDeviceCache_1.TabStop = True
        Me._optDeviceCache_1.Text = "使用しない"
        Me._optDeviceCache_1.UseVisualStyleBackColor = False
        '
        '_optDeviceCache_0
        '
        Me._optDeviceCache_0.BackColor = System.Drawing.SystemColors.Control
        Me._optDeviceCache_0.Checked = True
        Me._optDeviceCache_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._optDeviceCache_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optDeviceCache.SetIndex(Me._optDeviceCache_0, CType(0, Short))
        Me._optDeviceCache_0.Location = New System.Drawing.Point(6, 29)
        Me._optDeviceCache_0.Name = "_optDeviceCache_0"
        Me._optDeviceCache_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optDeviceCache_0.Size = New System.Drawing.Size(73, 16)
        Me._optDeviceCache_0.TabIndex = 5
        Me._optDeviceCache_0.TabStop = True
        Me._optDeviceCache_0.Text = "使用する"
        Me._optDeviceCache_0.UseVisualStyleBackColor = False
        '
        'picButtonPanel1
        '
        Me.picButtonPanel1.BackColor = System.Drawing.SystemColors.Control
        Me.picButtonPanel1.Controls.Add(Me.fraDeviceCache)
        Me.picButtonPanel1.Controls.Add(Me.SymbolTreeBox)
        Me.picButtonPanel1.Controls.Add(Me.cmdModify)
        Me.picButtonPanel1.Controls.Add(Me.cmdAdd)
        Me.picButtonPanel1.Controls.Add(Me.cmdRemove)
        Me.picButtonPanel1.Controls.Add(Me.lblRowMove)
        Me.picButtonPanel1.Cursor = System.Windows.Forms.Cursors.Default
        Me.picButtonPanel1.Dock = System.Windows.Forms.DockStyle.Right
        Me.picButtonPanel1.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.picButtonPanel1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.picButtonPanel1.Location = New System.Drawing.Point(593, 0)
        Me.picButtonPanel1.Name = "picButtonPanel1"
        Me.picButtonPanel1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picButtonPanel1.Size = New System.Drawing.Size(118, 440)
        Me.picButtonPanel1.TabIndex = 13
        Me.picButtonPanel1.TabStop = True
        '
        'fraDeviceCache
        '
        Me.fraDeviceCache.BackColor = System.Drawing.SystemColors.Control
        Me.fraDeviceCache.Controls.Add(Me.NumUdSampleRate)
        Me.fraDeviceCache.Controls.Add(Me._optDeviceCache_1)
        Me.fraDeviceCache.Controls.Add(Me._optDeviceCache_0)
        Me.fraDeviceCache.Controls.Add(Me.lblMilliSecond)
        Me.fraDeviceCache.Controls.Add(Me.lblSampleRateLabel)
        Me.fraDeviceCache.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraDeviceCache.Location = New System.Drawing.Point(4, 129)
        Me.fraDeviceCache.Name = "fraDeviceCache"
        Me.fraDeviceCache.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraDeviceCache.Size = New System.Drawing.Size(113, 114)
        Me.fraDeviceCache.TabIndex = 15
        Me.fraDeviceCache.TabStop = False
        Me.fraDeviceCache.Text = "デバイスキャッシュ"
        '
        'NumUdSampleRate
        '
        Me.NumUdSampleRate.Location = New System.Drawing.Point(17, 89)
        Me.NumUdSampleRate.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.NumUdSampleRate.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumUdSampleRate.Name = "NumUdSampleRate"
        Me.NumUdSampleRate.Size = New System.Drawing.Size(64, 19)
        Me.NumUdSampleRate.TabIndex = 7
        Me.NumUdSampleRate.Value = New Decimal(New Integer() {1000, 0, 0, 0})
        '
        'lblMilliSecond
        '
        Me.lblMilliSecond.BackColor = System.Drawing.SystemColors.Control
        Me.lblMilliSecond.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblMilliSecond.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblMilliSecond.Location = New System.Drawing.Point(85, 90)
        Me.lblMilliSecond.Name = "lblMilliSecond"
        Me.lblMilliSecond.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblMilliSecond.Size = New System.Drawing.Size(21, 17)
        Me.lblMilliSecond.TabIndex = 18
        Me.lblMilliSecond.Text = "ms"
        '
        'lblSampleRateLabel
        '
        Me.lblSampleRateLabel.BackColor = System.Drawing.SystemColors.Control
        Me.lblSampleRateLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSampleRateLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSampleRateLabel.Location = New System.Drawing.Point(11, 72)
        Me.lblSampleRateLabel.Name = "lblSampleRateLabel"
        Me.lblSampleRateLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblSampleRateLabel.Size = New System.Drawing.Size(89, 14)
        Me.lblSampleRateLabel.TabIndex = 17
        Me.lblSampleRateLabel.Text = "ポーリング周期："
        '
        'SymbolTreeBox
        '
        Me.SymbolTreeBox.AutoScroll = True
        Me.SymbolTreeBox.DataCount = 1
        Me.SymbolTreeBox.DataType = SymbolIconLib.DataTypeTextBox.easyAppKind.easyUnsignedByte
        Me.SymbolTreeBox.DataTypeTextControl = Nothing
        Me.SymbolTreeBox.Description = Nothing
        Me.SymbolTreeBox.DevAddrType = SymbolIconLib.SymbolTreeBox.DevType.non
        Me.SymbolTreeBox.DeviceAddress = Nothing
        Me.SymbolTreeBox.DlgModal = SymbolIconLib.DataTypeTextBox.DlgModalType.DlgModelessMode
        Me.SymbolTreeBox.EnableGroup = False
        Me.SymbolTreeBox.EnableGroupArraySymbol = False
        Me.SymbolTreeBox.GroupStyle = SymbolIconLib.SymbolTreeBox.SymbolTreeBoxStyleType.ElementStyle
        Me.SymbolTreeBox.InputMode = SymbolIconLib.SymbolTreeBox.InputModeType.Inp_Both
        Me.SymbolTreeBox.Location = New System.Drawing.Point(22, 381)
        Me.SymbolTreeBox.MachineListControl = Nothing
        Me.SymbolTreeBox.MachineName = Nothing
        Me.SymbolTreeBox.Name = "SymbolTreeBox"
        Me.SymbolTreeBox.NodeName = Nothing
        Me.SymbolTreeBox.NumericUpDownControl = Nothing
        Me.SymbolTreeBox.SelectFirstSymbol = False
        Me.SymbolTreeBox.Size = New System.Drawing.Size(88, 29)
        Me.SymbolTreeBox.SymbolCheckResult = False
        Me.SymbolTreeBox.SymbolName = Nothing
        Me.SymbolTreeBox.SymbolStyle = SymbolIconLib.SymbolTreeBox.SymbolTreeBoxStyleType.ElementStyle
        Me.SymbolTreeBox.SymbolText = ""
        Me.SymbolTreeBox.SymbolTextEnabled = True
        Me.SymbolTreeBox.TabIndex = 14
        Me.SymbolTreeBox.TargetSheet = Nothing
        Me.SymbolTreeBox.Visible = False
        '
        'cmdModify
        '
        Me.cmdModify.BackColor = System.Drawing.SystemColors.Control
        Me.cmdModify.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdModify.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdModify.Location = New System.Drawing.Point(20, 50)
        Me.cmdModify.Name = "cmdModify"
        Me.cmdModify.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdModify.Size = New System.Drawing.Size(83, 21)
        Me.cmdModify.TabIndex = 3
        Me.cmdModify.Text = "編集..."
        Me.cmdModify.UseVisualStyleBackColor = False
        '
        'cmdAdd
        '
        Me.cmdAdd.BackColor = System.Drawing.SystemColors.Control
        Me.cmdAdd.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAdd.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAdd.Location = New System.Drawing.Point(20, 20)
        Me.cmdAdd.Name = "cmdAdd"
        Me.cmdAdd.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAdd.Size = New System.Drawing.Size(83, 21)
        Me.cmdAdd.TabIndex = 2
        Me.cmdAdd.Text = "追加..."
        Me.cmdAdd.UseVisualStyleBackColor = False
        '
        'cmdRemove
        '
        Me.cmdRemove.BackColor = System.Drawing.SystemColors.Control
        Me.cmdRemove.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdRemove.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdRemove.Location = New System.Drawing.Point(20, 80)
        Me.cmdRemove.Name = "cmdRemove"
        Me.cmdRemove.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdRemove.Size = New System.Drawing.Size(83, 21)
        Me.cmdRemove.TabIndex = 4
        Me.cmdRemove.Text = "削除"
        Me.cmdRemove.UseVisualStyleBackColor = False
        '
        'lblRowMove
        '
        Me.lblRowMove.BackColor = System.Drawing.SystemColors.Control
        Me.lblRowMove.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblRowMove.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblRowMove.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblRowMove.Location = New System.Drawing.Point(32, 314)
        Me.lblRowMove.Name = "lblRowMove"
        Me.lblRowMove.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblRowMove.Size = New System.Drawing.Size(71, 21)
        Me.lblRowMove.TabIndex = 13
        '
        'picButtonPanel2
        '
        Me.picButtonPanel2.BackColor = System.Drawing.SystemColors.Control
        Me.picButtonPanel2.Controls.Add(Me.cmdOK)
        Me.picButtonPanel2.Controls.Add(Me.cmdCancel)
        Me.picButtonPanel2.Cursor = System.Windows.Forms.Cursors.Default
        Me.picButtonPanel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.picButtonPanel2.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.picButtonPanel2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.picButtonPanel2.Location = New System.Drawing.Point(0, 412)
        Me.picButtonPanel2.Name = "picButtonPanel2"
        Me.picButtonPanel2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picButtonPanel2.Size = New System.Drawing.Size(593, 28)
        Me.picButtonPanel2.TabIndex = 14
        Me.picButtonPanel2.TabStop = True
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(203, 4)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(74, 21)
        Me.cmdOK.TabIndex = 0
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = False
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(339, 4)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(74, 21)
        Me.cmdCancel.TabIndex = 1
        Me.cmdCancel.Text = "キャンセル"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'frmTagSelectTable
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(711, 466)
        Me.ControlBox = False
        Me.Controls.Add(Me.picButtonPanel2)
        Me.Controls.Add(Me.picButtonPanel1)
        Me.Controls.Add(Me.StatusBar)
        Me.Controls.Add(Me.grdTagAssignTable)
        Me.Controls.Add(Me.lblTagAssignTableLabel)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Location = New System.Drawing.Point(4, 21)
        Me.Name = "frmTagSelectTable"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "タグ割付"
        CType(Me.StatusBar, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grdTagAssignTable, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.optDeviceCache, System.ComponentModel.ISupportInitialize).EndInit()
        Me.picButtonPanel1.ResumeLayout(False)
        Me.fraDeviceCache.ResumeLayout(False)
        CType(Me.NumUdSampleRate, System.ComponentModel.ISupportInitialize).EndInit()
        Me.picButtonPanel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Public ToolTip1 As System.Windows.Forms.ToolTip
#End Region 
End Class
