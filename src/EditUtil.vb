Imports System.Windows.Forms

''' <summary>
''' Shared handlers for edit menu items. Each acts only on the text box passed in and does nothing
''' while that box is disabled.
''' </summary>
Public Class EditUtil


    '======================================================
    '    The following methods are called by MainMenu items
    'of an editable TextBox or subclass
    '
    ' Use with:
    '
    '    Dim x As VB.TextBox = GetControl...
    '    EditUtil.cut (x)
    '======================================================

    Public Shared Sub cut(ByRef src As TextBox)
        ' Cut needs the box to be editable as well as enabled. With an empty selection
        ' SelectionLength is 0, so the text is rebuilt unchanged.
        If (Not (src.ReadOnly) And src.Enabled) Then
            If (src.SelectedText.Length > 0) Then
                ' copy first
                Clipboard.SetClipboardText(src.SelectedText)
            End If
            ' remove selection
            Dim selectionStart As Integer = src.SelectionStart()
            ' Example: text "abcdef" with SelectionStart 2 and SelectionLength 3 gives p1 "ab" and
            ' p2 "f", so the result is "abf".
            Dim p1 As String = src.Text.Substring(0, selectionStart)
            Dim p2 As String = src.Text.Substring(selectionStart + src.SelectionLength)
            src.Text = p1 + p2
        End If
    End Sub
    Public Shared Sub selectAll(ByRef src As TextBox)
        If (src.Enabled) Then
            src.SelectAll()
        End If
    End Sub
    Public Shared Sub delete(ByRef src As TextBox)
        ' Same splice as cut, but nothing is placed on the clipboard.
        If (Not (src.ReadOnly) And src.Enabled) Then
            ' remove selection
            Dim selectionStart As Integer = src.SelectionStart()
            Dim p1 As String = src.Text.Substring(0, selectionStart)
            Dim p2 As String = src.Text.Substring(selectionStart + src.SelectionLength)
            src.Text = p1 + p2
        End If
    End Sub
    Public Shared Sub paste(ByRef src As TextBox)
        If (Not (src.ReadOnly) And src.Enabled) Then
            ' Nothing comes back when the clipboard holds no Unicode text or cannot be opened, and
            ' then the box is left as it is.
            Dim txt As String = Clipboard.GetClipboardText()
            If (Not txt Is Nothing) Then
                Dim selectionStart As Integer = src.SelectionStart()
                Dim p1 As String = src.Text.Substring(0, selectionStart)
                Dim p2 As String = src.Text.Substring(selectionStart + src.SelectionLength)
                ' The pasted text replaces the selection. With no selection it is inserted at the
                ' caret, which then stands after it.
                src.Text = p1 + txt + p2
                src.SelectionStart = selectionStart + txt.Length
            End If
        End If
    End Sub
    Public Shared Sub copy(ByRef src As TextBox)
        ' Copy checks only Enabled, so it also works on read-only boxes.
        If (src.Enabled) Then
            If (src.SelectedText.Length > 0) Then
                Clipboard.SetClipboardText(src.SelectedText)
            End If
        End If
    End Sub

End Class
