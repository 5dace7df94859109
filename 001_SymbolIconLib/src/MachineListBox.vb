' Shows the machines that belong to one node in a list box, and reports the chosen node and
' machine to its host through the OnlstMachineClick event. Setting NodeName reloads the list. That
' happens either directly or when a linked NodeListBox assigned to NodeControl raises its click
' event. Selecting an item raises OnlstMachineClick, including the automatic selection of the
' first item after a reload, while an empty reload raises it directly with no machine. Errors
' numbered vbObjectError reach the host as OnError using the error fields shared in modError,
' other errors are only logged, and the two resize handlers keep list, container and control
' aligned.
Option Strict Off
Option Explicit On

Imports SymbolIconLib.NodeListBox
Imports System.ComponentModel
Imports Microsoft.VisualBasic.Compatibility.VB6

<ComClass("04AA1B5B-3ED8-4D33-B1EE-960AD1F386FE", "7EFC5049-8619-41E8-B624-165CF5A66370", "CA90B6C2-CA74-48C4-BFDF-D700DD3BA4C0")> Partial Public Class MachineListBox
    Inherits System.Windows.Forms.UserControl
    '--------------------------------------------------------------------------------
    ' MachineListBox
    ' 概     要 : Machineリストボックス
    '--------------------------------------------------------------------------------

    Public Const ClassId As String = "04AA1B5B-3ED8-4D33-B1EE-960AD1F386FE"
    Public Const InterfaceId As String = "7EFC5049-8619-41E8-B624-165CF5A66370"
    Public Const EventsId As String = "CA90B6C2-CA74-48C4-BFDF-D700DD3BA4C0"

    ''' <summary>
    ''' Passed to AppError as the object name, so logged lines identify this control.
    ''' </summary>
    Private Const DF_FncName As String = "MachineListBox"

    ''' <summary>
    ''' Declared WithEvents so that assigning NodeControl hooks the node list's click and error
    ''' events handled further down.
    ''' </summary>
    Private WithEvents m_NodeControl As NodeListBox

    Private m_NodeName As String
    Private m_MachineName As String

    Private Const m_def_NodeName As String = ""

    ''' <summary>
    ''' Carries the source, number and message of an error raised through OnError; the constructor
    ''' copies the three arguments into public fields.
    ''' </summary>
    <System.Runtime.InteropServices.ProgId("OnErrorEventArgs_NET.OnErrorEventArgs")> Public NotInheritable Class OnErrorEventArgs
        Inherits System.EventArgs
        Public ErrSource As String
        Public ErrNumber As Integer
        Public ErrMessage As String
        Public Sub New(ByRef ErrSource As String, ByRef ErrNumber As Integer, ByRef ErrMessage As String)

            Me.ErrSource = ErrSource
            Me.ErrNumber = ErrNumber
            Me.ErrMessage = ErrMessage
        End Sub
    End Class
    <System.Runtime.InteropServices.ProgId("OnlstMachineClickEventArgs_NET.OnlstMachineClickEventArgs")> Public NotInheritable Class OnlstMachineClickEventArgs
        Inherits System.EventArgs
        Public sNodeName As String
        Public sMachineName As String

        Public Sub New(ByRef sNodeName As String, ByRef sMachineName As String)
            Me.sNodeName = sNodeName
            Me.sMachineName = sMachineName
        End Sub
    End Class

    Public Event OnlstMachineClick(ByVal Sender As Object, ByVal e As OnlstMachineClickEventArgs)
    Public Shadows Event OnError(ByVal Sender As Object, ByVal e As OnErrorEventArgs)
    '==============================================================================

    Public Property NodeName() As String
        Get
            NodeName = m_NodeName
        End Get
        Set(ByVal vNewValue As String)
            ' The new name is stored before loading, so it is kept even if loading its machines
            ' fails below.
            m_NodeName = vNewValue
On Error GoTo errCatch

            ' Clearing the list and the machine name first means a failed load leaves an empty
            ' list and no selected machine.
            lstMachine.Items.Clear()
            Me.m_MachineName = vbNullString

            Dim sNodeInfo As clsNodeInformation
            sNodeInfo = GetNodeInfo(m_NodeName)
            Dim sMachineInfo() As clsMachineInformation
            sMachineInfo = GetMachineInfos(sNodeInfo)

            Dim i As Integer
            ' The machine array is walked from index 1 upward, so element 0 is never added; an
            ' array whose upper bound is 0 yields an empty list.
            For i = 1 To UBound(sMachineInfo)
                lstMachine.Items.Add(sMachineInfo(i).Name)
            Next
            sNodeInfo = Nothing

            If lstMachine.Items.Count > 0 Then
                ' Setting index 0 fires lstMachine_SelectedIndexChanged, which stores the first
                ' machine name and raises OnlstMachineClick, so no event is raised here directly.
                lstMachine.SelectedIndex = 0
            Else
                '抜けるときは未選択なので通知
                RaiseEvent OnlstMachineClick(Me, New OnlstMachineClickEventArgs(Me.m_NodeName, MachineName))
            End If

            Exit Property
errCatch:
            ' Only an error number exactly equal to vbObjectError is reported to the host, using
            ' the m_ErrSource, m_ErrNumber and m_ErrMessage values last stored in modError; any
            ' other number is only written to the debug log through AppError.
            If (Err.Number <> vbObjectError) Then
                Call AppError(DF_FncName, "NodeName", Err.Number, Err.Description, Err.Source)
            Else
                RaiseEvent OnError(Me, New OnErrorEventArgs(m_ErrSource, m_ErrNumber, m_ErrMessage))
            End If
        End Set
    End Property

    Public Property MachineName() As String
        Get
            MachineName = m_MachineName
        End Get
        Set(ByVal vNewValue As String)
On Error GoTo errCatch
            m_MachineName = vNewValue
            ' Assigning Text can change the list's selection, and a change of selection raises
            ' OnlstMachineClick through the selection handler.
            lstMachine.Text = m_MachineName
            Exit Property
errCatch:
            ' On failure the error is discarded and the stored name is taken back from whatever
            ' the list now shows.
            Err.Clear()
            m_MachineName = lstMachine.Text
        End Set
    End Property

    Public ReadOnly Property ControlObject() As MachineListBox
        Get
            ControlObject = Me
        End Get
    End Property

    'For ActiveX method
    Public Property NodeControl() As NodeListBox
        Get
            NodeControl = m_NodeControl
        End Get
        Set(ByVal vNewValue As NodeListBox)
            m_NodeControl = vNewValue
        End Set
    End Property

    Private Sub lstMachine_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstMachine.SelectedIndexChanged

        ' A negative index occurs when the list has been cleared or nothing is selected; no event
        ' is raised then.
        If lstMachine.SelectedIndex < 0 Then Exit Sub

        m_MachineName = GetItemString(lstMachine, lstMachine.SelectedIndex)

        RaiseEvent OnlstMachineClick(Me, New OnlstMachineClickEventArgs(Me.m_NodeName, MachineName))
    End Sub

    Private Sub m_NodeControl_OnError(ByVal Sender As Object, ByVal e As NodeListBox.OnErrorEventArgs) Handles m_NodeControl.OnError
        Dim ErrSource As String = e.ErrSource
        Dim ErrNumber As Integer = e.ErrNumber
        Dim ErrMessage As String = e.ErrMessage

        ' Any error reported by the linked node list empties this machine list.
        lstMachine.Items.Clear()
    End Sub

    Private Sub m_NodeControl_OnlstNodeClicked(ByVal Sender As Object, ByVal e As EventArgs) Handles m_NodeControl.OnlstNodeClicked

        ' Reloads the machine list for the node just clicked in the linked node list, by going
        ' through the NodeName setter.
        Me.NodeName = m_NodeControl.NodeName

    End Sub

    Private Sub picContainer_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles picContainer.Resize
On Error GoTo errCatch

        ' Height is given as 0 but is not in BoundsSpecified, so only position and width change
        ' and the list keeps its own height.
        lstMachine.SetBounds(0, 0, picContainer.ClientRectangle.Width, 0, BoundsSpecified.X Or BoundsSpecified.Y Or BoundsSpecified.Width)

        Exit Sub
errCatch:
        If Err.Number <> 0 Then
            Call AppError(DF_FncName, "picContainer_Resize", Err.Number, Err.Description, Err.Source)
        End If
    End Sub

    Private Sub MachineListBox_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
On Error GoTo errCatch

        ' Stretches the container to the control's width, then sets both the container and the
        ' control to the list's height, so the control's height always follows the list.
        picContainer.SetBounds(0, 0, ClientRectangle.Width, 0, BoundsSpecified.X Or BoundsSpecified.Y Or BoundsSpecified.Width)
        picContainer.Height = lstMachine.Height

        Me.Height = lstMachine.Height

        Exit Sub
errCatch:
        If Err.Number <> 0 Then
            Call AppError(DF_FncName, "UserControl_Resize", Err.Number, Err.Description, Err.Source)
        End If
    End Sub

    Private Sub UserControl_InitProperties()

        m_NodeName = m_def_NodeName
    End Sub

    Private Sub UserControl_ReadProperties(ByRef PropBag As Object)

        ' PropBag is late bound here; a missing NodeName entry falls back to the empty default.
        m_NodeName = PropBag.ReadProperty("NodeName", m_def_NodeName)

    End Sub

    Private Sub UserControl_WriteProperties(ByRef PropBag As Object)

        ' Stores NodeName under the same key and default that ReadProperties uses.
        Call PropBag.WriteProperty("NodeName", m_NodeName, m_def_NodeName)

    End Sub

End Class
