''' <summary>
''' Searches the address list on frmAdd. It selects every row whose name column (1), or address
''' column (2) with RadioButton2 checked, contains the typed text, and empty text selects nothing.
''' With a match, the first hit gets focus and is scrolled into view, selIndex resets to 0 and the
''' dialog closes. With no match it stays open.
''' </summary>
Public Class frmAddSearch

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' 氏名はカラム１、アドレスはカラム２。部分一致する行を全て選択する
        Dim col As Integer = 1
        If RadioButton2.Checked = True Then col = 2
        Dim first As ListViewItem = Nothing

        frmAdd.ListView1.BeginUpdate() 'ロックする
        For Each Item As ListViewItem In frmAdd.ListView1.Items
            Item.Selected = (TextBox1.Text <> "" And InStr(Item.SubItems(col).Text, TextBox1.Text) > 0)
            If Item.Selected And first Is Nothing Then first = Item
        Next
        frmAdd.ListView1.EndUpdate() 'ロックを解除する

        If first Is Nothing Then
            MessageBox.Show("見つかりませんでした。", "アドレス検索", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        ' 最初の一致行にフォーカス。アドレス帳の F3 で selIndex を進めて次の一致行へ移る
        selIndex = 0
        first.Focused = True
        frmAdd.ListView1.EnsureVisible(first.Index)
        frmAdd.ActiveControl = frmAdd.ListView1
        Me.Close()
    End Sub

End Class
