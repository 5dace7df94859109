<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmProActual
#Region "Windows フォーム デザイナで生成されたコード "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'Windows フォーム デザイナで必要です。
		InitializeComponent()
	End Sub
	'Form はコンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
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
	Public WithEvents cmdNext As System.Windows.Forms.Button
	Public WithEvents lblVersion As System.Windows.Forms.Label
	Public WithEvents lblVersionLabel As System.Windows.Forms.Label
	Public WithEvents optTableUnit As Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray
	'メモ: 以下のプロシージャは、 Windows フォーム デザイナで必要です。
	'Windows フォーム デザイナを使用して変更できます。
	'コード エディタを使って変更しないでください。
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.cmdCancel = New System.Windows.Forms.Button
		Me.cmdNext = New System.Windows.Forms.Button
		Me.lblVersion = New System.Windows.Forms.Label
		Me.lblVersionLabel = New System.Windows.Forms.Label
		Me.optTableUnit = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(Me.components)
		Me.fraDatabaseSetting = New System.Windows.Forms.GroupBox
		Me.fraTableUnit = New System.Windows.Forms.GroupBox
		Me.txtTableName = New System.Windows.Forms.TextBox
		Me._optTableUnit_4 = New System.Windows.Forms.RadioButton
		Me._optTableUnit_3 = New System.Windows.Forms.RadioButton
		Me._optTableUnit_0 = New System.Windows.Forms.RadioButton
		Me._optTableUnit_1 = New System.Windows.Forms.RadioButton
		Me._optTableUnit_2 = New System.Windows.Forms.RadioButton
		Me.DbConnection = New DBConCtl.DBConnection
		CType(Me.optTableUnit, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.fraDatabaseSetting.SuspendLayout()
		Me.fraTableUnit.SuspendLayout()
		Me.SuspendLayout()
		'
		'cmdCancel
		'
		Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdCancel.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCancel.Location = New System.Drawing.Point(239, 290)
		Me.cmdCancel.Margin = New System.Windows.Forms.Padding(2)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCancel.Size = New System.Drawing.Size(74, 20)
		Me.cmdCancel.TabIndex = 1
		Me.cmdCancel.Text = "キャンセル"
		Me.cmdCancel.UseVisualStyleBackColor = False
		'
		'cmdNext
		'
		Me.cmdNext.BackColor = System.Drawing.SystemColors.Control
		Me.cmdNext.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdNext.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.cmdNext.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdNext.Location = New System.Drawing.Point(73, 290)
		Me.cmdNext.Margin = New System.Windows.Forms.Padding(2)
		Me.cmdNext.Name = "cmdNext"
		Me.cmdNext.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdNext.Size = New System.Drawing.Size(62, 20)
		Me.cmdNext.TabIndex = 0
		Me.cmdNext.Text = "次へ >>"
		Me.cmdNext.UseVisualStyleBackColor = False
		'
		'lblVersion
		'
		Me.lblVersion.BackColor = System.Drawing.SystemColors.Control
		Me.lblVersion.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblVersion.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.lblVersion.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblVersion.Location = New System.Drawing.Point(362, 2)
		Me.lblVersion.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
		Me.lblVersion.Name = "lblVersion"
		Me.lblVersion.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblVersion.Size = New System.Drawing.Size(53, 10)
		Me.lblVersion.TabIndex = 9
		Me.lblVersion.Text = "X.XX.XXX"
		Me.lblVersion.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'lblVersionLabel
		'
		Me.lblVersionLabel.BackColor = System.Drawing.SystemColors.Control
		Me.lblVersionLabel.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblVersionLabel.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.lblVersionLabel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblVersionLabel.Location = New System.Drawing.Point(299, 2)
		Me.lblVersionLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
		Me.lblVersionLabel.Name = "lblVersionLabel"
		Me.lblVersionLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblVersionLabel.Size = New System.Drawing.Size(68, 10)
		Me.lblVersionLabel.TabIndex = 8
		Me.lblVersionLabel.Text = "EX Version"
		'
		'fraDatabaseSetting
		'
		Me.fraDatabaseSetting.BackColor = System.Drawing.SystemColors.Control
		Me.fraDatabaseSetting.Controls.Add(Me.fraTableUnit)
		Me.fraDatabaseSetting.Controls.Add(Me.DbConnection)
		Me.fraDatabaseSetting.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.fraDatabaseSetting.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraDatabaseSetting.Location = New System.Drawing.Point(11, 20)
		Me.fraDatabaseSetting.Margin = New System.Windows.Forms.Padding(2)
		Me.fraDatabaseSetting.Name = "fraDatabaseSetting"
		Me.fraDatabaseSetting.Padding = New System.Windows.Forms.Padding(2)
		Me.fraDatabaseSetting.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraDatabaseSetting.Size = New System.Drawing.Size(396, 266)
		Me.fraDatabaseSetting.TabIndex = 7
		Me.fraDatabaseSetting.TabStop = False
		Me.fraDatabaseSetting.Text = "データベース情報"
		'
		'fraTableUnit
		'
		Me.fraTableUnit.BackColor = System.Drawing.SystemColors.Control
		Me.fraTableUnit.Controls.Add(Me.txtTableName)
		Me.fraTableUnit.Controls.Add(Me._optTableUnit_4)
		Me.fraTableUnit.Controls.Add(Me._optTableUnit_3)
		Me.fraTableUnit.Controls.Add(Me._optTableUnit_0)
		Me.fraTableUnit.Controls.Add(Me._optTableUnit_1)
		Me.fraTableUnit.Controls.Add(Me._optTableUnit_2)
		Me.fraTableUnit.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.fraTableUnit.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraTableUnit.Location = New System.Drawing.Point(109, 141)
		Me.fraTableUnit.Margin = New System.Windows.Forms.Padding(2)
		Me.fraTableUnit.Name = "fraTableUnit"
		Me.fraTableUnit.Padding = New System.Windows.Forms.Padding(2)
		Me.fraTableUnit.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraTableUnit.Size = New System.Drawing.Size(270, 91)
		Me.fraTableUnit.TabIndex = 17
		Me.fraTableUnit.TabStop = False
		Me.fraTableUnit.Text = "テーブル作成単位"
		'
		'txtTableName
		'
		Me.txtTableName.AcceptsReturn = True
		Me.txtTableName.BackColor = System.Drawing.SystemColors.InactiveBorder
		Me.txtTableName.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtTableName.Enabled = False
		Me.txtTableName.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtTableName.Location = New System.Drawing.Point(4, 68)
		Me.txtTableName.Margin = New System.Windows.Forms.Padding(2)
		Me.txtTableName.MaxLength = 0
		Me.txtTableName.Name = "txtTableName"
		Me.txtTableName.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtTableName.Size = New System.Drawing.Size(256, 19)
		Me.txtTableName.TabIndex = 12
		'
		'_optTableUnit_4
		'
		Me._optTableUnit_4.BackColor = System.Drawing.SystemColors.Control
		Me._optTableUnit_4.Cursor = System.Windows.Forms.Cursors.Default
		Me._optTableUnit_4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optTableUnit.SetIndex(Me._optTableUnit_4, CType(4, Short))
		Me._optTableUnit_4.Location = New System.Drawing.Point(10, 41)
		Me._optTableUnit_4.Margin = New System.Windows.Forms.Padding(2)
		Me._optTableUnit_4.Name = "_optTableUnit_4"
		Me._optTableUnit_4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._optTableUnit_4.Size = New System.Drawing.Size(157, 22)
		Me._optTableUnit_4.TabIndex = 11
		Me._optTableUnit_4.TabStop = True
		Me._optTableUnit_4.Text = "テーブル名指定"
		Me._optTableUnit_4.UseVisualStyleBackColor = False
		'
		'_optTableUnit_3
		'
		Me._optTableUnit_3.BackColor = System.Drawing.SystemColors.Control
		Me._optTableUnit_3.Cursor = System.Windows.Forms.Cursors.Default
		Me._optTableUnit_3.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me._optTableUnit_3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optTableUnit.SetIndex(Me._optTableUnit_3, CType(3, Short))
		Me._optTableUnit_3.Location = New System.Drawing.Point(160, 18)
		Me._optTableUnit_3.Margin = New System.Windows.Forms.Padding(2)
		Me._optTableUnit_3.Name = "_optTableUnit_3"
		Me._optTableUnit_3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._optTableUnit_3.Size = New System.Drawing.Size(53, 18)
		Me._optTableUnit_3.TabIndex = 6
		Me._optTableUnit_3.TabStop = True
		Me._optTableUnit_3.Tag = "N"
		Me._optTableUnit_3.Text = "なし"
		Me._optTableUnit_3.UseVisualStyleBackColor = False
		'
		'_optTableUnit_0
		'
		Me._optTableUnit_0.BackColor = System.Drawing.SystemColors.Control
		Me._optTableUnit_0.Checked = True
		Me._optTableUnit_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._optTableUnit_0.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me._optTableUnit_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optTableUnit.SetIndex(Me._optTableUnit_0, CType(0, Short))
		Me._optTableUnit_0.Location = New System.Drawing.Point(10, 18)
		Me._optTableUnit_0.Margin = New System.Windows.Forms.Padding(2)
		Me._optTableUnit_0.Name = "_optTableUnit_0"
		Me._optTableUnit_0.Size = New System.Drawing.Size(48, 18)
		Me._optTableUnit_0.TabIndex = 3
		Me._optTableUnit_0.TabStop = True
		Me._optTableUnit_0.Tag = "D"
		Me._optTableUnit_0.Text = "日"
		Me._optTableUnit_0.UseVisualStyleBackColor = False
		'
		'_optTableUnit_1
		'
		Me._optTableUnit_1.BackColor = System.Drawing.SystemColors.Control
		Me._optTableUnit_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._optTableUnit_1.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me._optTableUnit_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optTableUnit.SetIndex(Me._optTableUnit_1, CType(1, Short))
		Me._optTableUnit_1.Location = New System.Drawing.Point(58, 18)
		Me._optTableUnit_1.Margin = New System.Windows.Forms.Padding(2)
		Me._optTableUnit_1.Name = "_optTableUnit_1"
		Me._optTableUnit_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._optTableUnit_1.Size = New System.Drawing.Size(54, 18)
		Me._optTableUnit_1.TabIndex = 4
		Me._optTableUnit_1.TabStop = True
		Me._optTableUnit_1.Tag = "M"
		Me._optTableUnit_1.Text = "月"
		Me._optTableUnit_1.UseVisualStyleBackColor = False
		'
		'_optTableUnit_2
		'
		Me._optTableUnit_2.BackColor = System.Drawing.SystemColors.Control
		Me._optTableUnit_2.Cursor = System.Windows.Forms.Cursors.Default
		Me._optTableUnit_2.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me._optTableUnit_2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optTableUnit.SetIndex(Me._optTableUnit_2, CType(2, Short))
		Me._optTableUnit_2.Location = New System.Drawing.Point(112, 18)
		Me._optTableUnit_2.Margin = New System.Windows.Forms.Padding(2)
		Me._optTableUnit_2.Name = "_optTableUnit_2"
		Me._optTableUnit_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._optTableUnit_2.Size = New System.Drawing.Size(48, 18)
		Me._optTableUnit_2.TabIndex = 5
		Me._optTableUnit_2.TabStop = True
		Me._optTableUnit_2.Tag = "Y"
		Me._optTableUnit_2.Text = "年"
		Me._optTableUnit_2.UseVisualStyleBackColor = False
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
		Me.DbConnection.Location = New System.Drawing.Point(33, 13)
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
		Me.DbConnection.Size = New System.Drawing.Size(348, 248)
		Me.DbConnection.SQLTimeout = 30
		Me.DbConnection.TabIndex = 16
		Me.DbConnection.TableUnitEnable = False
		Me.DbConnection.TableUnitVisible = False
		Me.DbConnection.UserName = ""
		Me.DbConnection.UserNameBackColor = System.Drawing.SystemColors.Control
		Me.DbConnection.UserNameEnable = False
		Me.DbConnection.UserNameForeColor = System.Drawing.SystemColors.WindowText
		'
		'frmProActual
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(420, 326)
		Me.Controls.Add(Me.fraDatabaseSetting)
		Me.Controls.Add(Me.cmdCancel)
		Me.Controls.Add(Me.cmdNext)
		Me.Controls.Add(Me.lblVersion)
		Me.Controls.Add(Me.lblVersionLabel)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Location = New System.Drawing.Point(3, 22)
		Me.Margin = New System.Windows.Forms.Padding(2)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmProActual"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.ShowInTaskbar = False
		Me.Text = "実績データ収集アクション"
		CType(Me.optTableUnit, System.ComponentModel.ISupportInitialize).EndInit()
		Me.fraDatabaseSetting.ResumeLayout(False)
		Me.fraTableUnit.ResumeLayout(False)
		Me.fraTableUnit.PerformLayout()
		Me.ResumeLayout(False)

	End Sub
	Public WithEvents fraDatabaseSetting As System.Windows.Forms.GroupBox
	Public WithEvents fraTableUnit As System.Windows.Forms.GroupBox
	Public WithEvents txtTableName As System.Windows.Forms.TextBox
	Public WithEvents _optTableUnit_4 As System.Windows.Forms.RadioButton
	Public WithEvents _optTableUnit_3 As System.Windows.Forms.RadioButton
	Public WithEvents _optTableUnit_0 As System.Windows.Forms.RadioButton
	Public WithEvents _optTableUnit_1 As System.Windows.Forms.RadioButton
	Public WithEvents _optTableUnit_2 As System.Windows.Forms.RadioButton
	Friend WithEvents DbConnection As DBConCtl.DBConnection
#End Region 
End Class
