''' <summary>
''' Comparer Class
''' </summary>
''' <remarks></remarks>
Public Class SortWrapper
    ''' <summary>
    ''' Pairs a ListView row with the index of the column to sort on, so that a comparer can reach
    ''' the cell text.
    ''' </summary>
    Friend sortItem As ListViewItem
    Friend sortColumn As Integer
    Sub New(ByVal Item As ListViewItem, ByVal iColumn As Integer)
        sortItem = Item
        sortColumn = iColumn
    End Sub
    Public ReadOnly Property Text() As String
        Get
            Return sortItem.SubItems.Item(sortColumn).Text
        End Get
    End Property

    Public Class SortComparer
        Implements IComparer
        Dim ascending As Boolean

        Sub New(ByVal asc As Boolean)
            ascending = asc
        End Sub
        ''' <summary>
        ''' Both arguments must be SortWrapper instances. Cell text is compared as strings with
        ''' String.CompareTo, so "10" sorts before "9". When descending, the result is multiplied by
        ''' -1, which turns a result of 1 into -1.
        ''' </summary>
        Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
            Dim sEnt1 As SortWrapper
            sEnt1 = CType(x, SortWrapper)
            Dim sEnt2 As SortWrapper
            sEnt2 = CType(y, SortWrapper)
            Dim OneValue As String
            OneValue = sEnt1.sortItem.SubItems(sEnt1.sortColumn).Text
            Dim TwoValue As String
            TwoValue = sEnt2.sortItem.SubItems(sEnt2.sortColumn).Text
            Return OneValue.CompareTo(TwoValue) * (IIf(ascending, 1, -1))
        End Function
    End Class
End Class
