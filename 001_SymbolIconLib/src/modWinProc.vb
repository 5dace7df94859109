' Swaps in managed window procedures for a form and three kinds of controls, so the program can
' react to chosen Win32 messages before passing each message on. Each target has a Begin routine,
' a callback and an End routine. Begin saves the old procedure from GetWindowLong, installs a
' delegate with SetWindowLong and records the target in module fields. The callback forwards
' messages to that saved procedure through CallWindowProc. End checks the handle against the
' recorded target, then restores the saved procedure. Each kind has one field for its saved
' procedure, so only one window of each kind can be subclassed at a time, and Begin and End must
' be called in pairs.
Option Explicit On 
Friend Module modWinProc

    Private Const DF_FncName As String = "modWinProc"

    Private Declare Function GetWindowLong Lib "user32" Alias "GetWindowLongA" (ByVal hWnd As Integer, ByVal nIndex As Integer) As Integer
    Private Declare Function SetWindowLong Lib "user32" Alias "SetWindowLongA" (ByVal hWnd As Integer, ByVal nIndex As Integer, ByVal dwNewLong As Integer) As Integer
    ''' <summary>
    ''' This overload passes a delegate, which the runtime marshals as a function pointer, so a
    ''' managed method can serve as the window procedure.
    ''' </summary>
    Public Declare Function SetWindowLong Lib "user32" Alias "SetWindowLongA" (ByVal hWnd As Integer, ByVal nIndex As Integer, ByVal callback As WndProcCallBackDelegate) As Integer
    Private Declare Function CallWindowProc Lib "user32" Alias "CallWindowProcA" (ByVal lpPrevWndFunc As Integer, ByVal hWnd As Integer, ByVal Msg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer

    ''' <summary>
    ''' -4 is the GetWindowLong and SetWindowLong index for the window procedure address.
    ''' </summary>
    Private Const GWL_WNDPROC As Short = -4
    Private Const WM_ACTIVATE = &H6
    Private Const WM_KEYUP = &H101
    Private Const WM_KEYDOWN = &H100
    Private Const WM_KILLFOCUS = &H8
    Private Const WM_SETFOCUS = &H7
    Private Const WM_DESTROY = &H2
    Private Const WM_SHOWWINDOW = &H18
    Private Const WM_LBUTTONDOWN As Integer = &H201

    Private m_oForm As Form
    Private m_hWnd As Integer
    ''' <summary>
    ''' Saved window procedures, one per kind of target. Callbacks forward to these, and End
    ''' routines write them back, so they must hold the value read before any swap.
    ''' </summary>
    Private m_lOldWndProc As Integer
    Private m_lOldWndProc_DataTypeTextControl As Integer
    Private m_lOldWndProc_txtSymbolName As Integer
    Private m_lOldWndProc_NodeListBox As Integer

    Private m_SymbolTreeBoxObject As SymbolTreeBox
    Private m_txtSymbolNameObject As TextBox
    Private m_NodeListBox As NodeListBox

    ''メンバー関数のdelegateとシグネイチャー
    Public Delegate Function WndProcCallBackDelegate(ByVal hWnd As Integer, ByVal lMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer

    ''' <summary>
    ''' These delegates live in module fields so they stay reachable while Windows holds their
    ''' function pointers. A delegate created only for the call could be collected while the window
    ''' still calls it.
    ''' </summary>
    Private m_WndProcDelegate As WndProcCallBackDelegate = AddressOf WndProc
    Private m_WndProcDelegate_DataTypeTextControl As WndProcCallBackDelegate = AddressOf WndProc_DataTypeTextControl
    Private m_WndProcDelegate_txtSymbolName As WndProcCallBackDelegate = AddressOf WndProc_txtSymbolName
    Private m_WndProcDelegate_NodeListBox As WndProcCallBackDelegate = AddressOf WndProc_NodeListBox

    Public Sub BeginSubClass(ByRef oForm As Form)
        On Error GoTo ErrorHandler

        ' The old procedure is read before the new one is installed. Reading it afterwards would
        ' save this module's own callback, and forwarding would then loop.
        m_lOldWndProc = GetWindowLong(oForm.Handle.ToInt32, GWL_WNDPROC)
        SetWindowLong(oForm.Handle.ToInt32, GWL_WNDPROC, m_WndProcDelegate)
        m_oForm = oForm

        Exit Sub
ErrorHandler:
        If Err.Number <> 0 Then
            AppError(DF_FncName, "BeginSubClass", Err.Number, Err.Description, Err.Source)
        End If
        Exit Sub
    End Sub
    Public Sub EndSubClass(ByRef oForm As Form)
        On Error GoTo ErrorHandler
        Dim lResult As Integer

        ' The handle is restored only for the form that was subclassed. A call with no active
        ' subclass, or with a different form, does nothing.
        If m_oForm Is Nothing Then Exit Sub
        If Not m_oForm Is oForm Then Exit Sub
        lResult = SetWindowLong(m_oForm.Handle.ToInt32, GWL_WNDPROC, m_lOldWndProc)
        m_oForm = Nothing

        Exit Sub

ErrorHandler:
        If Err.Number <> 0 Then
            AppError(DF_FncName, "EndSubClass", Err.Number, Err.Description, Err.Source)
        End If
        Exit Sub
    End Sub
    ''' <summary>
    ''' The form procedure handles only WM_ACTIVATE. A failed check jumps to the ErrorHandler label,
    ''' and every other message falls through to that label, so in those cases the message goes on
    ''' to the original procedure.
    ''' </summary>
    Public Function WndProc(ByVal hwindow As Integer, ByVal message As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
        On Error GoTo ErrorHandler
        Select Case message
            Case WM_ACTIVATE
                If m_oForm Is Nothing Then
                    GoTo ErrorHandler
                End If

                ' Verify  handles
                If Not (hwindow = m_oForm.Handle.ToInt32) Then
                    GoTo ErrorHandler
                End If

                ' A wParam of 0 means the form is being deactivated, so the form closes once focus
                ' leaves it. A value of 1 or 2 means it is being activated and leaves it open. A
                ' minimized, inactive form sends a nonzero high word, which also leaves it open.
                If (wParam = 0) Then
                    m_oForm.Close()
                End If

                ' An activation message handled here returns 0 and does not reach the original
                ' procedure.
                WndProc = 0

                Exit Function
        End Select
ErrorHandler:
        WndProc = CallWindowProc(m_lOldWndProc, hwindow, message, wParam, lParam)
    End Function


    Public Sub BeginSubClass_DataTypeTextControl(ByRef hWnd As Integer)
        On Error GoTo ErrorHandler
        m_lOldWndProc_DataTypeTextControl = GetWindowLong(hWnd, GWL_WNDPROC)
        SetWindowLong(hWnd, GWL_WNDPROC, m_WndProcDelegate_DataTypeTextControl)
        m_hWnd = hWnd

        Exit Sub
ErrorHandler:
        If Err.Number <> 0 Then
            AppError(DF_FncName, "BeginSubClass_DataTypeTextControl", Err.Number, Err.Description, Err.Source)
        End If
        Exit Sub
    End Sub
    Public Sub EndSubClass_DataTypeTextControl(ByRef hWnd As Integer)
        On Error GoTo ErrorHandler
        ' A handle of 0, or one that differs from the one stored by Begin, leaves the window
        ' procedure unchanged.
        If hWnd = 0 Then Exit Sub

        If Not hWnd = m_hWnd Then Exit Sub


        Dim lResult As Integer
        lResult = SetWindowLong(hWnd, GWL_WNDPROC, m_lOldWndProc_DataTypeTextControl)
        Exit Sub
ErrorHandler:
        If Err.Number <> 0 Then
            AppError(DF_FncName, "EndSubClass_DataTypeTextControl", Err.Number, Err.Description, Err.Source)
        End If
        Exit Sub
    End Sub
    Public Function WndProc_DataTypeTextControl(ByVal hwindow As Integer, ByVal message As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
        On Error GoTo ErrorHandler
        Select Case message
            ' Key down and key up messages return the default 0 without forwarding, so the
            ' original edit procedure never receives them.
            Case WM_KEYDOWN, WM_KEYUP
                Exit Function
        End Select
ErrorHandler:
        WndProc_DataTypeTextControl = CallWindowProc(m_lOldWndProc_DataTypeTextControl, hwindow, message, wParam, lParam)
    End Function


    ''' <summary>
    ''' Both objects are stored before the swap, because the callback uses the tree box as soon as
    ''' it is installed.
    ''' </summary>
    Public Sub BeginSubClass_txtSymbolName(ByRef txtSymbolNameObject As TextBox, ByRef SymbolTreeBoxObject As SymbolTreeBox)
        On Error GoTo ErrorHandler
        m_txtSymbolNameObject = txtSymbolNameObject
        m_SymbolTreeBoxObject = SymbolTreeBoxObject
        m_lOldWndProc_txtSymbolName = GetWindowLong(txtSymbolNameObject.Handle.ToInt32, GWL_WNDPROC)
        SetWindowLong(txtSymbolNameObject.Handle.ToInt32, GWL_WNDPROC, m_WndProcDelegate_txtSymbolName)
        Exit Sub
ErrorHandler:
        If Err.Number <> 0 Then
            AppError(DF_FncName, "BeginSubClass_txtSymbolName", Err.Number, Err.Description, Err.Source)
        End If
        Exit Sub
    End Sub
    Public Sub EndSubClass_txtSymbolName(ByRef TxthWnd As Integer)
        On Error GoTo ErrorHandler
        If TxthWnd = 0 Then Exit Sub

        If m_txtSymbolNameObject Is Nothing Then Exit Sub
        ' The handle is compared while the text box is still referenced. The references are
        ' cleared before the old procedure is restored.
        If Not m_txtSymbolNameObject Is Nothing Then
            If Not TxthWnd = m_txtSymbolNameObject.Handle.ToInt32 Then
                Exit Sub
            End If
        End If
        m_txtSymbolNameObject = Nothing
        m_SymbolTreeBoxObject = Nothing

        Dim lResult As Integer
        lResult = SetWindowLong(TxthWnd, GWL_WNDPROC, m_lOldWndProc_txtSymbolName)
        Exit Sub
ErrorHandler:
        If Err.Number <> 0 Then
            AppError(DF_FncName, "EndSubClass_txtSymbolName", Err.Number, Err.Description, Err.Source)
        End If
        Exit Sub
    End Sub
    Public Function WndProc_txtSymbolName(ByVal hwindow As Integer, ByVal message As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
        On Error GoTo ErrorHandler
        Select Case message
            Case WM_KILLFOCUS
                ' When the text box loses focus, the tree box is told to take the typed name. When
                ' it gains focus, key input is flagged. Either way the message is then forwarded.
                m_SymbolTreeBoxObject.SetTextDevName()
            Case WM_SETFOCUS
                m_SymbolTreeBoxObject.bKeyInput = True
        End Select
ErrorHandler:
        ' The message is forwarded even if the tree box call fails, because the error handler runs
        ' this same line.
        WndProc_txtSymbolName = CallWindowProc(m_lOldWndProc_txtSymbolName, hwindow, message, wParam, lParam)
    End Function


    Public Sub BeginSubClass_NodeListBox(ByRef oNodeListBox As NodeListBox)
        On Error GoTo ErrorHandler
        ' A missing list box, or one without a window handle, leaves nothing subclassed and the
        ' saved procedure unchanged.
        If oNodeListBox Is Nothing Then Exit Sub
        If oNodeListBox.hWnd = 0 Then Exit Sub

        m_lOldWndProc_NodeListBox = GetWindowLong(oNodeListBox.hWnd, GWL_WNDPROC)
        SetWindowLong(oNodeListBox.hWnd, GWL_WNDPROC, m_WndProcDelegate_NodeListBox)
        m_NodeListBox = oNodeListBox

        Exit Sub
ErrorHandler:
        If Err.Number <> 0 Then
            AppError(DF_FncName, "BeginSubClass_NodeListBox", Err.Number, Err.Description, Err.Source)
        End If
        Exit Sub
    End Sub
    Public Function WndProc_NodeListBox(ByVal hwindow As Integer, ByVal message As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
        On Error GoTo ErrorHandler
        Select Case message
            Case WM_LBUTTONDOWN
                If m_NodeListBox Is Nothing Then
                    GoTo ErrorHandler
                End If

                ' Verify  handles
                If Not (hwindow = m_NodeListBox.hWnd) Then
                    GoTo ErrorHandler
                End If

                ' A left click resets the list box through Init before the original procedure
                ' handles the click.
                m_NodeListBox.Init()
        End Select
ErrorHandler:
        WndProc_NodeListBox = CallWindowProc(m_lOldWndProc_NodeListBox, hwindow, message, wParam, lParam)
    End Function
    ''' <summary>
    ''' The list box reference is cleared before the procedure is restored. After that, the
    ''' callback's Nothing check sends any later click straight to the saved procedure.
    ''' </summary>
    Public Sub EndSubClass_NodeListBox(ByRef Control_hWnd As Integer)
        On Error GoTo ErrorHandler
        If Control_hWnd = 0 Then Exit Sub
        If m_NodeListBox Is Nothing Then Exit Sub
        If Not m_NodeListBox Is Nothing Then
            If Not Control_hWnd = m_NodeListBox.hWnd Then Exit Sub
        End If
        m_NodeListBox = Nothing

        Dim lResult As Integer
        lResult = SetWindowLong(Control_hWnd, GWL_WNDPROC, m_lOldWndProc_NodeListBox)
        Exit Sub
ErrorHandler:
        If Err.Number <> 0 Then
            AppError(DF_FncName, "EndSubClass_NodeListBox", Err.Number, Err.Description, Err.Source)
        End If
        Exit Sub
    End Sub
End Module
