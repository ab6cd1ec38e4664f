' Compares two ListView rows by the text of one chosen column, ignoring case, and serves as a
' ListView's item sorter through IComparer. The caller sets SortColumn and Order before a sort
' runs. With Order left at None, every pair compares equal.
Imports System.Collections
Imports System.Windows.Forms
Public Class ListViewColumnSorter
    Implements IComparer
    Private ColumnToSort As Integer
    Private OrderOfSort As SortOrder
    Private ObjectCompare As CaseInsensitiveComparer
    Public Sub New()
        ColumnToSort = 0
        OrderOfSort = SortOrder.None
        ObjectCompare = New CaseInsensitiveComparer
    End Sub
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim CompareResult As Integer
        Dim ListviewX As ListViewItem
        Dim ListviewY As ListViewItem

        ' Both arguments must be ListViewItems with a subitem at SortColumn, or the cast or the
        ' index throws.
        ListviewX = CType(x, ListViewItem)
        ListviewY = CType(y, ListViewItem)
        CompareResult = ObjectCompare.Compare(ListviewX.SubItems(ColumnToSort).Text, _
                                ListviewY.SubItems(ColumnToSort).Text)

        If OrderOfSort = SortOrder.Ascending Then
            Return CompareResult
        ElseIf OrderOfSort = SortOrder.Descending Then
            ' Descending negates the result: "apple" against "Banana" gives a negative value
            ' ascending and a positive one descending.
            Return (-CompareResult)
        Else
            Return 0
        End If
    End Function
    Public Property SortColumn() As Integer
        Set(ByVal Value As Integer)
            ColumnToSort = Value
        End Set
        Get
            Return ColumnToSort
        End Get
    End Property
    Public Property Order() As SortOrder
        Set(ByVal Value As SortOrder)
            OrderOfSort = Value
        End Set
        Get
            Return OrderOfSort
        End Get
    End Property
End Class
