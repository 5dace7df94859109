<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DBConnection
    Inherits System.Windows.Forms.UserControl

    'UserControl は、コンポーネント一覧をクリーンアップするために Dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents cmdDetailsSetting As System.Windows.Forms.Button
    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    Friend WithEvents cmdConnection As System.Windows.Forms.Button
    Friend WithEvents cmbAttestation As System.Windows.Forms.ComboBox
    Friend WithEvents txtServerName As System.Windows.Forms.TextBox
    Friend WithEvents txtUserName As System.Windows.Forms.TextBox
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents lblAttestationLabel As System.Windows.Forms.Label
    Friend WithEvents lblServerNameLabel As System.Windows.Forms.Label
    Friend WithEvents lblUserNameLabel As System.Windows.Forms.Label
    Friend WithEvents lblPasswordLabel As System.Windows.Forms.Label
    Friend WithEvents lblDatabaseName As System.Windows.Forms.Label
    Friend WithEvents lblDatabaseNameLabel As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(DBConnection))
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
        Me.cmdDetailsSetting = New System.Windows.Forms.Button()
        Me.cmdConnection = New System.Windows.Forms.Button()
        Me.cmbAttestation = New System.Windows.Forms.ComboBox()
        Me.txtServerName = New System.Windows.Forms.TextBox()
        Me.txtUserName = New System.Windows.Forms.TextBox()
        Me.txtPassword = New System.Windows.Forms.TextBox()
        Me.lblAttestationLabel = New System.Windows.Forms.Label()
        Me.lblServerNameLabel = New System.Windows.Forms.Label()
        Me.lblUserNameLabel = New System.Windows.Forms.Label()
        Me.lblPasswordLabel = New System.Windows.Forms.Label()
        Me.lblDatabaseName = New System.Windows.Forms.Label()
        Me.lblDatabaseNameLabel = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'DBConnection
        '
        Me.ToolTip1.Active = True
        Me.ClientSize = New System.Drawing.Size(348, 253)
        Me.Location = New System.Drawing.Point(0, 0)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Name = "DBConnection"
        '
        'cmdDetailsSetting
        '
        Me.cmdDetailsSetting.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.cmdDetailsSetting.Text = "詳細設定..."
        Me.cmdDetailsSetting.Size = New System.Drawing.Size(68, 22)
        Me.cmdDetailsSetting.Location = New System.Drawing.Point(276, 224)
        Me.cmdDetailsSetting.TabIndex = 1
        Me.cmdDetailsSetting.BackColor = System.Drawing.SystemColors.Control
        Me.cmdDetailsSetting.CausesValidation = True
        Me.cmdDetailsSetting.Enabled = True
        Me.cmdDetailsSetting.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdDetailsSetting.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdDetailsSetting.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdDetailsSetting.TabStop = True
        Me.cmdDetailsSetting.Name = "cmdDetailsSetting"
        '
        'cmdConnection
        '
        Me.cmdConnection.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.cmdConnection.Text = "接続"
        Me.cmdConnection.Size = New System.Drawing.Size(68, 22)
        Me.cmdConnection.Location = New System.Drawing.Point(198, 224)
        Me.cmdConnection.TabIndex = 0
        Me.cmdConnection.BackColor = System.Drawing.SystemColors.Control
        Me.cmdConnection.CausesValidation = True
        Me.cmdConnection.Enabled = True
        Me.cmdConnection.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdConnection.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdConnection.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdConnection.TabStop = True
        Me.cmdConnection.Name = "cmdConnection"
        '
        'cmbAttestation
        '
        Me.cmbAttestation.Size = New System.Drawing.Size(239, 20)
        Me.cmbAttestation.Location = New System.Drawing.Point(104, 30)
        Me.cmbAttestation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAttestation.TabIndex = 3
        Me.cmbAttestation.BackColor = System.Drawing.SystemColors.Window
        Me.cmbAttestation.CausesValidation = True
        Me.cmbAttestation.Enabled = True
        Me.cmbAttestation.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbAttestation.IntegralHeight = True
        Me.cmbAttestation.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbAttestation.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbAttestation.Sorted = False
        Me.cmbAttestation.TabStop = True
        Me.cmbAttestation.Visible = True
        Me.cmbAttestation.Name = "cmbAttestation"
        '
        'txtServerName
        '
        Me.txtServerName.AutoSize = False
        Me.txtServerName.Size = New System.Drawing.Size(239, 19)
        Me.txtServerName.Location = New System.Drawing.Point(104, 4)
        Me.txtServerName.TabIndex = 2
        Me.txtServerName.AcceptsReturn = True
        Me.txtServerName.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.txtServerName.BackColor = System.Drawing.SystemColors.Window
        Me.txtServerName.CausesValidation = True
        Me.txtServerName.Enabled = True
        Me.txtServerName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtServerName.HideSelection = True
        Me.txtServerName.ReadOnly = False
        Me.txtServerName.MaxLength = 0
        Me.txtServerName.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtServerName.MultiLine = False
        Me.txtServerName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtServerName.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.txtServerName.TabStop = True
        Me.txtServerName.Visible = True
        Me.txtServerName.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtServerName.Name = "txtServerName"
        '
        'txtUserName
        '
        Me.txtUserName.AutoSize = False
        Me.txtUserName.Size = New System.Drawing.Size(239, 19)
        Me.txtUserName.Location = New System.Drawing.Point(104, 58)
        Me.txtUserName.TabIndex = 4
        Me.txtUserName.AcceptsReturn = True
        Me.txtUserName.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.txtUserName.BackColor = System.Drawing.SystemColors.Window
        Me.txtUserName.CausesValidation = True
        Me.txtUserName.Enabled = True
        Me.txtUserName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtUserName.HideSelection = True
        Me.txtUserName.ReadOnly = False
        Me.txtUserName.MaxLength = 0
        Me.txtUserName.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtUserName.MultiLine = False
        Me.txtUserName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtUserName.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.txtUserName.TabStop = True
        Me.txtUserName.Visible = True
        Me.txtUserName.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtUserName.Name = "txtUserName"
        '
        'txtPassword
        '
        Me.txtPassword.AutoSize = False
        Me.txtPassword.Size = New System.Drawing.Size(239, 19)
        Me.txtPassword.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtPassword.Location = New System.Drawing.Point(104, 84)
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.TabIndex = 5
        Me.txtPassword.AcceptsReturn = True
        Me.txtPassword.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.txtPassword.BackColor = System.Drawing.SystemColors.Window
        Me.txtPassword.CausesValidation = True
        Me.txtPassword.Enabled = True
        Me.txtPassword.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtPassword.HideSelection = True
        Me.txtPassword.ReadOnly = False
        Me.txtPassword.MaxLength = 0
        Me.txtPassword.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtPassword.MultiLine = False
        Me.txtPassword.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtPassword.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.txtPassword.TabStop = True
        Me.txtPassword.Visible = True
        Me.txtPassword.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtPassword.Name = "txtPassword"
        '
        'lblAttestationLabel
        '
        Me.lblAttestationLabel.Text = "認証："
        Me.lblAttestationLabel.Size = New System.Drawing.Size(97, 15)
        Me.lblAttestationLabel.Location = New System.Drawing.Point(4, 34)
        Me.lblAttestationLabel.TabIndex = 8
        Me.lblAttestationLabel.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblAttestationLabel.BackColor = System.Drawing.SystemColors.Control
        Me.lblAttestationLabel.Enabled = True
        Me.lblAttestationLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblAttestationLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblAttestationLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblAttestationLabel.UseMnemonic = True
        Me.lblAttestationLabel.Visible = True
        Me.lblAttestationLabel.AutoSize = False
        Me.lblAttestationLabel.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblAttestationLabel.Name = "lblAttestationLabel"
        '
        'lblServerNameLabel
        '
        Me.lblServerNameLabel.Text = "サーバ名："
        Me.lblServerNameLabel.Size = New System.Drawing.Size(97, 15)
        Me.lblServerNameLabel.Location = New System.Drawing.Point(4, 8)
        Me.lblServerNameLabel.TabIndex = 7
        Me.lblServerNameLabel.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblServerNameLabel.BackColor = System.Drawing.SystemColors.Control
        Me.lblServerNameLabel.Enabled = True
        Me.lblServerNameLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblServerNameLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblServerNameLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblServerNameLabel.UseMnemonic = True
        Me.lblServerNameLabel.Visible = True
        Me.lblServerNameLabel.AutoSize = False
        Me.lblServerNameLabel.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblServerNameLabel.Name = "lblServerNameLabel"
        '
        'lblUserNameLabel
        '
        Me.lblUserNameLabel.Text = "ユーザー名："
        Me.lblUserNameLabel.Size = New System.Drawing.Size(97, 15)
        Me.lblUserNameLabel.Location = New System.Drawing.Point(4, 64)
        Me.lblUserNameLabel.TabIndex = 9
        Me.lblUserNameLabel.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblUserNameLabel.BackColor = System.Drawing.SystemColors.Control
        Me.lblUserNameLabel.Enabled = True
        Me.lblUserNameLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblUserNameLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblUserNameLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblUserNameLabel.UseMnemonic = True
        Me.lblUserNameLabel.Visible = True
        Me.lblUserNameLabel.AutoSize = False
        Me.lblUserNameLabel.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblUserNameLabel.Name = "lblUserNameLabel"
        '
        'lblPasswordLabel
        '
        Me.lblPasswordLabel.Text = "パスワード："
        Me.lblPasswordLabel.Size = New System.Drawing.Size(97, 15)
        Me.lblPasswordLabel.Location = New System.Drawing.Point(4, 88)
        Me.lblPasswordLabel.TabIndex = 10
        Me.lblPasswordLabel.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblPasswordLabel.BackColor = System.Drawing.SystemColors.Control
        Me.lblPasswordLabel.Enabled = True
        Me.lblPasswordLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPasswordLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblPasswordLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblPasswordLabel.UseMnemonic = True
        Me.lblPasswordLabel.Visible = True
        Me.lblPasswordLabel.AutoSize = False
        Me.lblPasswordLabel.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblPasswordLabel.Name = "lblPasswordLabel"
        '
        'lblDatabaseName
        '
        Me.lblDatabaseName.Size = New System.Drawing.Size(239, 15)
        Me.lblDatabaseName.Location = New System.Drawing.Point(104, 112)
        Me.lblDatabaseName.TabIndex = 6
        Me.lblDatabaseName.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblDatabaseName.BackColor = System.Drawing.SystemColors.Control
        Me.lblDatabaseName.Enabled = True
        Me.lblDatabaseName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDatabaseName.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDatabaseName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDatabaseName.UseMnemonic = True
        Me.lblDatabaseName.Visible = True
        Me.lblDatabaseName.AutoSize = False
        Me.lblDatabaseName.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblDatabaseName.Name = "lblDatabaseName"
        '
        'lblDatabaseNameLabel
        '
        Me.lblDatabaseNameLabel.Text = "データベース名："
        Me.lblDatabaseNameLabel.Size = New System.Drawing.Size(99, 15)
        Me.lblDatabaseNameLabel.Location = New System.Drawing.Point(4, 112)
        Me.lblDatabaseNameLabel.TabIndex = 11
        Me.lblDatabaseNameLabel.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblDatabaseNameLabel.BackColor = System.Drawing.SystemColors.Control
        Me.lblDatabaseNameLabel.Enabled = True
        Me.lblDatabaseNameLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDatabaseNameLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDatabaseNameLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDatabaseNameLabel.UseMnemonic = True
        Me.lblDatabaseNameLabel.Visible = True
        Me.lblDatabaseNameLabel.AutoSize = False
        Me.lblDatabaseNameLabel.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblDatabaseNameLabel.Name = "lblDatabaseNameLabel"
        Me.Controls.Add(cmdDetailsSetting)
        Me.Controls.Add(cmdConnection)
        Me.Controls.Add(cmbAttestation)
        Me.Controls.Add(txtServerName)
        Me.Controls.Add(txtUserName)
        Me.Controls.Add(txtPassword)
        Me.Controls.Add(lblAttestationLabel)
        Me.Controls.Add(lblServerNameLabel)
        Me.Controls.Add(lblUserNameLabel)
        Me.Controls.Add(lblPasswordLabel)
        Me.Controls.Add(lblDatabaseName)
        Me.Controls.Add(lblDatabaseNameLabel)
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
End Class
