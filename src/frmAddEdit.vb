' Keeps an address list in ListView1, loaded from address.txt under MailPath when the form opens,
' with one "address,name" line per entry. Users can import entries from a vCard file, add or edit
' a row through the modal frmAddEdit2 (values pass both ways in addExecMode, addExecName and
' addExecAddress), delete selected rows and sort by clicking a column header. Each of these
' actions sets EditFlag, and the Closing handler checks it to offer a save. Saving writes every
' row back in the load format and sets retAddAdd to "ok". addTypeGet sorts each address into
' "cell", "email" or empty, which fills the hidden fourth column and picks the row icon.
Imports System
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions '20220802
Imports System.ComponentModel
Public Class frmAddEdit

    Public Sub New()
        MyBase.New()

        'この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()

        'InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub

    Friend WithEvents menuFile As System.Windows.Forms.MenuItem
    Friend WithEvents menuEdit As System.Windows.Forms.MenuItem
    Friend WithEvents menuOpen As vmgViewer.ImageMenuItem
    Friend WithEvents menuSave As vmgViewer.ImageMenuItem
    Friend WithEvents menuSep1 As System.Windows.Forms.MenuItem
    Friend WithEvents menuQuit As vmgViewer.ImageMenuItem
    Friend WithEvents menuAdd As vmgViewer.ImageMenuItem
    Friend WithEvents menuEdit2 As vmgViewer.ImageMenuItem
    Friend WithEvents menuDelete As vmgViewer.ImageMenuItem
    Friend WithEvents menuSep2 As System.Windows.Forms.MenuItem
    Friend WithEvents menuSearch As vmgViewer.ImageMenuItem
    Friend WithEvents menu2SelAll As vmgViewer.ImageMenuItem
    Friend WithEvents menu2Sep1 As System.Windows.Forms.MenuItem
    Friend WithEvents menu2Add As vmgViewer.ImageMenuItem
    Friend WithEvents menu2Edit As vmgViewer.ImageMenuItem
    Friend WithEvents menu2Delete As vmgViewer.ImageMenuItem
    Friend WithEvents menu2Sep2 As System.Windows.Forms.MenuItem
    Friend WithEvents menu2Search As vmgViewer.ImageMenuItem

    ''' <summary>
    ''' Set to 0 by load and save. Set to 1 by an import once a file is chosen, by a completed add
    ''' or edit, by a delete that removes at least one row, and by any column sort. Closing asks
    ''' about saving only when it is 1.
    ''' </summary>
    Private EditFlag As Short               '更新されたときに１
    ''' <summary>
    ''' Assigned to ListView1 at load. ColumnClick changes its Column and Order and then calls Sort.
    ''' </summary>
    Private listViewItemSorter As ListViewItemComparer  '並び替え比較用
    ''' <summary>
    ''' Holds the column sorted last. It starts at -1 in Load, so the first header click always
    ''' resets the order to ascending.
    ''' </summary>
    Private svColumn As Integer             '直前に選択されたカラム

    Private Sub frmAddEdit_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Every setting is read under the executing assembly's name in the "Settings" section. An
        ' empty default means the value has never been stored, so the designer size and position
        ' stay.
        Dim svX As String = GetSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, "Settings", "AddressX", "")  'ウィンドウ位置X復元
        Dim svY As String = GetSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, "Settings", "AddressY", "")  'ウィンドウ位置Y復元
        Dim svHeight As String = GetSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, "Settings", "AddressHeight", "")    'ウィンドウHeight復元
        Dim svWidth As String = GetSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, "Settings", "AddressWidth", "")    'ウィンドウWidth復元
        Dim svCol1 As String = GetSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, "Settings", "AddressCol1", "")    'カラム１復元
        Dim svCol2 As String = GetSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, "Settings", "AddressCol2", "")    'カラム２復元

        ' Only X is tested. Closed writes X and Y together, so Y is present whenever X is. The
        ' strings become numbers through implicit conversion.
        If Not svX = "" Then Me.Location = New Point(svX, svY)
        If Not svHeight = "" Then Me.Height = svHeight
        If Not svWidth = "" Then Me.Width = svWidth
        ' Closed saves the widths of columns 1 and 2 together, so only the first is tested. Column
        ' 3, which holds the type text, is given width 0 whenever the widths are restored.
        If Not svCol1 = "" Then   '20100812
            ListView1.Columns(1).Width = svCol1         'カラム１復元
            ListView1.Columns(2).Width = svCol2         'カラム２復元
            ListView1.Columns(3).Width = 0              'カラム３復元
        End If

        'ListViewItemComparerのインスタンスを作成し、ListViewItemSorterに設定 '20100504戻す
        Me.listViewItemSorter = New ListViewItemComparer()
        ' There is one mode per column, all String, so even the type column is ordered by its text
        ' ("", "cell", "email").
        Me.listViewItemSorter.ColumnModes = New ListViewItemComparer.ComparerMode() { _
            ListViewItemComparer.ComparerMode.String, _
            ListViewItemComparer.ComparerMode.String, _
            ListViewItemComparer.ComparerMode.String, _
            ListViewItemComparer.ComparerMode.String _
        }
        'ListViewItemSorterにListViewItemComparerを設定
        ListView1.ListViewItemSorter = Me.listViewItemSorter '戻す 

        svColumn = -1

        frmAdd = Me  '他のフォームでの参照用にインスタンスをモジュールに記憶

        'ファイルメニュー作成
        menuFile = New MenuItem("ファイル(&F)")
        'メニューイメージ作成
        menuEdit = New MenuItem("編集(&E)")
        'メニューイメージ作成
        menuOpen = New ImageMenuItem("vCardをインポート(&I)...")
        ' The menus are built in code so that ImageList1 pictures can go on them. The same image
        ' index is reused between the main and context menus, for example 2 for add, 3 for edit
        ' and 4 for delete.
        menuOpen.Shortcut = Shortcut.CtrlI
        menuOpen.Image = ImageList1.Images(0)
        menuSave = New ImageMenuItem("保存(&S)...")
        menuSave.Image = ImageList1.Images(1)
        menuSep1 = New MenuItem("-")
        menuQuit = New ImageMenuItem("閉じる(&C)")
        menuQuit.Image = ImageList1.Images(5)

        menuFile.MenuItems.Add(menuOpen)
        menuFile.MenuItems.Add(menuSave)
        menuFile.MenuItems.Add(menuSep1)
        menuFile.MenuItems.Add(menuQuit)
        MainMenu1.MenuItems.Add(menuFile)

        menuAdd = New ImageMenuItem("新規追加(&A)...")
        menuAdd.Image = ImageList1.Images(2)
        menuEdit2 = New ImageMenuItem("修正(&E)...")
        menuEdit2.Image = ImageList1.Images(3)
        menuDelete = New ImageMenuItem("削除(&D)")
        menuDelete.Image = ImageList1.Images(4)
        menuSep2 = New MenuItem("-")
        menuSearch = New ImageMenuItem("検索(&F)...")
        menuSearch.Image = ImageList1.Images(7)

        menuEdit.MenuItems.Add(menuAdd)
        menuEdit.MenuItems.Add(menuEdit2)
        menuEdit.MenuItems.Add(menuDelete)
        menuEdit.MenuItems.Add(menuSep2)
        menuEdit.MenuItems.Add(menuSearch)
        MainMenu1.MenuItems.Add(menuEdit)

        ' The context menu repeats the Edit menu plus select-all. Each pair of items shares one
        ' handler through the Handles clauses below.
        menu2SelAll = New ImageMenuItem("全て選択")
        menu2SelAll.Shortcut = Shortcut.CtrlA
        menu2SelAll.Image = ImageList1.Images(6)
        menu2Sep1 = New MenuItem("-")
        menu2Add = New ImageMenuItem("新規作成(&A)")
        menu2Add.Image = ImageList1.Images(2)
        menu2Edit = New ImageMenuItem("修正(&E)")
        menu2Edit.Image = ImageList1.Images(3)
        menu2Delete = New ImageMenuItem("削除(&D)")
        menu2Delete.Image = ImageList1.Images(4)
        menu2Sep2 = New MenuItem("-")
        menu2Search = New ImageMenuItem("検索(&F)")  '20100821
        menu2Search.Image = ImageList1.Images(7)
        ContextMenu1.MenuItems.Add(menu2SelAll)
        ContextMenu1.MenuItems.Add(menu2Sep1)
        ContextMenu1.MenuItems.Add(menu2Add)
        ContextMenu1.MenuItems.Add(menu2Edit)
        ContextMenu1.MenuItems.Add(menu2Delete)
        ContextMenu1.MenuItems.Add(menu2Sep2)
        ContextMenu1.MenuItems.Add(menu2Search)

        toolbarName2Set()
        ' When optToolbarType is "1", each button takes its caption from toolbarName2 at the same
        ' index. The button size is set to 0,0 before the height is set to 40, and then back to
        ' 16x16.
        If optToolbarType = "1" Then 'ボタン＋テキスト版

            Dim i As Integer
            For i = 0 To ToolBar1.Buttons.Count - 1
                ToolBar1.Buttons(i).Text = toolbarName2(i)  'ボタン表示テキスト
            Next i
            ToolBar1.ButtonSize = New Size(0, 0)
            ToolBar1.Height = 40
            ToolBar1.ButtonSize = New Size(16, 16)
        End If
        '-----------------------------------------------------------------------------------
        '　アドレス帳ファイルの読み込み
        '-----------------------------------------------------------------------------------
        Dim buf As Object
        Dim strArray As Object
        Dim reader As System.IO.StreamReader
        Dim svAddType As String
        ' The file is read with code page 932, the same encoding menuSave_Click writes.
        Dim filename As String = Path.Combine(MailPath, "address.txt")
        '
        reader = New StreamReader(filename, Encoding.GetEncoding(932))

        ' BeginUpdate stops repainting while rows are added one by one. EndUpdate after
        ' reader.Close ends the pause.
        Me.ListView1.BeginUpdate() 'ロックする

        Dim j As Object
        ' Counts the rows added. The list starts empty and rows are added only here, so j is
        ' always the index of the row just added.
        j = 0
        While reader.Peek() > -1  'EOFでない間

            buf = reader.ReadLine()  'ファイルを１行ずつ読み込む
            ' Blank lines and lines whose first character is "#" are skipped and add no row.
            If buf <> "" And Mid(buf, 1, 1) <> "#" Then
                ' Each line is "address,name". A name containing a comma is cut at that comma, and
                ' a line with no comma gives the address with an empty name.
                strArray = Split(buf, ",")
                ' Column 0 has empty text and shows only the icon. Column 1 is the name, column 2
                ' the address and column 3 the type.
                ListView1.Items.Add(New ListViewItem(New String() {""}))
                ListView1.Items(j).SubItems.Add(If(UBound(strArray) > 0, strArray(1), "")) '名前
                ListView1.Items(j).SubItems.Add(strArray(0)) 'アドレス
                svAddType = addTypeGet(strArray(0))
                If svAddType = "cell" Then
                    ListView1.Items(j).SubItems.Add("cell")
                    ListView1.Items(ListView1.Items.Count - 1).ImageIndex = 8
                ElseIf svAddType = "email" Then
                    ListView1.Items(j).SubItems.Add("email")
                    ListView1.Items(ListView1.Items.Count - 1).ImageIndex = 9
                Else
                    ListView1.Items(j).SubItems.Add("")
                End If
                j = j + 1
            End If
        End While
        reader.Close()
        ListView1.EndUpdate() 'ロックを解除する
        ' Only the first row is selected and focused on open, when there is one.
        If ListView1.Items.Count > 0 Then
            ListView1.Items(0).Selected = True
            ListView1.Items(0).Focused = True
        End If
        ' Shows the row count, followed by two full-width spaces.
        StatusBarPanel2.Text = ListView1.Items.Count & " 件　　"
        ' -----------------------------------------------------------------------------------

        EditFlag = 0
        ' retAddAdd stays "cancel" unless menuSave_Click sets it to "ok" before the form closes.
        retAddAdd = "cancel"

    End Sub

    Private Sub frmAddEdit_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        If EditFlag = 1 Then
            ' Yes saves and lets the form close, and No closes without saving. Cancel, or closing
            ' the box, sets e.Cancel so the form stays open. Chr(&HD) breaks the message into two
            ' lines.
            Dim answer As Integer = MsgBox("データが更新されています。" & Chr(&HD) & _
            "保存しますか？", MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Question, "確認")
            Select Case answer
                Case vbYes
                    Me.menuSave_Click(sender, e)
                Case vbNo
                Case Else
                    e.Cancel = True
            End Select
        End If

    End Sub

    Private Sub frmAddEdit_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        ' Nothing is stored while the form is maximized or minimized, so the settings always hold
        ' normal-state bounds. The width of column 3 is never saved, because Load forces it to 0.
        If Me.WindowState = FormWindowState.Normal Then 'ウィンドウが通常表示のときだけ saveSetting
            SaveSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, "Settings", "AddressX", Me.Location.X)
            SaveSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, "Settings", "AddressY", Me.Location.Y)
            SaveSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, "Settings", "AddressHeight", Me.Height)
            SaveSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, "Settings", "AddressWidth", Me.Width)
            SaveSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, "Settings", "AddressCol1", ListView1.Columns(1).Width)
            SaveSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, "Settings", "AddressCol2", ListView1.Columns(2).Width)
        End If

    End Sub

    ''' <summary>
    ''' Reads the vCard as "key:value" lines. The N line sets the current name, and each accepted
    ''' phone or mail line after it becomes a row paired with that name.
    ''' </summary>
    Private Sub menuOpen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menuOpen.Click
        Dim j As Integer
        Dim svAddType As String
        Dim svName As String
        Dim d As Object 'AddにArrayは直接追加できない
        Dim buf As String, strArray As Object
        Dim reader As System.IO.StreamReader

        Me.StatusBar1.Panels(0).Text = ""

        ' The shared dialog on frm1 is given a vcf-only filter before it is shown.
        frm1.OpenFileDialog1.Filter = "vCardファイル (*.vcf)|*.vcf"

        'files.vcf
        If frm1.OpenFileDialog1.ShowDialog() = DialogResult.Cancel Then
            Exit Sub
        End If

        ' This is set as soon as a file is chosen, even if the import then adds no rows.
        EditFlag = 1

        Dim filename As String = frm1.OpenFileDialog1.FileName
        '
        Me.ListView1.BeginUpdate() 'ロックする

        reader = New StreamReader(filename, Encoding.GetEncoding(932))
        Do While reader.Peek() > -1 'ファイルの終わりを監視する

            buf = reader.ReadLine() 'ファイルを１行ずつ読み込む
            Dim FIND As Boolean = False
            ' Lines that are empty or contain no colon are skipped.
            If Not (buf = "" Or InStr(1, buf, ":") = 0) Then

                strArray = Split(buf, ":")
                Dim svKey, svValue As String
                ' Only the text between the first and second colon is used as the value.
                svKey = strArray(0) : svValue = strArray(1)

                ' Only this key is compared case-insensitively. The ';' parts are joined with no
                ' separator, so "Family;Given;;;" gives "FamilyGiven". The other keys below must
                ' match exactly.
                If svKey.ToUpper = "N;CHARSET=SHIFT_JIS" Then  '20100429
                    d = Split(svValue, ";")
                    svName = ""
                    For j = 0 To UBound(d)
                        svName = svName + d(j)
                    Next
                End If
                ' The TEL keys are accepted even with an empty value. The EMAIL;INTERNET and
                ' EMAIL;CELL keys need a non-empty value.
                If svKey = "TEL;CELL" Then FIND = True
                If svKey = "EMAIL;INTERNET" And Not svValue = "" Then FIND = True
                If svKey = "EMAIL;CELL" And Not svValue = "" Then FIND = True
                If svKey = "TEL;PREF;CELL" Then FIND = True
                If svKey = "EMAIL;PREF;CELL" Then FIND = True
                ' iPhoneの最近タブからのメール送信データ 20221113
                If (Regex.IsMatch(svValue, "090\d{8}", RegexOptions.IgnorePatternWhitespace) = True Or Regex.IsMatch(svValue, "080\d{8}", RegexOptions.IgnorePatternWhitespace) = True Or Regex.IsMatch(svValue, "070\d{8}", RegexOptions.IgnorePatternWhitespace) = True) Then FIND = True

                If FIND = True Then

                    ' A row whose name and address both equal the incoming pair already exists, so
                    ' GoTo JUMP1 skips to the end of the loop and adds nothing.
                    For Each Item As ListViewItem In ListView1.Items
                        If Item.SubItems(1).Text = svName And Item.SubItems(2).Text = svValue Then
                            GoTo JUMP1
                        End If
                    Next
                    ' All four columns are filled at once, and the type text comes from the same
                    ' addTypeGet call used for the icon.
                    Dim objItem As ListViewItem = ListView1.Items.Add(New ListViewItem(New String() {"", svName, svValue, addTypeGet(svValue)}))

                    'アドレスタイプ別に色設定
                    If ListView1.Items.Count > 0 Then
                        svAddType = addTypeGet(svValue)
                        If svAddType = "cell" Then
                            objItem.ImageIndex = 8
                        ElseIf svAddType = "email" Then
                            objItem.ImageIndex = 9
                        End If
                    End If

                End If
            End If
JUMP1:
        Loop
        reader.Close()
        ListView1.EndUpdate() 'ロックを解除する
        If ListView1.Items.Count > 0 Then
            ' After an import only the last row is selected and focused, which is the newest one
            ' added if any were.
            ListView1.SelectedItems.Clear()
            ListView1.Items(ListView1.Items.Count - 1).Selected = True
            ListView1.Items(ListView1.Items.Count - 1).Focused = True
            ListView1.EnsureVisible(ListView1.Items.Count - 1)
        End If
        StatusBarPanel2.Text = ListView1.Items.Count & " 件　　"

    End Sub

    Private Sub menuSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menuSave.Click
        Me.StatusBar1.Panels(0).Text = ""

        Dim FullArray As String = ""
        For Each Item As ListViewItem In ListView1.Items
            FullArray &= Item.SubItems(2).Text & "," & Item.SubItems(1).Text & vbCrLf
        Next

        Dim filename As String = Path.Combine(MailPath, "address.txt")
        Dim sw As New StreamWriter(filename, False, Encoding.GetEncoding(932))
        sw.Write(FullArray)
        sw.Close()

        EditFlag = 0
        ' retAddAdd is set to "ok" after a save, whether the save came from the menu, the toolbar
        ' or the Closing prompt.
        retAddAdd = "ok"
    End Sub

    Private Sub menuQuit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menuQuit.Click
        Me.StatusBar1.Panels(0).Text = ""
        Me.Close()
    End Sub

    Private Sub menuAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menuAdd.Click, menu2Add.Click
        Me.StatusBar1.Panels(0).Text = ""

        ' The shared fields are reset so the dialog opens empty in add mode. If addExecMode comes
        ' back as "cancel" nothing changes. Otherwise the returned name and address are appended
        ' as a new row.
        addExecMode = "add"
        addExecName = ""
        addExecAddress = ""

        Dim AddEdit As New frmAddEdit2

        AddEdit.ShowDialog(Me)

        If addExecMode = "cancel" Then Exit Sub  '20150601

        EditFlag = 1
        ListView1.BeginUpdate() 'ロックする
        Dim i As Integer
        ' Any earlier selection is cleared so that only the new row ends up selected and focused.
        For Each i In ListView1.SelectedIndices
            ListView1.Items(i).Selected = False
        Next i

        Dim objItem As ListViewItem = ListView1.Items.Add(New ListViewItem(New String() {"", addExecName, addExecAddress, addTypeGet(addExecAddress)}))
        objItem.Selected = True
        ListView1.EnsureVisible(objItem.Index)

        'アドレスタイプ別に色設定
        Dim svAddType As String
        svAddType = addTypeGet(addExecAddress)
        If svAddType = "cell" Then
            objItem.ImageIndex = 8
        ElseIf svAddType = "email" Then
            objItem.ImageIndex = 9
        End If

        objItem.Focused = True
        ListView1.EndUpdate() 'ロックを解除する

        StatusBarPanel2.Text = ListView1.Items.Count & " 件　　"

    End Sub

    Private Sub menuEdit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menuEdit2.Click, menu2Edit.Click
        Me.StatusBar1.Panels(0).Text = ""
        ' Edit works on FocusedItem, not the selection, and the dialog is given its current name
        ' and address. An empty list returns at once.
        If ListView1.Items.Count = 0 Then Exit Sub

        addExecMode = "edit"
        addExecName = ListView1.FocusedItem.SubItems(1).Text
        addExecAddress = ListView1.FocusedItem.SubItems(2).Text

        Dim AddEdit As New frmAddEdit2

        AddEdit.ShowDialog(Me)

        If addExecMode = "cancel" Then Exit Sub  '20150601

        EditFlag = 1
        ListView1.BeginUpdate() 'ロックする

        Dim i As Integer
        For Each i In ListView1.SelectedIndices
            ListView1.Items(i).Selected = False
        Next i

        Dim objItem As ListViewItem
        objItem = ListView1.FocusedItem
        objItem.SubItems(1).Text = addExecName
        objItem.SubItems(2).Text = addExecAddress
        ' The type column is recomputed because the address may have changed kind.
        objItem.SubItems(3).Text = addTypeGet(addExecAddress)
        objItem.Selected = True
        objItem.Focused = True
        ListView1.EnsureVisible(objItem.Index)

        'アドレスタイプ別に色設定
        Dim svAddType As String
        svAddType = addTypeGet(addExecAddress)
        If svAddType = "cell" Then
            objItem.ImageIndex = 8
        ElseIf svAddType = "email" Then
            objItem.ImageIndex = 9
        Else
            ' The icon is cleared when the new address is neither kind. Add does not need this
            ' step because a new row starts with no image.
            objItem.ImageIndex = -1
        End If

        ListView1.EndUpdate() 'ロックを解除する


    End Sub

    Private Sub menuDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menuDelete.Click, menu2Delete.Click
        Dim i As Integer
        Dim pos As Integer
        Me.StatusBar1.Panels(0).Text = ""

        'カーソル直前のアイテムを選択
        For Each i In ListView1.SelectedIndices
            If i > 0 Then
                pos = i - 1
            Else
                pos = 0
            End If
            Exit For
        Next i

        ListView1.BeginUpdate() 'ロックする
        'ListViewItemコレクションを構成するListViewItemを順にひとつづつ変数に代入して処理する
        For Each Item As ListViewItem In ListView1.SelectedItems()

            ' The flag is set inside the loop, so a delete with no selection leaves EditFlag
            ' unchanged.
            EditFlag = 1
            ' ListViewItemを削除する
            ListView1.Items.Remove(Item)
        Next Item
        ListView1.Select()
        ListView1.EndUpdate() 'ロックを解除する

        ' pos is clamped to the last index left. For example, if five rows remain and pos is 5, it
        ' becomes 4. When no rows remain, pos becomes -1, but the Count check below skips
        ' selecting.
        If pos >= ListView1.Items.Count - 1 Then
            pos = ListView1.Items.Count - 1
        End If

        '直前のアイテムを選択
        If ListView1.Items.Count > 0 Then
            ListView1.Items(pos).Selected = True
            ListView1.Items(pos).Focused = True
            ListView1.Focus()
            ListView1.EnsureVisible(ListView1.SelectedItems(0).Index)
        End If

        StatusBarPanel2.Text = ListView1.Items.Count & " 件　　"

    End Sub

    Private Sub menuSearch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menuSearch.Click, menu2Search.Click
        Dim AddSearch As New frmAddSearch
        AddSearch.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' Selects every row, then gives the list focus so the selection shows.
    ''' </summary>
    Private Sub menu2SelAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menu2SelAll.Click
        '選択しているアイテムを順にひとつづつ変数に代入して処理
        For Each Item As ListViewItem In ListView1.Items()
            Item.Selected = True
        Next Item
        ListView1.Select()
    End Sub

    Private Sub ToolBar1_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar1.ButtonClick

        Dim i As Integer
        ' Maps button positions to the menu handlers. Positions 0, 3 and 7, and any beyond 8, do
        ' nothing.
        i = ToolBar1.Buttons.IndexOf(e.Button)
        Select Case i
            Case 1
                Call menuOpen_Click(sender, e)
            Case 2
                Call menuSave_Click(sender, e)
            Case 4
                Call menuAdd_Click(sender, e)
            Case 5
                Call menuEdit_Click(sender, e)
            Case 6
                Call menuDelete_Click(sender, e)
            Case 8
                Call menuSearch_Click(sender, e)
        End Select

    End Sub


    Private Sub ListView1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ListView1.KeyDown
        Select Case e.KeyCode
            Case Keys.Delete
                Call menuDelete_Click(sender, e)
            Case Keys.F3 '20160828
                ' F3 moves selIndex to the next selected row, then scrolls to it and focuses it.
                ' It stops once selIndex passes the end of the selection. selIndex is not reset
                ' here.
                selIndex = selIndex + 1
                If selIndex >= ListView1.SelectedItems.Count Then Exit Sub
                ListView1.EnsureVisible(ListView1.SelectedIndices(selIndex))
                ListView1.SelectedItems(selIndex).Focused = True
        End Select
    End Sub

    Private Sub ListView1_ColumnClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles ListView1.ColumnClick
        Me.StatusBar1.Panels(0).Text = ""
        ' Clicking the icon column sorts by the hidden type column 3.
        If e.Column = 0 Then
            Me.listViewItemSorter.Column = 3
        Else
            Me.listViewItemSorter.Column = e.Column
        End If
        ' Clicking a different column starts over in ascending order. Clicking the same column
        ' again keeps the current Order unless it is None.
        If svColumn <> Me.listViewItemSorter.Column Then Me.listViewItemSorter.Order = SortOrder.Ascending
        If Me.listViewItemSorter.Order = SortOrder.None Then _
        Me.listViewItemSorter.Order = SortOrder.Ascending
        'ソートする
        Me.ListView1.Sort()
        If Me.ListView1.Items.Count > 0 Then
            Me.ListView1.Items(0).EnsureVisible() '一旦トップに戻す
        End If
        svColumn = Me.listViewItemSorter.Column
        ' Sorting changes the row order, and menuSave_Click writes rows in list order, so a sort
        ' counts as an unsaved change.
        EditFlag = 1
    End Sub

    Private Sub ListView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick
        Call menuEdit_Click(sender, e)
    End Sub

    Private Sub menufile_select(ByVal sender As Object, ByVal e As System.EventArgs) Handles menuOpen.Select, menuSave.Select, menuSep1.Select, menuQuit.Select
        ' The help text is chosen by the item's position in the File menu. Position 2 is the
        ' separator, so the text is cleared.
        Dim svMenu As System.Windows.Forms.MenuItem = sender     'sender で呼び出し元のインスタンスを取得
        Dim svIndex As Integer = svMenu.Index         'インデックスプロパティを取得
        Select Case svIndex
            Case 0
                Me.StatusBar1.Panels(0).Text = "vCard形式のアドレス帳をインポートします"
            Case 1
                Me.StatusBar1.Panels(0).Text = "アドレス情報をファイルに保存します"  '保存
            Case 2
                Me.StatusBar1.Panels(0).Text = ""
            Case 3
                Me.StatusBar1.Panels(0).Text = "アドレス帳を閉じます"
        End Select
    End Sub

    Private Sub menuedit_select(ByVal sender As Object, ByVal e As System.EventArgs) Handles menuAdd.Select, menuEdit2.Select, menuDelete.Select, menuSep2.Select, menuSearch.Select
        ' The same scheme is used for the Edit menu, where position 3 is the separator.
        Dim svMenu As System.Windows.Forms.MenuItem = sender     'sender で呼び出し元のインスタンスを取得
        Dim svIndex As Integer = svMenu.Index         'インデックスプロパティを取得
        Select Case svIndex
            Case 0
                Me.StatusBar1.Panels(0).Text = "アドレス情報を１件新規に作成します"
            Case 1
                Me.StatusBar1.Panels(0).Text = "現在選択中のアドレス情報を編集します"
            Case 2
                Me.StatusBar1.Panels(0).Text = "現在選択中のアドレス情報を削除します"
            Case 3
                Me.StatusBar1.Panels(0).Text = ""
            Case 4
                Me.StatusBar1.Panels(0).Text = "アドレスを検索します"
        End Select
    End Sub

    ''' <summary>
    ''' Selecting a top-level menu clears any leftover help text.
    ''' </summary>
    Private Sub menu_Clear(ByVal sender As Object, ByVal e As System.EventArgs) Handles menuFile.Select, menuEdit.Select
        Me.StatusBar1.Panels(0).Text = ""
    End Sub

    Private Function addTypeGet(ByVal parAddress As String) As String
        Dim strReturn As String = ""    'というか戻り値省略ができないので"" 20220802
        '20220802 携帯電話の場合
        If (Regex.IsMatch(parAddress, "090\d{8}", RegexOptions.IgnorePatternWhitespace) = True Or Regex.IsMatch(parAddress, "080\d{8}", RegexOptions.IgnorePatternWhitespace) = True Or Regex.IsMatch(parAddress, "070\d{8}", RegexOptions.IgnorePatternWhitespace) = True) Then
            strReturn = "cell"
        ElseIf Regex.IsMatch(parAddress, "(([\w|\!\#\$\%\'\=\-\^\`\\\|\~\[\{\]\}\+\*\.\?\/]+)\@(\w+([-.]\w+)*\.\w+([-.]\w+)*))", RegexOptions.IgnorePatternWhitespace) = True Then
            If InStr(parAddress, "docomo.ne.jp") > 0 Then
                strReturn = "cell"
            ElseIf InStr(parAddress, "ezweb.ne.jp") > 0 Then
                strReturn = "cell"
            ElseIf InStr(parAddress, "vodafone.ne.jp") > 0 Then
                strReturn = "cell"
            ElseIf InStr(parAddress, "softbank.ne.jp") > 0 Then
                strReturn = "cell"
            Else
                strReturn = "email"
            End If
        End If

        Return strReturn

    End Function


End Class
