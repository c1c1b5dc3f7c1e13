' Orders ListView rows by the text in one chosen sub-item column, for use as a list-view sorter.
' Compare reads both rows' cells, compares them as numbers when both parse as integers and as text
' otherwise, then negates the result when bAscending is False.
Namespace normeTix
Public Class ColumnSort
    Implements IComparer

    ''' <summary>
    ''' Zero-based index into SubItems; a row with fewer sub-items makes Compare throw
    ''' ArgumentOutOfRangeException.
    ''' </summary>
    Private m_SortingColumn As Integer
    ''' <summary>
    ''' Public, so callers can flip the direction between sorts without a new instance.
    ''' </summary>
    Public bAscending As Boolean

    Public Sub New(ByVal column_to_sort As Integer)
        m_SortingColumn = 0
        bAscending = True
        m_SortingColumn = column_to_sort
    End Sub

    '  Compare the items in the appropriate column
    '  for objects x and y.
    Public Function Compare(ByVal x As Object, ByVal y As Object) _
        As Integer Implements System.Collections.IComparer.Compare

        '  Get the sub-item values.
        Dim item_x As ListViewItem = DirectCast(x, ListViewItem)
        Dim item_y As ListViewItem = DirectCast(y, ListViewItem)
        Dim string_x As String = item_x.SubItems.Item(m_SortingColumn).Text
        Dim string_y As String = item_y.SubItems.Item(m_SortingColumn).Text

        Dim int_x As Integer
        Dim int_y As Integer
        ' Both cells must parse: "9" and "10" sort as 9 before 10, but "10" and "abc" fall back to
        ' text comparison.
        If Integer.TryParse(string_x, int_x) AndAlso _
           Integer.TryParse(string_y, int_y) Then
            '  Compare as integers.
            If bAscending Then   '### Ascending ?
                Return Compare_Ints(int_x, int_y)
            Else
                ' Compare_Ints only returns -1, 0 or 1, so negating it cannot overflow.
                Return (-1) * Compare_Ints(int_x, int_y)
            End If
        Else
            '  Compare as strings.
            If bAscending Then   '### Ascending ?
                Return CompareStrings(string_x, string_y)
            Else
                Return (-1) * CompareStrings(string_x, string_y)
            End If
        End If
    End Function

    '  Return -1, 0 or 1 depending on the relationship
    '  of the values.  (Like a traditional comparison
    '  function.)
    Private Function Compare_Ints(ByVal value_1 As Integer, _
        ByVal value_2 As Integer) As Integer
        If value_1 < value_2 Then
            Return -1
        ElseIf value_1 > value_2 Then
            Return 1
        Else
            Return 0
        End If
    End Function
    Private Function CompareStrings(ByVal value_1 As String, _
    ByVal value_2 As String) As Integer
        ' This is a culture-sensitive, case-sensitive comparison, so text "10" sorts before "9".
        Return String.Compare(value_1, value_2)
    End Function
End Class
End Namespace
