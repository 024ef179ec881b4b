' Sorts ListView items by the text of one sub-item column, with the column and direction fixed in
' the constructor. Two values compare as numbers when both are numeric, as dates when both parse
' as dates, and otherwise as strings. Descending order swaps the operands instead of negating the
' result.
Imports Microsoft.VisualBasic.Devices
Imports System.Windows.Forms
Imports System.Collections.Generic
Imports System.Collections

Public Class ListViewComparer
    Implements IComparer
    ''' <summary>
    ''' Zero-based index into SubItems; 0 is the item's own text.
    ''' </summary>
    Private m_ColumnNumber As Integer
    ''' <summary>
    ''' Any value other than Ascending, None included, sorts descending.
    ''' </summary>
    Private m_SortOrder As SortOrder

    Public Sub New(ByVal column_number As Integer, _
    ByVal sort_order As SortOrder)
        m_ColumnNumber = column_number
        m_SortOrder = sort_order
    End Sub

    ' Compare the items in the appropriate column
    ' for objects x and y.
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
        Dim _item_x As ListViewItem = DirectCast(x, ListViewItem)
        Dim _item_y As ListViewItem = DirectCast(y, ListViewItem)

        ' Get the sub-item values.
        Dim string_x As String
        ' An item with too few sub-items compares as an empty string, which is neither numeric nor
        ' a date, so that pair falls through to the string comparison.
        If _item_x.SubItems.Count <= m_ColumnNumber Then
            string_x = ""
        Else
            string_x = _item_x.SubItems(m_ColumnNumber).Text
        End If

        Dim string_y As String
        If _item_y.SubItems.Count <= m_ColumnNumber Then
            string_y = ""
        Else
            string_y = _item_y.SubItems(m_ColumnNumber).Text
        End If

        ' Compare them.
        If m_SortOrder = SortOrder.Ascending Then
            ' Both values must be numeric for a numeric comparison: "9" sorts before "10" here,
            ' whereas as strings "10" would come first; "10" against "abc" is compared as strings.
            If IsNumeric(string_x) And IsNumeric(string_y) Then
                Return CDbl(string_x).CompareTo(CDbl(string_y))
            ElseIf IsDate(string_x) And IsDate(string_y) Then
                ' Parse the strings as dates.
                Return DateTime.Parse(string_x).CompareTo _
                    (DateTime.Parse(string_y))
            Else
                ' Compare as strings.
                Return String.Compare(string_x, string_y)
            End If
        Else
            If IsNumeric(string_x) And IsNumeric(string_y) Then
                ' Swapping x and y reverses each branch, so the same type rules apply in
                ' descending order.
                Return CDbl(string_y).CompareTo(CDbl(string_x))
            ElseIf IsDate(string_x) And IsDate(string_y) Then
                ' Parse the strings as dates.
                Return DateTime.Parse(string_y).CompareTo _
                    (DateTime.Parse(string_x))
            Else
                ' Compare as strings.
                Return String.Compare(string_y, string_x)
            End If
        End If
    End Function
End Class
