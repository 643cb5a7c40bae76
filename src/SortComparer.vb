' Orders ListView items by the text of one subitem column, for use wherever an IComparer sorts
' them. The constructor fixes the column, how its text is read and the direction. Compare converts
' both cells' text to the chosen kind, compares them, then negates the result for descending
' order.
Option Strict Off
Option Explicit On
Public Class SortComparer
    Implements System.Collections.IComparer
    Private m_ColumnIndex As Integer
    Private m_DataType As DataTypeEnum
    Private m_SortOrder As SortOrder
    Sub New(ByVal ColumnIndex As Integer, ByVal DataType As DataTypeEnum, Optional ByVal SortOrder As SortOrder = SortOrder.Ascending)
        m_ColumnIndex = ColumnIndex
        m_DataType = DataType
        m_SortOrder = SortOrder
    End Sub
    ''' <summary>
    ''' Both arguments must be ListViewItems that have a subitem at m_ColumnIndex, or the cast or
    ''' index throws.
    ''' </summary>
    Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
        Dim SubItem1 As String, SubItem2 As String
        SubItem1 = CType(x, ListViewItem).SubItems(m_ColumnIndex).Text
        SubItem2 = CType(y, ListViewItem).SubItems(m_ColumnIndex).Text
        Dim Result As Integer
        Select Case m_DataType
            Case DataTypeEnum.String
                Result = String.Compare(SubItem1, SubItem2)
            Case DataTypeEnum.Number
                Dim D1, D2 As Decimal
                ' Non-numeric text counts as 0, so "abc" ties with "0" and sorts before "5".
                D1 = If(IsNumeric(SubItem1), CDec(SubItem1), 0D)
                D2 = If(IsNumeric(SubItem2), CDec(SubItem2), 0D)
                Result = Decimal.Compare(D1, D2)
            Case DataTypeEnum.Date
                Dim D1, D2 As Date
                ' Text that is not a date becomes the OLE automation base date, so it sorts before
                ' most real dates.
                D1 = If(IsDate(SubItem1), CDate(SubItem1), Date.FromOADate(0R))
                D2 = If(IsDate(SubItem2), CDate(SubItem2), Date.FromOADate(0R))
                Result = Date.Compare(D1, D2)
            Case DataTypeEnum.StringIncludedNumber
                ' Digit runs are padded to one width, so "a2" sorts before "a10".
                Result = String.Compare(System.Text.RegularExpressions.Regex.Replace(SubItem1, "\d+", Function(m) m.Value.PadLeft(20, "0"c)), _
                                        System.Text.RegularExpressions.Regex.Replace(SubItem2, "\d+", Function(m) m.Value.PadLeft(20, "0"c)))
        End Select
        If m_SortOrder = SortOrder.Ascending Then
            Return Result
        ElseIf m_SortOrder = SortOrder.Descending Then
            Return Result * -1
        Else
            ' Any other order, such as None, makes every pair equal.
            Return 0
        End If
    End Function
    Enum DataTypeEnum
        [String]
        [Number]
        [Date]
        StringIncludedNumber
    End Enum
End Class
