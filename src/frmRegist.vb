Imports System.Reflection

' ユーザー登録画面
' 受け付けるのは frmMain_Load が登録済みと認めるものだけ（メールアドレスが空でなく、登録コードが
' そのアドレスのコードと一致し、試用版の2組でないこと）。その時だけ設定を保存して optRegist を "ON" にする。
Public Class frmRegist

    '登録
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' The address and code are read here, but the user name (TextBox1) is only read when
        ' saving, so it takes no part in the check and may be empty.
        Dim optMail As String = TextBox2.Text
        Dim optRegCode As String = TextBox3.Text
        Dim accepted As Boolean = False

        ' An empty address is refused at once; otherwise the code passes only when it equals the
        ' string toratora returns for that address.
        If optMail <> "" Then
            accepted = (optRegCode = toratora(optMail))
            ' These checks run after the match, so they turn a matching trial pair back to
            ' refused.
            If optMail = "trial1@mail.example" And optRegCode = "1627-8858" Then accepted = False
            If optMail = "trial2@mail.example" And optRegCode = "2134-8396" Then accepted = False
        End If

        If Not accepted Then
            MessageBox.Show("メールアドレスまたは登録コードが正しくありません。　　", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        ' All three values go under the executing assembly's name in section "Settings", and only
        ' after the check has passed.
        SaveSetting(Assembly.GetExecutingAssembly().GetName().Name, "Settings", "UserName", TextBox1.Text)
        SaveSetting(Assembly.GetExecutingAssembly().GetName().Name, "Settings", "MailAddress", optMail)
        SaveSetting(Assembly.GetExecutingAssembly().GetName().Name, "Settings", "RegistCode", optRegCode)
        ' optRegist becomes "ON" only after the three values are saved.
        optRegist = "ON"
        MessageBox.Show("ユーザー登録が完了しました。　　", "インフォメーション", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Me.Close()
    End Sub

    'キャンセル
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

End Class
