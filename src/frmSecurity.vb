' 起動パスワード設定画面（環境設定から開く）
' O.K で optSecPass と optSecurity = "on" を設定する。保存（暗号化）は環境設定の O.K が行う。
' キャンセルではどちらも変えない。
Public Class frmSecurity

    'O.K
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' An empty or mismatched entry keeps the dialog open, so this dialog never sets
        ' optSecurity to "on" with an empty password.
        If TextBox1.Text = "" Or TextBox1.Text <> TextBox2.Text Then
            MessageBox.Show("パスワードを入力し、確認欄にも同じパスワードを入力して下さい。　　", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        optSecPass = TextBox1.Text
        optSecurity = "on"
        Me.Close()
    End Sub

    'キャンセル
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

End Class
