Imports System
Imports System.Windows.Forms
Namespace com.renritor.util
''' <summary>
''' Pairs a list item with the column index it is sorted by; the index must be a valid subitem
''' index.
''' </summary>
Public Class SortWrapper

    'the listitem that we want
    'to sort.
    Friend sortItem As ListViewItem

    'The column number that we wish
    'to sort on. this will make the
    'sort class flexible enought for
    'a ListView with any number of columns,
    'and for either ascending or descending
    'sorts and either all numeric
    'vs regular string sort.
    Friend sortColumn As Integer
    Public Sub New(ByVal Item As ListViewItem, ByVal iColumn As Integer)

        sortItem = Item

        'save our SubItem we're sorting
        'by on column click

        sortColumn = iColumn

    End Sub

    Public Function getText() As String
        Return sortItem.SubItems(sortColumn).Text
    End Function
End Class
End Namespace
