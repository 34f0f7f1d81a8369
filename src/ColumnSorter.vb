' Sorts a ListView's rows by the text of one column whose header is a SortableColHeader.
' columnSort flips that header's flag and wraps each row with the column index in a SortWrapper.
' It sorts the wrappers with a SortComparer, then clears the list and re-adds the rows in order,
' or from the end for descending. SortComparer reads each wrapper's cell text and compares it as
' integers when the header asks for that, else as strings.
Imports System
Imports System.Collections
Imports System.Windows.Forms

Public Class SortableColHeader
    Inherits ColumnHeader
    ' the question way to judge two objects
    Public ascending As Boolean
    Public isNumCompare As Boolean ' sorted set means every item one char, if sort by String, 010, will be bigger than 0011. 
    Public Sub New(ByVal asc As Boolean, ByVal isNumCompare As Boolean)
        Me.ascending = asc
        Me.isNumCompare = isNumCompare
    End Sub
    Public Sub New(ByVal asc As Boolean)
        Me.New(asc, False)
    End Sub

    ''' <summary>
    ''' The column at colIndex must be a SortableColHeader or the cast throws InvalidCastException;
    ''' BeginUpdate and EndUpdate keep the list from repainting while every row is removed and
    ''' re-added.
    ''' </summary>
    Public Shared Sub columnSort(ByRef sortedLv As ListView, ByVal colIndex As Integer)
        Dim headerc As SortableColHeader = CType(sortedLv.Columns(colIndex), SortableColHeader)
        ' The flag is flipped before every sort, so a header built with asc False sorts ascending
        ' on its first click.
        headerc.ascending = Not headerc.ascending
        Dim itemCount As Integer = sortedLv.Items.Count
        Dim i As Integer
        sortedLv.BeginUpdate()
        Dim arrList As New ArrayList
        For i = 0 To itemCount - 1
            arrList.Add(New SortWrapper(sortedLv.Items(i), colIndex))
        Next

        arrList.Sort(0, arrList.Count, New SortComparer(headerc.ascending, headerc.isNumCompare))
        sortedLv.Items.Clear()

        For i = 0 To itemCount - 1
            If (headerc.ascending) Then
                sortedLv.Items.Add(CType(arrList(i), SortWrapper).sortItem)
            Else
                ' The sorted list is in ascending order; index itemCount - i - 1 walks it
                ' backwards, e.g. with 3 rows i = 0 takes element 2.
                sortedLv.Items.Add(CType(arrList(itemCount - i - 1), SortWrapper).sortItem)
            End If
        Next

        sortedLv.EndUpdate()
    End Sub
End Class

Public Class SortComparer
    Implements IComparer
    ''' <summary>
    ''' Compares by indexed values, with the possibility
    ''' of ascending or descending sort
    ''' </summary>
    Private ascending As Boolean
    Private isNumCompare As Boolean
    Public Sub New(ByVal asc As Boolean, ByVal isNumCompare As Boolean)
        Me.ascending = asc
        Me.isNumCompare = isNumCompare
    End Sub
    Public Overridable Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim a As SortWrapper = CType(x, SortWrapper)
        Dim b As SortWrapper = CType(y, SortWrapper)
        Dim aStr As String = a.sortItem.SubItems(a.sortColumn).Text
        Dim bStr As String = b.sortItem.SubItems(b.sortColumn).Text
        ' If either cell fails CInt, this pair falls through to string comparison, e.g. "10" vs
        ' "9" gives 1 here but a negative value as strings.
        If isNumCompare Then
            Try
                Dim aInt As Integer = CInt(aStr)
                Dim bInt As Integer = CInt(bStr)
                If aInt < bInt Then
                    Return -1
                ElseIf aInt = bInt Then
                    Return 0
                Else
                    Return 1
                End If
            Catch ex As Exception

            End Try
        End If
        Return aStr.CompareTo(bStr)
    End Function
End Class

Public Class SortWrapper
    Friend sortItem As ListViewItem
    Friend sortColumn As Integer
    Public Sub New(ByVal Item As ListViewItem, ByVal iColumn As Integer)
        sortItem = Item
        sortColumn = iColumn
    End Sub

    Public Function getText() As String
        Return Me.sortItem.SubItems(Me.sortColumn).Text
    End Function
End Class
