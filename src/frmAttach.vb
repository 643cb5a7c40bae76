Imports System.IO
Public Class frmAttach

    Private Sub frmAttach_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' FilterNode は呼び出し元で選択中ノードのツリーパス
        Label2.Text = FilterNode
    End Sub

    '保存先フォルダの参照
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        If FolderBrowserDialog1.ShowDialog(Me) = DialogResult.OK Then
            TextBox1.Text = FolderBrowserDialog1.SelectedPath
        End If
    End Sub

    '抽出
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim saveDir As String = TextBox1.Text
        ' An empty or nonexistent folder stops here before any mail is read.
        If saveDir = "" OrElse Not Directory.Exists(saveDir) Then
            MessageBox.Show("保存先フォルダを指定して下さい。　　", "インフォメーション", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        ' ルートのタグは "root" なので、メールフォルダ全体を対象にする
        Dim targetFiles As New ArrayList
        ' NodeSelect finds the node for the FilterNode path in the main tree. Its Tag is either a
        ' folder path or "root".
        Dim srcDir As String = CStr(NodeSelect(FilterNode, frm1.TreeView1.Nodes).Tag)
        If srcDir = "root" Then
            ' For the root, GetAllFiles collects mail from MailPath and below. Otherwise
            ' GetFolderFiles uses only the chosen folder's path.
            GetAllFiles(MailPath, "*.eml", targetFiles)
        Else
            GetFolderFiles(srcDir, "*.eml", targetFiles)
        End If

        ' ReadMail は添付ファイルを第３引数のフォルダに書き出す
        Cursor.Current = Cursors.WaitCursor
        Dim retObj As Object
        Dim fileCount As Integer = 0
        For Each emlFile As String In targetFiles
            ' The count rises only when ReadMail returns an array. Each element starting with
            ' "File: " counts as one extracted attachment, summed over all mail files.
            retObj = bobj.ReadMail(emlFile, "nobody:", saveDir)
            If IsArray(retObj) Then
                For Each retString As String In retObj
                    If retString.StartsWith("File: ") Then fileCount += 1
                Next
            End If
        Next
        Cursor.Current = Cursors.Default

        MessageBox.Show(fileCount & " 個の添付ファイルを抽出しました。　　", "インフォメーション", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Me.Close()
    End Sub

End Class
