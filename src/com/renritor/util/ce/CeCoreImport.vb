Imports System.Runtime.InteropServices
Imports System.Drawing

Namespace com.renritor.util.ce
''' <summary>
''' Receives the results of CreateProcess. The field order hProcess, hThread, ProcessId, ThreadId is
''' the native layout, so keep it.
''' </summary>
Public Class ProcessInfo
	Public hProcess As IntPtr
	Public hThread As IntPtr
	Public ProcessId As Integer
	Public ThreadId As Integer
	Public Sub New()
	End Sub
End Class
''' <summary>
''' Declarations only. The entry points resolve in CoreDll, the Windows CE system library.
''' </summary>
Public Class CeCoreImport
	Public Sub New()
	End Sub
	''' <summary>
	''' Every device context taken from GetDC is to be released with ReleaseDC for the same window
	''' handle.
	''' </summary>
	<DllImport("CoreDll")> _
	Public Shared Function GetDC(ByVal hWnd As IntPtr) As IntPtr
	End Function
	<DllImport("CoreDll")> _
	Public Shared Function ReleaseDC(ByVal hWnd As IntPtr, ByVal hDC As IntPtr) As IntPtr
	End Function


	''' <summary>
	'''Enumerates the fonts in a specified font family which are available on a specified device context.
	''' </summary>
	''' <param name="hDC">Handle to the device context.</param>
	''' <param name="lpszFamily">Pointer to a NULL-terminated string. If lpszFamily is NULL, EnumFontFamilies chooses an arbitrary font family and enumerates the faces in that family.</param>
	''' <param name="lpEnumFontFamProc">Pointer to the application-defined callback function.</param>
	''' <param name="lParam">Application-supplied 32-bit data, which the system passes to the callback function along with the logical-font data.</param>
	''' <returns>The last value returned by the callback function.</returns>
	<DllImport("CoreDll")> _
	Public Shared Function EnumFontFamilies(ByVal hDC As IntPtr, ByVal lpszFamily As String, ByVal lpEnumFontFamProc As IntPtr, ByVal lParam As Integer) As Integer
	End Function
	''' <summary>
	''' The result is a Win32 BOOL, where nonzero means the process started and pi holds its handles
	''' and ids.
	''' </summary>
	<DllImport("CoreDll")> _
	Public Shared Function CreateProcess(ByVal imageName As String, ByVal cmdLine As String, ByVal lpProcessAttributes As IntPtr, ByVal lpThreadAttributes As IntPtr, ByVal boolInheritHandles As Integer, _
	ByVal dwCreationFlags As Integer, ByVal lpEnvironment As IntPtr, ByVal lpszCurrentDir As IntPtr, ByVal si As Byte(), ByVal pi As ProcessInfo) As Integer
	End Function

	<DllImport("CoreDll")> _
	Public Shared Function GetCapture() As IntPtr
	End Function

	''' <summary>
	''' Fills at most nBufPoints entries of point, so the array must be at least that long.
	''' </summary>
	<DllImport("CoreDll")> _
	Public Shared Function GetMouseMovePoints(ByVal point() As Point, ByVal nBufPoints As Integer, ByRef pnPointsRetrieved As Integer) As Boolean
	End Function


	''' <summary>
	''' Three overloads share one entry point, chosen by argument types. ByRef structures go across
	''' as pointers the window can write into.
	''' </summary>
	<DllImport("CoreDll", EntryPoint:="SendMessage")> _
	Public Shared Function SendMessage(ByVal Handle As IntPtr, ByVal msg As Integer, ByVal wParam As Boolean, ByRef rc As Rectangle) As IntPtr
	End Function
	<DllImport("CoreDll", EntryPoint:="SendMessage")> _
	Public Shared Function SendMessage(ByVal Handle As IntPtr, ByVal msg As Integer, ByVal wParam As Integer, ByVal lParam As IntPtr) As IntPtr
	End Function
	<DllImport("CoreDll", EntryPoint:="SendMessage")> _
	Public Shared Function SendMessage(ByVal Handle As IntPtr, ByVal msg As Integer, ByVal wParam As IntPtr, ByRef tthi As TVHITTESTINFO) As IntPtr
	End Function


	''' <summary>
	''' Finds a window by its class name and window name.
	''' </summary>
	''' <param name="className">window class</param>
	''' <returns>if hWnd is zero the call failed</returns>
	<DllImport("CoreDll", EntryPoint:="FindWindow")> _
	Public Shared Function FindWindow(ByVal className As String, ByVal WindowsName As String) As IntPtr
	End Function
	<DllImport("CoreDll", EntryPoint:="ShowWindow")> _
	Public Shared Function ShowWindow(ByVal hwnd As IntPtr, ByVal nCmdShow As Integer) As Boolean
	End Function

	''' <summary>
	''' Displays a specified type of Soft Input Panel (SIP) and adjusts the rectangle of the application window to account for the current SIP 
	''' </summary>
	''' <param name="dwFlag">The state of the SIP specified by the SIPF_ON, SIPF_UNCHANGED, and SIPF_OFF constants.</param>
	''' <returns>0 in success, -1 otherwise. Calling GetLastError on app</returns>
	<DllImport("coredll", EntryPoint:="SipShowIM")> _
	Public Shared Function SipShowIM(ByVal dwFlag As Integer) As Integer
	End Function

	''' <summary>
	''' Scrolls a rectangle of bits horizontally and vertically. 
	''' </summary>
	''' <param name="hdc">Handle to the device context that performs the scrolling. BOOL WINAPI ScrollDC;</param>
	''' <param name="dx">Number of horizontal scroll units.</param>
	''' <param name="dy">Number of vertical scroll units.</param>
	''' <param name="lprcScroll">Pointer to a RECT structure that specifies the portion of the client area to be scrolled.</param>
	''' <param name="lprcClip">Pointer to a RECT structure that specifies the rectangle to be confined to after scrolling. This rectangle is typically equal to or smaller than the rectangle specified by lprcScroll.</param>
	''' <param name="hrgnUpdate">Handle to the region uncovered by the scrolling process. This region is not necessarily a complete rectangle.</param>
	''' <param name="lprcUpdate">Pointer to a RECT structure that receives the boundaries of the rectangle surrounding the hrgnUpdate region. This rectangle indicates the largest rectangular area that requires repainting.</param>
	''' <returns>Returns TRUE if successful or FALSE otherwise.To get extended error information, call GetLastError.</returns>
	<DllImport("coredll", EntryPoint:="ScrollDC")> _
	Public Shared Function ScrollDC(ByVal hdc As IntPtr, ByVal dx As Integer, ByVal dy As Integer, ByRef lprcScroll As Rectangle, ByRef lprcClip As Rectangle, ByVal hrgnUpdate As Integer, ByRef lprcUpdate As Rectangle) As Boolean
	End Function

	''' <summary>
	''' The BOOL result is declared as IntPtr, and callers treat any nonzero value as success.
	''' CloseClipboard is treated the same way.
	''' </summary>
	<DllImport("CoreDll")> _
	Public Shared Function OpenClipboard(ByVal hWndNewOwner As IntPtr) As IntPtr
	End Function

	<DllImport("CoreDll")> _
	Public Shared Function CloseClipboard() As IntPtr
	End Function

	''' <summary>
	''' A nonzero handle means success. After success the system owns hMem, and it is not freed
	''' here.
	''' </summary>
	<DllImport("CoreDll")> _
	Public Shared Function SetClipboardData(ByVal uFormat As Integer, ByVal hMem As IntPtr) As IntPtr
	End Function
	<DllImport("CoreDll")> _
	Public Shared Function EmptyClipboard() As Boolean
	End Function
	<DllImport("CoreDll")> _
	Public Shared Function IsClipboardFormatAvailable(ByVal format As Integer) As Boolean
	End Function
	<DllImport("CoreDll")> _
	Public Shared Function GetClipboardData(ByVal format As Integer) As IntPtr
	End Function
	''' <summary>
	''' Sign up a hotkey
	''' </summary>
	''' <param name="hWnd">handle of the window that will receive WM_HOTKEY messages</param>
	''' <param name="id">Specifies the identifier of the hot key</param>
	''' <param name="Modifiers">Specifies keys that must be pressed in combination with the key specified by the vk parameter in order to generate the WM_HOTKEY message</param>
	''' <param name="key">Specifies the virtual code of the hot key.</param>
	''' <returns>true if success, otherwise false</returns>
	<DllImport("coredll.dll")> _
	Public Shared Function RegisterHotKey(ByVal hWnd As IntPtr, ByVal id As Integer, ByVal Modifiers As KeyModifiers, ByVal key As Integer) As Boolean
	End Function

	<DllImport("coredll.dll")> _
	Public Shared Function UnregisterFunc1(ByVal modifiers As KeyModifiers, ByVal keyID As Integer) As Boolean
	End Function


	''' <summary>
	''' Callers pass MemoryAllocFlags_LPtr (&amp;H40, which includes ZeroInit) and treat IntPtr.Zero
	''' as failure.
	''' </summary>
	<DllImport("CoreDll", EntryPoint:="LocalAlloc")> _
	Public Shared Function LocalAllocCE(ByVal uFlags As Integer, ByVal uBytes As Integer) As IntPtr
	End Function

End Class
End Namespace
