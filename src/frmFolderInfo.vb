Imports System.IO
Imports System.Text
Public Class frmFolderInfo

    Private Sub frmFolderInfo_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The selected node's Tag is either a real folder path or "root".
        Dim folder As String = CStr(frm1.TreeView1.SelectedNode.Tag)
        Dim idxFiles As New ArrayList

        ' ルートのタグは "root"：メールフォルダ全体のメール数を数える
        If folder = "root" Then
            folder = MailPath
            ' For the root, every Folder.idx below MailPath is counted, so the total covers all
            ' folders.
            GetAllFiles(folder, "Folder.idx", idxFiles)
        Else
            GetFolderFiles(folder, "Folder.idx", idxFiles)
        End If
        ' Folder.idx はメール１通につき１行
        Dim mailCount As Integer = 0
        For Each idxFile As String In idxFiles
            ' The mail count is the number of lines, so an empty index adds 0.
            mailCount += File.ReadAllLines(idxFile, Encoding.GetEncoding(932)).Length
        Next

        TextBox1.Text = frm1.TreeView1.SelectedNode.Text
        ' For the root this shows MailPath, since folder was replaced above.
        TextBox2.Text = folder
        TextBox3.Text = mailCount & " 件"

        ' Folder.ini：１行目 展開フラグ、２行目 フォルダ番号、３行目 アイコン番号
        Dim iniFile As String = Path.Combine(folder, "Folder.ini")
        ' A missing Folder.ini leaves TextBox4 to TextBox6 unchanged, and a shorter file fills
        ' only the lines it has. A flag of "1" shows はい, and anything else shows いいえ.
        If File.Exists(iniFile) Then
            Dim iniLines() As String = File.ReadAllLines(iniFile, Encoding.GetEncoding(932))
            If iniLines.Length > 0 Then TextBox4.Text = IIf(iniLines(0) = "1", "はい", "いいえ")
            If iniLines.Length > 1 Then TextBox5.Text = iniLines(1)
            If iniLines.Length > 2 Then TextBox6.Text = iniLines(2)
        End If
    End Sub

End Class
