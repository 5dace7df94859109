' Keeps the last API error in three public fields shared across the library and provides helpers
' around them. NPXError fills the fields for an error number with text from
' EasyLoadErrorMessageEx, ClrError resets them, and ShowErrorMsg displays them. Callers such as
' MachineListBox read the fields after NPXError has run. AppError only formats a one-line
' description and passes it to OutputDebugString, leaving the shared fields untouched.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility.VB6

Module modError
    '==============================================================================
    ' モジュール  : modError
    ' 機能        : エラー処理
    '==============================================================================

    Private Const DF_PROEASY_API As String = "ProServer"

    Public m_ErrNumber As Integer
    Public m_ErrMessage As String
    Public m_ErrSource As String

    Public Sub AppError(ByRef objName As String, ByRef fncName As String, ByRef lErr As Integer, ByRef Msg As String, ByRef Src As String)
        Dim sMsg As String
        sMsg = "ObjectName:" & objName & " FunctionName:" & fncName & " ErrNumber:" & lErr & " Message:" & Msg & " Source:" & Src & vbNewLine

        Call OutputDebugString(sMsg)
    End Sub

    '----------------------------------------------------------------------
    '   NPX APIエラーハンドリング処理
    '----------------------------------------------------------------------
    Public Sub NPXError(ByRef lErr As Integer)
        ' The message text is requested into a 1024-character fixed-length buffer.
        Dim sErrMessage As New FixedLengthString(1024)

        EasyLoadErrorMessageEx(lErr, sErrMessage.Value)

        m_ErrNumber = lErr
        m_ErrMessage = sErrMessage.Value
        m_ErrSource = DF_PROEASY_API

    End Sub

    '----------------------------------------------------------------------
    '   エラークリア
    '----------------------------------------------------------------------
    Public Sub ClrError()
        m_ErrNumber = 0
        m_ErrMessage = vbNullString
        m_ErrSource = vbNullString
    End Sub

    '----------------------------------------------------------------------
    '   デバグ表示
    '----------------------------------------------------------------------
    Public Sub ShowErrorMsg()

        ' Shows the source, a line break, then ":" with the message and the number in brackets,
        ' for example "(5)" for error 5.
        MsgBox(m_ErrSource & vbCrLf & ":" & m_ErrMessage & "(" & CStr(m_ErrNumber) & ")", MsgBoxStyle.OKOnly + MsgBoxStyle.Exclamation)

    End Sub
End Module
