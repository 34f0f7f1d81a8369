Imports System
Imports System.Windows.Forms
Imports System.Collections


Namespace com.renritor.util
''' <summary>
''' Column header holding sort direction and numeric flag for columnSort.
''' </summary>
Public Class SortableColHeader
    Inherits System.Windows.Forms.ColumnHeader

    'let sort class know whether or not
    'the column is to be sorted ascending.
    Public ascending As Boolean

    'let sort class know whether this column
    'is all numeric or not.
    Public isNumCompare As Boolean

    'constructor takes sort order and value type.
    Public Sub New(ByVal asc As Boolean, ByVal isNumCompare As Boolean)
        ascending = asc
        Me.isNumCompare = isNumCompare
    End Sub

    Public Sub New(ByVal asc As Boolean)
        Me.New(asc, False)
    End Sub

    'static function to perform sort.
    'this one expects to be called from a listview
    'SortableHeader class constructors take a bool
    'that represents ascending or descending order,
    'so each ColumnClick event it will flip the
    'order.
    '
    Public Shared Sub columnSort(ByRef sortedLv As ListView, ByVal colIndex As Integer)
        ' Every column sorted this way must be a SortableColHeader or the cast throws.
        Dim sc As SortableColHeader = CType(sortedLv.Columns(colIndex), SortableColHeader)

        'flip sort order
        sc.ascending = Not (sc.ascending)

        'save the item count
        Dim itemCount As Integer = sortedLv.Items.Count

        'to prevent the screen from
        'flicking while we work
        sortedLv.BeginUpdate()

        'load an arraylist
        'with items that are wrapped
        'in a sortwrapper.
        Dim itemArray As ArrayList = New ArrayList()

        ' Wrappers hold the same ListViewItem objects, so clearing the list below does not lose
        ' them.
        Dim i As Integer
        For i = 0 To itemCount - 1
            itemArray.Add(New SortWrapper(sortedLv.Items(i), colIndex))
        Next
        'pass a new sorcomparer object
        'here to sort the arraylist
        'with respective to our custom
        'sort class.
        itemArray.Sort(0, itemArray.Count, New SortComparer(sc.ascending, sc.isNumCompare))

        'now we sort the list
        'this is probably a little
        'overkill, but it gets the
        'job done.
        sortedLv.Items.Clear()
        Dim q As Integer

        For q = 0 To itemCount - 1

            If sc.ascending = True Then
                sortedLv.Items.Add(CType(itemArray(q), SortWrapper).sortItem)
            Else
                sortedLv.Items.Add(CType(itemArray(itemCount - q - 1), SortWrapper).sortItem)

            End If

        Next

        sortedLv.EndUpdate()
    End Sub

End Class
End Namespace
