' Fills the mail properties boxes when the form loads. It copies the selected row of frm1's list
' and takes the folder name from the selected tree node. The file path is built from that node's
' Tag and the Message-ID.
Imports System.IO
Public Class frmMailInfo

    ''' <summary>
    ''' Needs a row selected in frm1.ListView1; with none, SelectedItems(0) throws.
    ''' </summary>
    Private Sub frmMailInfo_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' 一覧の列：1 件名、2 差出人、3 宛先、4 日付、5 サイズ、6 Message-ID、7 フォルダ番号、9 添付ファイル
        With frm1.ListView1.SelectedItems(0)
            TextBox1.Text = .SubItems(1).Text
            TextBox2.Text = .SubItems(2).Text
            TextBox3.Text = .SubItems(3).Text
            TextBox4.Text = .SubItems(4).Text
            TextBox5.Text = .SubItems(5).Text & " バイト"
            TextBox6.Text = .SubItems(6).Text
            TextBox7.Text = frm1.TreeView1.SelectedNode.Text
            TextBox8.Text = .SubItems(7).Text
            TextBox9.Text = .SubItems(9).Text
            ' メールファイルは Message-ID を名前にしてフォルダに保存されている
            TextBox10.Text = Path.Combine(CStr(frm1.TreeView1.SelectedNode.Tag), .SubItems(6).Text) & ".eml"
        End With
    End Sub

End Class
