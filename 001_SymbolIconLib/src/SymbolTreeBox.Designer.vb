<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class SymbolTreeBox
    Inherits System.Windows.Forms.UserControl

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    Public ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents cmdCalc As System.Windows.Forms.Button
    Friend WithEvents cmdSymbol As System.Windows.Forms.Button
    Friend WithEvents txtSymbolName As System.Windows.Forms.TextBox
    Friend WithEvents picContainer As System.Windows.Forms.Panel
    'HINWEIS: Die folgende Prozedur ist für den Windows Form-Designer erforderlich
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SymbolTreeBox))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.picContainer = New System.Windows.Forms.Panel()
        Me.cmdCalc = New System.Windows.Forms.Button()
        Me.cmdSymbol = New System.Windows.Forms.Button()
        Me.txtSymbolName = New System.Windows.Forms.TextBox()
        Me.picContainer.SuspendLayout()
        Me.SuspendLayout()
        '
        'picContainer
        '
        Me.picContainer.BackColor = System.Drawing.SystemColors.Control
        Me.picContainer.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.picContainer.Controls.Add(Me.cmdCalc)
        Me.picContainer.Controls.Add(Me.cmdSymbol)
        Me.picContainer.Controls.Add(Me.txtSymbolName)
        Me.picContainer.Cursor = System.Windows.Forms.Cursors.Default
        Me.picContainer.ForeColor = System.Drawing.SystemColors.ControlText
        Me.picContainer.Location = New System.Drawing.Point(2, 2)
        Me.picContainer.Name = "picContainer"
        Me.picContainer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picContainer.Size = New System.Drawing.Size(153, 43)
        Me.picContainer.TabIndex = 1
        '
        'cmdCalc
        '
        Me.cmdCalc.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCalc.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCalc.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCalc.Image = CType(resources.GetObject("cmdCalc.Image"), System.Drawing.Image)
        Me.cmdCalc.Location = New System.Drawing.Point(12, 10)
        Me.cmdCalc.Margin = New System.Windows.Forms.Padding(0)
        Me.cmdCalc.Name = "cmdCalc"
        Me.cmdCalc.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCalc.Size = New System.Drawing.Size(17, 16)
        Me.cmdCalc.TabIndex = 3
        Me.cmdCalc.TabStop = False
        Me.cmdCalc.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdCalc.UseVisualStyleBackColor = False
        '
        'cmdSymbol
        '
        Me.cmdSymbol.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSymbol.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSymbol.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSymbol.Image = CType(resources.GetObject("cmdSymbol.Image"), System.Drawing.Image)
        Me.cmdSymbol.Location = New System.Drawing.Point(124, 10)
        Me.cmdSymbol.Margin = New System.Windows.Forms.Padding(0)
        Me.cmdSymbol.Name = "cmdSymbol"
        Me.cmdSymbol.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSymbol.Size = New System.Drawing.Size(18, 18)
        Me.cmdSymbol.TabIndex = 2
        Me.cmdSymbol.TabStop = False
        Me.cmdSymbol.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdSymbol.UseVisualStyleBackColor = False
        '
        'txtSymbolName
        '
        Me.txtSymbolName.AcceptsReturn = True
        Me.txtSymbolName.BackColor = System.Drawing.SystemColors.Window
        Me.txtSymbolName.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtSymbolName.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtSymbolName.Font = New System.Drawing.Font("MS UI Gothic", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtSymbolName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtSymbolName.Location = New System.Drawing.Point(30, 13)
        Me.txtSymbolName.MaxLength = 0
        Me.txtSymbolName.Name = "txtSymbolName"
        Me.txtSymbolName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtSymbolName.Size = New System.Drawing.Size(93, 15)
        Me.txtSymbolName.TabIndex = 0
        '
        'SymbolTreeBox
        '
        Me.Controls.Add(Me.picContainer)
        Me.Name = "SymbolTreeBox"
        Me.Size = New System.Drawing.Size(168, 60)
        Me.picContainer.ResumeLayout(False)
        Me.picContainer.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
