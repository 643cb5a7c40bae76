Imports System.IO
Public Class frmAddEdit3

    Private Sub frmAddEdit3_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' O.K で書き込むまでは取り消し扱い
        retAddAdd = "cancel"
        ' 受信箱・ごみ箱は差出人(カラム２)、送信箱は受取人(カラム３)
        If motoFolderType = "send" Then
            Me.Text = "受取人をアドレス帳に追加"
            ' Reads the first selected row of the main list, so at least one row must be selected.
            ' Column 3 is used for sent mail and column 2 otherwise.
            TextBox2.Text = PicUpAddress(frm1.ListView1.SelectedItems(0).SubItems(3).Text)
        Else
            Me.Text = "差出人をアドレス帳に追加"
            TextBox2.Text = PicUpAddress(frm1.ListView1.SelectedItems(0).SubItems(2).Text)
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' address.txt は「アドレス,氏名」の形なので、氏名にカンマは使えない
        If InStr(TextBox1.Text, ",") > 0 Then
            MessageBox.Show("氏名にカンマ（,）は使えません。", "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If
        ' Appends to MailPath\address.txt in code page 932, creating the file if it is absent.
        ' Each line holds the address first, then the name.
        Dim sw As New StreamWriter(Path.Combine(MailPath, "address.txt"), True, System.Text.Encoding.GetEncoding(932))
        sw.Write(TextBox2.Text & "," & TextBox1.Text & vbCrLf)
        sw.Close()
        ' retAddAdd becomes "ok" only after the write has completed. Otherwise it keeps the
        ' "cancel" set on load.
        retAddAdd = "ok"
        Me.DialogResult = DialogResult.OK
    End Sub

End Class
