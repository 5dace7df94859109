Partial Class frmRecipeSetting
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
    Public WithEvents ctrlRecipeViewer As ProMultiRecipe.ctrlRecipeViewer
    Public WithEvents fraRecipeParameter As System.Windows.Forms.GroupBox
    Public WithEvents Picture2 As System.Windows.Forms.Panel
    Public WithEvents txtRecipeTransfer As System.Windows.Forms.TextBox
    Public WithEvents txtRecipeTransferType As System.Windows.Forms.TextBox
    Public WithEvents txtRecipeTransferCount As System.Windows.Forms.TextBox
    Public WithEvents chkRecipeTransfer As System.Windows.Forms.CheckBox
    Public WithEvents cmdRecipeTransfer As System.Windows.Forms.Button
    Public WithEvents lblRecipeTransferTypeLabel As System.Windows.Forms.Label
    Public WithEvents lblRecipeTransferCountLabel As System.Windows.Forms.Label
    Public WithEvents lblRecipeTransferLabel As System.Windows.Forms.Label
    Public WithEvents fraRecipeTarnsfer As System.Windows.Forms.GroupBox
    Public WithEvents txtTitleTransfer As System.Windows.Forms.TextBox
    Public WithEvents txtTitleTransferCount As System.Windows.Forms.TextBox
    Public WithEvents chkTitleTransfer As System.Windows.Forms.CheckBox
    Public WithEvents cmdTitleTransfer As System.Windows.Forms.Button
    Public WithEvents lblTitleTransferLabel As System.Windows.Forms.Label
    Public WithEvents lblTitleTransferCountLabel As System.Windows.Forms.Label
    Public WithEvents fraTitleTransfer As System.Windows.Forms.GroupBox
    Public WithEvents txtSearchIndex As System.Windows.Forms.TextBox
    Public WithEvents txtSearchIndexType As System.Windows.Forms.TextBox
    Public WithEvents txtSearchIndexCount As System.Windows.Forms.TextBox
    Public WithEvents cmdSearchIndex As System.Windows.Forms.Button
    Public WithEvents chkIndexSearch As System.Windows.Forms.CheckBox
    Public WithEvents lblSearchIndexCountLabel As System.Windows.Forms.Label
    Public WithEvents lblSearchIndexTypeLabel As System.Windows.Forms.Label
    Public WithEvents lblSearchIndexLabel As System.Windows.Forms.Label
    Public WithEvents fraIndexSearch As System.Windows.Forms.GroupBox
    Public WithEvents cmbRecipeID As System.Windows.Forms.ComboBox
    Public WithEvents cmbRecipeTable As System.Windows.Forms.ComboBox
    Public WithEvents txtCSVFileDownload As System.Windows.Forms.TextBox
    Public WithEvents chkCSVFileDownload As System.Windows.Forms.CheckBox
    Public WithEvents cmdCSVFileDownload As System.Windows.Forms.Button
    Public WithEvents lblCSVFileDownloadLabel As System.Windows.Forms.Label
    Public WithEvents fraCSVFileDownload As System.Windows.Forms.GroupBox
    Public WithEvents txtImageFileDownload As System.Windows.Forms.TextBox
    Public WithEvents chkImageFileDownload As System.Windows.Forms.CheckBox
    Public WithEvents cmdImageFileDownload As System.Windows.Forms.Button
    Public WithEvents lblImageFileDownloadLabel As System.Windows.Forms.Label
    Public WithEvents fraImageFileDownload As System.Windows.Forms.GroupBox
    Public WithEvents lblRecipeIDLabel As System.Windows.Forms.Label
    Public WithEvents lblRecipeTableLabel As System.Windows.Forms.Label
    Public WithEvents Picture1 As System.Windows.Forms.Panel
    Public WithEvents SymbolTreeBox As SymbolIconLib.SymbolTreeBox
    Public WithEvents cmdDetail As System.Windows.Forms.Button
    Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents cmdOK As System.Windows.Forms.Button
	'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
	'Windows フォーム デザイナを使用して変更できます。  
	'コード エディタを使って変更しないでください。
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Picture2 = New System.Windows.Forms.Panel
        Me.fraRecipeParameter = New System.Windows.Forms.GroupBox
        Me.ctrlRecipeViewer = New ProMultiRecipe.ctrlRecipeViewer
        Me.Picture1 = New System.Windows.Forms.Panel
        Me.fraRecipeTarnsfer = New System.Windows.Forms.GroupBox
        Me.txtRecipeTransfer = New System.Windows.Forms.TextBox
        Me.txtRecipeTransferType = New System.Windows.Forms.TextBox
        Me.txtRecipeTransferCount = New System.Windows.Forms.TextBox
        Me.chkRecipeTransfer = New System.Windows.Forms.CheckBox
        Me.cmdRecipeTransfer = New System.Windows.Forms.Button
        Me.lblRecipeTransferTypeLabel = New System.Windows.Forms.Label
        Me.lblRecipeTransferCountLabel = New System.Windows.Forms.Label
        Me.lblRecipeTransferLabel = New System.Windows.Forms.Label
        Me.fraTitleTransfer = New System.Windows.Forms.GroupBox
        Me.txtTitleTransfer = New System.Windows.Forms.TextBox
        Me.txtTitleTransferCount = New System.Windows.Forms.TextBox
        Me.chkTitleTransfer = New System.Windows.Forms.CheckBox
        Me.cmdTitleTransfer = New System.Windows.Forms.Button
        Me.lblTitleTransferLabel = New System.Windows.Forms.Label
        Me.lblTitleTransferCountLabel = New System.Windows.Forms.Label
        Me.fraIndexSearch = New System.Windows.Forms.GroupBox
        Me.txtSearchIndex = New System.Windows.Forms.TextBox
        Me.txtSearchIndexType = New System.Windows.Forms.TextBox
        Me.txtSearchIndexCount = New System.Windows.Forms.TextBox
        Me.cmdSearchIndex = New System.Windows.Forms.Button
        Me.chkIndexSearch = New System.Windows.Forms.CheckBox
        Me.lblSearchIndexCountLabel = New System.Windows.Forms.Label
        Me.lblSearchIndexTypeLabel = New System.Windows.Forms.Label
        Me.lblSearchIndexLabel = New System.Windows.Forms.Label
        Me.cmbRecipeID = New System.Windows.Forms.ComboBox
        Me.cmbRecipeTable = New System.Windows.Forms.ComboBox
        Me.fraCSVFileDownload = New System.Windows.Forms.GroupBox
        Me.txtCSVFileDownload = New System.Windows.Forms.TextBox
        Me.chkCSVFileDownload = New System.Windows.Forms.CheckBox
        Me.cmdCSVFileDownload = New System.Windows.Forms.Button
        Me.lblCSVFileDownloadLabel = New System.Windows.Forms.Label
        Me.fraImageFileDownload = New System.Windows.Forms.GroupBox
        Me.txtImageFileDownload = New System.Windows.Forms.TextBox
        Me.chkImageFileDownload = New System.Windows.Forms.CheckBox
        Me.cmdImageFileDownload = New System.Windows.Forms.Button
        Me.lblImageFileDownloadLabel = New System.Windows.Forms.Label
        Me.lblRecipeIDLabel = New System.Windows.Forms.Label
        Me.lblRecipeTableLabel = New System.Windows.Forms.Label
        Me.SymbolTreeBox = New SymbolIconLib.SymbolTreeBox
        Me.cmdDetail = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.Picture2.SuspendLayout()
        Me.fraRecipeParameter.SuspendLayout()
        Me.Picture1.SuspendLayout()
        Me.fraRecipeTarnsfer.SuspendLayout()
        Me.fraTitleTransfer.SuspendLayout()
        Me.fraIndexSearch.SuspendLayout()
        Me.fraCSVFileDownload.SuspendLayout()
        Me.fraImageFileDownload.SuspendLayout()
        Me.SuspendLayout()
        '
        'Picture2
        '
        Me.Picture2.BackColor = System.Drawing.SystemColors.Control
        Me.Picture2.Controls.Add(Me.fraRecipeParameter)
        Me.Picture2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Picture2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Picture2.Location = New System.Drawing.Point(388, 0)
        Me.Picture2.Name = "Picture2"
        Me.Picture2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Picture2.Size = New System.Drawing.Size(497, 551)
        Me.Picture2.TabIndex = 34
        '
        'fraRecipeParameter
        '
        Me.fraRecipeParameter.BackColor = System.Drawing.SystemColors.Control
        Me.fraRecipeParameter.Controls.Add(Me.ctrlRecipeViewer)
        Me.fraRecipeParameter.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraRecipeParameter.Location = New System.Drawing.Point(4, 13)
        Me.fraRecipeParameter.Name = "fraRecipeParameter"
        Me.fraRecipeParameter.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraRecipeParameter.Size = New System.Drawing.Size(486, 530)
        Me.fraRecipeParameter.TabIndex = 35
        Me.fraRecipeParameter.TabStop = False
        Me.fraRecipeParameter.Text = "パラメータ詳細"
        '
        'ctrlRecipeViewer
        '
        Me.ctrlRecipeViewer.Location = New System.Drawing.Point(4, 18)
        Me.ctrlRecipeViewer.Name = "ctrlRecipeViewer"
        Me.ctrlRecipeViewer.Size = New System.Drawing.Size(478, 506)
        Me.ctrlRecipeViewer.TabIndex = 36
        Me.ctrlRecipeViewer.TabStop = False
        '
        'Picture1
        '
        Me.Picture1.BackColor = System.Drawing.SystemColors.Control
        Me.Picture1.Controls.Add(Me.fraRecipeTarnsfer)
        Me.Picture1.Controls.Add(Me.fraTitleTransfer)
        Me.Picture1.Controls.Add(Me.fraIndexSearch)
        Me.Picture1.Controls.Add(Me.cmbRecipeID)
        Me.Picture1.Controls.Add(Me.cmbRecipeTable)
        Me.Picture1.Controls.Add(Me.fraCSVFileDownload)
        Me.Picture1.Controls.Add(Me.fraImageFileDownload)
        Me.Picture1.Controls.Add(Me.lblRecipeIDLabel)
        Me.Picture1.Controls.Add(Me.lblRecipeTableLabel)
        Me.Picture1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Picture1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Picture1.Location = New System.Drawing.Point(-4, -2)
        Me.Picture1.Name = "Picture1"
        Me.Picture1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Picture1.Size = New System.Drawing.Size(391, 553)
        Me.Picture1.TabIndex = 16
        '
        'fraRecipeTarnsfer
        '
        Me.fraRecipeTarnsfer.BackColor = System.Drawing.SystemColors.Control
        Me.fraRecipeTarnsfer.Controls.Add(Me.txtRecipeTransfer)
        Me.fraRecipeTarnsfer.Controls.Add(Me.txtRecipeTransferType)
        Me.fraRecipeTarnsfer.Controls.Add(Me.txtRecipeTransferCount)
        Me.fraRecipeTarnsfer.Controls.Add(Me.chkRecipeTransfer)
        Me.fraRecipeTarnsfer.Controls.Add(Me.cmdRecipeTransfer)
        Me.fraRecipeTarnsfer.Controls.Add(Me.lblRecipeTransferTypeLabel)
        Me.fraRecipeTarnsfer.Controls.Add(Me.lblRecipeTransferCountLabel)
        Me.fraRecipeTarnsfer.Controls.Add(Me.lblRecipeTransferLabel)
        Me.fraRecipeTarnsfer.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraRecipeTarnsfer.Location = New System.Drawing.Point(8, 260)
        Me.fraRecipeTarnsfer.Name = "fraRecipeTarnsfer"
        Me.fraRecipeTarnsfer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraRecipeTarnsfer.Size = New System.Drawing.Size(377, 81)
        Me.fraRecipeTarnsfer.TabIndex = 28
        Me.fraRecipeTarnsfer.TabStop = False
        '
        'txtRecipeTransfer
        '
        Me.txtRecipeTransfer.AcceptsReturn = True
        Me.txtRecipeTransfer.BackColor = System.Drawing.SystemColors.Control
        Me.txtRecipeTransfer.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtRecipeTransfer.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtRecipeTransfer.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtRecipeTransfer.Location = New System.Drawing.Point(134, 28)
        Me.txtRecipeTransfer.MaxLength = 0
        Me.txtRecipeTransfer.Name = "txtRecipeTransfer"
        Me.txtRecipeTransfer.ReadOnly = True
        Me.txtRecipeTransfer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtRecipeTransfer.Size = New System.Drawing.Size(219, 19)
        Me.txtRecipeTransfer.TabIndex = 44
        Me.txtRecipeTransfer.TabStop = False
        '
        'txtRecipeTransferType
        '
        Me.txtRecipeTransferType.AcceptsReturn = True
        Me.txtRecipeTransferType.BackColor = System.Drawing.SystemColors.Control
        Me.txtRecipeTransferType.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtRecipeTransferType.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtRecipeTransferType.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtRecipeTransferType.Location = New System.Drawing.Point(134, 50)
        Me.txtRecipeTransferType.MaxLength = 0
        Me.txtRecipeTransferType.Name = "txtRecipeTransferType"
        Me.txtRecipeTransferType.ReadOnly = True
        Me.txtRecipeTransferType.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtRecipeTransferType.Size = New System.Drawing.Size(95, 19)
        Me.txtRecipeTransferType.TabIndex = 43
        Me.txtRecipeTransferType.TabStop = False
        '
        'txtRecipeTransferCount
        '
        Me.txtRecipeTransferCount.AcceptsReturn = True
        Me.txtRecipeTransferCount.BackColor = System.Drawing.SystemColors.Control
        Me.txtRecipeTransferCount.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtRecipeTransferCount.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtRecipeTransferCount.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtRecipeTransferCount.Location = New System.Drawing.Point(312, 50)
        Me.txtRecipeTransferCount.MaxLength = 0
        Me.txtRecipeTransferCount.Name = "txtRecipeTransferCount"
        Me.txtRecipeTransferCount.ReadOnly = True
        Me.txtRecipeTransferCount.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtRecipeTransferCount.Size = New System.Drawing.Size(59, 19)
        Me.txtRecipeTransferCount.TabIndex = 42
        Me.txtRecipeTransferCount.TabStop = False
        '
        'chkRecipeTransfer
        '
        Me.chkRecipeTransfer.BackColor = System.Drawing.SystemColors.Control
        Me.chkRecipeTransfer.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkRecipeTransfer.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkRecipeTransfer.Location = New System.Drawing.Point(8, -3)
        Me.chkRecipeTransfer.Name = "chkRecipeTransfer"
        Me.chkRecipeTransfer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkRecipeTransfer.Size = New System.Drawing.Size(203, 24)
        Me.chkRecipeTransfer.TabIndex = 9
        Me.chkRecipeTransfer.Text = "レシピパラメータ転送を有効にする"
        Me.chkRecipeTransfer.UseVisualStyleBackColor = False
        '
        'cmdRecipeTransfer
        '
        Me.cmdRecipeTransfer.BackColor = System.Drawing.SystemColors.Control
        Me.cmdRecipeTransfer.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdRecipeTransfer.Enabled = False
        Me.cmdRecipeTransfer.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdRecipeTransfer.Location = New System.Drawing.Point(354, 28)
        Me.cmdRecipeTransfer.Name = "cmdRecipeTransfer"
        Me.cmdRecipeTransfer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdRecipeTransfer.Size = New System.Drawing.Size(19, 17)
        Me.cmdRecipeTransfer.TabIndex = 10
        Me.cmdRecipeTransfer.Text = "..."
        Me.cmdRecipeTransfer.UseVisualStyleBackColor = False
        '
        'lblRecipeTransferTypeLabel
        '
        Me.lblRecipeTransferTypeLabel.BackColor = System.Drawing.SystemColors.Control
        Me.lblRecipeTransferTypeLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblRecipeTransferTypeLabel.Enabled = False
        Me.lblRecipeTransferTypeLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblRecipeTransferTypeLabel.Location = New System.Drawing.Point(4, 52)
        Me.lblRecipeTransferTypeLabel.Name = "lblRecipeTransferTypeLabel"
        Me.lblRecipeTransferTypeLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblRecipeTransferTypeLabel.Size = New System.Drawing.Size(103, 15)
        Me.lblRecipeTransferTypeLabel.TabIndex = 31
        Me.lblRecipeTransferTypeLabel.Text = "データタイプ："
        '
        'lblRecipeTransferCountLabel
        '
        Me.lblRecipeTransferCountLabel.BackColor = System.Drawing.SystemColors.Control
        Me.lblRecipeTransferCountLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblRecipeTransferCountLabel.Enabled = False
        Me.lblRecipeTransferCountLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblRecipeTransferCountLabel.Location = New System.Drawing.Point(240, 52)
        Me.lblRecipeTransferCountLabel.Name = "lblRecipeTransferCountLabel"
        Me.lblRecipeTransferCountLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblRecipeTransferCountLabel.Size = New System.Drawing.Size(71, 15)
        Me.lblRecipeTransferCountLabel.TabIndex = 30
        Me.lblRecipeTransferCountLabel.Text = "データ個数："
        Me.lblRecipeTransferCountLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblRecipeTransferLabel
        '
        Me.lblRecipeTransferLabel.BackColor = System.Drawing.SystemColors.Control
        Me.lblRecipeTransferLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblRecipeTransferLabel.Enabled = False
        Me.lblRecipeTransferLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblRecipeTransferLabel.Location = New System.Drawing.Point(4, 30)
        Me.lblRecipeTransferLabel.Name = "lblRecipeTransferLabel"
        Me.lblRecipeTransferLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblRecipeTransferLabel.Size = New System.Drawing.Size(141, 15)
        Me.lblRecipeTransferLabel.TabIndex = 29
        Me.lblRecipeTransferLabel.Text = "転送先先頭アドレス："
        '
        'fraTitleTransfer
        '
        Me.fraTitleTransfer.BackColor = System.Drawing.SystemColors.Control
        Me.fraTitleTransfer.Controls.Add(Me.txtTitleTransfer)
        Me.fraTitleTransfer.Controls.Add(Me.txtTitleTransferCount)
        Me.fraTitleTransfer.Controls.Add(Me.chkTitleTransfer)
        Me.fraTitleTransfer.Controls.Add(Me.cmdTitleTransfer)
        Me.fraTitleTransfer.Controls.Add(Me.lblTitleTransferLabel)
        Me.fraTitleTransfer.Controls.Add(Me.lblTitleTransferCountLabel)
        Me.fraTitleTransfer.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraTitleTransfer.Location = New System.Drawing.Point(8, 168)
        Me.fraTitleTransfer.Name = "fraTitleTransfer"
        Me.fraTitleTransfer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraTitleTransfer.Size = New System.Drawing.Size(377, 81)
        Me.fraTitleTransfer.TabIndex = 25
        Me.fraTitleTransfer.TabStop = False
        '
        'txtTitleTransfer
        '
        Me.txtTitleTransfer.AcceptsReturn = True
        Me.txtTitleTransfer.BackColor = System.Drawing.SystemColors.Control
        Me.txtTitleTransfer.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtTitleTransfer.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtTitleTransfer.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtTitleTransfer.Location = New System.Drawing.Point(132, 28)
        Me.txtTitleTransfer.MaxLength = 0
        Me.txtTitleTransfer.Name = "txtTitleTransfer"
        Me.txtTitleTransfer.ReadOnly = True
        Me.txtTitleTransfer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtTitleTransfer.Size = New System.Drawing.Size(221, 19)
        Me.txtTitleTransfer.TabIndex = 41
        Me.txtTitleTransfer.TabStop = False
        '
        'txtTitleTransferCount
        '
        Me.txtTitleTransferCount.AcceptsReturn = True
        Me.txtTitleTransferCount.BackColor = System.Drawing.SystemColors.Control
        Me.txtTitleTransferCount.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtTitleTransferCount.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtTitleTransferCount.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtTitleTransferCount.Location = New System.Drawing.Point(312, 50)
        Me.txtTitleTransferCount.MaxLength = 0
        Me.txtTitleTransferCount.Name = "txtTitleTransferCount"
        Me.txtTitleTransferCount.ReadOnly = True
        Me.txtTitleTransferCount.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtTitleTransferCount.Size = New System.Drawing.Size(59, 19)
        Me.txtTitleTransferCount.TabIndex = 40
        Me.txtTitleTransferCount.TabStop = False
        '
        'chkTitleTransfer
        '
        Me.chkTitleTransfer.BackColor = System.Drawing.SystemColors.Control
        Me.chkTitleTransfer.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkTitleTransfer.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkTitleTransfer.Location = New System.Drawing.Point(8, 0)
        Me.chkTitleTransfer.Name = "chkTitleTransfer"
        Me.chkTitleTransfer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkTitleTransfer.Size = New System.Drawing.Size(165, 15)
        Me.chkTitleTransfer.TabIndex = 7
        Me.chkTitleTransfer.Text = "タイトル転送を有効にする"
        Me.chkTitleTransfer.UseVisualStyleBackColor = False
        '
        'cmdTitleTransfer
        '
        Me.cmdTitleTransfer.BackColor = System.Drawing.SystemColors.Control
        Me.cmdTitleTransfer.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdTitleTransfer.Enabled = False
        Me.cmdTitleTransfer.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdTitleTransfer.Location = New System.Drawing.Point(354, 28)
        Me.cmdTitleTransfer.Name = "cmdTitleTransfer"
        Me.cmdTitleTransfer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdTitleTransfer.Size = New System.Drawing.Size(19, 17)
        Me.cmdTitleTransfer.TabIndex = 8
        Me.cmdTitleTransfer.Text = "..."
        Me.cmdTitleTransfer.UseVisualStyleBackColor = False
        '
        'lblTitleTransferLabel
        '
        Me.lblTitleTransferLabel.BackColor = System.Drawing.SystemColors.Control
        Me.lblTitleTransferLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTitleTransferLabel.Enabled = False
        Me.lblTitleTransferLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTitleTransferLabel.Location = New System.Drawing.Point(6, 30)
        Me.lblTitleTransferLabel.Name = "lblTitleTransferLabel"
        Me.lblTitleTransferLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTitleTransferLabel.Size = New System.Drawing.Size(127, 15)
        Me.lblTitleTransferLabel.TabIndex = 27
        Me.lblTitleTransferLabel.Text = "転送先アドレス："
        '
        'lblTitleTransferCountLabel
        '
        Me.lblTitleTransferCountLabel.BackColor = System.Drawing.SystemColors.Control
        Me.lblTitleTransferCountLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTitleTransferCountLabel.Enabled = False
        Me.lblTitleTransferCountLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTitleTransferCountLabel.Location = New System.Drawing.Point(204, 50)
        Me.lblTitleTransferCountLabel.Name = "lblTitleTransferCountLabel"
        Me.lblTitleTransferCountLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTitleTransferCountLabel.Size = New System.Drawing.Size(105, 15)
        Me.lblTitleTransferCountLabel.TabIndex = 26
        Me.lblTitleTransferCountLabel.Text = "文字数："
        Me.lblTitleTransferCountLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'fraIndexSearch
        '
        Me.fraIndexSearch.BackColor = System.Drawing.SystemColors.Control
        Me.fraIndexSearch.Controls.Add(Me.txtSearchIndex)
        Me.fraIndexSearch.Controls.Add(Me.txtSearchIndexType)
        Me.fraIndexSearch.Controls.Add(Me.txtSearchIndexCount)
        Me.fraIndexSearch.Controls.Add(Me.cmdSearchIndex)
        Me.fraIndexSearch.Controls.Add(Me.chkIndexSearch)
        Me.fraIndexSearch.Controls.Add(Me.lblSearchIndexCountLabel)
        Me.fraIndexSearch.Controls.Add(Me.lblSearchIndexTypeLabel)
        Me.fraIndexSearch.Controls.Add(Me.lblSearchIndexLabel)
        Me.fraIndexSearch.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraIndexSearch.Location = New System.Drawing.Point(8, 80)
        Me.fraIndexSearch.Name = "fraIndexSearch"
        Me.fraIndexSearch.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraIndexSearch.Size = New System.Drawing.Size(377, 83)
        Me.fraIndexSearch.TabIndex = 21
        Me.fraIndexSearch.TabStop = False
        '
        'txtSearchIndex
        '
        Me.txtSearchIndex.AcceptsReturn = True
        Me.txtSearchIndex.BackColor = System.Drawing.SystemColors.Control
        Me.txtSearchIndex.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtSearchIndex.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtSearchIndex.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtSearchIndex.Location = New System.Drawing.Point(132, 28)
        Me.txtSearchIndex.MaxLength = 0
        Me.txtSearchIndex.Name = "txtSearchIndex"
        Me.txtSearchIndex.ReadOnly = True
        Me.txtSearchIndex.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtSearchIndex.Size = New System.Drawing.Size(221, 19)
        Me.txtSearchIndex.TabIndex = 39
        Me.txtSearchIndex.TabStop = False
        '
        'txtSearchIndexType
        '
        Me.txtSearchIndexType.AcceptsReturn = True
        Me.txtSearchIndexType.BackColor = System.Drawing.SystemColors.Control
        Me.txtSearchIndexType.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtSearchIndexType.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtSearchIndexType.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtSearchIndexType.Location = New System.Drawing.Point(132, 50)
        Me.txtSearchIndexType.MaxLength = 0
        Me.txtSearchIndexType.Name = "txtSearchIndexType"
        Me.txtSearchIndexType.ReadOnly = True
        Me.txtSearchIndexType.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtSearchIndexType.Size = New System.Drawing.Size(95, 19)
        Me.txtSearchIndexType.TabIndex = 38
        Me.txtSearchIndexType.TabStop = False
        '
        'txtSearchIndexCount
        '
        Me.txtSearchIndexCount.AcceptsReturn = True
        Me.txtSearchIndexCount.BackColor = System.Drawing.SystemColors.Control
        Me.txtSearchIndexCount.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtSearchIndexCount.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtSearchIndexCount.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtSearchIndexCount.Location = New System.Drawing.Point(312, 50)
        Me.txtSearchIndexCount.MaxLength = 0
        Me.txtSearchIndexCount.Name = "txtSearchIndexCount"
        Me.txtSearchIndexCount.ReadOnly = True
        Me.txtSearchIndexCount.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtSearchIndexCount.Size = New System.Drawing.Size(59, 19)
        Me.txtSearchIndexCount.TabIndex = 37
        Me.txtSearchIndexCount.TabStop = False
        '
        'cmdSearchIndex
        '
        Me.cmdSearchIndex.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSearchIndex.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSearchIndex.Enabled = False
        Me.cmdSearchIndex.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSearchIndex.Location = New System.Drawing.Point(354, 28)
        Me.cmdSearchIndex.Name = "cmdSearchIndex"
        Me.cmdSearchIndex.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSearchIndex.Size = New System.Drawing.Size(19, 17)
        Me.cmdSearchIndex.TabIndex = 6
        Me.cmdSearchIndex.Text = "..."
        Me.cmdSearchIndex.UseVisualStyleBackColor = False
        '
        'chkIndexSearch
        '
        Me.chkIndexSearch.BackColor = System.Drawing.SystemColors.Control
        Me.chkIndexSearch.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkIndexSearch.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkIndexSearch.Location = New System.Drawing.Point(8, 0)
        Me.chkIndexSearch.Name = "chkIndexSearch"
        Me.chkIndexSearch.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkIndexSearch.Size = New System.Drawing.Size(165, 17)
        Me.chkIndexSearch.TabIndex = 5
        Me.chkIndexSearch.Text = "インデックス検索を有効にする"
        Me.chkIndexSearch.UseVisualStyleBackColor = False
        '
        'lblSearchIndexCountLabel
        '
        Me.lblSearchIndexCountLabel.BackColor = System.Drawing.SystemColors.Control
        Me.lblSearchIndexCountLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSearchIndexCountLabel.Enabled = False
        Me.lblSearchIndexCountLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSearchIndexCountLabel.Location = New System.Drawing.Point(236, 52)
        Me.lblSearchIndexCountLabel.Name = "lblSearchIndexCountLabel"
        Me.lblSearchIndexCountLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblSearchIndexCountLabel.Size = New System.Drawing.Size(75, 15)
        Me.lblSearchIndexCountLabel.TabIndex = 24
        Me.lblSearchIndexCountLabel.Text = "データ個数："
        Me.lblSearchIndexCountLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblSearchIndexTypeLabel
        '
        Me.lblSearchIndexTypeLabel.BackColor = System.Drawing.SystemColors.Control
        Me.lblSearchIndexTypeLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSearchIndexTypeLabel.Enabled = False
        Me.lblSearchIndexTypeLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSearchIndexTypeLabel.Location = New System.Drawing.Point(4, 52)
        Me.lblSearchIndexTypeLabel.Name = "lblSearchIndexTypeLabel"
        Me.lblSearchIndexTypeLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblSearchIndexTypeLabel.Size = New System.Drawing.Size(103, 15)
        Me.lblSearchIndexTypeLabel.TabIndex = 23
        Me.lblSearchIndexTypeLabel.Text = "データタイプ："
        '
        'lblSearchIndexLabel
        '
        Me.lblSearchIndexLabel.BackColor = System.Drawing.SystemColors.Control
        Me.lblSearchIndexLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSearchIndexLabel.Enabled = False
        Me.lblSearchIndexLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSearchIndexLabel.Location = New System.Drawing.Point(4, 32)
        Me.lblSearchIndexLabel.Name = "lblSearchIndexLabel"
        Me.lblSearchIndexLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblSearchIndexLabel.Size = New System.Drawing.Size(133, 15)
        Me.lblSearchIndexLabel.TabIndex = 22
        Me.lblSearchIndexLabel.Text = "検索用アドレス："
        '
        'cmbRecipeID
        '
        Me.cmbRecipeID.BackColor = System.Drawing.SystemColors.Window
        Me.cmbRecipeID.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbRecipeID.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbRecipeID.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbRecipeID.Location = New System.Drawing.Point(110, 46)
        Me.cmbRecipeID.Name = "cmbRecipeID"
        Me.cmbRecipeID.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbRecipeID.Size = New System.Drawing.Size(257, 20)
        Me.cmbRecipeID.TabIndex = 4
        '
        'cmbRecipeTable
        '
        Me.cmbRecipeTable.BackColor = System.Drawing.SystemColors.Window
        Me.cmbRecipeTable.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbRecipeTable.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbRecipeTable.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbRecipeTable.Location = New System.Drawing.Point(110, 14)
        Me.cmbRecipeTable.Name = "cmbRecipeTable"
        Me.cmbRecipeTable.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbRecipeTable.Size = New System.Drawing.Size(257, 20)
        Me.cmbRecipeTable.TabIndex = 3
        '
        'fraCSVFileDownload
        '
        Me.fraCSVFileDownload.BackColor = System.Drawing.SystemColors.Control
        Me.fraCSVFileDownload.Controls.Add(Me.txtCSVFileDownload)
        Me.fraCSVFileDownload.Controls.Add(Me.chkCSVFileDownload)
        Me.fraCSVFileDownload.Controls.Add(Me.cmdCSVFileDownload)
        Me.fraCSVFileDownload.Controls.Add(Me.lblCSVFileDownloadLabel)
        Me.fraCSVFileDownload.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraCSVFileDownload.Location = New System.Drawing.Point(8, 355)
        Me.fraCSVFileDownload.Name = "fraCSVFileDownload"
        Me.fraCSVFileDownload.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraCSVFileDownload.Size = New System.Drawing.Size(377, 56)
        Me.fraCSVFileDownload.TabIndex = 19
        Me.fraCSVFileDownload.TabStop = False
        Me.fraCSVFileDownload.Text = "Frame4"
        '
        'txtCSVFileDownload
        '
        Me.txtCSVFileDownload.AcceptsReturn = True
        Me.txtCSVFileDownload.BackColor = System.Drawing.SystemColors.Control
        Me.txtCSVFileDownload.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCSVFileDownload.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtCSVFileDownload.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtCSVFileDownload.Location = New System.Drawing.Point(146, 26)
        Me.txtCSVFileDownload.MaxLength = 0
        Me.txtCSVFileDownload.Name = "txtCSVFileDownload"
        Me.txtCSVFileDownload.ReadOnly = True
        Me.txtCSVFileDownload.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtCSVFileDownload.Size = New System.Drawing.Size(207, 19)
        Me.txtCSVFileDownload.TabIndex = 45
        Me.txtCSVFileDownload.TabStop = False
        '
        'chkCSVFileDownload
        '
        Me.chkCSVFileDownload.BackColor = System.Drawing.SystemColors.Control
        Me.chkCSVFileDownload.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkCSVFileDownload.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkCSVFileDownload.Location = New System.Drawing.Point(8, -6)
        Me.chkCSVFileDownload.Name = "chkCSVFileDownload"
        Me.chkCSVFileDownload.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkCSVFileDownload.Size = New System.Drawing.Size(185, 28)
        Me.chkCSVFileDownload.TabIndex = 11
        Me.chkCSVFileDownload.Text = "CSVファイル転送を有効にする"
        Me.chkCSVFileDownload.UseVisualStyleBackColor = False
        '
        'cmdCSVFileDownload
        '
        Me.cmdCSVFileDownload.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCSVFileDownload.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCSVFileDownload.Enabled = False
        Me.cmdCSVFileDownload.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCSVFileDownload.Location = New System.Drawing.Point(354, 26)
        Me.cmdCSVFileDownload.Name = "cmdCSVFileDownload"
        Me.cmdCSVFileDownload.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCSVFileDownload.Size = New System.Drawing.Size(19, 17)
        Me.cmdCSVFileDownload.TabIndex = 12
        Me.cmdCSVFileDownload.Text = "..."
        Me.cmdCSVFileDownload.UseVisualStyleBackColor = False
        '
        'lblCSVFileDownloadLabel
        '
        Me.lblCSVFileDownloadLabel.BackColor = System.Drawing.SystemColors.Control
        Me.lblCSVFileDownloadLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCSVFileDownloadLabel.Enabled = False
        Me.lblCSVFileDownloadLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCSVFileDownloadLabel.Location = New System.Drawing.Point(6, 28)
        Me.lblCSVFileDownloadLabel.Name = "lblCSVFileDownloadLabel"
        Me.lblCSVFileDownloadLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCSVFileDownloadLabel.Size = New System.Drawing.Size(141, 15)
        Me.lblCSVFileDownloadLabel.TabIndex = 20
        Me.lblCSVFileDownloadLabel.Text = "転送先 参加局："
        '
        'fraImageFileDownload
        '
        Me.fraImageFileDownload.BackColor = System.Drawing.SystemColors.Control
        Me.fraImageFileDownload.Controls.Add(Me.txtImageFileDownload)
        Me.fraImageFileDownload.Controls.Add(Me.chkImageFileDownload)
        Me.fraImageFileDownload.Controls.Add(Me.cmdImageFileDownload)
        Me.fraImageFileDownload.Controls.Add(Me.lblImageFileDownloadLabel)
        Me.fraImageFileDownload.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraImageFileDownload.Location = New System.Drawing.Point(8, 423)
        Me.fraImageFileDownload.Name = "fraImageFileDownload"
        Me.fraImageFileDownload.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraImageFileDownload.Size = New System.Drawing.Size(377, 61)
        Me.fraImageFileDownload.TabIndex = 17
        Me.fraImageFileDownload.TabStop = False
        '
        'txtImageFileDownload
        '
        Me.txtImageFileDownload.AcceptsReturn = True
        Me.txtImageFileDownload.BackColor = System.Drawing.SystemColors.Control
        Me.txtImageFileDownload.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtImageFileDownload.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtImageFileDownload.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtImageFileDownload.Location = New System.Drawing.Point(146, 30)
        Me.txtImageFileDownload.MaxLength = 0
        Me.txtImageFileDownload.Name = "txtImageFileDownload"
        Me.txtImageFileDownload.ReadOnly = True
        Me.txtImageFileDownload.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtImageFileDownload.Size = New System.Drawing.Size(207, 19)
        Me.txtImageFileDownload.TabIndex = 46
        Me.txtImageFileDownload.TabStop = False
        '
        'chkImageFileDownload
        '
        Me.chkImageFileDownload.BackColor = System.Drawing.SystemColors.Control
        Me.chkImageFileDownload.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkImageFileDownload.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkImageFileDownload.Location = New System.Drawing.Point(8, -2)
        Me.chkImageFileDownload.Name = "chkImageFileDownload"
        Me.chkImageFileDownload.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkImageFileDownload.Size = New System.Drawing.Size(185, 23)
        Me.chkImageFileDownload.TabIndex = 13
        Me.chkImageFileDownload.Text = "イメージファイル転送を有効にする"
        Me.chkImageFileDownload.UseVisualStyleBackColor = False
        '
        'cmdImageFileDownload
        '
        Me.cmdImageFileDownload.BackColor = System.Drawing.SystemColors.Control
        Me.cmdImageFileDownload.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdImageFileDownload.Enabled = False
        Me.cmdImageFileDownload.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdImageFileDownload.Location = New System.Drawing.Point(354, 30)
        Me.cmdImageFileDownload.Name = "cmdImageFileDownload"
        Me.cmdImageFileDownload.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdImageFileDownload.Size = New System.Drawing.Size(19, 17)
        Me.cmdImageFileDownload.TabIndex = 14
        Me.cmdImageFileDownload.Text = "..."
        Me.cmdImageFileDownload.UseVisualStyleBackColor = False
        '
        'lblImageFileDownloadLabel
        '
        Me.lblImageFileDownloadLabel.BackColor = System.Drawing.SystemColors.Control
        Me.lblImageFileDownloadLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblImageFileDownloadLabel.Enabled = False
        Me.lblImageFileDownloadLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblImageFileDownloadLabel.Location = New System.Drawing.Point(6, 32)
        Me.lblImageFileDownloadLabel.Name = "lblImageFileDownloadLabel"
        Me.lblImageFileDownloadLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblImageFileDownloadLabel.Size = New System.Drawing.Size(141, 15)
        Me.lblImageFileDownloadLabel.TabIndex = 18
        Me.lblImageFileDownloadLabel.Text = "転送先 参加局："
        '
        'lblRecipeIDLabel
        '
        Me.lblRecipeIDLabel.BackColor = System.Drawing.SystemColors.Control
        Me.lblRecipeIDLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblRecipeIDLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblRecipeIDLabel.Location = New System.Drawing.Point(14, 52)
        Me.lblRecipeIDLabel.Name = "lblRecipeIDLabel"
        Me.lblRecipeIDLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblRecipeIDLabel.Size = New System.Drawing.Size(111, 15)
        Me.lblRecipeIDLabel.TabIndex = 33
        Me.lblRecipeIDLabel.Text = "ID / インデックス："
        '
        'lblRecipeTableLabel
        '
        Me.lblRecipeTableLabel.BackColor = System.Drawing.SystemColors.Control
        Me.lblRecipeTableLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblRecipeTableLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblRecipeTableLabel.Location = New System.Drawing.Point(14, 20)
        Me.lblRecipeTableLabel.Name = "lblRecipeTableLabel"
        Me.lblRecipeTableLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblRecipeTableLabel.Size = New System.Drawing.Size(99, 15)
        Me.lblRecipeTableLabel.TabIndex = 32
        Me.lblRecipeTableLabel.Text = "レシピテーブル："
        '
        'SymbolTreeBox
        '
        Me.SymbolTreeBox.DataCount = 1
        Me.SymbolTreeBox.DataType = SymbolIconLib.DataTypeTextBox.easyAppKind.easySignedByte
        Me.SymbolTreeBox.DataTypeTextControl = Nothing
        Me.SymbolTreeBox.Description = Nothing
        Me.SymbolTreeBox.DevAddrType = SymbolIconLib.SymbolTreeBox.DevType.DevAddr
        Me.SymbolTreeBox.DeviceAddress = Nothing
        Me.SymbolTreeBox.DlgModal = SymbolIconLib.DataTypeTextBox.DlgModalType.DlgModelessMode
        Me.SymbolTreeBox.EnableGroup = False
        Me.SymbolTreeBox.EnableGroupArraySymbol = False
        Me.SymbolTreeBox.GroupStyle = SymbolIconLib.SymbolTreeBox.SymbolTreeBoxStyleType.ArrayStyle
        Me.SymbolTreeBox.InputMode = SymbolIconLib.SymbolTreeBox.InputModeType.Inp_Both
        Me.SymbolTreeBox.Location = New System.Drawing.Point(12, 573)
        Me.SymbolTreeBox.MachineListControl = Nothing
        Me.SymbolTreeBox.MachineName = Nothing
        Me.SymbolTreeBox.Name = "SymbolTreeBox"
        Me.SymbolTreeBox.NodeName = Nothing
        Me.SymbolTreeBox.NumericUpDownControl = Nothing
        Me.SymbolTreeBox.SelectFirstSymbol = False
        Me.SymbolTreeBox.Size = New System.Drawing.Size(124, 17)
        Me.SymbolTreeBox.SymbolCheckResult = False
        Me.SymbolTreeBox.SymbolName = Nothing
        Me.SymbolTreeBox.SymbolStyle = SymbolIconLib.SymbolTreeBox.SymbolTreeBoxStyleType.ArrayStyle
        Me.SymbolTreeBox.SymbolText = ""
        Me.SymbolTreeBox.SymbolTextEnabled = True
        Me.SymbolTreeBox.TabIndex = 15
        Me.SymbolTreeBox.TargetSheet = Nothing
        Me.SymbolTreeBox.Visible = False
        '
        'cmdDetail
        '
        Me.cmdDetail.BackColor = System.Drawing.SystemColors.Control
        Me.cmdDetail.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdDetail.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdDetail.Location = New System.Drawing.Point(296, 567)
        Me.cmdDetail.Name = "cmdDetail"
        Me.cmdDetail.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdDetail.Size = New System.Drawing.Size(73, 21)
        Me.cmdDetail.TabIndex = 2
        Me.cmdDetail.Text = "詳細 >>"
        Me.cmdDetail.UseVisualStyleBackColor = False
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(196, 589)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(81, 21)
        Me.cmdCancel.TabIndex = 1
        Me.cmdCancel.Text = "キャンセル"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(92, 589)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(81, 21)
        Me.cmdOK.TabIndex = 0
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = False
        '
        'frmRecipeSetting
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(902, 623)
        Me.Controls.Add(Me.Picture2)
        Me.Controls.Add(Me.Picture1)
        Me.Controls.Add(Me.SymbolTreeBox)
        Me.Controls.Add(Me.cmdDetail)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Location = New System.Drawing.Point(596, 127)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmRecipeSetting"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "複合ドキュメント レシピ転送アクション － 転送設定"
        Me.Picture2.ResumeLayout(False)
        Me.fraRecipeParameter.ResumeLayout(False)
        Me.Picture1.ResumeLayout(False)
        Me.fraRecipeTarnsfer.ResumeLayout(False)
        Me.fraRecipeTarnsfer.PerformLayout()
        Me.fraTitleTransfer.ResumeLayout(False)
        Me.fraTitleTransfer.PerformLayout()
        Me.fraIndexSearch.ResumeLayout(False)
        Me.fraIndexSearch.PerformLayout()
        Me.fraCSVFileDownload.ResumeLayout(False)
        Me.fraCSVFileDownload.PerformLayout()
        Me.fraImageFileDownload.ResumeLayout(False)
        Me.fraImageFileDownload.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
#End Region 
End Class
