' Routes toolbar and menu commands to existing handlers, and runs the folder tree: selecting a
' folder, renaming it, showing feedback while an item is dragged over it, and dropping mail items
' or folders onto it. Folder nodes keep their directory path in Tag, and the root node's Tag is
' "root". Savetarget holds the folder last chosen by the user. Drag handlers move the selection to
' the node under the pointer and put Savetarget back when a drop is refused. DragFlg and DropFlg
' keep AfterSelect from reloading the list during that. Renames and moves also rewrite folder
' paths in filter.def, where the root segment is dropped and a top-level box gets a "!!!" or "!!"
' prefix.
Option Strict Off
Option Explicit On


Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "'宣言"

#End Region


#Region "'デバイスコントロールタブ"

    ''' <summary>
    ''' Chooses the action by the button's position in ToolBar1.Buttons, not by its text or tag, so
    ''' adding or reordering buttons shifts these cases. An index with no Case does nothing.
    ''' </summary>
    Private Sub ToolBar1_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar1.ButtonClick

        Dim FontTargetName As String
        Dim FontTargetSize As String
        Dim FontTargetWeight As String
        Dim FontTargetStyle As String
        Dim CssLine As String
        Dim CssCols As Object

        ' Turns off label editing first, because the rename error path in AfterLabelEdit switches
        ' it on to let the user retry, and it would otherwise stay on.
        TreeView1.LabelEdit = False
        Select Case ToolBar1.Buttons.IndexOf(e.Button)

            Case 1  '開く
                menuOpen_Click(sender, e)
            Case 2  '保存
                menuSave_Click(sender, e)
            Case 3  '全て保存
                menuSaveAllA_Click(sender, e)
            Case 5  '印刷
                menuPrint_Click(sender, e)
            Case 6  '印刷ﾌﾟﾚﾋﾞｭｰ
                menuPreview_Click(sender, e)
            Case 8  '前のﾒｯｾｰｼﾞ
                PrevMailView()
            Case 9  '次のﾒｯｾｰｼﾞ
                NextMailView(0)
            Case 11 '全て選択
                menuSelectAll_Click(sender, e)
            Case 12 '検索
                menuFind_Click(sender, e)

            Case 13 '削除
                menu2Delete_Click(sender, e)
            ' The same button opens account properties when the tree has focus and mail properties
            ' when anything else has focus, so the result depends on which control was clicked
            ' last.
            Case 15 '属性
                'フォーカスがどのコントロールに当たってるかで判断
                If Me.ActiveControl.Name = "TreeView1" Then
                    '属性(アカウント)
                    menu4Propaty_Click(sender, e)
                Else
                    '属性(メールデータ)
                    menu2Propaty_Click(sender, e)
                End If

            ' Builds the dialog's starting font from html.css, read in code page 932. Each line is
            ' split on ": " and the property name is compared exactly. For example, "font-size:
            ' 10pt;" gives "10", and "font-family: 'Serif';" gives "Serif".
            Case 16 '設定
                'フォント読み込み
                Dim pfile As New System.IO.StreamReader(System.IO.Path.Combine(HtmlPath, "html.css"), System.Text.Encoding.GetEncoding(932))
                While pfile.Peek() > -1
                    CssLine = pfile.ReadLine()
                    CssCols = Split(CssLine, ": ")
                    If CssCols(0) = "font-size" Then
                        FontTargetSize = Replace(CssCols(1), "pt;", "")
                    End If
                    If CssCols(0) = "font-family" Then
                        FontTargetName = Replace(CssCols(1), "'", "")
                        FontTargetName = Replace(FontTargetName, ";", "")
                    End If
                    If CssCols(0) = "font-weight" Then
                        FontTargetWeight = CssCols(1)
                        FontTargetWeight = Replace(FontTargetWeight, ";", "")
                    End If
                    If CssCols(0) = "font-style " Then
                        FontTargetStyle = CssCols(1)
                        FontTargetStyle = Replace(FontTargetStyle, ";", "")
                    End If
                End While
                pfile.Close()

                ' Any weight other than "normal" counts as bold, and any style other than "normal"
                ' counts as italic. For example, weight "bold" with style "italic" gives Bold +
                ' Italic, and "normal"/"normal" gives Regular.
                BodyFontName = FontTargetName
                BodyFontSize = FontTargetSize
                If FontTargetWeight = "normal" Then
                    If FontTargetStyle = "normal" Then
                        BodyFontStyle = FontStyle.Regular
                    Else
                        BodyFontStyle = FontStyle.Italic
                    End If

                Else
                    If FontTargetStyle = "normal" Then
                        BodyFontStyle = FontStyle.Bold
                    Else
                        BodyFontStyle = FontStyle.Bold + FontStyle.Italic
                    End If
                End If
                FontDialog1.ShowApply = True
                FontDialog1.ShowEffects = False
                ' The variables that html.css does not set are still Nothing when this Font is
                ' built, so the file must hold at least a family and a size.
                FontDialog1.Font = New Font(BodyFontName, BodyFontSize, BodyFontStyle)
                If FontDialog1.ShowDialog() = DialogResult.Cancel Then
                    Exit Sub
                End If

                ' Once the dialog is confirmed, the choice goes through the same Apply handler
                ' that the dialog's Apply button uses.
                FontDialog1_Apply(FontDialog1, e)

            Case 17 'ｱﾄﾞﾚｽ帳
                menuAddress_Click(sender, e)

            Case 18 '添付表示
                menuAttach_Click(sender, e)

            Case 20 'カスタムフィルタ
                menufilter_Click(sender, e)

            ' Hides the tree and the list by shrinking them to zero size rather than hiding the
            ' controls. The old sizes are kept, so the restore branch only works after a hide has
            ' stored them.
            Case 21 'ツリーリストを消す
                'ツリーリスト消し
                If ToolBarButton21.Pushed = True Then
                    '領域-消し
                    SaveTreeViewSize = TreeView1.Size
                    SaveListViewSize = ListView1.Size
                    TreeView1.Size = New System.Drawing.Size(0, 0)
                    ListView1.Size = New System.Drawing.Size(0, 0)
                Else
                    '領域-復活
                    TreeView1.Size = SaveTreeViewSize
                    ListView1.Size = SaveListViewSize
                End If

        End Select
    End Sub

#End Region


#Region "'デバイスコントロールタグ5"

    Private Sub menu5Recv_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menu5Recv.Click
        menuSaveAllR_Click(sender, e)
    End Sub

    Private Sub menu5Send_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menu5Send.Click
        menuSaveAllS_Click(sender, e)
    End Sub

#End Region


#Region "'TREEVIEW関連"

    ''' <summary>
    ''' Runs on every selection change. It records the chosen folder, sets the mail type from the
    ''' top-level box, reloads the list and clears the temporary attachment folder.
    ''' </summary>
    Private Sub TreeView1_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterSelect

        Dim strAttach As String

        With TreeView1

            'ドラッグ中は実行しない
            If DragFlg = 1 Then
                Exit Sub
            End If
            'ドロップ中は実行しない
            If DropFlg = 1 Then
                Exit Sub
            End If

            '選択フォルダの判断
            mySelectedNode = .SelectedNode
            Savetarget = .SelectedNode

            Dim tmpStr As String
            ' The first 13 characters are the root name, a backslash and a three-character box
            ' name. The trash box counts as a receive folder. The root node keeps whatever types
            ' were set before.
            tmpStr = Microsoft.VisualBasic.Left(.SelectedNode.FullPath, 13)
            If tmpStr = "vmgViewer\受信箱" Or tmpStr = "vmgViewer\ごみ箱" Then
                motoFolderType = "recv"
                sakiFolderType = "recv"
            ElseIf tmpStr = "vmgViewer\送信箱" Then
                motoFolderType = "send"
                sakiFolderType = "send"
            End If
            Me.Refresh()
            NowMailId = ""
            HtmlClear()
            ' The root holds no mail, so both lists are emptied and the count shows 0 instead of
            ' loading a folder.
            If TreeView1.SelectedNode.Tag = "root" Then
                ListView1.Items.Clear()
                ListView2.Items.Clear()
                StatusBarPanel2.Text = ListView1.Items.Count & " 件　　"
            Else
                NowFolderNo = e.Node.FullPath
                TreeView1.Refresh()
                sub_ListView()
            End If
            Dim tmpFullPath As String
            tmpFullPath = TreeView1.SelectedNode.FullPath
            ' Drops the root segment for the search window title. For example, "vmgViewer\受信箱\A"
            ' has its first "\" at position 10 and length 15, so Right keeps the last 5
            ' characters, "受信箱\A". The root alone has no "\" and stays whole.
            tmpFullPath = Microsoft.VisualBasic.Right(tmpFullPath, Len(tmpFullPath) - InStr(tmpFullPath, "\"))

            '検索
            frm2.Text = "検索 [" & tmpFullPath & "]"
            frm2.Refresh()


            ' The temporary attachment folder is deleted with all its contents every time the
            ' selection changes.
            strAttach = System.IO.Path.Combine(AttachFolderPath, "temp")
            If System.IO.Directory.Exists(strAttach) Then
                System.IO.Directory.Delete(strAttach, True)
            End If

        End With

    End Sub

    ''' <summary>
    ''' The root and the three fixed boxes can never be renamed. The comparison is on FullPath, so a
    ''' user folder with a different path is not affected.
    ''' </summary>
    Private Sub TreeView1_BeforeLabelEdit(ByVal sender As System.Object, ByVal e As System.Windows.Forms.NodeLabelEditEventArgs) Handles TreeView1.BeforeLabelEdit
        '移動不可ノードは変更不能にする
        If TreeView1.SelectedNode.FullPath = "vmgViewer" Or _
            TreeView1.SelectedNode.FullPath = "vmgViewer\受信箱" Or _
            TreeView1.SelectedNode.FullPath = "vmgViewer\送信箱" Or _
            TreeView1.SelectedNode.FullPath = "vmgViewer\ごみ箱" Then
            e.CancelEdit = True
        End If

    End Sub

    ''' <summary>
    ''' Renames the folder on disk and then brings the node's text, its Tag paths and the filter
    ''' definitions in line with the new name. Every refusal cancels the edit and starts it again so
    ''' the user can correct the name.
    ''' </summary>
    Private Sub TreeView1_AfterLabelEdit(ByVal sender As System.Object, ByVal e As System.Windows.Forms.NodeLabelEditEventArgs) Handles TreeView1.AfterLabelEdit

        Dim getLabel As String

        Dim Motopath As String
        Dim Sakipath As String
        Dim MotoDirPath As String
        Dim ZenpathRev As String
        Dim tmpStr As String
        Dim tmptNode As TreeNode

        tmptNode = TreeView1.SelectedNode


        getLabel = e.Label
        getLabel = RTrim(getLabel)
        ' e.Label is Nothing when the user leaves the text unchanged. A blank name, or one that
        ' differs only by trailing spaces, is also ignored without a message.
        If getLabel Is Nothing Or getLabel = e.Node.Text Or getLabel = "" Then
            e.CancelEdit = True
            Exit Sub
        End If


        ' Converts the old path to the filter.def form. For example, "vmgViewer\受信箱\Work" becomes
        ' "受信箱\Work" and then "!!!受信箱\Work". Under the trash box it would be "!!ごみ箱\Work".
        Motopath = TreeView1.SelectedNode.FullPath

        Motopath = Mid(Motopath, InStr(Motopath, "\") + 1, Len(Motopath))
        tmpStr = Microsoft.VisualBasic.Left(Motopath, 3)

        If tmpStr = "受信箱" Or tmpStr = "送信箱" Then
            Motopath = "!!!" & Motopath
        ElseIf tmpStr = "ごみ箱" Then
            Motopath = "!!" & Motopath
        End If


        If getLabel.Length > 0 Then
            If getLabel.IndexOfAny(New Char() {System.IO.Path.DirectorySeparatorChar, _
            System.IO.Path.AltDirectorySeparatorChar, _
            System.IO.Path.VolumeSeparatorChar, _
            "*", "?", """", "<", ">", "|"}) = -1 Then	 '使用不可文字列の検査

                ' The new directory is the parent's Tag path joined with the new name, so the
                ' rename never leaves the parent directory.
                Sakipath = TreeView1.SelectedNode.Parent.Tag
                Sakipath = System.IO.Path.Combine(Sakipath, getLabel)
                MotoDirPath = TreeView1.SelectedNode.Tag
                If System.IO.Directory.Exists(Sakipath) = True Then
                    MessageBox.Show("その名前は既に使われています。　　", "エラー", _
                    MessageBoxButtons.OK, MessageBoxIcon.Error)
                    e.CancelEdit = True
                    TreeView1.LabelEdit = True
                    e.Node.BeginEdit()
                    Exit Sub
                End If

                '!!始まりフォルダ名を禁止するよう追記
                If Microsoft.VisualBasic.Left(getLabel, 2) = "!!" Then
                    MessageBox.Show("!!で始まるフォルダ名は使用できません。　　", "エラー", _
                    MessageBoxButtons.OK, MessageBoxIcon.Error)
                    e.CancelEdit = True
                    TreeView1.LabelEdit = True
                    e.Node.BeginEdit()
                    Exit Sub
                End If
                If getLabel = "attach" Or getLabel = "temp" Then
                    MessageBox.Show("その名前のフォルダは作成できません。　　", "エラー", _
                    MessageBoxButtons.OK, MessageBoxIcon.Error)
                    e.CancelEdit = True
                    TreeView1.LabelEdit = True
                    e.Node.BeginEdit()
                    Exit Sub
                End If
            Else
                MessageBox.Show("使用できない文字が含まれています。　　", "エラー", _
                MessageBoxButtons.OK, MessageBoxIcon.Error)
                e.CancelEdit = True
                TreeView1.LabelEdit = True
                e.Node.BeginEdit()
                Exit Sub
            End If
        Else
            e.CancelEdit = True
            TreeView1.LabelEdit = True
            e.Node.BeginEdit()
            Exit Sub
        End If

        If TreeView1.SelectedNode.IsEditing = False Then
            TreeView1.LabelEdit = False
        End If

        ' The directory is moved before the node is changed. If Move throws, the tree still shows
        ' the old name.
        System.IO.Directory.Move(MotoDirPath, Sakipath)
        TreeView1.Refresh()
        TreeView1.SelectedNode.Text = getLabel
        TreeView1.SelectedNode.Tag = System.IO.Path.Combine(TreeView1.SelectedNode.Parent.Tag, getLabel)

        TagRebuild(TreeView1.SelectedNode)
        ' Text was already set to the trimmed name. Cancelling stops the control from then
        ' applying the untrimmed e.Label over it.
        e.CancelEdit = True

        ZenpathRev = TreeView1.SelectedNode.FullPath

        ZenpathRev = Mid(ZenpathRev, InStr(ZenpathRev, "\") + 1, Len(ZenpathRev))
        tmpStr = Microsoft.VisualBasic.Left(ZenpathRev, 3)

        If tmpStr = "受信箱" Or tmpStr = "送信箱" Then
            ZenpathRev = "!!!" & ZenpathRev
        ElseIf tmpStr = "ごみ箱" Then
            ZenpathRev = "!!" & ZenpathRev
        End If

        '各フォルダのフィルターの書き換え
        FilterDefChg(Motopath & "\", ZenpathRev & "\")

        ' The selection is cleared while the siblings are sorted, and the renamed node is selected
        ' again afterwards.
        TreeView1.SelectedNode = Nothing
        SortNode(tmptNode.Parent)
        TreeView1.SelectedNode = tmptNode

    End Sub


    '//ドラッグ中
    Private Sub TreeView1_DragOver(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TreeView1.DragOver

        Dim dropTarget As System.Windows.Forms.TreeNode
        Dim TreeView1 As TreeView = CType(sender, TreeView)
        Dim desktopLV As ListView

        TreeView1.Focus()

        'コントロールキーが押されているか調べる
        'コントロールキーにはShiftキーも含まれる
        If (Control.ModifierKeys And Keys.Control) = Keys.Control And (e.AllowedEffect And DragDropEffects.Copy) = DragDropEffects.Copy Then
            'コントロールキーが押されていればCopy
            'ShiftとCtrlが同時に押されていればＣopy
            e.Effect = DragDropEffects.Copy
        ElseIf (Control.ModifierKeys And Keys.Alt) = Keys.Alt And (e.AllowedEffect And DragDropEffects.Link) = DragDropEffects.Link Then
            'ALTキーが押されていればLink
            e.Effect = DragDropEffects.Link
        ElseIf (e.AllowedEffect And DragDropEffects.Move) = DragDropEffects.Move Then
            'Moveならコントロールキーが押されていなくてもMoveになる
            e.Effect = DragDropEffects.Move
        Else
            'それ以外はNone
            e.Effect = DragDropEffects.None
        End If

        ' Mail items dragged from the list are refused on the root and on the folder they came
        ' from, Savetarget.
        If (e.Effect <> DragDropEffects.None) Then
            'ドラッグされているデータ形式か調べる
            If e.Data.GetDataPresent(GetType(System.Windows.Forms.ListViewItem)) Then
                'マウスポインタの位置のノードを取得
                dropTarget = TreeView1.GetNodeAt(TreeView1.PointToClient(New Point(e.X, e.Y)))

                'ListViewからのドロップ
                desktopLV = CType(e.Data.GetData(GetType(System.Windows.Forms.ListView)), ListView)

                '移動不可ノードは移動不能にする
                If dropTarget IsNot Nothing AndAlso dropTarget IsNot desktopLV AndAlso dropTarget.FullPath <> "vmgViewer" Then
                    ' With Alt held, the pointer folder is always selected, because an Alt drop
                    ' opens that folder's filter dialog.
                    If (Control.ModifierKeys And Keys.Alt) <> Keys.Alt Then
                        '移動ノードが同じでない時はノード移動、同じ場合はリスト選択とし無効化
                        If dropTarget Is Savetarget = False Then
                            '選択場所が変わった時は「選択」
                            If dropTarget.IsSelected = False Then
                                TreeView1.SelectedNode = dropTarget
                            End If
                        Else
                            e.Effect = DragDropEffects.None
                            TreeView1.SelectedNode = Savetarget
                        End If
                    Else
                        TreeView1.SelectedNode = dropTarget
                    End If
                    'フォルダ間の移動
                Else
                    e.Effect = DragDropEffects.None
                    TreeView1.SelectedNode = Savetarget
                End If
                '同一ツリー内フォルダ移動
            ElseIf e.Data.GetDataPresent(GetType(System.Windows.Forms.TreeNode)) Then
                ' A dragged folder is refused on itself, on any of its descendants, on the root
                ' and on its current parent, since a move to the parent would change nothing.
                If e.Effect <> DragDropEffects.None Then
                    'マウスポインタの座標からNodeを取得
                    Dim tree As System.Windows.Forms.TreeView = CType(sender, TreeView)
                    dropTarget = tree.GetNodeAt(tree.PointToClient(New Point(e.X, e.Y)))

                    Dim moveNode As TreeNode

                    'ドラッグされているデータを取得
                    moveNode = CType(e.Data.GetData(GetType(System.Windows.Forms.TreeNode)), System.Windows.Forms.TreeNode)

                    If dropTarget IsNot Nothing AndAlso dropTarget IsNot moveNode AndAlso Not IsChildNode(moveNode, dropTarget) AndAlso dropTarget.FullPath <> "vmgViewer" AndAlso dropTarget IsNot moveNode.Parent Then
                        '同じでない場合  移動可能だった場合
                        If dropTarget.IsSelected = False Then
                            TreeView1.SelectedNode = dropTarget
                        End If
                    Else
                        e.Effect = DragDropEffects.None
                        TreeView1.SelectedNode = Savetarget
                    End If
                End If
            Else
                e.Effect = DragDropEffects.None
                TreeView1.SelectedNode = Savetarget
            End If
        Else
            e.Effect = DragDropEffects.None
            TreeView1.SelectedNode = Savetarget
        End If

        ' Making the neighbouring nodes visible scrolls the tree while dragging near its top or
        ' bottom edge. dropTarget stays Nothing for a refused data type, so no scroll happens
        ' then.
        If Not dropTarget Is Nothing Then
            If Not dropTarget.PrevVisibleNode Is Nothing Then
                If dropTarget.PrevVisibleNode.IsVisible = False Then
                    dropTarget.PrevVisibleNode.EnsureVisible()
                End If
            End If

            If Not dropTarget.NextVisibleNode Is Nothing Then
                If dropTarget.NextVisibleNode.IsVisible = False Then
                    dropTarget.NextVisibleNode.EnsureVisible()
                End If
            End If
        End If

    End Sub

    '//ドラッグドロップ
    '同一ツリー内フォルダ移動
    Private Sub TreeView1_DragDrop(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TreeView1.DragDrop
        ' Handles three kinds of drop. With Alt held it opens the filter dialog for the folder. A
        ' mail-item drop moves or copies items. A folder drop moves the folder's subtree and
        ' rewrites the filter paths.
        Dim iMoveType As Integer
        Dim movedFlg As Boolean = False

        Dim amoto As New ArrayList
        Dim masaki As New ArrayList
        Dim RootMoveNode As TreeNode
        Dim TreeView1 As TreeView = CType(sender, TreeView)
        Dim dropTarget As System.Windows.Forms.TreeNode
        Dim desktopLV As ListView
        Dim Motopath As String
        Dim Sakipath As String
        Dim tmpStr As String

        ' DropFlg stays 1 while this handler runs, so selection changes made here do not reload
        ' the list. It is cleared near the end of the handler.
        DragFlg = 0
        DropFlg = 1

        'マウスポインタの座標からNodeを取得
        Dim tree As System.Windows.Forms.TreeView = CType(sender, TreeView)
        dropTarget = tree.GetNodeAt(tree.PointToClient(New Point(e.X, e.Y)))
        desktopLV = CType(e.Data.GetData(GetType(System.Windows.Forms.ListView)), ListView)

        If (Control.ModifierKeys And Keys.Alt) = Keys.Alt Then
            'マウスポインタのあるフォルダを取得する
            FilterNode = dropTarget.FullPath
            frm1 = Me
            Dim frmFil As New frmFilter
            frmFil.ShowDialog(frm1)
            TreeView1.SelectedNode = Savetarget
            ListView1.Focus()
        ElseIf e.Data.GetDataPresent(GetType(System.Windows.Forms.ListViewItem)) Then
            If dropTarget IsNot Nothing AndAlso dropTarget IsNot desktopLV AndAlso dropTarget.FullPath <> "vmgViewer" Then

                ' For item drops, Motopath is the target folder and Sakipath is the current
                ' folder. MoveItem takes the source first, and motoFolderType and sakiFolderType
                ' are set to match that order.
                Motopath = dropTarget.FullPath
                Sakipath = NowFolderNo

                iMoveType = e.Effect

                tmpStr = Microsoft.VisualBasic.Left(Sakipath, 13)
                If tmpStr = "vmgViewer\受信箱" Or tmpStr = "vmgViewer\ごみ箱" Then
                    motoFolderType = "recv"
                ElseIf tmpStr = "vmgViewer\送信箱" Then
                    motoFolderType = "send"
                End If

                tmpStr = Microsoft.VisualBasic.Left(Motopath, 13)
                If tmpStr = "vmgViewer\受信箱" Or tmpStr = "vmgViewer\ごみ箱" Then
                    sakiFolderType = "recv"
                ElseIf tmpStr = "vmgViewer\送信箱" Then
                    sakiFolderType = "send"
                End If

                ' The original folder is selected again before MoveItem, so ListView1 still lists
                ' the source folder's items. "all" is passed when every item in the list is
                ' selected.
                TreeView1.SelectedNode = Savetarget
                If ListView1.SelectedItems.Count = ListView1.Items.Count Then
                    MoveItem(Sakipath, Motopath, iMoveType, "all")
                Else
                    MoveItem(Sakipath, Motopath, iMoveType, "")
                End If
                ListView1.Focus()

            Else
                e.Effect = DragDropEffects.None
            End If
        ElseIf e.Data.GetDataPresent(GetType(System.Windows.Forms.TreeNode)) Then

            RootMoveNode = CType(e.Data.GetData(GetType(System.Windows.Forms.TreeNode)), System.Windows.Forms.TreeNode)

            Dim tmpNode As TreeNode
            Dim sakiNode As TreeNode


            'ドラッグ中の処理
            dropTarget = tree.GetNodeAt(tree.PointToClient(New Point(e.X, e.Y)))

            If dropTarget IsNot Nothing AndAlso dropTarget IsNot RootMoveNode AndAlso Not IsChildNode(RootMoveNode, dropTarget) AndAlso dropTarget.FullPath <> "vmgViewer" Then
                ' A drop onto the folder's current parent is refused here as well, matching
                ' DragOver.
                If RootMoveNode.Parent.FullPath <> dropTarget.FullPath Then
                    tmpNode = RootMoveNode
                    sakiNode = dropTarget

                    iMoveType = e.Effect

                    tmpStr = Microsoft.VisualBasic.Left(tmpNode.FullPath, 13)
                    If tmpStr = "vmgViewer\受信箱" Or tmpStr = "vmgViewer\ごみ箱" Then
                        motoFolderType = "recv"
                    ElseIf tmpStr = "vmgViewer\送信箱" Then
                        motoFolderType = "send"
                    End If

                    tmpStr = Microsoft.VisualBasic.Left(sakiNode.FullPath, 13)
                    If tmpStr = "vmgViewer\受信箱" Or tmpStr = "vmgViewer\ごみ箱" Then
                        sakiFolderType = "recv"
                    ElseIf tmpStr = "vmgViewer\送信箱" Then
                        sakiFolderType = "send"
                    End If

                    ' amoto and masaki end up as paired lists of old and new filter.def paths.
                    ' Each list is seeded with the encoded path of its subtree's top node plus a
                    ' trailing "\" and is filled by DefTblGene from the original node and its
                    ' clone, which have the same shape.
                    amoto.Clear()


                    'フィルター定義書き換え
                    Motopath = tmpNode.FullPath

                    Motopath = Mid(Motopath, InStr(Motopath, "\") + 1, Len(Motopath))
                    tmpStr = Microsoft.VisualBasic.Left(Motopath, 3)

                    If tmpStr = "受信箱" Or tmpStr = "送信箱" Then
                        Motopath = "!!!" & Motopath
                    ElseIf tmpStr = "ごみ箱" Then
                        Motopath = "!!" & Motopath
                    End If

                    If Motopath.EndsWith("\") = True Then
                        amoto.Add(Motopath)
                    Else
                        amoto.Add(Motopath & "\")
                    End If

                    DefTblGene(tmpNode, amoto)
                    FolderMove(tmpNode, sakiNode, iMoveType)

                    Dim NewNodec As TreeNode


                    ' A clone of the dragged node, with its children, is added under the target.
                    ' Its FullPath then gives the new encoded path.
                    NewNodec = RootMoveNode.Clone
                    sakiNode.Nodes.Add(NewNodec)

                    masaki.Clear()

                    'フォルダ－定義書き換え
                    Sakipath = NewNodec.FullPath

                    Sakipath = Mid(Sakipath, InStr(Sakipath, "\") + 1, Len(Sakipath))
                    tmpStr = Microsoft.VisualBasic.Left(Sakipath, 3)

                    If tmpStr = "受信箱" Or tmpStr = "送信箱" Then
                        Sakipath = "!!!" & Sakipath
                    ElseIf tmpStr = "ごみ箱" Then
                        Sakipath = "!!" & Sakipath
                    End If

                    If Sakipath.EndsWith("\") = True Then
                        masaki.Add(Sakipath)
                    Else
                        masaki.Add(Sakipath & "\")
                    End If


                    DefTblGene(NewNodec, masaki)

                    sakiNode.Expand()
                    TreeView1.SelectedNode = NewNodec
                    dropTarget = NewNodec
                    ' The new node's Tag is recomputed from its new tree path, because the cloned
                    ' Tag still points at the old directory.
                    TreeView1.SelectedNode.Tag = RealPathGet(TreeView1.SelectedNode.FullPath)

                    TagRebuild(TreeView1.SelectedNode)

                    TreeView1.SelectedNode.Expand()

                    '各フォルダのフィルターの書き換え
                    FilterDefConv(amoto, masaki)

                    movedFlg = True
                Else
                    e.Effect = DragDropEffects.None
                End If
            Else
                e.Effect = DragDropEffects.None
            End If

        Else
            e.Effect = DragDropEffects.None
        End If

        DropFlg = 0

        ' Reselects the moved folder only after DropFlg has been cleared.
        If movedFlg = True Then
            TreeView1.SelectedNode = dropTarget
        End If

    End Sub

    ''' <summary>
    ''' Restores the user's folder when a drag leaves the tree, unless that folder is the root.
    ''' </summary>
    Private Sub TreeView1_DragLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TreeView1.DragLeave

        With TreeView1
            If Savetarget.FullPath <> "vmgViewer" Then
                .SelectedNode = Savetarget
            End If
        End With

    End Sub

    'フィルター定義ファイル内のフォルダパスを置き換える
    Private Sub FilterDefChg(ByVal motoPath As Object, ByVal sakiPath As Object)
        ' Reads the whole of filter.def in code page 932 and replaces every occurrence of the old
        ' path text. The reader is closed before the file is overwritten with the same encoding.
        ' Callers pass paths ending in "\" so that only whole folder segments match.
        Dim defPath As String = System.IO.Path.Combine(MailPath, "filter.def")
        Dim sr As New System.IO.StreamReader(defPath, System.Text.Encoding.GetEncoding(932))
        Dim defText As String = sr.ReadToEnd()
        defText = Replace(defText, motoPath, sakiPath)
        sr.Close()
        Dim sw As New System.IO.StreamWriter(defPath, False, System.Text.Encoding.GetEncoding(932))
        sw.Write(defText)
        sw.Close()
    End Sub

#End Region

End Class
