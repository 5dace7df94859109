' A Windows Forms user control, also exposed to COM, that lists node names and reports which one
' the user picks. Init clears the list, stores the result of GetInformation in NPXInfo, passes it
' to GetNodeInfos, and adds each returned name. It then selects the first entry, which fires the
' selection handler; that handler copies the chosen text into m_NodeName and raises
' OnlstNodeClicked. The resize handlers stretch picContainer and lstNode to the control's width
' and make the control as tall as the list.
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

<ComClass(NodeListBox.ClassId, NodeListBox.InterfaceId, NodeListBox.EventsId)> Public Class NodeListBox
	Inherits System.Windows.Forms.UserControl

#Region "COM GUIDs"
	' These  GUIDs provide the COM identity for this class 
	' and its COM interfaces. If you change them, existing 
	' clients will no longer be able to access the class.
	Public Const ClassId As String = "4C766A8F-A743-4417-91CA-F3DD2E16E453"
	Public Const InterfaceId As String = "C6F99A66-4E8D-4312-9BA4-C73B2468516A"
	Public Const EventsId As String = "EEC8D6EF-592C-4877-A608-5B332AB70955"
#End Region

	'================================================================================
	' Name:	NodeListBox.ctl
	' Location: 	.\RalvaNix\Code
	' Created:	02/93
	'================================================================================

	Public Event OnError(ByVal Sender As Object, ByVal e As OnErrorEventArgs)

	Private Const DF_FncName As String = ("NodeListBox")
	Friend ReadOnly Property hWnd() As Integer
		Get
			' Gives the list box's window handle, not the user control's own, narrowed to a 32-bit
			' integer.
			hWnd = lstNode.Handle.ToInt32
		End Get
	End Property
	''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	' Objective: Return instance of clsNPXInformation class.
	''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	Friend Property NPXInfo() As clsNPXInformation
		Get
			NPXInfo = m_NPXInfo
		End Get
		Set(ByVal value As clsNPXInformation)
			m_NPXInfo = value
		End Set
	End Property
	Public ReadOnly Property ControlObject() As _
  NodeListBox
		Get
			ControlObject = Me
		End Get
	End Property
	Public Property NodeName() As String
		Get
			NodeName = m_NodeName
		End Get
		Set(ByVal value As String)
			' If setting the list text fails, the handler clears the error and copies the list's
			' current text back, so the field matches what is shown.
			On Error GoTo Set_Err
			m_NodeName = value
			lstNode.Text = value
			Exit Property
Set_Err:
			Err.Clear()
			m_NodeName = lstNode.Text
		End Set
	End Property
	Private Sub lstNode_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstNode.SelectedIndexChanged
		On Error GoTo lstNode_Click_Err
		With lstNode
			' Clearing the list or removing the selection gives -1; leaving here keeps m_NodeName
			' as it was.
			If .SelectedIndex < 0 Then Exit Sub
			m_NodeName = VB6.GetItemString(lstNode, .SelectedIndex)
			RaiseEvent OnlstNodeClicked(Me, New System.EventArgs())
			Exit Sub
		End With
lstNode_Click_Err:
		' Error 91 is the runtime's "object variable not set" error; only that case goes to the
		' host through OnError, and every other error goes to AppError.
		If Err.Number <> 91 Then	' Error of SelectionChange event
			AppError(DF_FncName, "lstNode_Click", Err.Number, Err.Description, Err.Source)
		Else
			RaiseEvent OnError(Me, New OnErrorEventArgs(m_ErrSource, m_ErrNumber, m_ErrMessage))
		End If
	End Sub
	Public Event OnlstNodeClicked(ByVal Sender As Object, ByVal e As System.EventArgs)
	
	Private m_NPXInfo As clsNPXInformation
	Private Const m_def_NodeName As String = ""
	Private m_NodeName As String
	
	Public Function Init() As Boolean
		Dim NodeInfo() As clsNodeInformation
		Dim iNode As Integer
		ClrError()
		With lstNode
			.Items.Clear()
		End With
		m_NodeName = ""
		Init = True
		On Error GoTo SubError
		'Get information of PLC sets
		NPXInfo = GetInformation()
		NodeInfo = GetNodeInfos(NPXInfo)
		' Starts at 1, so element 0 of the array is never listed; an upper bound of 0 adds
		' nothing.
		For iNode = 1 To UBound(NodeInfo)
			lstNode.Items.Add(NodeInfo(iNode).Name)
		Next iNode
		' Selecting index 0 raises SelectedIndexChanged, so after a successful Init m_NodeName
		' holds the first name and OnlstNodeClicked has fired once.
		If lstNode.Items.Count > 0 Then lstNode.SelectedIndex = 0
		Exit Function
SubError:
		If Err.Number <> 91 Then
			AppError(DF_FncName, "Init", Err.Number, Err.Description, Err.Source)
		Else
			RaiseEvent OnError(Me, New OnErrorEventArgs(m_ErrSource, m_ErrNumber, m_ErrMessage))
		End If
		' Init stays True unless control reaches this handler.
		Init = False
	End Function
	Private Sub picContainer_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles picContainer.Resize
		On Error GoTo picContainer_Resize_Err
		' Height is left out of BoundsSpecified, so the list keeps its own height and only its
		' position and width follow the container.
		lstNode.SetBounds(0, 0, picContainer.ClientRectangle.Width, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y Or Windows.Forms.BoundsSpecified.Width)
		Exit Sub
picContainer_Resize_Err:
		AppError(DF_FncName, "picContainer_Resize", Err.Number, Err.Description, Err.Source)
	End Sub
	Private Sub UserControl_Hide()
		If Not Me.DesignMode Then
			On Error GoTo UserControl_Hide_Err
			
		End If
Exit Sub
UserControl_Hide_Err:
		AppError(DF_FncName, "UserControl_Hide", Err.Number, Err.Description, Err.Source)
	End Sub
	Private Sub NodeListBox_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
		On Error GoTo UserControl_Resize_Err
		picContainer.SetBounds(0, 0, Me.ClientRectangle.Width, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y Or Windows.Forms.BoundsSpecified.Width)
		' The height always follows the list. For example, if the list is 95 pixels tall, the
		' container and the control both become 95, whatever height was dragged.
		picContainer.Height = lstNode.Height
		Me.Height = lstNode.Height
    
		Exit Sub
UserControl_Resize_Err:
		AppError(DF_FncName, "UserControl_Resize", Err.Number, Err.Description, Err.Source)
	End Sub
	Private Sub UserControl_Show()
		If Not Me.DesignMode Then
			On Error GoTo UserControl_Show_Err
			
		End If
Exit Sub
UserControl_Show_Err:
		AppError(DF_FncName, "UserControl_Show", Err.Number, Err.Description, Err.Source)
	End Sub
	Private Sub UserControl_Terminate()
	
		m_NPXInfo = Nothing
	
	End Sub

	''' <summary>
	''' Event data for OnError, carrying a source, a number and a message in public fields that
	''' handlers can read or overwrite.
	''' </summary>
	<System.Runtime.InteropServices.ProgId("OnErrorEventArgs_NET.OnErrorEventArgs")> Public NotInheritable Class OnErrorEventArgs
		Inherits System.EventArgs
		Public ErrSource As String
		Public ErrNumber As Integer
		Public ErrMessage As String
		''' <summary>
		''' The arguments are ByRef, but their values are copied into the fields, so later changes
		''' to the caller's variables do not reach the event data.
		''' </summary>
		Public Sub New(ByRef ErrSource As String, ByRef ErrNumber As Integer, ByRef ErrMessage As String)
			Me.ErrSource = ErrSource
			Me.ErrNumber = ErrNumber
			Me.ErrMessage = ErrMessage
		End Sub
	End Class
End Class
