' IComparer used by SortableColHeader.columnSort to order SortWrapper entries by the text of their
' chosen column. Compare never reads the ascending flag; columnSort gets a descending order by
' reading the sorted list backwards.
Imports System
Imports System.Windows.Forms
Imports System.Collections

Namespace com.renritor.util
Public Class SortComparer

    Implements IComparer

    Private ascending, isNumCompare As Boolean

    Public Sub New(ByVal asc As Boolean, ByVal isNumCompare As Boolean)
        ascending = asc
        Me.isNumCompare = isNumCompare
    End Sub

    Public Overridable Overloads Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim LI1 As SortWrapper = CType(x, SortWrapper)
        Dim LI2 As SortWrapper = CType(y, SortWrapper)

        Dim first As String = LI1.sortItem.SubItems(LI1.sortColumn).Text
        Dim second As String = LI2.sortItem.SubItems(LI2.sortColumn).Text

        If isNumCompare = True Then
            ' If either text fails to convert to an Integer, the exception is swallowed and the
            ' comparison falls through to the string comparison below.
            Try
                Dim i As Integer = CType(first, Integer)
                Dim j As Integer = CType(second, Integer)

                If i < j Then
                    Return -1
                ElseIf i = j Then
                    Return 0
                Else
                    Return 1
                End If
            Catch
            End Try
        End If

        ' String order differs from numeric order: "9" against "10" gives 1 here, while the
        ' numeric branch gives -1.
        Return first.CompareTo(second)


    End Function

End Class
End Namespace
