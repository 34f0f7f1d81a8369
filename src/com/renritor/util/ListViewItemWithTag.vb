' A list view item that carries any object in a public tag field next to its display text.
Imports System.Windows.Forms
Namespace com.renritor.util
Public Class ListViewItemWithTag
    Inherits System.Windows.Forms.ListViewItem
    Public tag As Object
    Public Sub New(ByVal text As String, ByVal tag As Object)
        MyBase.New(text)
        Me.tag = tag
    End Sub

End Class
End Namespace
