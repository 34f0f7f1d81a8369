' List item that carries a caller-supplied object in its public tag field.
Imports System
Imports System.Windows.Forms

Public Class ListViewItemWithTag
    Inherits ListViewItem
    Public tag As Object
    Public Sub New(ByVal text As String, ByVal tag As Object)
        MyBase.New(text)
        Me.tag = tag
    End Sub
End Class
