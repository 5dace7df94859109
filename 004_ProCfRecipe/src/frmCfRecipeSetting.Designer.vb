Partial Class frmCfRecipeSetting
#Region "Windows フォーム デザイナで生成されたコード "
	Inherits System.Windows.Forms.Form
	'フォームは、コンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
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
	Public WithEvents cmdSelectNode As System.Windows.Forms.Button
	Public WithEvents cmdRecipeDisp As System.Windows.Forms.Button
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents cmdChgCSVFileNumber As System.Windows.Forms.Button
	Public WithEvents cmdDel As System.Windows.Forms.Button
	Public WithEvents cmdAdd As System.Windows.Forms.Button
	Public WithEvents lvRecipeList As AxMSComctlLib.AxListView
	Public WithEvents lvCfWriteRecipe As AxMSComctlLib.AxListView
	Public WithEvents lblNode As System.Windows.Forms.Label
	Public WithEvents lblSendNode As System.Windows.Forms.Label
	Public WithEvents lblWriteCfRecipe As System.Windows.Forms.Label
	Public WithEvents lblRecipeList As System.Windows.Forms.Label
	'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
	'Windows フォーム デザイナを使用して変更できます。
	'コード エディタを使って変更しないでください。
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCfRecipeSetting))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdSelectNode = New System.Windows.Forms.Button()
        Me.cmdRecipeDisp = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdChgCSVFileNumber = New System.Windows.Forms.Button()
        Me.cmdDel = New System.Windows.Forms.Button()
        Me.cmdAdd = New System.Windows.Forms.Button()
        Me.lvRecipeList = New AxMSComctlLib.AxListView()
        Me.lvCfWriteRecipe = New AxMSComctlLib.AxListView()
        Me.lblNode = New System.Windows.Forms.Label()
        Me.lblSendNode = New System.Windows.Forms.Label()
        Me.lblWriteCfRecipe = New System.Windows.Forms.Label()
        Me.lblRecipeList = New System.Windows.Forms.Label()
        CType(Me.lvRecipeList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lvCfWriteRecipe, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdSelectNode
        '
        Me.cmdSelectNode.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSelectNode.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSelectNode.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdSelectNode.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSelectNode.Location = New System.Drawing.Point(224, 24)
        Me.cmdSelectNode.Name = "cmdSelectNode"
        Me.cmdSelectNode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSelectNode.Size = New System.Drawing.Size(19, 17)
        Me.cmdSelectNode.TabIndex = 12
        Me.cmdSelectNode.Text = "..."
        Me.cmdSelectNode.UseVisualStyleBackColor = False
        '
        'cmdRecipeDisp
        '
        Me.cmdRecipeDisp.BackColor = System.Drawing.SystemColors.Control
        Me.cmdRecipeDisp.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdRecipeDisp.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdRecipeDisp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdRecipeDisp.Location = New System.Drawing.Point(256, 208)
        Me.cmdRecipeDisp.Name = "cmdRecipeDisp"
        Me.cmdRecipeDisp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdRecipeDisp.Size = New System.Drawing.Size(105, 25)
        Me.cmdRecipeDisp.TabIndex = 9
        Me.cmdRecipeDisp.Text = "レシピ詳細"
        Me.cmdRecipeDisp.UseVisualStyleBackColor = False
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(592, 312)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(105, 25)
        Me.cmdCancel.TabIndex = 8
        Me.cmdCancel.Text = "キャンセル"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(480, 312)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(105, 25)
        Me.cmdOK.TabIndex = 7
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = False
        '
        'cmdChgCSVFileNumber
        '
        Me.cmdChgCSVFileNumber.BackColor = System.Drawing.SystemColors.Control
        Me.cmdChgCSVFileNumber.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdChgCSVFileNumber.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdChgCSVFileNumber.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdChgCSVFileNumber.Location = New System.Drawing.Point(536, 272)
        Me.cmdChgCSVFileNumber.Name = "cmdChgCSVFileNumber"
        Me.cmdChgCSVFileNumber.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdChgCSVFileNumber.Size = New System.Drawing.Size(161, 25)
        Me.cmdChgCSVFileNumber.TabIndex = 6
        Me.cmdChgCSVFileNumber.Text = "CSVファイル番号変更"
        Me.cmdChgCSVFileNumber.UseVisualStyleBackColor = False
        '
        'cmdDel
        '
        Me.cmdDel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdDel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdDel.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdDel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdDel.Location = New System.Drawing.Point(256, 128)
        Me.cmdDel.Name = "cmdDel"
        Me.cmdDel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdDel.Size = New System.Drawing.Size(105, 25)
        Me.cmdDel.TabIndex = 3
        Me.cmdDel.Text = "<<削除"
        Me.cmdDel.UseVisualStyleBackColor = False
        '
        'cmdAdd
        '
        Me.cmdAdd.BackColor = System.Drawing.SystemColors.Control
        Me.cmdAdd.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAdd.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdAdd.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAdd.Location = New System.Drawing.Point(256, 88)
        Me.cmdAdd.Name = "cmdAdd"
        Me.cmdAdd.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAdd.Size = New System.Drawing.Size(105, 25)
        Me.cmdAdd.TabIndex = 2
        Me.cmdAdd.Text = "追加>>"
        Me.cmdAdd.UseVisualStyleBackColor = False
        '
        'lvRecipeList
        '
        Me.lvRecipeList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {New System.Windows.Forms.ColumnHeader() With {.Width = 140}, New System.Windows.Forms.ColumnHeader() With {.Width = 80}})
        Me.lvRecipeList.FullRowSelect = True
        Me.lvRecipeList.HideSelection = False
        Me.lvRecipeList.MultiSelect = False
        Me.lvRecipeList.View = System.Windows.Forms.View.Details
        Me.lvRecipeList.Location = New System.Drawing.Point(16, 64)
        Me.lvRecipeList.Name = "lvRecipeList"
        Me.lvRecipeList.OcxState = CType(resources.GetObject("lvRecipeList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.lvRecipeList.Size = New System.Drawing.Size(227, 198)
        Me.lvRecipeList.TabIndex = 0
        '
        'lvCfWriteRecipe
        '
        Me.lvCfWriteRecipe.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {New System.Windows.Forms.ColumnHeader() With {.Width = 130}, New System.Windows.Forms.ColumnHeader() With {.Width = 90}, New System.Windows.Forms.ColumnHeader() With {.Width = 95}})
        Me.lvCfWriteRecipe.FullRowSelect = True
        Me.lvCfWriteRecipe.HideSelection = False
        Me.lvCfWriteRecipe.MultiSelect = False
        Me.lvCfWriteRecipe.View = System.Windows.Forms.View.Details
        Me.lvCfWriteRecipe.Location = New System.Drawing.Point(376, 64)
        Me.lvCfWriteRecipe.Name = "lvCfWriteRecipe"
        Me.lvCfWriteRecipe.OcxState = CType(resources.GetObject("lvCfWriteRecipe.OcxState"), System.Windows.Forms.AxHost.State)
        Me.lvCfWriteRecipe.Size = New System.Drawing.Size(321, 198)
        Me.lvCfWriteRecipe.TabIndex = 1
        '
        'lblNode
        '
        Me.lblNode.BackColor = System.Drawing.SystemColors.Control
        Me.lblNode.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblNode.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblNode.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblNode.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblNode.Location = New System.Drawing.Point(16, 24)
        Me.lblNode.Name = "lblNode"
        Me.lblNode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblNode.Size = New System.Drawing.Size(208, 17)
        Me.lblNode.TabIndex = 11
        '
        'lblSendNode
        '
        Me.lblSendNode.BackColor = System.Drawing.SystemColors.Control
        Me.lblSendNode.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSendNode.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSendNode.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSendNode.Location = New System.Drawing.Point(16, 8)
        Me.lblSendNode.Name = "lblSendNode"
        Me.lblSendNode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblSendNode.Size = New System.Drawing.Size(225, 17)
        Me.lblSendNode.TabIndex = 10
        Me.lblSendNode.Text = "書き込み先の参加局"
        '
        'lblWriteCfRecipe
        '
        Me.lblWriteCfRecipe.BackColor = System.Drawing.SystemColors.Control
        Me.lblWriteCfRecipe.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblWriteCfRecipe.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblWriteCfRecipe.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblWriteCfRecipe.Location = New System.Drawing.Point(376, 48)
        Me.lblWriteCfRecipe.Name = "lblWriteCfRecipe"
        Me.lblWriteCfRecipe.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblWriteCfRecipe.Size = New System.Drawing.Size(265, 17)
        Me.lblWriteCfRecipe.TabIndex = 5
        Me.lblWriteCfRecipe.Text = "CFカードに書き込むレシピ"
        '
        'lblRecipeList
        '
        Me.lblRecipeList.BackColor = System.Drawing.SystemColors.Control
        Me.lblRecipeList.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblRecipeList.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblRecipeList.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblRecipeList.Location = New System.Drawing.Point(16, 48)
        Me.lblRecipeList.Name = "lblRecipeList"
        Me.lblRecipeList.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblRecipeList.Size = New System.Drawing.Size(225, 17)
        Me.lblRecipeList.TabIndex = 4
        Me.lblRecipeList.Text = "レシピ一覧"
        '
        'frmCfRecipeSetting
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 12)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(712, 349)
        Me.Controls.Add(Me.cmdSelectNode)
        Me.Controls.Add(Me.cmdRecipeDisp)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdChgCSVFileNumber)
        Me.Controls.Add(Me.cmdDel)
        Me.Controls.Add(Me.cmdAdd)
        Me.Controls.Add(Me.lvRecipeList)
        Me.Controls.Add(Me.lvCfWriteRecipe)
        Me.Controls.Add(Me.lblNode)
        Me.Controls.Add(Me.lblSendNode)
        Me.Controls.Add(Me.lblWriteCfRecipe)
        Me.Controls.Add(Me.lblRecipeList)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCfRecipeSetting"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "CFカード書き込み設定"
        CType(Me.lvRecipeList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lvCfWriteRecipe, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
#End Region 
End Class
