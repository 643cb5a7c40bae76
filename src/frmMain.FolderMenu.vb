' Runs the folder tree of the main form: it sets which context-menu items are enabled, handles
' keyboard shortcuts and folder drags, and carries out the folder menu commands. Each tree node
' keeps its real directory in Tag, while FullPath gives the display path rooted at "vmgViewer".
' The root, 受信箱, 送信箱 and ごみ箱 nodes are recognised by exact FullPath comparison and kept from being
' dragged or deleted. Deleting a folder moves its directory into the trash through FolderMove and
' then updates filter.def through DefTblGene and FilterDefConv. The handlers share state through
' mySelectedNode, mySelectedNode2, Savetarget, SaveItem and DragFlg, and read mySelectedNode right
' after nodeSearch as the node it found.
Imports System.IO
Imports System.Text

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ' フォルダのコピー
    Private Sub FolderMove(ByVal MotoNode As TreeNode, ByVal SakiNode As TreeNode, ByVal DropMode As Integer)
        ' Dropping a folder onto the parent it already has changes nothing, so the handler returns
        ' before touching the disk.
        If MotoNode.Parent.FullPath = SakiNode.FullPath Then Exit Sub
        ' コピー(移動)先の既存フォルダ名と重複する場合は末尾にインクリメントして回避
        Dim NumAdd As Integer
        ' The source and target directories come from the nodes' Tag values, and the node's
        ' display text becomes the new folder name under the target directory.
        Dim Infolder As String = MotoNode.Tag
        Dim MoveName As String
        Dim OrgName As String = MotoNode.Text
        Dim FolderName As String = SakiNode.Tag
        MoveName = Path.Combine(FolderName, OrgName)
        ' The digit suffix is added straight onto the name, with no separator. For example, if the
        ' target already holds "Work" and "Work1", the loop stops at NumAdd = 2 and the copy is
        ' named "Work2". If every candidate exists, the loop ends with NumAdd at 10001.
        For NumAdd = 0 To 10000
            Dim CheckName As String
            If NumAdd = 0 Then
                CheckName = MoveName
            Else
                CheckName = MoveName & NumAdd
            End If
            If (Not Directory.Exists(CheckName)) Then Exit For
        Next
        ' The node is renamed to match the suffixed directory. menu4FolderDel_Click clones the
        ' node after this call, so the clone shows the name actually used on disk.
        If NumAdd > 0 Then
            MotoNode.Text = OrgName & NumAdd
            MoveName = MoveName & NumAdd
        End If
        ' コピー先（移動先）へフォルダコピー
        CopyDirectory(Infolder, MoveName)
        ' 移動なら移動元を削除
        If DropMode = DragDropEffects.Move Then Directory.Delete(Infolder, True)
    End Sub

    ''' <summary>
    ''' Records the node under the pointer in mySelectedNode and the selection before the click in
    ''' mySelectedNode2, which QueryContinueDrag uses to restore the selection. A click on the node
    ''' that is already selected switches LabelEdit, so a second click can start a rename.
    ''' </summary>
    Private Sub TreeView1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TreeView1.MouseDown
        TreeView1.ContextMenu = ContextMenu4
        Dim TmpNode As TreeNode
        TmpNode = TreeView1.SelectedNode

        mySelectedNode = TreeView1.GetNodeAt(e.X, e.Y)
        mySelectedNode2 = TreeView1.SelectedNode
        If Not mySelectedNode Is Nothing Then
            If TmpNode.FullPath = mySelectedNode.FullPath Then
                If mySelectedNode.IsEditing Then
                    TreeView1.LabelEdit = False
                Else
                    TreeView1.LabelEdit = True
                End If
            End If
        End If
        ' Only a right click goes on to set up the context menu.
        If e.Button <> Windows.Forms.MouseButtons.Right Then Exit Sub
        ' Label editing is turned off on a right click so that it cannot start a rename.
        TreeView1.LabelEdit = False
        ' A right click on empty space disables every folder command except properties, which
        ' keeps whatever state it had before.
        If mySelectedNode Is Nothing Then
            TreeView1.LabelEdit = False
            menu4FolderNew.Enabled = False
            menu4FolderDel.Enabled = False
            menu4Repare.Enabled = False
            menu4Save.Enabled = False
            menu4Delete.Enabled = False
            menu4FolderChg.Enabled = False
        Else
            ' A right click also selects the node, so the menu handlers, which all act on
            ' TreeView1.SelectedNode, work on the node that was clicked.
            TreeView1.SelectedNode = mySelectedNode
            Dim InFoldername As String = TreeView1.SelectedNode.FullPath
            ' The root allows only properties. 受信箱 and 送信箱 allow new subfolders but cannot be
            ' deleted or renamed. ごみ箱 allows neither. Any user folder gets every command.
            Select Case InFoldername
                Case "vmgViewer"
                    menu4FolderNew.Enabled = False
                    menu4FolderDel.Enabled = False
                    menu4Repare.Enabled = False
                    menu4Save.Enabled = False
                    menu4Delete.Enabled = False
                    menu4FolderChg.Enabled = False
                    menu4Propaty.Enabled = True
                Case "vmgViewer\送信箱", "vmgViewer\受信箱"
                    menu4FolderNew.Enabled = True
                    menu4FolderDel.Enabled = False
                    menu4Repare.Enabled = True
                    menu4Save.Enabled = True
                    menu4Delete.Enabled = True
                    menu4FolderChg.Enabled = False
                    menu4Propaty.Enabled = True
                Case "vmgViewer\ごみ箱"
                    menu4FolderNew.Enabled = False
                    menu4FolderDel.Enabled = False
                    menu4Repare.Enabled = True
                    menu4Save.Enabled = True
                    menu4Delete.Enabled = True
                    menu4FolderChg.Enabled = False
                    menu4Propaty.Enabled = True
                Case Else
                    menu4FolderNew.Enabled = True
                    menu4FolderDel.Enabled = True
                    menu4Repare.Enabled = True
                    menu4Save.Enabled = True
                    menu4Delete.Enabled = True
                    menu4FolderChg.Enabled = True
                    menu4Propaty.Enabled = True
            End Select
        End If
    End Sub

    Private Sub TreeView1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TreeView1.KeyDown
        ' The Apps key clears the context menu so it does not pop up for a stale node. MouseDown
        ' assigns ContextMenu4 again on the next click.
        If e.KeyCode = Keys.Apps = True Then
            TreeView1.ContextMenu = Nothing
            Exit Sub
        End If
        ' Delete runs the same move-to-trash as the menu, but never for the root or the three
        ' fixed folders.
        If e.KeyCode = Keys.Delete = True Then
            If TreeView1.SelectedNode.FullPath = "vmgViewer" Then
                Exit Sub
            End If
            If TreeView1.SelectedNode.FullPath = "vmgViewer\受信箱" Then
                Exit Sub
            End If
            If TreeView1.SelectedNode.FullPath = "vmgViewer\送信箱" Then
                Exit Sub
            End If
            If TreeView1.SelectedNode.FullPath = "vmgViewer\ごみ箱" Then
                Exit Sub
            End If
            menu4FolderDel_Click(sender, e)
        End If
    End Sub

    ''' <summary>
    ''' Only left-button drags of user folders start a drag operation. The four fixed nodes return
    ''' before any drag state is set.
    ''' </summary>
    Private Sub TreeView1_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles TreeView1.ItemDrag
        If e.Button = Windows.Forms.MouseButtons.Right Then Exit Sub
        ' 選択ノードを取得
        Dim tvw As TreeView = CType(sender, TreeView)
        tvw.SelectedNode = CType(e.Item, TreeNode)
        tvw.Focus()
        ' 事前チェック(フォルダの移動)
        If TreeView1.SelectedNode.FullPath = "vmgViewer" Then Exit Sub
        If TreeView1.SelectedNode.FullPath = "vmgViewer\受信箱" Then Exit Sub
        If TreeView1.SelectedNode.FullPath = "vmgViewer\送信箱" Then Exit Sub
        If TreeView1.SelectedNode.FullPath = "vmgViewer\ごみ箱" Then Exit Sub
        ' ドラッグアンドドロップ処理
        Savetarget = tvw.SelectedNode
        ' If no list row is selected, SaveItem keeps its earlier value.
        If ListView1.SelectedItems.Count > 0 Then
            SaveItem = ListView1.SelectedItems(0).Index
        End If
        ' DragFlg stays 1 while DoDragDrop blocks until the drop finishes, and is reset
        ' afterwards.
        DragFlg = 1

        Dim dde As DragDropEffects = _
            tvw.DoDragDrop(e.Item, DragDropEffects.All)
        ' When the drop reports Move, the dragged node is taken out of its old place in the tree
        ' here.
        If (dde And DragDropEffects.Move) = DragDropEffects.Move Then
            CType(e.Item, TreeNode).Remove()
        End If
        DragFlg = 0
    End Sub

    Private Sub TreeView1_QueryContinueDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.QueryContinueDragEventArgs) Handles TreeView1.QueryContinueDrag
        ' MouseButtons is a flags value, so the sum equals Left and Right held together. Pressing
        ' both buttons cancels the drag and restores the tree selection and the saved list row.
        If MouseButtons = Windows.Forms.MouseButtons.Left + Windows.Forms.MouseButtons.Right Then
            e.Action = DragAction.Cancel
            DragFlg = 0

            TreeView1.SelectedNode = mySelectedNode2
            ListView1.Items.Item(SaveItem).Selected = True
            TreeView1.Focus()
        End If
    End Sub

    Private Sub TreeView1_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TreeView1.KeyUp
        ' F2 starts a rename through the same path as the menu command.
        If e.KeyCode = Keys.F2 = True Then
            menu4FolderChg_Click(sender, e)
        End If
    End Sub


    ''' <summary>
    ''' Creates a folder under the selected node, adds its node and an empty Folder.idx, then opens
    ''' label editing so the user can name it at once.
    ''' </summary>
    Private Sub menu4FolderNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menu4FolderNew.Click
        Dim NewDirectory As String
        Dim NumAdd As Integer
        Dim InFolderName As String

        Dim TV As TreeView
        TV = TreeView1
        ' Finds the first free name. If "新しいフォルダ" and "新しいフォルダ1" both exist, NumAdd stops at 2 and
        ' the folder becomes "新しいフォルダ2".
        For NumAdd = 0 To 10000
            If (NumAdd = 0) Then
                NewDirectory = Path.Combine(CStr(TV.SelectedNode.Tag), "新しいフォルダ")
            Else
                NewDirectory = Path.Combine(CStr(TV.SelectedNode.Tag), "新しいフォルダ" & NumAdd)
            End If
            If Not Directory.Exists(NewDirectory) Then Exit For
        Next
        ' The bare name is rebuilt from NumAdd because NewDirectory holds the full path.
        If NumAdd = 0 Then
            InFolderName = "新しいフォルダ"
        Else
            InFolderName = "新しいフォルダ" & NumAdd
        End If
        Dim newNode As TreeNode = TV.SelectedNode.Nodes.Add(InFolderName)
        ' The new node's Tag must hold its real directory, because the other handlers use Tag for
        ' disk paths.
        newNode.Tag = Path.Combine(CStr(TV.SelectedNode.Tag), InFolderName)
        newNode.Expand()

        NewDirectory = Path.Combine(CStr(TV.SelectedNode.Tag), InFolderName)

        MkDir(NewDirectory)
        NewDirectory = Path.Combine(NewDirectory, "Folder.idx")
        Dim MS As StreamWriter
        ' Opening with append False and closing at once leaves an empty index file, written in
        ' code page 932 like every other file here.
        MS = New StreamWriter(NewDirectory, False, Encoding.GetEncoding(932))
        MS.Close()
        TreeView1.SelectedNode = newNode
        If TreeView1.SelectedNode.IsEditing = False Then
            ' LabelEdit is set before BeginEdit because MouseDown may have turned it off.
            TreeView1.LabelEdit = True
            TreeView1.SelectedNode.BeginEdit()
        End If
    End Sub

    ''' <summary>
    ''' After confirmation, a folder outside the trash is moved into it with FolderMove, which
    ''' deletes the source directory. A folder already inside the trash is deleted from disk. Either
    ''' way, the filter.def entries are updated afterwards.
    ''' </summary>
    Private Sub menu4FolderDel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menu4FolderDel.Click
        Dim MoveSave As TreeNode
        Dim Result As Integer
        Dim Target As String
        Dim DelNode As TreeNode
        Dim DelFlg As Boolean
        Dim DelFolder As String
        Dim FilterTable As New ArrayList
        Dim InfoTable As New ArrayList

        '---- 削除OKか????
        Result = MessageBox.Show("選択中のフォルダとそのサブフォルダをすべて削除します。　　" & vbCrLf & _
              "よろしいですか？　　", "質問", _
              MessageBoxButtons.YesNo, MessageBoxIcon.Question)

        ' キャンセルされたときの処理
        If Result = DialogResult.No Then Exit Sub

        ' 削除対象フォルダ退避
        Target = Me.TreeView1.SelectedNode.FullPath
        Dim WorkNode As TreeNode
        MoveSave = Me.TreeView1.SelectedNode
        ' ごみ箱に移動

        DelFlg = False
        DelNode = Me.TreeView1.SelectedNode
        ' nodeSearch leaves the trash node in mySelectedNode, and it is kept at once as the move
        ' target.
        nodeSearch(Me.TreeView1.Nodes(0), "vmgViewer\ごみ箱")
        WorkNode = mySelectedNode
        ' "vmgViewer\ごみ箱" is 13 characters (9 + 1 + 3), so this test is true for the trash and for
        ' every node under it.
        If Strings.Left(DelNode.FullPath, 13) = "vmgViewer\ごみ箱" Then
            DelFlg = True
            DelFolder = DelNode.Tag
            Directory.Delete(DelFolder, True)
        Else
            Call FolderMove(DelNode, WorkNode, DragDropEffects.Move)
        End If
        Dim clsNode As TreeNode

        ' The clone is taken after FolderMove, so it carries any number suffix added on a name
        ' clash. Its Tag is then rebuilt from its new place under the trash. The original node
        ' takes its old name back, so the keys for the old location below are its real paths.
        clsNode = DelNode.Clone
        ' Puts back the name from before the move, taken from the text after the last backslash.
        ' For example, "vmgViewer\Work" gives "Work". The clone keeps any suffix.
        DelNode.Text = Mid(Target, InStrRev(Target, "\") + 1)
        If Strings.Left(DelNode.FullPath, 13) <> "vmgViewer\ごみ箱" Then
            WorkNode.Nodes.Add(clsNode)
            WorkNode.Expand()
            WorkNode = clsNode
            ' The clone now sits under the trash, so its Tag is rebuilt from its new FullPath, and
            ' TagRebuild updates its children.
            WorkNode.Tag = RealPathGet(WorkNode.FullPath)
            TagRebuild(WorkNode)
        End If

        ' Builds filter.def keys: the "vmgViewer\" prefix is dropped, the fixed folder names get
        ' "!!!" or "!!" to match their directory names, and a trailing backslash is added. For
        ' example, "vmgViewer\受信箱\A" becomes "!!!受信箱\A\".
        If DelFlg = False Then
            FilterTable.Clear()
            Dim Indicate As String
            Indicate = DelNode.FullPath
            Indicate = Strings.Mid(Indicate, InStr(Indicate, "\") + 1, Len(Indicate))
            ' The fixed folder names are three characters long, so the first three characters are
            ' enough to identify them.
            Select Case Strings.Left(Indicate, 3)
                Case "受信箱", "送信箱"
                    Indicate = "!!!" & Indicate
                Case "ごみ箱"
                    Indicate = "!!" & Indicate
            End Select
            If Indicate.EndsWith("\") Then
                FilterTable.Add(Indicate)
            Else
                FilterTable.Add(Indicate & "\")
            End If
            ' The old-location keys go into FilterTable and the new trash-location keys into
            ' InfoTable. FilterDefConv is then given both lists.
            DefTblGene(DelNode, FilterTable)
            InfoTable.Clear()
            Indicate = clsNode.FullPath
            Indicate = Strings.Mid(Indicate, InStr(Indicate, "\") + 1, Len(Indicate))
            Select Case Strings.Left(Indicate, 3)
                Case "受信箱", "送信箱"
                    Indicate = "!!!" & Indicate
                Case "ごみ箱"
                    Indicate = "!!" & Indicate
            End Select
            If Indicate.EndsWith("\") Then
                InfoTable.Add(Indicate)
            Else
                InfoTable.Add(Indicate & "\")
            End If
            DefTblGene(clsNode, InfoTable)
            FilterDefConv(FilterTable, InfoTable)
        Else
            ' A folder deleted from inside the trash has no new location, so its keys only lead to
            ' filter.def lines being dropped.
            FilterTable.Clear()
            Dim Indicate As String
            Indicate = DelNode.FullPath
            Indicate = Strings.Mid(Indicate, InStr(Indicate, "\") + 1, Len(Indicate))
            Select Case Strings.Left(Indicate, 3)
                Case "受信箱", "送信箱"
                    Indicate = "!!!" & Indicate
                Case "ごみ箱"
                    Indicate = "!!" & Indicate
            End Select
            If Indicate.EndsWith("\") Then
                FilterTable.Add(Indicate)
            Else
                FilterTable.Add(Indicate & "\")
            End If
            DefTblGene(DelNode, FilterTable)

            Dim OutString As String = ""
            Dim InFileName As String = IO.Path.Combine(MailPath, "filter.def")
            Dim ValueBuff() As String
            Dim halfbuff As String
            Dim i As Integer
            Dim DelFlg2 As Boolean
            Dim MS As StreamReader
            ' The whole file is read into OutString and the reader is closed before the writer
            ' truncates that same file.
            MS = New StreamReader(InFileName, Encoding.GetEncoding(932))
            Do While MS.Peek() > -1
                halfbuff = MS.ReadLine
                ValueBuff = Split(halfbuff, vbTab)
                DelFlg2 = False
                For i = 0 To FilterTable.Count - 1
                    ' A line is dropped only when its first tab-separated field exactly equals one
                    ' of the keys.
                    If ValueBuff(0) = FilterTable(i) Then
                        DelFlg2 = True
                        Exit For
                    End If
                Next
                If DelFlg2 = False Then
                    OutString &= halfbuff & vbCrLf
                End If
            Loop

            MS.Close()
            Dim MS2 As StreamWriter
            MS2 = New StreamWriter(InFileName, False, Encoding.GetEncoding(932))
            MS2.Write(OutString)
            MS2.Close()
        End If

        ' The original node is removed last. Its FullPath is needed above, and FullPath changes
        ' once the node is detached. The parent is selected first, so a folder stays selected.
        TreeView1.SelectedNode = MoveSave.Parent
        ' The original node is removed only after its FullPath has been used for the keys, and its
        ' parent is selected first so that a folder stays selected.
        MoveSave.Remove()
    End Sub

    Private Sub menu4FolderChg_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menu4FolderChg.Click
        ' A node with no parent, which is the root, cannot be renamed.
        If Not TreeView1.SelectedNode Is Nothing AndAlso Not TreeView1.SelectedNode.Parent Is Nothing Then
            TreeView1.LabelEdit = True
            If TreeView1.SelectedNode.IsEditing = False Then
                TreeView1.SelectedNode.BeginEdit()
            End If
        End If
    End Sub

    Private Sub menu4Search_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menu4Search.Click
        menuFind_Click(sender, e)
    End Sub

    Private Sub menu4Save_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menu4Save.Click
        menuSave_Click(sender, e)
    End Sub

    ''' <summary>
    ''' Empties the selected folder. Each *.eml file is moved into "!!ごみ箱", or deleted if a file
    ''' with that name is already there. The folder's index is then truncated, and the trash index
    ''' is rebuilt.
    ''' </summary>
    Private Sub menu4Delete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menu4Delete.Click

        Dim Result As Integer = MessageBox.Show("このフォルダの中身を全て削除します。　　" & vbCrLf & _
              "よろしいですか？", "確認", _
              MessageBoxButtons.YesNo, MessageBoxIcon.Question, _
              MessageBoxDefaultButton.Button1)
        '[いいえ]ボタンがクリックされたとき
        If Result = DialogResult.No Then
            Exit Sub
        End If
        Cursor.Current = Cursors.WaitCursor

        Dim Target As String = CStr(TreeView1.SelectedNode.Tag)
        Dim FilePath As New ArrayList
        FilePath.Clear()
        '' ディレクトリ内の"*.eml"を全て削除（ごみ箱へ移動）
        GetFolderFiles(Target, "*.eml", FilePath)
        Dim DeletePath As String = IO.Path.Combine(MailPath, "!!ごみ箱")
        Dim i As Integer
        Dim ToFile As String
        For i = 0 To FilePath.Count - 1
            ToFile = IO.Path.Combine(DeletePath, IO.Path.GetFileName(CStr(FilePath(i))))
            ' An existing file in the trash is never overwritten. The incoming copy is deleted
            ' instead.
            If (Not IO.File.Exists(ToFile)) Then
                If IO.File.Exists(CStr(FilePath(i))) Then IO.File.Move(CStr(FilePath(i)), ToFile)
            Else
                IO.File.Delete(CStr(FilePath(i)))
            End If
        Next
        ListView1.BeginUpdate()
        ListView1.Items.Clear()
        Dim MS As StreamWriter
        ' Truncating Folder.idx empties this folder's index, which matches its now-empty list.
        MS = New StreamWriter(IO.Path.Combine(Target, "Folder.idx"), False, Encoding.GetEncoding(932))
        MS.Close()
        ' The trash index is rebuilt so that the files just moved show up there.
        Call IndexRebuild(DeletePath)
        ListView1.EndUpdate()
        Call HtmlClear()
        StatusBarPanel2.Text = (ListView1.Items.Count) & " 件" & "　　"

    End Sub

    Private Sub menu4Attach_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menu4Attach.Click
        menuAttach_Click(sender, e)
    End Sub


    Private Sub menu4Repare_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menu4Repare.Click
        Dim Result As Integer = MessageBox.Show("ソートなしの状態で送信日付順で並ぶように　　" & vbCrLf & _
            "インデックスを再構築します。" & vbCrLf & "よろしいですか？", "質問", _
            MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        If Result = DialogResult.No Then
            Exit Sub
        End If
        '現在のフォルダ
        Call IndexRebuild(CStr(TreeView1.SelectedNode.Tag))
        listViewItemSorter.Order = SortOrder.None
        sub_ListView()
        ' カラム表示の更新
        Dim Num As Integer
        ' The first six columns are processed. Header 0 carries its arrow with no space before it,
        ' while the others have a full-width space before the arrow.
        For Num = 0 To 5
            If Num = 0 Then
                ListView1.Columns(Num).Text = Replace(ListView1.Columns(Num).Text, "▲", "")
                ListView1.Columns(Num).Text = Replace(ListView1.Columns(Num).Text, "▼", "")
            Else
                ListView1.Columns(Num).Text = Replace(ListView1.Columns(Num).Text, "　▲", "")
                ListView1.Columns(Num).Text = Replace(ListView1.Columns(Num).Text, "　▼", "")
            End If
        Next
        Dim MS As New StreamWriter(IO.Path.Combine(MailPath, "mail.ini"), False, Encoding.GetEncoding(932))
        MS.WriteLine(0)
        MS.WriteLine(4)
        MS.Close()
    End Sub

    ''' <summary>
    ''' Empties the trash. It deletes every *.eml file that GetAllFiles returns and every
    ''' subdirectory, removes the filter.def lines that mention the trash's keys, then clears its
    ''' child nodes and index.
    ''' </summary>
    Private Sub menu4Trush_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menu4Trush.Click
        Dim FolderNameBuff As String
        Dim Result As Integer = MessageBox.Show("ごみ箱の中身を全て削除します。　　" & vbCrLf & _
              "よろしいですか？", "確認", _
              MessageBoxButtons.YesNo, MessageBoxIcon.Question, _
              MessageBoxDefaultButton.Button1)
        '[いいえ]ボタンがクリックされたとき
        If Result = DialogResult.No Then
            Exit Sub
        End If
        Cursor.Current = Cursors.WaitCursor
        Dim Target As String = IO.Path.Combine(MailPath, "!!ごみ箱")
        Dim FilePath As New ArrayList
        Dim i As Integer
        FilePath.Clear()
        GetAllFiles(Target, "*.eml", FilePath)
        For i = 0 To FilePath.Count - 1
            If System.IO.File.Exists(CStr(FilePath.Item(i))) Then
                Dim textFile As New System.IO.FileInfo _
                    (CStr(FilePath.Item(i)))
                textFile.Delete()
            End If
        Next
        Dim FolderNode As TreeNode
        Dim SubDir As String
        Dim DirList() As String
        '' ディレクトリ内の全サブディレクトリを削除
        DirList = System.IO.Directory.GetDirectories(Target)
        For Each SubDir In DirList
            Directory.Delete(SubDir, True)
        Next
        FolderNode = New TreeNode

        nodeSearch(TreeView1.Nodes(0), "vmgViewer\ごみ箱")
        Dim MoveSave As TreeNode = mySelectedNode

        Dim FilterTable As New ArrayList
        FolderNameBuff = "!!ごみ箱"
        FilterTable.Clear()

        ' FilterTable starts empty here, so only the keys that DefTblGene adds for the trash node
        ' are used.
        DefTblGene(MoveSave, FilterTable)

        Dim halfbuff As String
        Dim DefFullPath As String
        Dim MS As StreamReader
        Dim OutString As String

        For i = 0 To FilterTable.Count - 1
            FolderNameBuff = CStr(FilterTable.Item(i))
            ' The keys get the same "!!!" or "!!" prefixes as in folder deletion.
            Select Case Strings.Left(FolderNameBuff, 3)
                Case "受信箱", "送信箱"
                    FolderNameBuff = "!!!" & FolderNameBuff
                Case "ごみ箱"
                    FolderNameBuff = "!!" & FolderNameBuff
            End Select
            OutString = ""
            ' filter.def is read again and rewritten once for each key.
            DefFullPath = IO.Path.Combine(MailPath, "filter.def")
            MS = New StreamReader(DefFullPath, Encoding.GetEncoding(932))
            Do While MS.Peek() > -1
                halfbuff = MS.ReadLine
                ' A line is dropped if the key appears anywhere in it, unlike the first-field
                ' equality used when deleting a folder.
                If InStr(halfbuff, FolderNameBuff) = 0 Then
                    OutString &= halfbuff & vbCrLf
                End If
            Loop
            MS.Close()

            Dim MS2 As StreamWriter
            MS2 = New StreamWriter(DefFullPath, False, Encoding.GetEncoding(932))
            MS2.Write(OutString)
            MS2.Close()
        Next
        ' ごみ箱を空に
        FolderNode = MoveSave
        ' Each pass removes the first child until the trash node has none left.
        While MoveSave.GetNodeCount(False) <> 0
            FolderNode.Nodes.Item(0).Remove()
        End While
        '------ 空にしたごみ箱を開いていたときは、ごみ箱表示に戻す
        If TreeView1.SelectedNode.FullPath = "vmgViewer\ごみ箱" Then
            ListView1.Items.Clear()
            ListView2.Items.Clear()
            ListView2.Visible = False
            Call HtmlClear()
        End If
        Dim MS2m As StreamWriter
        ' The trash index is truncated to match its now-empty directory.
        MS2m = New StreamWriter(IO.Path.Combine(Target, "Folder.idx"), False, Encoding.GetEncoding(932))
        MS2m.Close()
        StatusBarPanel2.Text = (ListView1.Items.Count) & " 件" & "　　"
    End Sub


    ''' <summary>
    ''' The properties dialog is modal and owned by this form.
    ''' </summary>
    Private Sub menu4Propaty_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menu4Propaty.Click
        Dim ChildForm As New frmFolderInfo
        ChildForm.ShowDialog(Me)
    End Sub

End Class
