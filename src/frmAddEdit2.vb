''' <summary>
''' Add and edit dialog for address entries that talks to its caller only through module fields. On
''' load it shows addExecName and addExecAddress, and retitles itself when addExecMode is "edit".
''' O.K rejects a comma in either box, then copies both values back and closes with OK. Closing any
''' other way sets addExecMode to "cancel".
''' </summary>
Public Class frmAddEdit2

    Private Sub frmAddEdit2_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' addExecMode は "add" か "edit"。修正のときは今の値を表示する
        If addExecMode = "edit" Then Me.Text = "アドレス修正"
        TextBox1.Text = addExecName
        TextBox2.Text = addExecAddress
    End Sub

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' address.txt は「アドレス,氏名」の形なので、どちらにもカンマは使えない
        If InStr(TextBox1.Text, ",") > 0 Or InStr(TextBox2.Text, ",") > 0 Then
            MessageBox.Show("氏名とアドレスにカンマ（,）は使えません。", "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If
        addExecName = TextBox1.Text
        addExecAddress = TextBox2.Text
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub frmAddEdit2_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        ' キャンセルボタンでもウィンドウの×でも、O.K 以外は取り消し
        If Me.DialogResult <> DialogResult.OK Then addExecMode = "cancel"
    End Sub

End Class
