Namespace Brirezo
''' <summary>
''' Makes the images that the screens are built of: placed by a margin from the top centre, in the 1080 x 1920
''' layout's units when scaled, else in screen units. A width or height of 0 takes the picture's own size.
''' </summary>
Public Module ImageFactory
    Public Function NewImage(left As Double, top As Double, width As Double, height As Double, name As Object, file As Object, Optional scaled As Boolean = True) As Image
        Dim bmp = LoadBitmap(file, True)
        Dim kx As Double = If(scaled, ScreenRatio.ResolutionX, 1)
        Dim ky As Double = If(scaled, ScreenRatio.ResolutionY, 1)
        Dim img As New Image With {.Source = bmp, .Stretch = Media.Stretch.Fill, .Name = ElementName(name),
            .VerticalAlignment = VerticalAlignment.Top, .HorizontalAlignment = HorizontalAlignment.Center}
        img.Width = If(width = 0, bmp.PixelWidth, width) * kx
        img.Height = If(height = 0, bmp.PixelHeight, height) * ky
        img.Margin = New Thickness(left * kx, top * ky, 0, 0)
        Return img
    End Function

    ''' <summary>
    ''' A WPF element name: an id stands for its hidden text; a character that a name can't hold becomes "_".
    ''' </summary>
    Public Function ElementName(name As Object) As String
        Dim text As String = If(TypeOf name Is Integer, HiddenText.Token(name), CStr(name))
        If String.IsNullOrEmpty(text) Then Return ""
        Dim chars = text.Select(Function(c) If(Char.IsLetterOrDigit(c) OrElse c = "_"c, c, "_"c)).ToArray()
        Return If(Char.IsDigit(chars(0)), "_", "") & New String(chars)
    End Function
End Module
End Namespace
