' Imports .eml files dropped onto the mail list into the selected folder, and handles the list's
' context menu actions: save, delete, recolour and show mail info, plus opening, saving and
' dragging out attachments. Each imported mail is renamed to an id built from its date and sender.
' A file name already present in the folder sends the mail into a duplicate folder, which is
' created first and deleted afterwards if it was new and stayed empty. The selected tree node's
' Tag holds the folder path, and each list item's sub-item 6 holds a mail's file name without
' extension. Folder.idx holds one tab-separated line per mail, so recolouring updates the .eml
' file, the list item and that index together. Font settings are written as a stylesheet, and both
' browser panes then reload.
Imports System.IO
Imports System.Text

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Drag&Drop"

    ''' <summary>
    ''' Holds the result of SortMail on the duplicate folder; only whether it is an array is checked
    ''' afterwards.
    ''' </summary>
    Private Emlfiles As Object

    Private Sub ListView1_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles ListView1.DragDrop
        Dim Drop_File() As String
        Dim i As Integer
        Dim folder As String
        Dim dupName As String

        'ドロップ先がファイルシステム外ならばドロップをキャンセル
        On Error Resume Next

        ' DragFlg is cleared before anything else, so it is reset even when the drop is then
        ' refused.
        DragFlg = 0

        ' A drop onto the root node, matched by its full path, is refused with an error box.
        If TreeView1.SelectedNode.FullPath = "vmgViewer" Then
            MessageBox.Show("ここにはドラッグできません。　　", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        ' When optRegist is OFF a notice is shown first, and the write step below stops once
        ' FileCount reaches 50.
        If optRegist = "OFF" Then
            MessageBox.Show("試用版のため読み込みは最初の50件のみとなります。　　", "通知", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If

        Cursor.Current = Cursors.WaitCursor

        dupName = "!重複メール"

        ' The duplicate folder is created before any file is read so that conflicting mails
        ' have somewhere to go. It is removed at the end if it stays empty; one that was already
        ' there stays.
        folder = System.IO.Path.Combine(TreeView1.SelectedNode.Tag, dupName)

        ' newChildNode stays Nothing unless this call creates the duplicate folder; the cleanup at
        ' the end relies on that to decide whether it may delete it.
        Dim newChildNode As TreeNode
        ' A new duplicate folder gets an empty Folder.idx, a three-line Folder.ini and a tree node
        ' under the selected node, whose children are then re-sorted.
        If System.IO.Directory.Exists(folder) = False Then
            System.IO.Directory.CreateDirectory(folder)

            Dim filename As String
            Dim outFile As StreamWriter

            filename = System.IO.Path.Combine(folder, "Folder.idx")

            ' Every file read or written in this file uses code page 932.
            outFile = New StreamWriter(filename, False, System.Text.Encoding.GetEncoding(932))
            outFile.Close()

            filename = System.IO.Path.Combine(folder, "Folder.ini")

            outFile = New StreamWriter(filename, False, System.Text.Encoding.GetEncoding(932))
            outFile.WriteLine(0)
            outFile.WriteLine(0)
            outFile.WriteLine(4)
            outFile.Close()

            With TreeView1
                newChildNode = .SelectedNode.Nodes.Add(dupName)
                newChildNode.Tag = folder
                newChildNode.Expand()
                newChildNode.ImageIndex = 14
                newChildNode.SelectedImageIndex = 15
            End With

            SortNode(newChildNode.Parent)
        End If

        Drop_File = e.Data.GetData(DataFormats.FileDrop, False)

        Dim CurrentFolder As String
        CurrentFolder = TreeView1.SelectedNode.Tag

        Dim CurrentList As ArrayList
        CurrentList = New ArrayList
        CurrentList.Clear()
        ' FileCount starts as the number of files GetAllFiles collects under MailPath, and grows
        ' with each mail written here, so the trial limit counts existing mail too.
        GetAllFiles(MailPath, "*.eml", CurrentList)
        Dim FileCount As Long
        FileCount = CurrentList.Count
        Dim mes As Object
        'メールファイル存在チェック 
        For i = 0 To Drop_File.Length - 1
            ' Files without an .eml extension are skipped silently. The code reads index 1 of the
            ' ReadMail result as the From value, index 2 as Date and index 3 as Received.
            If Path.GetExtension(Drop_File(i)).ToLower = ".eml" Then
                mes = bobj.ReadMail(Drop_File(i), "message-id:from:date:received:nobody:nofile:", AttachFolderPath)

                If IsArray(mes) = False Then
                    MessageBox.Show(Drop_File(i) & "の読み込み中にエラーが発生しました。　　" & vbCrLf & "読み飛ばして処理を継続します。", "警告", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    Dim mailDate As Date = Nothing
                    ' A bare "date:" means no Date header, so the date is taken from Received
                    ' instead. The text after its first ';' goes to PicUpDate, e.g. "Received:
                    ' from a by b; <date>" gives " <date>". If Received is bare too, mailDate
                    ' stays Nothing.
                    If mes(2) = "date:" Then
                        Dim outputLine3 As Object
                        outputLine3 = Replace(mes(3), "Received: ", "", 1, 10)
                        If outputLine3 <> "received:" And outputLine3 <> "Received:" Then
                            Dim result As Object
                            result = Split(outputLine3, ";")
                            mailDate = CDate(PicUpDate(result(1)))
                        End If
                    ElseIf IsDate(Replace(mes(2), "Date: ", "", 1, 6)) Then
                        mailDate = CDate(Replace(mes(2), "Date: ", "", 1, 6))
                    Else
                        ' A Date that cannot be parsed skips the mail with the same warning.
                        MessageBox.Show(Drop_File(i) & "の読み込み中にエラーが発生しました。　　" & vbCrLf & "読み飛ばして処理を継続します。", "警告", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Continue For
                    End If

                    Dim PstrDate As String
                    ' PstrDate is 14 digits, year down to second, and starts the new file name.
                    PstrDate = Format(mailDate, "yyyyMMddHHmmss")

                    Dim paddress As String
                    Dim pMessageId As String
                    paddress = PicUpAddress(mes(1))
                    ' A sender without "@" gets a fixed domain appended, e.g. sender "x" gives
                    ' "<14 digits>.x@" plus that domain. The nine characters Windows forbids in
                    ' file names are then stripped, so pMessageId can be used as the file name.
                    If InStr(paddress, "@") = 0 Then
                        pMessageId = PstrDate & "." & paddress & "@mail-viewer.example"
                    Else
                        pMessageId = PstrDate & "." & paddress
                    End If
                    pMessageId = Replace(pMessageId, "\", "")
                    pMessageId = Replace(pMessageId, "/", "")
                    pMessageId = Replace(pMessageId, ":", "")
                    pMessageId = Replace(pMessageId, "*", "")
                    pMessageId = Replace(pMessageId, "?", "")
                    pMessageId = Replace(pMessageId, """", "")
                    pMessageId = Replace(pMessageId, "<", "")
                    pMessageId = Replace(pMessageId, ">", "")
                    pMessageId = Replace(pMessageId, "|", "")

                    Dim inFile As StreamReader
                    inFile = New StreamReader(Drop_File(i), System.Text.Encoding.GetEncoding(932))

                    Dim body As String
                    body = ""

                    Dim outputLine As String
                    Dim result2 As Object
                    Dim readMsgid As String = ""
                    Dim readMid As Boolean = False
                    Dim readStatus As Boolean = False

                    '--------------------------------------------
                    While (inFile.Peek() > -1)
                        outputLine = inFile.ReadLine()
                        result2 = Split(outputLine, ": ")
                        Dim disp As String = result2(0)
                        If disp.ToLower = "" Then
                            Exit While
                        End If

                        If disp.ToLower = "message-id" Then
                            readMsgid = outputLine
                            readMid = True
                        End If

                        If disp.ToLower = "x-vmgviewer-status" Then
                            readStatus = True
                        End If
                    End While
                    inFile.Close()

                    ' The file is reopened and read whole. The remembered Message-ID line is
                    ' removed wherever that exact line occurs, whether it ends in CRLF or CR, and
                    ' the new Message-Id is put first.
                    inFile = New StreamReader(Drop_File(i), System.Text.Encoding.GetEncoding(932))

                    body = inFile.ReadToEnd()

                    If readMid = True Then
                        body = Replace(body, readMsgid & vbCrLf, "")
                        body = Replace(body, readMsgid & vbCr, "")
                    End If

                    ' A status header of 0 is inserted second only when the mail had none;
                    ' ColorChange later rewrites that second line.
                    If readStatus = True Then
                        body = "Message-Id: " & pMessageId & vbCrLf & body
                    Else
                        body = "Message-Id: " & pMessageId & vbCrLf & "X-vmgViewer-Status: 0" & vbCrLf & body
                    End If
                    '----------------------------------------------

                    inFile.Close()

                    'サンプル版では50通にて終了
                    If optRegist = "ON" Or (optRegist = "OFF" And FileCount < 50) Then

                        Dim FileName As String
                        Dim FullPath As String
                        FileName = pMessageId & ".eml"

                        FullPath = System.IO.Path.Combine(CurrentFolder, FileName)
                        ' A name already taken in the current folder marks a duplicate, so the
                        ' mail goes to the duplicate folder instead. StreamWriter with append
                        ' False replaces any same-named file there.
                        If File.Exists(FullPath) = True Then
                            FileName = System.IO.Path.Combine(folder, FileName)
                        Else
                            FileName = System.IO.Path.Combine(CurrentFolder, FileName)
                        End If

                        Dim outFile As StreamWriter
                        outFile = New StreamWriter(FileName, False, System.Text.Encoding.GetEncoding(932))

                        outFile.Write(body)
                        outFile.Close()

                        '--------------------------------------------------------

                        FileCount = FileCount + 1
                    End If
                    '--------------------------------------------------------
                End If
            End If
        Next

        ' The current folder's index is rebuilt and the list refreshed once, after all dropped
        ' files are handled.
        IndexRebuild(CurrentFolder)

        sub_ListView()

        Emlfiles = Nothing

        ''重複メールの再チェック
        Emlfiles = bobj.SortMail(folder, "date:", 0)

        ' An array from SortMail leads to rebuilding the duplicate folder's index and a notice.
        ' Otherwise newChildNode tells whether this call created the folder, and only then are the
        ' folder and its node removed.
        If IsArray(Emlfiles) = True Then
            IndexRebuild(folder)
            MessageBox.Show("重複メールは『!重複メール』フォルダに移動しました。　　", "Message From vmgViewer", MessageBoxButtons.OK, MessageBoxIcon.Information)
        ElseIf Not newChildNode Is Nothing Then
            System.IO.Directory.Delete(folder, True)

            newChildNode.Remove()
        End If

        '----------------------------------------------------------------
        Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' Pressing both mouse buttons cancels a drag from the mail list and restores the node and item
    ''' saved in Savetarget and SaveItem. Left + Right equals Left Or Right because the two flags
    ''' are separate bits.
    ''' </summary>
    Private Sub ListView1_QueryContinueDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.QueryContinueDragEventArgs) Handles ListView1.QueryContinueDrag
        With TreeView1
            If Control.MouseButtons = (MouseButtons.Left + MouseButtons.Right) Then
                DragFlg = 0
                e.Action = DragAction.Cancel
                TreeView1.SelectedNode = Savetarget
                ListView1.Items(SaveItem).Selected = True
            End If
        End With
    End Sub

    Private Sub menu2Save_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menu2Save.Click
        If ListView1.SelectedItems.Count = 0 Then Exit Sub

        Me.SaveFileDialog1.AddExtension = False
        Me.SaveFileDialog1.OverwritePrompt = False

        Me.SaveFileDialog1.Title = "選択したメールを保存"

        ' With several mails selected the default name is generic; with one, it is sub-item 6 of
        ' the item at NowMailNo.
        If ListView1.SelectedItems.Count > 1 Then
            Me.SaveFileDialog1.FileName = "vmgViewer"
        Else
            Me.SaveFileDialog1.FileName = ListView1.Items(NowMailNo).SubItems(6).Text
        End If

        Me.SaveFileDialog1.Filter = "vMessage (*.vmg)|*.vmg|Internet E-Mail Message (*.eml)|*.eml"
        '[ダイアログボックスを表示する]
        If Me.SaveFileDialog1.ShowDialog() = DialogResult.Cancel Then
            Exit Sub
        End If

        Me.Refresh()
        Cursor.Current = Cursors.WaitCursor
        '-----------------------------------------------------
        Dim FileName As String
        Dim eachItem As ListViewItem

        FileName = Me.SaveFileDialog1.FileName

        ' Only the vMessage filter appends .vmg when it is missing. AddExtension is off, so with
        ' the .eml filter the typed name is used as is.
        If Me.SaveFileDialog1.FilterIndex = 1 Then
            If Strings.Right(Me.SaveFileDialog1.FileName, 4).ToLower <> ".vmg" Then
                FileName = Me.SaveFileDialog1.FileName & ".vmg"
            End If
        End If

        ' The form-level SaveList is refilled with the full .eml path of each selected mail before
        ' either save routine runs.
        SaveList.Clear()

        For Each eachItem In Me.ListView1.SelectedItems
            SaveList.Add(System.IO.Path.Combine(TreeView1.SelectedNode.Tag, eachItem.SubItems(6).Text) & ".eml")
        Next

        Select Case Me.SaveFileDialog1.FilterIndex
            ' インデックスが 1 の場合は ".vmg ファイルの場合

            Case 1

                Me.SaveFileListVmg(TreeView1.SelectedNode.Tag, FileName, motoFolderType, 0, "")

                ' インデックスが 2 の場合は .eml ファイルの場合
            Case 2

                Me.SaveFileListEml(FileName)


        End Select

    End Sub

    '-----------------------------------------------------
    '   メール削除
    '-----------------------------------------------------
    Private Sub menu2Delete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menu2Delete.Click

        ' Deleting moves the selected mails to the trash folder through MoveItem with the Move
        ' effect. "all" is passed when every item in the list is selected.
        If ListView1.SelectedItems.Count = 0 Then Exit Sub

        Dim tagertPath As String
        Dim moveTo As String
        Dim mode As Integer

        tagertPath = TreeView1.SelectedNode.FullPath
        moveTo = "vmgViewer\ごみ箱"
        mode = DragDropEffects.Move

        If ListView1.SelectedItems.Count = ListView1.Items.Count Then
            MoveItem(tagertPath, moveTo, mode, "all")
        Else
            MoveItem(tagertPath, moveTo, mode, "")
        End If
    End Sub

    Private Sub menu2SelAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menu2SelAll.Click
        Dim eachItem As ListViewItem
        For Each eachItem In ListView1.Items
            eachItem.Selected = True
        Next
        ' Select gives the list the focus so the new selection shows.
        ListView1.Select()
    End Sub

    Private Sub menu2Color0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menu2Color0.Click
        ' Each colour item passes its own index, 0 to 6, to ColorChange.
        ColorChange(0)
    End Sub

    Private Sub menu2Color1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menu2Color1.Click
        ColorChange(1)
    End Sub

    Private Sub menu2Color2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menu2Color2.Click
        ColorChange(2)
    End Sub

    Private Sub menu2Color3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menu2Color3.Click
        ColorChange(3)
    End Sub

    Private Sub menu2Color4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menu2Color4.Click
        ColorChange(4)
    End Sub

    Private Sub menu2Color5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menu2Color5.Click
        ColorChange(5)
    End Sub

    Private Sub menu2Color6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menu2Color6.Click
        ColorChange(6)
    End Sub

    '　既読・未読変換の共通ルーチン
    Private Sub ColorChange(ByVal colorIndex As Integer)

        Dim TagertList As New ArrayList
        Dim mailList As ArrayList
        mailList = New ArrayList

        Me.Refresh()
        Cursor.Current = Cursors.WaitCursor

        ' colorSetting must run first: it fills WkForeColor and WkBackColor, which are copied just
        ' below.
        colorSetting(colorIndex)

        Dim newForeColor As Color
        Dim newBackColor As Color

        newForeColor = WkForeColor
        newBackColor = WkBackColor

        '-----------------------------------------------------------
        Dim filename As String

        ' Folder.idx of the selected folder is loaded once, edited in memory for each mail and
        ' written back once after the loop.
        filename = System.IO.Path.Combine(TreeView1.SelectedNode.Tag, "Folder.idx")

        Dim inFile As StreamReader
        inFile = New StreamReader(filename, System.Text.Encoding.GetEncoding(932))
        mailList.Clear()

        Do Until inFile.Peek() = -1
            TagertList.Add(inFile.ReadLine())
        Loop

        inFile.Close()

        Dim File As String
        Dim eachItem As ListViewItem
        Dim FolderName As String
        Dim outFile As StreamWriter
        Dim idx As Integer

        FolderName = TreeView1.SelectedNode.Tag

        For Each eachItem In ListView1.SelectedItems
            eachItem.SubItems(8).Text = colorIndex
            eachItem.ForeColor = newForeColor
            eachItem.BackColor = newBackColor

            File = System.IO.Path.Combine(FolderName, eachItem.SubItems(6).Text & ".eml")

            inFile = New StreamReader(File, System.Text.Encoding.GetEncoding(932))

            mailList.Clear()

            Do Until inFile.Peek() = -1
                mailList.Add(inFile.ReadLine())
            Loop
            inFile.Close()

            ' The second line of the mail is overwritten with the status header, following the
            ' layout the drop import writes: Message-Id first, status second.
            mailList(1) = "X-vmgViewer-Status: " & colorIndex


            outFile = New StreamWriter(File, False, System.Text.Encoding.GetEncoding(932))

            Dim i As Integer
            For i = 0 To mailList.Count - 1
                outFile.WriteLine(mailList(i))
            Next

            outFile.Close()

            'indexを修正する
            Dim dataline As Object

            ' Index lines are split on tabs. Field 5 holds the file name compared with sub-item 6,
            ' and field 8 receives the colour index, e.g. the line with "abc" in field 5 belongs
            ' to abc.eml. Only the first match is changed.
            For i = 0 To TagertList.Count - 1
                dataline = Split(TagertList.Item(i), vbTab)
                'File名での検索
                If dataline(5) = eachItem.SubItems(6).Text Then
                    dataline(8) = colorIndex
                    TagertList(i) = Join(dataline, vbTab)
                    Exit For
                End If
            Next

        Next

        'index書き込み
        outFile = New StreamWriter(filename, False, System.Text.Encoding.GetEncoding(932))
        For idx = 0 To TagertList.Count - 1
            outFile.WriteLine(TagertList(idx))
        Next
        outFile.Close()

    End Sub

    Private Sub menu2AddAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menu2AddAdd.Click
        Dim fm3 As frmAddEdit3
        fm3 = New frmAddEdit3
        fm3.ShowDialog(Me)

        ' frmAddEdit3 signals cancel through retAddAdd. Otherwise addresses are reloaded, and the
        ' selection is cleared and reset to mySelectedNode, so the tree sees a real change of
        ' selection.
        If retAddAdd = "cancel" Then
            Exit Sub
        End If

        Call AddressGet()

        Me.Refresh()

        TreeView1.SelectedNode = Nothing
        TreeView1.SelectedNode = mySelectedNode
    End Sub

    Private Sub menu2Propaty_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menu2Propaty.Click
        If ListView1.SelectedItems.Count = 0 Then Exit Sub

        Dim fm As frmMailInfo
        fm = New frmMailInfo

        fm.ShowDialog(Me)

        KeyShift = 0
        KeyCtrl = 0

    End Sub

    Private Sub ListView2_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView2.DoubleClick
        ' A double-click opens the selected attachments the same way as MenuItem10.
        MenuItem10_Click((sender), e)
    End Sub

    Private Sub ListView2_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListView2.MouseUp
        If e.Button <> MouseButtons.Right Then
            Exit Sub
        End If

        Dim pt As Point
        pt = ListView2.PointToClient(System.Windows.Forms.Cursor.Position)
        Dim item As ListViewItem = ListView2.GetItemAt(pt.X, pt.Y)

        ' The context menu is attached only when the right-click lands on an attachment, so a
        ' click on empty space shows none.
        If item Is Nothing Then
            ListView2.ContextMenu = Nothing
        Else
            ListView2.ContextMenu = ContextMenu1
        End If
    End Sub

    Private Sub ListView2_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles ListView2.ItemDrag

        Dim SaveList As New ArrayList
        Dim Listitem As ListViewItem
        Dim i As Integer
        Dim FilePath As String

        '添付ファイル
        FilePath = System.IO.Path.Combine(AttachFolderPath, "temp")

        For Each Listitem In ListView2.SelectedItems
            SaveList.Add(System.IO.Path.Combine(FilePath, Listitem.Text))
        Next

        ' With nothing selected the upper bound is -1, which gives an empty array.
        Dim AryFiles(SaveList.Count - 1) As String

        For i = 0 To SaveList.Count - 1
            AryFiles(i) = SaveList(i)
        Next

        Dim data As New DataObject(DataFormats.FileDrop, AryFiles)
        ListView2.DoDragDrop(data, DragDropEffects.Copy)

    End Sub

    Private Sub ListView2_QueryContinueDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.QueryContinueDragEventArgs) Handles ListView2.QueryContinueDrag
        If Control.MouseButtons = (MouseButtons.Left + MouseButtons.Right) Then
            e.Action = DragAction.Cancel
        End If
    End Sub

    Private Sub MenuItem10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem10.Click
        Dim Listitem As ListViewItem
        Dim FilePath As String

        ' Any failure, e.g. Process.Start finding no program for the file, jumps to L0. L0 shows
        ' the system Open With dialog for the file that failed, and later attachments are not
        ' opened.
        On Error GoTo L0

        For Each Listitem In ListView2.SelectedItems
            FilePath = System.IO.Path.Combine(AttachFolderPath, "temp")
            FilePath = System.IO.Path.Combine(FilePath, Listitem.Text)

            System.Diagnostics.Process.Start(FilePath)

        Next

        Exit Sub
L0:
        ShellExecute(Me.Handle, Nothing, "RUNDLL32.EXE", "Shell32.dll,OpenAs_RunDLL " & FilePath, System.Environment.SystemDirectory, 1)

    End Sub

    Private Sub MenuItem11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem11.Click
        Dim Listitem As ListViewItem
        Dim newFile As String
        Dim FilePath As String

        ' Each selected attachment gets its own save dialog. Cancelling any one stops the rest,
        ' and Copy overwrites an existing target.
        For Each Listitem In ListView2.SelectedItems
            SaveFileDialog1.FileName = Listitem.Text
            SaveFileDialog1.Filter = "すべてのファイル (*.*)|*.*"

            If SaveFileDialog1.ShowDialog() = DialogResult.Cancel Then
                Exit Sub
            End If

            newFile = SaveFileDialog1.FileName

            FilePath = System.IO.Path.Combine(AttachFolderPath, "temp")
            FilePath = System.IO.Path.Combine(FilePath, Listitem.Text)

            System.IO.File.Copy(FilePath, newFile, True)
        Next

    End Sub

    Private Sub FontDialog1_Apply(ByVal sender As Object, ByVal e As System.EventArgs) Handles FontDialog1.Apply
        Dim filename As String

        'フォントダイアログ（適用・OK）からはダイアログのフォントを使う
        If sender Is FontDialog1 Then
            BodyFontName = FontDialog1.Font.Name
            BodyFontSize = FontDialog1.Font.Size
            BodyFontStyle = FontDialog1.Font.Style
        End If

        filename = System.IO.Path.Combine(HtmlPath, "html.css")

        Dim body As String
        body = "BODY, TD{" & vbCrLf
        body = body & "font-size: " & BodyFontSize & "pt;" & vbCrLf
        body = body & "font-family: '" & BodyFontName & "';" & vbCrLf

        ' 斜体スタイル
        Select Case BodyFontStyle
            Case FontStyle.Regular                 '標準
                body = body & "font-weight: normal;" & vbCrLf
                body = body & "font-style : normal;" & vbCrLf
            Case FontStyle.Bold                    '太字
                body = body & "font-weight: bold;" & vbCrLf
                body = body & "font-style : normal;" & vbCrLf
            Case FontStyle.Italic                  '斜体
                body = body & "font-weight: normal;" & vbCrLf
                body = body & "font-style : italic;" & vbCrLf
            Case FontStyle.Bold Or FontStyle.Italic '太字 斜体
                body = body & "font-weight: bold;" & vbCrLf
                body = body & "font-style : italic;" & vbCrLf
        End Select

        Dim c As Color
        Dim Wk As String

        ''メイン
        c = Color.FromArgb(optColorFr, optColorFg, optColorFb)
        Wk = System.Drawing.ColorTranslator.ToHtml(c)

        body = body & "color : " & Wk & " ;" & vbCrLf


        c = Color.FromArgb(optColorBr, optColorBg, optColorBb)
        Wk = System.Drawing.ColorTranslator.ToHtml(c)

        body = body & "background-color : " & Wk & " ;" & vbCrLf

        body = body & "}"

        Dim outFile As StreamWriter
        ' html.css is overwritten, then both browser panes navigate to HtmlFile again.
        outFile = New StreamWriter(filename, False, System.Text.Encoding.GetEncoding(932))

        outFile.Write(body)

        outFile.Close()

        AxWebBrowser1.Navigate(HtmlFile)
        AxWebBrowser2.Navigate(HtmlFile)
    End Sub

    Private Sub StatusBar1_PanelClick(ByVal sender As Object, ByVal e As System.Windows.Forms.StatusBarPanelClickEventArgs) Handles StatusBar1.PanelClick
        ' Clicking the status bar ends tree label editing; opening any top menu does the same and
        ' also blanks the first status panel.
        TreeView1.LabelEdit = False
    End Sub

    Private Sub menu_Clear(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuFile.Select, menuEdit.Select, menuTool.Select, menuHelp.Select
        StatusBar1.Panels(0).Text = ""
        TreeView1.LabelEdit = False
    End Sub

#End Region

End Class
