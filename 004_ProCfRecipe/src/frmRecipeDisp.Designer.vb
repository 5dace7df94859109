Partial Class frmRecipeDisp
#Region "Windows フォーム デザイナで必要です。"
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents gdRecipeDisp As AxMSFlexGridLib.AxMSFlexGrid
    Public WithEvents lblDataCountValue As System.Windows.Forms.Label
    Public WithEvents lblDataCount As System.Windows.Forms.Label
    Public WithEvents lblConditionalValue As System.Windows.Forms.Label
    Public WithEvents lblCondition As System.Windows.Forms.Label
    Public ToolTip1 As System.Windows.Forms.ToolTip
    'Visual Basic フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    '注意: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRecipeDisp))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdOK = New System.Windows.Forms.Button
        Me.gdRecipeDisp = New AxMSFlexGridLib.AxMSFlexGrid
        Me.lblDataCountValue = New System.Windows.Forms.Label
        Me.lblDataCount = New System.Windows.Forms.Label
        Me.lblConditionalValue = New System.Windows.Forms.Label
        Me.lblCondition = New System.Windows.Forms.Label
        CType(Me.gdRecipeDisp, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(360, 256)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(65, 25)
        Me.cmdOK.TabIndex = 5
        Me.cmdOK.Text = "閉じる"
        Me.cmdOK.UseVisualStyleBackColor = False
        '
        'gdRecipeDisp
        '
        Me.gdRecipeDisp.Cols = 3
        Me.gdRecipeDisp.Rows = 2
        Me.gdRecipeDisp.Location = New System.Drawing.Point(16, 32)
        Me.gdRecipeDisp.Name = "gdRecipeDisp"
        Me.gdRecipeDisp.OcxState = CType(resources.GetObject("gdRecipeDisp.OcxState"), System.Windows.Forms.AxHost.State)
        Me.gdRecipeDisp.Size = New System.Drawing.Size(408, 209)
        Me.gdRecipeDisp.TabIndex = 0
        '
        'lblDataCountValue
        '
        Me.lblDataCountValue.BackColor = System.Drawing.SystemColors.Control
        Me.lblDataCountValue.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblDataCountValue.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDataCountValue.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDataCountValue.Location = New System.Drawing.Point(332, 8)
        Me.lblDataCountValue.Name = "lblDataCountValue"
        Me.lblDataCountValue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDataCountValue.Size = New System.Drawing.Size(92, 16)
        Me.lblDataCountValue.TabIndex = 4
        Me.lblDataCountValue.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblDataCount
        '
        Me.lblDataCount.BackColor = System.Drawing.SystemColors.Control
        Me.lblDataCount.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDataCount.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDataCount.Location = New System.Drawing.Point(256, 8)
        Me.lblDataCount.Name = "lblDataCount"
        Me.lblDataCount.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDataCount.Size = New System.Drawing.Size(73, 17)
        Me.lblDataCount.TabIndex = 3
        Me.lblDataCount.Text = "データ数"
        '
        'lblConditionalValue
        '
        Me.lblConditionalValue.BackColor = System.Drawing.SystemColors.Control
        Me.lblConditionalValue.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblConditionalValue.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblConditionalValue.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblConditionalValue.Location = New System.Drawing.Point(100, 8)
        Me.lblConditionalValue.Name = "lblConditionalValue"
        Me.lblConditionalValue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblConditionalValue.Size = New System.Drawing.Size(119, 16)
        Me.lblConditionalValue.TabIndex = 2
        '
        'lblCondition
        '
        Me.lblCondition.AutoSize = True
        Me.lblCondition.BackColor = System.Drawing.SystemColors.Control
        Me.lblCondition.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCondition.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCondition.Location = New System.Drawing.Point(16, 8)
        Me.lblCondition.Name = "lblCondition"
        Me.lblCondition.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCondition.Size = New System.Drawing.Size(41, 12)
        Me.lblCondition.TabIndex = 1
        Me.lblCondition.Text = "条件名"
        '
        'frmRecipeDisp
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(441, 290)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.gdRecipeDisp)
        Me.Controls.Add(Me.lblDataCountValue)
        Me.Controls.Add(Me.lblDataCount)
        Me.Controls.Add(Me.lblConditionalValue)
        Me.Controls.Add(Me.lblCondition)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmRecipeDisp"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "レシピ詳細"
        CType(Me.gdRecipeDisp, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region
End Class
