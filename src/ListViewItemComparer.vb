Namespace vmgCollection.ListView

    ''' <summary>
    ''' ListView の項目を指定列で並び替える比較クラス
    ''' 同じ列を続けて指定すると昇順・降順が入れ替わる
    ''' </summary>
    Public Class ListViewItemComparer
        Implements IComparer

        ''' <summary>
        ''' Selects how a column's text is parsed before comparing. A column that ColumnModes does
        ''' not cover is compared as String.
        ''' </summary>
        Public Enum ComparerMode
            [String]
            [DateTime]
            [Integer]
        End Enum

        Private _column As Integer
        ''' <summary>
        ''' None keeps the original order, because Compare then returns only the position
        ''' difference.
        ''' </summary>
        Private _order As SortOrder = SortOrder.None
        Private _columnModes() As ComparerMode
        ''' <summary>
        ''' Maps each ListViewItem to its index in the list at the time Position last rebuilt the
        ''' table.
        ''' </summary>
        Private _positions As New Hashtable

        Public Property Column() As Integer
            Get
                Return _column
            End Get
            Set(ByVal Value As Integer)
                ' 同じ列ならば昇順・降順を入れ替える
                If _column = Value Then
                    If _order = SortOrder.Ascending Then
                        _order = SortOrder.Descending
                    ElseIf _order = SortOrder.Descending Then
                        _order = SortOrder.Ascending
                    End If
                End If
                _column = Value
            End Set
        End Property

        Public Property Order() As SortOrder
            Get
                Return _order
            End Get
            Set(ByVal Value As SortOrder)
                _order = Value
            End Set
        End Property

        Public Property ColumnModes() As ComparerMode()
            Get
                Return _columnModes
            End Get
            Set(ByVal Value As ComparerMode())
                _columnModes = Value
            End Set
        End Property

        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            ' Mono の並べ替えは安定でないため、同じ値の項目（SortOrder.None では全項目）は
            ' 並べ替え前の順に置く
            Dim tie As Integer = Position(CType(x, ListViewItem)) - Position(CType(y, ListViewItem))
            If _order = SortOrder.None Then
                Return tie
            End If

            Dim xText As String = SubItemText(CType(x, ListViewItem))
            Dim yText As String = SubItemText(CType(y, ListViewItem))
            Dim mode As ComparerMode = ComparerMode.String
            ' A missing or too-short ColumnModes falls back to String comparison.
            If Not _columnModes Is Nothing AndAlso _column < _columnModes.Length Then
                mode = _columnModes(_column)
            End If

            Dim result As Integer
            Select Case mode
                Case ComparerMode.DateTime
                    ' Text that cannot be parsed becomes Date.MinValue, so it sorts first in
                    ' ascending order.
                    result = System.DateTime.Compare(ToDate(xText), ToDate(yText))
                Case ComparerMode.Integer
                    ' ToLong yields 0 for non-numeric text, so such values compare equal to zero.
                    result = ToLong(xText).CompareTo(ToLong(yText))
                Case Else
                    result = String.Compare(xText, yText)
            End Select

            If _order = SortOrder.Descending Then
                ' The result is negated before the tie check, so equal values keep their original
                ' order in both directions.
                result = -result
            End If
            If result = 0 Then
                Return tie
            End If
            Return result
        End Function

        ' 項目の並べ替え前の位置（知らない項目が来たら、その時の一覧の順を覚え直す）
        Private Function Position(ByVal item As ListViewItem) As Integer
            ' Any unknown item rebuilds the whole map from the list's current order. The rebuild
            ' reads item.ListView, so the item must belong to a list.
            If Not _positions.ContainsKey(item) Then
                _positions.Clear()
                For Each it As ListViewItem In item.ListView.Items
                    _positions(it) = _positions.Count
                Next
            End If
            Return CInt(_positions(item))
        End Function

        Private Function SubItemText(ByVal item As ListViewItem) As String
            ' A row without this subitem compares as empty text.
            If _column < item.SubItems.Count Then
                Return item.SubItems(_column).Text
            End If
            Return ""
        End Function

        ' メールの Date ヘッダー形式（"Sat, 5 Mar 2010 14:07:09 +0900" 等）を日時に変換する
        Private Shared Function ToDate(ByVal text As String) As Date
            Dim d As Date
            ' These two steps strip a trailing parenthesised zone name and the weekday, so "Sat, 5
            ' Mar 2010 14:07:09 +0900 (JST)" becomes "5 Mar 2010 14:07:09 +0900".
            text = System.Text.RegularExpressions.Regex.Replace(text, "\s*\([^)]*\)\s*$", "")
            text = System.Text.RegularExpressions.Regex.Replace(text, "^\s*[A-Za-z]{3},\s*", "")
            Dim formats() As String = {"d MMM yyyy HH':'mm':'ss zzz", "d MMM yyyy HH':'mm zzz", "d MMM yyyy HH':'mm':'ss"}
            ' The invariant culture lets "Mar" parse under any locale. Only if that fails does
            ' TryParse try the current culture.
            If System.DateTime.TryParseExact(text.Trim(), formats, System.Globalization.DateTimeFormatInfo.InvariantInfo, _
                System.Globalization.DateTimeStyles.AllowWhiteSpaces, d) Then
                Return d
            End If
            If System.DateTime.TryParse(text, d) Then
                Return d
            End If
            Return Date.MinValue
        End Function

        Private Shared Function ToLong(ByVal text As String) As Long
            Dim n As Long
            ' Commas are removed, so "1,234" becomes 1234. A failed parse leaves n at 0.
            Long.TryParse(Replace(text, ",", ""), n)
            Return n
        End Function

    End Class

End Namespace
