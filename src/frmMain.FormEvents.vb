' Shuts the main form down and handles its keyboard shortcut. On close the form is hidden and a
' closing dialog shown, then window layout and version go to the registry through SaveSetting.
' Temporary folders are removed, the trash is optionally emptied along with its filter.def
' entries, and mail folders are deleted according to optRegist and emrSW. Closing first closes
' Module1.frm2. Space in the mail preview pages down and, at the bottom, calls NextMailView(1).
Imports System.IO

Partial Public Class frmMain

    Inherits System.Windows.Forms.Form

#Region " 変数領域 "

    ''メイン画面情報
    ''ツリー表示幅
    ''一覧表示幅
    ''一覧表示列幅
    ''S/DMAIL操作中フォルダパス退避用
    ''ツリー表示幅最大化用退避領域
    ''一覧表示幅最大化用退避領域

#End Region

#Region " フォーム領域 "
    ''' <summary>
    ''' フォーム・クローズイベントです
    ''' </summary>
    ''' <param name="sender">イベント転送元オブジェクト</param>
    ''' <param name="e">未使用</param>
    ''' <remarks></remarks>
    Private Sub frmMain_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed

        Dim i As Integer
        Dim w_def As String
        Dim w_idx As String
        Dim w_Sw As StreamWriter
        Dim w_FileInfo As FileInfo

        Dim gomibako As String             ' ごみ箱のパス
        Dim FolderName As String           ' 検索結果取得用

        Dim tempStr As String
        Dim TempPath As String

        Dim w_Sr As StreamReader
        Dim w_Text As String
        Dim Target_FolderName As String

        Dim w_Str As String
        Dim w_Split As Object
        Dim Update_Sw As StreamWriter

        'カーソルをビジー状態にする
        Cursor.Current = Cursors.WaitCursor

        ' Hiding first and refreshing lets the user see frmClose at once while the slower saving
        ' and deleting below runs.
        Me.Hide()
        Me.Refresh()

        '***** [終了]-ダイアログ表示
        Dim frmClose As New frmClose
        frmClose.Show()
        frmClose.Refresh()

        '***** [ウィンドウ状態]-を保存
        If Not Me.WindowState = FormWindowState.Minimized Then
            ' Nothing in this block runs when minimized, so a minimized window never overwrites
            ' the last usable layout, sizes or column widths.
            SaveSetting(System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, "Settings", "MainState", CStr(Me.WindowState))

            '***** [表示幅]-を保存
            If ToolBarButton21.Pushed Then
                '+++++ 画面最大化中
                SaveSetting(System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, "Settings", "TreeWidth", CStr(SaveTreeViewSize.Width))
                ' With ToolBarButton21 pushed the live controls hold their enlarged sizes, so the
                ' sizes kept in SaveTreeViewSize and SaveListViewSize are stored instead.
                SaveSetting(System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, "Settings", "TreeHeight", CStr(SaveTreeViewSize.Height))
                SaveSetting(System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, "Settings", "ListWidth", CStr(SaveListViewSize.Width))
                SaveSetting(System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, "Settings", "ListHeight", CStr(SaveListViewSize.Height))
            Else
                '+++++ 画面最大化中以外
                SaveSetting(System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, "Settings", "TreeWidth", CStr(TreeView1.Size.Width))
                SaveSetting(System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, "Settings", "TreeHeight", CStr(TreeView1.Size.Height))
                SaveSetting(System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, "Settings", "ListWidth", CStr(ListView1.Size.Width))
                SaveSetting(System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, "Settings", "ListHeight", CStr(ListView1.Size.Height))
            End If

            '***** [一覧列幅]を保存
            SaveSetting(System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, "Settings", "Col0Width", CStr(ListView1.Columns(0).Width))
            ' Setting names are not column indexes: Col2Width comes from column 2 or 3, Col3Width
            ' from column 4 and Col4Width from column 5.
            SaveSetting(System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, "Settings", "Col1Width", CStr(ListView1.Columns(1).Width))

            '送信専用時に内部でColumns(2)を非表示後、ヘッダー右クリックで再表示した時に
            'Columns(2).Width が0になる不具合(原因不明)に対する処置
            If ListView1.Columns(2).Width = 0 Then
                ' When column 2 reports width 0, column 3's width is stored as Col2Width so a zero
                ' width is not written.
                SaveSetting(System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, "Settings", "Col2Width", CStr(ListView1.Columns(3).Width))
            Else
                SaveSetting(System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, "Settings", "Col2Width", CStr(ListView1.Columns(2).Width))
            End If

            SaveSetting(System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, "Settings", "Col3Width", CStr(ListView1.Columns(4).Width))
            SaveSetting(System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, "Settings", "Col4Width", CStr(ListView1.Columns(5).Width))

            '***** [表示位置]-を保存
            If Not Me.WindowState = FormWindowState.Maximized Then
                ' Position and size are saved only for a normal window, so restoring a maximized
                ' window keeps the last normal bounds.
                SaveSetting(System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, "Settings", "MainX", CStr(Me.Location.X))
                SaveSetting(System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, "Settings", "MainY", CStr(Me.Location.Y))
                '***** [画面サイズ]-を保存
                SaveSetting(System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, "Settings", "MainWidth", CStr(Width))
                SaveSetting(System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, "Settings", "MainHeight", CStr(Height))
            End If
        End If

        ' Builds major.minor followed by the first digit of the build number; for version 2.3 with
        ' build 45 this gives "2.34".
        tempStr = CStr(FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly().Location).FileMajorPart) + "." + CStr(FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly().Location).FileMinorPart) + Mid$(CStr(FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly().Location).FileBuildPart), 1, 1)
        SaveSetting(System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, "Settings", "Version", tempStr)

        'テンポラリ領域をクリア
        HtmlClear()

        If ToolBarButton21.Pushed Then
            ' Puts back the kept sizes after they have already been written to the settings above.
            TreeView1.Size = SaveTreeViewSize
            ListView1.Size = SaveListViewSize

        End If

        'フォルダを閉じる（infファイル対応）
        ExpandWrite(TreeView1.Nodes(0))

        '***** 作業用フォルダを削除
        TempPath = Path.Combine(AttachFolderPath, "temp")
        ' The temp folder under AttachFolderPath is removed with its whole contents; the check
        ' avoids an exception when it was never created.
        If Directory.Exists(TempPath) Then
            Directory.Delete(TempPath, True)
        End If

        ' Any optExitTrush value other than "0" empties the trash.
        If Not optExitTrush = "0" Then
            '***** 日付の古いごみ箱内容を削除
            Dim FileNames As New ArrayList     ' 検索結果取得配列

            ''カーソルをビジー状態にする
            Cursor.Current = Cursors.WaitCursor

            gomibako = Path.Combine(MailPath, "!!ごみ箱")

            FileNames.Clear()
            ' Fills FileNames with the .eml paths GetAllFiles finds under the trash folder; each
            ' is checked again before deleting.
            GetAllFiles(gomibako, "*.eml", FileNames)

            For i = 0 To FileNames.Count - 1
                If File.Exists(CStr(FileNames(i))) Then
                    w_FileInfo = New FileInfo(CStr(FileNames(i)))
                    w_FileInfo.Delete()
                End If
            Next

            '***** ごみ箱下のサブフォルダを全部削除
            For Each FolderName In Directory.GetDirectories(gomibako)
                ' Deletes every subfolder of the trash recursively, after the mail files
                ' themselves are gone.
                Directory.Delete(FolderName, True)
            Next

            ' ツリービューの現在選択されているノードを作成
            nodeSearch(TreeView1.Nodes(0), "vmgViewer\ごみ箱")

            ' 削除による移動フォルダの検索結果取得用
            Dim FolderNames As New ArrayList   ' 検索結果取得配列

            Target_FolderName = ("!!ごみ箱")

            ' 移動フォルダの検索結果取得用
            FolderNames.Clear()

            ' nodeSearch above left the trash node in mySelectedNode.
            DefTblGene(mySelectedNode, FolderNames)

            ' Folder names come from the trash node in the tree, since the matching directories
            ' were already deleted above.
            For i = 0 To FolderNames.Count - 1

                Target_FolderName = CStr(FolderNames(i))

                ' 受信箱の場合は名称変更を行う
                Dim now_Folder As String = Microsoft.VisualBasic.Left(Target_FolderName, 3)

                ' Tree names lack the disk prefixes, so they are rebuilt: "受信箱\a" becomes
                ' "!!!受信箱\a\" and "ごみ箱\b" becomes "!!ごみ箱\b\", matching the first field of
                ' filter.def lines.
                If now_Folder = "受信箱" Or now_Folder = "送信箱" Then
                    Target_FolderName = "!!!" & Target_FolderName
                ElseIf now_Folder = "ごみ箱" Then
                    Target_FolderName = "!!" & Target_FolderName
                End If

                If Not Target_FolderName.EndsWith("\") Then
                    Target_FolderName &= "\"
                End If

                w_Text = ""
                w_def = Path.Combine(MailPath, "filter.def")

                ' filter.def is read fully into w_Text before it is reopened for writing, because
                ' the same file is both source and target; code page 932 is Shift_JIS.
                w_Sr = New StreamReader(w_def, System.Text.Encoding.GetEncoding(932))

                While w_Sr.Peek() > -1

                    w_Str = w_Sr.ReadLine()
                    w_Split = Split(w_Str, vbTab)

                    ' Keeps every line whose first tab field differs from the folder, so the
                    ' folder's filter entries are dropped and the rest stay in order, each ending
                    ' with CrLf.
                    If Not w_Split(0) = Target_FolderName Then
                        w_Text &= w_Str & vbCrLf
                    End If

                End While

                w_Sr.Close()

                ' Rewrites the whole file once per trash folder; with no matching lines the
                ' content is unchanged.
                Update_Sw = New StreamWriter(w_def, False, System.Text.Encoding.GetEncoding(932))
                Update_Sw.Write(w_Text)
                Update_Sw.Close()

            Next i

            '***** idxの削除
            w_idx = Path.Combine(gomibako, "Folder.idx")
            ' Opening with append False and closing at once leaves Folder.idx empty.
            w_Sw = New StreamWriter(w_idx, False, System.Text.Encoding.GetEncoding(932))
            w_Sw.Close()
        End If

        '一時作成ファイルの削除
        If optRegist = "OFF" Then     'タブ廃止によるオプション設定による変更が発生
            ' With optRegist "OFF", emrSW picks which tree to delete, saveMailPath or MailPath;
            ' otherwise MailPath is removed only when emrSW is True.
            If emrSW = True Then
                'システム復元されたメールデフォルトのパスを消す
                System.IO.Directory.Delete(saveMailPath, True)
            Else
                '個人用フォルダを消す
                System.IO.Directory.Delete(MailPath, True)
            End If
        Else
            If emrSW = True Then
                '個人用フォルダを消す
                System.IO.Directory.Delete(MailPath, True)
            End If
        End If

        'S/DMAIL操作中フォルダパス削除
        System.IO.Directory.Delete(MailTemp, True)

    End Sub
    ''' <summary>
    ''' フォーム・クロース前イベントです
    ''' </summary>
    ''' <param name="sender">イベント転送元オブジェクト</param>
    ''' <param name="e">未使用</param>
    ''' <remarks></remarks>
    Private Sub frmMain_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' Closes Module1.frm2 before this form's Closed cleanup runs.
        Module1.frm2.Close()
    End Sub
    ''' <summary>
    ''' メニュー閉じるイベントです
    ''' </summary>
    ''' <param name="sender">イベント転送元オブジェクト</param>
    ''' <param name="e">未使用</param>
    ''' <remarks></remarks>
    Private Sub frmMain_MenuComplete(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MenuComplete
        StatusBar1.Panels(0).Text = ""
    End Sub
    ''' <summary>
    ''' フォーム・キープレスイベントです
    ''' </summary>
    ''' <param name="sender">イベント転送元オブジェクト</param>
    ''' <param name="e">押されたキーを特定する情報</param>
    ''' <remarks></remarks>
    Private Sub frmMain_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        ' Accepts both the ASCII space and ChrW(12288), the full-width space, and marks the key
        ' handled.
        If e.KeyChar = " "c Or e.KeyChar = ChrW(12288) Then
            e.Handled = True

            Dim Html As mshtml.DispHTMLDocument = AxWebBrowser1.Document
            Dim win As mshtml.DispHTMLWindow2 = Html.parentWindow
            Dim body As mshtml.DispHTMLBody = Html.body

            If Not win Is Nothing And Not body Is Nothing Then
                ' The body is not at the bottom while scrollTop is below scrollHeight minus
                ' clientHeight; with 1000 and 400, a scrollTop of 600 counts as the bottom.
                If body.scrollTop < body.scrollHeight - body.clientHeight Then
                    ' Scrolls by half the browser control's height, 250 pixels for a height of
                    ' 500.
                    win.scrollBy(0, CInt(Me.AxWebBrowser1.Size.Height * 0.5))
                Else
                    ' At the bottom, the key calls NextMailView(1) instead of scrolling.
                    NextMailView(1)
                End If
            End If
            ' Drops the references to the document, window and body objects.
            body = Nothing
            win = Nothing
            Html = Nothing

        End If

    End Sub

#End Region

End Class
