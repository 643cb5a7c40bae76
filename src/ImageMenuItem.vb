''' <summary>
''' 画像付きメニュー項目（オーナードローで画像・テキスト・ショートカットを描画する）
''' </summary>
Public Class ImageMenuItem
    Inherits MenuItem

    ''' <summary>
    ''' Side in pixels of the square image cell; an enabled image is always scaled to this size, and
    ''' the submenu arrow uses the same square.
    ''' </summary>
    Private Const ImageWidth As Integer = 16
    Private Const Margin As Integer = 4

    ''' <summary>
    ''' Nothing means no image: the text is still indented past the empty image cell, so labels line
    ''' up with items that have one.
    ''' </summary>
    Private _image As Image

    Public Sub New(ByVal text As String)
        MyBase.New(text)
        ' Without OwnerDraw the menu raises neither MeasureItem nor DrawItem, so the two overrides
        ' below would never run.
        OwnerDraw = True
    End Sub

    Public Property Image() As Image
        Get
            Return _image
        End Get
        Set(ByVal Value As Image)
            _image = Value
        End Set
    End Property

    ' ショートカットの表示文字列（"Ctrl+O" 等）
    Private ReadOnly Property ShortcutText() As String
        Get
            ' An empty result gives zero shortcut width when measuring and draws nothing on the
            ' right.
            If Not ShowShortcut OrElse Shortcut = Shortcut.None Then
                Return ""
            End If
            ' The Keys converter turns the shortcut value into a display name such as "Ctrl+O".
            Return System.ComponentModel.TypeDescriptor.GetConverter(GetType(Keys)).ConvertToString(CType(Shortcut, Keys))
        End Get
    End Property

    Protected Overrides Sub OnMeasureItem(ByVal e As MeasureItemEventArgs)
        Dim font As Font = SystemInformation.MenuFont
        ' The ampersand only marks the mnemonic and is not drawn, so "&Open" is measured as
        ' "Open".
        Dim textSize As SizeF = e.Graphics.MeasureString(Text.Replace("&", ""), font)
        Dim keySize As SizeF = e.Graphics.MeasureString(ShortcutText, font)
        ' Example: a text height of 15 gives Max(20, 19), so the item is 20 pixels high.
        e.ItemHeight = Math.Max(ImageWidth + 4, CInt(textSize.Height) + 4)
        ' Example: 40-pixel text and a 30-pixel shortcut give 16 + 12 + 40 + 30 + 8 = 106.
        e.ItemWidth = ImageWidth + Margin * 3 + CInt(textSize.Width) + CInt(keySize.Width) + Margin * 2
        MyBase.OnMeasureItem(e)
    End Sub

    Protected Overrides Sub OnDrawItem(ByVal e As DrawItemEventArgs)
        Dim font As Font = SystemInformation.MenuFont
        Dim selected As Boolean = (e.State And DrawItemState.Selected) = DrawItemState.Selected
        Dim textColor As Color = SystemColors.MenuText
        If Not Enabled Then
            textColor = SystemColors.GrayText
        ElseIf selected Then
            textColor = SystemColors.HighlightText
        End If

        If selected Then
            e.Graphics.FillRectangle(SystemBrushes.Highlight, e.Bounds)
        Else
            e.Graphics.FillRectangle(SystemBrushes.Menu, e.Bounds)
        End If

        ' The text column starts after the image cell and two margins even when there is no image.
        Dim textLeft As Integer = e.Bounds.Left + ImageWidth + Margin * 2
        If Not _image Is Nothing Then
            ' This centres the image vertically. For example, a bounds height of 20 gives (20 -
            ' 16) \ 2 = 2.
            Dim imageTop As Integer = e.Bounds.Top + (e.Bounds.Height - ImageWidth) \ 2
            If Enabled Then
                e.Graphics.DrawImage(_image, e.Bounds.Left + Margin, imageTop, ImageWidth, ImageWidth)
            Else
                ' DrawImageDisabled takes no size, so a disabled image is not scaled to
                ' ImageWidth.
                ControlPaint.DrawImageDisabled(e.Graphics, _image, e.Bounds.Left + Margin, imageTop, SystemColors.Menu)
            End If
        End If

        Dim format As New StringFormat
        ' Show underlines the mnemonic letter instead of printing the ampersand.
        format.HotkeyPrefix = Drawing.Text.HotkeyPrefix.Show
        format.LineAlignment = StringAlignment.Center
        Dim textRect As New RectangleF(textLeft, e.Bounds.Top, e.Bounds.Right - textLeft - Margin, e.Bounds.Height)
        Using brush As New SolidBrush(textColor)
            e.Graphics.DrawString(Text, font, brush, textRect, format)
            ' The same rectangle is used twice: the label is drawn left-aligned, and then Far puts
            ' the shortcut against the right edge, one Margin inside.
            format.Alignment = StringAlignment.Far
            e.Graphics.DrawString(ShortcutText, font, brush, textRect, format)
        End Using
        ' サブメニューの矢印（Mono はオーナードローの項目に描かない）
        If IsParent Then
            ControlPaint.DrawMenuGlyph(e.Graphics, e.Bounds.Right - ImageWidth, e.Bounds.Top + (e.Bounds.Height - ImageWidth) \ 2, ImageWidth, ImageWidth, MenuGlyph.Arrow)
        End If
        MyBase.OnDrawItem(e)
    End Sub

End Class
