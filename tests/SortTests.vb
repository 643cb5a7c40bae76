''' <summary>
''' Checks column sorting in the mail list, the address book and the find window. Each mail test
''' writes an inbox Folder.idx in code page 932, selects the inbox node so the list loads, then
''' raises the private ColumnClick handler by reflection and reads the first word of each cell. The
''' sort direction shows as ▲ or ▼ after the column caption, the state is written to mail.ini, and
''' with SortMemo set it carries over to the next start.
''' </summary>
Public Class SortTests

    ' One Folder.idx line: flag, subject, from, date, size, Message-Id, folder no., to, status,
    ' attachments, type.
    Private Shared Function Row(ByVal subject As String, ByVal sent As String, ByVal size As Integer, ByVal id As String) As String
        ' Fields are joined by tabs in the order above, with an empty flag, fixed sender and
        ' recipient, folder 0, status 0 and no attachments. For example, Row("x", d, 10, "id9")
        ' gives a line that starts with a tab.
        Return String.Join(vbTab, {"", subject, "a@x.jp", sent, CStr(size), id, "0", "me@x.jp", "0", "", "text"})
    End Function

    Private Shared Sub ListInbox(ByVal f As frmMain, ParamArray rows() As String)
        ' When no rows are given, three mails are used whose subject, date and size orders all
        ' differ, so each column sorts them differently.
        If rows.Length = 0 Then
            rows = {Row("りんご", "Mon, 1 Jan 2024 09:00:00 +0900", 10000, "id1"),
                    Row("みかん", "Sat, 5 Mar 2010 14:07:09 +0900", 900, "id2"),
                    Row("Banana", "Wed, 15 Jun 2016 08:00:00 +0900", 5000, "id3")}
        End If
        ' The index is written after the form has started, and the inbox node is selected
        ' afterwards so the list is filled from these rows once Pump runs.
        File.WriteAllLines(Path.Combine(ExePath, "mail", "!!!受信箱", "Folder.idx"), rows, Text.Encoding.GetEncoding(932))
        f.TreeView1.SelectedNode = f.TreeView1.Nodes(0).Nodes(0)
        Pump()
    End Sub

    Private Shared Function Cells(ByVal lv As ListView, ByVal column As Integer) As String()
        ' Only the text up to the first space is kept. A date such as "Sat, 5 Mar 2010 ..."
        ' becomes "Sat,", and sizes keep their thousands separators.
        Return lv.Items.Cast(Of ListViewItem).Select(Function(it) it.SubItems(column).Text.Split(" "c)(0)).ToArray()
    End Function

    Private Shared Sub ClickHeader(ByVal form As Form, ByVal lv As ListView, ByVal column As Integer)
        ' The form's private handler is called with a ColumnClickEventArgs built here, so no
        ' header position on screen is needed.
        CallPrivate(form, "ListView1_ColumnClick", lv, New ColumnClickEventArgs(column))
    End Sub

    <Fact>
    Public Sub MailListSortsByClickedColumn()
        Run(Sub()
                Dim f = StartFresh()
                ListInbox(f)
                Dim ini = Path.Combine(ExePath, "mail", "mail.ini")
                Dim lv = f.ListView1
                ClickHeader(f, lv, 1)
                ' The first click on the subject column sorts ascending, and Banana comes before
                ' the kana subjects.
                Assert.Equal({"Banana", "みかん", "りんご"}, Cells(lv, 1))
                Assert.Equal("件名　▲", lv.Columns(1).Text)
                ClickHeader(f, lv, 1)
                Assert.Equal({"りんご", "みかん", "Banana"}, Cells(lv, 1))
                Assert.Equal("件名　▼", lv.Columns(1).Text)
                ' mail.ini is compared line by line: here after a descending subject sort, and
                ' later after an ascending size sort.
                Assert.Equal({"2", "1"}, File.ReadAllLines(ini))
                ClickHeader(f, lv, 4)
                Assert.Equal({"Sat,", "Wed,", "Mon,"}, Cells(lv, 4))
                ' Clicking another column removes the mark from the previous one.
                Assert.Equal({"件名", "日時　▲"}, {lv.Columns(1).Text, lv.Columns(4).Text})
                ClickHeader(f, lv, 5)
                ' Sizes sort by number, not as text: 900, then 5,000, then 10,000, even though the
                ' cells show separators.
                Assert.Equal({"900", "5,000", "10,000"}, Cells(lv, 5))
                Assert.Equal("ｻｲｽﾞ　▲", lv.Columns(5).Text)
                Assert.Equal({"1", "11"}, File.ReadAllLines(ini))
                f.Close()
            End Sub)
    End Sub

    <Fact>
    Public Sub UnsortedListKeepsIndexOrder()
        Run(Sub()
                Dim f = StartFresh()
                ' Twenty rows share subject, date and size. Column 6 holds the Message-Id, so any
                ' reordering of the index order would show.
                Dim ids = Enumerable.Range(1, 20).Select(Function(i) "id" & i).ToArray()
                ListInbox(f, ids.Select(Function(id) Row("件名", "Mon, 1 Jan 2024 09:00:00 +0900", 1, id)).ToArray())
                Assert.Equal(ids, Cells(f.ListView1, 6))
                f.Close()
            End Sub)
    End Sub

    <Fact>
    Public Sub SortIsRestoredAtNextStartWithSortMemo()
        Run(Sub()
                ResetStore()
                ' Only the SortMemo flag is set after ResetStore, and StartMain is used here
                ' rather than StartFresh.
                SaveSetting("vmgViewer", "Option", "SortMemo", "1")
                Dim f = StartMain()
                ListInbox(f)
                ' Two clicks on the date column, ascending and then descending.
                ClickHeader(f, f.ListView1, 4)
                ClickHeader(f, f.ListView1, 4)
                ' A trial run deletes the mail store at exit; keep it as a registered run would.
                Dim mail = Path.Combine(ExePath, "mail")
                FileIO.FileSystem.CopyDirectory(mail, mail & ".kept")
                f.Close()
                Pump()
                ' Move needs the mail folder to be absent, which the deletion at exit provides.
                ' The copy restores the same Folder.idx and mail.ini for the second start.
                Directory.Move(mail & ".kept", mail)
                f = StartMain()
                ' The caption mark is checked right after the restart. The rows are checked only
                ' after the inbox is selected again.
                Assert.Equal("日時　▼", f.ListView1.Columns(4).Text)
                f.TreeView1.SelectedNode = f.TreeView1.Nodes(0).Nodes(0)
                Pump()
                ' Descending by date: Mon (2024), then Wed (2016), then Sat (2010).
                Assert.Equal({"Mon,", "Wed,", "Sat,"}, Cells(f.ListView1, 4))
                f.Close()
            End Sub)
    End Sub

    <Fact>
    Public Sub AddressBookAndFindWindowSortByColumn()
        Run(Sub()
                Dim f = StartFresh()
                ' Each line is an address, a comma and a name. A phone number is mixed in with
                ' mail addresses, and it sorts first below.
                File.WriteAllLines(Path.Combine(ExePath, "mail", "address.txt"),
                                   {"b@x.jp,佐藤", "09012345678,阿部", "a@x.jp,Carol"}, Text.Encoding.GetEncoding(932))
                ' Shown as a plain window: closing the dialog after a sort asks to save (another job).
                Dim book As New frmAddEdit
                book.Show()
                Pump()
                Dim seen As New List(Of String())
                ' Column 2 is clicked twice (ascending, then descending), then column 0. After
                ' each click, column 2 (the address) is captured.
                For Each c In {2, 2, 0}
                    ClickHeader(book, book.ListView1, c)
                    seen.Add(Cells(book.ListView1, 2))
                Next
                book.Dispose()
                Assert.Equal({"09012345678", "a@x.jp", "b@x.jp"}, seen(0))
                Assert.Equal({"b@x.jp", "a@x.jp", "09012345678"}, seen(1))
                ' After the click on column 0, only the first row is checked.
                Assert.Equal("09012345678", seen(2)(0))

                f.menuFind.PerformClick()
                ' menuFind leaves the find window in Module1.frm2. Rows with five cells, date in
                ' column 2, are added to it directly.
                Dim found = Module1.frm2.ListView1
                For Each d In {"Mon, 1 Jan 2024 09:00:00 +0900", "Sat, 5 Mar 2010 14:07:09 +0900"}
                    found.Items.Add(New ListViewItem({"件名", "a@x.jp", d, "受信箱", "id"}))
                Next
                ClickHeader(Module1.frm2, found, 2)
                ' The first click sorts the dates ascending (2010 before 2024), and the second
                ' click reverses the order.
                Assert.Equal({"Sat,", "Mon,"}, Cells(found, 2))
                ClickHeader(Module1.frm2, found, 2)
                Assert.Equal({"Mon,", "Sat,"}, Cells(found, 2))
                f.Close()
            End Sub)
    End Sub

End Class
