Imports System.IO
Imports System.Text


Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

	''' <summary>
	''' Builds every ListViewItem into mArr first and adds them in one AddRange between BeginUpdate
	''' and EndUpdate, so the visible list changes only after the whole index parsed; any runtime
	''' error jumps to Namus.
	''' </summary>
	Public Sub sub_ListView()
		'ファイル一覧取得の一部処理
		On Error GoTo Namus

		'＜一覧情報読込＞
		Cursor.Current = Cursors.WaitCursor

		'各パラメータを設定（フォルダの指定パス、出力ファイル）
		Dim tmpfolder As String
		tmpfolder = CStr(Me.TreeView1.SelectedNode.Tag)
		Dim infofile As String = Path.Combine(tmpfolder, "Folder.idx")

		'該当フォルダ整合性有無チェック（ツリーのタグで、該当フォルダ確認）
		If Not File.Exists(infofile) Then
			' With no index file the current list is left as it is, not cleared.
			Exit Sub
		End If

		Dim objR As StreamReader
		objR = New StreamReader(infofile, System.Text.Encoding.GetEncoding(932))

		'コレクションオブジェクトの宣言
		Dim m_Info As New ArrayList

		m_Info.Clear()
		' Peek returns -1 only at end of stream, so a last line without a newline is still read.
		While objR.Peek() > -1
			m_Info.Add(objR.ReadLine())
		End While

		objR.Close()

		'一覧情報から１行分取り込み
		Dim i As Integer
		Dim msgObjs As Object
		Dim buf1 As String
		Dim buf2 As String
		Dim fromAddr As String
		Dim toAddr As String
		Dim mailSize As Integer
		Dim imgNo As Integer
		' An empty index gives Count 0 and so mArr(-1), a zero-length array, and the list ends up
		' empty.
		Dim mArr(m_Info.Count - 1) As ListViewItem
		For i = 0 To m_Info.Count - 1
			' Each index line must have at least 11 tab-separated fields (1 date, 2 From header, 3
			' subject, 4 size, 5 body, 6 file, 7 To header, 8 colour code, 9 read, 10 type); a
			' shorter line raises and leads to the index rebuild.
			Dim objs(11) As String

			'１行分分割
			msgObjs = Split(m_Info(i), vbTab)

			'Fromアドレス取得
			buf1 = PicUpAddress(msgObjs(2))

			'Form名の検索

			'走査中住所録に該当無し（アドレス一覧内検索）
			buf2 = ""
			' addList and nameList are parallel lists sharing an index; a hit in
			' AddArray/NameArray below is appended to them, so later rows with the same address
			' are found in this first loop.
			For imgNo = 0 To addList.Count - 1
				If addList(imgNo) = buf1 Then
					buf2 = CType(nameList(imgNo), String)
					Exit For
				End If
			Next

			If buf2 = "" Then
				'モトローラ管理アドレス記録検索
				For imgNo = 0 To AddArray.Count - 1
					If AddArray(imgNo) = buf1 Then
						buf2 = CType(NameArray(imgNo), String)
						addList.Add(AddArray(imgNo))
						nameList.Add(NameArray(imgNo))
						Exit For
					End If
				Next
			End If

			If buf2 = "" Then
				'アドレス帳に無い場合

				fromAddr = Replace(CType(msgObjs(2), String), "From: ", "", 1, 6)
			Else
				buf1 = buf2 & " " & "<" & buf1 & ">"
				fromAddr = buf1
			End If

			'Toアドレス取得
			buf1 = PicUpAddress(msgObjs(7))

			'To名の検索

			'走査中住所録に該当無し（アドレス一覧内検索）
			buf2 = ""
			For imgNo = 0 To addList.Count - 1
				If addList(imgNo) = buf1 Then
					buf2 = CType(nameList(imgNo), String)
					Exit For
				End If
			Next

			If buf2 = "" Then
				'モトローラ管理アドレス記録検索
				For imgNo = 0 To AddArray.Count - 1
					If AddArray(imgNo) = buf1 Then
						buf2 = CType(NameArray(imgNo), String)
						addList.Add(AddArray(imgNo))
						nameList.Add(NameArray(imgNo))

						Exit For
					End If
				Next
			End If

			If buf2 = "" Then
				'アドレス帳に無い場合
				toAddr = Replace(CType(msgObjs(7), String), "To: ", "", 1, 4)

				'Tをカットしてしまう仕様
				If toAddr = "to:" Then
					toAddr = ""
				End If
			Else
				buf1 = buf2 & " " & "<" & buf1 & ">"
				toAddr = buf1
			End If

			'メールサイズ取得
			mailSize = CInt(msgObjs(4))

			'新ListView用書式
			objs(0) = ""              '見出し
			objs(1) = CType(msgObjs(1), String)       '日付
			objs(2) = fromAddr               'From
			objs(3) = toAddr               'To
			objs(4) = CType(msgObjs(3), String)       '題名
			' Shown with thousands separators (12345 becomes "12,345"), while objs(11) keeps the
			' plain "12345".
			objs(5) = Format(mailSize, "##,##0")   'サイズ
			objs(6) = CType(msgObjs(5), String)       '本文
			objs(7) = CType(msgObjs(6), String)       'File
			'カラムの追加
			objs(8) = CType(msgObjs(8), String)       'Y
			objs(9) = CType(msgObjs(9), String)       'Read
			objs(10) = CType(msgObjs(10), String)       'Type
			objs(11) = CStr(mailSize)

			' Runs before the item is built, and the ListViewItem constructor reads Me.WkForeColor
			' and Me.WkBackColor.
			colorSetting(CType(msgObjs(8), Integer))

			' imgNo, used as the lookup counter above, is reused here as the image index: attach
			' 2, html 4, anything else 0.
			Select Case msgObjs(10)
				Case "attach"
					imgNo = 2
				Case "html"
					imgNo = 4
				Case Else
					imgNo = 0
			End Select
			'ListViewItemを作成してListViewに追加
			mArr(i) = New ListViewItem(objs, imgNo, Me.WkForeColor, Me.WkBackColor, Me.Font)
		Next

		ListView1.BeginUpdate()
		ListView1.Items.Clear()

		' Received folders show the From column (2) and other folders the To column (3); the
		' unused one is hidden with width 0.
		If motoFolderType = "recv" Then
			ListView1.Columns(2).Width = CInt(Col2Width)
			ListView1.Columns(3).Width = 0
		Else
			ListView1.Columns(2).Width = 0
			ListView1.Columns(3).Width = CInt(Col2Width)
		End If

		ListView1.Items.AddRange(mArr)
		ListView1.EndUpdate()

		StatusBarPanel2.Text = CStr(ListView1.Items.Count) & " 件　　"

		Exit Sub
Namus:
		ListView1.EndUpdate()
		' A failure before the index was opened (no folder selected, or an index another program
		' holds) leaves nothing to repair, and the current list is kept as without an index.
		If objR Is Nothing Then Exit Sub
		objR.Close()
		MessageBox.Show("インデックス情報に不整合が発生しました。　　" & vbCrLf & _
		"修復のためにインデックスを再構築します。　　", "インフォメーション", MessageBoxButtons.OK, MessageBoxIcon.Information)

		'インデックスを再構築するための一覧情報取得
		Dim objW As New StreamWriter(Path.Combine(execPath, "vmgViewer.log"), False, System.Text.Encoding.GetEncoding(932))
		' i is the loop index when the error was raised, so the index line being parsed is written
		' to vmgViewer.log, replacing any earlier log.
		objW.Write(CType(m_Info(i), String))
		objW.Close()

		'バックアップしてから作成
		IndexRebuild(tmpfolder)
		' The listing restarts from the top using the rebuilt index.
		Call sub_ListView()
	End Sub

    ''' <summary>
    ''' Follows Parent links upward, so True means parentNode is any ancestor, compared by
    ''' reference; a node is not its own child, and reaching a root without a match gives False.
    ''' </summary>
    Private Shared Function IsChildNode(ByVal parentNode As TreeNode, _
        ByVal childNode As TreeNode) As Boolean
        If childNode.Parent Is parentNode Then
            Return True
        End If
        If Not (childNode.Parent Is Nothing) Then
            Return IsChildNode(parentNode, childNode.Parent)
        End If
        Return False
    End Function 'IsChildNode

	''' <summary>
	''' retCode comes back "cancel" only when the user declines the first-call prompt, otherwise
	''' empty. optVmgType "1" writes one numbered file per message; any other value writes every
	''' message of SaveList into strOutput.
	''' </summary>
	Private Sub SaveFileListVmg(ByVal strFolder As String, ByVal strOutput As String, ByVal strType As String, ByVal intCount As Integer, ByRef retCode As String)
		'Vmg保存フォルダ一覧時におけるVmgファイルの作成又は追加

		Dim i As Integer
		Dim lineCount As Long
		Dim InFile As String
		Dim mailType As String
		Dim folderNo As Integer
		Dim add_mode As Boolean = False
		Dim ret2 As Integer
		Dim infoArray As ArrayList
		Dim infoFile As String
		Dim reader1 As StreamReader
		Dim writer As StreamWriter = Nothing

		retCode = ""

		If optVmgType = "1" Then
			'１：連番モード（確認メッセージ）
			If intCount = 0 Then
				' saveSeqNo resets only on the first call, so numbering carries on across later
				' calls.
				saveSeqNo = 0
				If File.Exists(strOutput) Then
					ret2 = MessageBox.Show(strOutput & "は既に存在します。" & vbCrLf & "現在の内容は失われますがよろしいですか？", "質問", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
					Select Case ret2
						Case DialogResult.No
							retCode = "cancel"
							Exit Sub
					End Select
				End If
			End If
		Else
			'２：上書きモード（確認メッセージ）
			'　又は１：連番モード（選択確認メッセージ）
			If intCount = 0 Then
				If File.Exists(strOutput) Then
					' Yes appends to the existing file, No overwrites it, Cancel stops before
					' anything is written.
					ret2 = MessageBox.Show(strOutput & "は既に存在します。" & vbCrLf & "追加モードで保存しますか？", "質問", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
					Select Case ret2
						Case DialogResult.Cancel
							retCode = "cancel"
							Exit Sub
						Case DialogResult.Yes
							add_mode = True
					End Select
				End If
			Else
				' Later calls always append, so the messages accumulate in the file the first call
				' opened.
				add_mode = True
			End If
		End If

		'対象フォルダの追加登録数（モトローラ保存フォルダ）を取得
		infoArray = New ArrayList
		infoFile = Path.Combine(strFolder, "Folder.ini")

		infoArray.Clear()
		If File.Exists(infoFile) Then
			reader1 = New StreamReader(infoFile, System.Text.Encoding.GetEncoding(932))
			While reader1.Peek() > -1
				infoArray.Add(reader1.ReadLine())
			End While
			reader1.Close()
		End If

		' The second line of Folder.ini is the number written into X-JPG-FOLDERNO; a missing file
		' or fewer than two lines gives 0.
		If infoArray.Count > 1 Then
			folderNo = CInt(infoArray(1))
		Else
			folderNo = 0
		End If

		If optVmgType = "1" Then
			'１：ファイル名から「.vmg」文字列を除去
			strOutput = strOutput.Remove(strOutput.LastIndexOf(".vmg"), 4)
		Else
			'２：上書きモード（追加モード時は追加書き）
			writer = New StreamWriter(strOutput, add_mode, System.Text.Encoding.GetEncoding(932))
		End If

		For i = 0 To SaveList.Count - 1

			If optVmgType = "1" Then
				'１：連番モード
				'連番の対象ファイルは最後の文字が数字
				InFile = strOutput & Format(saveSeqNo + 1, "_0000") & ".vmg"

				' add_mode stays False in this mode, so an existing numbered file is overwritten.
				writer = New StreamWriter(InFile, add_mode, System.Text.Encoding.GetEncoding(932))
			End If

			InFile = CType(SaveList(i), String)

			Dim reader As New StreamReader(InFile, System.Text.Encoding.GetEncoding(932))

			Dim LineFromFile As String
			Dim fileData = reader.ReadToEnd

			reader.Close()

			' A source containing BEGIN:VBODY is copied line by line with edits; anything else is
			' treated as an e-mail and wrapped in a generated header.
			If InStr(fileData, "BEGIN:VBODY") > 0 Then
				mailType = "SMS"
			Else
				mailType = "EML"
			End If

			'SMS強制設定
			Dim forcedSms As Boolean
			If InStr(fileData, "X-IRMC-TYPE:SMS") > 0 Then
				forcedSms = True
			Else
				forcedSms = False
			End If

			Dim modelVariant As String
			' For SH, the quoted-printable folder-name property and DIGEST message type split
			' sources into three variants, which decide how many leading lines are skipped and
			' what follows BEGIN:VBODY.
			Select Case optModel
				Case "SH"
					If InStr(fileData, _
					"X-JPG-FOLDERNAME;CHARSET=SHIFT_JIS;ENCODING=QUOTED-PRINTABLE:") > 0 Then

						If InStr(fileData, _
						"X-JPG-MSGTYPE:DIGEST") > 0 Then
							modelVariant = "801super"
						Else
							modelVariant = "801sky"
						End If
					Else
						modelVariant = "602"
					End If

				Case Else
					modelVariant = ""
			End Select

			If mailType = "SMS" Then

				Select Case optModel
					Case "SH"
						lineCount = 0
						' This freshly written BEGIN:VMSG stands in for the leading source lines
						' skipped below: 4 for 801sky, otherwise 2.
						writer.Write("BEGIN:VMSG" & vbCrLf)

						reader = New StreamReader(InFile, System.Text.Encoding.GetEncoding(932))

						While reader.Peek() > -1
							LineFromFile = reader.ReadLine()
							lineCount = lineCount + 1

							If modelVariant <> "801sky" Then
								If lineCount < 3 Then
									Continue While
								End If
							Else
								If lineCount >= 5 Then
								Else
									Continue While
								End If
							End If

							Dim ary As Object
							ary = Split(LineFromFile, ":")
							' The folder number and box are rewritten, giving SENTBOX when strType
							' is "send" and INBOX for anything else.
							If ary(0) = "X-JPG-FOLDERNO" Then
								LineFromFile = ary(0) & ":" & folderNo
							End If

							If ary(0) = "X-IRMC-BOX" Then
								If strType = "send" Then
									LineFromFile = "X-IRMC-BOX:SENTBOX"
								Else
									LineFromFile = "X-IRMC-BOX:INBOX"
								End If
							End If

							writer.WriteLine(LineFromFile)

							'From801日付前半SMSが不具合（801super未対応）

							If modelVariant = "801sky" Then
								If LineFromFile = "BEGIN:VBODY" Then
									' For 801sky both settings go out in one WriteLine, joined by
									' a bare CR.
									LineFromFile = "CHARSET=Shift_JIS" & vbCr & "ENCODING=quoted-printable"
									writer.WriteLine(LineFromFile)
								End If
							End If
						End While

						reader.Close()

					Case "SA", "TO", "SH3G"
						'721SAまたは821SHの場合

						lineCount = 0
						writer.Write("BEGIN:VMSG" & vbCrLf)

						reader = New StreamReader(InFile, System.Text.Encoding.GetEncoding(932))

						While reader.Peek() > -1
							LineFromFile = reader.ReadLine()
							lineCount = lineCount + 1

							' A source marked X-IRMC-TYPE:SMS has its first 6 lines skipped, any
							' other source its first 2.
							If forcedSms = True Then
								If lineCount < 7 Then
									Continue While
								End If
							Else
								If lineCount < 3 Then
									Continue While
								End If
							End If

							Dim ary As Object
							ary = Split(LineFromFile, ":")

							If ary(0) = "X-IRMC-BOX" Then
								If strType = "send" Then
									LineFromFile = "X-IRMC-BOX:SENTBOX"
								Else
									LineFromFile = "X-IRMC-BOX:INBOX"
								End If
							End If

							writer.WriteLine(LineFromFile)

							If LineFromFile = "BEGIN:VBODY" Then
								writer.WriteLine("CHARSET=Shift_JIS")
								writer.WriteLine("ENCODING=QUOTED-PRINTABLE")
							End If
						End While

						reader.Close()

				End Select

			Else
				' The two BEGIN:VENV lines pair with the two END:VENV lines written after every
				' message.
				writer.WriteLine("BEGIN:VMSG")
				writer.WriteLine("VERSION:1.1")
				writer.WriteLine("X-IRMC-STATUS:READ")
				writer.WriteLine("X-IRMC-TYPE:INET")
				If strType = "send" Then
					writer.WriteLine("X-IRMC-BOX:SENTBOX")
				Else
					writer.WriteLine("X-IRMC-BOX:INBOX")
				End If
				writer.WriteLine("X-JPG-MSGTYPE:EMAIL")
				writer.WriteLine("X-JPG-FOLDERNO:" & folderNo)
				writer.WriteLine("BEGIN:VENV")
				writer.WriteLine("BEGIN:VENV")
				writer.WriteLine("BEGIN:VBODY")

				'Delimited読込
				reader = New StreamReader(InFile, System.Text.Encoding.GetEncoding(932))
				While reader.Peek() > -1
					writer.WriteLine(reader.ReadLine())
				End While
				reader.Close()
			End If

			' These closing lines are written after both branches, once per message.
			writer.WriteLine("END:VBODY")
			writer.WriteLine("END:VENV")
			writer.WriteLine("END:VENV")
			writer.WriteLine("END:VMSG")


			'連番処理

			If optVmgType = "1" Then
				' In numbered mode each message's file is closed here and the counter advanced; in
				' single-file mode the one writer stays open until after the loop.
				writer.Close()
				saveSeqNo = saveSeqNo + 1
			End If

		Next

		If optVmgType <> "1" Then
			writer.Close()
		End If

	End Sub

	''' <summary>
	''' Copies each file unchanged: a single file becomes strOutput.eml, several become
	''' strOutput_0001.eml, strOutput_0002.eml and so on, overwriting existing files.
	''' </summary>
	Private Sub SaveFileListEml(ByVal strOutput)
		Dim i As Integer, inFile As String, outFile As String

		For i = 0 To SaveList.Count - 1
			inFile = CType(SaveList(i), String)

			If SaveList.Count > 1 Then
				outFile = strOutput & Format(i + 1, "_0000") & ".eml"
			Else
				outFile = strOutput & ".eml"
			End If

			File.Copy(inFile, outFile, True)

		Next

	End Sub

	''' <summary>
	''' Moves selection and focus from the first selected row to the row above; nothing happens with
	''' no selection or on the top row.
	''' </summary>
	Private Sub PrevMailView()
		'メール一覧を上スクロール時に１つ前の位置を表示

		Dim rowNo As Integer

		If ListView1.SelectedItems.Count = 0 Then
			Exit Sub
		End If

		rowNo = ListView1.SelectedIndices(0)

		If rowNo = 0 Then
			Exit Sub
		End If

		ListView1.Items(rowNo).Selected = False
		ListView1.Items(rowNo).Focused = False
		rowNo = rowNo - 1

		ListView1.Items(rowNo).Selected = True
		ListView1.Items(rowNo).Focused = True

		'スクロール表示をする。
		ListView1.EnsureVisible(ListView1.SelectedItems(0).Index)

	End Sub

	''' <summary>
	''' moto 0 stops at the last row; any other value carries on into the next folder in pathTbl
	''' order.
	''' </summary>
	Private Sub NextMailView(ByVal moto As Integer)
		'メール一覧を下スクロール時

		Dim rowNo As Integer

		'全フォルダ共通の読込スクロール処理用ループ
		Dim i As Integer

		If ListView1.Items.Count = 0 Then
			' With an empty list, pathTbl is rebuilt from "vmgViewer" plus the FullPathSet paths
			' and searched for the selected node's FullPath.
			pathTbl.Clear()
			pathTbl.Add("vmgViewer")
			FullPathSet(Me.TreeView1.Nodes(0), pathTbl)

			'全フォルダ共通の読込スクロール処理
			For i = 0 To pathTbl.Count - 1

				If pathTbl(i) = Me.TreeView1.SelectedNode.FullPath Then
					'該当トレースがある場合

					If i = pathTbl.Count - 1 Then
						Exit Sub
					End If

					nodeSearch(Me.TreeView1.Nodes(0), CStr(pathTbl(i + 1)))

					' SelectedNode now has pathTbl(i + 1)'s path, so the next iteration matches
					' again and folders whose list stays empty are passed one by one, until items
					' appear or the last path is reached.
					Me.TreeView1.SelectedNode = mySelectedNode

					'一覧が存在する場合
					If ListView1.Items.Count > 0 Then
						Exit For
					End If

				End If

			Next

			rowNo = 0
			ListView1.Items(rowNo).Selected = True
			ListView1.Items(rowNo).Focused = True
			Me.ListView1.Focus()

			Exit Sub
		End If

		' Items but no selection: row 0 is selected, and rowNo is still 0 here.
		If ListView1.SelectedItems.Count = 0 Then
			ListView1.Items(0).Selected = True
			ListView1.Items(rowNo).Focused = True

			Me.ListView1.Focus()
			Exit Sub
		End If

		rowNo = ListView1.SelectedIndices(0)

		If rowNo = ListView1.Items.Count - 1 Then
			If moto = 0 Then
				Exit Sub
			End If

			pathTbl.Clear()
			FullPathSet(Me.TreeView1.Nodes(0), pathTbl)

			'全フォルダ共通の読込スクロール処理
			For i = 0 To pathTbl.Count - 1

				If pathTbl(i) = Me.TreeView1.SelectedNode.FullPath Then
					'該当トレースがある場合

					If i = pathTbl.Count - 1 Then
						Exit Sub
					End If

					nodeSearch(Me.TreeView1.Nodes(0), CStr(pathTbl(i + 1)))

					Me.TreeView1.SelectedNode = mySelectedNode

					'一覧が存在する場合
					If ListView1.Items.Count > 0 Then
						Exit For
					End If

				End If

			Next

			rowNo = 0
			ListView1.Items(rowNo).Selected = True
			ListView1.Items(rowNo).Focused = True
			Me.ListView1.Focus()

		Else
			' Deselects the current row before selecting the one below, so one row is selected.
			ListView1.Items(rowNo).Selected = False
			ListView1.Items(rowNo).Focused = False
			rowNo = rowNo + 1

			ListView1.Items(rowNo).Selected = True
			ListView1.Items(rowNo).Focused = True
			Me.ListView1.Focus()
		End If

		'スクロール表示をする。
		ListView1.EnsureVisible(ListView1.SelectedItems(0).Index)

	End Sub

	''' <summary>
	''' Overwrites HtmlFile with a blank Shift_JIS page linked to html.css, shows it in both
	''' browsers, resets the header text and hides the address list.
	''' </summary>
	Private Sub HtmlClear()
		'htmlファイルの初期化

		Dim outStr As String

		Dim b1 As New StreamWriter(HtmlFile, False, System.Text.Encoding.GetEncoding(932))

		outStr = "<html>" & vbCrLf & "<head>" & vbCrLf

		outStr = outStr & "<META http-equiv='Content-Type' content='text/html; charset=Shift_JIS'>" & vbCrLf
		outStr = outStr & "<link rel='stylesheet' href='./html.css'>" & vbCrLf
		outStr = outStr & "</head>" & vbCrLf
		outStr = outStr & "<body style='overflow-y:auto'>" & vbCrLf
		outStr = outStr & "<p><span style='visibility: hidden'>Copyright (c) 2004- Sample Studio　</span></p>" & vbCrLf
		outStr = outStr & "</body>" & vbCrLf & "</html>" & vbCrLf

		b1.Write(outStr)

		' Closing flushes the page to disk before both browsers navigate to it.
		b1.Close()

		Me.AxWebBrowser1.Navigate(HtmlFile)
		Me.AxWebBrowser2.Navigate(HtmlFile)

		'本文表示を空にする
		Me.RichTextBox2.Text = "差出人:                宛先: " & vbCrLf
		Me.RichTextBox2.Text += "件名:                   日時: "

		'アドレス帳リスト表示を削除
		Me.ListView2.Items.Clear()

		'アドレス帳リスト表示を非表示に
		Me.ListView2.Visible = False

	End Sub

End Class
