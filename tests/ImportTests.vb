''' <summary>
''' Import, index, sorting rules and search: the jobs that read mail through the BASP21
''' replacement. The mail files are made here.
''' </summary>
Public Class ImportTests

    ' 2通入りの .vmg（2通目は SMS）
    Private Const Vmg As String = "BEGIN:VMSG
VERSION:1.1
X-IRMC-STATUS:READ
X-IRMC-BOX:INBOX
X-JPG-FOLDERNO:0
BEGIN:VCARD
VERSION:2.1
EMAIL:taro@example.jp
END:VCARD
BEGIN:VENV
BEGIN:VCARD
VERSION:2.1
EMAIL:me@example.jp
END:VCARD
BEGIN:VENV
BEGIN:VBODY
Date: Fri, 5 Mar 2010 14:07:09 +0900
From: taro@example.jp
Subject: =?ISO-2022-JP?B?GyRCMnE1RBsoQg==?=
Content-Type: text/plain; charset=Shift_JIS

明日の会議は十時からです。
END:VBODY
END:VENV
END:VENV
END:VMSG
BEGIN:VMSG
VERSION:1.1
X-IRMC-STATUS:READ
X-IRMC-BOX:INBOX
X-IRMC-TYPE:SMS
BEGIN:VCARD
VERSION:2.1
TEL:09012345678
END:VCARD
BEGIN:VENV
BEGIN:VCARD
VERSION:2.1
TEL:09087654321
END:VCARD
BEGIN:VENV
BEGIN:VBODY
Date: Sat, 6 Mar 2010 09:30:00 +0900

駅に着きました
END:VBODY
END:VENV
END:VENV
END:VMSG
"

    ' JIS の件名（折り返し）、base64 の本文、添付1つ
    Private Const MailA As String = "From: =?ISO-2022-JP?B?GyRCOzNFREJATzobKEI=?= <taro@example.jp>
To: me@example.jp
Subject: =?ISO-2022-JP?B?GyRCMnE1RCROGyhC?=
 =?ISO-2022-JP?B?GyRCJCpDTiRpJDsbKEI=?=
Date: Fri, 5 Mar 2010 14:07:09 +0900
Message-ID: <a1@example.jp>
MIME-Version: 1.0
Content-Type: multipart/mixed; boundary=""XYZ""

--XYZ
Content-Type: text/plain; charset=ISO-2022-JP
Content-Transfer-Encoding: base64

GyRCTEBGfCROMnE1RCRPPT07fiQrJGkkRyQ5ISMbKEINCg==
--XYZ
Content-Type: image/jpeg; name=""=?ISO-2022-JP?B?GyRCPEw/PxsoQi5qcGc=?=""
Content-Disposition: attachment
Content-Transfer-Encoding: base64

/9j/4EpGSUY=
--XYZ--
"

    ' 生の Shift_JIS の件名、quoted-printable の本文
    Private Const MailB As String = "From: hanako@example.jp
Subject: お昼ごはん
Date: Sat, 6 Mar 2010 12:00:00 +0900
Content-Type: text/plain; charset=Shift_JIS
Content-Transfer-Encoding: quoted-printable

=89=77=91=4F=82=CC=83=4A=83=74=83=46=82=C5=91=D2=82=C1=82=C4=82=A2=82=DC=
=82=B7=81=42
See you at noon.
"

    ' ダイジェスト（X-JPG-DIGESTDATA の後に BEGIN:VCARD が来ない）
    Private Const Digest As String = "BEGIN:VMSG
VERSION:1.1
X-IRMC-STATUS:READ
X-IRMC-BOX:INBOX
X-JPG-MSGTYPE:DIGEST
X-JPG-DIGESTDATA:1
BEGIN:VENV
BEGIN:VENV
BEGIN:VBODY
Date: Sun, 7 Mar 2010 08:00:00 +0900

おはよう
END:VBODY
END:VENV
END:VENV
END:VMSG
"

    ' Vmg の 2 通目（SMS）だけ
    Private Shared ReadOnly Sms As String = Vmg.Substring(Vmg.LastIndexOf("BEGIN:VMSG"))

    ''' <summary>
    ''' Every input file, index and body is written and read as code page 932 (Shift_JIS).
    ''' </summary>
    Private Shared ReadOnly Sjis As Text.Encoding = Text.Encoding.GetEncoding(932)

    ' 入力ファイルを一時フォルダに作る（名前, 中身, 名前, 中身, ...）
    Private Shared Function MakeFiles(ByVal ParamArray files() As String) As String
        Dim dir = Path.Combine(Path.GetTempPath(), "vmgViewer.Tests.input")
        ' The folder is emptied and made again on every call, so an import sees only the files of
        ' this call.
        If Directory.Exists(dir) Then Directory.Delete(dir, True)
        Directory.CreateDirectory(dir)
        ' Arguments come in name, content pairs; with an odd count the last files(i + 1) is out of
        ' range and throws.
        For i = 0 To files.Length - 1 Step 2
            ' Each LF in the content is replaced by CRLF before the file is written.
            File.WriteAllText(Path.Combine(dir, files(i)), files(i + 1).Replace(vbLf, vbCrLf), Sjis)
        Next
        Return dir
    End Function

    Private Shared ReadOnly Property Inbox() As String
        Get
            Return Path.Combine(ExePath, "mail", "!!!受信箱")
        End Get
    End Property

    Private Shared Function Column(ByVal f As frmMain, ByVal c As Integer) As String()
        ' The text of subitem c for every row in display order: the tests read column 1 as the
        ' subject, 2 as the sender, 4 as the date and 9 as the attachment name.
        Return f.ListView1.Items.Cast(Of ListViewItem).Select(Function(it) it.SubItems(c).Text).ToArray()
    End Function

    ' act を走らせ、seconds 秒で終わらなければ打ち切って True を返す（止まった取り込みで
    ' テストが終わらなくならないように）
    Private Shared Function WithinSeconds(ByVal seconds As Integer, ByVal act As Action) As Boolean
        ' The thread is captured here because the timer callback runs on a pool thread, and Abort
        ' must target the UI thread running act.
        Dim ui = Threading.Thread.CurrentThread
        Dim cut = False
        Using New Threading.Timer(Sub()
                                      cut = True
                                      ui.Abort()
                                  End Sub, Nothing, seconds * 1000, Threading.Timeout.Infinite)
            Try
                act()
            Catch ex As Threading.ThreadAbortException
                ' Without ResetAbort the abort would be raised again at the end of the Catch and
                ' end the test thread; cut tells the caller the import was stopped rather than
                ' finished.
                Threading.Thread.ResetAbort()
            End Try
        End Using
        Return cut
    End Function

    ' ファイル／フォルダの選択画面で OK（開く）を押す
    Private Shared Sub ClickOk(ByVal dlg As Form)
        ' A dialog without an AcceptButton gives Nothing here, and PerformClick then throws.
        CType(dlg.AcceptButton, Button).PerformClick()
    End Sub

    ' メールを取り込む（ファイル > ファイルを開く、フォルダ指定）
    Private Shared Sub ImportFolder(ByVal f As frmMain, ByVal ParamArray files() As String)
        f.FolderBrowserDialog1.SelectedPath = MakeFiles(files)
        ' The answers follow the order in which the import opens its windows: Yes for folder
        ' import (the .vmg test answers No and sets a file name instead), OK in the folder dialog,
        ' then OK to the message that follows.
        OnMessage(DialogResult.Yes)
        OnDialog(AddressOf ClickOk)
        OnMessage(DialogResult.OK)
        f.menuOpen.PerformClick()
    End Sub

    ' メールを取り込み済みの受信箱で始める
    Private Shared Function StartWithMails(ByVal ParamArray files() As String) As frmMain
        Dim f = StartFresh()
        ImportFolder(f, files)
        Return f
    End Function

    ' 振り分けルール「From に taro を含むものは 仕事 へ」を置き、その振り分け先を返す
    Private Shared Function WorkRule() As String
        Dim work = Path.Combine(ExePath, "mail", "仕事")
        Directory.CreateDirectory(work)
        ' The new folder gets an empty Folder.idx, as the other mail folders have.
        File.WriteAllText(Path.Combine(work, "Folder.idx"), "")
        ' One rule line: target folder, header, word and an empty fourth field, separated by tabs.
        File.WriteAllText(Path.Combine(ExePath, "mail", "filter.def"), "仕事" & vbTab & "From" & vbTab & "taro" & vbTab & vbCrLf, Sjis)
        Return work
    End Function

    Private Shared Sub AssertTaroMovedTo(ByVal f As frmMain, ByVal work As String)
        ' Only MailB stays listed in the inbox.
        Assert.Equal({"お昼ごはん"}, Column(f, 1))
        ' The moved file keeps its stored name: the UTC send time, then the sender. Fri 14:07:09
        ' +0900 is 05:07:09 UTC, which gives 20100305050709.
        Assert.Equal({"20100305050709.taro@example.jp.eml"}, Directory.GetFiles(work, "*.eml").Select(Function(m) Path.GetFileName(m)).ToArray())
        ' The target folder's index gains exactly one line, for the moved mail.
        Assert.Single(File.ReadAllLines(Path.Combine(work, "Folder.idx")))
    End Sub

    <Fact>
    Public Sub ImportVmgFilesLandInInbox()
        Run(Sub()
                ' 2 通の後に、日付に注釈の付いた SMS、日付のない SMS、vCard の続かないダイジェスト
                Dim dir = MakeFiles("phone.vmg", Vmg & Sms.Replace("09:30:00 +0900", "10:00:00 +0900 (JST)") & Sms.Replace("Date: Sat, 6 Mar 2010 09:30:00 +0900" & vbLf, "").Replace("09012345678", "09011112222") & Digest)
                Dim f = StartFresh()
                f.OpenFileDialog1.FileName = Path.Combine(dir, "phone.vmg")
                OnMessage(DialogResult.No)
                OnDialog(AddressOf ClickOk)
                OnMessage(DialogResult.OK)
                ' 日付の読めない 1 通を読み飛ばす警告（打ち切られた取り込みのエラー表示にも答える）
                OnMessage(DialogResult.OK)
                OnMessage(DialogResult.OK)
                ' The import runs synchronously inside PerformClick on this thread, so only
                ' WithinSeconds' timer can stop it.
                Dim cut = WithinSeconds(10, AddressOf f.menuOpen.PerformClick)
                Assert.False(cut, "取り込みが終わらない")
                ' Skip(3) passes over the first three windows answered, so this requires exactly
                ' one more window: the warning.
                Assert.Equal({"警告: " & Path.Combine(dir, "phone.vmg") & "の読み込み中にエラーが発生しました。　　" & vbCrLf & "読み飛ばして処理を継続します。"}, Messages.Skip(3))
                Dim mails = Directory.GetFiles(Inbox, "*.eml").Select(Function(m) Path.GetFileName(m)).OrderBy(Function(m) m).ToArray()
                ' 09:30 +0900 is 00:30 UTC, which gives 20100306003000, and the SMS sender is its
                ' phone number at mail.example; the SMS with no Date gets 00010101000000. The SMS
                ' with the (JST) date is skipped with the warning and the digest adds no file, so
                ' there are three files.
                Assert.Equal({"00010101000000.09011112222@mail.example.eml", "20100305050709.taro@example.jp.eml", "20100306003000.09012345678@mail.example.eml"}, mails)
                For Each m In mails
                    Dim lines = File.ReadAllLines(Path.Combine(Inbox, m), Sjis)
                    ' Each stored mail starts with two lines the import adds: a Message-Id equal
                    ' to the file name without .eml, and a status of 0.
                    Assert.Equal("Message-Id: " & Path.GetFileNameWithoutExtension(m), lines(0))
                    Assert.Equal("X-vmgViewer-Status: 0", lines(1))
                Next
                Assert.Equal(3, File.ReadAllLines(Path.Combine(Inbox, "Folder.idx")).Length)
                ' The rows follow the sorted file names; an SMS has no subject and its sender is
                ' the number in angle brackets, and the dateless one shows an empty date.
                Assert.Equal({"(No Subject)", "会議", "(No Subject)"}, Column(f, 1))
                Assert.Equal({"<09011112222>", "taro@example.jp", "<09012345678>"}, Column(f, 2))
                Assert.Equal({"", "Fri, 5 Mar 2010 14:07:09 +0900", "Sat, 6 Mar 2010 09:30:00 +0900"}, Column(f, 4))
                f.Close()
            End Sub)
    End Sub

    <Fact>
    Public Sub ImportEmlFolderDecodesHeadersAndAttachment()
        Run(Sub()
                ' c.eml の Date は末尾に注釈 (JST) が付き、日時として読めない
                Dim f = StartFresh()
                ' c.eml is MailB with another sender and a Date that has a trailing annotation.
                Dim dir = MakeFiles("a.eml", MailA, "b.eml", MailB, "c.eml", MailB.Replace("hanako", "jiro").Replace("+0900", "+0900 (JST)"))
                f.FolderBrowserDialog1.SelectedPath = dir
                ' Yes chooses folder import; the last OK answers the warning for c.eml.
                OnMessage(DialogResult.Yes)
                OnDialog(AddressOf ClickOk)
                OnMessage(DialogResult.OK)
                OnMessage(DialogResult.OK)
                f.menuOpen.PerformClick()
                ' c.eml だけが警告付きで読み飛ばされ、取り込みは続く
                Assert.Equal({"警告: " & Path.Combine(dir, "c.eml") & "の読み込み中にエラーが発生しました。　　" & vbCrLf & "読み飛ばして処理を継続します。"}, Messages.Skip(3))
                Assert.Equal({"会議のお知らせ", "お昼ごはん"}, Column(f, 1))
                ' The From display name is MIME-encoded in MailA and shown decoded; MailB's From
                ' is a bare address.
                Assert.Equal({"山田太郎 <taro@example.jp>", "hanako@example.jp"}, Column(f, 2))
                ' Column 9 holds the decoded attachment name, and it is empty for MailB, which has
                ' no attachment.
                Assert.Equal({"写真.jpg", ""}, Column(f, 9))
                f.ListView1.Items(0).Selected = True
                Pump()
                Assert.Equal("写真.jpg", f.ListView2.Items(0).Text)
                ' Selecting the row writes the body to html/html.htm; it is decoded from HTML
                ' entities before the text is searched.
                Assert.Contains("明日の会議は十時からです。", Net.WebUtility.HtmlDecode(File.ReadAllText(Path.Combine(ExePath, "html", "html.htm"), Sjis)))
                f.Close()
            End Sub)
    End Sub

    <Fact>
    Public Sub DroppedEmlSameNameGoesToDuplicates()
        Run(Sub()
                ' a2.eml has the same content as a.eml, so both give the same stored name.
                Dim dir = MakeFiles("a.eml", MailA, "a2.eml", MailA)
                Dim f = StartFresh()
                ' The drop goes to the folder selected in the tree, here the inbox.
                f.TreeView1.SelectedNode = f.TreeView1.Nodes(0).Nodes(0)
                OnMessage(DialogResult.OK)
                OnMessage(DialogResult.OK)
                Dim data As New DataObject(DataFormats.FileDrop, {Path.Combine(dir, "a.eml"), Path.Combine(dir, "a2.eml")})
                ' The handler is called directly with a FileDrop list of full paths, as a drop
                ' from a file manager delivers it.
                CallPrivate(f, "ListView1_DragDrop", f.ListView1, New DragEventArgs(data, 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy))
                Assert.Equal({"会議のお知らせ"}, Column(f, 1))
                ' The second copy lands in !重複メール under the inbox, with its own one-line index.
                Assert.Single(Directory.GetFiles(Path.Combine(Inbox, "!重複メール"), "*.eml"))
                Assert.Equal(1, File.ReadAllLines(Path.Combine(Inbox, "!重複メール", "Folder.idx")).Length)
                ' The tree's second level still holds only the three standard folders, because the
                ' duplicates folder is a child of the inbox.
                Assert.Equal({"受信箱", "送信箱", "ごみ箱"}, f.TreeView1.Nodes(0).Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text))

                ' 空にした !重複メール が残る受信箱へ、b.eml、日付のない c.eml、読めない日付の d.eml
                Dim dup = f.TreeView1.Nodes(0).Nodes(0).Nodes(0)
                f.TreeView1.SelectedNode = dup
                f.menu2SelAll.PerformClick()
                ' Deleting every mail empties !重複メール, but the folder itself stays.
                f.menu2Delete.PerformClick()
                f.TreeView1.SelectedNode = f.TreeView1.Nodes(0).Nodes(0)
                ' c.eml is MailA with no Date line, and d.eml is MailB with another sender and an
                ' annotated Date.
                dir = MakeFiles("b.eml", MailB, "c.eml", MailA.Replace("Date: Fri, 5 Mar 2010 14:07:09 +0900" & vbLf, ""), "d.eml", MailB.Replace("hanako", "jiro").Replace("+0900", "+0900 (JST)"))
                OnMessage(DialogResult.OK)
                OnMessage(DialogResult.OK)
                data = New DataObject(DataFormats.FileDrop, {"b.eml", "c.eml", "d.eml"}.Select(Function(n) Path.Combine(dir, n)).ToArray())
                CallPrivate(f, "ListView1_DragDrop", f.ListView1, New DragEventArgs(data, 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy))
                ' 日付のない c.eml は b.eml の日付を引き継がず、d.eml は警告して読み飛ばす
                Assert.Equal({"00010101000000.taro@example.jp.eml", "20100305050709.taro@example.jp.eml", "20100306030000.hanako@example.jp.eml"}, Directory.GetFiles(Inbox, "*.eml").Select(Function(m) Path.GetFileName(m)).OrderBy(Function(m) m))
                Assert.Equal("警告: " & Path.Combine(dir, "d.eml") & "の読み込み中にエラーが発生しました。　　" & vbCrLf & "読み飛ばして処理を継続します。", Messages.Last())
                ' 前からあった !重複メール はフォルダもツリーの枝も残る
                Assert.True(Directory.Exists(Path.Combine(Inbox, "!重複メール")))
                ' Same checks that the node object is kept, not rebuilt.
                Assert.Same(dup, f.TreeView1.Nodes(0).Nodes(0).Nodes(0))
                f.Close()
            End Sub)
    End Sub

    <Fact>
    Public Sub RebuildAndReindexByDateRewriteFolderIdx()
        Run(Sub()
                Dim f = StartWithMails("b.eml", MailB, "a.eml", MailA)
                ' 読めないファイルを受信箱に置き、索引を空にする
                File.WriteAllText(Path.Combine(Inbox, "broken.eml"), "not a mail" & vbCrLf)
                File.WriteAllText(Path.Combine(Inbox, "Folder.idx"), "")
                OnMessage(DialogResult.OK)
                ' Rebuild moves broken.eml, which has no headers, to the error folder beside the
                ' exe and rewrites Folder.idx with one line for each readable mail.
                f.menuRebuild.PerformClick()
                Dim errorDir = Path.Combine(ExePath, "error")
                Assert.True(File.Exists(Path.Combine(errorDir, "broken.eml")))
                ' ResetStore does not remove the error folder, so the test removes it.
                Directory.Delete(errorDir, True)
                Assert.Equal(2, File.ReadAllLines(Path.Combine(Inbox, "Folder.idx")).Length)
                ' 送信日付で整理: 日付順でない索引を Message-Id（送信日時）順に作り直す
                Dim idx = Path.Combine(Inbox, "Folder.idx")
                ' The lines are reversed so the index is no longer in date order before the
                ' reorder.
                File.WriteAllLines(idx, File.ReadAllLines(idx, Sjis).Reverse(), Sjis)
                OnMessage(DialogResult.Yes)
                f.menu4Repare.PerformClick()
                ' MailA (Mar 5) now comes before MailB (Mar 6).
                Assert.Equal({"会議のお知らせ", "お昼ごはん"}, Column(f, 1))
                f.Close()
            End Sub)
    End Sub

    <Fact>
    Public Sub OpenFolderListsItsIndex()
        Run(Sub()
                Dim f = StartWithMails("a.eml", MailA, "b.eml", MailB)
                ' Nodes(1) is the send box, which the import leaves empty.
                f.TreeView1.SelectedNode = f.TreeView1.Nodes(0).Nodes(1)
                Assert.Empty(Column(f, 1))
                f.TreeView1.SelectedNode = f.TreeView1.Nodes(0).Nodes(0)
                Assert.Equal({"会議のお知らせ", "お昼ごはん"}, Column(f, 1))
                Assert.Equal({"656", "352"}, Column(f, 5))
                ' 送信箱の索引を別のプログラムが開いたまま（読めない）でも、開いて落ちない
                Using New FileStream(Path.Combine(ExePath, "mail", "!!!送信箱", "Folder.idx"), FileMode.Open, FileAccess.ReadWrite, FileShare.None)
                    f.TreeView1.SelectedNode = f.TreeView1.Nodes(0).Nodes(1)
                End Using
                f.TreeView1.SelectedNode = f.TreeView1.Nodes(0).Nodes(0)
                Assert.Equal({"会議のお知らせ", "お昼ごはん"}, Column(f, 1))
                f.Close()
            End Sub)
    End Sub

    <Fact>
    Public Sub SortingRuleMovesMatchingSender()
        Run(Sub()
                Dim f = StartWithMails("a.eml", MailA, "b.eml", MailB)
                Dim work = WorkRule()
                f.menuFilter.PerformClick()
                AssertTaroMovedTo(f, work)
                f.Close()
            End Sub)
    End Sub

    <Fact>
    Public Sub AutoFilterSortsAfterImport()
        Run(Sub()
                ResetStore()
                ' The setting is saved after ResetStore and before StartMain so the new window
                ' reads it; StartFresh would clear it, which is why the two are called separately.
                SaveSetting("vmgViewer", "Option", "AutoFilter", "1")
                Dim f = StartMain()
                ' The rule must exist before the import for the automatic sorting to use it.
                Dim work = WorkRule()
                ImportFolder(f, "a.eml", MailA, "b.eml", MailB)
                AssertTaroMovedTo(f, work)
                f.Close()
            End Sub)
    End Sub

    <Fact>
    Public Sub TrialImportStopsAtFiftyMails()
        Run(Sub()
                ' 51 通の SMS（1 分ずつ違う日時）を 1 つの .vmg に
                Dim f = StartWithMails("many.vmg", String.Concat(Enumerable.Range(0, 51).Select(Function(n) Sms.Replace("09:30:00", "10:" & n.ToString("00") & ":00"))))
                Assert.Equal(50, Directory.GetFiles(Inbox, "*.eml").Length)
                Assert.Equal(50, File.ReadAllLines(Path.Combine(Inbox, "Folder.idx")).Length)
                Assert.Contains(Messages, Function(m) m.StartsWith("通知: 試用版のため読み込みは最初の50件のみとなります。"))
                f.Close()
            End Sub)
    End Sub

    <Fact>
    Public Sub SearchFindsBodyWordAndSubjectWord()
        Run(Sub()
                Dim f = StartWithMails("a.eml", MailA, "b.eml", MailB, "sms.vmg", Sms)
                ' The root node is selected before the search window is opened.
                f.TreeView1.SelectedNode = f.TreeView1.Nodes(0)
                f.menuFind.PerformClick()
                Dim find = Module1.frm2
                ' 検索のスレッドは画面に触れず、件数は画面のスレッドで書かれる
                Dim ui = Threading.Thread.CurrentThread
                Dim offThread = 0
                ' Every change of the count label made from a thread other than the UI thread is
                ' counted, and the test expects none.
                AddHandler find.Label4.TextChanged, Sub() If Threading.Thread.CurrentThread IsNot ui Then offThread += 1
                Dim search = Function(word As String, target As RadioButton) As String()
                                 find.ComboBox2.Text = word
                                 target.Checked = True
                                 find.Button1.PerformClick()
                                 ' The loop keeps pumping messages while the search thread runs,
                                 ' so any work it hands to the UI thread gets done.
                                 While find.th.IsAlive
                                     Application.DoEvents()
                                 End While
                                 Return find.ListView1.Items.Cast(Of ListViewItem).Select(Function(it) it.Text).ToArray()
                             End Function
                ' The hits show RadioButton2 searching subjects and RadioButton3 searching bodies:
                ' 知らせ is in MailA's subject, and 着き and noon are only in bodies.
                Assert.Equal({"会議のお知らせ"}, search("知らせ", find.RadioButton2))
                Assert.Empty(search("カフェ", find.RadioButton2))
                ' 件名のない SMS
                Assert.Equal({"(No Subject)"}, search("着き", find.RadioButton3))
                Assert.Equal({"お昼ごはん"}, search("noon", find.RadioButton3))
                ' 結果を選ぶと本体がそのフォルダとメールを選ぶ
                find.ListView1.Items(0).Selected = True
                Pump()
                Assert.Equal("vmgViewer\受信箱", f.TreeView1.SelectedNode.FullPath)
                Assert.Equal({"お昼ごはん"}, f.ListView1.SelectedItems.Cast(Of ListViewItem)().Select(Function(i) i.SubItems(1).Text))
                ' 見つけた語は表示で強調される（SearchGene が Replace を使う）
                Pump()
                ' The word is wrapped in a span in html.htm, so the raw file is checked without
                ' decoding.
                Assert.Contains(">noon</span>", File.ReadAllText(Path.Combine(ExePath, "html", "html.htm"), Sjis))
                ' 手で置いたメール（X-vmgViewer-Status が無い）も見つかる
                File.WriteAllText(Path.Combine(Inbox, "copied.eml"), "From: jiro@example.jp" & vbCrLf & "Subject: memo" & vbCrLf & vbCrLf & "copied by hand" & vbCrLf, Sjis)
                Assert.Equal({"memo"}, search("memo", find.RadioButton2))
                Assert.Equal(0, offThread)
                find.Close()
                f.Close()
            End Sub)
    End Sub

End Class
