Partial Class frmProCfSample
#Region "Windows Form Designer generated code "
	Public Sub New()
		MyBase.New()
		If m_vb6FormDefInstance Is Nothing Then
			If m_InitializingDefInstance Then
				m_vb6FormDefInstance = Me
			Else
				Try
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
	Public WithEvents txtTableName As System.Windows.Forms.TextBox
    Public WithEvents _Option2_4 As System.Windows.Forms.RadioButton
    Public WithEvents _Option2_3 As System.Windows.Forms.RadioButton
    Public WithEvents _Option2_2 As System.Windows.Forms.RadioButton
    Public WithEvents _Option2_1 As System.Windows.Forms.RadioButton
    Public WithEvents _Option2_0 As System.Windows.Forms.RadioButton
    Public WithEvents fCreateTableUnit As System.Windows.Forms.GroupBox
	Public WithEvents fraDatabaseSetting As System.Windows.Forms.GroupBox
	Public WithEvents insertAsString As System.Windows.Forms.CheckBox
	Public WithEvents chkCfFileDelete As System.Windows.Forms.CheckBox
	Public WithEvents chkSync As System.Windows.Forms.CheckBox
	Public WithEvents treNodeList As AxMSComctlLib.AxTreeView
	Public WithEvents lblBeforeDay As System.Windows.Forms.Label
	Public WithEvents fraTarget As System.Windows.Forms.GroupBox
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents lblVersion As System.Windows.Forms.Label
	Public WithEvents lblVersionLabel As System.Windows.Forms.Label
    Friend WithEvents NumUdDelDay As System.Windows.Forms.NumericUpDown
    Friend WithEvents DbConnection As DBConCtl.DBConnection
	Public WithEvents Option2 As Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmProCfSample))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.fraDatabaseSetting = New System.Windows.Forms.GroupBox()
		Me.fCreateTableUnit = New System.Windows.Forms.GroupBox()
		Me.txtTableName = New System.Windows.Forms.TextBox()
		Me._Option2_4 = New System.Windows.Forms.RadioButton()
		Me._Option2_3 = New System.Windows.Forms.RadioButton()
		Me._Option2_2 = New System.Windows.Forms.RadioButton()
		Me._Option2_1 = New System.Windows.Forms.RadioButton()
		Me._Option2_0 = New System.Windows.Forms.RadioButton()
		Me.DbConnection = New DBConCtl.DBConnection()
		Me.fraTarget = New System.Windows.Forms.GroupBox()
		Me.NumUdDelDay = New System.Windows.Forms.NumericUpDown()
		Me.insertAsString = New System.Windows.Forms.CheckBox()
		Me.chkCfFileDelete = New System.Windows.Forms.CheckBox()
		Me.chkSync = New System.Windows.Forms.CheckBox()
		Me.treNodeList = New AxMSComctlLib.AxTreeView()
		Me.lblBeforeDay = New System.Windows.Forms.Label()
		Me.cmdOK = New System.Windows.Forms.Button()
		Me.cmdCancel = New System.Windows.Forms.Button()
		Me.lblVersion = New System.Windows.Forms.Label()
		Me.lblVersionLabel = New System.Windows.Forms.Label()
		Me.Option2 = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(Me.components)
		Me.fraDatabaseSetting.SuspendLayout()
		Me.fCreateTableUnit.SuspendLayout()
		Me.fraTarget.SuspendLayout()
		CType(Me.NumUdDelDay, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.treNodeList, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.Option2, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'fraDatabaseSetting
		'
		Me.fraDatabaseSetting.BackColor = System.Drawing.SystemColors.Control
		Me.fraDatabaseSetting.Controls.Add(Me.fCreateTableUnit)
		Me.fraDatabaseSetting.Controls.Add(Me.DbConnection)
		Me.fraDatabaseSetting.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraDatabaseSetting.Location = New System.Drawing.Point(4, 20)
		Me.fraDatabaseSetting.Name = "fraDatabaseSetting"
		Me.fraDatabaseSetting.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraDatabaseSetting.Size = New System.Drawing.Size(357, 269)
		Me.fraDatabaseSetting.TabIndex = 15
		Me.fraDatabaseSetting.TabStop = False
		Me.fraDatabaseSetting.Text = "データベース情報"
		'
		'fCreateTableUnit
		'
		Me.fCreateTableUnit.BackColor = System.Drawing.SystemColors.Control
		Me.fCreateTableUnit.Controls.Add(Me.txtTableName)
		Me.fCreateTableUnit.Controls.Add(Me._Option2_4)
		Me.fCreateTableUnit.Controls.Add(Me._Option2_3)
		Me.fCreateTableUnit.Controls.Add(Me._Option2_2)
		Me.fCreateTableUnit.Controls.Add(Me._Option2_1)
		Me.fCreateTableUnit.Controls.Add(Me._Option2_0)
		Me.fCreateTableUnit.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fCreateTableUnit.Location = New System.Drawing.Point(107, 144)
		Me.fCreateTableUnit.Name = "fCreateTableUnit"
		Me.fCreateTableUnit.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fCreateTableUnit.Size = New System.Drawing.Size(239, 89)
		Me.fCreateTableUnit.TabIndex = 20
		Me.fCreateTableUnit.TabStop = False
		Me.fCreateTableUnit.Text = "テーブル作成単位"
		'
		'txtTableName
		'
		Me.txtTableName.AcceptsReturn = True
		Me.txtTableName.BackColor = System.Drawing.SystemColors.InactiveBorder
		Me.txtTableName.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtTableName.Enabled = False
		Me.txtTableName.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtTableName.Location = New System.Drawing.Point(24, 61)
		Me.txtTableName.MaxLength = 0
		Me.txtTableName.Name = "txtTableName"
		Me.txtTableName.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtTableName.Size = New System.Drawing.Size(209, 19)
		Me.txtTableName.TabIndex = 8
		'
		'_Option2_4
		'
		Me._Option2_4.BackColor = System.Drawing.SystemColors.Control
		Me._Option2_4.Cursor = System.Windows.Forms.Cursors.Default
		Me._Option2_4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Option2.SetIndex(Me._Option2_4, CType(4, Short))
		Me._Option2_4.Location = New System.Drawing.Point(16, 37)
		Me._Option2_4.Name = "_Option2_4"
		Me._Option2_4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Option2_4.Size = New System.Drawing.Size(209, 25)
		Me._Option2_4.TabIndex = 7
		Me._Option2_4.TabStop = True
		Me._Option2_4.Tag = "S"
		Me._Option2_4.Text = "テーブル名指定"
		Me._Option2_4.UseVisualStyleBackColor = False
		'
		'_Option2_3
		'
		Me._Option2_3.BackColor = System.Drawing.SystemColors.Control
		Me._Option2_3.Cursor = System.Windows.Forms.Cursors.Default
		Me._Option2_3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Option2.SetIndex(Me._Option2_3, CType(3, Short))
		Me._Option2_3.Location = New System.Drawing.Point(181, 17)
		Me._Option2_3.Name = "_Option2_3"
		Me._Option2_3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Option2_3.Size = New System.Drawing.Size(53, 21)
		Me._Option2_3.TabIndex = 6
		Me._Option2_3.TabStop = True
		Me._Option2_3.Tag = "N"
		Me._Option2_3.Text = "なし"
		Me._Option2_3.UseVisualStyleBackColor = False
		'
		'_Option2_2
		'
		Me._Option2_2.BackColor = System.Drawing.SystemColors.Control
		Me._Option2_2.Cursor = System.Windows.Forms.Cursors.Default
		Me._Option2_2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Option2.SetIndex(Me._Option2_2, CType(2, Short))
		Me._Option2_2.Location = New System.Drawing.Point(123, 17)
		Me._Option2_2.Name = "_Option2_2"
		Me._Option2_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Option2_2.Size = New System.Drawing.Size(53, 21)
		Me._Option2_2.TabIndex = 5
		Me._Option2_2.TabStop = True
		Me._Option2_2.Tag = "Y"
		Me._Option2_2.Text = "年"
		Me._Option2_2.UseVisualStyleBackColor = False
		'
		'_Option2_1
		'
		Me._Option2_1.BackColor = System.Drawing.SystemColors.Control
		Me._Option2_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._Option2_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Option2.SetIndex(Me._Option2_1, CType(1, Short))
		Me._Option2_1.Location = New System.Drawing.Point(64, 17)
		Me._Option2_1.Name = "_Option2_1"
		Me._Option2_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Option2_1.Size = New System.Drawing.Size(55, 21)
		Me._Option2_1.TabIndex = 4
		Me._Option2_1.TabStop = True
		Me._Option2_1.Tag = "M"
		Me._Option2_1.Text = "月"
		Me._Option2_1.UseVisualStyleBackColor = False
		'
		'_Option2_0
		'
		Me._Option2_0.BackColor = System.Drawing.SystemColors.Control
		Me._Option2_0.Checked = True
		Me._Option2_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._Option2_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Option2.SetIndex(Me._Option2_0, CType(0, Short))
		Me._Option2_0.Location = New System.Drawing.Point(16, 17)
		Me._Option2_0.Name = "_Option2_0"
		Me._Option2_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Option2_0.Size = New System.Drawing.Size(45, 21)
		Me._Option2_0.TabIndex = 3
		Me._Option2_0.TabStop = True
		Me._Option2_0.Tag = "D"
		Me._Option2_0.Text = "日"
		Me._Option2_0.UseVisualStyleBackColor = False
		'
		'DbConnection
		'
		Me.DbConnection.Attestation = "Windows 認証"
		Me.DbConnection.AttestationBackColor = System.Drawing.SystemColors.Window
		Me.DbConnection.AttestationEnable = True
		Me.DbConnection.AttestationForeColor = System.Drawing.SystemColors.WindowText
		Me.DbConnection.AttestationListIndex = CType(1, Short)
		Me.DbConnection.ConnectionEnable = True
		Me.DbConnection.ConnectionTime = 10
		Me.DbConnection.DatabaseName = "MESActionDB"
		Me.DbConnection.DatabaseNameBackColor = System.Drawing.SystemColors.Control
		Me.DbConnection.DatabaseNameEnable = True
		Me.DbConnection.DatabaseNameForeColor = System.Drawing.SystemColors.ControlText
		Me.DbConnection.DetailsSettingEnable = True
		Me.DbConnection.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.DbConnection.Location = New System.Drawing.Point(4, 13)
		Me.DbConnection.Name = "DbConnection"
		Me.DbConnection.Password = ""
		Me.DbConnection.PasswordBackColor = System.Drawing.SystemColors.Control
		Me.DbConnection.PasswordEnable = False
		Me.DbConnection.PasswordForeColor = System.Drawing.SystemColors.WindowText
		Me.DbConnection.RetryCount = CType(3, Short)
		Me.DbConnection.ServerName = "(local)\SQLEXPRESS"
		Me.DbConnection.ServerNameBackColor = System.Drawing.SystemColors.Window
		Me.DbConnection.ServerNameEnable = True
		Me.DbConnection.ServerNameForeColor = System.Drawing.SystemColors.WindowText
		Me.DbConnection.Size = New System.Drawing.Size(348, 253)
		Me.DbConnection.SQLTimeout = 30
		Me.DbConnection.TabIndex = 21
		Me.DbConnection.TableUnitEnable = False
		Me.DbConnection.TableUnitVisible = False
		Me.DbConnection.UserName = ""
		Me.DbConnection.UserNameBackColor = System.Drawing.SystemColors.Control
		Me.DbConnection.UserNameEnable = False
		Me.DbConnection.UserNameForeColor = System.Drawing.SystemColors.WindowText
		'
		'fraTarget
		'
		Me.fraTarget.BackColor = System.Drawing.SystemColors.Control
		Me.fraTarget.Controls.Add(Me.NumUdDelDay)
		Me.fraTarget.Controls.Add(Me.insertAsString)
		Me.fraTarget.Controls.Add(Me.chkCfFileDelete)
		Me.fraTarget.Controls.Add(Me.chkSync)
		Me.fraTarget.Controls.Add(Me.treNodeList)
		Me.fraTarget.Controls.Add(Me.lblBeforeDay)
		Me.fraTarget.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraTarget.Location = New System.Drawing.Point(367, 20)
		Me.fraTarget.Name = "fraTarget"
		Me.fraTarget.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraTarget.Size = New System.Drawing.Size(249, 269)
		Me.fraTarget.TabIndex = 14
		Me.fraTarget.TabStop = False
		Me.fraTarget.Text = "読み出し元"
		'
		'NumUdDelDay
		'
		Me.NumUdDelDay.Location = New System.Drawing.Point(49, 219)
		Me.NumUdDelDay.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
		Me.NumUdDelDay.Name = "NumUdDelDay"
		Me.NumUdDelDay.Size = New System.Drawing.Size(40, 19)
		Me.NumUdDelDay.TabIndex = 20
		Me.NumUdDelDay.Value = New Decimal(New Integer() {1, 0, 0, 0})
		'
		'insertAsString
		'
		Me.insertAsString.AutoSize = True
		Me.insertAsString.BackColor = System.Drawing.SystemColors.Control
		Me.insertAsString.Cursor = System.Windows.Forms.Cursors.Default
		Me.insertAsString.ForeColor = System.Drawing.SystemColors.ControlText
		Me.insertAsString.Location = New System.Drawing.Point(18, 240)
		Me.insertAsString.Name = "insertAsString"
		Me.insertAsString.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.insertAsString.Size = New System.Drawing.Size(219, 16)
		Me.insertAsString.TabIndex = 13
		Me.insertAsString.Text = "サンプリングデータを文字列として挿入する"
		Me.insertAsString.UseVisualStyleBackColor = False
		'
		'chkCfFileDelete
		'
		Me.chkCfFileDelete.BackColor = System.Drawing.SystemColors.Control
		Me.chkCfFileDelete.CausesValidation = False
		Me.chkCfFileDelete.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkCfFileDelete.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkCfFileDelete.Location = New System.Drawing.Point(18, 200)
		Me.chkCfFileDelete.Name = "chkCfFileDelete"
		Me.chkCfFileDelete.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkCfFileDelete.Size = New System.Drawing.Size(168, 21)
		Me.chkCfFileDelete.TabIndex = 11
		Me.chkCfFileDelete.Text = "CFカードのデータを削除する"
		Me.chkCfFileDelete.UseVisualStyleBackColor = False
		'
		'chkSync
		'
		Me.chkSync.BackColor = System.Drawing.SystemColors.Control
		Me.chkSync.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkSync.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkSync.Location = New System.Drawing.Point(18, 182)
		Me.chkSync.Name = "chkSync"
		Me.chkSync.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkSync.Size = New System.Drawing.Size(168, 21)
		Me.chkSync.TabIndex = 10
		Me.chkSync.Text = "初回起動時の同期化を行う"
		Me.chkSync.UseVisualStyleBackColor = False
		'
		'treNodeList
		'
		Me.treNodeList.Location = New System.Drawing.Point(8, 14)
		Me.treNodeList.Name = "treNodeList"
		Me.treNodeList.OcxState = CType(resources.GetObject("treNodeList.OcxState"), System.Windows.Forms.AxHost.State)
		Me.treNodeList.Size = New System.Drawing.Size(226, 158)
		Me.treNodeList.TabIndex = 9
		'
		'lblBeforeDay
		'
		Me.lblBeforeDay.BackColor = System.Drawing.SystemColors.Control
		Me.lblBeforeDay.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblBeforeDay.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblBeforeDay.Location = New System.Drawing.Point(89, 224)
		Me.lblBeforeDay.Name = "lblBeforeDay"
		Me.lblBeforeDay.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblBeforeDay.Size = New System.Drawing.Size(101, 15)
		Me.lblBeforeDay.TabIndex = 19
		Me.lblBeforeDay.Text = "日前"
		'
		'cmdOK
		'
		Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOK.Location = New System.Drawing.Point(142, 296)
		Me.cmdOK.Name = "cmdOK"
		Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdOK.Size = New System.Drawing.Size(65, 23)
		Me.cmdOK.TabIndex = 0
		Me.cmdOK.Text = "OK"
		Me.cmdOK.UseVisualStyleBackColor = False
		'
		'cmdCancel
		'
		Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCancel.CausesValidation = False
		Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCancel.Location = New System.Drawing.Point(352, 296)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCancel.Size = New System.Drawing.Size(65, 23)
		Me.cmdCancel.TabIndex = 1
		Me.cmdCancel.Text = "キャンセル"
		Me.cmdCancel.UseVisualStyleBackColor = False
		'
		'lblVersion
		'
		Me.lblVersion.BackColor = System.Drawing.SystemColors.Control
		Me.lblVersion.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblVersion.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblVersion.Location = New System.Drawing.Point(536, 4)
		Me.lblVersion.Name = "lblVersion"
		Me.lblVersion.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblVersion.Size = New System.Drawing.Size(49, 13)
		Me.lblVersion.TabIndex = 17
		Me.lblVersion.Text = "X.XX.XXX"
		Me.lblVersion.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'lblVersionLabel
		'
		Me.lblVersionLabel.BackColor = System.Drawing.SystemColors.Control
		Me.lblVersionLabel.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblVersionLabel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblVersionLabel.Location = New System.Drawing.Point(472, 4)
		Me.lblVersionLabel.Name = "lblVersionLabel"
		Me.lblVersionLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblVersionLabel.Size = New System.Drawing.Size(67, 13)
		Me.lblVersionLabel.TabIndex = 16
		Me.lblVersionLabel.Text = "EX Version"
		'
		'frmProCfSample
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(622, 340)
		Me.Controls.Add(Me.fraDatabaseSetting)
		Me.Controls.Add(Me.fraTarget)
		Me.Controls.Add(Me.cmdOK)
		Me.Controls.Add(Me.cmdCancel)
		Me.Controls.Add(Me.lblVersion)
		Me.Controls.Add(Me.lblVersionLabel)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Location = New System.Drawing.Point(3, 19)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmProCfSample"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "GP CFカード サンプリングデータファイル収集アクション"
		Me.fraDatabaseSetting.ResumeLayout(False)
		Me.fCreateTableUnit.ResumeLayout(False)
		Me.fCreateTableUnit.PerformLayout()
		Me.fraTarget.ResumeLayout(False)
		Me.fraTarget.PerformLayout()
		CType(Me.NumUdDelDay, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.treNodeList, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.Option2, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)

	End Sub
#End Region 
End Class
