Imports System.Runtime.InteropServices


Namespace com.renritor.util.ce
	Public Class Clipboard
		Private Sub New()
		End Sub
		''' <summary>
		''' Standard clipboard format numbers. This class only ever uses CF_UNICODETEXT.
		''' </summary>
		Public Shared ReadOnly CF_BITMAP As Integer = 2 'Win32, Win16, Win CE 2.11, Win CE 3.0
		Public Shared ReadOnly CF_DIB As Integer = 8 ' Win32, Win16, Win CE 3.0
		Public Shared ReadOnly CF_DIF As Integer = 5 ' Win32, Win16
		Public Shared ReadOnly CF_PALETTE As Integer = 9 'Win32, Win16, Win CE 2.11, Win CE 3.0
		Public Shared ReadOnly CF_PENDATA As Integer = 10 'Win32, Win16
		Public Shared ReadOnly CF_RIFF As Integer = 11 'Win32, Win16
		Public Shared ReadOnly CF_SYLK As Integer = 4 'Win32, Win16
		Public Shared ReadOnly CF_TEXT As Integer = 1 'Win32, Win16, Win CE 2.11, Win CE.net
		Public Shared ReadOnly CF_WAVE As Integer = 12 'Win32, Win16
		Public Shared ReadOnly CF_TIFF As Integer = 6 'Win32, Win16
		Public Shared ReadOnly CF_UNICODETEXT As Integer = 13 'Win32, Win16

		''' <summary>
		''' Places text to the global clipboard. 
		''' </summary>
		''' <param name="text">a stirng variable</param>
		''' <returns>true if successfully done, otherwise false </returns>
		Public Shared Function SetClipboardText(ByVal text As String) As Boolean
			' Stays False unless opening, emptying, setting data and closing all succeed.
			Dim result As Boolean = False
			Dim clipMem As IntPtr = IntPtr.Zero

			Dim retVal As IntPtr
			' open clipboard by change owner to present
			If Not CeCoreImport.OpenClipboard(IntPtr.Zero).Equals(IntPtr.Zero) Then
				' remove last content in it
				If CeCoreImport.EmptyClipboard() Then
					' reserve buffer memory for input text
					clipMem = CeCoreImport.LocalAllocCE(MemoryAllocFlags.MemoryAllocFlags_LPtr, (text.Length + 1) * Marshal.SystemDefaultCharSize)

					' copy this string object to clipboard
					clipMem = CEUtil.StringToPointer(text)
					' set the returned intPtr to clipboard
					If Not CeCoreImport.SetClipboardData(CF_UNICODETEXT, clipMem).Equals(IntPtr.Zero) Then

						' close clipboard
						retVal = CeCoreImport.CloseClipboard()
						If Not retVal.Equals(IntPtr.Zero) Then
							result = True
						End If
					Else
						' The clipboard did not take the text, so its memory is still ours to free.
						Marshal.FreeHGlobal(clipMem)
						CeCoreImport.CloseClipboard()
					End If
				Else
					CeCoreImport.CloseClipboard()
				End If
			End If

			Return result
		End Function

		''' <summary>
		''' Gets the content of clipboard in string format
		''' The text only is returned.
		''' </summary>
		''' <returns>content in clipboard in string format</returns>
		Public Shared Function GetClipboardText() As String
			Dim result As String = Nothing
			' The format is checked first, so the clipboard is not opened when there is no text to
			' read.
			If CeCoreImport.IsClipboardFormatAvailable(CF_UNICODETEXT) Then
				Dim ptr As IntPtr
				' Once opened, the clipboard is closed again even when no data handle comes back.
				If Not CeCoreImport.OpenClipboard(IntPtr.Zero).Equals(IntPtr.Zero) Then
					ptr = CeCoreImport.GetClipboardData(CF_UNICODETEXT)
					If Not ptr.Equals(IntPtr.Zero) Then
						' Reads characters up to the first zero character.
						result = Marshal.PtrToStringUni(ptr)
					End If
					' close it
					CeCoreImport.CloseClipboard()
				End If
			End If
			Return result
		End Function
	End Class
End Namespace
