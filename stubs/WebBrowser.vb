' Stand-in for Internet Explorer's WebBrowser ActiveX control (AxSHDocVw.AxWebBrowser, SHDocVw's
' command ids and the mshtml document objects), which does not exist on this machine. It is no
' renderer: Navigate loads a file as the document (a stored .eml gives its decoded body through
' the BASP21 replacement: an HTML body as it is, a text body escaped in <pre> as a browser shows
' it), raises DocumentComplete, and the control shows the document's text.
' ExecWB prints nothing.
Imports System.IO
Imports System.Text.RegularExpressions

Namespace AxSHDocVw

    Public Class DWebBrowserEvents2_DocumentCompleteEvent
        Public pDisp As Object
        Public URL As Object

        Public Sub New(ByVal pDisp As Object, ByVal URL As Object)
            Me.pDisp = pDisp
            Me.URL = URL
        End Sub
    End Class

    Public Class AxWebBrowser
        Inherits Control
        Implements System.ComponentModel.ISupportInitialize

        Public Event DocumentComplete(ByVal sender As Object, ByVal e As DWebBrowserEvents2_DocumentCompleteEvent)

        Private ReadOnly view As New TextBox
        Private _document As mshtml.DispHTMLDocument

        Public Sub New()
            view.Multiline = True
            view.ReadOnly = True
            view.ScrollBars = ScrollBars.Vertical
            view.BackColor = SystemColors.Window
            view.Dock = DockStyle.Fill
            Controls.Add(view)
            _document = New mshtml.DispHTMLDocument(Me, "")
        End Sub

        Public Property ContainingControl() As ContainerControl
        Public Property OcxState() As AxHost.State

        Public ReadOnly Property Document() As Object
            Get
                Return _document
            End Get
        End Property

        Public Sub Navigate(ByVal URL As String)
            Dim html As String = ""
            Dim isHtml As Boolean = True
            If Path.GetExtension(URL).ToLower() = ".eml" Then
                html = basp21.BodyText(URL, isHtml)
            ElseIf File.Exists(URL) Then
                html = File.ReadAllText(URL, System.Text.Encoding.GetEncoding(932))
            End If
            ' テキストの本文は、ブラウザと同じくエスケープした文書になる
            If Not isHtml Then html = "<pre>" & html.Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;") & "</pre>"
            Dim m As Match = Regex.Match(html, "<body[^>]*>(.*)</body>", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            If m.Success Then html = m.Groups(1).Value
            _document = New mshtml.DispHTMLDocument(Me, html)
            ' Raised before Navigate returns, whereas the real control raises DocumentComplete
            ' later, once the page has loaded.
            RaiseEvent DocumentComplete(Me, New DWebBrowserEvents2_DocumentCompleteEvent(Me, URL))
        End Sub

        ''' <summary>
        ''' Does nothing in this stub, unlike the real control, which runs the given command (print,
        ''' print preview, page setup).
        ''' </summary>
        Public Sub ExecWB(ByVal cmdID As SHDocVw.OLECMDID, ByVal cmdexecopt As SHDocVw.OLECMDEXECOPT)
        End Sub

        ' 文書の本文をテキストにして表示する
        Friend Sub ShowHtml(ByVal html As String)
            Dim text As String = Regex.Replace(html, "<span style='visibility: hidden'>.*?</span>", "", RegexOptions.IgnoreCase)
            text = Regex.Replace(text, "<br\s*/?>|</p>", vbCrLf, RegexOptions.IgnoreCase)
            text = Regex.Replace(text, "<[^>]*>", "")
            view.Text = System.Net.WebUtility.HtmlDecode(text).Replace(vbCrLf, vbLf).Replace(vbLf, vbCrLf)
        End Sub

        Friend ReadOnly Property LineHeight() As Integer
            Get
                Return view.Font.Height
            End Get
        End Property

        Friend ReadOnly Property LineCount() As Integer
            Get
                Return view.Lines.Length
            End Get
        End Property

        Friend ReadOnly Property ViewHeight() As Integer
            Get
                Return view.ClientSize.Height
            End Get
        End Property

        ' 指定行が先頭になるように表示位置を移す
        Friend Sub ScrollToLine(ByVal line As Integer)
            If line >= view.Lines.Length Then Exit Sub
            view.SelectionStart = view.GetFirstCharIndexFromLine(line)
            view.SelectionLength = 0
            view.ScrollToCaret()
        End Sub

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace

Namespace SHDocVw

    Public Enum OLECMDID
        OLECMDID_PRINT = 6
        OLECMDID_PRINTPREVIEW = 7
        OLECMDID_PAGESETUP = 8
    End Enum

    Public Enum OLECMDEXECOPT
        OLECMDEXECOPT_DODEFAULT = 0
    End Enum

End Namespace

Namespace mshtml

    Public Class DispHTMLDocument
        Private ReadOnly _body As DispHTMLBody
        Private ReadOnly _window As DispHTMLWindow2

        Friend Sub New(ByVal browser As AxSHDocVw.AxWebBrowser, ByVal html As String)
            _body = New DispHTMLBody(browser, html)
            _window = New DispHTMLWindow2(_body)
        End Sub

        Public ReadOnly Property body() As DispHTMLBody
            Get
                Return _body
            End Get
        End Property

        Public ReadOnly Property parentWindow() As DispHTMLWindow2
            Get
                Return _window
            End Get
        End Property
    End Class

    Public Class DispHTMLBody
        Private ReadOnly browser As AxSHDocVw.AxWebBrowser
        Private _innerHTML As String
        Private _scrollTop As Integer

        Friend Sub New(ByVal browser As AxSHDocVw.AxWebBrowser, ByVal html As String)
            Me.browser = browser
            innerHTML = html
        End Sub

        Public Property innerHTML() As String
            Get
                Return _innerHTML
            End Get
            Set(ByVal Value As String)
                _innerHTML = Value
                _scrollTop = 0
                browser.ShowHtml(Value)
            End Set
        End Property

        Public Property scrollTop() As Integer
            Get
                Return _scrollTop
            End Get
            Set(ByVal Value As Integer)
                _scrollTop = Math.Max(0, Math.Min(Value, scrollHeight - clientHeight))
                ' Scrolls only to whole text lines, so a position between lines rounds down,
                ' unlike the real page, which scrolls by pixels.
                browser.ScrollToLine(_scrollTop \ browser.LineHeight)
            End Set
        End Property

        Public ReadOnly Property scrollHeight() As Integer
            Get
                Return Math.Max(browser.LineCount * browser.LineHeight, clientHeight)
            End Get
        End Property

        Public ReadOnly Property clientHeight() As Integer
            Get
                Return browser.ViewHeight
            End Get
        End Property
    End Class

    Public Class DispHTMLWindow2
        Private ReadOnly body As DispHTMLBody

        Friend Sub New(ByVal body As DispHTMLBody)
            Me.body = body
        End Sub

        Public Sub scrollBy(ByVal x As Integer, ByVal y As Integer)
            body.scrollTop += y
        End Sub
    End Class

End Namespace
