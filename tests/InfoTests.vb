' Tests attachment extraction and the mail and folder property dialogs against files written on
' disk. Each test runs on the AppHost thread, starts the main window on an empty store, writes
' .eml files into the mail folders, selects a tree node and clicks a menu item. Answers for the
' modal windows are queued with OnDialog or OnMessage before the click, since PerformClick returns
' only after those windows close. The test then checks the files, message texts or text box
' contents.
Imports System.Text

Public Class InfoTests

    ' Message-ID を名前にしたメール。files の名前ごとに "hello" の添付を付ける。
    Private Shared Sub WriteMail(ByVal dir As String, ByVal id As String, ByVal ParamArray files() As String)
        ' Headers carry a fixed date and an encoded Subject, which MailPropertiesShowSelectedMail
        ' expects in its fourth and first boxes.
        Dim s = "Message-Id: " & id & vbCrLf & "Date: Fri, 5 Mar 2010 14:07:09 +0900" & vbCrLf &
            "From: Taro <taro@example.jp>" & vbCrLf & "To: hanako@example.jp" & vbCrLf &
            "Subject: =?ISO-2022-JP?B?GyRCMnE1RBsoQg==?=" & vbCrLf & "MIME-Version: 1.0" & vbCrLf
        ' With no names the mail is a single text part, so it has no attachment.
        If files.Length = 0 Then
            s &= "Content-Type: text/plain; charset=us-ascii" & vbCrLf & vbCrLf & "no attachment" & vbCrLf
        Else
            s &= "Content-Type: multipart/mixed; boundary=""b1""" & vbCrLf & vbCrLf & "--b1" & vbCrLf &
                "Content-Type: text/plain; charset=us-ascii" & vbCrLf & vbCrLf & "see files" & vbCrLf
            For Each name In files
                ' Each name becomes its own base64 part with both name and filename set, all
                ' holding the same content.
                s &= "--b1" & vbCrLf & "Content-Type: text/plain; name=""" & name & """" & vbCrLf &
                    "Content-Disposition: attachment; filename=""" & name & """" & vbCrLf &
                    "Content-Transfer-Encoding: base64" & vbCrLf & vbCrLf & "aGVsbG8=" & vbCrLf
            Next
            s &= "--b1--" & vbCrLf
        End If
        ' Named by Message-ID plus .eml, the same path frmMailInfo rebuilds; dir must already
        ' exist, as File.WriteAllText does not create it.
        File.WriteAllText(Path.Combine(dir, id & ".eml"), s, Encoding.GetEncoding(932))
    End Sub

    ' 開いているフォーム dlg のテキストボックス 1..n の内容
    Private Shared Function Boxes(ByVal dlg As Form, ByVal n As Integer) As String()
        ' Looks boxes up by name among the form's direct controls only; a missing name gives
        ' Nothing and the Text call throws.
        Return Enumerable.Range(1, n).Select(Function(i) dlg.Controls("TextBox" & i).Text).ToArray()
    End Function

    <Fact>
    Public Sub ExtractAttachmentsOfFolderAndOfRoot()
        Run(Sub()
                Dim f = StartFresh()
                Dim inbox = Path.Combine(ExePath, "mail", "!!!受信箱")
                WriteMail(inbox, "1.taro@example.jp", "a.txt", "b.txt")
                WriteMail(inbox, "2.taro@example.jp", "c.txt")
                WriteMail(inbox, "3.taro@example.jp")
                WriteMail(Path.Combine(ExePath, "mail", "!!!送信箱"), "4.me@example.jp", "d.txt")
                Dim outDir = Path.Combine(Path.GetTempPath(), "vmgViewer.Tests.attach")
                ' Runs the inbox node first, then the root node; the inbox holds 2+1+0 = 3
                ' attachments, and the root run also takes d.txt from the outbox, giving 4.
                For Each node In {f.TreeView1.Nodes(0).Nodes(0), f.TreeView1.Nodes(0)}
                    ' Emptied before each pass, so the final listing shows only what the root run
                    ' wrote.
                    If Directory.Exists(outDir) Then Directory.Delete(outDir, True)
                    Directory.CreateDirectory(outDir)
                    f.TreeView1.SelectedNode = node
                    OnDialog(Sub(dlg)
                                 dlg.Controls("TextBox1").Text = outDir
                                 ' BeginInvoke lets the click run after the ticker's Tick handler
                                 ' has returned.
                                 dlg.BeginInvoke(New Action(AddressOf CType(dlg.Controls("Button1"), Button).PerformClick))
                             End Sub)
                    ' Queued second, so it answers the information box that follows the folder
                    ' dialog.
                    OnMessage(DialogResult.OK)
                    f.menuAttach.PerformClick()
                Next
                Assert.Equal({"a.txt", "b.txt", "c.txt", "d.txt"}, Directory.GetFiles(outDir).Select(Function(p) Path.GetFileName(p)).OrderBy(Function(p) p).ToArray())
                Assert.Equal({"インフォメーション: 3 個の添付ファイルを抽出しました。　　", "インフォメーション: 4 個の添付ファイルを抽出しました。　　"}, Messages.Where(Function(m) m.StartsWith("インフォメーション")).ToArray())
                f.Close()
            End Sub)
    End Sub

    <Fact>
    Public Sub MailPropertiesShowSelectedMail()
        Run(Sub()
                Dim f = StartFresh()
                Dim inbox = Path.Combine(ExePath, "mail", "!!!受信箱")
                WriteMail(inbox, "1.taro@example.jp", "a.txt", "b.txt")
                f.TreeView1.SelectedNode = f.TreeView1.Nodes(0).Nodes(0)
                f.menuRebuild.PerformClick()
                Dim shown As String() = Nothing
                OnDialog(Sub(dlg)
                             shown = Boxes(dlg, 10)
                             dlg.Close()
                         End Sub)
                f.menu2Propaty.PerformClick()
                Console.WriteLine("frmMailInfo: " & String.Join(" | ", shown))
                Dim eml = Path.Combine(inbox, "1.taro@example.jp.eml")
                ' The size is the file length formatted with thousands separators and the unit
                ' appended. The last box must equal the .eml path, which ties frmMailInfo's
                ' rebuilt path to where WriteMail put the file.
                Assert.Equal({"会議", "Taro <taro@example.jp>", "hanako@example.jp", "Fri, 5 Mar 2010 14:07:09 +0900",
                              Format(New FileInfo(eml).Length, "##,##0") & " バイト", "1.taro@example.jp", "受信箱", "0", "a.txt,b.txt", eml}, shown)
                f.Close()
            End Sub)
    End Sub

    <Fact>
    Public Sub FolderPropertiesShowIndexAndIni()
        Run(Sub()
                Dim f = StartFresh()
                Dim inbox = Path.Combine(ExePath, "mail", "!!!受信箱")
                WriteMail(inbox, "1.taro@example.jp", "a.txt")
                WriteMail(inbox, "2.taro@example.jp")
                ' Three lines; the expected values show the second and third in boxes 5 and 6, and
                ' the count of the two mails in box 3.
                File.WriteAllLines(Path.Combine(inbox, "Folder.ini"), {"1", "2", "3"})
                f.TreeView1.SelectedNode = f.TreeView1.Nodes(0).Nodes(0)
                f.menuRebuild.PerformClick()
                Dim shown As String() = Nothing
                OnDialog(Sub(dlg)
                             shown = Boxes(dlg, 6)
                             dlg.Close()
                         End Sub)
                f.menu4Propaty.PerformClick()
                Console.WriteLine("frmFolderInfo: " & String.Join(" | ", shown))
                Assert.Equal({"受信箱", inbox, "2 件", "はい", "2", "3"}, shown)
                f.Close()
            End Sub)
    End Sub

End Class
