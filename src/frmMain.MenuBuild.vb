' Builds the main menu bar and the folder, message-list and filter popup menus at run time, and
' keeps the status bar and the toolbar caption mode in step with them. MenuBuild creates each
' item, stores it in its form field and adds it to its parent in a fixed order. The Select
' handlers pick their status text by the item's Index within its parent menu, so the hints depend
' on the order of the Add calls in MenuBuild rather than on which field raised the event. The
' toolbar popup reads and writes the shared optToolbarType value and saves it with SaveSetting.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms
Imports System.Drawing
Imports Microsoft.Win32
Imports System.Reflection
Imports VB = Microsoft.VisualBasic
Imports System.Drawing.Printing
Imports Microsoft.VisualBasic.DateAndTime

Partial Public Class frmMain
	Inherits System.Windows.Forms.Form

#Region "Windows フォーム デザイナで生成されたコード "

#End Region


	Private Sub menufile_select(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuOpen.Select, menuSave.Select, menuSaveAll.Select, menuPrint.Select, menuPreview.Select, menuSetting.Select, menuExit.Select, menuSep1.Select, menuSep2.Select
		' Index is the position inside menuFile as added in MenuBuild: Open 0, Save 1, SaveAll 2,
		' Sep1 3, Print 4, Preview 5, Setting 6, Sep2 7, Exit 8. The separators get an empty
		' string so the panel is cleared instead of keeping the previous hint. Reordering the Adds
		' without updating these cases shows the wrong hint.
		Select Case (CType(sender, MenuItem)).Index
			Case 0
				StatusBar1.Panels(0).Text = "ファイルを開きます"
			Case 1
				StatusBar1.Panels(0).Text = "現在のフォルダのメールを保存します"
			Case 2
				StatusBar1.Panels(0).Text = "すべてのフォルダのメールを保存します"
			Case 3
				StatusBar1.Panels(0).Text = ""
			Case 4
				StatusBar1.Panels(0).Text = "現在選択中のメールを印刷します"
			Case 5
				StatusBar1.Panels(0).Text = "現在選択中のメールをプレビュー表示します"
			Case 6
				StatusBar1.Panels(0).Text = "ページ設定ダイアログを表示します"
			Case 7
				StatusBar1.Panels(0).Text = ""
			Case 8
				StatusBar1.Panels(0).Text = "vmgViewerを終了します"
		End Select
	End Sub


	Private Sub menuEdit_select(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuFind.Select, menuSelectAll.Select
		' Find is at Index 0 and SelectAll at 1 in menuEdit. Any other index leaves the panel
		' unchanged because there is no Case Else.
		Select Case (CType(sender, MenuItem)).Index
			Case 0
				StatusBar1.Panels(0).Text = "メッセージを検索します"
			Case 1
				StatusBar1.Panels(0).Text = "すべてのアイテムを選択します"
		End Select
	End Sub


	Private Sub menuTool_select(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuOption.Select, menuAddress.Select, menuAttach.Select, menuSep3.Select, menuFilterSet.Select, menuFilter.Select, menuSep4.Select, menuRebuild.Select
		' Matches the menuTool Add order: Option 0, Address 1, Attach 2, Sep3 3, FilterSet 4,
		' Filter 5, Sep4 6, Rebuild 7. The two separator positions clear the panel.
		Select Case (CType(sender, MenuItem)).Index
			Case 0
				StatusBar1.Panels(0).Text = "オプション設定画面を開きます"
			Case 1
				StatusBar1.Panels(0).Text = "アドレス帳を開きます"
			Case 2
				StatusBar1.Panels(0).Text = "添付ファイル抽出画面を開きます"
			Case 3
				StatusBar1.Panels(0).Text = ""
			Case 4
				StatusBar1.Panels(0).Text = "振り分け設定画面を開きます"
			Case 5
				StatusBar1.Panels(0).Text = "メールの振り分けを実行します"
			Case 6
				StatusBar1.Panels(0).Text = ""
			Case 7
				StatusBar1.Panels(0).Text = "全インデックスの再構築を行います"
		End Select
	End Sub


	Private Sub menuHelp_select(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuHelp2.Select, menuRegist.Select, menuVersion.Select
		' Help2, Regist and Version are added to menuHelp in that order, giving indices 0 to 2.
		Select Case (CType(sender, MenuItem)).Index
			Case 0
				StatusBar1.Panels(0).Text = "ヘルプを開きます"
			Case 1
				StatusBar1.Panels(0).Text = "ユーザー登録を行います"
			Case 2
				StatusBar1.Panels(0).Text = "プログラムのバージョン情報を開きます"
		End Select
	End Sub


	Private Sub ContextMenu3_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ContextMenu3.Popup

		' Only the exact string "1" checks MenuItem1 (captions shown). Any other value, including
		' an empty or unset one, checks MenuItem2, the caption-hidden mode.
		If optToolbarType = "1" Then
            MenuItem1.Checked = True
            MenuItem2.Checked = False
		Else
            MenuItem1.Checked = False
            MenuItem2.Checked = True
		End If
	End Sub
    Private Sub MenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem1.Click
        Dim i As Integer

        ' Returning when the mode is already active skips rewriting the saved setting and
        ' reapplying the captions.
        If MenuItem1.Checked = True Then Exit Sub
        MenuItem1.Checked = True
        MenuItem2.Checked = False

        'テキストを表示
        optToolbarType = "1"
        ' Stored in VB's per-user program settings under the executing assembly's name, section
        ' "Option", key "ToolbarType". Code that restores the mode must read back under the same
        ' three names.
        SaveSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, "Option", "ToolbarType", optToolbarType)

        ' Captions are copied by position, so button i gets toolbarName(i). toolbarName needs at
        ' least as many entries as there are buttons, in the same order.
        For i = 0 To ToolBar1.Buttons.Count() - 1
            ToolBar1.Buttons(i).Text = toolbarName(i)
        Next
        ' 40 is the height used in caption mode, against 28 when captions are hidden.
        ToolBar1.Height = 40
    End Sub
    Private Sub MenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem2.Click
        Dim i As Integer

        ' Same early exit as MenuItem1_Click, here for the caption-hidden mode, which is saved as
        ' "0".
        If MenuItem2.Checked = True Then Exit Sub
        MenuItem1.Checked = False
        MenuItem2.Checked = True

        'テキストを非表示
        optToolbarType = "0"
        SaveSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, "Option", "ToolbarType", optToolbarType)

        For i = 0 To ToolBar1.Buttons.Count() - 1
            ToolBar1.Buttons(i).Text = ""
        Next
        ToolBar1.Height = 28
        ' ButtonSize is dropped to zero and the toolbar refreshed before settling on 16x16. This
        ' makes the buttons get sized again now that their captions are empty.
        ToolBar1.ButtonSize = New Size(0, 0)
        ToolBar1.Refresh()
        ToolBar1.ButtonSize = New Size(16, 16)
    End Sub


	''' <summary>
	''' The order of every MenuItems.Add call below fixes the Index values that the Select handlers
	''' read. Items added as separators still take up an index.
	''' </summary>
	Private Sub MenuBuild()

		menuFile = New MenuItem("ファイル(&F)")
		menuEdit = New MenuItem("編集(&E)")
		menuTool = New MenuItem("ツール(&T)")
		menuHelp = New MenuItem("ヘルプ(&H)")

		' ファイル(&F)
		menuOpen = New ImageMenuItem("ファイルを開く(&O)...")
        ' Ctrl+O opens a file from anywhere in the form, not only while the menu is open.
        menuOpen.Shortcut = Shortcut.CtrlO
		menuOpen.Image = ImageList4.Images(0)
		menuSave = New ImageMenuItem("選択フォルダのメールを保存(&S)...")
		menuSave.Image = ImageList4.Images(1)
		menuSaveAll = New ImageMenuItem("すべてのメールを保存(&A)...")
		menuSaveAll.Image = ImageList4.Images(2)
		menuPrint = New ImageMenuItem("印刷(&P)...")
		menuPrint.Image = ImageList4.Images(3)
		menuPreview = New ImageMenuItem("印刷プレビュー(&V)...")
		menuPreview.Image = ImageList4.Images(4)
		menuSetting = New ImageMenuItem("ページ設定(&R)...")
		menuExit = New ImageMenuItem("終了(&X)")
		menuExit.Image = ImageList4.Images(9)

		' Items whose text is "-" are drawn as separator lines. They still occupy an Index
		' position in their parent.
		menuSep1 = New MenuItem("-")
		menuSep2 = New MenuItem("-")
		' These three are added under menuSaveAll below, which turns that item into a submenu.
		' Their icons come from ImageList1 rather than ImageList4.
		menuSaveAllA = New ImageMenuItem("すべて(&A)")
		menuSaveAllA.Image = ImageList1.Images(2)
		menuSaveAllR = New ImageMenuItem("受信箱(&R)")        'keyの「R」とかぶるみたい
		menuSaveAllR.Image = ImageList1.Images(5)
		menuSaveAllS = New ImageMenuItem("送信箱(&S)")
		menuSaveAllS.Image = ImageList1.Images(7)

        ' Resulting positions are 0 through 8, the cases used by menufile_select.
        menuFile.MenuItems.Add(menuOpen)
        menuFile.MenuItems.Add(menuSave)
        menuFile.MenuItems.Add(menuSaveAll)
        menuFile.MenuItems.Add(menuSep1)
        menuFile.MenuItems.Add(menuPrint)
        menuFile.MenuItems.Add(menuPreview)
        menuFile.MenuItems.Add(menuSetting)
        menuFile.MenuItems.Add(menuSep2)
        menuFile.MenuItems.Add(menuExit)

        menuSaveAll.MenuItems.Add(menuSaveAllA)
        menuSaveAll.MenuItems.Add(menuSaveAllR)
        menuSaveAll.MenuItems.Add(menuSaveAllS)

        ' The top-level bar order (File, Edit, Tools, Help) follows the order of the MainMenu1
        ' Adds.
        Me.MainMenu1.MenuItems.Add(menuFile)

        ' 編集(&E)
        menuFind = New ImageMenuItem("検索(&F)...")
		menuFind.Image = ImageList4.Images(16)
        ' Ctrl+F and Ctrl+A below are the Edit menu's keyboard routes to Find and Select All.
        menuFind.Shortcut = Shortcut.CtrlF
		menuFind.Visible = True
        menuSelectAll = New ImageMenuItem("すべて選択(&A)")
        menuSelectAll.Image = ImageList4.Images(6)
        menuSelectAll.Shortcut = Shortcut.CtrlA

        menuEdit.MenuItems.Add(menuFind)
        menuEdit.MenuItems.Add(menuSelectAll)

        Me.MainMenu1.MenuItems.Add(menuEdit)

        ' ツール(&T)
        menuOption = New ImageMenuItem("環境設定(&S)...")
        menuOption.Image = ImageList4.Images(13)
        menuAddress = New ImageMenuItem("アドレス帳(&A)...")
        menuAddress.Image = ImageList4.Images(7)
        menuAttach = New ImageMenuItem("添付ファイル抽出(&T)...")
        menuAttach.Image = ImageList4.Images(32)
        menuFilterSet = New ImageMenuItem("振り分け設定(&N)...")
        menuFilterSet.Image = ImageList4.Images(11)
        menuFilter = New ImageMenuItem("振り分け実行(&R)")
        menuFilter.Image = ImageList4.Images(12)
        menuRebuild = New ImageMenuItem("インデックスの再構築(&V)")
        menuRebuild.Image = ImageList4.Images(31)

        menuSep3 = New MenuItem("-")
        menuSep4 = New MenuItem("-")

        ' These Adds give positions 0 through 7, which menuTool_select relies on.
        menuTool.MenuItems.Add(menuOption)
        menuTool.MenuItems.Add(menuAddress)
        menuTool.MenuItems.Add(menuAttach)
        menuTool.MenuItems.Add(menuSep3)
        menuTool.MenuItems.Add(menuFilterSet)
        menuTool.MenuItems.Add(menuFilter)
        menuTool.MenuItems.Add(menuSep4)
        menuTool.MenuItems.Add(menuRebuild)

        Me.MainMenu1.MenuItems.Add(menuTool)

        ' ヘルプ(&H)
        menuHelp2 = New ImageMenuItem("目次(&H)...")
		menuRegist = New ImageMenuItem("ユーザー登録(&R)...")
		menuVersion = New ImageMenuItem("バージョン情報(&V)...")
		menuVersion.Image = ImageList4.Images(10)

		' Adds give Help2 0, Regist 1, Version 2. Help2 and Regist get no image.
		menuHelp.MenuItems.Add(menuHelp2)
		menuHelp.MenuItems.Add(menuRegist)
		menuHelp.MenuItems.Add(menuVersion)

		Me.MainMenu1.MenuItems.Add(menuHelp)

		' フォルダ用ポップアップメニュー

		menu4FolderNew = New ImageMenuItem("フォルダの新規作成(&N)")
		menu4FolderNew.Image = ImageList4.Images(15)
        menu4FolderDel = New ImageMenuItem("フォルダの削除(&L)...")
		menu4FolderDel.Image = ImageList4.Images(14)
        menu4FolderChg = New ImageMenuItem("フォルダ名変更(&E)")
        ' F2 renames the folder, and ShowShortcut keeps its default here.
        menu4FolderChg.Shortcut = Shortcut.F2
        menu4Sep1 = New MenuItem("-")
		menu4Search = New ImageMenuItem("検索(&F)...")
		menu4Search.Image = ImageList4.Images(16)
        menu4Sep2 = New MenuItem("-")
		menu4Save = New ImageMenuItem("フォルダ内のメールを保存(&S)")
		menu4Save.Image = ImageList4.Images(1)
		menu4Delete = New ImageMenuItem("フォルダ内のメールを削除(&D)")
		menu4Delete.Image = ImageList4.Images(5)
        menu4Sep3 = New MenuItem("-")
        menu4Attach = New ImageMenuItem("添付ファイル抽出(&T)")
        menu4Attach.Image = ImageList4.Images(32)
        menu4Repare = New ImageMenuItem("送信日付で整理(&R)")
		menu4Repare.Image = ImageList4.Images(18)
        menu4Sep4 = New MenuItem("-")
		menu4Trush = New ImageMenuItem("ごみ箱を空にする(&Y)...")
		menu4Trush.Image = ImageList1.Images(3)
		menu4Propaty = New ImageMenuItem("プロパティ(&P)...")
		menu4Propaty.Image = ImageList4.Images(8)
        ' Ctrl+P is also assigned to menu2Propaty in the list popup. ShowShortcut True prints the
        ' key next to the caption.
        menu4Propaty.Shortcut = Shortcut.CtrlP
        menu4Propaty.ShowShortcut = True

        ' The display order differs from the creation order above. Sep2 follows Delete, Search
        ' comes after Sep2, and Sep3 follows Repare. When reading an Index, go by these Adds.
        ContextMenu4.MenuItems.Add(menu4FolderNew)
        ContextMenu4.MenuItems.Add(menu4FolderDel)
        ContextMenu4.MenuItems.Add(menu4FolderChg)
        ContextMenu4.MenuItems.Add(menu4Sep1)
        ContextMenu4.MenuItems.Add(menu4Save)
        ContextMenu4.MenuItems.Add(menu4Delete)
        ContextMenu4.MenuItems.Add(menu4Sep2)
        ContextMenu4.MenuItems.Add(menu4Search)
        ContextMenu4.MenuItems.Add(menu4Attach)
        ContextMenu4.MenuItems.Add(menu4Repare)
        ContextMenu4.MenuItems.Add(menu4Sep3)
        ContextMenu4.MenuItems.Add(menu4Trush)
        ContextMenu4.MenuItems.Add(menu4Sep4)
        ContextMenu4.MenuItems.Add(menu4Propaty)


        ' 一覧用ポップアップメニュー
        menu2Save = New ImageMenuItem("メールを保存(&S)")
		menu2Save.Image = ImageList4.Images(1)
		menu2Delete = New ImageMenuItem("メールを削除(&D)")
		menu2Delete.Image = ImageList4.Images(5)
        ' Del is registered as the shortcut, but ShowShortcut False hides the key text in the
        ' popup.
        menu2Delete.Shortcut = Shortcut.Del
        menu2Delete.ShowShortcut = False
        menu2SelAll = New ImageMenuItem("すべて選択(&L)")
        menu2SelAll.Image = ImageList4.Images(6)
        menu2Color = New ImageMenuItem("カラーラベルを付ける(&C)")
        menu2Color.Image = ImageList4.Images(23)

        ' The seven label items are added to menu2Color in numeric order, so each one's Index
        ' equals the digit in its field name (none is 0).
        menu2Color0 = New ImageMenuItem("なし")
        menu2Color0.Image = ImageList4.Images(24)
        menu2Color1 = New ImageMenuItem("赤")
        menu2Color1.Image = ImageList4.Images(25)
        menu2Color2 = New ImageMenuItem("青")
        menu2Color2.Image = ImageList4.Images(26)
        menu2Color3 = New ImageMenuItem("黄")
        menu2Color3.Image = ImageList4.Images(27)
        menu2Color4 = New ImageMenuItem("緑")
        menu2Color4.Image = ImageList4.Images(28)
        menu2Color5 = New ImageMenuItem("スカイブルー")
        menu2Color5.Image = ImageList4.Images(29)
        menu2Color6 = New ImageMenuItem("ピンク")
        menu2Color6.Image = ImageList4.Images(30)

        menu2AddAdd = New ImageMenuItem("差出人をアドレス帳に追加(&A)")
        menu2AddAdd.Image = ImageList4.Images(7)
        menu2Propaty = New ImageMenuItem("メールのプロパティ(&P)...")
        menu2Propaty.Image = ImageList4.Images(8)
        menu2Propaty.Shortcut = Shortcut.CtrlP
        menu2Propaty.ShowShortcut = True


        menu2Sep1 = New MenuItem("-")
        menu2Sep2 = New MenuItem("-")
        menu2Sep3 = New MenuItem("-")


        ' The colour items are nested under menu2Color, which sits between Sep2 and AddAdd in
        ' ContextMenu2.
        ContextMenu2.MenuItems.Add(menu2Save)
        ContextMenu2.MenuItems.Add(menu2Delete)
        ContextMenu2.MenuItems.Add(menu2Sep1)
        ContextMenu2.MenuItems.Add(menu2SelAll)
        ContextMenu2.MenuItems.Add(menu2Sep2)
        ContextMenu2.MenuItems.Add(menu2Color)
        menu2Color.MenuItems.Add(menu2Color0)
        menu2Color.MenuItems.Add(menu2Color1)
        menu2Color.MenuItems.Add(menu2Color2)
        menu2Color.MenuItems.Add(menu2Color3)
        menu2Color.MenuItems.Add(menu2Color4)
        menu2Color.MenuItems.Add(menu2Color5)
        menu2Color.MenuItems.Add(menu2Color6)
        ContextMenu2.MenuItems.Add(menu2AddAdd)
        ContextMenu2.MenuItems.Add(menu2Sep3)
        ContextMenu2.MenuItems.Add(menu2Propaty)

        ' メール振り分けでフォルダが選択されていない時のポップアップメニュー

        menu5Recv = New ImageMenuItem("受信箱(&R)")
		menu5Recv.Image = ImageList1.Images(4)
		menu5Send = New ImageMenuItem("送信箱(&S)")
		menu5Send.Image = ImageList1.Images(6)

		ContextMenu5.MenuItems.Add(menu5Recv)
		ContextMenu5.MenuItems.Add(menu5Send)

    End Sub
End Class
