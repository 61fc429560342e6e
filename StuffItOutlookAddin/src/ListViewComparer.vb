Option Strict On
Option Explicit On
''' <summary>
''' Sorter for a ListView that compares the text of one subitem column. Items with too few subitems
''' compare as empty text.
''' </summary>
Public Class ListViewComparer
    Implements System.Collections.IComparer

    ' The column number to compare.
    Private m_ColumnNumber As Integer

    ' The sort order.
    Private m_SortOrder As System.Windows.Forms.SortOrder

    ' The class constructor passes in the column number and sort order to use.
    Public Sub New(ByVal column_number As Integer, ByVal sort_order As System.Windows.Forms.SortOrder)
        m_ColumnNumber = column_number
        m_SortOrder = sort_order
    End Sub

    ' Compare the items.
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare

        Dim item_x As System.Windows.Forms.ListViewItem = DirectCast(x, System.Windows.Forms.ListViewItem)
        Dim item_y As System.Windows.Forms.ListViewItem = DirectCast(y, System.Windows.Forms.ListViewItem)

        ' Get the sub-item values.
        Dim string_x As String
        ' A missing subitem becomes "", which sorts before any non-empty text in ascending order.
        If item_x.SubItems.Count <= m_ColumnNumber Then
            string_x = ""
        Else
            string_x = item_x.SubItems(m_ColumnNumber).Text
        End If

        Dim string_y As String
        If item_y.SubItems.Count <= m_ColumnNumber Then
            string_y = ""
        Else
            string_y = item_y.SubItems(m_ColumnNumber).Text
        End If

        ' Compare them.
        If m_SortOrder = System.Windows.Forms.SortOrder.Ascending Then
            ' String.Compare is a culture-sensitive text comparison, so numbers sort as text: "10"
            ' comes before "9".
            Return String.Compare(string_x, string_y)
        Else
            ' Descending order swaps the arguments instead of negating the result, so
            ' Integer.MinValue can never be negated.
            Return String.Compare(string_y, string_x)
        End If

    End Function

End Class
