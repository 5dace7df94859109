Partial Class frmProSramAlarm
#Region "Windows Form Designer generated code "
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

	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmProSramAlarm))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.fraDatabaseSetting = New System.Windows.Forms.GroupBox()
        Me.DbConnection = New DBConCtl.DBConnection()
        Me.fraTarget = New System.Windows.Forms.GroupBox()
        Me.treNodeList = New AxMSComctlLib.AxTreeView()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.lblVersion = New System.Windows.Forms.Label()
        Me.lblVersionLabel = New System.Windows.Forms.Label()
        Me.fraDatabaseSetting.SuspendLayout()
        Me.fraTarget.SuspendLayout()
        CType(Me.treNodeList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'fraDatabaseSetting
        '
        Me.fraDatabaseSetting.BackColor = System.Drawing.SystemColors.Control
        Me.fraDatabaseSetting.Controls.Add(Me.DbConnection)
        Me.fraDatabaseSetting.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraDatabaseSetting.Location = New System.Drawing.Point(4, 20)
        Me.fraDatabaseSetting.Name = "fraDatabaseSetting"
        Me.fraDatabaseSetting.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraDatabaseSetting.Size = New System.Drawing.Size(355, 269)
        Me.fraDatabaseSetting.TabIndex = 4
        Me.fraDatabaseSetting.TabStop = False
        Me.fraDatabaseSetting.Text = "データベース情報"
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
        Me.DbConnection.Location = New System.Drawing.Point(1, 12)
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
        '
        'fraTarget
        '
        Me.fraTarget.BackColor = System.Drawing.SystemColors.Control
        Me.fraTarget.Controls.Add(Me.treNodeList)
        Me.fraTarget.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraTarget.Location = New System.Drawing.Point(361, 20)
        Me.fraTarget.Name = "fraTarget"
        Me.fraTarget.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraTarget.Size = New System.Drawing.Size(203, 269)
        Me.fraTarget.TabIndex = 3
        Me.fraTarget.TabStop = False
        Me.fraTarget.Text = "読み出し元"
        '
        'treNodeList
        '
        Me.treNodeList.Location = New System.Drawing.Point(8, 14)
        Me.treNodeList.Name = "treNodeList"
        Me.treNodeList.OcxState = CType(resources.GetObject("treNodeList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.treNodeList.Size = New System.Drawing.Size(187, 245)
        Me.treNodeList.TabIndex = 2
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
        Me.lblVersion.TabIndex = 6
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
        Me.lblVersionLabel.TabIndex = 5
        Me.lblVersionLabel.Text = "EX Version"
        '
        'frmProSramAlarm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(567, 329)
        Me.Controls.Add(Me.fraDatabaseSetting)
        Me.Controls.Add(Me.fraTarget)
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
        Me.Name = "frmProSramAlarm"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.ShowInTaskbar = False
        Me.Text = "GP SRAMアラーム履歴収集アクション"
        Me.fraDatabaseSetting.ResumeLayout(False)
        Me.fraTarget.ResumeLayout(False)
        CType(Me.treNodeList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents fraDatabaseSetting As System.Windows.Forms.GroupBox
    Public WithEvents treNodeList As AxMSComctlLib.AxTreeView
    Public WithEvents fraTarget As System.Windows.Forms.GroupBox
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents lblVersion As System.Windows.Forms.Label
    Friend WithEvents DbConnection As DBConCtl.DBConnection
    Public WithEvents lblVersionLabel As System.Windows.Forms.Label
#End Region 
End Class
