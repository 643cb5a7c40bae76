Imports System.Drawing
Imports System.Reflection
Imports System.Text

''' <summary>
''' Saving, mail and folder operations, sorting rules and layout of the main window, run as a user
''' does: menus, toolbar buttons, tree and list events, and the modal windows answered.
''' </summary>
Public Class MainJobTests

    ''' <summary>
    ''' Every store file the tests write or read (the .eml files, Folder.idx and filter.def) uses
    ''' code page 932 (Shift_JIS), so the bytes the program parses match what these helpers compare.
    ''' </summary>
    Private Shared ReadOnly Sjis As Encoding = Encoding.GetEncoding(932)

    Private Shared ReadOnly Property Store() As String
        Get
            ' Box folders on disk carry a prefix that the tree omits: the tree node 受信箱 is the
            ' folder !!!受信箱, 送信箱 is !!!送信箱, and ごみ箱 is !!ごみ箱.
            Return Path.Combine(ExePath, "mail")
        End Get
    End Property

    ' Mail as the import leaves it in a folder: the .eml file and its Folder.idx line.
    Private Shared Sub Seed(ByVal folder As String, ParamArray ids() As String)
        Dim dir = Path.Combine(Store, folder)
        For Each id In ids
            ' The Message-Id, the From value and the file name are all the id, and the status
            ' header is always the second line; the colour-label test reads line index 1 for that
            ' reason.
            File.WriteAllText(Path.Combine(dir, id & ".eml"), "Message-Id: " & id & vbCrLf & "X-vmgViewer-Status: 0" & vbCrLf &
                              "From: " & id & vbCrLf & "To: me@y.example" & vbCrLf & "Subject: 件名 " & id & vbCrLf &
                              "Date: Fri, 5 Mar 2010 14:07:09 +0900" & vbCrLf & vbCrLf & "本文 " & id & vbCrLf, Sjis)
            ' One tab-separated line with 11 fields is appended per mail, so the line count of
            ' Folder.idx equals the number of seeded mails. Field 8 holds the status "0" that a
            ' colour label later changes.
            File.AppendAllText(Path.Combine(dir, "Folder.idx"), Join({"", "件名 " & id, id, "Fri, 5 Mar 2010 14:07:09 +0900", "180", id, "0", "me@y.example", "0", "", "text"}, vbTab) & vbCrLf, Sjis)
        Next
    End Sub

    Private Shared Function Node(ByVal f As frmMain, ParamArray names() As String) As TreeNode
        ' The walk starts at the tree root and matches children by their displayed Text. With no
        ' names it returns the root itself; a name that is not found makes First throw.
        Dim n = f.TreeView1.Nodes(0)
        For Each s In names
            n = n.Nodes.Cast(Of TreeNode)().First(Function(c) c.Text = s)
        Next
        Return n
    End Function

    Private Shared Function Listed(ByVal f As frmMain) As String()
        ' Column 6 of the list shows the id, and sorting lets assertions ignore the list's display
        ' order.
        Return f.ListView1.Items.Cast(Of ListViewItem)().Select(Function(i) i.SubItems(6).Text).OrderBy(Function(s) s).ToArray()
    End Function

    Private Shared Function Lines(ByVal ParamArray parts() As String) As String()
        ' Path.Combine takes the parts array, so Lines("!!!受信箱", "Folder.idx") reads that folder's
        ' index file.
        Return File.ReadAllLines(Path.Combine(Store, Path.Combine(parts)), Sjis)
    End Function

    ' Ctrl+click on the rows, as a user picks mails without opening them.
    Private Shared Sub Pick(ByVal f As frmMain, ParamArray ids() As String)
        Holding(f, "ctrl", Sub()
                               For Each i As ListViewItem In f.ListView1.Items
                                   ' Every row is set, not only the matching ones, so a row picked
                                   ' by an earlier call is deselected.
                                   i.Selected = ids.Contains(i.SubItems(6).Text)
                               Next
                           End Sub)
    End Sub

    ' Mono's file dialog: the name typed in, the type picked, then Save (or Open) pressed.
    Private Shared Sub FileDialog(ByVal file As String, ByVal kind As Integer)
        OnDialog(Sub(dlg)
                     ' The exact-type filter skips ComboBox subclasses. Among the remaining boxes,
                     ' the DropDownList one is the type list and the DropDown one is the file name
                     ' box.
                     Dim boxes = dlg.Controls.OfType(Of ComboBox)().Where(Function(b) b.GetType() Is GetType(ComboBox)).ToArray()
                     ' kind is 1-based: in these tests 1 gives .vmg files and 2 gives .eml files,
                     ' so kind 2 sets SelectedIndex 1.
                     boxes.First(Function(b) b.DropDownStyle = ComboBoxStyle.DropDownList).SelectedIndex = kind - 1
                     boxes.First(Function(b) b.DropDownStyle = ComboBoxStyle.DropDown).Text = file
                     dlg.Controls.OfType(Of Button)().First(Function(b) b.Text = "Save" OrElse b.Text = "Open").PerformClick()
                     ' Mono shows the same dialog window again on the next ShowDialog.
                     dlg.Tag = Nothing
                 End Sub)
    End Sub

    Private Shared Function Rows(ByVal f As frmMain) As String()
        ' Columns 1 to 4 are joined with "|" and the rows sorted, so lists from two sessions can
        ' be compared whatever their order.
        Return f.ListView1.Items.Cast(Of ListViewItem)().Select(Function(i) String.Join("|", {1, 2, 3, 4}.Select(Function(c) i.SubItems(c).Text))).OrderBy(Function(s) s).ToArray()
    End Function

    Private Shared Function OutDir() As String
        Dim d = Path.Combine(Path.GetTempPath(), "vmgViewer.Tests.out")
        ' The folder is deleted and recreated on each call, so files left by an earlier save
        ' cannot satisfy a later File.Exists check.
        If Directory.Exists(d) Then Directory.Delete(d, True)
        Directory.CreateDirectory(d)
        Return d
    End Function

    ' Types a name into the tree's label editor and ends the edit with Enter.
    Private Shared Sub Rename(ByVal f As frmMain, ByVal n As TreeNode, ByVal name As String)
        ' The label editor must already be open: the first TextBox inside the TreeView is taken as
        ' the edit box, and First throws when no edit is active.
        f.TreeView1.Controls.OfType(Of TextBox)().First().Text = name
        ' EndEdit(False) commits the typed name rather than cancelling it.
        n.EndEdit(False)
        Pump()
    End Sub

    ' Tree menu "new folder" on parent, then named as the user types it.
    Private Shared Function NewFolder(ByVal f As frmMain, ByVal parent As TreeNode, ByVal name As String) As TreeNode
        f.TreeView1.SelectedNode = parent
        f.menu4FolderNew.PerformClick()
        ' The click is expected to select the new node and open its label for editing, which
        ' Rename then relies on.
        Dim n = f.TreeView1.SelectedNode
        Rename(f, n, name)
        Return n
    End Function

    ' A drag as the program joins it: ItemDrag raises DragFlg before DoDragDrop (which needs a
    ' real pointer, so the test takes its place), then DragOver at the folder, then DragDrop.
    ' The modifier (xdotool's name, or "") is held on the keyboard: Mono's drag reports KeyState 0.
    Private Shared Sub Drag(ByVal f As frmMain, ByVal item As Object, ByVal target As TreeNode, Optional ByVal key As String = "")
        f.GetType().GetField("DragFlg", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(f, 1)
        ' EnsureVisible comes first so that the node's Bounds describe a visible row before the
        ' point is taken.
        target.EnsureVisible()
        ' The point is 2 pixels inside the target row, converted to screen coordinates because
        ' DragEventArgs carries X and Y in screen space.
        Dim p = f.TreeView1.PointToScreen(New Point(target.Bounds.X + 2, target.Bounds.Y + 2))
        ' KeyState is 0, AllowedEffect is All plus Link, and the starting Effect is None; DragOver
        ' must run before DragDrop to set the effect.
        Dim e As New DragEventArgs(New DataObject(item), 0, p.X, p.Y, DragDropEffects.All Or DragDropEffects.Link, DragDropEffects.None)
        Dim drop = Sub()
                       CallPrivate(f, "TreeView1_DragOver", f.TreeView1, e)
                       CallPrivate(f, "TreeView1_DragDrop", f.TreeView1, e)
                   End Sub
        ' Without a key the two handlers run directly; with one, they run while Holding keeps the
        ' key down.
        If key = "" Then drop() Else Holding(f, key, drop)
        Pump()
    End Sub

    Private Shared Function FilterDef() As String
        Return File.ReadAllText(Path.Combine(Store, "filter.def"), Sjis)
    End Function

    ' A filter.def line: folder, header, text, "X" when negated.
    Private Shared Function Rule(ByVal folder As String, ByVal header As String, ByVal text As String, Optional ByVal flag As String = "") As String
        Return folder & vbTab & header & vbTab & text & vbTab & flag & vbCrLf
    End Function

    ' 受信箱\仕事 holding mail a and a rule sorting a into it, selected.
    Private Shared Function WorkFolder(ByVal f As frmMain) As TreeNode
        ' The folder is created through the menu first, so its directory exists before the mail is
        ' seeded into it.
        Dim work = NewFolder(f, Node(f, "受信箱"), "仕事")
        Seed(Path.Combine("!!!受信箱", "仕事"), "a@x.example")
        ' WriteFilterDef replaces the whole file, so after this call filter.def holds only this
        ' one rule.
        WriteFilterDef("!!!受信箱\仕事\|From|a@x.example|")
        f.TreeView1.SelectedNode = work
        Return work
    End Function

    Private Shared Sub WriteFilterDef(ByVal ParamArray rules() As String)
        ' The VB Replace turns each "|" into a tab, and every rule gets its own CRLF.
        File.WriteAllText(Path.Combine(Store, "filter.def"), String.Concat(rules.Select(Function(r) Replace(r, "|", vbTab) & vbCrLf)), Sjis)
    End Sub

    '----- saving -----

    <Fact>
    Public Sub SaveFolderAsVmgNumberedVmgAndEml()
        Run(Sub()
                Dim f = StartFresh()
                Seed("!!!受信箱", "a@x.example", "b@x.example")
                f.TreeView1.SelectedNode = Node(f, "受信箱")
                Dim d = OutDir()
                FileDialog(Path.Combine(d, "box"), 1)
                ClickToolbar(f, 2)
                Dim vmg = File.ReadAllText(Path.Combine(d, "box.vmg"), Sjis)
                ' Splitting on a marker gives one more piece than it has occurrences: two mails
                ' give 3 pieces, hence 2.
                Assert.Equal(2, Split(vmg, "BEGIN:VMSG").Length - 1)
                Assert.Equal(2, Split(vmg, "X-IRMC-BOX:INBOX").Length - 1)
                Assert.Contains("Subject: 件名 b@x.example", vmg)

                ' optVmgType is shared state: "1" writes one numbered file per mail (num_0001.vmg,
                ' num_0002.vmg), and it is set back to "0" so later saves write a single file
                ' again.
                optVmgType = "1"
                FileDialog(Path.Combine(d, "num"), 1)
                f.menu4Save.PerformClick()
                optVmgType = "0"
                For Each n In {"num_0001.vmg", "num_0002.vmg"}
                    Assert.Equal(1, Split(File.ReadAllText(Path.Combine(d, n), Sjis), "BEGIN:VMSG").Length - 1)
                Next

                FileDialog(Path.Combine(d, "box"), 2)
                f.menuSave.PerformClick()
                ' Each saved .eml must equal a source file's lines rejoined with CRLF plus a final
                ' CRLF. Both sides are ordered by content, because the numbering need not follow
                ' mail order.
                Dim saved = {"box_0001.eml", "box_0002.eml"}.Select(Function(n) File.ReadAllText(Path.Combine(d, n), Sjis)).OrderBy(Function(s) s)
                Assert.Equal({"a@x.example", "b@x.example"}.Select(Function(n) String.Join(vbCrLf, Lines("!!!受信箱", n & ".eml")) & vbCrLf), saved)

                ' The root holds no mail of its own: nothing is saved and the program goes on.
                f.TreeView1.SelectedNode = f.TreeView1.Nodes(0)
                FileDialog(Path.Combine(d, "root"), 1)
                ClickToolbar(f, 2)
                Assert.False(File.Exists(Path.Combine(d, "root.vmg")))
                f.Close()
            End Sub)
    End Sub

    <Fact>
    Public Sub SaveAllInboxAndSentBox()
        Run(Sub()
                Dim f = StartFresh()
                Seed("!!!受信箱", "a@x.example")
                Seed("!!!送信箱", "c@x.example")
                NewFolder(f, Node(f, "受信箱"), "仕事")
                Seed(Path.Combine("!!!受信箱", "仕事"), "b@x.example")
                Dim d = OutDir()
                FileDialog(Path.Combine(d, "all"), 1)
                ' Two INBOX entries (the inbox mail and the one in its subfolder) plus the sent
                ' mail show that toolbar button 3 covers every box and subfolder.
                ClickToolbar(f, 3)
                Dim vmg = File.ReadAllText(Path.Combine(d, "all.vmg"), Sjis)
                Assert.Equal(2, Split(vmg, "X-IRMC-BOX:INBOX").Length - 1)
                Assert.Contains("X-IRMC-BOX:SENTBOX", vmg)
                FileDialog(Path.Combine(d, "recv"), 1)
                ' The subfolder mail appears in this output and the sent mail does not.
                f.menu5Recv.PerformClick()
                vmg = File.ReadAllText(Path.Combine(d, "recv.vmg"), Sjis)
                Assert.Contains("Subject: 件名 b@x.example", vmg)
                Assert.DoesNotContain("c@x.example", vmg)
                FileDialog(Path.Combine(d, "send"), 2)
                f.menu5Send.PerformClick()
                Assert.Contains("Subject: 件名 c@x.example", File.ReadAllText(Path.Combine(d, "send.eml"), Sjis))
                f.Close()
            End Sub)
    End Sub

    <Fact>
    Public Sub SaveSelectedMails()
        Run(Sub()
                Dim f = StartFresh()
                Seed("!!!受信箱", "a@x.example", "b@x.example", "c@x.example")
                f.TreeView1.SelectedNode = Node(f, "受信箱")
                Pick(f, "b@x.example", "c@x.example")
                Dim d = OutDir()
                FileDialog(Path.Combine(d, "sel"), 1)
                f.menu2Save.PerformClick()
                Dim vmg = File.ReadAllText(Path.Combine(d, "sel.vmg"), Sjis)
                Assert.Equal(2, Split(vmg, "BEGIN:VMSG").Length - 1)
                Assert.DoesNotContain("a@x.example", vmg)
                f.Close()
            End Sub)
    End Sub

    <Fact>
    Public Sub SavedVmgImportsBackAsTheSameMails()
        Run(Sub()
                Dim f = StartFresh()
                Seed("!!!受信箱", "a@x.example", "b@x.example")
                f.TreeView1.SelectedNode = Node(f, "受信箱")
                Dim before = Rows(f)
                Dim d = OutDir()
                FileDialog(Path.Combine(d, "box"), 1)
                f.menuSave.PerformClick()
                f.Close()

                f = StartFresh()
                ' The No answer, the file dialog and the OK answer are all set up before the
                ' click, in the order the import shows them, because the click does not return
                ' until its modal windows close.
                OnMessage(DialogResult.No)
                FileDialog(Path.Combine(d, "box.vmg"), 1)
                OnMessage(DialogResult.OK)
                f.menuOpen.PerformClick()
                ' The rows read back after import must match, column for column, the rows shown
                ' before saving.
                Assert.Equal(before, Rows(f))
                f.Close()
            End Sub)
    End Sub

    '----- mail operations -----

    <Fact>
    Public Sub DeleteMailsToTrashThenForGood()
        Run(Sub()
                Dim f = StartFresh()
                Seed("!!!受信箱", "a@x.example", "b@x.example", "c@x.example")
                f.TreeView1.SelectedNode = Node(f, "受信箱")
                Pick(f, "b@x.example")
                ' A plain delete drops the mail's line from Folder.idx (3 lines become 2) and
                ' moves its file into !!ごみ箱.
                f.menu2Delete.PerformClick()
                Assert.Equal({"a@x.example", "c@x.example"}, Listed(f))
                Assert.Equal(2, Lines("!!!受信箱", "Folder.idx").Length)
                Assert.True(File.Exists(Path.Combine(Store, "!!ごみ箱", "b@x.example.eml")))

                f.TreeView1.SelectedNode = Node(f, "ごみ箱")
                Assert.Equal({"b@x.example"}, Listed(f))
                Pick(f, "b@x.example")
                ' In ごみ箱, toolbar button 13 removes mail for good: the .eml is gone and Folder.idx
                ' is left empty rather than deleted.
                ClickToolbar(f, 13)
                Assert.Empty(Listed(f))
                Assert.Empty(Directory.GetFiles(Path.Combine(Store, "!!ごみ箱"), "*.eml"))
                Assert.Empty(Lines("!!ごみ箱", "Folder.idx"))
                f.Close()
            End Sub)
    End Sub

    <Fact>
    Public Sub DragMailsMovesAndCtrlCopiesToFolder()
        Run(Sub()
                Dim f = StartFresh()
                Seed("!!!受信箱", "a@x.example", "b@x.example")
                Dim work = NewFolder(f, Node(f, "受信箱"), "仕事")
                f.TreeView1.SelectedNode = Node(f, "受信箱")
                Pick(f, "a@x.example")
                ' A drag with no modifier moves the mail: it leaves the inbox list.
                Drag(f, f.ListView1.SelectedItems(0), work)
                Assert.Equal({"b@x.example"}, Listed(f))
                Pick(f, "b@x.example")
                ' With Ctrl held the mail is copied: it stays in the inbox, and the folder ends
                ' with both mails and two .eml files.
                Drag(f, f.ListView1.SelectedItems(0), work, "ctrl")
                Assert.Equal({"b@x.example"}, Listed(f))
                f.TreeView1.SelectedNode = work
                Assert.Equal({"a@x.example", "b@x.example"}, Listed(f))
                Assert.Equal(2, Directory.GetFiles(Path.Combine(Store, "!!!受信箱", "仕事"), "*.eml").Length)
                f.Close()
            End Sub)
    End Sub

    <Fact>
    Public Sub ColourLabelGoesIntoMailIndexAndList()
        Run(Sub()
                Dim f = StartFresh()
                Seed("!!!受信箱", "a@x.example", "b@x.example")
                f.TreeView1.SelectedNode = Node(f, "受信箱")
                Pick(f, "a@x.example")
                f.menu2Color1.PerformClick()
                ' The label is written both into the mail file's status header and into field 8 of
                ' its Folder.idx line, where the other mail keeps "0".
                Assert.Equal("X-vmgViewer-Status: 1", Lines("!!!受信箱", "a@x.example.eml")(1))
                Assert.Equal({"1", "0"}, Lines("!!!受信箱", "Folder.idx").Select(Function(l) Split(l, vbTab)(8)).ToArray())
                ' Selecting another folder and then coming back rebuilds the list, so the colour
                ' checked next comes from the saved status, not from the row just clicked; status
                ' 1 shows as red.
                f.TreeView1.SelectedNode = Node(f, "送信箱")
                f.TreeView1.SelectedNode = Node(f, "受信箱")
                Dim a = f.ListView1.Items.Cast(Of ListViewItem)().First(Function(i) i.SubItems(6).Text = "a@x.example")
                Assert.Equal(Color.Red, a.BackColor)
                f.Close()
            End Sub)
    End Sub

    '----- folders -----

    <Fact>
    Public Sub NewFolderThenF2RenameCarriesItsRules()
        Run(Sub()
                Dim f = StartFresh()
                Dim work = NewFolder(f, Node(f, "受信箱"), "仕事")
                Assert.True(Directory.Exists(Path.Combine(Store, "!!!受信箱", "仕事")))
                ' The second rule's folder 仕事場 begins with the same text as 仕事, so the check after
                ' the rename shows that only the exact path is rewritten, not every path sharing
                ' the prefix.
                WriteFilterDef("!!!受信箱\仕事\|From|a@x.example|", "!!!受信箱\仕事場\|From|b@x.example|")
                ' F2 on the tree opens the label editor that Rename types into.
                CallPrivate(f, "TreeView1_KeyUp", f.TreeView1, New KeyEventArgs(Keys.F2))
                Rename(f, work, "私用")
                Assert.Equal("私用", work.Text)
                Assert.True(Directory.Exists(Path.Combine(Store, "!!!受信箱", "私用")))
                Assert.False(Directory.Exists(Path.Combine(Store, "!!!受信箱", "仕事")))
                Assert.Equal(Rule("!!!受信箱\私用\", "From", "a@x.example") &
                             Rule("!!!受信箱\仕事場\", "From", "b@x.example"), FilterDef())
                f.Close()
            End Sub)
    End Sub

    <Fact>
    Public Sub DeleteFolderToTrashThenForGood()
        Run(Sub()
                Dim f = StartFresh()
                Dim other = NewFolder(f, Node(f, "受信箱"), "私用")
                Dim work = WorkFolder(f)
                ' Yes answers the delete confirmation; the folder then moves under !!ごみ箱, its tree
                ' node goes, and its rule is rewritten to the ごみ箱 path.
                OnMessage(DialogResult.Yes)
                f.menu4FolderDel.PerformClick()
                Assert.False(Directory.Exists(Path.Combine(Store, "!!!受信箱", "仕事")))
                Assert.True(File.Exists(Path.Combine(Store, "!!ごみ箱", "仕事", "a@x.example.eml")))
                Assert.Equal({other}, Node(f, "受信箱").Nodes.Cast(Of TreeNode)())
                Assert.Equal(Rule("!!ごみ箱\仕事\", "From", "a@x.example"), FilterDef())

                ' Another folder selected, then the one in ごみ箱 (as its right click selects it).
                f.TreeView1.SelectedNode = other
                f.TreeView1.SelectedNode = Node(f, "ごみ箱", "仕事")
                Assert.Equal({"a@x.example"}, Listed(f))
                OnMessage(DialogResult.Yes)
                f.menu4FolderDel.PerformClick()
                Assert.False(Directory.Exists(Path.Combine(Store, "!!ごみ箱", "仕事")))
                Assert.Empty(Node(f, "ごみ箱").Nodes)
                ' Deleting from ごみ箱 removes the folder for good, drops its rule entirely, and
                ' still leaves some node selected.
                Assert.Equal("", FilterDef())
                Assert.NotNull(f.TreeView1.SelectedNode)

                ' A name ごみ箱 already holds: the folder goes there numbered, and its rules follow it.
                WorkFolder(f)
                OnMessage(DialogResult.Yes)
                f.menu4FolderDel.PerformClick()
                WorkFolder(f)
                OnMessage(DialogResult.Yes)
                f.menu4FolderDel.PerformClick()
                ' The second folder of the same name arrives as 仕事1. Only its rule remains,
                ' because WorkFolder rewrote filter.def and dropped the first one's rule.
                Assert.Equal({"仕事", "仕事1"}, Node(f, "ごみ箱").Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text))
                Assert.Equal(Rule("!!ごみ箱\仕事1\", "From", "a@x.example"), FilterDef())
                f.Close()
            End Sub)
    End Sub

    <Fact>
    Public Sub DragFolderMovesAndCtrlCopies()
        Run(Sub()
                Dim f = StartFresh()
                Dim work = WorkFolder(f)
                ' Moving a folder takes its mail and its rule along, and the selection follows it;
                ' FullPath joins the root text and the node names with "\".
                Drag(f, work, Node(f, "送信箱"))
                Assert.False(Directory.Exists(Path.Combine(Store, "!!!受信箱", "仕事")))
                Assert.True(File.Exists(Path.Combine(Store, "!!!送信箱", "仕事", "a@x.example.eml")))
                Assert.Equal(Rule("!!!送信箱\仕事\", "From", "a@x.example"), FilterDef())
                Assert.Equal("vmgViewer\送信箱\仕事", f.TreeView1.SelectedNode.FullPath)

                Dim moved = Node(f, "送信箱", "仕事")
                ' With Ctrl the folder is copied back to 受信箱, and the original under 送信箱 remains.
                Drag(f, moved, Node(f, "受信箱"), "ctrl")
                Assert.True(File.Exists(Path.Combine(Store, "!!!受信箱", "仕事", "a@x.example.eml")))
                Assert.True(File.Exists(Path.Combine(Store, "!!!送信箱", "仕事", "a@x.example.eml")))
                f.Close()
            End Sub)
    End Sub

    <Fact>
    Public Sub EmptyFolderToTrashThenEmptyTrash()
        Run(Sub()
                Dim f = StartFresh()
                Seed("!!!受信箱", "a@x.example", "b@x.example")
                f.TreeView1.SelectedNode = Node(f, "受信箱")
                OnMessage(DialogResult.Yes)
                ' Emptying the folder sends both mails to ごみ箱: the inbox index becomes empty, and
                ' the ごみ箱 index gains their 2 lines.
                f.menu4Delete.PerformClick()
                Assert.Empty(Listed(f))
                Assert.Empty(Lines("!!!受信箱", "Folder.idx"))
                Assert.Equal(2, Lines("!!ごみ箱", "Folder.idx").Length)

                Dim work = NewFolder(f, Node(f, "受信箱"), "仕事")
                ' Only the rule for the folder about to be deleted should disappear when ごみ箱 is
                ' emptied; the 送信箱 rule must survive.
                WriteFilterDef("!!!受信箱\仕事\|From|a@x.example|", "!!!送信箱\|To|c@x.example|")
                f.TreeView1.SelectedNode = work
                OnMessage(DialogResult.Yes)
                f.menu4FolderDel.PerformClick()
                OnMessage(DialogResult.Yes)
                ' Emptying ごみ箱 removes its mail files, its subfolders and their tree nodes,
                ' empties its index, and drops the rules that pointed into it.
                f.menu4Trush.PerformClick()
                Assert.Empty(Directory.GetFiles(Path.Combine(Store, "!!ごみ箱"), "*.eml"))
                Assert.Empty(Directory.GetDirectories(Path.Combine(Store, "!!ごみ箱")))
                Assert.Empty(Node(f, "ごみ箱").Nodes)
                Assert.Empty(Lines("!!ごみ箱", "Folder.idx"))
                Assert.Equal(Rule("!!!送信箱\", "To", "c@x.example"), FilterDef())

                ' At exit with Option/ExitTrush on, the trash is emptied the same way before the
                ' trial store goes.
                NewFolder(f, Node(f, "受信箱"), "私用")
                f.TreeView1.SelectedNode = Node(f, "受信箱", "私用")
                OnMessage(DialogResult.Yes)
                f.menu4FolderDel.PerformClick()
                ' optExitTrush is shared state read at close; the store folder is gone afterwards.
                optExitTrush = "1"
                f.Close()
                Assert.False(Directory.Exists(Store))
            End Sub)
    End Sub

    <Fact>
    Public Sub ExpandedFoldersKeptToNextStart()
        Run(Sub()
                Dim f = StartFresh()
                Dim work = NewFolder(f, Node(f, "受信箱"), "仕事")
                NewFolder(f, work, "案件")
                work.Expand()
                ' What the close does before the trial store is removed (which would take the
                ' folders with it): keep the version and write the expand state; a new start reads it.
                SaveSetting("vmgViewer", "Settings", "Version", "1.46")
                CallPrivate(f, "ExpandWrite", f.TreeView1.Nodes(0))
                ' Dispose is used instead of Close, because Dispose does not raise the closing
                ' events, so the close-time cleanup of the store does not run.
                f.Dispose()
                Dim g = StartMain()
                ' On the new start the expanded folder 仕事 is restored, and a box that was never
                ' expanded stays collapsed.
                Assert.True(Node(g, "受信箱", "仕事").IsExpanded)
                Assert.False(Node(g, "送信箱").IsExpanded)
                g.Close()
            End Sub)
    End Sub

    '----- sorting rules -----

    <Fact>
    Public Sub RulesDialogAddReplaceReorderDeleteAndCancel()
        Run(Sub()
                Dim f = StartFresh()
                ' A negated rule ("X") can only come from the file: the dialog keeps its radio buttons hidden.
                WriteFilterDef("!!!受信箱\|Subject|Re: 会議|", "!!!受信箱\|From|a@x.example|X")
                Dim before = FilterDef()
                ' addTo picks a box under the TreeView2 root by its text, sets the header index
                ' and the text, and adds the rule with Button4. Header index 1 comes out as To in
                ' filter.def, and index 0 as From.
                Dim addTo = Sub(g As frmFilter, box As String, header As Integer, text As String)
                                g.TreeView2.SelectedNode = g.TreeView2.Nodes(0).Nodes.Cast(Of TreeNode)().First(Function(n) n.Text = box)
                                g.ComboBox1.SelectedIndex = header
                                g.TextBox1.Text = text
                                g.Button4.PerformClick()
                            End Sub
                Dim ruleNode = Function(g As frmFilter, text As String) g.TreeView1.Nodes(0).Nodes.Cast(Of TreeNode)().SelectMany(Function(n) n.Nodes.Cast(Of TreeNode)()).First(Function(n) n.Text = text)
                ' Cancel after a change, confirmed: filter.def stays as it was.
                ' Buttons that ask first are pressed after the answer returns: the timer that
                ' answers modal windows does not tick again while an answer runs.
                OnDialog(Sub(d)
                             addTo(CType(d, frmFilter), "送信箱", 1, "c@x.example")
                             ' The cancel press is posted with BeginInvoke so it runs after this
                             ' handler returns, letting the Yes registered next answer its
                             ' confirmation.
                             d.BeginInvoke(New MethodInvoker(AddressOf CType(d, frmFilter).Button3.PerformClick))
                         End Sub)
                OnMessage(DialogResult.Yes)
                f.menuFilterSet.PerformClick()
                Assert.Equal(before, FilterDef())

                Dim shown = ""
                OnDialog(Sub(d)
                             Dim g = CType(d, frmFilter)
                             addTo(g, "送信箱", 1, "c@x.example")
                             g.TreeView1.SelectedNode = ruleNode(g, "From:X a@x.example")
                             shown = g.TextBox1.Text
                             g.TreeView1.SelectedNode = ruleNode(g, "Subject: Re: 会議")
                             shown &= " | " & g.TextBox1.Text
                             g.TextBox1.Text = "Re: 定例"
                             ' Button7 replaces the selected rule's text, turning Re: 会議 into Re:
                             ' 定例 while keeping its place and header.
                             g.Button7.PerformClick()
                             addTo(g, "受信箱", 2, "spam")
                             g.BeginInvoke(New MethodInvoker(Sub()
                                                                 g.Button1.PerformClick()
                                                                 g.TreeView1.SelectedNode = g.TreeView1.Nodes(0).Nodes(1)
                                                                 ' The expected file shows the outcome: the rule
                                                                 ' added for 受信箱 is gone, and the 送信箱 group now comes
                                                                 ' before 受信箱 while the negated flag is kept.
                                                                 g.Button5.PerformClick()
                                                                 g.Button2.PerformClick()
                                                             End Sub))
                         End Sub)
                OnMessage(DialogResult.Yes)
                f.menuFilterSet.PerformClick()
                Assert.Equal("a@x.example | Re: 会議", shown)
                Dim after = Rule("!!!送信箱\", "To", "c@x.example") &
                            Rule("!!!受信箱\", "Subject", "Re: 定例") &
                            Rule("!!!受信箱\", "From", "a@x.example", "X")
                Assert.Equal(after, FilterDef())
                ' Opened again and left with O.K: the rules keep their order, and only the first part
                ' of a folder path is a box name.
                NewFolder(f, Node(f, "受信箱"), "旧受信箱")
                ' The folder name 旧受信箱 contains a box name, so keeping this line unchanged shows
                ' that only the first path part is read as the box.
                after &= Rule("!!!受信箱\旧受信箱\", "From", "old@x.example")
                File.WriteAllText(Path.Combine(Store, "filter.def"), after, Sjis)
                OnDialog(Sub(d) CType(d, frmFilter).Button2.PerformClick())
                f.menuFilterSet.PerformClick()
                Assert.Equal(after, FilterDef())
                ' The only group, its rules scrolled up past the top of the tree, deleted: the
                ' root stays, and O.K writes no rule.
                WriteFilterDef(Enumerable.Range(1, 30).Select(Function(n) "!!!受信箱\|From|r" & n & "@x.example|").ToArray())
                Dim left = ""
                OnDialog(Sub(d)
                             Dim g = CType(d, frmFilter)
                             g.TreeView1.ExpandAll()
                             g.TreeView1.SelectedNode = g.TreeView1.Nodes(0).Nodes(0)
                             ' TopNode is set to the third rule, which pushes the selected group
                             ' node above the visible top before it is deleted.
                             g.TreeView1.TopNode = g.TreeView1.Nodes(0).Nodes(0).Nodes(2)
                             g.BeginInvoke(New MethodInvoker(Sub()
                                                                 g.Button1.PerformClick()
                                                                 left = String.Join(",", g.TreeView1.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text & n.Nodes.Count))
                                                                 ' O.K is pressed only when the root is still there;
                                                                 ' otherwise the window is just closed, so the
                                                                 ' assertions fail instead of the test waiting.
                                                                 If g.TreeView1.Nodes.Count = 1 Then g.Button2.PerformClick() Else g.Close()
                                                             End Sub))
                         End Sub)
                OnMessage(DialogResult.Yes)
                f.menuFilterSet.PerformClick()
                ' The root's text followed by its child count 0.
                Assert.Equal("振り分け設定0", left)
                Assert.Equal("", FilterDef())
                f.Close()
            End Sub)
    End Sub

    <Fact>
    Public Sub AltDropOfMailOpensRulesWithSender()
        Run(Sub()
                Dim f = StartFresh()
                Seed("!!!受信箱", "a@x.example")
                Dim friends = NewFolder(f, Node(f, "受信箱"), "友達")
                f.TreeView1.SelectedNode = Node(f, "受信箱")
                Pick(f, "a@x.example")
                Dim seen = ""
                OnDialog(Sub(d)
                             Dim g = CType(d, frmFilter)
                             ' The dialog opens with header index 0, the sender in the text box
                             ' and the drop target selected in TreeView2.
                             seen = g.ComboBox1.SelectedIndex & " " & g.TextBox1.Text & " " & g.TreeView2.SelectedNode.FullPath
                             g.Button4.PerformClick()
                             g.Button2.PerformClick()
                         End Sub)
                ' The Alt drop only opens the rules dialog: the mail stays in the inbox list, and
                ' filter.def gains a From rule for the drop target.
                Drag(f, f.ListView1.SelectedItems(0), friends, "alt")
                Assert.Equal("0 a@x.example vmgViewer\受信箱\友達", seen)
                Assert.Equal(Rule("!!!受信箱\友達\", "From", "a@x.example"), FilterDef())
                Assert.Equal({"a@x.example"}, Listed(f))
                f.Close()
            End Sub)
    End Sub

    '----- layout -----

    ' Mono scales the forms to this machine's default font: the search window's buttons and list
    ' and the progress window's bar stay inside their windows.
    <Fact>
    Public Sub SearchAndProgressWindowsHoldTheirControls()
        Run(Sub()
                Dim f = StartFresh()
                f.menuFind.PerformClick()
                Pump()
                ' The search window is reached through Module1.frm2 after the menu click and a
                ' Pump.
                Dim find = Module1.frm2
                For Each c As Control In {find.Button1, find.Button2, find.Button3, find.Button4, find.ListView1}
                    ' Contains(Rectangle) is true only when the control's whole bounds lie inside
                    ' the client area, so a partly clipped button fails.
                    Assert.True(find.ClientRectangle.Contains(c.Bounds), c.Name & " " & c.Bounds.ToString() & " in " & find.ClientSize.ToString())
                Next
                find.Close()
                Dim progress As New frmRun
                progress.Show()
                Pump()
                For Each c As Control In {progress.ProgressBar1, progress.Label2, progress.Label3}
                    Assert.True(progress.ClientRectangle.Contains(c.Bounds), c.Name & " " & c.Bounds.ToString() & " in " & progress.ClientSize.ToString())
                Next
                progress.Close()
                f.Close()
            End Sub)
    End Sub

    <Fact>
    Public Sub LayoutCaptionsAndMaximiseKeptToNextStart()
        Run(Sub()
                Dim f = StartFresh()
                ' Selecting a menu item shows its help text in the first status bar panel.
                f.menuSave.PerformSelect()
                Assert.Equal("現在のフォルダのメールを保存します", f.StatusBar1.Panels(0).Text)
                f.Size = New Size(700, 520)
                f.ListView1.Columns(1).Width = 150
                f.ListView1.Columns(2).Width = 140
                ' The popup handler runs before the click, so the context menu's items are set up
                ' as a right click would leave them.
                CallPrivate(f, "ContextMenu3_Popup", f.ContextMenu3, EventArgs.Empty)
                f.MenuItem1.PerformClick()
                Assert.Equal("開く", f.ToolBar1.Buttons(1).Text)
                Dim tree = f.TreeView1.Size
                ' Pushed is set before the click because the toolbar click does not change it
                ' here; a pushed button 21 hides the tree by making its width 0.
                f.ToolBarButton21.Pushed = True
                ClickToolbar(f, 21)
                Assert.Equal(0, f.TreeView1.Width)
                f.Close()

                Dim g = StartMain()
                Assert.Equal(New Size(700, 520), g.Size)
                Assert.Equal(150, g.ListView1.Columns(1).Width)
                Assert.Equal(140, g.ListView1.Columns(2).Width)
                ' The restored tree width is the width from before it was hidden, not 0.
                Assert.Equal(tree.Width, g.TreeView1.Width)
                Assert.Equal("開く", g.ToolBar1.Buttons(1).Text)
                CallPrivate(g, "ContextMenu3_Popup", g.ContextMenu3, EventArgs.Empty)
                g.MenuItem2.PerformClick()
                Assert.Equal("", g.ToolBar1.Buttons(1).Text)
                g.ToolBarButton21.Pushed = True
                ClickToolbar(g, 21)
                g.ToolBarButton21.Pushed = False
                ' Releasing button 21 brings back the same tree width.
                ClickToolbar(g, 21)
                Assert.Equal(tree.Width, g.TreeView1.Width)
                g.Close()
                ' MenuItem2 cleared the button captions, and the choice is stored as ToolbarType
                ' "0" once the form closes.
                Assert.Equal("0", GetSetting("vmgViewer", "Option", "ToolbarType", ""))
            End Sub)
    End Sub

End Class
