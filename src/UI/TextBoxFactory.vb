Namespace Brirezo
''' <summary>
''' Makes the read-only text boxes that label the screens, placed like ImageFactory's images.
''' </summary>
Public Module TextBoxFactory
    Public Enum TextBoxStyle
        Normal
        Label
        Number
        Main
    End Enum

    ''' <param name="text">the text, or the id of a hidden text</param>
    ''' <param name="layer">the text's Panel.ZIndex: 10 lays it over the picture it names</param>
    ''' <param name="style">a TextBoxStyle, or the font family that overrides <paramref name="font"/></param>
    Public Function NewTextBox(left As Double, top As Double, width As Double, height As Double, text As Object, name As Object, font As String, size As Double,
                               align As TextAlignment, brush As Media.Brush, Optional scaled As Boolean = True, Optional flow As FlowDirection = FlowDirection.LeftToRight,
                               Optional layer As Integer = 0, Optional wrap As TextWrapping = TextWrapping.NoWrap, Optional style As Object = TextBoxStyle.Normal,
                               Optional bold As Boolean = False) As TextBox
        Dim kx As Double = If(scaled, ScreenRatio.ResolutionX, 1)
        Dim ky As Double = If(scaled, ScreenRatio.ResolutionY, 1)
        Dim box As New TextBox With {.Text = If(TypeOf text Is Integer, HiddenText.Token(text), CStr(text)), .Name = ElementName(name),
            .Width = width * kx, .Height = height * ky, .Margin = New Thickness(left * kx, top * ky, 0, 0), .FontSize = size * kx,
            .TextAlignment = align, .Foreground = brush, .FlowDirection = flow, .TextWrapping = wrap,
            .VerticalAlignment = VerticalAlignment.Top, .HorizontalAlignment = HorizontalAlignment.Center,
            .Background = Media.Brushes.Transparent, .BorderThickness = New Thickness(0), .IsReadOnly = True, .Focusable = False, .IsHitTestVisible = False}
        If TypeOf style Is Media.FontFamily Then
            box.FontFamily = style
        ElseIf TypeOf style Is String Then
            font = style
        End If
        If Not String.IsNullOrEmpty(font) Then box.FontFamily = New Media.FontFamily(font)
        If bold Then box.FontWeight = FontWeights.Bold
        Panel.SetZIndex(box, layer)
        Return box
    End Function

    ''' <summary>
    ''' The size that a text takes in the given font.
    ''' </summary>
    Public Function MeasureText(text As String, family As Media.FontFamily, style As FontStyle, weight As FontWeight, stretch As FontStretch, size As Double) As Size
        Dim formatted As New Media.FormattedText(text, CultureInfo.CurrentCulture, FlowDirection.LeftToRight, New Media.Typeface(family, style, weight, stretch), size, Media.Brushes.Black)
        Return New Size(formatted.WidthIncludingTrailingWhitespace, formatted.Height)
    End Function
End Module
End Namespace
