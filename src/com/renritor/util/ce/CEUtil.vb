Imports System.Runtime.InteropServices
Imports System.Reflection
Imports System.IO
Imports System.Drawing


Namespace com.renritor.util.ce
	Public Class CEUtil
		Private Sub New()
		End Sub
		''' <summary>
		''' The SipShowIM result is ignored here and in hiddenSip, so neither reports a failure.
		''' </summary>
		Public Shared Sub showSip()
			CeCoreImport.SipShowIM(SIPFlag.SIPF_ON)
		End Sub
		Public Shared Sub hiddenSip()
			CeCoreImport.SipShowIM(SIPFlag.SIPF_OFF)
		End Sub
		''' <summary>
		''' Kiem tra xem the nho da duoc lap hay chua
		''' </summary>
		''' <returns>Tra ve true neu the nho da dc lap, nguoc lai tra ve false</returns>
		Public Shared Function hasStorageCard() As Boolean
			Dim cardnames() As String = OpenNETCF.IO.StorageCard.GetStorageCardNames()
			' A Nothing array and an empty array both mean no card is present.
			If (Not cardnames Is Nothing AndAlso cardnames.Length > 0) Then
				Return True
			End If
			Return False
		End Function

		''' <summary>
		''' Method to check whether the user click a treelabel 
		''' </summary>
		''' <param name="hTv">handle of a treeview</param>
		''' <param name="tv">the windows form treeview object</param>
		''' <returns>the value of a treenode handle (int) if a node is clicked. Otherwise, zero (0)</returns>
		Public Shared Function isClickTreeLabel(ByRef hTv As IntPtr, ByRef tv As TreeView) As IntPtr
			' Returns IntPtr.Zero when the tap hits an icon, indent, button or empty area rather
			' than a label.
			Dim hNode As IntPtr = IntPtr.Zero
			Dim pt As New Point
			CEUtil.GetMousePosition(pt)
			' TVM_HITTEST expects client coordinates, so the screen point is converted first.
			pt = tv.PointToClient(pt)
			Dim tvhti As New TVHITTESTINFO
			tvhti.pt = pt
			' Passed ByRef so the control can fill in flags and hItem.
			CeCoreImport.SendMessage(hTv, TVMessage.TVM_HITTEST, IntPtr.Zero, tvhti)
			' check whether the mouse poiter is point to the item label
			If (tvhti.flags And TVHT.TVHT_ONITEMLABEL) = TVHT.TVHT_ONITEMLABEL Then
				hNode = tvhti.hItem
			End If
			Return hNode
		End Function


		''' <summary>
		''' Selects a node in the tree after the user clicked it
		''' </summary>
		Public Shared Sub selectNodeAfterTap(ByRef tree As TreeView, ByRef hTree As IntPtr)
			' Same hit test as isClickTreeLabel. The selection changes only when the tap lands on
			' a label.
			Dim pt As New Point
			CEUtil.GetMousePosition(pt)
			pt = tree.PointToClient(pt)
			Dim tvhti As New TVHITTESTINFO
			tvhti.pt = pt
			' Checks to see if a tree view item has been clicked.
			CeCoreImport.SendMessage(hTree, TVMessage.TVM_HITTEST, IntPtr.Zero, tvhti)
			' check whether the mouse poiter is point to the item label
			If ((tvhti.flags And TVHT.TVHT_ONITEMLABEL) = TVHT.TVHT_ONITEMLABEL) Then
				' Select the node you clicked(This is the default behaviour)
				CeCoreImport.SendMessage(hTree, TVMessage.TVM_SELECTITEM, TVGN.TVGN_CARET, tvhti.hItem)
			End If
		End Sub

		''' <summary>
		'''Deletes not allow char in a file name.
		''' </summary>
		''' <param name="orginal">a string value with orginal content</param>
		''' <returns>a string value with deleted not allow char</returns>
		Public Shared Function getValidCEFileName(ByVal orginal As String) As String
			' Removes nine characters, e.g. "a:b?.txt" becomes "ab.txt". A name made only of
			' these, like "??", becomes "". A Nothing input throws.
			Dim vName As String = orginal
			vName = vName.Replace(":", "")
			vName = vName.Replace("<", "")
			vName = vName.Replace(">", "")
			vName = vName.Replace("?", "")
			vName = vName.Replace("|", "")
			vName = vName.Replace("""", "")
			vName = vName.Replace("*", "")
			vName = vName.Replace("\", "")
			vName = vName.Replace("/", "")
			Return vName
		End Function

		''' <summary>
		'''Gets the mouse position by using P/Invoke
		''' </summary>
		''' <param name="pointIn">a point instance you want to copy the cursor pos to it</param>
		''' <returns>success is true, otherwise false</returns>
		Public Shared Function GetMousePosition(ByRef pointIn As Point) As Boolean
			Dim pointBuf As Point()
			Dim bufRead As Integer
			Dim pointsRead As Integer
			Dim success As Boolean = False
			' New Point(1) sets an upper bound of 1, giving two elements. Only the first is
			' requested through bufRead.
			pointBuf = New Point(1) {}
			bufRead = 1
			Try

				' Exceptions are swallowed. success then stays False, and pointBuf(0) keeps its
				' default of (0,0).
				success = CeCoreImport.GetMouseMovePoints(pointBuf, bufRead, pointsRead)
			Catch ex As Exception
				'do nothing
			End Try
			' the pointBuf parameter is invalid. Don't test it
			pointIn.X = CInt(pointBuf(0).X / 4.0)
			' Both coordinates are divided by 4 and rounded by CInt, with ties going to even: 480
			' gives 120, 10 gives 2.
			pointIn.Y = CInt(pointBuf(0).Y / 4.0)
			Return success
		End Function

		''' <summary>
		'''Gets an transparent icon in your .net expalled assembly
		''' </summary>
		''' <param name="name">file name without extension</param>
		''' <returns>a icon</returns>
		Public Shared Function GetCFTransparentIcon(ByVal name As String) As Icon
			Dim executingAssembly As Assembly = Assembly.GetExecutingAssembly()

			' The icon must be embedded under "<assembly name>.<name>.ico", e.g. "App.star.ico"
			' for name "star".
			Dim resourceStream As Stream = executingAssembly.GetManifestResourceStream(executingAssembly.GetName().Name & "." & name & ".ico")
			Return New Icon(resourceStream)
		End Function

		Public Shared Function StringToPointer(ByVal val As String) As IntPtr
			If val Is Nothing OrElse val.Length = 0 Then
				Return IntPtr.Zero
			End If
			' Allocates length + 1 two-byte characters, so "abc" takes 8 bytes. LPtr asks for zeroed
			' memory.
			Dim ptr As IntPtr = CeCoreImport.LocalAllocCE(MemoryAllocFlags.MemoryAllocFlags_LPtr, (val.Length + 1) * 2)
			If ptr.Equals(IntPtr.Zero) Then
				Return IntPtr.Zero
			End If
			' Only Length characters are copied. The closing zero character comes from the zeroed
			' allocation.
			Marshal.Copy(val.ToCharArray(), 0, ptr, val.Length)
			Return ptr
		End Function
	End Class
End Namespace
