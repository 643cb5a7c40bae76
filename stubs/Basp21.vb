' Replacement for the BASP21 mail component (COM, ProgId "basp21"), which does not exist on this
' machine. Only the members the program calls: ReadMail, SortMail and Replace, plus BodyText for
' the browser stand-in (the decoded body of a stored mail).
Imports System.IO
Imports System.Linq
Imports System.Text
Imports System.Text.RegularExpressions

<System.Runtime.InteropServices.ProgId("basp21")>
Public Class basp21

    ' バイトを1対1で文字にする（MIME の区切りはこの文字列の上で探す）
    Private Shared ReadOnly Latin1 As Encoding = Encoding.GetEncoding(28591)

    ''' <summary>
    ''' headers の "name:name:...:" 順に "Name: 値"（無ければ "name:"）、nobody が無ければ
    ''' "Body: 本文"、nofile が無ければ dir に書いた添付ごとに "File: フルパス" を返す。
    ''' </summary>
    Public Function ReadMail(ByVal path As String, ByVal headers As String, ByVal dir As String) As Object
        If Not File.Exists(path) Then Return "invalid file name"
        Dim body As String = Nothing
        Dim head As List(Of String()) = Parse(Latin1.GetString(File.ReadAllBytes(path)), body)
        If head Is Nothing OrElse head.Count = 0 Then Return "parse error"
        Dim names As New List(Of String)(headers.Split(":"c))
        Dim result As New List(Of String)
        For Each name As String In names
            If name = "" OrElse name = "nobody" OrElse name = "nofile" Then Continue For
            Dim h As String() = Field(head, name)
            result.Add(If(h Is Nothing, name & ":", h(0) & ": " & h(1)))
        Next
        Dim text As String = Nothing
        Dim files As New List(Of String())
        Walk(head, body, text, files)
        If Not names.Contains("nobody") Then result.Add("Body: " & text)
        If Not names.Contains("nofile") Then
            For Each f As String() In files
                Dim target As String = IO.Path.Combine(dir, IO.Path.GetFileName(f(0)))
                File.WriteAllBytes(target, Latin1.GetBytes(f(1)))
                result.Add("File: " & target)
            Next
        End If
        Return result.ToArray()
    End Function

    ''' <summary>
    ''' folder 直下の *.eml のファイル名を key のヘッダ値の昇順で返す。filter "Header:=文字列" は
    ''' そのヘッダが文字列を含むものだけ。1件も無ければ ""。
    ''' </summary>
    Public Function SortMail(ByVal folder As String, ByVal key As String, Optional ByVal order As Object = Nothing, Optional ByVal filter As String = "") As Object
        If Not Directory.Exists(folder) Then Return ""
        Dim cond As String() = Strings.Split(filter, ":=", 2)
        Dim found As New List(Of String())
        For Each mail As String In Directory.GetFiles(folder, "*.eml")
            Dim head As List(Of String()) = Parse(Latin1.GetString(File.ReadAllBytes(mail)), Nothing)
            If head Is Nothing Then head = New List(Of String())
            If filter <> "" AndAlso Not Value(head, cond(0)).Contains(cond(1)) Then Continue For
            found.Add({Value(head, key.TrimEnd(":"c)), Path.GetFileName(mail)})
        Next
        If found.Count = 0 Then Return ""
        Return found.OrderBy(Function(f) f(0), StringComparer.Ordinal).Select(Function(f) f(1)).ToArray()
    End Function

    ''' <summary>Perl の s/PAT/REP/FLAGS（\/ は /、フラグ g: 全部, i: 大小無視, k: 漢字対応）。</summary>
    Public Function Replace(ByVal cmd As String, ByVal text As String) As String
        Dim m As Match = Regex.Match(cmd, "^s/((?:\\.|[^\\/])*)/((?:\\.|[^\\/])*)/(\w*)$", RegexOptions.Singleline)
        Dim flags As String = m.Groups(3).Value
        ' Only the i and g flags are read; the k flag is accepted but has no effect here, since
        ' .NET regular expressions already match Japanese text character by character.
        Dim re As New Regex(m.Groups(1).Value.Replace("\/", "/"), If(flags.Contains("i"), RegexOptions.IgnoreCase, RegexOptions.None))
        Return re.Replace(text, m.Groups(2).Value.Replace("\/", "/"), If(flags.Contains("g"), -1, 1))
    End Function

    ' 保存されたメールの本文（デコード済み）。html は本文が text/html のとき True
    Friend Shared Function BodyText(ByVal path As String, ByRef html As Boolean) As String
        Dim body As String = Nothing
        Dim text As String = Nothing
        Dim head As List(Of String()) = Parse(Latin1.GetString(File.ReadAllBytes(path)), body)
        If head IsNot Nothing Then Walk(head, body, text, New List(Of String()), html)
        Return If(text, "")
    End Function

    ' ヘッダ（{名前, デコードした値} の並び）と本文（Latin-1 のまま）に分ける。
    ' ヘッダが空行で始まれば空の並び、フィールドで始まらなければ Nothing（解析エラー）。
    Private Shared Function Parse(ByVal raw As String, ByRef body As String) As List(Of String())
        Dim head As New List(Of String())
        Dim m As Match = Regex.Match(raw, "^\r?\n|\r?\n\r?\n")
        body = If(m.Success, raw.Substring(m.Index + m.Length), "")
        If m.Success AndAlso m.Index = 0 Then Return head
        For Each line As String In Regex.Split(If(m.Success, raw.Substring(0, m.Index), raw), "\r?\n")
            Dim f As Match = Regex.Match(line, "^([!-9;-~]+):[ \t]*(.*)$")
            If f.Success Then
                head.Add({f.Groups(1).Value, f.Groups(2).Value})
            ElseIf head.Count > 0 Then
                head(head.Count - 1)(1) &= " " & line.Trim()      ' 折り返しは空白1つでつなぐ
            Else
                Return Nothing
            End If
        Next
        For Each h As String() In head
            ' 生の8ビットは932、続けて並んだエンコードワードの間の空白は捨てる
            Dim v As String = Regex.Replace(Charset("").GetString(Latin1.GetBytes(h(1).Trim())), "(\?=)\s+(=\?)", "$1$2")
            h(1) = Regex.Replace(v, "=\?([^?]+)\?([BbQq])\?([^?]*)\?=", _
                Function(w) Charset(w.Groups(1).Value).GetString(Latin1.GetBytes(Decode(w.Groups(3).Value.Replace("_"c, " "c), If(w.Groups(2).Value.ToUpper() = "B", "base64", "quoted-printable")))))
        Next
        Return head
    End Function

    ' 本文パート（最初の名前の無いテキスト）と添付（{名前, 中身}）を MIME の順に集める
    Private Shared Sub Walk(ByVal head As List(Of String()), ByVal body As String, ByRef text As String, ByVal files As List(Of String()), Optional ByRef html As Boolean = False)
        Dim ctypeText As String = Value(head, "content-type")
        Dim boundary As String = Param(ctypeText, "boundary")
        If ctypeText.ToLower().StartsWith("multipart/") AndAlso boundary <> "" Then
            Dim parts As String() = Strings.Split(body, "--" & boundary)
            For i As Integer = 1 To parts.Length - 1
                If parts(i).StartsWith("--") Then Exit For
                Dim part As String = Regex.Replace(parts(i), "^[^\n]*\n|\r?\n$", "")
                Dim partBody As String = Nothing
                Dim partHead As List(Of String()) = Parse(part, partBody)
                If partHead IsNot Nothing Then Walk(partHead, partBody, text, files, html)
            Next
            Exit Sub
        End If
        Dim name As String = Param(Value(head, "content-disposition"), "filename")
        If name = "" Then name = Param(ctypeText, "name")
        Dim data As String = Decode(body, Value(head, "content-transfer-encoding"))
        If name <> "" Then
            files.Add({name, data})
        ElseIf text Is Nothing AndAlso (ctypeText = "" OrElse ctypeText.ToLower().StartsWith("text/")) Then
            text = Charset(Param(ctypeText, "charset")).GetString(Latin1.GetBytes(data))
            html = ctypeText.ToLower().StartsWith("text/html")
        End If
    End Sub

    ' base64 / quoted-printable を解く（Latin-1 の文字列のまま）
    Private Shared Function Decode(ByVal data As String, ByVal encoding As String) As String
        Select Case encoding.ToLower()
            Case "base64"
                Try
                    Return Latin1.GetString(Convert.FromBase64String(Regex.Replace(data, "[^A-Za-z0-9+/=]", "")))
                Catch ex As FormatException
                    Return data
                End Try
            Case "quoted-printable"
                Return Regex.Replace(Regex.Replace(data, "=\r?\n", ""), "=([0-9A-Fa-f]{2})", Function(m) ChrW(Convert.ToInt32(m.Groups(1).Value, 16)).ToString())
        End Select
        Return data
    End Function

    Private Shared Function Charset(ByVal name As String) As Encoding
        Try
            If name <> "" Then Return Encoding.GetEncoding(name)
        Catch ex As ArgumentException
        End Try
        Return Encoding.GetEncoding(932)
    End Function

    Private Shared Function Field(ByVal head As List(Of String()), ByVal name As String) As String()
        Return head.FirstOrDefault(Function(h) String.Equals(h(0), name, StringComparison.OrdinalIgnoreCase) AndAlso h(1) <> "")
    End Function

    Private Shared Function Value(ByVal head As List(Of String()), ByVal name As String) As String
        Dim h As String() = Field(head, name)
        Return If(h Is Nothing, "", h(1))
    End Function

    Private Shared Function Param(ByVal header As String, ByVal name As String) As String
        Dim m As Match = Regex.Match(header, ";\s*" & name & "\s*=\s*(""([^""]*)""|[^;\s]*)", RegexOptions.IgnoreCase)
        Return If(m.Groups(2).Success, m.Groups(2).Value, m.Groups(1).Value)
    End Function

End Class
