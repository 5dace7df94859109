Partial Public Class ctrlRecipeViewer
    Inherits System.Windows.Forms.UserControl

    'UserControl はコンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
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
    Friend WithEvents txtImageFileName As System.Windows.Forms.TextBox
    Friend WithEvents txtCSVFileName As System.Windows.Forms.TextBox
    Friend WithEvents txtTitle As System.Windows.Forms.TextBox
    Friend WithEvents grdRecipe As AxMSFlexGridLib.AxMSFlexGrid
    Friend WithEvents rtfCSVContents As AxRichTextLib.AxRichTextBox
    Friend WithEvents lblImageWidth As System.Windows.Forms.Label
    Friend WithEvents lblImageHeight As System.Windows.Forms.Label
    Friend WithEvents lblImageFileNameLabel As System.Windows.Forms.Label
    Friend WithEvents lblImageThumbnailLabel As System.Windows.Forms.Label
    Friend WithEvents lblImageHeightLabel As System.Windows.Forms.Label
    Friend WithEvents lblImageWidthLabel As System.Windows.Forms.Label
    Friend WithEvents imgImageThumbnail As System.Windows.Forms.PictureBox
    Friend WithEvents lblCSVFileNameLabel As System.Windows.Forms.Label
    Friend WithEvents lblCSVContents As System.Windows.Forms.Label
    Friend WithEvents lblRecipeLabel As System.Windows.Forms.Label
    Friend WithEvents lblTitleLabel As System.Windows.Forms.Label
    '注意: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更してください。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ctrlRecipeViewer))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
        Me.txtImageFileName = New System.Windows.Forms.TextBox()
        Me.txtCSVFileName = New System.Windows.Forms.TextBox()
        Me.txtTitle = New System.Windows.Forms.TextBox()
        Me.lblImageWidth = New System.Windows.Forms.Label()
        Me.lblImageHeight = New System.Windows.Forms.Label()
        Me.lblImageFileNameLabel = New System.Windows.Forms.Label()
        Me.lblImageThumbnailLabel = New System.Windows.Forms.Label()
        Me.lblImageHeightLabel = New System.Windows.Forms.Label()
        Me.lblImageWidthLabel = New System.Windows.Forms.Label()
        Me.imgImageThumbnail = New System.Windows.Forms.PictureBox()
        Me.lblCSVFileNameLabel = New System.Windows.Forms.Label()
        Me.lblCSVContents = New System.Windows.Forms.Label()
        Me.lblRecipeLabel = New System.Windows.Forms.Label()
        Me.lblTitleLabel = New System.Windows.Forms.Label()
        Me.grdRecipe = New AxMSFlexGridLib.AxMSFlexGrid()
        Me.rtfCSVContents = New AxRichTextLib.AxRichTextBox()
        CType(Me.imgImageThumbnail, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grdRecipe, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.rtfCSVContents, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'txtImageFileName
        '
        Me.txtImageFileName.AcceptsReturn = True
        Me.txtImageFileName.BackColor = System.Drawing.SystemColors.Control
        Me.txtImageFileName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtImageFileName.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtImageFileName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtImageFileName.Location = New System.Drawing.Point(138, 370)
        Me.txtImageFileName.MaxLength = 0
        Me.txtImageFileName.Name = "txtImageFileName"
        Me.txtImageFileName.ReadOnly = True
        Me.txtImageFileName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtImageFileName.Size = New System.Drawing.Size(256, 19)
        Me.txtImageFileName.TabIndex = 14
        Me.txtImageFileName.TabStop = False
        '
        'txtCSVFileName
        '
        Me.txtCSVFileName.AcceptsReturn = True
        Me.txtCSVFileName.BackColor = System.Drawing.SystemColors.Control
        Me.txtCSVFileName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCSVFileName.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtCSVFileName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtCSVFileName.Location = New System.Drawing.Point(139, 223)
        Me.txtCSVFileName.MaxLength = 0
        Me.txtCSVFileName.Name = "txtCSVFileName"
        Me.txtCSVFileName.ReadOnly = True
        Me.txtCSVFileName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtCSVFileName.Size = New System.Drawing.Size(255, 19)
        Me.txtCSVFileName.TabIndex = 13
        Me.txtCSVFileName.TabStop = False
        '
        'txtTitle
        '
        Me.txtTitle.AcceptsReturn = True
        Me.txtTitle.BackColor = System.Drawing.SystemColors.Control
        Me.txtTitle.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtTitle.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtTitle.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtTitle.Location = New System.Drawing.Point(88, 10)
        Me.txtTitle.MaxLength = 0
        Me.txtTitle.Name = "txtTitle"
        Me.txtTitle.ReadOnly = True
        Me.txtTitle.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtTitle.Size = New System.Drawing.Size(377, 19)
        Me.txtTitle.TabIndex = 12
        Me.txtTitle.TabStop = False
        '
        'lblImageWidth
        '
        Me.lblImageWidth.BackColor = System.Drawing.SystemColors.Control
        Me.lblImageWidth.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblImageWidth.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblImageWidth.Location = New System.Drawing.Point(366, 457)
        Me.lblImageWidth.Name = "lblImageWidth"
        Me.lblImageWidth.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblImageWidth.Size = New System.Drawing.Size(49, 15)
        Me.lblImageWidth.TabIndex = 11
        Me.lblImageWidth.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblImageHeight
        '
        Me.lblImageHeight.BackColor = System.Drawing.SystemColors.Control
        Me.lblImageHeight.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblImageHeight.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblImageHeight.Location = New System.Drawing.Point(369, 477)
        Me.lblImageHeight.Name = "lblImageHeight"
        Me.lblImageHeight.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblImageHeight.Size = New System.Drawing.Size(46, 15)
        Me.lblImageHeight.TabIndex = 10
        Me.lblImageHeight.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblImageFileNameLabel
        '
        Me.lblImageFileNameLabel.BackColor = System.Drawing.SystemColors.Control
        Me.lblImageFileNameLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblImageFileNameLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblImageFileNameLabel.Location = New System.Drawing.Point(16, 370)
        Me.lblImageFileNameLabel.Name = "lblImageFileNameLabel"
        Me.lblImageFileNameLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblImageFileNameLabel.Size = New System.Drawing.Size(121, 22)
        Me.lblImageFileNameLabel.TabIndex = 9
        Me.lblImageFileNameLabel.Text = "JPEGファイル名："
        '
        'lblImageThumbnailLabel
        '
        Me.lblImageThumbnailLabel.BackColor = System.Drawing.SystemColors.Control
        Me.lblImageThumbnailLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblImageThumbnailLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblImageThumbnailLabel.Location = New System.Drawing.Point(16, 405)
        Me.lblImageThumbnailLabel.Name = "lblImageThumbnailLabel"
        Me.lblImageThumbnailLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblImageThumbnailLabel.Size = New System.Drawing.Size(111, 20)
        Me.lblImageThumbnailLabel.TabIndex = 8
        Me.lblImageThumbnailLabel.Text = "サムネイル表示："
        '
        'lblImageHeightLabel
        '
        Me.lblImageHeightLabel.BackColor = System.Drawing.SystemColors.Control
        Me.lblImageHeightLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblImageHeightLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblImageHeightLabel.Location = New System.Drawing.Point(301, 477)
        Me.lblImageHeightLabel.Name = "lblImageHeightLabel"
        Me.lblImageHeightLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblImageHeightLabel.Size = New System.Drawing.Size(53, 15)
        Me.lblImageHeightLabel.TabIndex = 7
        Me.lblImageHeightLabel.Text = "高さ："
        '
        'lblImageWidthLabel
        '
        Me.lblImageWidthLabel.BackColor = System.Drawing.SystemColors.Control
        Me.lblImageWidthLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblImageWidthLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblImageWidthLabel.Location = New System.Drawing.Point(301, 457)
        Me.lblImageWidthLabel.Name = "lblImageWidthLabel"
        Me.lblImageWidthLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblImageWidthLabel.Size = New System.Drawing.Size(35, 15)
        Me.lblImageWidthLabel.TabIndex = 6
        Me.lblImageWidthLabel.Text = "幅："
        '
        'imgImageThumbnail
        '
        Me.imgImageThumbnail.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.imgImageThumbnail.Cursor = System.Windows.Forms.Cursors.Default
        Me.imgImageThumbnail.Location = New System.Drawing.Point(138, 405)
        Me.imgImageThumbnail.Name = "imgImageThumbnail"
        Me.imgImageThumbnail.Size = New System.Drawing.Size(143, 95)
        Me.imgImageThumbnail.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.imgImageThumbnail.TabIndex = 15
        Me.imgImageThumbnail.TabStop = False
        '
        'lblCSVFileNameLabel
        '
        Me.lblCSVFileNameLabel.BackColor = System.Drawing.SystemColors.Control
        Me.lblCSVFileNameLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCSVFileNameLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCSVFileNameLabel.Location = New System.Drawing.Point(16, 223)
        Me.lblCSVFileNameLabel.Name = "lblCSVFileNameLabel"
        Me.lblCSVFileNameLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCSVFileNameLabel.Size = New System.Drawing.Size(136, 15)
        Me.lblCSVFileNameLabel.TabIndex = 5
        Me.lblCSVFileNameLabel.Text = "CSVファイル名："
        '
        'lblCSVContents
        '
        Me.lblCSVContents.BackColor = System.Drawing.SystemColors.Control
        Me.lblCSVContents.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCSVContents.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCSVContents.Location = New System.Drawing.Point(16, 251)
        Me.lblCSVContents.Name = "lblCSVContents"
        Me.lblCSVContents.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCSVContents.Size = New System.Drawing.Size(95, 15)
        Me.lblCSVContents.TabIndex = 4
        Me.lblCSVContents.Text = "ファイル内容："
        '
        'lblRecipeLabel
        '
        Me.lblRecipeLabel.BackColor = System.Drawing.SystemColors.Control
        Me.lblRecipeLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblRecipeLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblRecipeLabel.Location = New System.Drawing.Point(16, 45)
        Me.lblRecipeLabel.Name = "lblRecipeLabel"
        Me.lblRecipeLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblRecipeLabel.Size = New System.Drawing.Size(112, 15)
        Me.lblRecipeLabel.TabIndex = 2
        Me.lblRecipeLabel.Text = "レシピパラメータ："
        '
        'lblTitleLabel
        '
        Me.lblTitleLabel.BackColor = System.Drawing.SystemColors.Control
        Me.lblTitleLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTitleLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTitleLabel.Location = New System.Drawing.Point(16, 12)
        Me.lblTitleLabel.Name = "lblTitleLabel"
        Me.lblTitleLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTitleLabel.Size = New System.Drawing.Size(66, 15)
        Me.lblTitleLabel.TabIndex = 0
        Me.lblTitleLabel.Text = "タイトル："
        '
        'grdRecipe
        '
        Me.grdRecipe.Cols = 3
        Me.grdRecipe.FixedRows = 1
        Me.grdRecipe.Location = New System.Drawing.Point(45, 63)
        Me.grdRecipe.Name = "grdRecipe"
        Me.grdRecipe.OcxState = CType(resources.GetObject("grdRecipe.OcxState"), System.Windows.Forms.AxHost.State)
        Me.grdRecipe.Size = New System.Drawing.Size(420, 154)
        Me.grdRecipe.TabIndex = 1
        '
        'rtfCSVContents
        '
        Me.rtfCSVContents.Location = New System.Drawing.Point(139, 251)
        Me.rtfCSVContents.Name = "rtfCSVContents"
        Me.rtfCSVContents.OcxState = CType(resources.GetObject("rtfCSVContents.OcxState"), System.Windows.Forms.AxHost.State)
        Me.rtfCSVContents.Size = New System.Drawing.Size(326, 102)
        Me.rtfCSVContents.TabIndex = 3
        '
        'ctrlRecipeViewer
        '
        Me.Controls.Add(Me.txtImageFileName)
        Me.Controls.Add(Me.txtCSVFileName)
        Me.Controls.Add(Me.txtTitle)
        Me.Controls.Add(Me.grdRecipe)
        Me.Controls.Add(Me.rtfCSVContents)
        Me.Controls.Add(Me.lblImageWidth)
        Me.Controls.Add(Me.lblImageHeight)
        Me.Controls.Add(Me.lblImageFileNameLabel)
        Me.Controls.Add(Me.lblImageThumbnailLabel)
        Me.Controls.Add(Me.lblImageHeightLabel)
        Me.Controls.Add(Me.lblImageWidthLabel)
        Me.Controls.Add(Me.imgImageThumbnail)
        Me.Controls.Add(Me.lblCSVFileNameLabel)
        Me.Controls.Add(Me.lblCSVContents)
        Me.Controls.Add(Me.lblRecipeLabel)
        Me.Controls.Add(Me.lblTitleLabel)
        Me.Name = "ctrlRecipeViewer"
        Me.Size = New System.Drawing.Size(491, 519)
        CType(Me.imgImageThumbnail, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grdRecipe, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.rtfCSVContents, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
