Partial Class frmProMultiRecipe
#Region "Windows フォーム デザイナで生成されたコード "
	'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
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
	Public WithEvents fraDatabaseSetting As System.Windows.Forms.GroupBox
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents cmdNext As System.Windows.Forms.Button
	Public WithEvents lblVersion As System.Windows.Forms.Label
	Friend WithEvents DbConnection As DBConCtl.DBConnection
	Public WithEvents lblVersionLabel As System.Windows.Forms.Label
	'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
	'Windows フォーム デザイナを使用して変更できます。  
	'コード エディタを使って変更しないでください。
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.fraDatabaseSetting = New System.Windows.Forms.GroupBox
		Me.cmdCancel = New System.Windows.Forms.Button
		Me.cmdNext = New System.Windows.Forms.Button
		Me.lblVersion = New System.Windows.Forms.Label
		Me.lblVersionLabel = New System.Windows.Forms.Label
		Me.DbConnection = New DBConCtl.DBConnection
		Me.fraDatabaseSetting.SuspendLayout()
		Me.SuspendLayout()
		Me.fraDatabaseSetting.BackColor = System.Drawing.SystemColors.Control
		Me.fraDatabaseSetting.Controls.Add(Me.DbConnection)
		Me.fraDatabaseSetting.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraDatabaseSetting.Location = New System.Drawing.Point(8, 20)
		Me.fraDatabaseSetting.Name = "fraDatabaseSetting"
		Me.fraDatabaseSetting.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraDatabaseSetting.Size = New System.Drawing.Size(415, 268)
		Me.fraDatabaseSetting.TabIndex = 3
		Me.fraDatabaseSetting.TabStop = False
		Me.fraDatabaseSetting.Text = "データベース情報"
		Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCancel.Location = New System.Drawing.Point(256, 294)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCancel.Size = New System.Drawing.Size(71, 21)
		Me.cmdCancel.TabIndex = 1
		Me.cmdCancel.Text = "キャンセル"
		Me.cmdCancel.UseVisualStyleBackColor = False
		Me.cmdNext.BackColor = System.Drawing.SystemColors.Control
		Me.cmdNext.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdNext.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdNext.Location = New System.Drawing.Point(122, 294)
		Me.cmdNext.Name = "cmdNext"
		Me.cmdNext.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdNext.Size = New System.Drawing.Size(73, 21)
		Me.cmdNext.TabIndex = 0
		Me.cmdNext.Text = "次へ >>"
		Me.cmdNext.UseVisualStyleBackColor = False
		Me.lblVersion.BackColor = System.Drawing.SystemColors.Control
		Me.lblVersion.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblVersion.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblVersion.Location = New System.Drawing.Point(369, 2)
		Me.lblVersion.Name = "lblVersion"
		Me.lblVersion.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblVersion.Size = New System.Drawing.Size(54, 13)
		Me.lblVersion.TabIndex = 5
		Me.lblVersion.Text = "X.XX.XXX"
		Me.lblVersion.TextAlign = System.Drawing.ContentAlignment.TopRight
		Me.lblVersionLabel.BackColor = System.Drawing.SystemColors.Control
		Me.lblVersionLabel.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblVersionLabel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblVersionLabel.Location = New System.Drawing.Point(305, 2)
		Me.lblVersionLabel.Name = "lblVersionLabel"
		Me.lblVersionLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblVersionLabel.Size = New System.Drawing.Size(66, 13)
		Me.lblVersionLabel.TabIndex = 4
		Me.lblVersionLabel.Text = "EX Version"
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
		Me.DbConnection.Location = New System.Drawing.Point(39, 10)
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
		Me.DbConnection.TabIndex = 0
		Me.DbConnection.TableUnitEnable = False
		Me.DbConnection.TableUnitVisible = False
		Me.DbConnection.UserName = ""
		Me.DbConnection.UserNameBackColor = System.Drawing.SystemColors.Control
		Me.DbConnection.UserNameEnable = False
		Me.DbConnection.UserNameForeColor = System.Drawing.SystemColors.WindowText
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(442, 326)
		Me.Controls.Add(Me.fraDatabaseSetting)
		Me.Controls.Add(Me.cmdCancel)
		Me.Controls.Add(Me.cmdNext)
		Me.Controls.Add(Me.lblVersion)
		Me.Controls.Add(Me.lblVersionLabel)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Location = New System.Drawing.Point(3, 22)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmProMultiRecipe"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.ShowInTaskbar = False
		Me.Text = "複合ドキュメント レシピ転送アクション"
		Me.fraDatabaseSetting.ResumeLayout(False)
		Me.ResumeLayout(False)
	End Sub
#End Region 
End Class
