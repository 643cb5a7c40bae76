' 起動パスワード入力画面
' frmMain_Load が retSecPass を空にしてから開く。optSecPass には復号済みのパスワードが入っている。
Public Class frmSecPass

    'O.K：一致すれば起動を続ける。違う場合は知らせて入力し直してもらう
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' An ordinal, case-sensitive match, so an empty entry passes only when optSecPass is empty
        ' too.
        If TextBox1.Text = optSecPass Then
            ' retSecPass is set before Close because Close raises Closed, whose handler turns any
            ' other value into "cancel".
            retSecPass = "ok"
            Me.Close()
        Else
            MessageBox.Show("パスワードが違います。　　", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' The dialog stays open for another try, with no limit on how many tries are made.
            TextBox1.Text = ""
            TextBox1.Focus()
        End If
    End Sub

    'キャンセル
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    ' O.K 以外で閉じた場合（キャンセル、ウィンドウの×）はすべて "cancel"。frmMain_Load が終了させる。
    Private Sub frmSecPass_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        If retSecPass <> "ok" Then
            retSecPass = "cancel"
        End If
    End Sub

End Class
