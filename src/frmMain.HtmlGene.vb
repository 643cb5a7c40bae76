Imports Microsoft.VisualBasic
Imports System
Imports System.Drawing
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports mshtml

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region " HtmlGene "
    ''' <summary>
    ''' Turns the mail text in the HtmlText field into a full HTML page in place. Web addresses
    ''' become links that open a new window, and e-mail addresses in the text between web addresses
    ''' become mailto links. The result is wrapped in a page that loads html.css. Callers set
    ''' HtmlText before the call and read it afterwards.
    ''' </summary>
    Private Sub HtmlGene()
        Dim HtmlHead As String
        Dim HtmlTail As String

        HtmlText = System.Text.RegularExpressions.Regex.Replace(Me.HtmlText, _
                                    "((s?https?://(?:(?!&(?!amp;)#?\w+;)[-_.!~*'()a-zA-Z0-9;/?:@&=+$,%#])+))", _
                                    "<a href='$1' target='_blank'>$1</a>", _
                                    System.Text.RegularExpressions.RegexOptions.Multiline)

        Dim regex_string As String
        regex_string = "s?https?://(?:(?!&(?!amp;)#?\w+;)[-_.!~*'()a-zA-Z0-9;/?:@&=+$,%#])+"
        Dim match_link As System.Text.RegularExpressions.MatchCollection = _
            System.Text.RegularExpressions.Regex.Matches(Me.HtmlText, regex_string, _
            System.Text.RegularExpressions.RegexOptions.Multiline)

        Dim match_text As Object
        match_text = [Regex].Split(Me.HtmlText, regex_string, _
            System.Text.RegularExpressions.RegexOptions.Multiline)

        'now convert text-links to links
        If Me.HtmlText <> "" Then
            Dim l_value As Integer
            For l_value = 0 To UBound(match_text)
                If match_text(l_value) = "" Or match_text(l_value) = vbCrLf Or match_text(l_value) = vbCr Or match_text(l_value) = vbLf Then
                Else
                    match_text(l_value) = Regex.Replace(match_text(l_value), "([0-9A-Za-z._-]+@([\w.-]+\.)+\w+[0-9A-Za-z._-]+)", _
                        "<a href='mailto:$1'>$1</a>", _
                        System.Text.RegularExpressions.RegexOptions.Multiline)
                End If
            Next
            'convert array of text + links to one single string
            HtmlText = ""
            For l_value = 0 To UBound(match_text)
                Me.HtmlText += match_text(l_value)
                ' Each piece is followed by the match at the same index, so the last piece gets
                ' none and the original order is rebuilt.
                If l_value <= match_link.Count - 1 Then
                    HtmlText += match_link(l_value).Value
                End If
            Next
        End If

        'HtmlHead
        HtmlHead = ""
        HtmlHead += "<html>" & vbCrLf
        HtmlHead += "<head>" & vbCrLf
        ' The stylesheet path is relative, so html.css is looked up beside the page.
        HtmlHead += "<link rel='stylesheet' href='./html.css'>" & vbCrLf
        HtmlHead += "</head>" & vbCrLf
        HtmlHead += "<body style='overflow-y:auto'>" & vbCrLf
        'HtmlTail
        HtmlTail = ""
        HtmlTail += "</body>" & vbCrLf
        HtmlTail += "</html>" & vbCrLf

        HtmlText = HtmlHead & HtmlText & HtmlTail
    End Sub
#End Region

End Class
