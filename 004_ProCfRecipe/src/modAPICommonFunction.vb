' Collects Win32 shell and window helpers: shell folder ID and SetWindowPos flag constants,
' Declare statements for shell32, user32 and ole32 calls, and the BROWSEINFO layout that
' SHBrowseForFolder reads. CallSHBrowseForFolder opens the system folder picker with an
' all-default BROWSEINFO. It then turns the returned item ID list into a fixed-size path buffer
' through SHGetPathFromIDList. GenerateGUID builds a key from a .NET Guid without using the ole32
' declarations, and the module keeps no state between calls.
Option Strict Off
Option Explicit On
Module modAPICommonFunction

    '参照設定：なし

    Public Const CSIDL_DESKTOP As Short = &H0s
    Public Const CSIDL_PROGRAMS As Short = &H2s
    Public Const CSIDL_CONTROLS As Short = &H3s
    Public Const CSIDL_PRINTERS As Short = &H4s
    Public Const CSIDL_PERSONAL As Short = &H5s
    Public Const CSIDL_FAVORITES As Short = &H6s
    Public Const CSIDL_STARTUP As Short = &H7s
    Public Const CSIDL_RECENT As Short = &H8s
    Public Const CSIDL_SENDTO As Short = &H9s
    Public Const CSIDL_BITBUCKET As Short = &HAs
    Public Const CSIDL_STARTMENU As Short = &HBs
    Public Const CSIDL_DESKTOPDIRECTORY As Short = &H10s
    Public Const CSIDL_DRIVES As Short = &H11s
    Public Const CSIDL_NETWORK As Short = &H12s
    Public Const CSIDL_NETHOO As Short = &H13s
    Public Const CSIDL_FONTS As Short = &H14s
    Public Const CSIDL_TEMPLATES As Short = &H15s

    Public Const BIF_BROWSEFORCOMPUTER As Short = &H1
    'SetWindowPos Flags
    Public Const HWND_TOP As Short = 0
    Public Const HWND_BOTTOM As Short = 1
    Public Const HWND_TOPMOST As Short = -1
    Public Const HWND_NOTOPMOST As Short = -2
    Public Const SWP_NOSIZE As Integer = &H1
    Public Const SWP_NOMOVE As Integer = &H2
    Public Const SWP_NOZORDER As Integer = &H4
    Public Const SWP_NOREDRAW As Integer = &H8
    Public Const SWP_NOACTIVATE As Integer = &H10
    Public Const SWP_FRAMECHANGED As Integer = &H20
    Public Const SWP_SHOWWINDOW As Integer = &H40
    Public Const SWP_HIDEWINDOW As Integer = &H80
    Public Const SWP_NOCOPYBITS As Integer = &H100
    Public Const SWP_NOOWNERZORDER As Integer = &H200
    ''' <summary>
    ''' DRAWFRAME and NOREPOSITION reuse the values of FRAMECHANGED and NOOWNERZORDER, so either
    ''' name sets the same flag bit.
    ''' </summary>
    Public Const SWP_DRAWFRAME As Integer = &H20
    Public Const SWP_NOREPOSITION As Integer = &H200


    ''' <summary>
    ''' The A aliases call the ANSI entry points, so path and title strings are marshaled as
    ''' single-byte text.
    ''' </summary>
    Public Declare Function SHBrowseForFolder Lib "shell32.dll" Alias "SHBrowseForFolderA" (ByRef lpBROWSEINFO As BROWSEINFO) As Integer
    Public Declare Function SHGetPathFromIDList Lib "shell32.dll" Alias "SHGetPathFromIDListA" (ByVal pidl As Integer, ByVal pszPath As String) As Integer
    Public Declare Function SetWindowPos Lib "user32" (ByVal hwnd As Integer, ByVal hWndInsertAfter As Integer, ByVal x As Integer, ByVal y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal wFlags As Integer) As Integer
    Public Declare Function CoCreateGuid Lib "ole32.dll" (ByRef pguid As System.Guid) As Integer
    Public Declare Function StringFromGUID2 Lib "ole32.dll" (ByRef rguid As System.Guid, ByVal lpstrClsId As Integer, ByVal cbMax As Integer) As Integer

    ''' <summary>
    ''' Fields follow the native BROWSEINFO order, which the API reads by position, so reordering or
    ''' retyping them breaks the call.
    ''' </summary>
    Public Structure BROWSEINFO
        Dim hWndOwner As Integer
        Dim pidlRoot As Integer
        Dim pszDisplayName As String
        Dim lpszTitle As String
        Dim ulFlags As Integer
        Dim lpfn As Integer
        Dim lParam As Integer
        Dim iImage As Integer
    End Structure
    '****************************************************************************
    '- 機能概要：ディレクトリ取得関数(ドライバ、ネットワーク・・・)
    '- 機能詳細：
    '- 引数①　：なし
    '   〃② 　　：なし
    '- 備考　　：　
    '****************************************************************************
    Public Function CallSHBrowseForFolder() As String

        Dim BI As BROWSEINFO
        Dim PathList As Integer
        Dim strBuf As String

        ' BI is left at its defaults (no owner, root, title or flags), so the dialog starts at the
        ' desktop. If the user cancels, the returned list is 0, SHGetPathFromIDList fails, and the
        ' buffer stays all Chr(0).
        PathList = SHBrowseForFolder(BI)
        ' 260 characters matches the Windows MAX_PATH limit for the path SHGetPathFromIDList
        ' writes.
        strBuf = New String(Chr(0), 260)
        Call SHGetPathFromIDList(PathList, strBuf)

        ' The result is always 260 characters: the path followed by Chr(0) padding, which callers
        ' must cut at the first null.
        CallSHBrowseForFolder = strBuf

    End Function
    '****************************************************************************
    '- 機能概要：一意なキー作成(GUIDをベースとしている)
    '- 機能詳細：
    '- 引数①　：なし()
    '   〃②   　：なし()
    '- 備考　　：
    '****************************************************************************
    Public Function GenerateGUID(Optional ByRef strRemoveChars As String = "{}-") As String

        ' The default Guid ToString gives 36 lowercase characters with four hyphens and no braces;
        ' they are upper-cased here.
        Dim strGUID As String = System.Guid.NewGuid.ToString().ToUpper()
        ' Every occurrence of each listed character is removed, and Nothing counts as an empty
        ' list. With the default, only hyphens are present, leaving 32 hex digits; passing ""
        ' keeps all 36 characters.
        For Each ch As Char In If(strRemoveChars, "")
            strGUID = strGUID.Replace(ch.ToString(), "")
        Next
        GenerateGUID = strGUID

    End Function
End Module
