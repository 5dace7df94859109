<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmProCfScreen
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
        'この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()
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
    Public WithEvents _Option2_1 As System.Windows.Forms.RadioButton
    Public WithEvents _Option2_0 As System.Windows.Forms.RadioButton
    Public WithEvents cmdFolderSelect As System.Windows.Forms.Button
    Public WithEvents txtFolderSelect As System.Windows.Forms.TextBox
    Public WithEvents fraFolderSelect As System.Windows.Forms.GroupBox
    Public WithEvents fraDatabaseSetting As System.Windows.Forms.GroupBox
    Public WithEvents chkSync As System.Windows.Forms.CheckBox
    Public WithEvents treNodeList As AxMSComctlLib.AxTreeView
    Public WithEvents fraTarget As System.Windows.Forms.GroupBox
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents lblVersion As System.Windows.Forms.Label
    Public WithEvents lblVersionLabel As System.Windows.Forms.Label
    Friend WithEvents DbConnection As DBConCtl.DBConnection
    '注意: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    Public WithEvents Option2 As Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmProCfScreen))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.fraDatabaseSetting = New System.Windows.Forms.GroupBox
        Me.fraFolderSelect = New System.Windows.Forms.GroupBox
        Me._Option2_1 = New System.Windows.Forms.RadioButton
        Me._Option2_0 = New System.Windows.Forms.RadioButton
        Me.cmdFolderSelect = New System.Windows.Forms.Button
        Me.txtFolderSelect = New System.Windows.Forms.TextBox
        Me.DbConnection = New DBConCtl.DBConnection
        Me.fraTarget = New System.Windows.Forms.GroupBox
        Me.chkSync = New System.Windows.Forms.CheckBox
        Me.treNodeList = New AxMSComctlLib.AxTreeView
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.lblVersion = New System.Windows.Forms.Label
        Me.lblVersionLabel = New System.Windows.Forms.Label
        Me.Option2 = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(Me.components)
        Me.fraDatabaseSetting.SuspendLayout()
        Me.fraFolderSelect.SuspendLayout()
        Me.fraTarget.SuspendLayout()
        CType(Me.treNodeList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Option2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'fraDatabaseSetting
        '
        Me.fraDatabaseSetting.BackColor = System.Drawing.SystemColors.Control
        Me.fraDatabaseSetting.Controls.Add(Me.fraFolderSelect)
        Me.fraDatabaseSetting.Controls.Add(Me.DbConnection)
        Me.fraDatabaseSetting.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraDatabaseSetting.Location = New System.Drawing.Point(4, 16)
        Me.fraDatabaseSetting.Name = "fraDatabaseSetting"
        Me.fraDatabaseSetting.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraDatabaseSetting.Size = New System.Drawing.Size(349, 273)
        Me.fraDatabaseSetting.TabIndex = 4
        Me.fraDatabaseSetting.TabStop = False
        Me.fraDatabaseSetting.Text = "データベース情報"
        '
        'fraFolderSelect
        '
        Me.fraFolderSelect.BackColor = System.Drawing.SystemColors.Control
        Me.fraFolderSelect.Controls.Add(Me._Option2_1)
        Me.fraFolderSelect.Controls.Add(Me._Option2_0)
        Me.fraFolderSelect.Controls.Add(Me.cmdFolderSelect)
        Me.fraFolderSelect.Controls.Add(Me.txtFolderSelect)
        Me.fraFolderSelect.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraFolderSelect.Location = New System.Drawing.Point(9, 134)
        Me.fraFolderSelect.Name = "fraFolderSelect"
        Me.fraFolderSelect.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraFolderSelect.Size = New System.Drawing.Size(315, 57)
        Me.fraFolderSelect.TabIndex = 9
        Me.fraFolderSelect.TabStop = False
        Me.fraFolderSelect.Text = "スクリーンファイル保存方法"
        '
        '_Option2_1
        '
        Me._Option2_1.BackColor = System.Drawing.SystemColors.Control
        Me._Option2_1.Checked = True
        Me._Option2_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._Option2_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Option2.SetIndex(Me._Option2_1, CType(1, Short))
        Me._Option2_1.Location = New System.Drawing.Point(160, 14)
        Me._Option2_1.Name = "_Option2_1"
        Me._Option2_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Option2_1.Size = New System.Drawing.Size(109, 15)
        Me._Option2_1.TabIndex = 13
        Me._Option2_1.TabStop = True
        Me._Option2_1.Text = "データベース内"
        Me._Option2_1.UseVisualStyleBackColor = False
        '
        '_Option2_0
        '
        Me._Option2_0.BackColor = System.Drawing.SystemColors.Control
        Me._Option2_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._Option2_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Option2.SetIndex(Me._Option2_0, CType(0, Short))
        Me._Option2_0.Location = New System.Drawing.Point(14, 14)
        Me._Option2_0.Name = "_Option2_0"
        Me._Option2_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Option2_0.Size = New System.Drawing.Size(153, 15)
        Me._Option2_0.TabIndex = 12
        Me._Option2_0.TabStop = True
        Me._Option2_0.Text = "フォルダ指定"
        Me._Option2_0.UseVisualStyleBackColor = False
        '
        'cmdFolderSelect
        '
        Me.cmdFolderSelect.BackColor = System.Drawing.SystemColors.Control
        Me.cmdFolderSelect.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdFolderSelect.Enabled = False
        Me.cmdFolderSelect.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdFolderSelect.Location = New System.Drawing.Point(278, 30)
        Me.cmdFolderSelect.Name = "cmdFolderSelect"
        Me.cmdFolderSelect.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdFolderSelect.Size = New System.Drawing.Size(23, 19)
        Me.cmdFolderSelect.TabIndex = 11
        Me.cmdFolderSelect.Text = "..."
        Me.cmdFolderSelect.UseVisualStyleBackColor = False
        '
        'txtFolderSelect
        '
        Me.txtFolderSelect.AcceptsReturn = True
        Me.txtFolderSelect.BackColor = System.Drawing.SystemColors.Control
        Me.txtFolderSelect.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtFolderSelect.Enabled = False
        Me.txtFolderSelect.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtFolderSelect.Location = New System.Drawing.Point(14, 30)
        Me.txtFolderSelect.MaxLength = 0
        Me.txtFolderSelect.Name = "txtFolderSelect"
        Me.txtFolderSelect.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtFolderSelect.Size = New System.Drawing.Size(265, 19)
        Me.txtFolderSelect.TabIndex = 10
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
        Me.DbConnection.Location = New System.Drawing.Point(2, 22)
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
        Me.DbConnection.Size = New System.Drawing.Size(345, 245)
        Me.DbConnection.SQLTimeout = 30
        Me.DbConnection.TabIndex = 7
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
        Me.fraTarget.Controls.Add(Me.chkSync)
        Me.fraTarget.Controls.Add(Me.treNodeList)
        Me.fraTarget.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraTarget.Location = New System.Drawing.Point(354, 16)
        Me.fraTarget.Name = "fraTarget"
        Me.fraTarget.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraTarget.Size = New System.Drawing.Size(203, 273)
        Me.fraTarget.TabIndex = 3
        Me.fraTarget.TabStop = False
        Me.fraTarget.Text = "読み出し元"
        '
        'chkSync
        '
        Me.chkSync.BackColor = System.Drawing.SystemColors.Control
        Me.chkSync.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkSync.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkSync.Location = New System.Drawing.Point(18, 240)
        Me.chkSync.Name = "chkSync"
        Me.chkSync.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkSync.Size = New System.Drawing.Size(168, 21)
        Me.chkSync.TabIndex = 8
        Me.chkSync.Text = "初回起動時の同期化を行う"
        Me.chkSync.UseVisualStyleBackColor = False
        '
        'treNodeList
        '
        Me.treNodeList.Location = New System.Drawing.Point(8, 14)
        Me.treNodeList.Name = "treNodeList"
        Me.treNodeList.OcxState = CType(resources.GetObject("treNodeList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.treNodeList.Size = New System.Drawing.Size(188, 221)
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
        'frmProCfScreen
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(565, 327)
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
        Me.Name = "frmProCfScreen"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "GP CFカード スクリーンファイル収集アクション"
        Me.fraDatabaseSetting.ResumeLayout(False)
        Me.fraFolderSelect.ResumeLayout(False)
        Me.fraFolderSelect.PerformLayout()
        Me.fraTarget.ResumeLayout(False)
        CType(Me.treNodeList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Option2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
#End Region 
End Class
