Namespace com.renritor.util.ce
	''' <summary>
	''' This class is totally compatible to Windows CE OSs.
	''' It removes the unsupport APIs of the original EditUtil 
	''' form Windows desktop. 
	''' </summary>
	Public Class EditUtil
		Private Sub New()
		End Sub

		''' <summary>
		''' The same as copy and delete methods.
		''' </summary>
		''' <param name="src">a source component, must be a {@link TextBox}</param>
		Public Shared Sub cut(ByRef src As TextBox)
			' Read-only or disabled boxes are left untouched. The selection is removed even when
			' nothing is selected; the text is then rebuilt unchanged.
			If (Not src.ReadOnly) And src.Enabled Then
				If src.SelectedText.Length > 0 Then
					Clipboard.SetClipboardText(src.SelectedText)
				End If
				Dim textUntilSelectionStart As String
				Dim textAfterSelectionEnd As String

				' Splits around the selection, e.g. "hello" with start 1 and length 3 gives "h"
				' and "o".
				textUntilSelectionStart = src.Text.Substring(0, src.SelectionStart)

				textAfterSelectionEnd = src.Text.Substring(src.SelectionStart + src.SelectionLength)

				src.Text = textUntilSelectionStart + textAfterSelectionEnd
			End If
		End Sub

		''' <summary>
		''' Selects all text in its {@link TextComponent}.<br />
		''' It does the same as the copy method.<br />
		''' Compatible with Windows CE.net.
		''' </summary>
		''' <param name="src">an editable the component must be a TextComponent, such as TextField, TextAreas ... .</param>
		Public Shared Sub selectAll(ByRef src As TextBox)
			If src.Enabled Then
				src.SelectAll()
			End If
		End Sub

		''' <summary>
		''' Removes the selected text. If there is no selected text or it is read-only
		''' text on its {@link Component}, nothing is performed.
		''' Compatible with Windows CE.net.
		''' </summary>
		''' <param name="src">only the {@link TextBox} object can be used</param>
		Public Shared Sub delete(ByRef src As TextBox)
			' Same test as Not ReadOnly And Enabled, so deletion needs an editable, enabled box.
			If Not (src.ReadOnly Or Not src.Enabled) Then
				Dim textUntilSelectionStart As String
				Dim textAfterSelectionEnd As String
				textUntilSelectionStart = src.Text.Substring(0, src.SelectionStart)

				textAfterSelectionEnd = src.Text.Substring(src.SelectionStart + src.SelectionLength)

				src.Text = textUntilSelectionStart & textAfterSelectionEnd

			End If
		End Sub


		''' <summary>
		''' Pastes the Clipboard into an editable text component. </br>
		''' Compatible with Windows CE.net
		''' </summary>
		''' <param name="src">only the {@link TextBox} object can be used</param>
		Public Shared Sub paste(ByRef src As TextBox)
			If Not (src.ReadOnly Or Not src.Enabled) Then
				' Nothing comes back when no Unicode text is available or the clipboard cannot be
				' opened, and then the box keeps its text.
				Dim transferText As String = Clipboard.GetClipboardText()
				If Not (transferText Is Nothing) Then
					Dim textUntilSelectionStart As String
					Dim textAfterSelectionEnd As String

					textUntilSelectionStart = src.Text.Substring(0, src.SelectionStart)

					textAfterSelectionEnd = src.Text.Substring(src.SelectionStart + src.SelectionLength)

					' The pasted text replaces the current selection, or goes in at the caret when
					' nothing is selected. The caret then stands after it.
					src.Text = textUntilSelectionStart + transferText + textAfterSelectionEnd
					src.SelectionStart = textUntilSelectionStart.Length + transferText.Length

				End If
			End If
		End Sub

		''' <summary>
		''' Copies selected text on its {@link Component}.
		''' </summary>
		Public Shared Sub copy(ByRef src As TextBox)
			' Only Enabled is checked, so text can still be copied out of a read-only box.
			If src.Enabled Then
				If src.SelectedText.Length > 0 Then
					Clipboard.SetClipboardText(src.SelectedText)
				End If
			End If
		End Sub
	End Class
End Namespace
