Option Strict Off
Option Explicit On
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmDetailSetting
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
	Public WithEvents txtSQLTimeOut As System.Windows.Forms.TextBox
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents txtServerConnectionTime As System.Windows.Forms.TextBox
	Public WithEvents txtRetryCount As System.Windows.Forms.TextBox
	Public WithEvents lblTimeOutSecondLabel As System.Windows.Forms.Label
	Public WithEvents lblSQLCommandTimeoutLabel As System.Windows.Forms.Label
	Public WithEvents lblCommandSettingLabel As System.Windows.Forms.Label
	Public WithEvents lblServerSettingLabel As System.Windows.Forms.Label
	Public WithEvents lblServerConnectionTimeLabel As System.Windows.Forms.Label
	Public WithEvents lblRetryCountLabel As System.Windows.Forms.Label
	Public WithEvents lblSecondLabel As System.Windows.Forms.Label
	'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
	'Windows フォーム デザイナを使用して変更できます。
	'コード エディタを使って変更しないでください。
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Dim resources As System.Resources.ResourceManager
		resources = New System.Resources.ResourceManager(GetType(DBConCtl.frmDetailSetting))
		Me.components = New System.ComponentModel.Container
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.txtSQLTimeOut = New System.Windows.Forms.TextBox
		Me.cmdCancel = New System.Windows.Forms.Button
		Me.cmdOK = New System.Windows.Forms.Button
		Me.txtServerConnectionTime = New System.Windows.Forms.TextBox
		Me.txtRetryCount = New System.Windows.Forms.TextBox
		Me.lblTimeOutSecondLabel = New System.Windows.Forms.Label
		Me.lblSQLCommandTimeoutLabel = New System.Windows.Forms.Label
		Me.lblCommandSettingLabel = New System.Windows.Forms.Label
		Me.lblServerSettingLabel = New System.Windows.Forms.Label
		Me.lblServerConnectionTimeLabel = New System.Windows.Forms.Label
		Me.lblRetryCountLabel = New System.Windows.Forms.Label
		Me.lblSecondLabel = New System.Windows.Forms.Label
		Me.SuspendLayout()
		ToolTip1.Active = True
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Text = "詳細設定"
		Me.ClientSize = New System.Drawing.Size(329, 212)
		Me.Location = New System.Drawing.Point(3, 22)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ControlBox = True
		Me.Enabled = True
		Me.KeyPreview = False
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.HelpButton = False
		Me.WindowState = System.Windows.Forms.FormWindowState.Normal
		Me.Name = "frmDetailSetting"
		txtSQLTimeOut.AutoSize = False
		txtSQLTimeOut.Size = New System.Drawing.Size(105, 25)
		txtSQLTimeOut.Location = New System.Drawing.Point(184, 136)
		txtSQLTimeOut.TabIndex = 10
		txtSQLTimeOut.AcceptsReturn = True
		txtSQLTimeOut.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
		txtSQLTimeOut.BackColor = System.Drawing.SystemColors.Window
		txtSQLTimeOut.CausesValidation = True
		txtSQLTimeOut.Enabled = True
		txtSQLTimeOut.ForeColor = System.Drawing.SystemColors.WindowText
		txtSQLTimeOut.HideSelection = True
		txtSQLTimeOut.ReadOnly = False
		txtSQLTimeOut.MaxLength = 0
		txtSQLTimeOut.Cursor = System.Windows.Forms.Cursors.IBeam
		txtSQLTimeOut.MultiLine = False
		txtSQLTimeOut.RightToLeft = System.Windows.Forms.RightToLeft.No
		txtSQLTimeOut.ScrollBars = System.Windows.Forms.ScrollBars.None
		txtSQLTimeOut.TabStop = True
		txtSQLTimeOut.Visible = True
		txtSQLTimeOut.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		txtSQLTimeOut.Name = "txtSQLTimeOut"
		cmdCancel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		cmdCancel.Text = "キャンセル"
		cmdCancel.Size = New System.Drawing.Size(67, 23)
		cmdCancel.Location = New System.Drawing.Point(196, 176)
		cmdCancel.TabIndex = 1
		cmdCancel.BackColor = System.Drawing.SystemColors.Control
		cmdCancel.CausesValidation = True
		cmdCancel.Enabled = True
		cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
		cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
		cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		cmdCancel.TabStop = True
		cmdCancel.Name = "cmdCancel"
		cmdOK.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		cmdOK.Text = "OK"
		cmdOK.Size = New System.Drawing.Size(67, 23)
		cmdOK.Location = New System.Drawing.Point(72, 176)
		cmdOK.TabIndex = 0
		cmdOK.BackColor = System.Drawing.SystemColors.Control
		cmdOK.CausesValidation = True
		cmdOK.Enabled = True
		cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
		cmdOK.Cursor = System.Windows.Forms.Cursors.Default
		cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
		cmdOK.TabStop = True
		cmdOK.Name = "cmdOK"
		txtServerConnectionTime.AutoSize = False
		txtServerConnectionTime.Size = New System.Drawing.Size(101, 19)
		txtServerConnectionTime.Location = New System.Drawing.Point(184, 42)
		txtServerConnectionTime.TabIndex = 2
		txtServerConnectionTime.AcceptsReturn = True
		txtServerConnectionTime.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
		txtServerConnectionTime.BackColor = System.Drawing.SystemColors.Window
		txtServerConnectionTime.CausesValidation = True
		txtServerConnectionTime.Enabled = True
		txtServerConnectionTime.ForeColor = System.Drawing.SystemColors.WindowText
		txtServerConnectionTime.HideSelection = True
		txtServerConnectionTime.ReadOnly = False
		txtServerConnectionTime.MaxLength = 0
		txtServerConnectionTime.Cursor = System.Windows.Forms.Cursors.IBeam
		txtServerConnectionTime.MultiLine = False
		txtServerConnectionTime.RightToLeft = System.Windows.Forms.RightToLeft.No
		txtServerConnectionTime.ScrollBars = System.Windows.Forms.ScrollBars.None
		txtServerConnectionTime.TabStop = True
		txtServerConnectionTime.Visible = True
		txtServerConnectionTime.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		txtServerConnectionTime.Name = "txtServerConnectionTime"
		txtRetryCount.AutoSize = False
		txtRetryCount.Size = New System.Drawing.Size(101, 19)
		txtRetryCount.Location = New System.Drawing.Point(184, 74)
		txtRetryCount.TabIndex = 3
		txtRetryCount.AcceptsReturn = True
		txtRetryCount.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
		txtRetryCount.BackColor = System.Drawing.SystemColors.Window
		txtRetryCount.CausesValidation = True
		txtRetryCount.Enabled = True
		txtRetryCount.ForeColor = System.Drawing.SystemColors.WindowText
		txtRetryCount.HideSelection = True
		txtRetryCount.ReadOnly = False
		txtRetryCount.MaxLength = 0
		txtRetryCount.Cursor = System.Windows.Forms.Cursors.IBeam
		txtRetryCount.MultiLine = False
		txtRetryCount.RightToLeft = System.Windows.Forms.RightToLeft.No
		txtRetryCount.ScrollBars = System.Windows.Forms.ScrollBars.None
		txtRetryCount.TabStop = True
		txtRetryCount.Visible = True
		txtRetryCount.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		txtRetryCount.Name = "txtRetryCount"
		lblTimeOutSecondLabel.Text = "秒"
		lblTimeOutSecondLabel.Size = New System.Drawing.Size(31, 15)
		lblTimeOutSecondLabel.Location = New System.Drawing.Point(296, 144)
		lblTimeOutSecondLabel.TabIndex = 11
		lblTimeOutSecondLabel.TextAlign = System.Drawing.ContentAlignment.TopLeft
		lblTimeOutSecondLabel.BackColor = System.Drawing.SystemColors.Control
		lblTimeOutSecondLabel.Enabled = True
		lblTimeOutSecondLabel.ForeColor = System.Drawing.SystemColors.ControlText
		lblTimeOutSecondLabel.Cursor = System.Windows.Forms.Cursors.Default
		lblTimeOutSecondLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
		lblTimeOutSecondLabel.UseMnemonic = True
		lblTimeOutSecondLabel.Visible = True
		lblTimeOutSecondLabel.AutoSize = False
		lblTimeOutSecondLabel.BorderStyle = System.Windows.Forms.BorderStyle.None
		lblTimeOutSecondLabel.Name = "lblTimeOutSecondLabel"
		lblSQLCommandTimeoutLabel.Text = "SQLコマンドタイムアウト"
		lblSQLCommandTimeoutLabel.Size = New System.Drawing.Size(137, 17)
		lblSQLCommandTimeoutLabel.Location = New System.Drawing.Point(32, 136)
		lblSQLCommandTimeoutLabel.TabIndex = 9
		lblSQLCommandTimeoutLabel.TextAlign = System.Drawing.ContentAlignment.TopLeft
		lblSQLCommandTimeoutLabel.BackColor = System.Drawing.SystemColors.Control
		lblSQLCommandTimeoutLabel.Enabled = True
		lblSQLCommandTimeoutLabel.ForeColor = System.Drawing.SystemColors.ControlText
		lblSQLCommandTimeoutLabel.Cursor = System.Windows.Forms.Cursors.Default
		lblSQLCommandTimeoutLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
		lblSQLCommandTimeoutLabel.UseMnemonic = True
		lblSQLCommandTimeoutLabel.Visible = True
		lblSQLCommandTimeoutLabel.AutoSize = False
		lblSQLCommandTimeoutLabel.BorderStyle = System.Windows.Forms.BorderStyle.None
		lblSQLCommandTimeoutLabel.Name = "lblSQLCommandTimeoutLabel"
		lblCommandSettingLabel.Text = "コマンド設定："
		lblCommandSettingLabel.Size = New System.Drawing.Size(121, 17)
		lblCommandSettingLabel.Location = New System.Drawing.Point(8, 104)
		lblCommandSettingLabel.TabIndex = 8
		lblCommandSettingLabel.TextAlign = System.Drawing.ContentAlignment.TopLeft
		lblCommandSettingLabel.BackColor = System.Drawing.SystemColors.Control
		lblCommandSettingLabel.Enabled = True
		lblCommandSettingLabel.ForeColor = System.Drawing.SystemColors.ControlText
		lblCommandSettingLabel.Cursor = System.Windows.Forms.Cursors.Default
		lblCommandSettingLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
		lblCommandSettingLabel.UseMnemonic = True
		lblCommandSettingLabel.Visible = True
		lblCommandSettingLabel.AutoSize = False
		lblCommandSettingLabel.BorderStyle = System.Windows.Forms.BorderStyle.None
		lblCommandSettingLabel.Name = "lblCommandSettingLabel"
		lblServerSettingLabel.Text = "サーバ設定："
		lblServerSettingLabel.Size = New System.Drawing.Size(127, 17)
		lblServerSettingLabel.Location = New System.Drawing.Point(6, 12)
		lblServerSettingLabel.TabIndex = 7
		lblServerSettingLabel.TextAlign = System.Drawing.ContentAlignment.TopLeft
		lblServerSettingLabel.BackColor = System.Drawing.SystemColors.Control
		lblServerSettingLabel.Enabled = True
		lblServerSettingLabel.ForeColor = System.Drawing.SystemColors.ControlText
		lblServerSettingLabel.Cursor = System.Windows.Forms.Cursors.Default
		lblServerSettingLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
		lblServerSettingLabel.UseMnemonic = True
		lblServerSettingLabel.Visible = True
		lblServerSettingLabel.AutoSize = False
		lblServerSettingLabel.BorderStyle = System.Windows.Forms.BorderStyle.None
		lblServerSettingLabel.Name = "lblServerSettingLabel"
		lblServerConnectionTimeLabel.Text = "サーバ接続タイム："
		lblServerConnectionTimeLabel.Size = New System.Drawing.Size(155, 17)
		lblServerConnectionTimeLabel.Location = New System.Drawing.Point(26, 42)
		lblServerConnectionTimeLabel.TabIndex = 6
		lblServerConnectionTimeLabel.TextAlign = System.Drawing.ContentAlignment.TopLeft
		lblServerConnectionTimeLabel.BackColor = System.Drawing.SystemColors.Control
		lblServerConnectionTimeLabel.Enabled = True
		lblServerConnectionTimeLabel.ForeColor = System.Drawing.SystemColors.ControlText
		lblServerConnectionTimeLabel.Cursor = System.Windows.Forms.Cursors.Default
		lblServerConnectionTimeLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
		lblServerConnectionTimeLabel.UseMnemonic = True
		lblServerConnectionTimeLabel.Visible = True
		lblServerConnectionTimeLabel.AutoSize = False
		lblServerConnectionTimeLabel.BorderStyle = System.Windows.Forms.BorderStyle.None
		lblServerConnectionTimeLabel.Name = "lblServerConnectionTimeLabel"
		lblRetryCountLabel.Text = "リトライ回数："
		lblRetryCountLabel.Size = New System.Drawing.Size(155, 17)
		lblRetryCountLabel.Location = New System.Drawing.Point(26, 76)
		lblRetryCountLabel.TabIndex = 5
		lblRetryCountLabel.TextAlign = System.Drawing.ContentAlignment.TopLeft
		lblRetryCountLabel.BackColor = System.Drawing.SystemColors.Control
		lblRetryCountLabel.Enabled = True
		lblRetryCountLabel.ForeColor = System.Drawing.SystemColors.ControlText
		lblRetryCountLabel.Cursor = System.Windows.Forms.Cursors.Default
		lblRetryCountLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
		lblRetryCountLabel.UseMnemonic = True
		lblRetryCountLabel.Visible = True
		lblRetryCountLabel.AutoSize = False
		lblRetryCountLabel.BorderStyle = System.Windows.Forms.BorderStyle.None
		lblRetryCountLabel.Name = "lblRetryCountLabel"
		lblSecondLabel.Text = "秒"
		lblSecondLabel.Size = New System.Drawing.Size(31, 15)
		lblSecondLabel.Location = New System.Drawing.Point(292, 48)
		lblSecondLabel.TabIndex = 4
		lblSecondLabel.TextAlign = System.Drawing.ContentAlignment.TopLeft
		lblSecondLabel.BackColor = System.Drawing.SystemColors.Control
		lblSecondLabel.Enabled = True
		lblSecondLabel.ForeColor = System.Drawing.SystemColors.ControlText
		lblSecondLabel.Cursor = System.Windows.Forms.Cursors.Default
		lblSecondLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
		lblSecondLabel.UseMnemonic = True
		lblSecondLabel.Visible = True
		lblSecondLabel.AutoSize = False
		lblSecondLabel.BorderStyle = System.Windows.Forms.BorderStyle.None
		lblSecondLabel.Name = "lblSecondLabel"
		Me.Controls.Add(txtSQLTimeOut)
		Me.Controls.Add(cmdCancel)
		Me.Controls.Add(cmdOK)
		Me.Controls.Add(txtServerConnectionTime)
		Me.Controls.Add(txtRetryCount)
		Me.Controls.Add(lblTimeOutSecondLabel)
		Me.Controls.Add(lblSQLCommandTimeoutLabel)
		Me.Controls.Add(lblCommandSettingLabel)
		Me.Controls.Add(lblServerSettingLabel)
		Me.Controls.Add(lblServerConnectionTimeLabel)
		Me.Controls.Add(lblRetryCountLabel)
		Me.Controls.Add(lblSecondLabel)
		Me.ResumeLayout(False)
		Me.PerformLayout()
	End Sub
#End Region 
End Class
