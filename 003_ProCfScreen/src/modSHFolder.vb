' Shows the Windows folder-browse dialog and returns the chosen path. Callers set the Title, hwnd,
' RootFolder, UserRootFolder and Flags properties, then call Show. Show packs them into a
' BROWSEINFO, runs SHBrowseForFolder and frees the shell item lists it receives. When the dialog
' initializes, BFFCallback preselects the UserRootFolder text that Show passed as callback data.
' Settings live in module fields, so they carry over between calls.
Option Explicit On

Module modSHFolder
    Private Declare Function SHBrowseForFolder Lib "Shell32" (ByRef lpbi As BROWSEINFO) As Integer
    Private Declare Function SHGetPathFromIDList Lib "Shell32" (ByVal pidl As Integer, ByVal pszPath As String) As Integer
    Private Declare Function SHSimpleIDListFromPath Lib "shell32.dll" Alias "#162" (ByVal strPath As String) As Integer
    Private Declare Function SendMessage Lib "user32" Alias "SendMessageA" (ByVal hwnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByRef lParam As Integer) As Integer
    Private Declare Function SendMessageByVal Lib "user32" Alias "SendMessageA" (ByVal hwnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
    Private Declare Function SHGetSpecialFolderLocation Lib "Shell32" (ByVal hwndOwner As Integer, ByVal nFolder As Integer, ByRef ppidl As Integer) As Integer
    Private Declare Sub CoTaskMemFree Lib "ole32" (ByVal pv As Integer)
    Private Const MAX_PATH As Integer = 260
    Private Const WM_USER As Short = &H400S
    Private Const BFFM_INITIALIZED As Short = 1
    ''' <summary>
    ''' WM_USER + 102 = &amp;H400 + 102 = 1126, the ANSI message that selects a folder by path.
    ''' </summary>
    Private Const BFFM_SETSELECTIONA As Integer = (WM_USER + 102)

    ''' <summary>
    ''' CSIDL special-folder identifiers; SHGetSpecialFolderLocation turns the chosen one into the
    ''' dialog's root, and the default 0 is the desktop.
    ''' </summary>
    Public Enum SHBFClassID
        CSIDL_DESKTOP = &H0
        CSIDL_PROGRAMS = &H2
        CSIDL_CONTROLS = &H3
        CSIDL_PRINTERS = &H4
        CSIDL_PERSONAL = &H5
        CSIDL_FAVORITES = &H6
        CSIDL_STARTUP = &H7
        CSIDL_RECENT = &H8
        CSIDL_SENDTO = &H9
        CSIDL_BITBUCKET = &HA
        CSIDL_STARTMENU = &HB
        CSIDL_DESKTOPDIRECTORY = &H10
        CSIDL_DRIVES = &H11
        CSIDL_NETWORK = &H12
        CSIDL_NETHOOD = &H13
        CSIDL_FONTS = &H14
        CSIDL_TEMPLATES = &H15
    End Enum

    ''' <summary>
    ''' BIF option bits for BROWSEINFO.ulFlags; combine them with Or.
    ''' </summary>
    Public Enum SHBFFlags
        BIF_RETURNONLYFSDIRS = &H1
        BIF_DONTGOBELOWDOMAIN = &H2
        BIF_STATUSTEXT = &H4
        BIF_RETURNFSANCESTORS = &H8
        BIF_BROWSEFORCOMPUTER = &H1000
        BIF_BROWSEFORPRINTER = &H2000
        BIF_BROWSEINCLUDEFILES = &H4000
    End Enum

    Private m_Title As String
    Private m_hWnd As Integer
    Private m_RootFolder As Integer
    Private m_UserRootFolder As String
    Private m_Flags As Integer

    Public Delegate Sub BFFCallbackDelegate(ByVal hwnd As Integer, ByVal uMsg As Integer, ByVal lParam As Integer, ByVal lpData As Integer)

    ''' <summary>
    ''' Field order follows the Win32 BROWSEINFO layout; lpfn is marshaled as a function pointer,
    ''' and lParam reaches BFFCallback as lpData.
    ''' </summary>
    Private Structure BROWSEINFO
        Dim hWndOwner As Integer
        Dim pidlRoot As Integer
        Dim pszDisplayName As String
        Dim lpszTitle As String
        Dim ulFlags As Integer
        Dim lpfn As BFFCallbackDelegate
        Dim lParam As String
        Dim iImage As Integer
    End Structure

    Public Property Title() As String
        Get
            Title = m_Title
        End Get
        Set(ByVal Value As String)
            m_Title = Value
        End Set
    End Property

    Public Property hwnd() As Integer
        Get
            hwnd = m_hWnd
        End Get
        Set(ByVal Value As Integer)
            m_hWnd = Value
        End Set
    End Property

    Public Property RootFolder() As SHBFClassID
        Get
            RootFolder = m_RootFolder
        End Get
        Set(ByVal Value As SHBFClassID)
            m_RootFolder = Value
        End Set
    End Property

    Public Property UserRootFolder() As String
        Get
            UserRootFolder = m_UserRootFolder
        End Get
        Set(ByVal Value As String)
            m_UserRootFolder = Value
        End Set
    End Property

    Public Property Flags() As SHBFFlags
        Get
            Flags = m_Flags
        End Get
        Set(ByVal Value As SHBFFlags)
            m_Flags = Value
        End Set
    End Property

    Public Function Show() As String
        On Error GoTo Show_Err
        Dim iNull As Integer
        Dim lpIDList As Integer
        Dim pszPath As String
        Dim udtBI As BROWSEINFO
        Dim pidlRoot As Integer

        pszPath = New String(Chr(0), MAX_PATH)

        ' A zero flag set is replaced with BIF_RETURNONLYFSDIRS and stored back, so later calls
        ' see it in Flags.
        If m_Flags = 0 Then m_Flags = SHBFFlags.BIF_RETURNONLYFSDIRS

        With udtBI
            .hWndOwner = m_hWnd
            ' The root item list returned here is owned by Show and freed right after the dialog
            ' closes.
            SHGetSpecialFolderLocation(m_hWnd, m_RootFolder, pidlRoot)
            .pidlRoot = pidlRoot
            ' The dialog calls this delegate while it is open; udtBI keeps a reference to it until
            ' after the call returns.
            .lpfn = GetPointer(AddressOf BFFCallback)
            ' Null-terminated so the callback can pass it to BFFM_SETSELECTIONA as a C string.
            .lParam = UserRootFolder & Chr(0)
            .pszDisplayName = pszPath
            .lpszTitle = m_Title & Chr(0)
            .ulFlags = m_Flags
        End With

        lpIDList = SHBrowseForFolder(udtBI)
        If pidlRoot <> 0 Then CoTaskMemFree(pidlRoot)

        ' Browsing for computers yields a name rather than a file-system path, so the display-name
        ' text is used instead of SHGetPathFromIDList.
        If (udtBI.ulFlags And SHBFFlags.BIF_BROWSEFORCOMPUTER) Then
            pszPath = Left$(udtBI.pszDisplayName, (InStr(udtBI.pszDisplayName, Chr(0)) - 1))
        ElseIf lpIDList = 0 Then
            ' A zero item list means the dialog was cancelled.
            pszPath = vbNullString
        Else
            iNull = SHGetPathFromIDList(lpIDList, pszPath)

            If iNull = 0 Then
                pszPath = vbNullString
            Else
                ' Keeps the text before the first null in the MAX_PATH buffer.
                pszPath = Left$(pszPath, (InStr(pszPath, Chr(0)) - 1))
            End If
        End If

        ' The selected item list is allocated by the shell for the caller and freed here with
        ' CoTaskMemFree.
        If lpIDList <> 0 Then CoTaskMemFree(lpIDList)

        Show = pszPath
        Exit Function

' Any error jumps here and Show returns Nothing, because no value has been assigned.
Show_Err:
    End Function

    Private Function GetPointer(ByRef lngAddressOf As BFFCallbackDelegate) As BFFCallbackDelegate
        ' Returns the delegate unchanged; the parameter type turns AddressOf BFFCallback into a
        ' BFFCallbackDelegate.
        GetPointer = lngAddressOf
    End Function

    Private Function BFFCallback(ByVal hwnd As Integer, ByVal uMsg As Integer, ByVal lParam As Integer, ByVal lpData As Integer) As Integer
        If uMsg = BFFM_INITIALIZED Then
            ' wParam -1 (true) tells the dialog that lpData points to a path string, here the
            ' null-terminated UserRootFolder text.
            SendMessageByVal(hwnd, BFFM_SETSELECTIONA, -1, lpData)
        End If

    End Function

End Module
