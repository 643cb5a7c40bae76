' Edits the mail sorting rules stored in filter.def under MailPath. On load, TreeView2 is filled
' with the mail folder tree read from disk, and TreeView1 is filled with the saved rules.
' TreeView1 has one group node per destination folder, whose text is the folder path ending in a
' backslash, and each rule under it reads "Header: value" or "Header:X value". Selecting in
' TreeView1 moves TreeView2, ComboBox1 and TextBox1 to match the rule or group. The add, update,
' delete and move buttons change only the tree and set EditFlag. Button2 writes the whole tree
' back as tab-separated lines and closes, while Button3 closes after asking first if EditFlag is
' set.
Imports System.IO
Public Class frmFilter
    ''' <summary>
    ''' 0 while the tree matches filter.def, 1 after any add, update, delete or move; only Button3
    ''' reads it, to decide whether to ask before discarding.
    ''' </summary>
    Private EditFlag As Int32

    Private Sub frmFilter_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim ChildNode As TreeNode
        'TreeView2の設定
        TreeView2.ImageList = frm1.ImageList1
        TreeView2.ImageIndex = 0
        TreeView2.SelectedImageIndex = 1
        ' TreeViewBuild returns the inbox and outbox as "!受信箱" and "!送信箱", so the loop below
        ' strips the "!" from the top-level nodes to give the names used as group keys.
        Call TreeViewBuild(MailPath, TreeView2.Nodes.Add("vmgViewer"))
        TreeView2.Nodes(0).ImageIndex = 2
        TreeView2.Nodes(0).SelectedImageIndex = 2
        With TreeView2.Nodes(0)
            For Each ChildNode In .Nodes
                Select Case ChildNode.Text
                    Case "!受信箱"
                        ChildNode.Text = "受信箱"
                    Case "!送信箱"
                        ChildNode.Text = "送信箱"
                End Select
            Next
        End With
        TreeView2.Nodes(0).Expand()
        ' This raises TreeView2_AfterSelect while TreeView1 is still empty, which is why that
        ' handler checks TreeView1's node count first.
        TreeView2.SelectedNode = TreeView2.Nodes(0).Nodes(0)

        TreeView1.ImageList = ImageList1
        TreeView1.ImageIndex = 4
        TreeView1.SelectedImageIndex = 5
        TreeView1.Nodes.Add("振り分け設定")
        TreeView1.Nodes(0).ImageIndex = 0
        TreeView1.Nodes(0).SelectedImageIndex = 1
        Dim filterFile As String = System.IO.Path.Combine(MailPath, "filter.def")
        ' Read as code page 932 (Shift_JIS), the encoding Button2 writes. Each line must hold at
        ' least four tab-separated fields: folder, header, value and flag.
        Dim sr As New System.IO.StreamReader(filterFile, System.Text.Encoding.GetEncoding(932))
        Dim result As Object
        Dim TmpStr As String
        Dim CompareNode, BaseNode As TreeNode
        Dim chkflag As Boolean
        Do While sr.Peek() > -1
            TmpStr = sr.ReadLine
            result = Split(TmpStr, vbTab)
            ' On-disk folder names carry "!!!" or "!!" prefixes; mapping them to display names
            ' makes group texts compare equal to TreeView2 paths, and Button2 maps them back.
            result(0) = System.Text.RegularExpressions.Regex.Replace(result(0), "^!!!受信箱", "受信箱")
            result(0) = System.Text.RegularExpressions.Regex.Replace(result(0), "^!!!送信箱", "送信箱")
            result(0) = System.Text.RegularExpressions.Regex.Replace(result(0), "^!!ごみ箱", "ごみ箱")
            CompareNode = TreeView1.Nodes(0)
            BaseNode = CompareNode
            chkflag = False
            For Each CompareNode In CompareNode.Nodes
                ' Mid after the first backslash drops the "振り分け設定\" root from FullPath, leaving
                ' the group text such as "受信箱\sub\". Lines for the same folder therefore share one
                ' group, which is created only the first time that folder is seen.
                If Mid(CompareNode.FullPath, InStr(CompareNode.FullPath, "\") + 1, Len(CompareNode.FullPath)) = result(0) Then
                    BaseNode = CompareNode
                    chkflag = True
                End If
            Next
            If chkflag = False Then
                BaseNode = BaseNode.Nodes.Add(result(0))
                BaseNode.ImageIndex = 2
                BaseNode.SelectedImageIndex = 3
            End If
            ' With RadioButton1 checked, the flag field follows the colon: an empty flag gives
            ' "From: a@b" and "X" gives "From:X a@b", the same forms Button4 builds.
            If RadioButton1.Checked = True Then
                BaseNode.Nodes.Add(result(1) & ":" & result(3) & " " & result(2))
            Else
                BaseNode.Nodes.Add(result(1) & ":x" & result(3) & " " & result(2))

            End If
        Loop
        sr.Close()
        TreeView1.Nodes(0).Expand()
        TreeView1.SelectedNode = TreeView1.Nodes(0)
        EditFlag = 0
        ' FilterNode set means the form was opened for the message selected in frm1.ListView1. The
        ' sender column (2) is used for a received folder and the recipient column (3) otherwise,
        ' and TreeView2 is moved to FilterNode.
        If Not FilterNode Is Nothing Then
            Dim SelectItem As String
            If motoFolderType = "recv" Then
                SelectItem = frm1.ListView1.SelectedItems(0).SubItems(2).Text
                ComboBox1.SelectedIndex = 0
            Else
                SelectItem = frm1.ListView1.SelectedItems(0).SubItems(3).Text
                ComboBox1.SelectedIndex = 1
            End If
            TextBox1.Text = PicUpAddress(SelectItem)
            TreeView2.SelectedNode = NodeSelect(FilterNode, TreeView2.Nodes)
        End If
    End Sub


    ''' <summary>
    ''' Recurses through every subdirectory except "attach" and "temp", adding one node per
    ''' directory. The inbox, outbox and trash directories get display names and their own icons.
    ''' </summary>
    Private Sub TreeViewBuild(ByVal path As String, ByVal node As TreeNode)
        Dim di As New DirectoryInfo(path)
        Dim di2 As DirectoryInfo
        Dim amDirectories As DirectoryInfo() = di.GetDirectories()
        For Each di2 In amDirectories
            If di2.Name <> "attach" AndAlso di2.Name <> "temp" Then
                Select Case di2.Name
                    Case "!!!受信箱"
                        Dim tnNode As TreeNode
                        tnNode = node.Nodes.Add("!受信箱")
                        Call TreeViewBuild(di2.FullName, tnNode)
                        tnNode.ImageIndex = 4
                        tnNode.SelectedImageIndex = 5
                    Case "!!!送信箱"
                        Dim tnNode As TreeNode
                        tnNode = node.Nodes.Add("!送信箱")
                        Call TreeViewBuild(di2.FullName, tnNode)
                        tnNode.ImageIndex = 6
                        tnNode.SelectedImageIndex = 7
                    Case "!!ごみ箱"
                        Dim tnNode As TreeNode
                        tnNode = node.Nodes.Add("ごみ箱")
                        Call TreeViewBuild(di2.FullName, tnNode)
                        tnNode.ImageIndex = 3
                        tnNode.SelectedImageIndex = 3
                    Case Else
                        Dim tnNode As TreeNode
                        tnNode = node.Nodes.Add(di2.Name)
                        Call TreeViewBuild(di2.FullName, tnNode)
                End Select
            End If
        Next
    End Sub

    ''' <summary>
    ''' The root clears and disables the editor. A rule (leaf) loads its folder, header and value
    ''' and enables update. A group enables delete and the up/down buttons.
    ''' </summary>
    Private Sub TreeView1_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterSelect
        If TreeView1.SelectedNode.FullPath = "振り分け設定" Then
            Button1.Enabled = False
            Button5.Enabled = False
            Button6.Enabled = False
            ComboBox1.SelectedIndex = -1
            TextBox1.Text = ""
            Button7.Enabled = False
            Exit Sub
        End If
        If TreeView1.SelectedNode.GetNodeCount(False) = 0 Then
            Dim stArray
            Button1.Enabled = True
            Button5.Enabled = False
            Button6.Enabled = False
            Dim ChgStr As String
            ChgStr = TreeView1.SelectedNode.Parent.FullPath
            ChgStr = Replace(ChgStr, "振り分け設定\", "vmgViewer\")
            ' Parent.FullPath ends with the group's trailing backslash: "振り分け設定\受信箱\sub\" becomes
            ' "vmgViewer\受信箱\sub\" and then "vmgViewer\受信箱\sub" for NodeSelect.
            ChgStr = Mid(ChgStr, 1, Len(ChgStr) - 1)
            TreeView2.SelectedNode = NodeSelect(ChgStr, TreeView2.Nodes)

            ' A limit of 2 keeps colons inside the value. For example, "From:X a@b" gives "From"
            ' and "X a@b", and the Mid below cuts after the first space, giving "a@b"; "From: a@b"
            ' gives the same.
            stArray = Split(TreeView1.SelectedNode.Text, ":", 2)
            Select Case stArray(0)
                Case "From"
                    ComboBox1.SelectedIndex = 0
                Case "To"
                    ComboBox1.SelectedIndex = 1
                Case "Subject"
                    ComboBox1.SelectedIndex = 2
                Case "X-JPG-FOLDERNO"
                    ComboBox1.SelectedIndex = 3
            End Select
            ' Setting ComboBox1.SelectedIndex above may already have filled TextBox1 from the
            ' selected message when FilterNode is set; assigning here afterwards makes the rule's
            ' own value win.
            TextBox1.Text = Mid(stArray(1), InStr(stArray(1), " ") + 1)
            Button7.Enabled = True
        Else
            Button1.Enabled = True
            Button5.Enabled = True
            Button6.Enabled = True

            Dim ChgStr As String
            ChgStr = TreeView1.SelectedNode.FullPath
            ChgStr = Replace(ChgStr, "振り分け設定\", "vmgViewer\")

            TreeView2.SelectedNode = NodeSelect(ChgStr, TreeView2.Nodes)
            ComboBox1.SelectedIndex = -1
            TextBox1.Text = ""
            Button7.Enabled = False
        End If
    End Sub

    Private Sub TreeView2_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView2.AfterSelect
        ' During Load, TreeView2 is selected before any rule node exists, so this return keeps the
        ' SelectedNode accesses below from running on an empty tree.
        If TreeView1.GetNodeCount(False) = 0 Then Exit Sub
        If TreeView1.SelectedNode.FullPath = "振り分け設定" Then
            Button7.Enabled = False
            Exit Sub
        End If

        If TreeView1.SelectedNode.GetNodeCount(False) = 0 Then
            Dim ChgStr As String
            ChgStr = TreeView1.SelectedNode.Parent.FullPath
            ChgStr = Replace(ChgStr, "振り分け設定\", "vmgViewer\")
            ' Update is allowed only while TreeView2 shows the rule's current folder. For example,
            ' "vmgViewer\受信箱\sub\" matches the TreeView2 path "vmgViewer\受信箱\sub" plus the
            ' backslash.
            If ChgStr = (TreeView2.SelectedNode.FullPath + "\") Then
                Button7.Enabled = True
            Else
                Button7.Enabled = False
            End If
        Else
            Button7.Enabled = False
        End If
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        ' Only when the form was opened for a message: each header choice copies the matching
        ' ListView1 column (2 From, 3 To, 1 Subject, 7 folder number), addresses going through
        ' PicUpAddress. An index of -1 matches no case.
        If FilterNode Is Nothing Then Exit Sub
        Select Case ComboBox1.SelectedIndex
            Case 0
                TextBox1.Text = PicUpAddress(frm1.ListView1.SelectedItems(0).SubItems(2).Text)
            Case 1
                TextBox1.Text = PicUpAddress(frm1.ListView1.SelectedItems(0).SubItems(3).Text)
            Case 2
                TextBox1.Text = frm1.ListView1.SelectedItems(0).SubItems(1).Text
            Case 3
                TextBox1.Text = frm1.ListView1.SelectedItems(0).SubItems(7).Text
        End Select
    End Sub

    ''' <summary>
    ''' Adds a new rule under the folder selected in TreeView2, creating that folder's group if none
    ''' exists, and selects the new rule.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        'その1：条件が設定されていない
        If ComboBox1.Text = "" Then
            MessageBox.Show("条件が正しく設定されていません。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ComboBox1.Focus()
            Exit Sub
        End If
        If TextBox1.Text = "" Then
            MessageBox.Show("条件が正しく設定されていません。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            TextBox1.Focus()
            Exit Sub
        End If
        'その2：振り分け先が設定されていない
        If TreeView2.SelectedNode.Text = "vmgViewer" Then
            MessageBox.Show("振り分け先フォルダが正しく設定されていません。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        Dim headerName As String
        Dim CompareNode, BaseNode, ChgNode As TreeNode
        Dim chkflag As Boolean
        ' The index order 0 From, 1 To, 2 Subject, 3 X-JPG-FOLDERNO is the same one
        ' TreeView1_AfterSelect uses to map text back to an index.
        Select Case ComboBox1.SelectedIndex
            Case 0
                headerName = "From"
            Case 1
                headerName = "To"
            Case 2
                headerName = "Subject"
            Case 3
                headerName = "X-JPG-FOLDERNO"
        End Select

        CompareNode = TreeView1.Nodes(0)
        BaseNode = CompareNode
        chkflag = False
        For Each CompareNode In CompareNode.Nodes
            ' Mid from position 11 drops the 10-character "vmgViewer\" prefix, so
            ' "vmgViewer\受信箱\sub" becomes "受信箱\sub\" once the backslash is added; this is the same
            ' key the loader builds from filter.def.
            If Mid(CompareNode.FullPath, InStr(CompareNode.FullPath, "\") + 1, Len(CompareNode.FullPath)) = Mid(TreeView2.SelectedNode.FullPath, 11, Len(TreeView2.SelectedNode.FullPath)) + "\" Then
                BaseNode = CompareNode
                chkflag = True
            End If
        Next
        If chkflag = False Then
            BaseNode = BaseNode.Nodes.Add(Mid(TreeView2.SelectedNode.FullPath, 11, Len(TreeView2.SelectedNode.FullPath)) + "\")
            BaseNode.ImageIndex = 2
            BaseNode.SelectedImageIndex = 3
        End If
        If RadioButton1.Checked = True Then
            ' Checked RadioButton1 writes no flag; otherwise ":X " marks the rule, and Button2
            ' turns that marker into the "X" field.
            ChgNode = BaseNode.Nodes.Add(headerName + ": " + TextBox1.Text)
        Else
            ChgNode = BaseNode.Nodes.Add(headerName + ":X " + TextBox1.Text)
        End If
        TreeView1.Nodes(0).Expand()
        TreeView1.SelectedNode = ChgNode
        BaseNode.Expand()
        EditFlag = 1
    End Sub


    ''' <summary>
    ''' Closes without writing; filter.def keeps its contents unless Button2 was used.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        If EditFlag = 1 Then
            Dim i As Int32
            i = MessageBox.Show("変更を破棄してよろしいですか？　　", "警告", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            ' MessageBox.Show returns a DialogResult whose Yes value equals MsgBoxResult.Yes, so
            ' the comparison holds after conversion to Int32.
            If i = MsgBoxResult.Yes Then Me.Close()
        Else
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Overwrites filter.def (append is False) with one line per rule, in the form folder, header,
    ''' value and flag, separated by tabs and ending in CRLF.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim filterFile As String = System.IO.Path.Combine(MailPath, "filter.def")
        Dim sw As New System.IO.StreamWriter(filterFile, False, System.Text.Encoding.GetEncoding(932))
        Dim result As Object
        Dim CompareNode As TreeNode
        Dim ChildNode As TreeNode
        Dim TmpStr As String
        ' Groups and rules are written in tree order, so the order set by Button5 and Button6
        ' becomes the line order in the file. A group with no rules writes nothing.
        For Each CompareNode In TreeView1.Nodes(0).Nodes
            For Each ChildNode In CompareNode.Nodes
                TmpStr = CompareNode.Text
                TmpStr = System.Text.RegularExpressions.Regex.Replace(TmpStr, "^受信箱", "!!!受信箱")
                TmpStr = System.Text.RegularExpressions.Regex.Replace(TmpStr, "^送信箱", "!!!送信箱")
                TmpStr = System.Text.RegularExpressions.Regex.Replace(TmpStr, "^ごみ箱", "!!ごみ箱")

                result = Split(ChildNode.Text, ":")
                ' A plain colon split only detects the flag. "Subject: a:b" gives " a" as the
                ' second piece, which does not start with "X", and the later split on ": " with
                ' limit 2 gives "Subject" and "a:b".
                If Strings.Left(result(1), 1) = "X" Then
                    result = Split(ChildNode.Text, ":X ")
                    sw.Write(TmpStr & vbTab & result(0) & vbTab & result(1) & vbTab & "X" & vbCrLf)
                Else
                    result = Split(ChildNode.Text, ": ", 2)
                    sw.Write(TmpStr & vbTab & result(0) & vbTab & result(1) & vbTab & vbCrLf)
                End If
            Next
        Next
        sw.Close()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Also reached through the Delete key. A FullPath with no backslash is the root, which cannot
    ''' be deleted.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim dpaths As Object
        Dim ChgNode As TreeNode
        Dim resp As Int32
        ChgNode = TreeView1.SelectedNode
        dpaths = Split(ChgNode.FullPath, "\")
        If UBound(dpaths) < 1 Then
            Exit Sub
        End If
        resp = MessageBox.Show("選択中のアイテムを削除します。　　" & vbCrLf & "よろしいですか？", "質問", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        If resp <> MsgBoxResult.Yes Then
            Exit Sub
        End If
        ' Deleting a group's last rule removes the group too, so no empty group remains; a group
        ' that is the only child of the root is removed alone.
        If ChgNode.Parent.GetNodeCount(False) = 1 Then
            If ChgNode.Parent.FullPath = TreeView1.Nodes(0).FullPath Then
                ChgNode.Remove()
            Else
                ChgNode.Parent.Remove()
            End If
        Else
            ChgNode.Remove()
        End If
        EditFlag = 1
    End Sub

    ''' <summary>
    ''' Moves the selected group one place up among the root's children; the button is enabled only
    ''' when a group is selected.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Dim ChgNode, TmpWork As TreeNode
        Dim dpaths As Object
        Dim i As Int32

        ChgNode = TreeView1.SelectedNode
        dpaths = Split(ChgNode.FullPath, "\")
        If UBound(dpaths) < 1 Then
            Exit Sub
        End If
        If TreeView1.SelectedNode.Index = 0 Then
            Exit Sub
        End If
        TmpWork = TreeView1.SelectedNode
        i = TreeView1.SelectedNode.Index - 1
        ' Removing first and then inserting at Index-1 swaps the group with its upper neighbour.
        ' For example, with A, B, C and C selected, C goes back in at 1, giving A, C, B.
        TreeView1.SelectedNode.Remove()
        TreeView1.Nodes(0).Nodes.Insert(i, TmpWork)
        ChgNode = TreeView1.Nodes(0).Nodes(i)
        TreeView1.SelectedNode = ChgNode
        EditFlag = 1
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        Dim ChgNode, TmpWork As TreeNode
        Dim dpaths As Object
        Dim i As Int32

        ChgNode = TreeView1.SelectedNode
        dpaths = Split(ChgNode.FullPath, "\")
        If UBound(dpaths) < 1 Then
            Exit Sub
        End If
        ' The last group cannot move down; its index equals the root's child count minus one.
        If TreeView1.SelectedNode.Index = TreeView1.Nodes(0).GetNodeCount(False) - 1 Then
            Exit Sub
        End If
        TmpWork = TreeView1.SelectedNode
        ' The index is taken before removal. With A, B, C and A selected, i is 1, removing A
        ' leaves B, C, and inserting at 1 gives B, A, C.
        i = TreeView1.SelectedNode.Index + 1
        TreeView1.SelectedNode.Remove()
        TreeView1.Nodes(0).Nodes.Insert(i, TmpWork)

        ChgNode = TreeView1.Nodes(0).Nodes(i)
        TreeView1.SelectedNode = ChgNode
        EditFlag = 1
    End Sub




    ''' <summary>
    ''' Rewrites the selected rule's header, value and flag after the same checks as Button4.
    ''' </summary>
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        'その1：条件が設定されていない
        If ComboBox1.Text = "" Then
            MessageBox.Show("条件が正しく設定されていません。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ComboBox1.Focus()
            Exit Sub
        End If
        If TextBox1.Text = "" Then
            MessageBox.Show("条件が正しく設定されていません。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            TextBox1.Focus()
            Exit Sub
        End If
        'その2：振り分け先が設定されていない
        If TreeView2.SelectedNode.Text = "vmgViewer" Then
            MessageBox.Show("振り分け先フォルダが正しく設定されていません。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        Dim headerName As String
        Dim CompareNode, BaseNode As TreeNode
        Dim chkflag As Boolean
        Select Case ComboBox1.SelectedIndex
            Case 0
                headerName = "From"
            Case 1
                headerName = "To"
            Case 2
                headerName = "Subject"
            Case 3
                headerName = "X-JPG-FOLDERNO"
        End Select
        CompareNode = TreeView1.Nodes(0)
        BaseNode = CompareNode
        chkflag = False
        For Each CompareNode In CompareNode.Nodes
            If Mid(CompareNode.FullPath, InStr(CompareNode.FullPath, "\") + 1, Len(CompareNode.FullPath)) = Mid(TreeView2.SelectedNode.FullPath, 11, Len(TreeView2.SelectedNode.FullPath)) + "\" Then
                BaseNode = CompareNode
                chkflag = True
            End If
        Next
        If chkflag = False Then
            BaseNode = BaseNode.Nodes.Add(Mid(TreeView2.SelectedNode.FullPath, 11, Len(TreeView2.SelectedNode.FullPath)))
            BaseNode.ImageIndex = 2
            BaseNode.SelectedImageIndex = 3
        End If
        ' Button7 is enabled only while TreeView2 shows the rule's own folder, so the group found
        ' above is normally the rule's parent; only the selected node's text is rewritten, and the
        ' node is not moved.
        If RadioButton1.Checked = True Then
            TreeView1.SelectedNode.Text = headerName + ": " + TextBox1.Text
        Else
            TreeView1.SelectedNode.Text = headerName + ":X " + TextBox1.Text
        End If
        BaseNode.Expand()
        EditFlag = 1
    End Sub

    Private Sub TreeView1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TreeView1.KeyDown
        If e.KeyCode = Keys.Delete Then
            ' Routes the Delete key through Button1_Click, so keyboard deletion gets the same root
            ' check and confirmation.
            Button1_Click(sender, e)
        End If
    End Sub

End Class
