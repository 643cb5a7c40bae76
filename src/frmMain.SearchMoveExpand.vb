' Highlights search terms inside the HTML of the shown message, moves, copies or deletes the
' selected messages between mail folders, copies directory trees, and keeps per-folder tree state
' in each folder's Folder.ini. SearchGene works on the shared HtmlText using the terms in
' strSearch and the options on frm2. MoveItem turns every ListView1 row into a tab-separated index
' line. It rewrites the source Folder.idx, appends the moved lines to the destination Folder.idx,
' then moves or copies each ".eml" file named by column 6 and reselects a row. ExpandRead and
' ExpandWrite walk the TreeView recursively, setting each node's Tag to its real path before
' touching its Folder.ini.
Option Explicit On

Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Splits HtmlText into tags and the text between them, wraps every search-term hit in a yellow
    ''' span inside the text parts only, then joins the parts and tags again in their original
    ''' order.
    ''' </summary>
    Private Sub SearchGene()
        'Geneの詳細検索処理
        If frm2.RadioButton2.Checked = True Then
            ' When RadioButton2 is selected, no highlighting is done and HtmlText is left
            ' unchanged.
            Exit Sub
        End If
        Dim i, j As Integer
        Dim tempword As String
        Dim oCap As MatchCollection
        Dim wideWord, upperWord, lowerWord, narrowWord As String
        Dim tagPattern As String = "<.*?>"
        ' oCap holds the tags and textParts the text around them, so textParts has one more entry
        ' than oCap. For "a<b>c" the parts are "a" and "c" and the single tag is "<b>". Without
        ' RegexOptions.Singleline the lazy pattern cannot span a line break.
        oCap = Regex.Matches(HtmlText, tagPattern, RegexOptions.Compiled)
        Dim textParts
        textParts = Regex.Split(HtmlText, tagPattern, RegexOptions.Compiled)

        ' This check comes after the split. An empty HtmlText would give one empty part, so the
        ' loops below are skipped.
        If HtmlText = "" Then Exit Sub

        For i = 0 To UBound(textParts)
            ' Parts that are empty or only a single line break hold nothing to highlight and are
            ' left as they are.
            If Not (textParts(i) = "" Or textParts(i) = vbNewLine Or textParts(i) = vbCr Or textParts(i) = vbLf) Then
                For j = 0 To strSearch.Count - 1
                    'Geneの全角・半角の場合分け処理
                    tempword = CType(strSearch.Item(j), String)
                    ' Each term becomes a literal inside the s/.../.../ expression. The backslash
                    ' is escaped first so that backslashes added by the later replaces are not
                    ' doubled. The slash is escaped because it delimits the expression. For
                    ' example, "a.b" becomes "a\.b".
                    tempword = Replace(tempword, "\", "\\")
                    tempword = Replace(tempword, "/", "\/")
                    tempword = Replace(tempword, "*", "\*")
                    tempword = Replace(tempword, "?", "\?")
                    tempword = Replace(tempword, "(", "\(")
                    tempword = Replace(tempword, ")", "\)")
                    tempword = Replace(tempword, "[", "\[")
                    tempword = Replace(tempword, "]", "\]")
                    tempword = Replace(tempword, ".", "\.")
                    tempword = Replace(tempword, "^", "\^")
                    tempword = Replace(tempword, "+", "\+")
                    tempword = Replace(tempword, "|", "\|")
                    tempword = Replace(tempword, "$", "\$")
                    tempword = Replace(tempword, "{", "\{")
                    tempword = Replace(tempword, "}", "\}")
                    ' With CheckBox2 unchecked, full-width, half-width and full-width upper- and
                    ' lower-case forms of the term also go into the alternation. With it checked,
                    ' only the term and its upper- and lower-case forms are used.
                    If frm2.CheckBox2.Checked = False Then
                        wideWord = StrConv(tempword, vbWide)
                        upperWord = StrConv(wideWord, vbUpperCase)
                        lowerWord = StrConv(wideWord, vbLowerCase)
                        narrowWord = StrConv(tempword, vbNarrow)
                        If frm2.CheckBox1.Checked = False Then
                            ' $1 puts the matched text back inside the span, so the original
                            ' spelling is kept. Each term runs in turn over the result of the
                            ' previous one. The two branches differ in the alternatives used and
                            ' in the trailing flags passed to bobj.
                            textParts(i) = mGlobal.bobj.Replace("s/(" & wideWord & "|" & upperWord & "|" & lowerWord & "|" & narrowWord & "|" & tempword & ")/<span style='background-color: #FFFF00'>$1<\/span>/kgi", textParts(i))
                        Else
                            textParts(i) = mGlobal.bobj.Replace("s/(" & wideWord & "|" & narrowWord & "|" & tempword & ")/<span style='background-color: #FFFF00'>$1<\/span>/kg", textParts(i))
                        End If
                    Else
                        upperWord = StrConv(tempword, vbUpperCase)
                        lowerWord = StrConv(tempword, vbLowerCase)
                        If frm2.CheckBox1.Checked = False Then
                            textParts(i) = mGlobal.bobj.Replace("s/(" & tempword & "|" & upperWord & "|" & lowerWord & ")/<span style='background-color: #FFFF00'>$1<\/span>/kgi", textParts(i))
                        Else
                            textParts(i) = mGlobal.bobj.Replace("s/(" & tempword & ")/<span style='background-color: #FFFF00'>$1<\/span>/kg", textParts(i))
                        End If
                    End If
                Next j
            End If
        Next i
        ' Parts and tags are interleaved again: part 0, tag 0, part 1, tag 1, and so on.
        HtmlText = ""
        For i = 0 To UBound(textParts)
            HtmlText += textParts(i)
            ' The last part has no tag after it, so the tag is added only while i is within oCap.
            If i <= oCap.Count - 1 Then
                HtmlText += oCap(i).Value
            End If
        Next i

    End Sub

    ''' <summary>
    ''' Builds index lines from all rows but acts only on the selected ones. In mode 2 it removes
    ''' their lines from the source Folder.idx and moves their files. In mode 1 the source index
    ''' stays as it is and the files are copied. With both folders being the trash, the files are
    ''' deleted and the destination index is not touched.
    ''' </summary>
    Private Sub MoveItem(ByVal MotoFolder As String, ByVal SakiFolder As String, ByVal DropMode As Integer, ByVal ExeMode As String)
        'DropModed が" 1 か" 2 で指定される
        'PreviousIndexListの最後にいるフォルダからくると1
        'Otherlistboxからくると2
        'ExeMode が "all" の場合、全てのコマンドが実行されたとみなす
        Dim i As Integer                            '汎用
        Dim SakiFile As String                      '移動先のファイル名
        Dim MotoFile As String                      '移動元のファイル名
        Dim IdxLineList As New ArrayList        'Folder.idxに書き込む項目
        Dim RemoveIndexList As New ArrayList    'Folder.idxから削除する項目
        Dim MoveLineList As New ArrayList       '復元する項目
        Dim FileListNameList As ArrayList       'ファイル名リスト
        Dim ExeSelectFile As String
        Dim FileDistination As String           'ファイル名
        Dim MinSelectIndex As Integer

        Dim objFsoCopy As FileInfo
        Dim objFsoMove As FileInfo

        FileListNameList = New ArrayList
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        ' Both branches leave the loop on its first pass, so MinSelectIndex becomes the first
        ' selected index, or stays 0 when nothing is selected.
        For Each i In ListView1.SelectedIndices
            If i > 0 Then MinSelectIndex = i : Exit For
            MinSelectIndex = 0 : Exit For
        Next

        Dim lstTmp As ListViewItem
        Dim FolderIdxPath As String
        ' Eleven slots, indices 0 to 10, one for each index field.
        Dim aitems(10) As String

        FolderIdxPath = RealPathGet(MotoFolder)
        FolderIdxPath = Path.Combine(FolderIdxPath, "Folder.idx")

        IdxLineList.Clear()
        RemoveIndexList.Clear()
        MoveLineList.Clear()
        FileListNameList.Clear()

        ' Each row becomes one tab-separated index line. The field order differs from the column
        ' order: column 3 goes to field 7, and columns 4 to 7 go to fields 3 to 6. Commas are
        ' stripped from column 5, so "1,234" becomes "1234". IdxLineList keeps the list order, so a
        ' selected index picks the matching line.
        For Each lstTmp In ListView1.Items
            aitems(0) = lstTmp.SubItems(0).Text
            aitems(1) = lstTmp.SubItems(1).Text
            aitems(2) = lstTmp.SubItems(2).Text
            aitems(3) = lstTmp.SubItems(4).Text
            aitems(4) = Replace(lstTmp.SubItems(5).Text, ",", "")
            aitems(5) = lstTmp.SubItems(6).Text
            aitems(6) = lstTmp.SubItems(7).Text
            aitems(7) = lstTmp.SubItems(3).Text
            aitems(8) = lstTmp.SubItems(8).Text
            aitems(9) = lstTmp.SubItems(9).Text
            aitems(10) = lstTmp.SubItems(10).Text
            IdxLineList.Add(Join(aitems, vbTab))
        Next

        'IdxLineListにリストボックスの内容を追加
        If DropMode = 2 Then                'MotoFolder.Folder.idxの更新と項目をFileListNameListに移送
            ' In "all" mode, opening the source Folder.idx without append and closing it at once
            ' leaves it empty, as if every entry had been moved out.
            If ExeMode = "all" Then
                For Each i In ListView1.SelectedIndices
                    MoveLineList.Add(IdxLineList.Item(i))
                    FileListNameList.Add(ListView1.Items(i).SubItems(6).Text & ".eml")
                Next
                ' Code page 932 is Shift-JIS. The index and ini files here are all read and
                ' written with it.
                Dim sw1 As System.IO.StreamWriter = New StreamWriter(FolderIdxPath, False, Encoding.GetEncoding(932))
                sw1.Close()
            Else
                For Each i In ListView1.SelectedIndices
                    MoveLineList.Add(IdxLineList.Item(i))
                    ' The indices are kept so their lines can be removed from IdxLineList before
                    ' the source index is rewritten.
                    RemoveIndexList.Add(i)
                    FileListNameList.Add(ListView1.Items(i).SubItems(6).Text & ".eml")
                Next
                i = RemoveIndexList.Count - 1
                Do While i >= 0
                    IdxLineList.RemoveAt(CInt(RemoveIndexList(i)))
                    i -= 1
                Loop

                Dim sw1 As System.IO.StreamWriter = New StreamWriter(FolderIdxPath, False, Encoding.GetEncoding(932))

                'moto側.Folder.idxの上書き
                For i = 0 To IdxLineList.Count - 1
                    sw1.WriteLine(IdxLineList.Item(i))
                Next
                sw1.Close()
            End If
        Else
            ' Mode 1 leaves the source Folder.idx as it is and only collects the lines and file
            ' names to add to the destination.
            For Each i In ListView1.SelectedIndices
                MoveLineList.Add(IdxLineList.Item(i))
                FileListNameList.Add(ListView1.Items(i).SubItems(6).Text & ".eml")
            Next
        End If

        'saki側.Folder.idxの更新
        FolderIdxPath = RealPathGet(SakiFolder)
        FolderIdxPath = Path.Combine(FolderIdxPath, "Folder.idx")

        FileDistination = RealPathGet(SakiFolder)
        ' A trash-to-trash operation only deletes files, so no lines are appended to the trash
        ' index.
        If (MotoFolder = "vmgViewer\ごみ箱" And SakiFolder = "vmgViewer\ごみ箱") = False Then
            ' The destination index is opened for appending, so its existing entries are kept.
            Dim sw1 As System.IO.StreamWriter = New StreamWriter(FolderIdxPath, True, Encoding.GetEncoding(932))

            For i = 0 To MoveLineList.Count - 1
                SakiFile = Path.Combine(FileDistination, CType(FileListNameList(i), String))
                ' MoveLineList and FileListNameList share positions. A line is appended only when
                ' its file is not already in the destination, so an existing message does not get
                ' a second index entry.
                If File.Exists(SakiFile) = False Then
                    sw1.WriteLine(MoveLineList.Item(i))
                End If
            Next
            sw1.Close()
        End If

        Dim motostr As String
        Dim sakistr As String
        motostr = RealPathGet(MotoFolder)
        sakistr = RealPathGet(SakiFolder)
        ListView1.BeginUpdate()
        ' ViewPass is 1 while rows are removed and files handled, and is set back to 0 before a
        ' row is selected again.
        ViewPass = 1
        ' In "all" mode the rows stay in place during the loop. In mode 2 they are cleared
        ' together afterwards.
        If ExeMode = "all" Then
            For Each lstTmp In ListView1.SelectedItems
                If MotoFolder = "vmgViewer\ごみ箱" And SakiFolder = "vmgViewer\ごみ箱" Then
                    ExeSelectFile = Path.Combine(motostr, lstTmp.SubItems(6).Text & ".eml")
                    If File.Exists(ExeSelectFile) Then
                        objFsoCopy = New FileInfo(ExeSelectFile)
                        objFsoCopy.Delete()
                    End If
                Else
                    MotoFile = Path.Combine(motostr, lstTmp.SubItems(6).Text & ".eml")
                    SakiFile = Path.Combine(sakistr, lstTmp.SubItems(6).Text & ".eml")

                    If DropMode = 2 Then
                        objFsoMove = New FileInfo(MotoFile)
                        ' In mode 2, if the destination file already exists or the source is
                        ' missing, the source is deleted instead of moved, so the source folder
                        ' never keeps a message whose index line was removed.
                        If (File.Exists(SakiFile) = False) And (File.Exists(MotoFile) = True) Then
                            objFsoMove.MoveTo(SakiFile)
                        Else
                            objFsoMove.Delete()
                        End If
                    Else
                        objFsoCopy = New FileInfo(MotoFile)

                        ' In mode 1 an existing destination file is never overwritten, and the
                        ' source is always kept.
                        If (File.Exists(SakiFile) = False) And (File.Exists(MotoFile) = True) Then
                            objFsoCopy.CopyTo(SakiFile)
                        End If
                    End If
                End If
            Next
            If DropMode = 2 Then ListView1.Items.Clear()
        Else
            For Each lstTmp In ListView1.SelectedItems
                If MotoFolder = "vmgViewer\ごみ箱" And SakiFolder = "vmgViewer\ごみ箱" Then
                    ExeSelectFile = Path.Combine(motostr, lstTmp.SubItems(6).Text & ".eml")
                    ' In this branch each selected row is removed as soon as it is handled.
                    ListView1.Items.Remove(lstTmp)
                    If File.Exists(ExeSelectFile) Then
                        objFsoCopy = New FileInfo(ExeSelectFile)
                        objFsoCopy.Delete()
                    End If
                Else
                    MotoFile = Path.Combine(motostr, lstTmp.SubItems(6).Text & ".eml")
                    SakiFile = Path.Combine(sakistr, lstTmp.SubItems(6).Text & ".eml")

                    If DropMode = 2 Then
                        'move
                        ListView1.Items.Remove(lstTmp)
                        objFsoMove = New FileInfo(MotoFile)
                        If (File.Exists(SakiFile) = False) And (File.Exists(MotoFile) = True) Then
                            objFsoMove.MoveTo(SakiFile)
                        Else
                            objFsoMove.Delete()
                        End If
                    Else
                        objFsoCopy = New FileInfo(MotoFile)

                        If (File.Exists(SakiFile) = False) And (File.Exists(MotoFile) = True) Then
                            objFsoCopy.CopyTo(SakiFile)
                        End If
                    End If
                End If
            Next
        End If

        ' The selection returns to where the first selected row was, clamped to the last row. For
        ' example, with index 5 and 3 rows left, NowMailNo becomes 2. With no rows it becomes -1,
        ' and the view is cleared instead.
        NowMailNo = MinSelectIndex
        If NowMailNo >= ListView1.Items.Count - 1 Then NowMailNo = ListView1.Items.Count - 1
        ViewPass = 0
        If ListView1.Items.Count = 0 Then
            HtmlClear()
        Else
            ListView1.Items(NowMailNo).Selected = True
            ListView1.Items(NowMailNo).EnsureVisible()
        End If
        ListView1.EndUpdate()
        ' The status bar shows the remaining row count followed by "件".
        StatusBarPanel2.Text = CStr(ListView1.Items.Count) & " 件　　"
    End Sub

    ''' <summary>
    ''' Copies a directory tree recursively, overwriting files of the same name. Attributes are
    ''' copied from the source only when the destination directory is newly created.
    ''' </summary>
    Public Shared Sub CopyDirectory(ByVal sourceDirName As String, ByVal destDirName As String)
        If Not System.IO.Directory.Exists(destDirName) Then
            System.IO.Directory.CreateDirectory(destDirName)
            System.IO.File.SetAttributes(destDirName, System.IO.File.GetAttributes(sourceDirName))
        End If

        ' A trailing separator is added so that appending a file or directory name below forms a
        ' valid child path.
        If destDirName(destDirName.Length - 1) <> System.IO.Path.DirectorySeparatorChar Then
            destDirName = destDirName + System.IO.Path.DirectorySeparatorChar
        End If

        Dim files As String() = System.IO.Directory.GetFiles(sourceDirName)
        Dim file As String
        For Each file In files
            System.IO.File.Copy(file, destDirName + System.IO.Path.GetFileName(file), True)
        Next file

        Dim dirs As String() = System.IO.Directory.GetDirectories(sourceDirName)
        Dim dir As String
        For Each dir In dirs
            ' Each subdirectory is copied by a recursive call into a child of the same name under
            ' the destination.
            CopyDirectory(dir, destDirName + System.IO.Path.GetFileName(dir))
        Next dir
    End Sub

    ''' <summary>
    ''' For each child node, sets Tag to the folder's real path and reads its Folder.ini. A first
    ''' line of "1" expands the node, and the third line chooses the icon pair. The walk then
    ''' recurses into nodes that have children.
    ''' </summary>
    Private Sub ExpandRead(ByVal rootNode As TreeNode)
        Dim childNode As TreeNode
        Dim tmpNode As TreeNode
        Dim tmpInitStr As ArrayList
        Dim tmpStr As String
        Dim sr As StreamReader

        tmpInitStr = New ArrayList
        childNode = rootNode
        For Each tmpNode In rootNode.Nodes
            childNode = tmpNode
            childNode.Tag = RealPathGet(childNode.FullPath)
            tmpStr = Path.Combine(CType(childNode.Tag, String), "Folder.ini")

            If File.Exists(tmpStr) Then
                tmpInitStr.Clear()
                sr = New StreamReader(tmpStr, System.Text.Encoding.GetEncoding(932))
                While sr.Peek() > -1
                    tmpInitStr.Add(sr.ReadLine())
                End While
                sr.Close()
                If tmpInitStr(0) = "1" Then
                    childNode.Expand()
                End If

                ' The inbox, outbox and trash folders keep their icons whatever the ini says, so
                ' this branch is empty on purpose.
                If (childNode.FullPath = "vmgViewer\受信箱") Or (childNode.FullPath = "vmgViewer\送信箱") Or (childNode.FullPath = "vmgViewer\ごみ箱") Then
                ElseIf tmpInitStr.Count > 2 Then
                    ' A value of 0 gives the images 0 and 1. Any other value n gives the pair 2n+6
                    ' and 2n+7, so 2 gives 10 for the unselected image and 11 for the selected
                    ' one.
                    If tmpInitStr(2) = 0 Then
                        childNode.ImageIndex = 0
                        childNode.SelectedImageIndex = 1
                    Else
                        childNode.ImageIndex = tmpInitStr(2) * 2 + 6
                        childNode.SelectedImageIndex = tmpInitStr(2) * 2 + 7
                    End If
                End If
            End If
            If childNode.GetNodeCount(False) > 0 Then
                ' rootNode is ByVal, and the For Each already holds the original node's
                ' collection, so reassigning it does not change which nodes this loop visits.
                rootNode = childNode
                ExpandRead(rootNode)
            End If

        Next
    End Sub

    ''' <summary>
    ''' Rewrites each child node's Folder.ini from the tree. The first line becomes 1 or 0 from
    ''' ExpandCheck, and the old second and third lines are kept when present. Any later lines are
    ''' dropped, and a missing file is created.
    ''' </summary>
    Private Sub ExpandWrite(ByVal rootNode As TreeNode)
        Dim childNode As TreeNode
        Dim tmpNode As TreeNode
        Dim tmpInitStr As ArrayList
        Dim tmpStr As String
        Dim sw As StreamWriter
        Dim sr As StreamReader
        tmpInitStr = New ArrayList
        childNode = rootNode
        For Each tmpNode In rootNode.Nodes
            childNode = tmpNode
            childNode.Tag = RealPathGet(childNode.FullPath)
            tmpStr = Path.Combine(CType(childNode.Tag, String), "Folder.ini")
            tmpInitStr.Clear()

            If System.IO.File.Exists(tmpStr) Then
                sr = New StreamReader(tmpStr, System.Text.Encoding.GetEncoding(932))
                While sr.Peek() > -1
                    tmpInitStr.Add(sr.ReadLine())
                End While
                sr.Close()
            End If

            ' The file is read fully before this overwrite, because opening it without append
            ' empties it.
            sw = New StreamWriter(tmpStr, False, Encoding.GetEncoding(932))

            If ExpandCheck(childNode) = True Then
                sw.WriteLine(1)
            Else
                sw.WriteLine(0)
            End If
            If tmpInitStr.Count > 1 Then sw.WriteLine(tmpInitStr(1))
            If tmpInitStr.Count > 2 Then sw.WriteLine(tmpInitStr(2))
            sw.Close()
            If childNode.GetNodeCount(False) > 0 Then
                rootNode = childNode
                ExpandWrite(rootNode)
            End If

        Next
    End Sub

    ''' <summary>
    ''' Sorts a node's direct children by their text, using SortedList's default comparer.
    ''' </summary>
    Private Sub SortNode(ByVal oNode As TreeNode)
        Dim oNodeList As System.Collections.SortedList = New System.Collections.SortedList
        'ノードをSortedListに移してソートする

        Dim i As Integer = 0

        ' Label editing is turned off here and is not turned back on in this method.
        TreeView1.LabelEdit = False
        For i = 0 To oNode.GetNodeCount(False) - 1
            ' SortedList.Add throws ArgumentException on a duplicate key, so two sibling nodes
            ' with the same text stop the sort before any node is removed.
            oNodeList.Add(oNode.Nodes(i).Text, oNode.Nodes(i))
        Next i

        ' The children are cleared and then added back in key order. The same TreeNode objects are
        ' reused, so their Tag values and subtrees go with them.
        oNode.Nodes.Clear()

        For i = 0 To oNodeList.Count - 1
            oNode.Nodes.Add(CType(oNodeList.GetByIndex(i), TreeNode))
        Next i

    End Sub

End Class
