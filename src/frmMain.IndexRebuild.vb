' Rebuilds a mail folder's tab-separated index file, and fills a tree view with the folder
' hierarchy. IndexRebuild truncates Folder.idx, gets the mail file names into the shared Emlfiles
' field from bobj.SortMail, and reads each file's headers with bobj.ReadMail. It maps the headers
' into an eleven-column array and writes one line per mail. Mail that ReadMail reports as "parse
' error" is moved into an "error" folder under mGlobal.execPath and counted. TreeViewBuild walks
' subfolders recursively, tagging each node with RealPathGet of its tree path and choosing icons
' for three folder names.
Option Strict Off
Option Explicit On
Imports System.IO
Imports System.Text
Imports System.Runtime.InteropServices

Partial Public Class frmMain
	Inherits System.Windows.Forms.Form

    'データファイルのインデックス再構築
    Private Sub IndexRebuild(ByVal RebuildFolder As String)

        'カーソルを砂時計に変更
        Windows.Forms.Cursor.Current = Cursors.WaitCursor

        Dim strTempDir As String

        Dim lngI, lngJ, lngK As Integer	'ループカウンタ
        Dim strTemp As String	'作業変数
        Dim blnKanji As Boolean	'漢字コードの有無

        Dim strBody As String				'本文
        Dim varEmlfile As Object			'メールファイル
        Dim strEmlfile As String			'メールファイル
        Dim varA, varBodyA As Object '空メール検索用変数
        Dim strSubjectA As String			'空メール検索用変数
        ' Indices 0 to 10 give eleven columns in this order: read flag (always empty here),
        ' subject, from, date, size in bytes, message id, folder number, to or bcc, status,
        ' attachment names, and content kind (text, html or attach).
        Dim strFields(10) As String				'フィールドデータ
        Dim strCheck As String

        'インデックスファイルを新規作成
        'データファイルを書けるようにする
        ' Code page 932 is Shift_JIS, and False truncates the file, so the old index is gone from
        ' here on, even if no mail is found below.
        Dim sw As New StreamWriter(Path.Combine(RebuildFolder, "Folder.idx"), False, Encoding.GetEncoding(932))

        ' Emlfiles is a class field, so it is cleared first. When SortMail returns no array, the
        ' index has already been truncated and stays empty.
        Emlfiles = Nothing
        Emlfiles = bobj.SortMail(RebuildFolder, "message-id:")
        If IsArray(Emlfiles) = False Then
            'データファイルを閉じる
            sw.Close()
            Return
        End If

        strTempDir = Path.Combine(mGlobal.AttachFolderPath, "temp")
        ' Dir with the Directory attribute returns an empty string when the folder is absent.
        ' ReadMail receives this folder as its third argument.
        If Dir(strTempDir, FileAttribute.Directory) = "" Then
            Directory.CreateDirectory(strTempDir)
        End If

        '作業フォルダのデータファイルごとに
        Dim errorcount As Integer = 0
        ' Finally closes the index also when a mail throws, keeping the lines written so far.
        Try
            For lngJ = 0 To UBound(Emlfiles)
                strEmlfile = Path.Combine(RebuildFolder, Emlfiles(lngJ))
                ' The second argument is the colon-separated list of headers to fetch. The result
                ' is either an array of "Name: value" lines or the string "parse error".
                varEmlfile = bobj.ReadMail(strEmlfile, _
                "X-JPG-FOLDERNO:Message-Id:from:to:subject:date:bcc:X-vmgViewer-Status:content-type:content-transfer-encoding:", strTempDir)
                ' AndAlso keeps the string comparison from running when the result is an array.
                If IsArray(varEmlfile) = False AndAlso varEmlfile = "parse error" Then
                    '想定外メールは別フォルダに移動する
                    Dim ErrorFolder As String = Path.Combine(mGlobal.execPath, "error")
                    If Directory.Exists(ErrorFolder) = True Then
                    Else
                        MkDir(ErrorFolder)
                    End If
                    Dim strFrom As String
                    Dim strTo As String
                    strFrom = strEmlfile
                    strTo = Path.Combine(ErrorFolder, Emlfiles(lngJ))

                    Dim fio As New FileInfo(strFrom)
                    ' If a file of that name is already in the error folder, the source is deleted
                    ' instead of moved. The earlier copy is kept, and MoveTo would otherwise throw
                    ' on the existing target.
                    If System.IO.File.Exists(strTo) = True Then
                        fio.Delete()
                    Else
                        If System.IO.File.Exists(strFrom) = True Then
                            fio.MoveTo(strTo)
                        End If
                    End If

                    ' The count covers both the moved and the deleted case.
                    errorcount += 1
                Else
                    ' ReDim without Preserve resets every column to Nothing, so no value from the
                    ' previous mail leaks into this line. Join then writes Nothing as an empty
                    ' column.
                    ReDim strFields(10)
                    lngK = 0
                    blnKanji = False
                    strBody = ""
                    strFields(0) = "" '0:ReadFlag
                    Dim fi As New FileInfo(strEmlfile)
                    strFields(4) = fi.Length '4:Size

                    strFields(9) = "" '9:Attachment 
                    strFields(10) = "text" '10:ContentType 
                    For lngI = 0 To UBound(varEmlfile)

                        ' Element 0 of the split is the header name, and the Select compares it in
                        ' lower case, so "Subject" and "subject" both match.
                        varA = Split(varEmlfile(lngI), ":")
                        strCheck = varA(0)

                        Select Case (strCheck.ToLower)
                                '本文取得
                            Case "body"
                                ' Element 1 is the text after the first "Body: ". Without that
                                ' marker, strBody stays empty.
                                varBodyA = Split(varEmlfile(lngI), "Body: ")
                                If UBound(varBodyA) > 0 Then
                                    strBody = varBodyA(1)
                                End If
                                '件名取得

                            Case "subject"
                                ' The first replace is case-insensitive and the next removes only
                                ' one space, so "Subject: Hello" becomes "Hello". Tabs and line
                                ' breaks become three spaces so the subject cannot split the
                                ' tab-separated line.
                                strFields(1) = Replace(varEmlfile(lngI), "Subject:", "", 1, 8, CompareMethod.Text)
                                strFields(1) = Replace(strFields(1), " ", "", 1, 1)
                                strFields(1) = Replace(strFields(1), vbTab, "   ")
                                strFields(1) = Replace(strFields(1), vbCr, "   ")
                                strFields(1) = Replace(strFields(1), vbLf, "   ")
                                strFields(1) = Replace(strFields(1), vbCrLf, "   ")

                                '送信者取得
                            Case "from"
                                'fromが入っていない場合は、空文字入れる。
                                If varEmlfile(lngI) = "from:" Then
                                    strFields(2) = ""
                                Else
                                    strFields(2) = Replace(varEmlfile(lngI), "From: ", "", 1, 6)
                                    strFields(2) = Replace(strFields(2), vbTab, "   ")
                                End If

                                '日付取得
                            Case "date"
                                ' Both spellings of the prefix are removed, so "Date: Mon" and
                                ' "date:Mon" both give "Mon".
                                strFields(3) = Replace(varEmlfile(lngI), "Date: ", "", 1, 6)
                                strFields(3) = Replace(strFields(3), "date:", "", 1, 5)
                                strFields(3) = Replace(strFields(3), vbTab, "   ")

                                'Message-ID取得
                            Case "message-id"
                                strFields(5) = Replace(varEmlfile(lngI), "Message-Id: ", "", 1, 12)

                                'フォルダ番号取得 2004/7/30
                            Case "x-jpg-folderno"
                                ' Only the final character is kept as the folder number, so
                                ' "X-JPG-FOLDERNO: 3" gives "3". An empty header ends in the colon
                                ' and gives 0.
                                If Strings.Right(varEmlfile(lngI), 1) <> ":" Then
                                    strFields(6) = Strings.Right(varEmlfile(lngI), 1)
                                Else
                                    strFields(6) = 0
                                End If

                                '宛先取得
                            Case "to"
                                strTemp = varEmlfile(lngI)
                                If strTemp.ToLower = "to:" Then
                                    strFields(7) = ""
                                Else
                                    strFields(7) = Replace(varEmlfile(lngI), "To: ", "", 1, 4)
                                End If
                                strFields(7) = Replace(strFields(7), vbTab, "   ")

                                'BCC取得
                            Case "bcc"
                                ' Bcc fills column 7 only while no To value is stored. A To line
                                ' that comes later in the array still overwrites it.
                                If strFields(7) = "" Then
                                    strTemp = varEmlfile(lngI)
                                    If strTemp.ToLower = "bcc:" Then
                                        strFields(7) = ""

                                    Else
                                        strFields(7) = Replace(varEmlfile(lngI), "Bcc: ", "", 1, 5)
                                    End If
                                    strFields(7) = Replace(strFields(7), vbTab, "   ")
                                End If

                                '自作状況取得
                            Case "x-vmgviewer-status"
                                ' An empty status header gives 0. Otherwise the value after the
                                ' prefix is kept, with tabs widened.
                                If varEmlfile(lngI) = "X-vmgViewer-Status:" Then
                                    strFields(8) = 0
                                Else
                                    strFields(8) = Replace(varEmlfile(lngI), "X-vmgViewer-Status: ", "", 1, 20)
                                    strFields(8) = Replace(strFields(8), vbTab, "   ")
                                End If

                                'コンテントタイプ取得
                            Case "content-type"
                                strTemp = varEmlfile(lngI)
                                ' Both text/html and multipart/related mark the mail as html. The
                                ' ISO-2022-JP flag is read only by a content-transfer-encoding
                                ' line that comes after this one.
                                If InStr(strTemp.ToLower, "text/html") > 0 Then
                                    strFields(10) = "html"
                                End If
                                If InStr(strTemp.ToLower, "multipart/related") > 0 Then
                                    strFields(10) = "html"
                                End If
                                If InStr(strTemp.ToUpper, "ISO-2022-JP") > 0 Then
                                    blnKanji = True
                                End If

                                'コンテントトランスファーエンコーディング取得
                            Case "content-transfer-encoding"
                                If blnKanji = True Then
                                    strTemp = varEmlfile(lngI)
                                    If InStr(strTemp.ToUpper, "BASE64") > 0 Then
                                        strFields(10) = "html"
                                    End If
                                End If

                                '添付ファイル処理
                            Case "file"
                                ' lngK counts attachments, and a comma precedes every name but the
                                ' first. "File: C:\a\x.jpg" then "File: C:\a\y.pdf" gives
                                ' "x.jpg,y.pdf".
                                If lngK <> 0 Then
                                    strFields(9) &= ","
                                End If

                                strFields(9) &= Path.GetFileName(Replace(varEmlfile(lngI), "File: ", "", 1, 6))
                                lngK += 1
                        End Select
                    Next lngI

                    '件名が存在しない場合、本文をかわりに入れる
                    If Len(strFields(1)) = 0 Then
                        ' With option "0", a missing subject becomes "(No Subject)". Otherwise the
                        ' body is used, with line breaks removed and tabs widened, cut by Mid to
                        ' its first optSubjectByte characters.
                        If mGlobal.optSubject = "0" Then
                            '本文を件名に置換しない
                            strFields(1) = "(No Subject)"
                        Else
                            If Len(strBody) = 0 Then
                                strFields(1) = "(No Subject)"
                            Else
                                strSubjectA = strBody
                                strSubjectA = Replace(strSubjectA, vbCrLf, "")
                                strSubjectA = Replace(strSubjectA, vbCr, "")
                                strSubjectA = Replace(strSubjectA, vbLf, "")
                                strSubjectA = Replace(strSubjectA, vbTab, "   ")
                                If strSubjectA = "" Then
                                    strFields(1) = "(No Subject)"
                                Else
                                    strFields(1) = Mid(strSubjectA, 1, optSubjectByte)
                                End If
                            End If
                        End If
                    End If

                    '添付ファイルが存在する場合 Attachment を "attach" とする。
                    If lngK > 0 Then
                        ' An attachment overrides the text or html kind chosen from the headers.
                        strFields(10) = "attach"
                    End If

                    'データファイルに１行書き加える
                    sw.WriteLine(Join(strFields, vbTab))
                End If
            Next lngJ
        Finally
            'データファイル閉じる
            sw.Close()
        End Try
        '一時フォルダを削除
        Directory.Delete(strTempDir, True)

        ' The count is reported only when at least one mail was moved or deleted.
        If errorcount > 0 Then
            MessageBox.Show(errorcount & " 件の想定外メールが存在しました。　　" + vbCrLf + "インストールフォルダ配下の『error』フォルダに移動しました。　　", "インフォメーション", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If

    End Sub

    'フォルダ一覧を作る
    Private Sub TreeViewBuild(ByVal path As String, ByVal node As TreeNode)
        Dim dirInfo As New System.IO.DirectoryInfo(path)

        For Each dir As System.IO.DirectoryInfo In dirInfo.GetDirectories()
            ' The attach and temp folders are skipped at every depth of the tree.
            If dir.Name <> "attach" AndAlso dir.Name <> "temp" Then
                Dim nodeSub As TreeNode '作業変数
                nodeSub = node.Nodes.Add(dir.Name)
                ' FullPath joins the node names from the root with the tree view's path separator,
                ' and RealPathGet turns that into the value kept in Tag.
                nodeSub.Tag = RealPathGet(nodeSub.FullPath)
                ' Children are added before this node's icon is chosen. The recursion is
                ' depth-first.
                TreeViewBuild(dir.FullName, nodeSub)

                ' The numbers index the tree view's image list. Folders with other names keep the
                ' default images.
                Select Case dir.Name
                    Case "!!!受信箱"
                        nodeSub.ImageIndex = 4
                        nodeSub.SelectedImageIndex = 5
                    Case "!!!送信箱"
                        nodeSub.ImageIndex = 6
                        nodeSub.SelectedImageIndex = 7
                    Case "!!ごみ箱"
                        nodeSub.ImageIndex = 3
                        nodeSub.SelectedImageIndex = 3
                End Select
            End If
        Next
    End Sub

End Class
