Imports System.Runtime.InteropServices

''' <summary>
''' Text-only clipboard access through the CoreDll clipboard functions. All reads and writes use
''' CF_UNICODETEXT.
''' </summary>
Public Class Clipboard

    '  This is the best description of how to use the Compact Framework
    '  Clipboard class with text:  http://msdn.microsoft.com/library/en-us/dncenet/html/difcf.asp
    ' 
    '  But please note that the examples (including those on the MS KB site )
    '  post to the API NativeMethods libraries from within the using class
    '  (depends on visibility).  The native methods should be protected and
    '  their usage exposed public.  Otherwise, at runtime, a call to a
    '  P/Invoke method like this will return a MemberAccessException.
    ' 
    '  This MSDN site also has a nice breakdown of the Cut/Copy methods:
    '  http://msdn.microsoft.com/library/en-us/dncepocket/html/pocket_clipboard.asp
    '
    '  Also, the following links helped:
    '
    '  http://www.codeproject.com/useritems/CF_Clipboard_Interop.asp
    '  http://msdn.microsoft.com/library/en-us/wceclipboard/html/_wcesdk_Copy_and_Paste.asp

#Region "Win32 Native Methods"

    ' Opens the clipboard.
    <DllImport("CoreDll")> _
    Public Shared Function OpenClipboard(ByVal hWndNewOwner As IntPtr) As IntPtr
                                           
    End Function

    ' Closes the clipboard.
    <DllImport("CoreDll")> _
    Public Shared Function CloseClipboard() As IntPtr
                                         
    End Function

    ' Places the data on the clipboard in a specified clipboard format.
    <DllImport("CoreDll")> _
    Public Shared Function SetClipboardData(ByVal uFormat As Integer, _
                                                ByVal hMem As IntPtr) As IntPtr
            
    End Function

    ' Empties the clipboard and frees handles to data.
    <DllImport("CoreDll")> _
    Public Shared Function EmptyClipboard() As Boolean
                           
    End Function

    ' Determines whether the clipboard contains data in the specified format.
    <DllImport("CoreDll")> _
    Public Shared Function IsClipboardFormatAvailable(ByVal format As Integer) As Boolean
    End Function

    ' Retrieves data from the clipboard in a specified format.
    <DllImport("CoreDll")> _
    Public Shared Function GetClipboardData(ByVal format As Integer) As IntPtr
    
    End Function

#End Region

#Region "Win32 Constants - Clipboard Formats"

    ''' <summary>
    ''' Standard Win32 clipboard format numbers. This class uses only CF_UNICODETEXT.
    ''' </summary>
    Public Shared ReadOnly CF_BITMAP As Integer = 2
    Public Shared ReadOnly CF_DIB As Integer = 8
    Public Shared ReadOnly CF_DIF As Integer = 5
    Public Shared ReadOnly CF_PALETTE As Integer = 9
    Public Shared ReadOnly CF_PENDATA As Integer = 10
    Public Shared ReadOnly CF_RIFF As Integer = 11
    Public Shared ReadOnly CF_SYLK As Integer = 4
    Public Shared ReadOnly CF_TEXT As Integer = 1
    Public Shared ReadOnly CF_WAVE As Integer = 12
    Public Shared ReadOnly CF_TIFF As Integer = 6
    Public Shared ReadOnly CF_UNICODETEXT As Integer = 13

#End Region

    ''' <summary>
    ''' Only shared members are meant to be used, so no instances are created.
    ''' </summary>
    Private Sub New()
    End Sub

    '---------------------------------------------------------------
    ' Set the clipboard text to that specified
    ' System.Windows.Forms.Control Cut/Copy/Paste method CTORs do not work
    '  Code based on these references:
    '    http://msdn.microsoft.com/library/en-us/dncepocket/html/pocket_clipboard.asp
    '---------------------------------------------------------------
    Public Shared Function SetClipboardText(ByVal text As String) As Boolean
        ' Stays False unless open, empty, set and close all succeed in that order.
        Dim result As Boolean = False
        Dim handle As IntPtr = IntPtr.Zero

        ' have we gotten access to the clipboard?
        If Not Clipboard.OpenClipboard(IntPtr.Zero).Equals(IntPtr.Zero) Then
            ' yes, we now own the clipboard
            If Clipboard.EmptyClipboard() Then
                ' we successfully emptied the clipboard

                ' Note that as a wide char is 16 bits and a char is 8 bits,
                '  I think it's safer to allocate based on the number of
                '  chars in the string (length) * the defined char width
                '  for the system:
                handle = MemUtil.LocalAllocCE(MemUtil.MemoryAllocFlags_LPtr, (text.Length + 1) * Marshal.SystemDefaultCharSize)
                handle = MemUtil.StringToPointer(text)
                ' place combined string onto clipboard
                If Not Clipboard.SetClipboardData(Clipboard.CF_UNICODETEXT, handle).Equals(IntPtr.Zero) Then
                    ' successfully set the data

                    ' close the clipboard so other apps can use it and 
                    ' we can then access it using Get/PasteClipboardText
                    Dim retVal As IntPtr = Clipboard.CloseClipboard()
                    ' CloseClipboard returns nonzero on success, so True means the text was stored
                    ' and the clipboard was released.
                    If Not retVal.Equals(IntPtr.Zero) Then
                        result = True
                    End If
                Else
                    ' The clipboard did not take the text, so its memory is still ours to free.
                    Marshal.FreeHGlobal(handle)
                    Clipboard.CloseClipboard()
                End If
            Else
                Clipboard.CloseClipboard()
            End If
        End If
        ' False tells the caller the clipboard may not hold the text.
        Return (result)
    End Function

    '---------------------------------------------------------------
    ' Retrieve the text data from the clipboard
    '  .Net Framework does not contain any managed method to do this
    '  Code based on these references:
    '    http://msdn.microsoft.com/library/en-us/dncepocket/html/pocket_clipboard.asp
    '---------------------------------------------------------------
    Public Shared Function GetClipboardText() As String
        ' Stays Nothing when there is no Unicode text, the clipboard cannot be opened, or the data
        ' handle is zero. Callers must test for Nothing, as paste does.
        Dim result As String

        ' does the clipboard contain text?
        If Clipboard.IsClipboardFormatAvailable(Clipboard.CF_UNICODETEXT) Then
            ' have we gotten access to the clipboard?
            If Not Clipboard.OpenClipboard(IntPtr.Zero).Equals(IntPtr.Zero) Then
                ' yes, we now own the clipboard
                ' now get it from the clipboard;
                Dim retVal As New IntPtr
                ' The handle belongs to the clipboard. The text is copied into a managed string
                ' before CloseClipboard, because the handle is not meant to be used after the
                ' clipboard is closed.
                retVal = Clipboard.GetClipboardData(Clipboard.CF_UNICODETEXT)
                ' A zero handle leaves the result as Nothing, but the clipboard is still closed
                ' below.
                If Not retVal.Equals(IntPtr.Zero) Then
                    'CF_UNICODETEXT is null-terminated UNICODE text, OK to marshal
                    result = Marshal.PtrToStringUni(retVal)
                End If
                ' close the clipboard so other apps can use it
                Clipboard.CloseClipboard()
            End If
        End If
        Return (result)
    End Function

End Class
