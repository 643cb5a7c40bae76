' Provides a mail search dialog that scans .eml files under the folder selected in the main
' window's tree on a background thread, listing each match by subject, sender, date, folder and
' message id. Load restores the saved geometry and keyword history. Button1 locks the inputs,
' starts SearchMain on th and records the keyword. SearchMain reads headers through bobj.ReadMail,
' matches keywords against subject and/or body, filters by status, adds rows through frm2.Invoke,
' and then unlocks the inputs. ThreadSw and breakSw are shared with the handlers that stop or
' close, and selecting a result moves the main window's tree and list to that message.
Option Strict Off
Option Explicit On

Imports System.IO

Public Class frmFind
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Worker thread that runs SearchMain, created anew on each Button1 click; the handlers that
    ''' stop or close reach it as frm2.th, which is the same field because frm2 is this instance.
    ''' </summary>
    Public th As Threading.Thread

    ''' <summary>
    ''' Set True when a search starts and reset only in Load, so after the first search it stays
    ''' True; handlers test it before touching th, which is Nothing until the first search.
    ''' </summary>
    Public ThreadSw As Boolean
    ''' <summary>
    ''' Set by Button3 and cleared by SearchMain before its file loop, which tests it after each
    ''' file, so a stop takes effect once the current file is done.
    ''' </summary>
    Public breakSw As Boolean      '検索中断中
    Dim listViewItemSorter As ListViewItemComparer    'ListViewのアイテムソート用
    ''' <summary>
    ''' Last sorted column; -1 until the first header click, so that click always starts ascending.
    ''' </summary>
    Dim svColumn As Integer     'ソートコラムを記憶

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' frm2 is set to this instance first because SearchMain, being Shared, and several handlers
    ''' reach the dialog only through frm2.
    ''' </summary>
    Private Sub frmFind_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'クラスフォームに本フォームを登録
        frm2 = Me

        Dim searchX As String
        Dim searchY As String
        Dim searchCol2 As String
        Dim searchCol3 As String
        Dim searchHeight As String
        Dim searchWidth As String
        Dim searchCol0 As String
        Dim searchCol1 As String

        searchX = GetSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, _
                      "Settings", "SearchX", "")
        searchY = GetSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, _
                      "Settings", "SearchY", "")
        searchHeight = GetSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, _
                        "Settings", "SearchHeight", "")
        searchWidth = GetSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, _
                        "Settings", "SearchWidth", "")
        searchCol0 = GetSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, _
                        "Settings", "SearchCol0", "")
        searchCol1 = GetSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, _
                        "Settings", "SearchCol1", "")
        searchCol2 = GetSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, _
                          "Settings", "SearchCol2", "")
        searchCol3 = GetSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, _
                          "Settings", "SearchCol3", "")
        ' Only SearchX is tested, since Closed writes X and Y together; with no saved position the
        ' dialog sits offset from the main window, e.g. main at (200,150) puts it at (300,230).
        If searchX <> "" Then
            Me.Location = New Point(CInt(searchX), CInt(searchY))
        Else
            Me.Location = New Point(frm1.Location.X + 100, frm1.Location.Y + 80)
        End If
        If searchHeight <> "" Then
            Me.Height = CInt(searchHeight)
        End If
        If searchWidth <> "" Then
            Me.Width = CInt(searchWidth)
        End If
        ' The four widths are saved as a set in Closed, so the presence of the first implies the
        ' others.
        If searchCol0 <> "" Then
            Me.ListView1.Columns(0).Width = CInt(searchCol0)
            Me.ListView1.Columns(1).Width = CInt(searchCol1)
            Me.ListView1.Columns(2).Width = CInt(searchCol2)
            Me.ListView1.Columns(3).Width = CInt(searchCol3)
        End If

        listViewItemSorter = New ListViewItemComparer()
        ' The five modes follow the row layout built in SearchMain: subject, sender, date, folder,
        ' message id, with the date column using the DateTime mode.
        listViewItemSorter.ColumnModes = New ListViewItemComparer.ComparerMode() _
        {ListViewItemComparer.ComparerMode.String, _
        ListViewItemComparer.ComparerMode.String, _
        ListViewItemComparer.ComparerMode.DateTime, _
        ListViewItemComparer.ComparerMode.String, _
        ListViewItemComparer.ComparerMode.String}
        Me.ListView1.ListViewItemSorter = listViewItemSorter
        svColumn = -1

        ' Idle state: every input is enabled except Button3, the stop button, which is only live
        ' during a search; SearchMain's final block restores the same set.
        ThreadSw = False
        Me.ComboBox2.Enabled = True
        Me.GroupBox1.Enabled = True
        Me.CheckBox1.Enabled = True
        Me.CheckBox2.Enabled = True
        Me.CheckBox3.Enabled = True
        Me.Button1.Enabled = True
        Me.Button2.Enabled = True
        Me.Button3.Enabled = False
        Me.Button4.Enabled = True
        Me.ComboBox1.Enabled = True
        ' Index 0 means no status filter in SearchMain, and setting it also fires
        ' ComboBox1_SelectedIndexChanged, which clears the picture.
        Me.ComboBox1.SelectedIndex = 0

        Dim i As Integer
        ' The history comes from searchArray, which Button1_Click extends with each new keyword.
        For i = 0 To searchArray.Count - 1
            Me.ComboBox2.Items.Add(searchArray(i))
        Next

        ' strSearch is rebuilt by SearchMain from the keyword box, so it starts empty here.
        strSearch.Clear()

        'Monoはフォームの拡大縮小の後にボタンを動かすため、配置をやり直す
        frmFind_SizeChanged(sender, e)
    End Sub

    ''' <summary>
    ''' The title drops the first path segment of the selected node, e.g. "vmgViewer\Inbox\Work" has
    ''' "\" at position 10 of 20 characters, so Right keeps 10: "Inbox\Work"; with no "\" InStr
    ''' gives 0 and the whole path stays.
    ''' </summary>
    Private Sub frmFind_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        Dim folderPath As String
        folderPath = frm1.TreeView1.SelectedNode.FullPath
        folderPath = Strings.Right(folderPath, Len(folderPath) - InStr(folderPath, "\"))
        Me.Text = "検索 [" & folderPath & "]"
        Me.Refresh()
        ' Focus goes to the keyword box when there are no results, otherwise to the result list.
        If Me.ListView1.Items.Count = 0 Then
            frm2.ComboBox2.Focus()
        Else
            Me.ListView1.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Geometry is saved only when not minimized, so a minimized window's position and size are not
    ''' stored in place of its normal ones.
    ''' </summary>
    Private Sub frmFind_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed

        'フォームの状態を保存
        If frm2.WindowState <> FormWindowState.Minimized Then

            SaveSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, _
                        "Settings", "SearchX", frm2.Location.X)
            SaveSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, _
                        "Settings", "SearchY", frm2.Location.Y)
            SaveSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, _
                        "Settings", "SearchHeight", frm2.Height)
            SaveSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, _
                        "Settings", "SearchWidth", frm2.Width)
            SaveSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, _
                        "Settings", "SearchCol0", frm2.ListView1.Columns(0).Width)
            SaveSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, _
                        "Settings", "SearchCol1", frm2.ListView1.Columns(1).Width)
            SaveSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, _
                        "Settings", "SearchCol2", frm2.ListView1.Columns(2).Width)
            SaveSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, _
                        "Settings", "SearchCol3", frm2.ListView1.Columns(3).Width)
        End If

        ' ThreadSw guards the IsAlive call, since th is Nothing if no search was ever started.
        If ThreadSw Then
            If frm2.th.IsAlive Then
                frm2.th.Abort()
            End If
        End If

        strSearch.Clear()
    End Sub

    ''' <summary>
    ''' Right-hand controls are placed from the client width with an 8-pixel margin, e.g. width 500
    ''' and Button1 75 wide gives Button1.X 417, Label4.X 361, Label3.X 409. Button1 must move first
    ''' because Label4 and ComboBox2 read its position, and CheckBox4 follows ComboBox2's new width.
    ''' </summary>
    Private Sub frmFind_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.SizeChanged
        'リサイズ用（ボタンと一覧は自分の大きさから置く。Monoでは既定のフォントに合わせて拡大される）
        Me.Button1.Location = New Point(Me.ClientSize.Width - Me.Button1.Width - 8, 8)
        Me.Button3.Location = New Point(Me.ClientSize.Width - Me.Button3.Width - 8, 32)
        Me.Button4.Location = New Point(Me.ClientSize.Width - Me.Button4.Width - 8, 56)
        Me.Button2.Location = New Point(Me.ClientSize.Width - Me.Button2.Width - 8, 96)
        Me.Label4.Location = New Point(Me.Button1.Location.X - 56, 144)
        Me.Label3.Location = New Point(Me.Label4.Location.X + 48, 144)
        Me.ComboBox2.Width = Me.Button1.Location.X - Me.ComboBox2.Location.X - 56
        ' The list width uses the outer Width, border included, minus 24, and its height fills the
        ' client area below its top with a 6-pixel margin.
        Me.ListView1.Width = Me.Width - 24
        Me.ListView1.Height = Me.ClientSize.Height - Me.ListView1.Top - 6
        Me.CheckBox4.Location = New Point(Me.ComboBox2.Location.X + Me.ComboBox2.Width + 6, 11)
    End Sub

    ''' <summary>
    ''' Because of On Error Resume Next, a failing step, such as a lookup that leaves mySelectedNode
    ''' unset or a row lacking sub-items, is skipped and the following lines still run.
    ''' </summary>
    Private Sub ListView1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.SelectedIndexChanged
        On Error Resume Next

        If Me.ListView1.SelectedItems.Count = 0 Then
            Exit Sub
        End If
        Dim lst1 As System.Windows.Forms.ListViewItem
        Dim lst2 As System.Windows.Forms.ListViewItem
        lst1 = Me.ListView1.SelectedItems.Item(0)
        If IsNothing(lst1) Then
            Exit Sub
        End If

        Dim nodePath As String
        ' Column 3 holds the folder relative to MailPath with "\" separators, as built in
        ' SearchMain, so the prefix forms a path from the tree's first node; nodeSearch's result
        ' is read back from mySelectedNode.
        nodePath = "vmgViewer\" & Me.ListView1.Items(lst1.Index).SubItems(3).Text
        nodeSearch(frm1.TreeView1.Nodes(0), nodePath)
        frm1.TreeView1.SelectedNode = mySelectedNode
        mySelectedNode.Expand()
        frm1.ListView1.SelectedItems.Clear()
        If frm1.ListView1.SelectedItems.Count > 0 Then
            lst2 = frm1.ListView1.SelectedItems.Item(0)
            lst2.Selected = False
        End If
        ' The message is matched by id, result column 4 against the main list's sub-item 6; only
        ' the first equal row is selected and scrolled into view, and with no match nothing is
        ' selected.
        For Each lst2 In frm1.ListView1.Items
            If Me.ListView1.Items(lst1.Index).SubItems(4).Text = lst2.SubItems(6).Text Then
                lst2.Selected = True
                frm1.ListView1.EnsureVisible(lst2.Index)
                Exit For
            End If
        Next
    End Sub

    Private Sub ListView1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ListView1.KeyPress
        Dim ii As Integer = 0

        ' Both the ASCII space and the full-width space advance to the next row; on the last row
        ' nothing moves, and the key is always marked handled.
        If e.KeyChar = " " Or e.KeyChar = "　" Then
            e.Handled = True
            If Me.ListView1.SelectedItems.Count = 0 Then
                Exit Sub
            End If
            ii = Me.ListView1.SelectedIndices(0)
            If ii < Me.ListView1.Items.Count - 1 Then
                Me.ListView1.Items(ii).Focused = False
                Me.ListView1.Items(ii + 1).Selected = True
                Me.ListView1.Items(ii + 1).Focused = True
                Me.ListView1.EnsureVisible(Me.ListView1.SelectedItems(0).Index)
            End If
        End If

    End Sub

    ''' <summary>
    ''' A new column resets to ascending, while a repeat click on the same column keeps whatever
    ''' Order the comparer holds; None is forced to ascending before sorting.
    ''' </summary>
    Private Sub ListView1_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles ListView1.ColumnClick
        listViewItemSorter.Column = e.Column
        If Me.svColumn <> listViewItemSorter.Column Then
            listViewItemSorter.Order = SortOrder.Ascending
        End If

        If listViewItemSorter.Order = SortOrder.None Then
            listViewItemSorter.Order = SortOrder.Ascending
        End If

        Me.ListView1.Sort()
        If Me.ListView1.Items.Count > 0 Then
            Me.ListView1.Items(0).EnsureVisible()
        End If
        Me.svColumn = listViewItemSorter.Column
    End Sub


    ''' <summary>
    ''' Inputs, including ComboBox2, are locked before the thread starts, so neither Enter in the
    ''' keyword box nor this button can start a second search while one runs.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ThreadSw = True
        Me.ComboBox2.Enabled = False
        Me.GroupBox1.Enabled = False
        Me.CheckBox1.Enabled = False
        Me.CheckBox2.Enabled = False
        Me.CheckBox3.Enabled = False
        Me.Button1.Enabled = False
        Me.Button2.Enabled = False
        Me.Button3.Enabled = True
        Me.Button4.Enabled = False
        Me.ComboBox1.Enabled = False
        Me.Label4.Text = ""
        th = New Threading.Thread(AddressOf SearchMain)
        frm2.th.Name = "Search Main"
        frm2.th.Start()

        ' The worker's first Invoke waits for this handler to return, so the keyword recorded here
        ' is the text as typed, before SearchMain trims it; the test is an exact match, so case
        ' variants are stored separately.
        Dim found As Boolean = False
        Dim i As Integer
        For i = 0 To searchArray.Count - 1
            If Me.ComboBox2.Text = searchArray(i) Then
                found = True
                Exit For
            End If
        Next
        If Not found Then
            searchArray.Add(Me.ComboBox2.Text)
            Me.ComboBox2.Items.Add(Me.ComboBox2.Text)
        End If

    End Sub

    ''' <summary>
    ''' A running search thread is aborted before the dialog closes; Closed then checks the thread
    ''' again.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        If Not ThreadSw Then
            Me.Close()
        Else
            If frm2.th.IsAlive Then
                frm2.th.Abort()
            End If
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Only raises the flag; the loop ends after the current file, and SearchMain's final block
    ''' still restores the controls and title.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        breakSw = True
    End Sub

    ''' <summary>
    ''' Clears the results only after a search has run and finished; before the first search, or
    ''' while one is running, it does nothing.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        If Not ThreadSw Then
            Exit Sub
        End If
        If frm2.th.IsAlive Then
            Exit Sub
        End If
        Me.ComboBox2.Text = ""
        Me.Label4.Text = ""
        Me.ListView1.Items.Clear()
        Me.ComboBox2.Focus()
    End Sub

    ''' <summary>
    ''' Enter starts a search the same way as in ComboBox2_KeyPress; this method has no Handles
    ''' clause.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        If e.KeyChar = ChrW(Keys.Enter) Then
            e.Handled = True
            Button1_Click(sender, e)
        End If
    End Sub

    ''' <summary>
    ''' Same navigation as ListView1_SelectedIndexChanged but without On Error Resume Next, so a
    ''' failing lookup raises an error here.
    ''' </summary>
    Private Sub MenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem1.Click
        If Me.ListView1.Items.Count = 0 Then
            Exit Sub
        End If
        If Me.ListView1.SelectedItems.Count = 0 Then
            Exit Sub
        End If
        Dim lst1 As System.Windows.Forms.ListViewItem
        Dim lst2 As System.Windows.Forms.ListViewItem
        lst1 = Me.ListView1.SelectedItems.Item(0)
        If IsNothing(lst1) Then
            Exit Sub
        End If

        nodeSearch(frm1.TreeView1.Nodes(0), "vmgViewer\" & Me.ListView1.Items(lst1.Index).SubItems(3).Text)
        frm1.TreeView1.SelectedNode = mySelectedNode
        mySelectedNode.Expand()
        If frm1.ListView1.SelectedItems.Count > 0 Then
            lst2 = frm1.ListView1.SelectedItems.Item(0)
            lst2.Selected = False
        End If
        For Each lst2 In frm1.ListView1.Items
            If Me.ListView1.Items(lst1.Index).SubItems(4).Text = lst2.SubItems(6).Text Then
                lst2.Selected = True
                frm1.ListView1.EnsureVisible(lst2.Index)
                Exit For
            End If
        Next

    End Sub

    ''' <summary>
    ''' Removes the selected result and selects the row now at the same index, clamped to the last
    ''' row, e.g. deleting index 2 of 3 selects index 1; deleting the only row clamps to -1 and only
    ''' the count label is updated.
    ''' </summary>
    Private Sub MenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem2.Click
        If Me.ListView1.Items.Count = 0 Then
            Exit Sub
        End If
        If Me.ListView1.SelectedItems.Count = 0 Then
            Exit Sub
        End If
        Dim idx As Integer = Me.ListView1.SelectedIndices(0)
        Me.ListView1.SelectedItems(0).Remove()
        If idx > (Me.ListView1.Items.Count - 1) Then
            idx = Me.ListView1.Items.Count - 1
        End If

        If idx < 0 Then
            frm2.Label4.Text = CStr(frm2.ListView1.Items.Count)
            Exit Sub
        End If

        If Me.ListView1.Items.Count > 0 Then
            Me.ListView1.Items(idx).Selected = True
            Me.ListView1.Items(idx).EnsureVisible()
        End If

        frm2.Label4.Text = CStr(frm2.ListView1.Items.Count)


    End Sub

    ''' <summary>
    ''' Index 0 shows no image, index 7 reuses image 24, and other indexes map to image index+24,
    ''' e.g. index 3 shows image 27.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        Select Case Me.ComboBox1.SelectedIndex
            Case 0
                Me.PictureBox1.Image = Nothing
            Case 7
                Me.PictureBox1.Image = frm1.ImageList4.Images.Item(24)
            Case Else
                Me.PictureBox1.Image = frm1.ImageList4.Images.Item(Me.ComboBox1.SelectedIndex + 24)
        End Select
    End Sub

    ''' <summary>
    ''' Runs on the worker thread started by Button1_Click. Being Shared, it reaches this dialog
    ''' only through frm2 and the main window through frm1, so frm2 must already be this instance.
    ''' The statements that change the dialog, or read the main window's tree, run on the
    ''' dialog's thread through frm2.Invoke.
    ''' </summary>
    Public Shared Sub SearchMain()
        Dim i As Integer
        Dim ii As Integer
        Dim searchStr As String
        Dim scrVmgViewerPath As String
        Dim targetStr As String
        Dim strArray() As String
        Dim found As Boolean
        Dim subject As String
        Dim fromStr As String
        Dim dateStr As String
        Dim messageId As String
        Dim xvmgviewerstatus As String
        ' coreData and bodyArray are Object and indexed late-bound, which depends on Option Strict
        ' Off.
        Dim coreData As Object
        Dim bodyArray As Object
        Dim myFolder As String
        Dim fromName As String
        Dim fromDisplay As String

        Dim targetFiles As New ArrayList

        Cursor.Current = Cursors.WaitCursor
        ' The list is cleared and the selected node's Tag is read on the dialog's thread; the Tag
        ' "root" is replaced by MailPath.
        frm2.Invoke(New MethodInvoker(Sub()
            frm2.ListView1.Items.Clear()
            searchStr = frm1.TreeView1.SelectedNode.Tag
        End Sub))
        If searchStr = "root" Then
            searchStr = MailPath
        End If

        '検索対象フォルダ内に一致するファイルがあるか探す
        targetFiles.Clear()
        ' CheckBox3 chooses GetAllFiles over GetFolderFiles; both fill targetFiles with paths
        ' matching *.eml.
        If frm2.CheckBox3.Checked Then
            GetAllFiles(searchStr, "*.eml", targetFiles)
        Else
            GetFolderFiles(searchStr, "*.eml", targetFiles)
        End If

        ' With no files the loop is skipped but the completion block below still runs, unlocking
        ' the inputs.
        If targetFiles.Count <> 0 Then

            '作業ディレクトリをセット
            scrVmgViewerPath = IO.Path.Combine(AttachFolderPath, "temp")
            ' A "temp" folder under AttachFolderPath is created when missing and passed to
            ' ReadMail as its working folder.
            If Not Directory.Exists(scrVmgViewerPath) Then
                MkDir(scrVmgViewerPath)
            End If

            '検索文字列を解析
            frm2.Invoke(New MethodInvoker(Sub()
                frm2.ComboBox2.Text = Replace(frm2.ComboBox2.Text, "　", " ")
                frm2.ComboBox2.Text = Trim(frm2.ComboBox2.Text)
                strArray = Split(frm2.ComboBox2.Text, " ")
            End Sub))
            strSearch.Clear()
            For i = 0 To UBound(strArray)
                ' Empty pieces from runs of spaces are dropped, so the example above leaves two
                ' keywords in strSearch.
                If strArray(i) <> "" Then
                    strSearch.Add(strArray(i))
                End If
            Next
            ' With no keywords this yields an empty array whose UBound is -1, so the keyword loops
            ' below do nothing.
            ReDim strArray(strSearch.Count - 1)
            For i = 0 To strSearch.Count - 1
                strArray(i) = strSearch(i)
                ' Unchecked CheckBox1 lowercases the keywords, and unchecked CheckBox2 widens them
                ' with StrConv; the target text gets the same treatment below, so both sides
                ' compare in one form.
                If frm2.CheckBox1.Checked = False Then
                    strArray(i) = strArray(i).ToLower
                Else
                    strArray(i) = strArray(i)
                End If
                If frm2.CheckBox2.Checked = False Then
                    strArray(i) = StrConv(strArray(i), vbWide, 0)
                End If
            Next

            'スレッドの中断処理用
            frm2.breakSw = False

            'TargetFilesでループ
            For i = 0 To targetFiles.Count - 1

                found = False

                With bobj
                    ' Indexes 0 to 4 are read in the order the header list names them, and index 5
                    ' is split on "Body: " to get the body text.
                    coreData = .ReadMail(targetFiles(i), _
                                      "subject:from:date:message-id:x-vmgviewer-status:", _
                                      scrVmgViewerPath)
                End With

                'NamaのいらないKeyを取り除く
                subject = coreData(0)
                ' "Subject:" is removed ignoring case, then the first space, e.g. "Subject: Hello"
                ' gives "Hello"; an empty result is shown as "(No Subject)".
                subject = Replace(subject, "Subject:", "", 1, 8, CompareMethod.Text)
                subject = Replace(subject, " ", "", 1, 1)
                If Len(subject) = 0 Then
                    subject = "(No Subject)"
                End If
                ' The sender's address is looked up in AddArray; a hit shows the NameArray name as
                ' "Name <address>", otherwise the raw From header minus its prefix.
                fromStr = PicUpAddress(coreData(1))
                fromName = ""
                For ii = 0 To AddArray.Count - 1
                    If AddArray(ii) = fromStr Then
                        fromName = CStr(NameArray(ii))
                        Exit For
                    End If
                Next
                If fromName = "" Then
                    fromDisplay = Replace(coreData(1), "From: ", "", 1, 6)
                Else
                    fromStr = fromName & " <" & fromStr & ">"
                    fromDisplay = fromStr
                End If
                ' A header read back as the bare "date:" is taken as no date, leaving the date
                ' column empty.
                If coreData(2) = "date:" Then
                    dateStr = ""
                Else
                    dateStr = Replace(coreData(2), "Date: ", "", 1, 6)
                End If

                messageId = Replace(coreData(3), "Message-Id: ", "", 1, 12)
                xvmgviewerstatus = Replace(coreData(4), "X-vmgViewer-Status: ", "", 1, 20)
                ' searchStr, which held the folder path, is reused for the body text after the
                ' first "Body: "; text after any later "Body: " is dropped, and with no marker the
                ' body stays empty and body matching finds nothing.
                bodyArray = Split(coreData(5), "Body: ")
                searchStr = ""
                If UBound(bodyArray) > 0 Then
                    searchStr = bodyArray(1)
                End If

                'パス文字列整形
                myFolder = System.IO.Path.GetDirectoryName(CType(targetFiles(i), String))
                myFolder = Replace(myFolder, MailPath & IO.Path.DirectorySeparatorChar, "")
                myFolder = Replace(myFolder, IO.Path.DirectorySeparatorChar, "\")
                myFolder = Replace(myFolder, "!!!", "")
                myFolder = Replace(myFolder, "!!", "")

                frm2.Invoke(New MethodInvoker(Sub() frm2.Text = "検索中．．．(ESCキーで中断) " & myFolder))

                ' The trimmed box text is tested, so an empty or all-space keyword matches every
                ' file.
                If frm2.ComboBox2.Text = "" Then
                    'フィールドが空なら全て一致
                    found = True
                Else
                    'フィールドに値が入ってい場合
                    If Not frm2.CheckBox4.Checked Then
                        'AND検索しない
                        If frm2.RadioButton1.Checked = True Or frm2.RadioButton2.Checked = True Then
                            '検索対象に件名が含まれる場合
                            If frm2.CheckBox1.Checked = False Then
                                targetStr = subject.ToLower
                            Else
                                targetStr = subject
                            End If
                            If frm2.CheckBox2.Checked = False Then
                                targetStr = StrConv(targetStr, vbWide, 0)
                            End If
                            For ii = 0 To UBound(strArray)
                                If InStr(targetStr, strArray(ii)) > 0 Then
                                    '検索文字列が1つでもあればFound
                                    found = True
                                    Exit For
                                End If
                            Next ii
                        End If
                        If frm2.RadioButton1.Checked = True Or frm2.RadioButton3.Checked = True Then
                            '検索対象に本文が含まれる場合
                            If frm2.CheckBox1.Checked = False Then
                                targetStr = searchStr.ToLower
                            Else
                                targetStr = searchStr
                            End If
                            If frm2.CheckBox2.Checked = False Then
                                targetStr = StrConv(targetStr, vbWide, 0)
                            End If
                            For ii = 0 To UBound(strArray)
                                If InStr(targetStr, strArray(ii)) > 0 Then
                                    '検索文字列が1つでもあればFound
                                    found = True
                                    Exit For
                                End If
                            Next ii
                        End If
                    Else
                        'AND検索する
                        found = True
                        If frm2.RadioButton1.Checked = True Then
                            '検索対象に件名と本文が含まれる場合
                            If frm2.CheckBox1.Checked = False Then
                                targetStr = subject.ToLower & searchStr.ToLower
                            Else
                                targetStr = subject & searchStr
                            End If
                        End If
                        If frm2.RadioButton2.Checked = True Then
                            '検索対象に件名が含まれる場合
                            If frm2.CheckBox1.Checked = False Then
                                targetStr = subject.ToLower
                            Else
                                targetStr = subject
                            End If
                        End If
                        If frm2.RadioButton3.Checked = True Then
                            '検索対象に本文が含まれる場合
                            If frm2.CheckBox1.Checked = False Then
                                targetStr = searchStr.ToLower
                            Else
                                targetStr = searchStr
                            End If
                        End If
                        If frm2.CheckBox2.Checked = False Then
                            targetStr = StrConv(targetStr, vbWide, 0)
                        End If
                        For ii = 0 To UBound(strArray)
                            If InStr(targetStr, strArray(ii)) = 0 Then
                                '検索文字列が1つでも無ければNot Found
                                found = False
                                Exit For
                            End If
                        Next ii
                    End If
                End If
                If found Then
                    ' And binds tighter than Or, so the test reads as "no filter, or exact colour,
                    ' or (all colours and any non-zero status)". Status values 1 to 6 line up with
                    ' the ComboBox1 indexes. A missing header reads as 0, as IndexRebuild lists it,
                    ' and so does a value with no number.
                    If frm2.ComboBox1.SelectedIndex = 0 Or Val(xvmgviewerstatus) = frm2.ComboBox1.SelectedIndex _
                        Or frm2.ComboBox1.SelectedIndex = 7 And Val(xvmgviewerstatus) <> 0 Then
                        frm2.Invoke(New MethodInvoker(Sub()
                            frm2.ListView1.Items.Add(New System.Windows.Forms.ListViewItem(New String() {subject, fromDisplay, dateStr, myFolder, messageId}))
                            frm2.Label4.Text = CStr(frm2.ListView1.Items.Count)
                            frm2.Label4.Refresh()
                        End Sub))
                    End If
                End If
                ' Yields the rest of the time slice after each file so the dialog's thread can
                ' run.
                System.Threading.Thread.Sleep(0)        '優先度低下用
                If frm2.breakSw Then
                    Exit For
                End If
            Next i

        End If

        '完了
        frm2.Invoke(New MethodInvoker(Sub()
            frm2.Label4.Text = CStr(frm2.ListView1.Items.Count)
            frm2.Label4.Refresh()
            myFolder = frm1.TreeView1.SelectedNode.FullPath
            myFolder = Strings.Right(myFolder, Len(myFolder) - InStr(myFolder, "\"))
            frm2.Text = "検索 [" & myFolder & "]"
            frm2.Refresh()
            frm2.ComboBox2.Enabled = True
            frm2.GroupBox1.Enabled = True
            frm2.CheckBox1.Enabled = True
            frm2.CheckBox2.Enabled = True
            frm2.CheckBox3.Enabled = True
            frm2.Button1.Enabled = True
            frm2.Button2.Enabled = True
            frm2.Button3.Enabled = False
            frm2.Button4.Enabled = True
            frm2.ComboBox1.Enabled = True
            If frm2.ListView1.Items.Count = 0 Then
                frm2.ComboBox2.Focus()
            End If
        End Sub))
    End Sub

    ''' <summary>
    ''' Enter starts a search; ComboBox2 is disabled while one runs, so this cannot start a second
    ''' thread.
    ''' </summary>
    Private Sub ComboBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox2.KeyPress
        If e.KeyChar = Chr(Keys.Enter) Then
            e.Handled = True
            Button1_Click(sender, e)
        End If
    End Sub

End Class
