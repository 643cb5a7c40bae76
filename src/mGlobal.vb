Option Explicit On
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text
Imports mshtml

Module mGlobal

    ''' <summary>
    ''' Field order and the fixed lengths of 260 and 80 characters set the marshalled layout, so
    ''' GetIcon can pass Marshal.SizeOf(info) as the buffer size; reordering fields or changing a
    ''' SizeConst changes that size.
    ''' </summary>
    Public Structure SHFILEINFO
        Public hIcon As IntPtr                      ' : ファイルに関連付けられたアイコンのハンドル 
        Public iIcon As Integer                      ' : アイコンリスト内のインデックス 
        Public dwAttributes As Integer            ' : ファイル属性 
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=260)> Public szDisplayName As String
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=80)> Public szTypeName As String
    End Structure

    ''' <summary>
    ''' GetIcon combines these flags with Or; SHGFI_ICON Or SHGFI_SMALLICON asks for a small icon
    ''' handle in hIcon.
    ''' </summary>
    Public Const SHGFI_ICON = &H100                 ' : アイコンの取得 
    Public Const SHGFI_SMALLICON = &H1              ' : 小さいアイコン 
    Public Const SHGFI_LARGEICON = &H0              ' : 大きいアイコン 

    Public execPath As String

    Public MailPath As String
    Public saveMailPath As String

    Public bobj As Object
    ''' <summary>
    ''' Raised by one in GetIcon after each icon is added, whichever form's ImageList2 receives it,
    ''' so it counts icons added to both lists together.
    ''' </summary>
    Public nIndex As Object = 0

    Public Sub GetIcon(ByVal FilePath As Object, ByVal frmName As Object)

        ' --------------------------------------------------------------------
        ' 概要：指定した拡張子に関連付けされたアイコンを取得
        ' 詳細：帰ってきたアイコンを ImageList にセットする
        ' 返値：なし
        ' 
        Dim info As New SHFILEINFO

        ' The strings are filled to the same lengths as their SizeConst values before the
        ' structure is passed to SHGetFileInfo.
        info.szDisplayName = New String(Chr(0), 260)
        info.szTypeName = New String(Chr(0), 80)

        Dim icon As System.Drawing.Icon

        SHGetFileInfo(FilePath, 0, info, Marshal.SizeOf(info), SHGFI_ICON Or SHGFI_SMALLICON)

        ' Whatever handle SHGetFileInfo put in hIcon is wrapped here; FromHandle does not copy the
        ' icon data.
        icon = System.Drawing.Icon.FromHandle(info.hIcon)

        ' Any value other than "main" sends the icon to frm3's list.
        If frmName = "main" Then
            frm1.ImageList2.Images.Add(icon)
        Else
            frm3.ImageList2.Images.Add(icon)
        End If

        nIndex += 1

    End Sub

    ''' <summary>
    ''' Each character is reduced to at most two digits of its Asc code, and these are summed with a
    ''' weight that starts at length + 54321 and drops by 123 per character. The first eight digits
    ''' of the sum are zero-padded and split as "NNNN-NNNN". For "AB": the codes are 65 and 66, so
    ''' 65 × 54323 + 66 × 54200 = 7108195, which gives "07108195" and the result "0710-8195".
    ''' </summary>
    Public Function toratora(ByVal tora) As String
        Dim i As Integer
        Dim mojisu, henkanbango3 As Integer
        Dim henkango As Object
        mojisu = Len(tora)
        ' The array is indexed from 1 to mojisu, so slot 0 is never used.
        Dim acode(mojisu) As Object
        Dim kakeya As Integer
        Dim oyamoji1, kodamoji1, kodamoji2 As String
        For i = 1 To mojisu
            acode(i) = Mid(tora, i, 1)
        Next i
        For i = 1 To mojisu
            ' Math.Abs removes the sign that Asc can return for some characters. Mid then keeps
            ' only the first two digits, so "z" (122) contributes "12".
            acode(i) = Mid(Math.Abs(Int(Asc(acode(i)))), 1, 2)
        Next i
        kakeya = mojisu + 54321
        For i = 1 To mojisu
            ' henkango starts as Nothing, and late binding treats it as zero on the first pass;
            ' each acode string is converted to a number by the multiplication.
            henkango = henkango + acode(i) * kakeya
            kakeya = kakeya - 123
        Next i
        henkango = Math.Abs(henkango)

        ' Only the leading eight digits survive, so sums of nine or more digits are truncated
        ' rather than reduced modulo.
        henkanbango3 = Mid(henkango, 1, 8)

        oyamoji1 = Format(henkanbango3, "00000000")
        kodamoji1 = Mid(oyamoji1, 1, 4)
        kodamoji2 = Mid(oyamoji1, 5, 4)

        Dim henr As String = kodamoji1 & "-" & kodamoji2

        Return henr
    End Function

    Public optReturn As Boolean
    Public optReturn2 As Boolean
    Public NowFolderNo As String
    Public NowMailNo As Integer
    Public NowMailId As String

    Public svTabPageNo As Integer

    Public AttachFolderPath As String

    Public HtmlPath As String
    Public HtmlFile As String
    ''' <summary>
    ''' Everything up to and including the first backslash is dropped, and the first folder name
    ''' decides the prefix on disk. For example, "root\受信箱\sub" becomes "!!!受信箱\sub" under MailPath,
    ''' and "root\ごみ箱" becomes "!!ごみ箱".
    ''' </summary>
    Public Function RealPathGet(ByVal TreePath As String) As String

        Dim wfolder, wfile As String

        ' When there is no backslash, InStr returns 0 and the whole path is kept.
        wfile = Mid(TreePath, InStr(TreePath, "\") + 1, Len(TreePath))
        wfolder = Left(wfile, 3)

        If wfolder = "受信箱" OrElse wfolder = "送信箱" Then
            wfile = "!!!" + wfile
        ElseIf wfolder = "ごみ箱" Then
            wfile = "!!" + wfile
        End If

        Return System.IO.Path.Combine(mGlobal.MailPath, wfile)

    End Function

    ''' <summary>
    ''' Only the top level of folder is searched. Matches are appended to files, and whatever the
    ''' list already holds is kept.
    ''' </summary>
    Public Sub GetFolderFiles(ByVal folder As String, ByVal searchPattern As String, ByRef files As System.Collections.ArrayList)

        Dim arr As String() = System.IO.Directory.GetFiles(folder, searchPattern)
        files.AddRange(arr)

    End Sub

    ''' <summary>
    ''' The search is depth-first, so a folder's own files are appended before any file from its
    ''' subfolders.
    ''' </summary>
    Public Sub GetAllFiles(ByVal folder As String, ByVal searchPattern As String, ByRef files As System.Collections.ArrayList)
        ' folder以下のディレクトリを再帰的に検索して、

        'folder内のファイルをすべて取得する
        Dim arr As String() = System.IO.Directory.GetFiles(folder, searchPattern)
        files.AddRange(arr)

        'folder内のディレクトリ一覧を取得し
        'すべてのディレクトリでこのメソッドを実行する
        Dim fs As String() = System.IO.Directory.GetDirectories(folder)
        Dim f As String
        For Each f In fs
            GetAllFiles(f, searchPattern, files)
        Next f
    End Sub
    Public AddArray As New ArrayList
    Public NameArray As New ArrayList

    ''' <summary>
    ''' Every node at any depth whose FullPath equals nodeFullpath is written to mySelectedNode, so
    ''' a later match overwrites an earlier one. When there is no match, mySelectedNode keeps its
    ''' previous value.
    ''' </summary>
    Public Sub nodeSearch(ByVal rootNode As TreeNode, ByVal nodeFullpath As String)


        Dim childNode As TreeNode = rootNode


        For Each childNode In rootNode.Nodes
            If childNode.FullPath = nodeFullpath Then
                mySelectedNode = childNode
            End If

            If childNode.GetNodeCount(False) > 0 Then

                ' Reassigning rootNode does not change the running loop, because For Each
                ' evaluated rootNode.Nodes once before starting.
                rootNode = childNode
                nodeSearch(rootNode, nodeFullpath)

            End If
        Next childNode

    End Sub

    ''' <summary>
    ''' Every descendant directory is counted, not only the direct children. For example, if d holds
    ''' a and b and a holds c, the result is 3.
    ''' </summary>
    Public Function GetSubDirCount(ByVal d As System.IO.DirectoryInfo) As Long
        'dの下にあるサブディレクトリの数を返す
        Dim c As Long = 0
        Dim di As System.IO.DirectoryInfo
        For Each di In d.GetDirectories
            c = c + GetSubDirCount(di) + 1
        Next
        Return c
    End Function

    ''' <summary>
    ''' The first space in the string is removed before parsing, so each pattern matches a header
    ''' that has one extra space. A value beginning with a space fits "d MMM …", and "Mon,  1 Jan …"
    ''' becomes "Mon, 1 Jan …", which fits "ddd, d MMM …". The parsed DateTime is turned into a
    ''' String through the implicit conversion of the return value. When no pattern fits, ParseExact
    ''' throws.
    ''' </summary>
    Public Function PicUpDate(ByVal strDate As String) As String
        Dim formatList() As String = New String(3) {"d MMM yyyy HH':'mm':'ss zzz", _
                                                      "ddd, d MMM yyyy HH':'mm':'ss zzz", _
                                                      "ddd,  d MMM yyyy HH':'mm':'ss zzz", _
                                                      "r"}
        strDate = Replace(strDate, " (JST)", "")
        strDate = Replace(strDate, " ", "", compare:=CompareMethod.Binary, count:=1)

        Return DateTime.ParseExact(strDate, formatList, System.Globalization.DateTimeFormatInfo.InvariantInfo, System.Globalization.DateTimeStyles.None)
    End Function
    Public Function PicUpAddress(ByVal strAddress As String) As String

        Dim mc As System.Text.RegularExpressions.Match
        Dim mainAddress As String

        If strAddress <> "" Then
            ' The 090, 080 and 070 digit runs are tried in that order, and only when none is
            ' present does the e-mail pattern decide. For example, "x 08012345678" yields
            ' "08012345678".
            If System.Text.RegularExpressions.Regex.IsMatch(strAddress, "090\d{8}", System.Text.RegularExpressions.RegexOptions.Compiled) = True Then
                mc = System.Text.RegularExpressions.Regex.Match(strAddress, "090\d{8}", System.Text.RegularExpressions.RegexOptions.Compiled)
            ElseIf System.Text.RegularExpressions.Regex.IsMatch(strAddress, "080\d{8}", System.Text.RegularExpressions.RegexOptions.Compiled) = True Then
                mc = System.Text.RegularExpressions.Regex.Match(strAddress, "080\d{8}", System.Text.RegularExpressions.RegexOptions.Compiled)
            ElseIf System.Text.RegularExpressions.Regex.IsMatch(strAddress, "070\d{8}", System.Text.RegularExpressions.RegexOptions.Compiled) = True Then
                mc = System.Text.RegularExpressions.Regex.Match(strAddress, "070\d{8}", System.Text.RegularExpressions.RegexOptions.Compiled)
            Else
                mc = System.Text.RegularExpressions.Regex.Match(strAddress, "([0-9A-Za-z._-]+@([\w.-]+\.)+\w+[0-9A-Za-z._-]+)", System.Text.RegularExpressions.RegexOptions.Compiled)
            End If
            ' An unmatched pattern gives an empty Value. An empty strAddress skips this step and
            ' returns Nothing.
            mainAddress = mc.Value
        End If
        Return mainAddress

    End Function

    ''' <summary>
    ''' The same resized key bytes serve as both the DES key and the IV, so DecryptString must be
    ''' given the same key string to reverse the result. The output is Base64 text.
    ''' </summary>
    Public Function EncryptString(ByVal str As String, ByVal key As String) As String
        '文字列をDESで暗号化する
        Dim des As New System.Security.Cryptography.DESCryptoServiceProvider()

        '文字列をバイト型配列に変換
        Dim strBytes As Byte() = System.Text.Encoding.UTF8.GetBytes(str)
        '暗号化するためのキーとIVを設定
        Dim keyBytes As Byte() = System.Text.Encoding.UTF8.GetBytes(key)
        ' DES keys and IVs are 8 bytes long, so the UTF-8 bytes of key are fitted to that length
        ' by ResizeBytesArray.
        des.Key = ResizeBytesArray(keyBytes, des.Key.Length)
        des.IV = ResizeBytesArray(keyBytes, des.IV.Length)

        '暗号化
        Dim encStream As New System.IO.MemoryStream()
        Dim desdencrypt As System.Security.Cryptography.ICryptoTransform = des.CreateEncryptor()
        Dim encStream2 As New System.Security.Cryptography.CryptoStream( _
            encStream, desdencrypt, _
            System.Security.Cryptography.CryptoStreamMode.Write)
        encStream2.Write(strBytes, 0, strBytes.Length)
        ' FlushFinalBlock writes the padded last block into encStream, so ToArray must come after
        ' it or the final block would be missing.
        encStream2.FlushFinalBlock()

        '暗号化されたデータを取得
        Dim encryptedData As Byte() = encStream.ToArray()
        encStream2.Close()
        encStream.Close()

        '文字列に変換して返す
        Return System.Convert.ToBase64String(encryptedData)
    End Function

    ''' <summary>
    ''' Mirrors EncryptString: the Base64 text is decoded, decrypted through a read-mode
    ''' CryptoStream, and read back as UTF-8. Bad Base64 or a wrong key makes FromBase64String or
    ''' the read throw.
    ''' </summary>
    Public Function DecryptString(ByVal str As String, ByVal key As String) As String

        'DESオブジェクトの作成
        Dim des As New System.Security.Cryptography.DESCryptoServiceProvider()
        '復号化するためのキーとIVを設定
        Dim keyBytes As Byte() = System.Text.Encoding.UTF8.GetBytes(key)
        des.Key = ResizeBytesArray(keyBytes, des.Key.Length)
        des.IV = ResizeBytesArray(keyBytes, des.IV.Length)

        '文字列をバイト型配列にして復号化
        Dim strBytes As Byte() = System.Convert.FromBase64String(str)
        Dim encStream As New System.IO.MemoryStream(strBytes)
        Dim desdencrypt As System.Security.Cryptography.ICryptoTransform = des.CreateDecryptor()
        Dim cryptStream As New System.Security.Cryptography.CryptoStream( _
            encStream, desdencrypt, _
            System.Security.Cryptography.CryptoStreamMode.Read)
        Dim sr As New System.IO.StreamReader(cryptStream, System.Text.Encoding.UTF8)
        Dim decryptedData As String = sr.ReadToEnd()

        sr.Close()
        cryptStream.Close()
        encStream.Close()

        Return decryptedData

    End Function

    ''' <summary>
    ''' A shorter input is copied into the start of a zeroed array of newSize bytes. A longer input
    ''' has only the bytes from index newSize onward XORed into the array, with the index wrapping
    ''' to 0. With newSize 8 and a 10-byte input, bytes 8 and 9 land in positions 0 and 1.
    ''' </summary>
    Private Function ResizeBytesArray(ByVal bytes As Byte(), ByVal newSize As Integer) As Byte()

        Dim newBytes(newSize - 1) As Byte

        If bytes.Length < newSize Then
            'newSizeの方が大きければ0を後ろに付けていく
            For i As Integer = 0 To bytes.Length - 1
                newBytes(i) = bytes(i)
            Next
        Else
            '新しい配列と古い配列の重複する部分でXORをとって混ぜる
            Dim newBytesIdx As Integer = 0
            For i As Integer = newSize To bytes.Length - 1
                newBytes(newBytesIdx) = newBytes(newBytesIdx) Xor _
                    bytes(i)
                newBytesIdx = newBytesIdx + 1
                If newBytesIdx >= newBytes.Length Then
                    newBytesIdx = 0
                End If
            Next
        End If

        Return newBytes
    End Function

    ''' <summary>
    ''' The search is depth-first, and children are checked before their parent. The comparison
    ''' ignores case, the first match is returned, and Nothing is returned when no node matches.
    ''' </summary>
    Public Function NodeSelect(ByVal FullPath As String, ByVal Nodes As TreeNodeCollection) As TreeNode
        Dim N1 As TreeNode
        Dim N2 As TreeNode

        For Each N1 In Nodes

            If N1.GetNodeCount(False) > 0 Then
                N2 = NodeSelect(FullPath, N1.Nodes)
                ' The recursive call returns Nothing when the branch has no match, so this check
                ' decides whether to stop or go on to the next sibling.
                If TypeOf N2 Is TreeNode Then
                    Return N2
                End If
            End If

            If String.Compare(N1.FullPath, FullPath, True) = 0 Then
                Return N1
            End If

        Next

        Return Nothing

    End Function

    Public optRegist As String

    Public selIndex As Integer
    Public mySelectedNode As TreeNode
    Public mySelectedNode2 As TreeNode
    Public motoFolderType As String
    Public sakiFolderType As String

    Public optSecurity As String
    Public optSecPass As String
    Public retSecPass As String
    Public emrSW As Boolean
    Public retAddAdd As String

    Public FilterNode As String

    Public optModel As String
    Public optEmoji As String
    Public optAutoEmoji As String
    Public optSubject As String
    Public optSubjectByte As String
    Public optVmgType As String
    Public optExitTrush As String
    Public optAutoFilter As String

    Public optColorFr As String
    Public optColorFg As String
    Public optColorFb As String

    Public optColorBr As String
    Public optColorBg As String
    Public optColorBb As String

    Public optSortMemo As String

    Public optToolbarType As String
    Public optPrintHead As String
    Public optPrintH1 As String
    Public optPrintH2 As String
    Public optPrintH3 As String
    Public optPrintH4 As String
    Public optPrintH5 As String

    ''' <summary>
    ''' Indexes 0 to 15 give sixteen colour entries.
    ''' </summary>
    Public customColorTbl(15) As Integer
    Public toolbarName(22) As String
    Public toolbarName2(9) As String

    Public searchArray As New ArrayList
    Public strSearch As New ArrayList

    ''' <summary>
    ''' The empty strings take fixed index positions, so every label stays at its own index. An
    ''' index that is added or removed shifts every later label.
    ''' </summary>
    Public Sub toolbarNameSet()
        toolbarName(0) = ""
        toolbarName(1) = "開く"
        toolbarName(2) = "保存"
        toolbarName(3) = "全保存"
        toolbarName(4) = ""
        toolbarName(5) = "印刷"
        toolbarName(6) = "ﾌﾟﾚﾋﾞｭｰ"
        toolbarName(7) = ""
        toolbarName(8) = "前へ"
        toolbarName(9) = "次へ"
        toolbarName(10) = ""
        toolbarName(11) = "全選択"
        toolbarName(12) = "検索"
        toolbarName(13) = "削除"
        toolbarName(14) = ""
        toolbarName(15) = "ﾌﾟﾛﾊﾟﾃｨ"
        toolbarName(16) = "ﾌｫﾝﾄ"
        toolbarName(17) = "ｱﾄﾞﾚｽ"
        toolbarName(18) = "添付"
        toolbarName(19) = ""
        toolbarName(20) = "振分け"
        toolbarName(21) = "最大化"
    End Sub
    Public Sub toolbarName2Set()
        toolbarName2(0) = ""
        toolbarName2(1) = "ｲﾝﾎﾟｰﾄ"
        toolbarName2(2) = "保存"
        toolbarName2(3) = ""
        toolbarName2(4) = "追加"
        toolbarName2(5) = "修正"
        toolbarName2(6) = "削除"
        toolbarName2(7) = ""
        toolbarName2(8) = "検索"
    End Sub

    ''' <summary>
    ''' A header built from the selected ListView row, using the optPrintH1 to H5 flags, is
    ''' prepended to the body shown in AxWebBrowser2, and then print or preview runs. Navigating
    ''' back to HtmlFile afterwards reloads the page without the inserted header.
    ''' </summary>
    Public Sub printSub(ByVal printType As String)
        frm1.StatusBar1.Panels(0).Text = ""
        ' With no printers installed, the method returns before the document is touched.
        If Printing.PrinterSettings.InstalledPrinters.Count = 0 Then
            MessageBox.Show("プリンターがインストールされていません", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        Dim oHtmlDocument As mshtml.DispHTMLDocument = frm1.AxWebBrowser2.Document
        Dim oHtmlBody As mshtml.DispHTMLBody = oHtmlDocument.body

        Dim soyouji As String
        soyouji = ""
        ' Each flag must be exactly "1". With no row selected, only the bare labels are written.
        If optPrintHead = "1" Then
            If optPrintH1 = "1" Then
                If frm1.ListView1.SelectedItems.Count = 0 Then
                    soyouji = "送信日時：<br>"
                Else
                    soyouji = "送信日時：" & frm1.ListView1.SelectedItems(0).SubItems(4).Text & "<br>"
                End If
            End If
            If optPrintH2 = "1" Then
                If frm1.ListView1.SelectedItems.Count = 0 Then
                    soyouji = soyouji & "差出人：<br>"
                Else
                    ' Addresses in the sender text are wrapped in mailto links, using the same
                    ' pattern PicUpAddress uses.
                    soyouji = soyouji & "差出人：" & System.Text.RegularExpressions.Regex.Replace(frm1.ListView1.SelectedItems(0).SubItems(2).Text, "([0-9A-Za-z._-]+@([\w.-]+\.)+\w+[0-9A-Za-z._-]+)", "<a href=mailto:'$1'>$1</a>", System.Text.RegularExpressions.RegexOptions.Compiled) & "<br>"
                End If
            End If
            If optPrintH3 = "1" Then
                If frm1.ListView1.SelectedItems.Count = 0 Then
                    soyouji = soyouji & "宛先：<br>"
                Else
                    soyouji = soyouji & "宛先：" & System.Text.RegularExpressions.Regex.Replace(frm1.ListView1.SelectedItems(0).SubItems(3).Text, "([0-9A-Za-z._-]+@([\w.-]+\.)+\w+[0-9A-Za-z._-]+)", "<a href=mailto:'$1'>$1</a>", System.Text.RegularExpressions.RegexOptions.Compiled) & "<br>"
                End If
            End If

            If optPrintH4 = "1" Then
                If frm1.ListView1.SelectedItems.Count = 0 Then
                    soyouji = soyouji & "件名：<br>"
                Else
                    soyouji = soyouji & "件名：" & frm1.ListView1.SelectedItems(0).SubItems(1).Text & "<br>"
                End If

            End If
            If optPrintH5 = "1" Then
                If frm1.ListView1.SelectedItems.Count = 0 Then
                    soyouji = soyouji & "添付ファイル：<br>"
                Else
                    ' For a selected row, the attachment line is left out when subitem 9 is empty.
                    If frm1.ListView1.SelectedItems(0).SubItems(9).Text <> "" Then
                        soyouji = soyouji & "添付ファイル：" & frm1.ListView1.SelectedItems(0).SubItems(9).Text & "<br>"
                    End If
                End If
            End If
            ' The rule is added whenever any item flag is on, even if the attachment line itself
            ' was left out.
            If optPrintH1 = "1" Or optPrintH2 = "1" Or optPrintH3 = "1" Or optPrintH4 = "1" Or optPrintH5 = "1" Then
                soyouji = soyouji & "<hr>"
            End If
        End If

        oHtmlBody.innerHTML = soyouji & oHtmlBody.innerHTML
        If printType = "print" Then
            frm1.AxWebBrowser2.ExecWB(SHDocVw.OLECMDID.OLECMDID_PRINT, SHDocVw.OLECMDEXECOPT.OLECMDEXECOPT_DODEFAULT)
        Else
            frm1.AxWebBrowser2.ExecWB(SHDocVw.OLECMDID.OLECMDID_PRINTPREVIEW, SHDocVw.OLECMDEXECOPT.OLECMDEXECOPT_DODEFAULT)
        End If
        ' This runs right after ExecWB to restore the page as it was before the header was added.
        frm1.AxWebBrowser2.Navigate(HtmlFile)
    End Sub

End Module
