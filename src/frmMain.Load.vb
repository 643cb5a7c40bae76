' Runs the main window's start-up. It stops a second running copy, optionally asks for a security
' password, and loads window layout, colours, toolbar, print and sort options from the per-user
' settings store keyed by the assembly name, filling defaults for keys never saved. It then
' resolves the mail store folder, creates it with three default folders and index files on first
' use, and builds the folder tree and the list sorter from it. Most results go into variables
' declared outside this method rather than locals. After the form is shown, an older stored
' version number triggers an index rebuild and a rewrite of the filter definitions.
Imports System.IO
Imports System.Reflection
Imports System.Drawing.SystemColors

Partial Public Class frmMain
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' The steps run in a fixed order because later ones depend on earlier ones: the mail path must
	''' be resolved before folders are created, the tree is built or mail.ini and filter.def are
	''' read, and Show runs before the upgrade steps so their messages appear over the visible form.
	''' </summary>
	Private Sub frmMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
		Dim parent As TreeNode

		Dim optUser As String
		Dim optMail As String
		Dim optRegCode As String

		Dim markColumn As Integer


		Dim sr As StreamReader

		Dim sw As StreamWriter

		Dim s As String
		Dim p As String
		Dim tr As StreamReader

		Dim temp As String

		Dim paramAry As Object

		'xxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxx
		'    フォーム設定
		'xxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxx
		' frmMainをグローバル変数に設定


		frm1 = Me
		'非表示
		Me.Hide()
		'------------------------------------
		'2重起動チェック
		'------------------------------------
		' The process list includes this copy, so an upper bound above 0 means another one is
		' running. Two copies give 2 entries and an upper bound of 1.
		If Process.GetProcessesByName(Process.GetCurrentProcess().ProcessName).GetUpperBound(0) > 0 Then
			' End stops the process right after the message, so no later start-up step runs for
			' the second copy.
			MessageBox.Show("vmgViewerは既に起動しています。　　", "インフォメーション", MessageBoxButtons.OK, MessageBoxIcon.Information)
			End
		End If
		Dim myMailPath As String

		Dim i As Integer
		Dim mailFolderExisted As Boolean
		mailFolderExisted = True
		'------------------------------------
		'emrテスト開始
		'------------------------------------
		emrSW = False
		'------------------------------------
		'セキュリティパスワードチェック
		'------------------------------------
		optSecurity = GetSetting(Assembly.GetExecutingAssembly().GetName().Name, "Option", "Security", "")
		' Only the exact value "on" enables the check. The stored password is decrypted with the
		' fixed key string and frmSecPass is shown modally. The dialog answers through retSecPass,
		' which is cleared first so an earlier value cannot carry over, and "cancel" ends the
		' program.
		If optSecurity = "on" Then


			optSecPass = GetSetting(Assembly.GetExecutingAssembly().GetName().Name, "Option", "SecPass", "")
			optSecPass = DecryptString(optSecPass, "vmgViewer")

			Dim dlg As New frmSecPass

			retSecPass = ""
			dlg.ShowDialog((Me))

			If retSecPass = "cancel" Then
				End
			End If
		End If

		'-----------------------------------------------------------
		'フォームサイズ
		'-----------------------------------------------------------
		Size = New System.Drawing.Size(640, 480)


		'-----------------------------------------------------------
		'レジストチェック
		'-----------------------------------------------------------
		optUser = GetSetting(Assembly.GetExecutingAssembly().GetName().Name,
				"Settings", "UserName", "")
		optMail = GetSetting(Assembly.GetExecutingAssembly().GetName().Name,
				"Settings", "MailAddress", "")

		optRegCode = GetSetting(Assembly.GetExecutingAssembly().GetName().Name,
				"Settings", "RegistCode", "")
		' Registration starts as "OFF" and becomes "ON" only when a mail address is stored and the
		' stored code equals toratora of that address, so an empty address keeps trial mode.
		optRegist = "OFF"


		If optMail <> "" Then
			If optRegCode = toratora(optMail) Then
				optRegist = "ON"
			End If

			'試用版のみマイルコードを使用するためイニシャライズ
			If optMail = "trial1@mail.example" And optRegCode = "1627-8858" Then
				' These two fixed address and code pairs are forced back to trial mode even when
				' they match.
				optRegist = "OFF"
			End If

			If optMail = "trial2@mail.example" And optRegCode = "2134-8396" Then
				optRegist = "OFF"
			End If


		End If


		If optRegist = "OFF" Then
			Text = "vmgViewer [試用版]"
		Else
			Text = "vmgViewer"

		End If
		'-----------------------------------------------------------
		'初回起動時は以下がブランクなのでデフォルト値を設定
		'-----------------------------------------------------------

		MainState = GetSetting(Assembly.GetExecutingAssembly().GetName().Name,
			"Settings", "MainState", "")
		MainX = GetSetting(Assembly.GetExecutingAssembly().GetName().Name,
			"Settings", "MainX", "")
		MainY = GetSetting(Assembly.GetExecutingAssembly().GetName().Name,
			"Settings", "MainY", "")
		MainHeight = GetSetting(Assembly.GetExecutingAssembly().GetName().Name,
			"Settings", "MainHeight", "")
		MainWidth = GetSetting(Assembly.GetExecutingAssembly().GetName().Name,
			"Settings", "MainWidth", "")
		TreeWidth = GetSetting(Assembly.GetExecutingAssembly().GetName().Name,
			"Settings", "TreeWidth", "")
		TreeHeight = GetSetting(Assembly.GetExecutingAssembly().GetName().Name,
			"Settings", "TreeHeight", "")
		ListWidth = GetSetting(Assembly.GetExecutingAssembly().GetName().Name,
			"Settings", "ListWidth", "")
		ListHeight = GetSetting(Assembly.GetExecutingAssembly().GetName().Name,
			"Settings", "ListHeight", "")
		Col0Width = GetSetting(Assembly.GetExecutingAssembly().GetName().Name,
			"Settings", "Col0Width", "")
		Col1Width = GetSetting(Assembly.GetExecutingAssembly().GetName().Name,
			"Settings", "Col1Width", "")
		' Only Col2Width defaults to the column's current width; the other layout keys default to
		' empty. They are applied only when MainX holds a value, so the block below relies on them
		' having been saved together, because an empty string does not convert to a number.
		Col2Width = GetSetting(Assembly.GetExecutingAssembly().GetName().Name,
			"Settings", "Col2Width", CStr(ListView1.Columns(2).Width))
		Col3Width = GetSetting(Assembly.GetExecutingAssembly().GetName().Name,
			"Settings", "Col3Width", "")
		Col4Width = GetSetting(Assembly.GetExecutingAssembly().GetName().Name,
			"Settings", "Col4Width", "")

		If MainX <> "" Then

			Location = New System.Drawing.Point(MainX,
			MainY)

			Size = New System.Drawing.Size(MainWidth,
								MainHeight)

			TreeView1.Size = New System.Drawing.Size(TreeWidth,
							TreeHeight)

			ListView1.Size = New System.Drawing.Size(ListWidth,
							ListHeight)
			ListView1.Columns(0).Width = Col0Width
			ListView1.Columns(1).Width = Col1Width
			ListView1.Columns(2).Width = Col2Width
			' Column 3 is always hidden with width 0, so the saved Col3Width and Col4Width go to
			' columns 4 and 5.
			ListView1.Columns(3).Width = 0
			ListView1.Columns(4).Width = Col3Width
			ListView1.Columns(5).Width = Col4Width

		End If
		' "2" maximizes the window, any other saved value restores the normal state, and an empty
		' value keeps the designer's state.
		If MainState <> "" Then

			If MainState = "2" Then
				WindowState = FormWindowState.Maximized
			Else
				WindowState = FormWindowState.Normal
			End If
		End If


		prgVersion = GetSetting(Assembly.GetExecutingAssembly().GetName().Name,
			"Settings", "Version", "")
		If prgVersion = "" Then
			' A missing version becomes "0.00", so both upgrade steps at the end of the method run
			' on a first start.
			prgVersion = "0.00"
		End If

		optModel = GetSetting(Assembly.GetExecutingAssembly().GetName().Name,
			"Option", "ModelCode", "")
		If optModel = "" Then
			optModel = "SH"
		End If
		optEmoji = GetSetting(Assembly.GetExecutingAssembly().GetName().Name,
			"Option", "EmojiType", "")
		If optEmoji = "" Then
			optEmoji = "vodafone"
		End If
		optAutoEmoji = GetSetting(Assembly.GetExecutingAssembly().GetName().Name,
			"Option", "AutoEmoji", "")
		If optAutoEmoji = "" Then
			optAutoEmoji = "1"
		End If

		'メール件名編集
		optSubject = GetSetting(Assembly.GetExecutingAssembly().GetName().Name,
			"Option", "SubjectEdit", "")
		' An unsaved SubjectEdit means editing is off (0) with a byte count of 10; otherwise the
		' byte count comes from its own key.
		If optSubject = "" Then
			optSubject = 0
			optSubjectByte = 10
		Else
			optSubjectByte = GetSetting(Assembly.GetExecutingAssembly().GetName().Name,
			"Option", "SubjectByte", "")
		End If

		optVmgType = GetSetting(Assembly.GetExecutingAssembly().GetName().Name,
			"Option", "VmgType", "")
		If optVmgType = "" Then
			optVmgType = "0"
		End If
		optExitTrush = GetSetting(Assembly.GetExecutingAssembly().GetName().Name,
			"Option", "ExitTrush", "")
		If optExitTrush = "" Then
			optExitTrush = "0"
		End If
		optAutoFilter = GetSetting(Assembly.GetExecutingAssembly().GetName().Name,
			"Option", "AutoFilter", "")
		If optAutoFilter = "" Then
			optAutoFilter = "0"
		End If

		optColorFr = GetSetting(Assembly.GetExecutingAssembly().GetName().Name,
			"Option", "ColorFr", "")
		' ColorFr acts as the marker for all three foreground components. When it is missing, all
		' three come from the system WindowText colour; otherwise green and blue are read from
		' their own keys. The background block below follows the same rule with the Window colour.
		If optColorFr = "" Then
			optColorFr = WindowText.R
			optColorFg = WindowText.G
			optColorFb = WindowText.B
		Else
			optColorFg = GetSetting(Assembly.GetExecutingAssembly().GetName().Name,
			"Option", "ColorFg", "")
			optColorFb = GetSetting(Assembly.GetExecutingAssembly().GetName().Name,
			"Option", "ColorFb", "")
		End If

		optColorBr = GetSetting(Assembly.GetExecutingAssembly().GetName().Name,
			"Option", "ColorBr", "")
		If optColorBr = "" Then
			optColorBr = Window.R
			optColorBg = Window.G
			optColorBb = Window.B
		Else
			optColorBg = GetSetting(Assembly.GetExecutingAssembly().GetName().Name,
			"Option", "ColorBg", "")
			optColorBb = GetSetting(Assembly.GetExecutingAssembly().GetName().Name,
			"Option", "ColorBb", "")
		End If

		TreeView1.ForeColor = System.Drawing.Color.FromArgb(optColorFr, optColorFg, optColorFb)
		TreeView1.BackColor = System.Drawing.Color.FromArgb(optColorBr, optColorBg, optColorBb)

		ListView1.ForeColor = System.Drawing.Color.FromArgb(optColorFr, optColorFg, optColorFb)
		ListView1.BackColor = System.Drawing.Color.FromArgb(optColorBr, optColorBg, optColorBb)

		ListView2.ForeColor = System.Drawing.Color.FromArgb(optColorFr, optColorFg, optColorFb)
		ListView2.BackColor = System.Drawing.Color.FromArgb(optColorBr, optColorBg, optColorBb)

		' Sixteen entries (0 to 15) of customColorTbl are reset to white on every start.
		For i = 0 To 15
			customColorTbl(i) = RGB(255, 255, 255)
		Next
		'------------------------------------
		'メモソート
		'------------------------------------
		optSortMemo = GetSetting(Assembly.GetExecutingAssembly().GetName().Name,
			"Option", "SortMemo", "")
		If optSortMemo = "" Then
			optSortMemo = "0"
		End If

		'------------------------------------
		'ツールバーテキストタイプ
		'------------------------------------
		optToolbarType = GetSetting(Assembly.GetExecutingAssembly().GetName().Name,
			"Option", "ToolbarType", "")
		If optToolbarType = "" Then
			optToolbarType = "0"
		End If
		' Must run before the loop below, which copies toolbarName entries onto the buttons.
		toolbarNameSet()

		'------------------------------------
		'-表示
		'------------------------------------

		If optToolbarType = "1" Then
			For i = 0 To ToolBar1.Buttons.Count - 1
				ToolBar1.Buttons.Item(i).Text = toolbarName(i)

			Next
			' With captions shown the toolbar is 40 pixels tall; without them it is 28.
			ToolBar1.Height = 40
		Else

			For i = 0 To ToolBar1.Buttons.Count - 1
				ToolBar1.Buttons.Item(i).Text = ""
			Next


			ToolBar1.Height = 28


			' Setting the size to zero and refreshing makes the later 16 by 16 assignment an
			' actual change, so the buttons are laid out again after their captions were cleared.
			ToolBar1.ButtonSize = New System.Drawing.Size(0, 0)
			ToolBar1.Refresh()

			ToolBar1.ButtonSize = New System.Drawing.Size(16, 16)


		End If

		'------------------------------------
		'ヘッダー項目印刷
		'------------------------------------

		optPrintHead = GetSetting(Assembly.GetExecutingAssembly().GetName().Name,
			"Option", "PrintHead", "")

		' An unsaved value and "0" both turn every header line on, and an unsaved value is also
		' stored as "1". Only "1" reads the five per-line keys, and any other value leaves
		' optPrintH1 to optPrintH5 unchanged.
		Select Case optPrintHead
			Case ""
				optPrintHead = "1"
				optPrintH1 = "1"
				optPrintH2 = "1"
				optPrintH3 = "1"
				optPrintH4 = "1"
				optPrintH5 = "1"
			Case "0"
				optPrintH1 = "1"
				optPrintH2 = "1"
				optPrintH3 = "1"
				optPrintH4 = "1"
				optPrintH5 = "1"
			Case "1"
				optPrintH1 = GetSetting(Assembly.GetExecutingAssembly().GetName().Name,
			"Option", "PrintH1", "")
				optPrintH2 = GetSetting(Assembly.GetExecutingAssembly().GetName().Name,
			"Option", "PrintH2", "")
				optPrintH3 = GetSetting(Assembly.GetExecutingAssembly().GetName().Name,
			"Option", "PrintH3", "")
				optPrintH4 = GetSetting(Assembly.GetExecutingAssembly().GetName().Name,
			"Option", "PrintH4", "")
				optPrintH5 = GetSetting(Assembly.GetExecutingAssembly().GetName().Name,
			"Option", "PrintH5", "")
		End Select

		' CreateObject binds late to the COM class by its ProgID at run time, so start-up fails
		' here if that class is not registered.
		bobj = CreateObject("basp21")
		'------------------------------------
		'実行PATHの取得
		'------------------------------------
		execPath = Application.StartupPath
		'------------------------------------
		'ツリー生成開始
		'------------------------------------
		myMailPath = GetSetting(Assembly.GetExecutingAssembly().GetName().Name,
			"Option", "MailPath", "")
		If myMailPath = "" Then
			MailPath = IO.Path.Combine(execPath, "mail")
			' Drops the last path segment so the saved option holds the parent folder, matching
			' the Else branch, which appends "mail" again. Example: execPath C:\App gives MailPath
			' C:\App\mail, and C:\App is saved.
			temp = Strings.Left(MailPath, InStrRev(MailPath, IO.Path.DirectorySeparatorChar) - 1)
			Call SaveSetting(Assembly.GetExecutingAssembly().GetName().Name,
				"Option", "MailPath", temp)
		Else
			MailPath = IO.Path.Combine(myMailPath, "mail")
		End If

		'------------------------------------
		'emr処理追加
		'------------------------------------


		If emrSW Then
			' emrSW is set False earlier in this method, so the mail root changes only if that
			' flag is true. In that case the original root is kept in saveMailPath and mail is
			' stored under an emr subfolder.
			saveMailPath = MailPath
			MailPath = IO.Path.Combine(MailPath, "emr")

		End If

		' Derived after the emr step, so attachments follow the adjusted mail root.
		AttachFolderPath = IO.Path.Combine(MailPath, "attach")


		' The HTML work folders always sit under the program folder, not under the mail folder.
		HtmlPath = IO.Path.Combine(execPath, "html")
		HtmlFile = IO.Path.Combine(HtmlPath, "html.htm")
		MailTemp = IO.Path.Combine(HtmlPath, "temp")


		'------------------------------------
		'メニューの構築
		'------------------------------------
		MenuBuild()

		'データ関連の初期化
		ViewPass = 0			'1:Read, 2:Draft
		KeyShift = 0			'シフトキー状態（0:OFF -1:ON)
		KeyCtrl = 0			'コントロールキー状態（0:OFF -1:ON)
		DragFlg = 0			'ドラッグフラグ（0:非ドラック状態 1:ドラック待機状態　2:ドラッグ中）
		DropFlg = 0			' 〃　ドロップフラグ（0:非ドロップ状態 1:ドロップ中　）

		'一時フォルダーにあるファイル等をクリア
		HtmlClear()
		' メールフォルダーの存在を確認
		If Dir(MailPath, FileAttribute.Directory) = "" Then
			' mailFolderExisted = False marks a mail store created during this start. The version
			' upgrade check reads it.
			mailFolderExisted = False

			' 存在しなければ初期化
			MkDir(MailPath)

			' A missing mail folder gets the three default folders, each with an empty Folder.idx
			' in code page 932 (Shift_JIS). The "!" prefixes are part of the folder names on disk
			' and are removed only from the tree captions below.
			temp = IO.Path.Combine(MailPath, "!!!受信箱")
			MkDir(temp)
			temp = IO.Path.Combine(temp, "Folder.idx")
			sw = New StreamWriter(temp, False, System.Text.Encoding.GetEncoding(932))
			sw.Close()

			temp = IO.Path.Combine(MailPath, "!!!送信箱")
			MkDir(temp)
			temp = IO.Path.Combine(temp, "Folder.idx")
			sw = New StreamWriter(temp, False, System.Text.Encoding.GetEncoding(932))
			sw.Close()

			temp = IO.Path.Combine(MailPath, "!!ごみ箱")
			MkDir(temp)
			temp = IO.Path.Combine(temp, "Folder.idx")
			sw = New StreamWriter(temp, False, System.Text.Encoding.GetEncoding(932))
			sw.Close()

			' 添付ファイルフォルダーの作成
			MkDir(AttachFolderPath)
			' ユーザー設定のデフォルト値を設定
			temp = IO.Path.Combine(MailPath, "mail.ini")
			' These two lines are the sort order and sort column that the memo-sort block reads
			' back from mail.ini: order 0 and column 3.
			sw = New StreamWriter(temp, False, System.Text.Encoding.GetEncoding(932))
			sw.WriteLine("0")
			sw.WriteLine("3")
			sw.Close()

			temp = IO.Path.Combine(MailPath, "address.txt")
			If IO.File.Exists(temp) = False Then
				sw = New StreamWriter(temp, False, System.Text.Encoding.GetEncoding(932))
				sw.Close()
			End If
			temp = IO.Path.Combine(MailPath, "filter.def")
			If IO.File.Exists(temp) = False Then
				sw = New StreamWriter(temp, False, System.Text.Encoding.GetEncoding(932))
				sw.Close()
			End If
		End If

		' This check runs on every start, whether or not the mail store was just created.
		If IO.Directory.Exists(MailTemp) = False Then
			IO.Directory.CreateDirectory(MailTemp)
		End If

		'------------------------------------
		'アイコン設定
		'------------------------------------
		TreeView1.ImageList = ImageList1
		' Folder nodes use image 0, or image 1 when selected; the root is given image 2 for both
		' states once the tree is built.
		TreeView1.ImageIndex = 0
		TreeView1.SelectedImageIndex = 1

		'------------------------------------
		'メールフォルダー以下の構造を読込む
		'------------------------------------
		TreeViewBuild(MailPath, TreeView1.Nodes.Add("vmgViewer"))

		'------------------------------------
		'TreeView1のルートのTagをセット
		'------------------------------------
		TreeView1.Nodes(0).ImageIndex = 2
		TreeView1.Nodes(0).SelectedImageIndex = 2
		' The "root" tag marks the top node, whose caption "vmgViewer" is not a mail folder.
		TreeView1.Nodes(0).Tag = "root"

		'子ノードの表示文字の変更

		For Each parent In TreeView1.Nodes(0).Nodes


			' Only the three default folders are renamed, and only in the tree; their directories
			' keep the prefixed names.
			Select Case parent.Text

				Case "!!!受信箱"
					parent.Text = "受信箱"
				Case "!!!送信箱"
					parent.Text = "送信箱"
				Case "!!ごみ箱"
					parent.Text = "ごみ箱"
			End Select

		Next

		TreeView1.Nodes.Item(0).Expand()

		' Runs after the renaming loop, so it sees the display captions.
		ExpandRead(TreeView1.Nodes.Item(0))

		'------------------------------------
		'初期表示する箱フォルダーの選択
		'------------------------------------

		Dim targetNode As TreeNode = TreeView1.Nodes(0)
		' The root starts selected, and the same node is stored in all four selection variables so
		' they agree.
		TreeView1.SelectedNode = targetNode
		mySelectedNode = targetNode
		mySelectedNode2 = targetNode
		Savetarget = targetNode

		'------------------------------------
		'ソート機能
		'------------------------------------
		listViewItemSorter = New ListViewItemComparer()


			'各列を文字列として扱うよう設定する
		listViewItemSorter.ColumnModes = New ListViewItemComparer.ComparerMode() {
		ListViewItemComparer.ComparerMode.String,
		ListViewItemComparer.ComparerMode.String,
		ListViewItemComparer.ComparerMode.String,
		ListViewItemComparer.ComparerMode.String,
		ListViewItemComparer.ComparerMode.DateTime,
		ListViewItemComparer.ComparerMode.String,
		ListViewItemComparer.ComparerMode.String,
		ListViewItemComparer.ComparerMode.String,
		ListViewItemComparer.ComparerMode.String,
		ListViewItemComparer.ComparerMode.String,
		ListViewItemComparer.ComparerMode.String,
		ListViewItemComparer.ComparerMode.Integer
		}


		'ListViewItemSorterにIComparerオブジェクトをセットする
		ListView1.ListViewItemSorter = listViewItemSorter

			'設定ファイルの読み込み

			If optSortMemo = "1" Then


			' Reached only when optSortMemo is "1", and mail.ini must exist. Its first line
			' becomes the sort order and its second the sort column, both converted from strings.
			s = IO.Path.Combine(MailPath, "mail.ini")

			sr = New StreamReader(s, System.Text.Encoding.GetEncoding(932))

			listViewItemSorter.Order = sr.ReadLine

			listViewItemSorter.Column = sr.ReadLine

			sr.Close()

			markColumn = listViewItemSorter.Column

			' The marker loop covers headers 0 to 5 only, so sort columns 10 and 11 are marked on
			' headers 0 and 5.
			If markColumn = 10 Then markColumn = 0
			If markColumn = 11 Then markColumn = 5

			svColumn = listViewItemSorter.Column


			For i = 0 To 5

				If i = markColumn Then
					' Order 1 appends ▲ and order 2 appends ▼, with a full-width space before the
					' mark on every header except the first. Any other order, such as the default
					' 0 from a new mail.ini, adds no mark, so the defaults (order 0, column 3)
					' mark nothing.
					Select Case listViewItemSorter.Order
						Case 1
							If i = 0 Then
								ListView1.Columns(i).Text &= "▲"
							Else
								ListView1.Columns(i).Text &= "　▲"
							End If

						Case 2
							If i = 0 Then
								ListView1.Columns(i).Text &= "▼"
							Else
								ListView1.Columns(i).Text &= "　▼"
							End If

					End Select

				End If

			Next
		End If
		'------------------------------------
		'アドレス帳を読み込む
		'------------------------------------
		AddressGet()
		'------------------------------------
		'html出力先を削除（キャッシュ対策）
		'------------------------------------
		HtmlClear()
		'------------------------------------
		'フォントデフォルト設定
		'------------------------------------
		BodyFontSet()
		' Called directly with the Load event's sender and arguments, after BodyFontSet.
		FontDialog1_Apply(sender, e)
		'------------------------------------
		'表示
		'------------------------------------
		Show()

		' Versions are compared as strings, so a missing version ("0.00") is below "1.32". A mail
		' folder created during this start cleared mailFolderExisted, so the index rebuild is
		' skipped for it.
		If prgVersion < "1.32" And mailFolderExisted Then

			MessageBox.Show("Ver.1.32よりインデックス構造を一部変更していますので、　　" & vbCr & "これよりインデックスの再構築を行います。　　", "インフォメーション", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)

			' The rebuild handler is called directly after Show, so its work runs with the main
			' form visible.
			menuRebuild_Click(sender, e)
		End If


		' This step does not check mailFolderExisted. Any stored version below "1.46" rewrites
		' filter.def so that each line's first tab-separated field ends in a backslash. Example:
		' "inbox<TAB>x" becomes "inbox\<TAB>x", and an empty line gives one empty field, which is
		' written back as "\".
		If prgVersion < "1.46" Then

			s = ""


			p = Path.Combine(MailPath, "filter.def")
			tr = New StreamReader(p, System.Text.Encoding.GetEncoding(932))
			Do While tr.Peek() > -1


				paramAry = Split(tr.ReadLine, vbTab)


				temp = paramAry(0)

				If Not temp.EndsWith("\") Then
					paramAry(0) &= "\"
				End If

				' Each line is rejoined with tabs and ended with CRLF. The whole text is held in s
				' until the reader is closed, because the same file is then overwritten.
				s += Join(paramAry, vbTab) & vbCrLf
			Loop
			tr.Close()


			sw = New StreamWriter(p, False, System.Text.Encoding.GetEncoding(932))
			sw.Write(s)
			sw.Close()


		End If

	End Sub

End Class
