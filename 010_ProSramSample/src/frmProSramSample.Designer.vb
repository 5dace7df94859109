Partial Class frmProSramSample
#Region "Windows フォーム デザイナで生成されたコード "
	Public Sub New()
		MyBase.New()
		If m_vb6FormDefInstance Is Nothing Then
			If m_InitializingDefInstance Then
				m_vb6FormDefInstance = Me
			Else
				Try
					'スタートアップ フォームの場合、最初に作成されたインスタンスを既定インスタンスにします。
					If System.Reflection.Assembly.GetExecutingAssembly.EntryPoint.DeclaringType Is Me.GetType Then
						m_vb6FormDefInstance = Me
					End If
				Catch
				End Try
			End If
		End If
		'この呼び出しは、Windows フォーム デザイナで必要です。
		InitializeComponent()
	End Sub
	'Form をコンポーネントの一覧にクリーンアップするために dispose をオーバーライドします。
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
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
	Public WithEvents txtTableName As System.Windows.Forms.TextBox
	Public WithEvents _Option2_4 As System.Windows.Forms.RadioButton
	Public WithEvents _Option2_3 As System.Windows.Forms.RadioButton
	Public WithEvents _Option2_2 As System.Windows.Forms.RadioButton
	Public WithEvents _Option2_1 As System.Windows.Forms.RadioButton
	Public WithEvents _Option2_0 As System.Windows.Forms.RadioButton
	Public WithEvents fCreateTableUnit As System.Windows.Forms.GroupBox
	Public WithEvents fraDatabaseSetting As System.Windows.Forms.GroupBox
	Public WithEvents insertAsString As System.Windows.Forms.CheckBox
	Public WithEvents treNodeList As AxMSComctlLib.AxTreeView
	Public WithEvents fraTarget As System.Windows.Forms.GroupBox
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents lblVersion As System.Windows.Forms.Label
	Public WithEvents lblVersionLabel As System.Windows.Forms.Label
	Friend WithEvents DbConnection As DBConCtl.DBConnection
	Public WithEvents Option2 As Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray
	'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
	'Windows フォーム デザイナを使用して変更できます。
	'コード エディタを使って変更しないでください。
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmProSramSample))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.fraDatabaseSetting = New System.Windows.Forms.GroupBox
		Me.fCreateTableUnit = New System.Windows.Forms.GroupBox
		Me.txtTableName = New System.Windows.Forms.TextBox
		Me._Option2_4 = New System.Windows.Forms.RadioButton
		Me._Option2_3 = New System.Windows.Forms.RadioButton
		Me._Option2_2 = New System.Windows.Forms.RadioButton
		Me._Option2_1 = New System.Windows.Forms.RadioButton
		Me._Option2_0 = New System.Windows.Forms.RadioButton
		Me.DbConnection = New DBConCtl.DBConnection
		Me.fraTarget = New System.Windows.Forms.GroupBox
		Me.treNodeList = New AxMSComctlLib.AxTreeView
		Me.insertAsString = New System.Windows.Forms.CheckBox
		Me.cmdOK = New System.Windows.Forms.Button
		Me.cmdCancel = New System.Windows.Forms.Button
		Me.lblVersion = New System.Windows.Forms.Label
		Me.lblVersionLabel = New System.Windows.Forms.Label
		Me.Option2 = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(Me.components)
		Me.fraDatabaseSetting.SuspendLayout()
		Me.fCreateTableUnit.SuspendLayout()
		Me.fraTarget.SuspendLayout()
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
		Me.fraDatabaseSetting.Size = New System.Drawing.Size(352, 269)
		Me.fraDatabaseSetting.TabIndex = 12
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
		Me.fCreateTableUnit.Location = New System.Drawing.Point(105, 143)
		Me.fCreateTableUnit.Name = "fCreateTableUnit"
		Me.fCreateTableUnit.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fCreateTableUnit.Size = New System.Drawing.Size(238, 89)
		Me.fCreateTableUnit.TabIndex = 15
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
		Me._Option2_3.Location = New System.Drawing.Point(177, 18)
		Me._Option2_3.Name = "_Option2_3"
		Me._Option2_3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Option2_3.Size = New System.Drawing.Size(53, 16)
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
		Me._Option2_2.Location = New System.Drawing.Point(123, 18)
		Me._Option2_2.Name = "_Option2_2"
		Me._Option2_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Option2_2.Size = New System.Drawing.Size(45, 16)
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
		Me._Option2_1.Location = New System.Drawing.Point(67, 18)
		Me._Option2_1.Name = "_Option2_1"
		Me._Option2_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Option2_1.Size = New System.Drawing.Size(55, 16)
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
		Me._Option2_0.Location = New System.Drawing.Point(16, 18)
		Me._Option2_0.Name = "_Option2_0"
		Me._Option2_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Option2_0.Size = New System.Drawing.Size(45, 16)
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
		Me.DbConnection.Location = New System.Drawing.Point(1, 11)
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
		Me.DbConnection.TabIndex = 15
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
		Me.fraTarget.Controls.Add(Me.treNodeList)
		Me.fraTarget.Controls.Add(Me.insertAsString)
		Me.fraTarget.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraTarget.Location = New System.Drawing.Point(358, 20)
		Me.fraTarget.Name = "fraTarget"
		Me.fraTarget.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraTarget.Size = New System.Drawing.Size(235, 269)
		Me.fraTarget.TabIndex = 11
		Me.fraTarget.TabStop = False
		Me.fraTarget.Text = "読み出し元"
		'
		'treNodeList
		'
		Me.treNodeList.Location = New System.Drawing.Point(8, 14)
		Me.treNodeList.Name = "treNodeList"
		Me.treNodeList.OcxState = CType(resources.GetObject("treNodeList.OcxState"), System.Windows.Forms.AxHost.State)
		Me.treNodeList.Size = New System.Drawing.Size(203, 223)
		Me.treNodeList.TabIndex = 9
		'
		'insertAsString
		'
		Me.insertAsString.AutoSize = True
		Me.insertAsString.BackColor = System.Drawing.SystemColors.Control
		Me.insertAsString.Cursor = System.Windows.Forms.Cursors.Default
		Me.insertAsString.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.insertAsString.ForeColor = System.Drawing.SystemColors.ControlText
		Me.insertAsString.Location = New System.Drawing.Point(8, 240)
		Me.insertAsString.Name = "insertAsString"
		Me.insertAsString.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.insertAsString.Size = New System.Drawing.Size(219, 16)
		Me.insertAsString.TabIndex = 10
		Me.insertAsString.Text = "サンプリングデータを文字列として挿入する"
		Me.insertAsString.UseVisualStyleBackColor = False
		'
		'cmdOK
		'
		Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOK.Location = New System.Drawing.Point(142, 300)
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
		Me.cmdCancel.Location = New System.Drawing.Point(352, 300)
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
		Me.lblVersion.Location = New System.Drawing.Point(502, 4)
		Me.lblVersion.Name = "lblVersion"
		Me.lblVersion.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblVersion.Size = New System.Drawing.Size(49, 13)
		Me.lblVersion.TabIndex = 14
		Me.lblVersion.Text = "X.XX.XXX"
		Me.lblVersion.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'lblVersionLabel
		'
		Me.lblVersionLabel.BackColor = System.Drawing.SystemColors.Control
		Me.lblVersionLabel.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblVersionLabel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblVersionLabel.Location = New System.Drawing.Point(436, 4)
		Me.lblVersionLabel.Name = "lblVersionLabel"
		Me.lblVersionLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblVersionLabel.Size = New System.Drawing.Size(67, 13)
		Me.lblVersionLabel.TabIndex = 13
		Me.lblVersionLabel.Text = "EX Version"
		'
		'frmProSramSample
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(601, 328)
		Me.Controls.Add(Me.fraTarget)
		Me.Controls.Add(Me.fraDatabaseSetting)
		Me.Controls.Add(Me.cmdOK)
		Me.Controls.Add(Me.cmdCancel)
		Me.Controls.Add(Me.lblVersion)
		Me.Controls.Add(Me.lblVersionLabel)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Location = New System.Drawing.Point(3, 22)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmProSramSample"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "GP SRAMサンプリングデータ収集アクション"
		Me.fraDatabaseSetting.ResumeLayout(False)
		Me.fCreateTableUnit.ResumeLayout(False)
		Me.fCreateTableUnit.PerformLayout()
		Me.fraTarget.ResumeLayout(False)
		Me.fraTarget.PerformLayout()
		CType(Me.treNodeList, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.Option2, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)

	End Sub
#End Region 
End Class
