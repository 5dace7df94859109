' Stands in for what Mono's Marshal.GetObjectForNativeVariant lacks: a VARIANT holding VT_ARRAY|type
' (a 1-D SAFEARRAY) comes back as Nothing there. This reads such a SAFEARRAY into a .NET array
' (Windows layout: cDims@0, cbElements@4, pvData@16 and cElements@24 on 64-bit, 12 and 16 on
' 32-bit) and defers to Marshal.GetObjectForNativeVariant for every other VARIANT.

Friend Module NativeVariant
    Public Function GetObjectForNativeVariant(ByVal pSrcNativeVariant As IntPtr) As Object
        Dim vt As Integer = Runtime.InteropServices.Marshal.ReadInt16(pSrcNativeVariant)
        If (vt And &H2000) = 0 Then Return Runtime.InteropServices.Marshal.GetObjectForNativeVariant(pSrcNativeVariant)
        Dim psa As IntPtr = Runtime.InteropServices.Marshal.ReadIntPtr(pSrcNativeVariant, 8)
        If psa = IntPtr.Zero Then Return Nothing
        Dim offData As Integer = IIf(IntPtr.Size = 8, 16, 12)
        Dim pData As IntPtr = Runtime.InteropServices.Marshal.ReadIntPtr(psa, offData)
        Dim n As Integer = Runtime.InteropServices.Marshal.ReadInt32(psa, offData + IntPtr.Size)
        Dim i As Integer
        Select Case vt And &HFFF
            Case 2, 11 : Dim a(n - 1) As Short : If n > 0 Then Runtime.InteropServices.Marshal.Copy(pData, a, 0, n)
                Return a
            Case 3 : Dim a(n - 1) As Integer : If n > 0 Then Runtime.InteropServices.Marshal.Copy(pData, a, 0, n)
                Return a
            Case 4 : Dim a(n - 1) As Single : If n > 0 Then Runtime.InteropServices.Marshal.Copy(pData, a, 0, n)
                Return a
            Case 5 : Dim a(n - 1) As Double : If n > 0 Then Runtime.InteropServices.Marshal.Copy(pData, a, 0, n)
                Return a
            Case 17 : Dim a(n - 1) As Byte : If n > 0 Then Runtime.InteropServices.Marshal.Copy(pData, a, 0, n)
                Return a
            Case 8 : Dim a(n - 1) As String
                For i = 0 To n - 1 : a(i) = Runtime.InteropServices.Marshal.PtrToStringBSTR(Runtime.InteropServices.Marshal.ReadIntPtr(pData, i * IntPtr.Size)) : Next
                Return a
        End Select
        Return Runtime.InteropServices.Marshal.GetObjectForNativeVariant(pSrcNativeVariant)
    End Function
End Module
