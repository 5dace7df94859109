' Wraps a spin control, udIndex, placed inside picContainer, and exposes its Max, Min and value as
' Integer properties that reject or clamp negative input. Every property and the resize handler
' trap runtime errors with On Error and pass the class name, member name and Err details to
' AppError. After such an error a getter returns its type's default, 0 or False. Changes in
' udIndex reach callers through this control's own ValueChanged event, and each resize re-centres
' picContainer in the client area.
<System.Runtime.InteropServices.ProgId("IndexBox_NET.IndexBox")> _
Partial Public Class IndexBox
    ''' <summary>
    ''' Label passed as the first argument to every AppError call in this class.
    ''' </summary>
    Private Const DF_FncName As String = "IndexBox"
    Public Event ValueChanged(ByVal Sender As Object, ByVal e As System.EventArgs)
    Private Text_Default_Color As System.Drawing.Color = System.Drawing.SystemColors.Window
    Private Text_Disable_Color As System.Drawing.Color = System.Drawing.SystemColors.GrayText
    Public Property Max() As Integer
        Get
            On Error GoTo ErrorHandler
            Max = udIndex.Max
            GoTo Exit_Property
ErrorHandler:
            AppError(DF_FncName, "Max", Err.Number, Err.Description, Err.Source)
Exit_Property:
        End Get
        Set(ByVal Value As Integer)
            On Error GoTo ErrorHandler
            ' Negative maxima are clamped, so Max = -5 sets udIndex.Max to 0. Min below follows
            ' the same rule.
            If Value < 0 Then
                udIndex.Max = 0
            Else
                udIndex.Max = Value
            End If
            GoTo Exit_Property
ErrorHandler:
            AppError(DF_FncName, "Max", Err.Number, Err.Description, Err.Source)
Exit_Property:
        End Set
    End Property

    Public Property Min() As Integer
        Get
            On Error GoTo ErrorHandler
            Min = udIndex.Min
            GoTo Exit_Property
ErrorHandler:
            AppError(DF_FncName, "Min", Err.Number, Err.Description, Err.Source)
Exit_Property:
        End Get
        Set(ByVal Value As Integer)
            On Error GoTo ErrorHandler
            If Value < 0 Then
                udIndex.Min = 0
            Else
                udIndex.Min = Value
            End If
            GoTo Exit_Property
ErrorHandler:
            AppError(DF_FncName, "Min", Err.Number, Err.Description, Err.Source)
Exit_Property:
        End Set
    End Property

    Public Property value() As Integer
        Get
            On Error GoTo ErrorHandler
            value = udIndex.value
            GoTo Exit_Property
ErrorHandler:
            AppError(DF_FncName, "value", Err.Number, Err.Description, Err.Source)
Exit_Property:
        End Get
        Set(ByVal Value As Integer)
            On Error GoTo ErrorHandler
            ' Unlike Max and Min, a negative value is ignored rather than clamped: the setter
            ' leaves udIndex.value unchanged and reports nothing.
            If Value < 0 Then
                Exit Property
            Else
                udIndex.value = Value
            End If
            GoTo Exit_Property
ErrorHandler:
            AppError(DF_FncName, "value", Err.Number, Err.Description, Err.Source)
Exit_Property:
        End Set
    End Property

    Public Overloads Property Enabled() As Boolean
        Get
            On Error GoTo ErrorHandler
            Enabled = MyBase.Enabled
            GoTo Exit_Property
ErrorHandler:
            AppError(DF_FncName, "Enabled", Err.Number, Err.Description, Err.Source)
Exit_Property:
        End Get
        Set(ByVal Value As Boolean)
            On Error GoTo ErrorHandler
            Dim C As Control
            ' VB names are case-insensitive, so value here is the Set parameter, not this class's
            ' value property.
            MyBase.Enabled = value

            ' Me.Controls holds only picContainer; the spin box inside it is set as well.
            For Each C In Me.Controls
                C.Enabled = value
            Next
            udIndex.Enabled = value
            GoTo Exit_Property
ErrorHandler:
            AppError(DF_FncName, "Enabled", Err.Number, Err.Description, Err.Source)
Exit_Property:
        End Set
    End Property

    Private Sub udIndex_ValueChanged(ByVal Sender As Object, ByVal e As System.EventArgs) Handles udIndex.ValueChanged
        ' The sender becomes this IndexBox rather than udIndex, and the EventArgs is Nothing, so
        ' handlers must not read e.
        RaiseEvent ValueChanged(Me, Nothing)
    End Sub

    Private Sub IndexBox_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
        On Error GoTo ErrorHandler
        Dim Left_val As Single
        Dim Top_val As Single
        ' Centres horizontally: a client width of 100 and a container width of 60 give (100 - 60)
        ' / 2 = 20. A container wider than the client yields a negative offset.
        Left_val = (Me.ClientRectangle.Width - picContainer.Width) / 2
        Top_val = (Me.ClientRectangle.Height - picContainer.Height) / 2
        ' The Single offsets are implicitly converted to Integer, so 20.5 becomes 20 under VB's
        ' round-half-to-even rule. Only X and Y are applied, leaving the container's size
        ' unchanged.
        picContainer.SetBounds(Left_val, Top_val, 0, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y)
        picContainer.Left = Left_val
        picContainer.Top = Top_val
        GoTo Exit_Sub
ErrorHandler:
        AppError(DF_FncName, "UserControl_Resize", Err.Number, Err.Description, Err.Source)
Exit_Sub:
    End Sub
End Class
