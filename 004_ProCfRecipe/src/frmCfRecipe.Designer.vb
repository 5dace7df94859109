<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmCfRecipe
#Region "Windows フォーム デザイナで生成されたコード "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		If m_vb6FormDefInstance Is Nothing Then
			If m_InitializingDefInstance Then
				m_vb6FormDefInstance = Me
			Else
				Try
					'スタートアップ フォームについては、最初に作成されたインスタンスが既定インスタンスになります。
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
	'フォームは、コンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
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
    '注意: 以下のプロシージャは、Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.fraDatabaseSetting = New System.Windows.Forms.GroupBox()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdNext = New System.Windows.Forms.Button()
        Me.lblVersion = New System.Windows.Forms.Label()
        Me.lblVersionLabel = New System.Windows.Forms.Label()
        Me.DbConnection = New DBConCtl.DBConnection()
        Me.fraDatabaseSetting.SuspendLayout()
        Me.SuspendLayout()
        '
        'fraDatabaseSetting
        '
        Me.fraDatabaseSetting.BackColor = System.Drawing.SystemColors.Control
        Me.fraDatabaseSetting.Controls.Add(Me.DbConnection)
        Me.fraDatabaseSetting.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraDatabaseSetting.Location = New System.Drawing.Point(8, 20)
        Me.fraDatabaseSetting.Name = "fraDatabaseSetting"
        Me.fraDatabaseSetting.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraDatabaseSetting.Size = New System.Drawing.Size(406, 271)
        Me.fraDatabaseSetting.TabIndex = 3
        Me.fraDatabaseSetting.TabStop = False
        Me.fraDatabaseSetting.Text = "データベース情報"
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(256, 296)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(71, 21)
        Me.cmdCancel.TabIndex = 1
        Me.cmdCancel.Text = "キャンセル"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'cmdNext
        '
        Me.cmdNext.BackColor = System.Drawing.SystemColors.Control
        Me.cmdNext.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdNext.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdNext.Location = New System.Drawing.Point(122, 296)
        Me.cmdNext.Name = "cmdNext"
        Me.cmdNext.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdNext.Size = New System.Drawing.Size(73, 21)
        Me.cmdNext.TabIndex = 0
        Me.cmdNext.Text = "次へ >>"
        Me.cmdNext.UseVisualStyleBackColor = False
        '
        'lblVersion
        '
        Me.lblVersion.BackColor = System.Drawing.SystemColors.Control
        Me.lblVersion.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblVersion.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblVersion.Location = New System.Drawing.Point(361, 2)
        Me.lblVersion.Name = "lblVersion"
        Me.lblVersion.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblVersion.Size = New System.Drawing.Size(55, 13)
        Me.lblVersion.TabIndex = 5
        Me.lblVersion.Text = "X.XX.XXX"
        Me.lblVersion.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblVersionLabel
        '
        Me.lblVersionLabel.BackColor = System.Drawing.SystemColors.Control
        Me.lblVersionLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblVersionLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblVersionLabel.Location = New System.Drawing.Point(295, 2)
        Me.lblVersionLabel.Name = "lblVersionLabel"
        Me.lblVersionLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblVersionLabel.Size = New System.Drawing.Size(66, 13)
        Me.lblVersionLabel.TabIndex = 4
        Me.lblVersionLabel.Text = "EX Version"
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
        Me.DbConnection.Location = New System.Drawing.Point(36, 12)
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
        Me.DbConnection.TabIndex = 6
        Me.DbConnection.TableUnitEnable = False
        Me.DbConnection.TableUnitVisible = False
        Me.DbConnection.UserName = ""
        Me.DbConnection.UserNameBackColor = System.Drawing.SystemColors.Control
        Me.DbConnection.UserNameEnable = False
        Me.DbConnection.UserNameForeColor = System.Drawing.SystemColors.WindowText
        '
        'frmCfRecipe
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(428, 330)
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
        Me.Name = "frmCfRecipe"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "レシピダウンロードアクション"
        Me.fraDatabaseSetting.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
#End Region 
End Class
