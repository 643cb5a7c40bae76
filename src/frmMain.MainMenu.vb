' Runs the main window's menu commands: saving mail from one folder, from every folder, or from
' the inbox or outbox tree, plus printing, page setup, filtering, index rebuild, options, the
' address book and small dialogs. The save handlers share one pattern. They set up SaveFileDialog1
' and fix the output name, then fill the form-level SaveList through GetFolderFiles. They then
' pass the work to SaveFileListVmg once per folder, or to SaveFileListEml once for the whole list.
' SaveList is cleared before each scan, so a call sees only the files gathered for it. Filtering
' moves matching inbox or outbox files, then rebuilds the indexes of the source folder and each
' folder it touched.
Option Strict Off
Option Explicit On
Imports System.Text
Imports System.IO

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ' 保存対象ファイル格納

#Region " 「変換」メニューの設定追加部分 "
    ''' <summary>
    ''' Saves the mail of the selected tree folder, whose Tag holds the folder path. The root node
    ''' is skipped, matching the tree's own menu.
    ''' </summary>
    Private Sub menuSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuSave.Click
        'ルートは保存しない（ツリーのメニューと同じ）
        If TreeView1.SelectedNode.Tag = "root" Then Exit Sub
        '保存ダイアログ保存・上書き確認
        SaveFileDialog1.AddExtension = False
        ' Overwrite prompting and automatic extensions are both off, so the handler adds the
        ' extension itself below.
        SaveFileDialog1.OverwritePrompt = False
        SaveFileDialog1.Title = "フォルダ内のメールを保存"
        ' The suggested file name is the folder's display text.
        SaveFileDialog1.FileName = TreeView1.SelectedNode.Text
        SaveFileDialog1.Filter = "vMessage (*.vmg)|*.vmg|" + _
                                 "Internet E-Mail Message (*.eml)|*.eml"

        ' Cancel leaves SaveList and every file untouched.
        If SaveFileDialog1.ShowDialog() = DialogResult.Cancel Then
            Exit Sub
        End If
        Me.Refresh()
        'カーソルを砂時計にする
        Cursor.Current = Cursors.WaitCursor
        '変数に選択したファイル名を格納
        Dim strOutput As String
        strOutput = SaveFileDialog1.FileName
        ' Only the vmg filter (index 1) forces an extension. "box" becomes "box.vmg", while
        ' "box.VMG" is kept as is because the check lowercases it. With the eml filter the chosen
        ' name is passed through unchanged.
        If SaveFileDialog1.FilterIndex = 1 Then
            If Microsoft.VisualBasic.Right(SaveFileDialog1.FileName, 4).ToLower <> ".vmg" Then
                strOutput = SaveFileDialog1.FileName & ".vmg"
            End If
        End If

        '格納変数をクリア
        SaveList.Clear()

        'フォルダ内のメールファイルを検索
        GetFolderFiles(TreeView1.SelectedNode.Tag, "*.eml", SaveList)

        ' SaveList must already hold the folder's eml files here. The vmg writer also gets the
        ' folder path, motoFolderType, folder index 0 and an empty result string, because this is
        ' the only folder written.
        If SaveFileDialog1.FilterIndex = 1 Then
            SaveFileListVmg(TreeView1.SelectedNode.Tag, strOutput, motoFolderType, 0, "")
        Else
            ' The eml writer takes its input only from SaveList, which was just filled for this
            ' folder.
            SaveFileListEml(strOutput)
        End If
    End Sub

    ''' <summary>
    ''' Saves every folder under the tree root, with the default file name vmgViewer.
    ''' </summary>
    Private Sub menuSaveAllA_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuSaveAllA.Click
        '保存ダイアログ保存・上書き確認
        SaveFileDialog1.AddExtension = False
        SaveFileDialog1.OverwritePrompt = False
        SaveFileDialog1.Title = "全メールを保存"
        SaveFileDialog1.FileName = "vmgViewer"
        ' Same dialog setup as the single-folder save, with the vmg filter at index 1 and eml at
        ' index 2.
        SaveFileDialog1.Filter = "vMessage (*.vmg)|*.vmg|" + _
                                 "Internet E-Mail Message (*.eml)|*.eml"
        If SaveFileDialog1.ShowDialog() = DialogResult.Cancel Then
            Exit Sub
        End If
        Me.Refresh()
        'カーソルを砂時計にする
        Cursor.Current = Cursors.WaitCursor
        '変数に選択したファイル名を格納
        Dim strOutput As String

        ' Same extension rule as the single-folder save: "vmgViewer" becomes "vmgViewer.vmg" only
        ' when the vmg filter is chosen.
        strOutput = SaveFileDialog1.FileName
        If SaveFileDialog1.FilterIndex = 1 Then
            If Microsoft.VisualBasic.Right(SaveFileDialog1.FileName, 4).ToLower <> ".vmg" Then
                strOutput = SaveFileDialog1.FileName & ".vmg"
            End If
        End If

        Dim path As String
        ' MailPath is the top mail directory. The eml branch scans it and all its subfolders.
        path = MailPath

        If SaveFileDialog1.FilterIndex = 1 Then
            ' aryPath and aryType are parallel lists, filled by tagSet from the tree, so entry i
            ' of each describes the same folder.
            Dim aryPath As New ArrayList
            Dim intRec As Integer
            Dim strRes As String
            Dim aryType As New ArrayList

            '格納変数をクリア
            aryPath.Clear()
            aryType.Clear()

            '全フォルダを変数に格納
            Call tagSet(TreeView1.Nodes(0), aryPath, aryType)

            ' folderCount goes up only for folders that held mail. With folders holding 3, 0 and 2
            ' mails, SaveFileListVmg receives indexes 0 and 1, and the empty folder is never
            ' passed.
            Dim folderCount As Integer = 0

            For intRec = 0 To aryPath.Count - 1

                '格納変数をクリア
                SaveList.Clear()

                'フォルダ内のメールファイルを検索
                GetFolderFiles(aryPath(intRec), "*.eml", SaveList)

                ' Folders without eml files are skipped entirely, so they never reach the writer.
                If SaveList.Count > 0 Then
                    strRes = ""
                    ' strRes is reset before each call so that only this folder's result is
                    ' tested.
                    SaveFileListVmg(aryPath(intRec), strOutput, aryType(intRec), folderCount, strRes)
                    ' A cancel stops the whole export, and no later folder is written.
                    If strRes = "cancel" Then Exit Sub
                    folderCount += 1
                End If
            Next
        Else
            '格納変数をクリア
            SaveList.Clear()

            'フォルダ内のメールファイルを検索
            GetFolderFiles(path, "*.eml", SaveList)

            ' SaveList already holds the top folder's files. FolderSave appends every subfolder's
            ' files, then one eml save writes the combined list.
            Call FolderSave(path, strOutput)
            SaveFileListEml(strOutput)
        End If

    End Sub

    '受信箱の全メールを保存
    Private Sub menuSaveAllR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuSaveAllR.Click
        '保存ダイアログ保存・上書き確認
        SaveFileDialog1.AddExtension = False
        ' Inbox-only version of the full save. The dialog setup is identical apart from the title
        ' and the default name.
        SaveFileDialog1.OverwritePrompt = False
        SaveFileDialog1.Title = "受信箱の全メールを保存"
        SaveFileDialog1.FileName = "受信箱"
        SaveFileDialog1.Filter = "vMessage (*.vmg)|*.vmg|" + _
                                 "Internet E-Mail Message (*.eml)|*.eml"
        If SaveFileDialog1.ShowDialog() = DialogResult.Cancel Then
            Exit Sub
        End If
        Me.Refresh()
        'カーソルを砂時計にする
        Cursor.Current = Cursors.WaitCursor
        '変数に選択したファイル名を格納
        Dim strOutput As String

        ' Same ".vmg" completion rule as the other save handlers.
        strOutput = SaveFileDialog1.FileName
        If SaveFileDialog1.FilterIndex = 1 Then
            If Microsoft.VisualBasic.Right(SaveFileDialog1.FileName, 4).ToLower <> ".vmg" Then
                strOutput = SaveFileDialog1.FileName & ".vmg"
            End If
        End If

        Dim path As String
        ' The inbox lives in the "!!!受信箱" directory under MailPath.
        path = System.IO.Path.Combine(MailPath, "!!!受信箱")

        If SaveFileDialog1.FilterIndex = 1 Then
            '受信箱のフォルダを取得

            Dim aryPath As New ArrayList
            ' intRec indexes aryPath and aryType together.
            Dim intRec As Integer
            Dim strRes As String
            Dim aryType As New ArrayList

            '格納変数をクリア
            aryPath.Clear()
            aryType.Clear()

            ' The inbox directory itself is entered first with type "recv". tagSet then appends
            ' the folders from the inbox node, whose tree position is Nodes(0).Nodes(0).
            aryPath.Add(path)
            aryType.Add("recv")

            '全フォルダを変数に格納
            Call tagSet(TreeView1.Nodes(0).Nodes(0), aryPath, aryType)

            ' Counts only folders that were actually written, as in the full save.
            Dim folderCount As Integer = 0
            For intRec = 0 To aryPath.Count - 1
                '格納変数をクリア
                SaveList.Clear()

                'フォルダ内のメールファイルを検索
                GetFolderFiles(aryPath(intRec), "*.eml", SaveList)

                ' Empty folders are skipped and do not advance folderCount.
                If SaveList.Count > 0 Then
                    strRes = ""

                    SaveFileListVmg(aryPath(intRec), strOutput, aryType(intRec), folderCount, strRes)

                    ' Cancel from any folder aborts the remaining inbox folders.
                    If strRes = "cancel" Then Exit Sub
                    folderCount += 1
                End If
            Next
        Else
            '格納変数をクリア
            SaveList.Clear()

            'フォルダ内のメールファイルを検索
            GetFolderFiles(path, "*.eml", SaveList)

            ' In eml mode the inbox's own files come first, then FolderSave appends its
            ' subfolders' files depth-first.
            Call FolderSave(path, strOutput)
            SaveFileListEml(strOutput)
        End If

    End Sub

    '送信箱の全メールを保存
    Private Sub menuSaveAllS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuSaveAllS.Click
        '保存ダイアログ保存・上書き確認
        SaveFileDialog1.AddExtension = False
        ' Outbox counterpart of the inbox save. Only the directory, the type string "send" and the
        ' tree node (Nodes(0).Nodes(1)) differ.
        SaveFileDialog1.OverwritePrompt = False
        SaveFileDialog1.Title = "送信箱の全メールを保存"
        SaveFileDialog1.FileName = "送信箱"
        SaveFileDialog1.Filter = "vMessage (*.vmg)|*.vmg|" + _
                                 "Internet E-Mail Message (*.eml)|*.eml"
        If SaveFileDialog1.ShowDialog() = DialogResult.Cancel Then
            Exit Sub
        End If
        Me.Refresh()
        'カーソルを砂時計にする
        Cursor.Current = Cursors.WaitCursor
        '変数に選択したファイル名を格納
        Dim strOutput As String

        ' Same ".vmg" completion rule as the other save handlers.
        strOutput = SaveFileDialog1.FileName
        If SaveFileDialog1.FilterIndex = 1 Then
            If Microsoft.VisualBasic.Right(SaveFileDialog1.FileName, 4).ToLower <> ".vmg" Then
                strOutput = SaveFileDialog1.FileName & ".vmg"
            End If
        End If
        Dim path As String
        ' The outbox lives in the "!!!送信箱" directory under MailPath.
        path = System.IO.Path.Combine(MailPath, "!!!送信箱")

        If SaveFileDialog1.FilterIndex = 1 Then
            '送信箱のフォルダを取得

            Dim aryPath As New ArrayList
            Dim intRec As Integer
            Dim strRes As String
            Dim aryType As New ArrayList

            '格納変数をクリア
            aryPath.Clear()
            aryType.Clear()

            ' The outbox directory is listed first with type "send", ahead of the folders tagSet
            ' collects from the outbox node.
            aryPath.Add(path)
            aryType.Add("send")

            '全フォルダを変数に格納
            Call tagSet(TreeView1.Nodes(0).Nodes(1), aryPath, aryType)

            ' Same per-folder loop as the inbox save.
            Dim folderCount As Integer = 0
            For intRec = 0 To aryPath.Count - 1
                '格納変数をクリア
                SaveList.Clear()

                'フォルダ内のメールファイルを検索
                GetFolderFiles(aryPath(intRec), "*.eml", SaveList)

                If SaveList.Count > 0 Then
                    strRes = ""

                    ' The folder's type from aryType is passed with its path so each folder keeps
                    ' its own type.
                    SaveFileListVmg(aryPath(intRec), strOutput, aryType(intRec), folderCount, strRes)
                    ' A cancel result ends the outbox export immediately.
                    If strRes = "cancel" Then Exit Sub
                    folderCount += 1

                End If
            Next
        Else
            '格納変数をクリア
            SaveList.Clear()

            'フォルダ内のメールファイルを検索
            GetFolderFiles(path, "*.eml", SaveList)

            ' eml mode gathers the outbox and all nested folders into SaveList before a single
            ' write.
            Call FolderSave(path, strOutput)
            SaveFileListEml(strOutput)

        End If

    End Sub

    'フォルダ内のメールをイテレート
    Private Sub FolderSave(ByVal path As String, ByVal strOutput As String)
        'サブフォルダの一覧を取得する
        Dim di As IO.DirectoryInfo
        ' Recursively appends the eml files of every subfolder of path to SaveList. Each
        ' subfolder's files are added before those of its own subfolders.
        Dim diFolder As New DirectoryInfo(path)

        '指定したフォルダのサブフォルダをすべて取得する
        Dim diArray As IO.DirectoryInfo() = diFolder.GetDirectories()
        '取得したフォルダ分ループ
        For Each di In diArray
            ' Folders named "attach" or "temp" are skipped along with everything beneath them, so
            ' their files never enter SaveList.
            If di.Name <> "attach" Then
                If di.Name <> "temp" Then
                    GetFolderFiles(di.FullName, "*.eml", SaveList)
                    FolderSave(di.FullName, strOutput)
                End If
            End If
        Next di

    End Sub

#End Region

#Region " 「印刷」メニューの設定追加部分 "
    Private Sub menuPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuPrint.Click
        ' Printing and preview share printSub, which is told the mode by the strings "print" and
        ' "preview".
        printSub("print")
    End Sub
#End Region

#Region " 「印刷プレビュー」メニューの設定追加部分 "
    Private Sub menuPreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuPreview.Click
        ' Same routine as printing, in preview mode.
        printSub("preview")
    End Sub
#End Region

#Region " 「ページ設定」メニューの設定追加部分 "
    Private Sub menuSetting_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuSetting.Click
        ' With no printer installed, an error box is shown instead of the page setup dialog.
        If System.Drawing.Printing.PrinterSettings.InstalledPrinters.Count = 0 Then
            MessageBox.Show("プリンターがインストールされていません", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        '存在するならページ設定
        AxWebBrowser2.ExecWB(SHDocVw.OLECMDID.OLECMDID_PAGESETUP, SHDocVw.OLECMDEXECOPT.OLECMDEXECOPT_DODEFAULT)

    End Sub
#End Region

#Region " 「終了」メニューの設定追加部分 "

    ''' <summary>
    ''' Close runs the form's normal closing path first, then End terminates the whole program.
    ''' </summary>
    Private Sub menuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuExit.Click
        Me.Close()
        End
    End Sub

#End Region

#Region " 「編集」メニューの設定追加部分 "

    Private Sub menuEdit_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles menuEdit.Popup
        ' Select All is enabled only while ListView1 has focus when the Edit menu opens.
        Select Case Me.ActiveControl.Name '現在ｱｸﾃｨﾌﾞなコントロールを見る
            Case "ListView1"
                menuSelectAll.Enabled = True
            Case Else
                menuSelectAll.Enabled = False
        End Select
    End Sub

    'クイック検索メニュー
    Private Sub menuFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuFind.Click
        ' The find window held in frm2 is closed and replaced by a fresh frmFind.
        frm2.Close()
        frm2 = New frmFind()
        frm2.Show()
    End Sub

    '全て選択メニュー
    Private Sub menuSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuSelectAll.Click
        Select Case Me.ActiveControl.Name 'ｱｸﾃｨﾌﾞなコントロールを見る
            Case "ListView1"
                ' Reuses the list's own context-menu Select All handler.
                menu2SelAll_Click(sender, e)   'ListViewならすべてを選択する
        End Select
    End Sub

#End Region

    'オプションメニュー
    Private Sub menuOption_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuOption.Click
        ' The selected node is saved so it can be reselected after colors change.
        Dim selNode As TreeNode
        selNode = TreeView1.SelectedNode

        ' Both flags are cleared before the modal options dialog, which sets them. optReturn
        ' requests an index rebuild and optReturn2 requests new colors and fonts.
        optReturn = False : optReturn2 = False
        Dim frmOpt As frmOption
        frmOpt = New frmOption
        frmOpt.ShowDialog(Me)

        Dim iCount As Integer

        If optReturn = True Then
            frmRun2 = New frmRun
            frmRun2.Show()
            ' The progress form is cut down to its message label at 270x105, because the rebuild
            ' reports no progress.
            frmRun2.ProgressBar1.Visible = False
            frmRun2.Label2.Visible = False
            frmRun2.Label3.Visible = False
            frmRun2.Size = New Size(270, 105)
            frmRun2.Label1.Text = "インデックスを再構築しています．．．" + _
                                    Chr(13) + Chr(10) + _
                                    Chr(13) + Chr(10) + _
                                   "しばらくお待ち下さいm(_ _)m"
            frmRun2.Label1.Refresh()


            '再インデックス
            indexAllRebuild(TreeView1.Nodes(0))

            'フォルダツリー更新
            TreeView1.Refresh()   'TreeView更新

            'メール一覧表示
            Call sub_ListView()

            'ListView先頭を選択状態に変更
            If ListView1.Items.Count > 0 Then ListView1.Items(0).Selected = True

            'フォーカスをListViewにする
            ListView1.Focus()
            frmRun2.Close()

        End If

        If optReturn2 = True Then

            '表示フォント入力＆色設定
            TreeView1.ForeColor = Color.FromArgb(CInt(optColorFr), CInt(optColorFg), CInt(optColorFb))
            TreeView1.BackColor = Color.FromArgb(CInt(optColorBr), CInt(optColorBg), CInt(optColorBb))
            ListView1.ForeColor = Color.FromArgb(CInt(optColorFr), CInt(optColorFg), CInt(optColorFb))
            ListView1.BackColor = Color.FromArgb(CInt(optColorBr), CInt(optColorBg), CInt(optColorBb))
            ListView2.ForeColor = Color.FromArgb(CInt(optColorFr), CInt(optColorFg), CInt(optColorFb))
            ListView2.BackColor = Color.FromArgb(CInt(optColorBr), CInt(optColorBg), CInt(optColorBb))

            ' Clearing the selection and setting the saved node again re-runs selection handling,
            ' even though the node is unchanged.
            TreeView1.SelectedNode = Nothing

            TreeView1.SelectedNode = selNode
            FontDialog1_Apply(sender, e)
        End If

        ' Toolbar style "1" shows each button's caption from toolbarName at height 40. Any other
        ' value blanks the captions and uses height 28.
        If optToolbarType = "1" Then
            For iCount = 0 To ToolBar1.Buttons.Count - 1
                ToolBar1.Buttons(iCount).Text = toolbarName(iCount)
            Next
            ToolBar1.Height = 40
        Else
            For iCount = 0 To ToolBar1.Buttons.Count - 1
                ToolBar1.Buttons(iCount).Text = ""
            Next
            ToolBar1.Height = 28
            ' ButtonSize is set to 0x0, refreshed, then set to 16x16 so the toolbar recomputes its
            ' buttons without their old caption size.
            ToolBar1.ButtonSize = New Size(0, 0)
            ToolBar1.Refresh()
            ToolBar1.ButtonSize = New Size(16, 16)
        End If


    End Sub


#Region "アドレス帳を選択"
    ''' <summary>
    ''' Opens the address book editor modally, then rebuilds the address text unless the editor
    ''' reports cancel.
    ''' </summary>
    Private Sub menuAddress_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuAddress.Click
        Dim objAdd As frmAddEdit

        '現在選択されてるノードを保管
        mySelectedNode = TreeView1.SelectedNode '選択されてるフォルダの中に保存

        objAdd = New frmAddEdit
        objAdd.ShowDialog(Me)

        ' retAddAdd is set by frmAddEdit. "cancel" skips the rebuild and the reselection.
        If retAddAdd = "cancel" Then Exit Sub

        'テキスト作成
        Call AddressGet()


        Me.Refresh()


        ' Deselecting then reselecting the stored node reloads the current folder's view.
        TreeView1.SelectedNode = Nothing

        TreeView1.SelectedNode = mySelectedNode

    End Sub
#End Region

#Region "添付ファイル設定"
    Private Sub menuAttach_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuAttach.Click
        ' FilterNode carries the selected folder's full tree path to frmAttach.
        FilterNode = TreeView1.SelectedNode.FullPath
        Dim objAdd As frmAttach

        objAdd = New frmAttach
        objAdd.ShowDialog(Me)

    End Sub
#End Region

#Region "フィルタ設定"
    'フィルタ設定
    Private Sub menufilterset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuFilterSet.Click
        ' FilterNode is cleared before the general filter settings dialog, unlike the attachment
        ' dialog, which gets the current path.
        FilterNode = Nothing
        Dim objFil As frmFilter

        objFil = New frmFilter
        objFil.ShowDialog(Me)

    End Sub

    '現在のフォルダにフィルタをかける
    Private Sub menufilter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuFilter.Click
        ' Applies every rule in filter.def to the inbox, or to the outbox when motoFolderType is
        ' "send", moving matches into each rule's folder.
        Dim rule As Object
        Dim foldername As String

        Dim dstPath As String
        Dim arrFolder As New ArrayList

        'カーソルを砂時計に変える
        Cursor.Current = Cursors.WaitCursor

        'フィルタルールファイル
        Dim filterFile As String
        filterFile = System.IO.Path.Combine(MailPath, "filter.def")

        Dim dropmailpath As String

        If motoFolderType = "send" Then
            dropmailpath = System.IO.Path.Combine(MailPath, "!!!送信箱")
        Else
            dropmailpath = System.IO.Path.Combine(MailPath, "!!!受信箱")
        End If

        'フィルタルール読込
        Dim objStreamReader As New System.IO.StreamReader(filterFile, System.Text.Encoding.GetEncoding(932))
        ' Finally closes the rule file also when a rule or a move throws.
        Try
            While (objStreamReader.Peek() > -1)
                ' Field 0 is a destination folder relative to MailPath, and fields 1 and 2 form
                ' the search. For fields "A", "subject" and "x", command becomes "subject:=x".
                rule = Split(objStreamReader.ReadLine(), Chr(9))

                '検索キーで整列
                Dim command As String
                command = rule(1) & ":=" & rule(2)
                Dim result As Object
                ' SortMail returns an array of matching file names, and anything else means no
                ' match. This rule's files are then handled before the next line of filter.def is
                ' read.
                result = bobj.SortMail(dropmailpath, _
                        "date:", 0, command)

                Dim srcPath As String

                If IsArray(result) = True Then
                    Dim i As Integer
                    For i = 0 To UBound(result)

                        'ファイルが当てはまった場合

                        '移動元パス作成
                        srcPath = System.IO.Path.Combine(dropmailpath, result(i))

                        '移動先パス作成
                        dstPath = System.IO.Path.Combine(MailPath, rule(0))
                        dstPath = System.IO.Path.Combine(dstPath, System.IO.Path.GetFileName(srcPath))

                        'ファイル存在確認
                        Dim fi As New FileInfo(srcPath)
                        ' A file is moved only when the destination has no file of that name and
                        ' the source still exists. Otherwise the source file is deleted.
                        If File.Exists(dstPath) = False And File.Exists(srcPath) = True Then
                            fi.MoveTo(dstPath)
                        Else
                            fi.Delete()
                        End If
                    Next

                    ' The destination folder comes from the last matched file of this rule. It is
                    ' recorded once, so each touched folder is rebuilt only once.
                    foldername = System.IO.Path.GetDirectoryName(dstPath)

                    Dim tagFlg As Boolean
                    tagFlg = False
                    For j As Integer = 0 To arrFolder.Count - 1
                        If arrFolder(j) = foldername Then tagFlg = True
                    Next
                    If tagFlg = False Then
                        arrFolder.Add(foldername)
                    End If

                End If

            End While
        Finally
            objStreamReader.Close()
        End Try

        Dim intFori As Integer
        ' The source box is always reindexed, followed by each folder that received files.
        IndexRebuild(dropmailpath)

        For intFori = 0 To arrFolder.Count - 1
            IndexRebuild(arrFolder(intFori))
        Next

        '選択フォルダを変える
        If motoFolderType = "send" Then
            ' The box that was filtered is selected again so the list shows its remaining mail.
            TreeView1.SelectedNode = TreeView1.Nodes(0).Nodes(1)
        Else
            TreeView1.SelectedNode = TreeView1.Nodes(0).Nodes(0)
        End If

        'フォルダツリー更新
        TreeView1.Refresh()   'TreeView更新

        'メール一覧表示
        Call sub_ListView()

        'ListView先頭を選択状態に変更
        If ListView1.Items.Count > 0 Then ListView1.Items(0).Selected = True

        'フォーカスをListViewにする
        ListView1.Focus()

    End Sub
#End Region

    ''' <summary>
    ''' Rebuilds every index from the tree root while a message-only progress window is shown, then
    ''' refreshes the tree and list.
    ''' </summary>
    Private Sub menuRebuild_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuRebuild.Click
        frmRun2 = New frmRun
        frmRun2.Show()
        frmRun2.ProgressBar1.Visible = False
        frmRun2.Label2.Visible = False
        frmRun2.Label3.Visible = False
        frmRun2.Size = New Size(270, 105)
        frmRun2.Label1.Text = "インデックスを再構築しています．．．" + _
                                Chr(13) + Chr(10) + _
                                Chr(13) + Chr(10) + _
                               "しばらくお待ち下さいm(_ _)m"
        frmRun2.Label1.Refresh()

        '再インデックス
        indexAllRebuild(TreeView1.Nodes(0))

        'フォルダツリー更新
        TreeView1.Refresh()   'TreeView更新

        'メール一覧表示
        Call sub_ListView()

        'ListView先頭を選択状態に変更
        If ListView1.Items.Count > 0 Then ListView1.Items(0).Selected = True

        'フォーカスをListViewにする
        ListView1.Focus()

        '設定ファイル：アップデートをOFFにする
        Dim sw As New System.IO.StreamWriter(System.IO.Path.Combine(MailPath, "mail.ini"), False, System.Text.Encoding.GetEncoding(932))
        ' mail.ini is overwritten, not appended, so afterward it holds exactly two lines, 0 and 3.
        sw.WriteLine(0)
        sw.WriteLine(3)
        sw.Close()


        ' The progress window closes only after the list and the settings file are done.
        frmRun2.Close()

    End Sub

    'ヘルプ機能
    Private Sub menuHelp2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuHelp2.Click
        ' The help file opens through its shell file association from the program folder (the
        ' shell's open, as the attachment list's fallback uses; Mono's Process.Start opens no file).
        ShellExecute(Me.Handle, "open", System.IO.Path.Combine(execPath, "vmgViewer.chm"), Nothing, execPath, 1)

    End Sub

    ''' <summary>
    ''' After the modal registration dialog, the title shows the trial marker when optRegist is
    ''' "OFF".
    ''' </summary>
    Private Sub menuRegist_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuRegist.Click
        Dim frmReg As frmRegist
        frmReg = New frmRegist
        frmReg.ShowDialog(Me)

        If optRegist = "OFF" Then
            Me.Text = "vmgViewer [試用版]"
        Else
            Me.Text = "vmgViewer"
        End If

    End Sub

    'バージョン表示
    Private Sub menuVersion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuVersion.Click
        ' Shows the version dialog modally over the main window.
        Dim frmVer As frmAbout
        frmVer = New frmAbout
        frmVer.ShowDialog(Me)

    End Sub

End Class
