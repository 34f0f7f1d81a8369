Imports System.Runtime.InteropServices

Public Class MemUtil
    ' Flags
    Public Shared ReadOnly MemoryAllocFlags_Fixed As Integer = 0
    Public Shared ReadOnly MemoryAllocFlags_ZeroInit As Integer = &H40
    ''' <summary>
    ''' Fixed Or ZeroInit gives &amp;H40.
    ''' </summary>
    Public Shared ReadOnly MemoryAllocFlags_LPtr As Integer = MemoryAllocFlags_Fixed Or MemoryAllocFlags_ZeroInit

    ''' <summary>
    ''' Allocate the memory on the Windows CE local heap.
    ''' </summary>
    ''' <param name="uFlags">Allocation flags</param>
    ''' <param name="uBytes">Number of bytes to allocate.</param>
    ''' <returns>Pointer to allocated memory; IntPtr.Zero indicates failure.</returns>
    <DllImport("CoreDll", EntryPoint:="LocalAlloc")> _
    Public Shared Function LocalAllocCE(ByVal uFlags As Integer, ByVal uBytes As Integer) As IntPtr
    End Function

    Public Shared Function StringToPointer(ByVal val As String) As IntPtr
        If val Is Nothing OrElse val.Length = 0 Then
            Return IntPtr.Zero
        End If

        ' Allocates (Length + 1) * 2 bytes, so "abc" takes 8. Only Length characters are
        ' copied, so the zero-initialised last two bytes end the string. The caller owns the
        ' block. Null or empty input returns IntPtr.Zero, the same as a failed allocation.
        Dim strPointer As IntPtr = LocalAllocCE(MemoryAllocFlags_LPtr, (val.Length + 1) * 2)
        If strPointer.Equals(IntPtr.Zero) Then Return IntPtr.Zero

        ' Now try to marshal a copy of the string to the output pointer 
        Marshal.Copy(val.ToCharArray(), 0, strPointer, val.Length)

        Return strPointer
    End Function
End Class
