''' <summary>
''' Drives the address book from the main window. Each test runs on the shared UI thread through Run
''' and starts a fresh store with StartFresh. It then writes address.txt in Shift_JIS and queues an
''' answer for each modal window before the click that opens it, because OnDialog's timer hands each
''' queued action to the next modal form it finds. Dialogs opened from inside the modal book are
''' answered on the book's own message loop through InBook. Each test checks the result by reading
''' address.txt back and by reading the sender column of the mail list, which shows the book's name
''' for an address it knows.
''' </summary>
Public Class AddressTests

    ''' <summary>
    ''' Code page 932 is Shift_JIS; address.txt and Folder.idx are written and read with it so
    ''' Japanese names round-trip byte for byte.
    ''' </summary>
    Private ReadOnly sjis As System.Text.Encoding = System.Text.Encoding.GetEncoding(932)

    Private ReadOnly Property AddressFile() As String
        Get
            Return Path.Combine(ExePath, "mail", "address.txt")
        End Get
    End Property

    ' 受信箱に Taro <taro@example.com> からの1通の索引行を書き、ツリーで受信箱を選ぶ
    Private Function OpenInbox(ByVal f As frmMain) As ListViewItem
        ' One tab-separated index line ending in CRLF; its third field is the sender that the list
        ' shows as SubItems(2), which the tests compare before and after the book changes.
        File.WriteAllText(Path.Combine(ExePath, "mail", "!!!受信箱", "Folder.idx"),
            Join({"", "件名", "Taro <taro@example.com>", "Sat, 5 Mar 2010 14:07:09 +0900", "100", "id1", "0", "me@example.jp", "0", "", "text"}, vbTab) & vbCrLf, sjis)
        ' Nodes(0).Nodes(0) is the inbox under the root; selecting it loads the index just
        ' written, and Pump lets the list fill before item 0 is read.
        f.TreeView1.SelectedNode = f.TreeView1.Nodes(0).Nodes(0)
        Pump()
        Return f.ListView1.Items(0)
    End Function

    ' アドレス帳 (ShowDialog) を開き、その中の操作を画面のメッセージループから行う
    ' (タイマーの応答の中では入れ子のダイアログに応答できないため)
    Private Sub InBook(ByVal f As frmMain, ByVal act As Action(Of frmAddEdit))
        ' OnDialog's action runs in the timer tick; BeginInvoke posts act to run after the tick
        ' returns, inside the book's modal loop, so Entry and OnDialog calls in act can answer the
        ' book's own dialogs.
        OnDialog(Sub(d) d.BeginInvoke(New Action(Sub() act(CType(d, frmAddEdit)))))
        f.menuAddress.PerformClick()
        Pump()
    End Sub

    ' Ctrl を押しながらメールを選ぶ (本文は開かない)
    Private Sub CtrlSelect(ByVal f As frmMain)
        ' Holding presses the real key through xdotool, so the program reads Ctrl from
        ' Control.ModifierKeys while the item is selected.
        Holding(f, "ctrl", Sub() f.ListView1.Items(0).Selected = True)
    End Sub

    ' 次に開く入力画面の TextBox に入れて O.K (address が Nothing なら TextBox2 はそのまま)
    Private Sub Entry(ByVal name As String, ByVal address As String)
        OnDialog(Sub(d)
                     ' Find searches nested containers and takes the first match; if the dialog
                     ' has no control of that name, indexing (0) throws and the test fails.
                     d.Controls.Find("TextBox1", True)(0).Text = name
                     If address IsNot Nothing Then d.Controls.Find("TextBox2", True)(0).Text = address
                     CType(d.Controls.Find("Button1", True)(0), Button).PerformClick()
                 End Sub)
    End Sub

    <Fact>
    Public Sub BookAddEditDeleteImportSave()
        Run(Sub()
                Dim f = StartFresh()
                File.WriteAllText(AddressFile, "old@example.com,旧名" & vbCrLf, sjis)
                Dim vcf = Path.Combine(Path.GetTempPath(), "vmgViewer.Tests.vcf")
                File.WriteAllLines(vcf, {"BEGIN:VCARD", "N;CHARSET=SHIFT_JIS:山田;花子;;;", "TEL;CELL:09012345678", "EMAIL;INTERNET:hanako@example.jp", "END:VCARD"}, sjis)
                Assert.Equal("Taro <taro@example.com>", OpenInbox(f).SubItems(2).Text)
                InBook(f, Sub(book)
                              Entry("一郎", "ichiro@example.com") : book.menuAdd.PerformClick()
                              Entry("Taro", "taro@example.com") : book.menuAdd.PerformClick()
                              Entry("太郎", "taro@example.com") : book.menuEdit2.PerformClick()
                              ' After the two adds the rows are old (0), 一郎 (1) and Taro (2), and
                              ' the edit renamed Taro to 太郎; row 2 is deselected so only the old
                              ' entry is deleted, which the saved file confirms by leaving it out.
                              book.ListView1.Items(2).Selected = False
                              book.ListView1.Items(0).Selected = True
                              book.menuDelete.PerformClick()
                              ' ファイルを開くダイアログ (Mono の FileDialog) にファイル名を入れて「開く」
                              OnDialog(Sub(d)
                                           Dim flags = System.Reflection.BindingFlags.NonPublic Or System.Reflection.BindingFlags.Instance
                                           ' The private fields are looked up by name; if they do
                                           ' not exist GetField returns Nothing and the GetValue
                                           ' call throws.
                                           CType(GetType(FileDialog).GetField("fileNameComboBox", flags).GetValue(f.OpenFileDialog1), ComboBox).Text = vcf
                                           CType(GetType(FileDialog).GetField("openSaveButton", flags).GetValue(f.OpenFileDialog1), Button).PerformClick()
                                       End Sub)
                              ' The answer queued above fills f.OpenFileDialog1, so this import is
                              ' expected to show the main form's dialog.
                              book.menuOpen.PerformClick()
                              ' インポート直後の修正は、インポートで選ばれた最後の行を直す
                              Entry("花子", Nothing) : book.menuEdit2.PerformClick()
                              book.menuSave.PerformClick()
                              book.Close()
                          End Sub)
                ' The vCard gives two rows named 山田花子 from its N fields joined without a
                ' separator, one for the phone number and one for the e-mail; the edit after
                ' import renamed only the e-mail row to 花子. Every line is address,name followed by
                ' CRLF.
                Assert.Equal("ichiro@example.com,一郎" & vbCrLf & "taro@example.com,太郎" & vbCrLf &
                             "09012345678,山田花子" & vbCrLf & "hanako@example.jp,花子" & vbCrLf, File.ReadAllText(AddressFile, sjis))
                Assert.Equal("太郎 <taro@example.com>", f.ListView1.Items(0).SubItems(2).Text)
                f.Close()
            End Sub)
    End Sub

    <Fact>
    Public Sub SearchSelectsMatchesAndF3Steps()
        Run(Sub()
                Dim f = StartFresh()
                ' The last line has an address and no name, so no comma.
                File.WriteAllText(AddressFile, "a@x.jp,山田太郎" & vbCrLf & "b@x.jp,鈴木" & vbCrLf & "c@y.jp,山田花子" & vbCrLf & "d@z.jp" & vbCrLf, sjis)
                Dim seen As New List(Of String)
                InBook(f, Sub(book)
                              For Each q In {"山田", "x.jp"}
                                  Dim text = q
                                  OnDialog(Sub(s)
                                               s.Controls.Find("TextBox1", True)(0).Text = text
                                               ' RadioButton2 is checked only for the second query;
                                               ' the expected rows show the first query matching
                                               ' names (rows 0 and 2) and x.jp matching addresses
                                               ' (rows 0 and 1).
                                               CType(s.Controls.Find("RadioButton2", True)(0), RadioButton).Checked = (text = "x.jp")
                                               CType(s.Controls.Find("Button1", True)(0), Button).PerformClick()
                                           End Sub)
                                  book.menuSearch.PerformClick()
                                  Dim line = Join(book.ListView1.SelectedIndices.Cast(Of Integer).Select(Function(i) CStr(i)).ToArray(), ",") & " " & book.ListView1.FocusedItem.Index
                                  CallPrivate(book, "ListView1_KeyDown", book.ListView1, New KeyEventArgs(Keys.F3))
                                  seen.Add(line & " " & book.ListView1.FocusedItem.Index)
                              Next
                              book.Close()
                          End Sub)
                ' 選択行, 検索直後のフォーカス行, F3 後のフォーカス行
                Assert.Equal({"0,2 0 2", "0,1 0 1"}, seen.ToArray())
                f.Close()
            End Sub)
    End Sub

    <Fact>
    Public Sub AddSenderFromMailList()
        Run(Sub()
                Dim f = StartFresh()
                ' カンマの無い行と空行のあるアドレス帳
                File.WriteAllText(AddressFile, "memo" & vbCrLf & vbCrLf, sjis)
                OpenInbox(f)
                CtrlSelect(f)
                Entry("太郎", Nothing)
                ' The name comes from Entry and the address from the selected mail; the new line
                ' is appended after the memo line and the blank line, which stay as they were.
                f.menu2AddAdd.PerformClick()
                Assert.Equal("memo" & vbCrLf & vbCrLf & "taro@example.com,太郎" & vbCrLf, File.ReadAllText(AddressFile, sjis))
                Assert.Equal("太郎 <taro@example.com>", f.ListView1.Items(0).SubItems(2).Text)
                CtrlSelect(f)
                ' Button2 cancels the name entry, so the program sets retAddAdd to "cancel" and
                ' writes nothing to the file.
                OnDialog(Sub(d) CType(d.Controls.Find("Button2", True)(0), Button).PerformClick())
                f.menu2AddAdd.PerformClick()
                Assert.Equal("cancel", retAddAdd)
                Assert.Equal("memo" & vbCrLf & vbCrLf & "taro@example.com,太郎" & vbCrLf, File.ReadAllText(AddressFile, sjis))
                f.Close()
            End Sub)
    End Sub

End Class
