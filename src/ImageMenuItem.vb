''' <summary>
''' A menu item that draws itself with an optional image left of its text, its shortcut, and a
''' check mark while Checked.
''' </summary>
Public Class ImageMenuItem
    Inherits MenuItem

    ''' <summary>
    ''' Width kept left of the text for the 16-pixel image or check mark. OnMeasureItem and
    ''' OnDrawItem both offset the text by it, so the measured and drawn layouts agree.
    ''' </summary>
    Private Const IconWidth As Integer = 22
    ''' <summary>
    ''' Only OnMeasureItem uses this. OnDrawItem right-aligns the shortcut in the text rectangle, so
    ''' the gap only widens the item and is never placed explicitly.
    ''' </summary>
    Private Const ShortcutGap As Integer = 24

    Private menuImage As Image

    Public Sub New(ByVal text As String)
        MyBase.New(text)
        ' Without OwnerDraw, Windows draws the item itself and never calls OnMeasureItem or
        ' OnDrawItem.
        Me.OwnerDraw = True
    End Sub

    Public Property Image() As Image
        Get
            Return menuImage
        End Get
        Set(ByVal value As Image)
            menuImage = value
        End Set
    End Property

    Private Function ShortcutText() As String
        ' An empty string means no shortcut column. Both measuring and drawing test for "".
        If Me.Shortcut = Shortcut.None OrElse Not Me.ShowShortcut Then Return ""
        ' The Shortcut enum values are Keys combinations, so the cast gives KeysConverter a key
        ' value it can turn into text.
        Return New KeysConverter().ConvertToString(CType(Me.Shortcut, Keys))
    End Function

    Private Shared Function TextFormat() As StringFormat
        Dim fmt As New StringFormat
        ' With Show, an ampersand in Text is hidden and underlines the next character. Measuring
        ' and drawing use the same format, so both count the text alike.
        fmt.HotkeyPrefix = Drawing.Text.HotkeyPrefix.Show
        fmt.LineAlignment = StringAlignment.Center
        Return fmt
    End Function

    Protected Overrides Sub OnMeasureItem(ByVal e As MeasureItemEventArgs)
        Dim shortcutCaption As String = ShortcutText()
        Dim textSize As SizeF
        Using fmt As StringFormat = TextFormat()
            textSize = e.Graphics.MeasureString(Me.Text, SystemInformation.MenuFont, New PointF(0, 0), fmt)
        End Using
        ' Example: text 60.4 wide and shortcut 40.6 wide give 60 + 24 + 41 = 125, so ItemWidth =
        ' 22 + 125 + 4 = 151.
        Dim width As Integer = CInt(textSize.Width)
        If shortcutCaption <> "" Then
            width += ShortcutGap + CInt(e.Graphics.MeasureString(shortcutCaption, SystemInformation.MenuFont).Width)
        End If
        e.ItemWidth = IconWidth + width + 4
        ' The height is never below 20. Text 13 high gives 17, which is raised to 20.
        e.ItemHeight = Math.Max(CInt(textSize.Height) + 4, 20)
    End Sub

    Protected Overrides Sub OnDrawItem(ByVal e As DrawItemEventArgs)
        Dim selected As Boolean = (e.State And DrawItemState.Selected) = DrawItemState.Selected
        Dim textColor As Color = SystemColors.MenuText
        If selected Then
            e.Graphics.FillRectangle(SystemBrushes.Highlight, e.Bounds)
            textColor = SystemColors.HighlightText
        Else
            e.Graphics.FillRectangle(SystemBrushes.Menu, e.Bounds)
        End If
        ' This comes after the selection branch, so a disabled item keeps the highlight background
        ' but gets gray text.
        If Not Me.Enabled Then textColor = SystemColors.GrayText

        ' A 16x16 box 3 pixels in from the left, centred vertically. A bounds height of 20 gives Y
        ' + 2.
        Dim iconRect As New Rectangle(e.Bounds.X + 3, e.Bounds.Y + (e.Bounds.Height - 16) \ 2, 16, 16)
        ' The check mark takes precedence, so a checked item never shows its image.
        If Me.Checked Then
            ControlPaint.DrawMenuGlyph(e.Graphics, iconRect, MenuGlyph.Checkmark, textColor, Color.Transparent)
        ElseIf Not menuImage Is Nothing Then
            If Me.Enabled Then
                e.Graphics.DrawImage(menuImage, iconRect)
            Else
                ' DrawImageDisabled gets only the box's corner, not the rectangle, so the image is
                ' not scaled to 16x16 here.
                ControlPaint.DrawImageDisabled(e.Graphics, menuImage, iconRect.X, iconRect.Y, SystemColors.Menu)
            End If
        End If

        ' The right margin of 4 matches the 4 added to ItemWidth in OnMeasureItem.
        Dim textRect As New RectangleF(e.Bounds.X + IconWidth, e.Bounds.Y, e.Bounds.Width - IconWidth - 4, e.Bounds.Height)
        Dim shortcutCaption As String = ShortcutText()
        Using brush As New SolidBrush(textColor), fmt As StringFormat = TextFormat()
            e.Graphics.DrawString(Me.Text, SystemInformation.MenuFont, brush, textRect, fmt)
            If shortcutCaption <> "" Then
                ' Changing fmt only after the text is drawn keeps the text left-aligned while the
                ' shortcut sits against the right edge of the same rectangle.
                fmt.Alignment = StringAlignment.Far
                e.Graphics.DrawString(shortcutCaption, SystemInformation.MenuFont, brush, textRect, fmt)
            End If
        End Using
    End Sub

End Class
