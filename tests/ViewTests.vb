Imports System.Drawing

''' <summary>
''' Reading mail: the list, the header box, the view (browser stand-in), the attachments under it,
''' paging, body font and printing. The mails are made here and indexed by the program
''' (ツール > インデックスの再構築).
''' </summary>
Public Class ViewTests

    ''' <summary>
    ''' Code page 932 is used both to write the test mails and to read back html.htm and html.css,
    ''' so assertions on Japanese text in those files rely on the same encoding on both sides.
    ''' </summary>
    Private Shared ReadOnly Sjis As System.Text.Encoding = System.Text.Encoding.GetEncoding(932)

    ' ドコモの差出人、本文に絵文字（晴れ）と HTML の特殊文字と URL。Mono の 932 は絵文字の
    ' バイトを読めないので、本文は UTF-8（base64）にする
    Friend Shared ReadOnly TextMail As String = "From: taro@docomo.ne.jp
To: me@example.jp
Subject: =?ISO-2022-JP?B?GyRCQDIkbBsoQg==?=
Date: Sat, 5 Mar 2010 14:07:09 +0900
Content-Type: text/plain; charset=UTF-8
Content-Transfer-Encoding: base64

" & Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes("今日は晴れ" & ChrW(&HE63E) & " a<b & c" & vbCrLf & "http://example.com/" & vbCrLf & "<http://example.com/a>" & vbCrLf)) & vbLf

    ' HTML の本文が cid: で画像を指し、添付は画像とテキストの2つ
    Friend Const PhotoMail As String = "From: hanako@example.jp
To: me@example.jp
Subject: photo
Date: Sun, 6 Mar 2010 09:00:00 +0900
Content-Type: multipart/related; boundary=""b1""

--b1
Content-Type: text/html; charset=Shift_JIS

<p>写真です</p><img src=""cid:p1@x"">
--b1
Content-Type: image/jpeg; name=""photo.jpg""
Content-Transfer-Encoding: base64
Content-ID: <p1@x>

/9j/4AAQ
--b1
Content-Type: text/plain; name=""memo.txt""
Content-Disposition: attachment; filename=""memo.txt""

memo
--b1--
"

    ' HTML の本文にスクリプトとイベント属性 (IE の innerHTML と同じく大文字のタグ)
    Private Const ScriptMail As String = "From: jiro@example.jp
Subject: script
Date: Mon, 7 Mar 2010 09:00:00 +0900
Content-Type: text/html; charset=Shift_JIS

<P ONCLICK=""alert(2)"">見出し</P><SCRIPT>alert(1)</SCRIPT>
"

    ' 受信箱にメールを置き、インデックスを再構築して受信箱を開く
    Friend Shared Function StartWithMails(ByVal ParamArray mails() As String) As frmMain
        Dim f = StartFresh()
        For i = 0 To mails.Length - 1
            File.WriteAllText(Path.Combine(ExePath, "mail", "!!!受信箱", "m" & i & "@test.eml"), ("Message-Id: m" & i & "@test" & vbLf & mails(i)).Replace(vbLf, vbCrLf), Sjis)
        Next
        ' The rebuild is clicked once, after every file is written, so a single pass indexes all
        ' the mails.
        f.menuRebuild.PerformClick()
        ' The first child of the root is the inbox, matching the tree order the first-start test
        ' checks.
        f.TreeView1.SelectedNode = f.TreeView1.Nodes(0).Nodes(0)
        Pump()
        Return f
    End Function

    ' 一覧の i 番目のメールだけを選ぶ
    Private Shared Sub ShowMail(ByVal f As frmMain, ByVal i As Integer)
        ' Clearing first keeps exactly one row selected; otherwise row i would be added to the
        ' previous selection.
        f.ListView1.SelectedItems.Clear()
        f.ListView1.Items(i).Selected = True
        Pump()
    End Sub

    Private Shared Function HtmlFile() As String
        Return File.ReadAllText(Path.Combine(ExePath, "html", "html.htm"), Sjis)
    End Function

    Private Shared Function ViewText(ByVal f As frmMain) As String
        ' The first child control's Text is taken as the page's rendered text, so checks against
        ' it see decoded entities and no markup.
        Return f.AxWebBrowser1.Controls(0).Text
    End Function

    <Fact>
    Public Sub ReadMailShowsHeaderBodyEmojiAndCidImage()
        Run(Sub()
                Dim f = StartWithMails(TextMail, PhotoMail, ScriptMail)
                ShowMail(f, 0)
                ' The header box puts four spaces between the paired fields.
                Assert.Contains("差出人: taro@docomo.ne.jp    宛先: me@example.jp", f.RichTextBox2.Text)
                Assert.Contains("件名: 晴れ    日時: Sat, 5 Mar 2010 14:07:09 +0900", f.RichTextBox2.Text)
                Dim html = HtmlFile()
                ' In the written HTML the emoji becomes an img under html\images, while < and & in
                ' the body are escaped to entities.
                Assert.Contains("今日は晴れ<img src='" & Path.Combine(ExePath, "html") & "\images\f89f.gif'> a&lt;b &amp; c", html)
                ' A bare URL line is wrapped in a link that opens a new window.
                Assert.Contains("<a href='http://example.com/' target='_blank'>http://example.com/</a>", html)
                ' 山括弧で囲んだ URL: 閉じ括弧 (&gt;) はリンクに入らない
                Assert.Contains("&lt;<a href='http://example.com/a' target='_blank'>http://example.com/a</a>&gt;", html)
                ' In the rendered text the entities are decoded back to < and &, and the emoji
                ' image adds no text.
                Assert.Contains("今日は晴れ a<b & c", ViewText(f))
                ' Ctrl pressed in the list and released in a dialog (Ctrl+O): the next mail still shows.
                CallPrivate(f, "ListView1_KeyDown", f.ListView1, New KeyEventArgs(Keys.ControlKey))
                ShowMail(f, 1)
                ' Both parts named in PhotoMail are listed, in their order in the message.
                Assert.Equal({"photo.jpg", "memo.txt"}, f.ListView2.Items.Cast(Of ListViewItem).Select(Function(it) it.Text).ToArray())
                ' The cid: reference is replaced by the full path of the extracted image under
                ' mail\attach\temp, in double quotes.
                Assert.Contains("<p>写真です</p><img src=""" & Path.Combine(ExePath, "mail", "attach", "temp", "photo.jpg") & """>", HtmlFile())
                Assert.Contains("写真です", ViewText(f))
                ' HTML の本文のスクリプトとイベント属性は、ブラウザが大文字で返しても止める
                ShowMail(f, 2)
                html = HtmlFile()
                ' The script element is renamed to noscript, so its text stays visible but does
                ' not run.
                Assert.Contains("<noscript>alert(1)</noscript>", html)
                ' The event attribute keeps its value but is prefixed with "no", so it is no
                ' longer an event handler.
                Assert.Contains("<P noONCLICK=""alert(2)"">", html)
                f.Close()
            End Sub)
    End Sub

    <Fact>
    Public Sub NextPreviousAndSpacePaging()
        Run(Sub()
                ' Eighty lines make the view tall enough to scroll, which the space-paging steps
                ' below rely on.
                Dim longMail = "From: jiro@example.jp" & vbLf & "Subject: long" & vbLf & vbLf & String.Join(vbLf, Enumerable.Range(1, 80).Select(Function(n) "line " & n)) & vbLf
                Dim f = StartWithMails(longMail, TextMail)
                ShowMail(f, 0)
                ' By the assertions that follow, button 9 moves to the next mail and button 8 back
                ' to the previous one.
                ClickToolbar(f, 9)
                Assert.Equal(1, f.ListView1.SelectedIndices(0))
                Assert.Contains("件名: 晴れ", f.RichTextBox2.Text)
                ClickToolbar(f, 8)
                Assert.Equal(0, f.ListView1.SelectedIndices(0))
                Assert.Contains("line 80", ViewText(f))
                ' Space in the list as the run loop hands it on: the list's key handling first, then
                ' the form's key preview.
                f.ListView1.Focus()
                Dim space = Sub()
                                ' &H100 is WM_KEYDOWN, carrying the space key as wParam.
                                Dim m = Message.Create(f.ListView1.Handle, &H100, New IntPtr(Keys.Space), IntPtr.Zero)
                                ' The form's KeyPress handler runs only when the list did not
                                ' already consume the key.
                                If f.ListView1.PreProcessControlMessage(m) <> PreProcessControlState.MessageProcessed Then
                                    CallPrivate(f, "frmMain_KeyPress", f, New KeyPressEventArgs(" "c))
                                End If
                            End Sub
                space()
                Assert.Equal(0, f.ListView1.SelectedIndices(0))
                ' The first space scrolls the long mail rather than leaving it, so the selection
                ' stays on row 0.
                Assert.True(CType(f.AxWebBrowser1.Document, mshtml.DispHTMLDocument).body.scrollTop > 0)
                ' At most twenty more presses are allowed, so the test ends even if paging never
                ' reaches the next mail.
                For i = 1 To 20
                    If f.ListView1.SelectedIndices(0) = 1 Then Exit For
                    space()
                Next
                Assert.Equal(1, f.ListView1.SelectedIndices(0))
                Assert.Contains("今日は晴れ", ViewText(f))
                f.Close()
            End Sub)
    End Sub

    <Fact>
    Public Sub BodyFontRewritesCssAndReloadsView()
        Run(Sub()
                Dim f = StartWithMails(TextMail)
                ShowMail(f, 0)
                ' The current document is kept so the NotSame check below can show that the view
                ' was reloaded.
                Dim before = f.AxWebBrowser1.Document
                OnDialog(Sub(dlg)
                             f.FontDialog1.Font = New Font(FontFamily.GenericSerif, 14, FontStyle.Bold)
                             dlg.DialogResult = DialogResult.OK
                             ' Mono shows the same dialog window again on the next ShowDialog.
                             dlg.Tag = Nothing
                         End Sub)
                ' Button 16 opens the font dialog, and its result is written into html.css.
                ClickToolbar(f, 16)
                Dim css = File.ReadAllText(Path.Combine(ExePath, "html", "html.css"), Sjis)
                ' Size, family and weight are written as three CRLF-separated lines in this order.
                Assert.Contains("font-size: 14pt;" & vbCrLf & "font-family: '" & FontFamily.GenericSerif.Name & "';" & vbCrLf & "font-weight: bold;", css)
                Assert.NotSame(before, f.AxWebBrowser1.Document)
                Assert.Contains("今日は晴れ", ViewText(f))

                ' Another size picked in the dialog and Apply pressed, then キャンセル: the css has it.
                OnDialog(Sub(dlg)
                             ' The size list is found by its current text, which is the 14 set
                             ' during the first dialog.
                             Dim sizes = dlg.Controls.OfType(Of ListBox)().First(Function(l) l.Text = "14")
                             sizes.SelectedItem = "20"
                             dlg.Controls.OfType(Of Button)().First(Function(b) b.Text = "Apply").PerformClick()
                             ' Cancel follows Apply, so the 20pt checked below can only have come
                             ' from pressing Apply.
                             dlg.DialogResult = DialogResult.Cancel
                         End Sub)
                ClickToolbar(f, 16)
                Assert.Contains("font-size: 20pt;", File.ReadAllText(Path.Combine(ExePath, "html", "html.css"), Sjis))
                f.Close()
            End Sub)
    End Sub

    <Fact>
    Public Sub PrintPreviewAndPageSetupSayNoPrinter()
        Run(Sub()
                Dim f = StartFresh()
                For Each item In {f.menuPrint, f.menuPreview, f.menuSetting}
                    ' A reply is queued before each click, so every one of the three message boxes
                    ' is answered.
                    OnMessage(DialogResult.OK)
                    item.PerformClick()
                Next
                ' One identical error is expected per menu item, three in all.
                Assert.Equal(Enumerable.Repeat("エラー: プリンターがインストールされていません", 3), Messages)
                f.Close()
            End Sub)
    End Sub

    <Fact>
    Public Sub AttachmentsListedWithIconsOpenedAndSaved()
        Run(Sub()
                Dim f = StartWithMails(PhotoMail)
                ShowMail(f, 0)
                ' Each attachment gets its own image index, and the image list holds exactly those
                ' two.
                Assert.Equal({0, 1}, f.ListView2.Items.Cast(Of ListViewItem).Select(Function(it) it.ImageIndex).ToArray())
                Assert.Equal(2, f.ImageList2.Images.Count)
                Dim temp = Path.Combine(ExePath, "mail", "attach", "temp")
                ' 開く: デスクトップの開くコマンド（xdg-open）に渡る
                f.ListView2.Items(1).Selected = True
                ' The path handed to the opener is the extracted copy in attach\temp, not a file
                ' in the mail folder.
                Assert.Equal(Path.Combine(temp, "memo.txt"), OpenedBy(AddressOf f.MenuItem10.PerformClick))
                ' 名前を付けて保存
                Dim dir = Path.Combine(Path.GetTempPath(), "vmgViewer.Tests.attach")
                ' Any folder left from an earlier run is removed, so the comparison below cannot
                ' pass on a stale file.
                If Directory.Exists(dir) Then Directory.Delete(dir, True)
                Directory.CreateDirectory(dir)
                ' memo.txt is deselected, so only photo.jpg is selected for saving.
                f.ListView2.Items(1).Selected = False
                f.ListView2.Items(0).Selected = True
                f.SaveFileDialog1.InitialDirectory = dir
                ' Pressing the dialog's accept button saves under its default name in
                ' InitialDirectory.
                OnDialog(Sub(dlg) CType(dlg.AcceptButton, Button).PerformClick())
                f.MenuItem11.PerformClick()
                ' The saved bytes must equal the extracted copy in attach\temp.
                Assert.Equal(File.ReadAllBytes(Path.Combine(temp, "photo.jpg")), File.ReadAllBytes(Path.Combine(dir, "photo.jpg")))
                f.Close()
            End Sub)
    End Sub

End Class
