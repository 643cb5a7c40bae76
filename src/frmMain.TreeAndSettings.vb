' Gathers data from the folder tree and loads settings from text files. Recursive walkers go
' through the folder tree collecting path keys, full paths, folder tags and mailbox types, or
' rebuild each node's tag and index. Each walker passes the same ArrayList down, so entries pile
' up parent-first in tree order. Other routines reload the address book, rewrite filter.def by
' plain text replacement, turn a color index into a pair of work colors, and read the body font
' from html.css. All three files are read as code page 932 text.
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    'テンポラリの色を控えるための変数

    ' テンポラリのメール検索基準をコントロールとは関係なく持っておくための配列

    Private Sub DefTblGene(ByVal rootNode As TreeNode, ByVal defTbl As ArrayList)
        Dim node As TreeNode = rootNode
        Dim target As String

        Dim top3 As String

        For Each node In rootNode.Nodes
            target = node.FullPath
            '冗長なvmgView\を除去
            target = Mid(target, InStr(target, "\") + 1, Len(target))
            top3 = Microsoft.VisualBasic.Strings.Left(target, 3)
            ' Inbox and outbox paths get "!!!" and trash gets "!!", so "受信箱\仕事" is stored as
            ' "!!!受信箱\仕事\". Every entry ends with one backslash.
            If top3 = "受信箱" Or top3 = "送信箱" Then
                target = "!!!" & target
            ElseIf top3 = "ごみ箱" Then
                target = "!!" & target
            End If
            If target.EndsWith("\") Then
                defTbl.Add(target)
            Else
                defTbl.Add(target & "\")
            End If

            If node.GetNodeCount(False) > 0 Then
                ' For Each already holds rootNode.Nodes, so reassigning the parameter here leaves
                ' the current loop alone and only picks the subtree for the recursive call.
                rootNode = node
                DefTblGene(rootNode, defTbl)
            End If
        Next
    End Sub

    Private Sub FullPathSet(ByVal rootNode As TreeNode, ByVal pathTbl As ArrayList)
        Dim node As TreeNode = rootNode

        For Each node In rootNode.Nodes
            pathTbl.Add(node.FullPath)
            If node.GetNodeCount(False) > 0 Then
                rootNode = node
                FullPathSet(rootNode, pathTbl)
            End If
        Next
    End Sub

    '拡張子が変わる場合は整理でフォルダタグを振り直すことになるのでそれに対応
    Private Sub TagRebuild(ByVal rootNode As TreeNode)
        Dim node As TreeNode = rootNode

        For Each node In rootNode.Nodes
            ' Each tag is worked out again from its full path, children after their parent.
            node.Tag = RealPathGet(node.FullPath)
            If node.GetNodeCount(False) > 0 Then
                rootNode = node
                TagRebuild(rootNode)
            End If
        Next

    End Sub

    '全索引再構築用にノードのタグとタイプを配列に収容する
    Private Sub tagSet(ByVal rootNode As TreeNode, ByRef tagTbl As ArrayList, ByRef typeTbl As ArrayList)
        Dim node As TreeNode = rootNode
        Dim top13 As String

        For Each node In rootNode.Nodes
            tagTbl.Add(node.Tag)
            ' Thirteen characters cover "vmgViewer\" plus the three-character box name. Received
            ' and trash folders are typed "recv" and sent folders "send". Other folders add a tag
            ' but no type.
            top13 = Microsoft.VisualBasic.Strings.Left(node.FullPath, 13)
            If top13 = "vmgViewer\受信箱" Or _
            top13 = "vmgViewer\ごみ箱" Then
                typeTbl.Add("recv")
            ElseIf top13 = "vmgViewer\送信箱" Then
                typeTbl.Add("send")
            End If
            If node.GetNodeCount(False) > 0 Then
                rootNode = node
                tagSet(rootNode, tagTbl, typeTbl)
            End If
        Next
    End Sub

    'ルートノードが開いている場合は子ノードも再構築の対象のため
    '再帰処理で対応する
    Private Function ExpandCheck(ByVal root As TreeNode) As Boolean
        Dim rc As Boolean = False

        ' The result is just the node's expanded state.
        If root.IsExpanded Then
            rc = True
        End If

        Return rc
    End Function

    'アドレス帳情報をmGlobalのパブリック配列に取り込む
    Private Sub AddressGet()
        'アドレス帳をmGlobalの配列に取り込む
        Dim path As String = System.IO.Path.Combine(MailPath, "address.txt")
        Dim WkTbl

        ' Both lists are cleared first, so calling this again replaces the entries instead of
        ' appending to them.
        AddArray.Clear()
        NameArray.Clear()
        Dim sr As System.IO.StreamReader = New System.IO.StreamReader(path, System.Text.Encoding.GetEncoding(932))

        While sr.Peek() > -1
            ' Each line is "address,name". A line without a comma (an empty line too) gives an
            ' empty name, which the lookups treat as no entry.
            WkTbl = Split(sr.ReadLine(), ",")
            ' AddArray and NameArray are filled in step, so index i in both refers to the same
            ' line of the file.
            AddArray.Add(WkTbl(0))
            NameArray.Add(If(UBound(WkTbl) > 0, WkTbl(1), ""))
        End While
        sr.Close()
        addList.Clear()
        nameList.Clear()

    End Sub

    Private Sub FilterDefConv(ByVal moto As ArrayList, ByVal saki As ArrayList)
        Dim path As String = System.IO.Path.Combine(MailPath, "filter.def")

        Dim cnt As Integer
        Dim fg As String
        Dim sr As System.IO.StreamReader = New System.IO.StreamReader(path, System.Text.Encoding.GetEncoding(932))
        fg = sr.ReadToEnd()
        sr.Close()

        ' Replacements run in list order over the whole text, so a later pair also sees text
        ' written by an earlier one. saki needs at least as many entries as moto.
        For cnt = 0 To moto.Count - 1
            fg = Replace(fg, moto(cnt), saki(cnt))
        Next
        ' Passing False overwrites filter.def with the converted text.
        Dim sw As New System.IO.StreamWriter(path, False, System.Text.Encoding.GetEncoding(932))
        sw.Write(fg)
        sw.Close()

    End Sub

    '全体索引更新のための再帰処理
    Private Sub indexAllRebuild(ByVal rootNode As TreeNode)
        ' Both forms are repainted on each recursion level, so progress shows during a long
        ' rebuild.
        frm1.Refresh()
        frmRun2.Refresh()
        Dim node As TreeNode = rootNode


        For Each node In rootNode.Nodes
            ' The node's tag is passed to the index rebuild, parents before children.
            IndexRebuild(node.Tag)
            If node.GetNodeCount(False) > 0 Then
                rootNode = node
                indexAllRebuild(rootNode)
            End If
        Next

    End Sub


    '背景色と前景色のシステム内部サポート
    Private Sub colorSetting(ByVal colorIndex As Integer)
        ' Indexes 1 to 6 choose fixed pairs. Any other value, 0 included, builds both colors from
        ' the stored RGB options, and FromArgb throws if a component is outside 0 to 255.
        Select Case colorIndex
            Case 1
                WkForeColor = Color.White
                WkBackColor = Color.Red
            Case 2
                WkForeColor = Color.White
                WkBackColor = Color.Blue
            Case 3
                WkForeColor = SystemColors.WindowText
                WkBackColor = Color.Yellow
            Case 4
                WkForeColor = SystemColors.WindowText
                WkBackColor = Color.LawnGreen
            Case 5
                WkForeColor = SystemColors.WindowText
                WkBackColor = Color.PaleTurquoise
            Case 6
                WkForeColor = SystemColors.WindowText
                WkBackColor = Color.Pink
            Case Else
                WkForeColor = Color.FromArgb(CInt(optColorFr), CInt(optColorFg), CInt(optColorFb))
                WkBackColor = Color.FromArgb(CInt(optColorBr), CInt(optColorBg), CInt(optColorBb))
        End Select

    End Sub

    Private Sub BodyFontSet()
        'html.cssのフォント情報取得
        Dim path As String = System.IO.Path.Combine(HtmlPath, "html.css")
        Dim sr As System.IO.StreamReader = New System.IO.StreamReader(path, System.Text.Encoding.GetEncoding(932))
        Dim WkTbl
        Dim BodyFontName As String
        Dim BodyFontSize As String
        Dim BodyFontStyle As String
        Dim BodyFontWeight As String

        While sr.Peek() > -1
            ' A key matches only when it starts at the beginning of the line and is followed by
            ' exactly ": ", so indented declarations are never picked up.
            WkTbl = Split(sr.ReadLine(), ": ")
            If WkTbl(0) = "font-size" Then
                ' "10pt;" becomes "10".
                BodyFontSize = Replace(WkTbl(1), "pt;", "")
            End If
            If WkTbl(0) = "font-family" Then
                BodyFontName = Replace(WkTbl(1), "'", "")
                BodyFontName = Replace(BodyFontName, ";", "")
            End If
            If WkTbl(0) = "font-weight" Then
                BodyFontWeight = WkTbl(1)
                BodyFontWeight = Replace(BodyFontWeight, ";", "")
            End If
            ' The key is compared with a trailing space, so only a "font-style : value" line
            ' matches.
            If WkTbl(0) = "font-style " Then
                BodyFontStyle = WkTbl(1)
                BodyFontStyle = Replace(BodyFontStyle, ";", "")
            End If

        End While
        sr.Close()

        Me.BodyFontName = BodyFontName
        Me.BodyFontSize = BodyFontSize

        ' Any weight other than "normal", a missing one included, counts as bold, and the same
        ' goes for style and italic. For example, weight "bold" with style "italic" gives Bold +
        ' Italic, which is 3.
        If BodyFontWeight = "normal" Then
            If BodyFontStyle = "normal" Then
                Me.BodyFontStyle = FontStyle.Regular
            Else
                Me.BodyFontStyle = FontStyle.Italic
            End If
        Else
            If BodyFontStyle = "normal" Then
                Me.BodyFontStyle = FontStyle.Bold
            Else
                Me.BodyFontStyle = FontStyle.Bold + FontStyle.Italic
            End If
        End If


    End Sub


End Class
