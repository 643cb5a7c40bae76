' バージョン情報画面
' バージョンは frmMain_Closed と同じく実行ファイルのファイルバージョンを読む。
Public Class frmAbout

    Private Sub frmAbout_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Shows the file version of the running executable's file, not the assembly version
        ' attribute.
        Label2.Text = "バージョン " & FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly().Location).FileVersion
    End Sub

    'O.K
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Close()
    End Sub

End Class
