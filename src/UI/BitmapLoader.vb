Namespace Brirezo
''' <summary>
''' Loads a picture by its path under the program's folder (or a full path). A picture that isn't there comes back
''' as a blank 200 x 100 image (a tappable button's size, as for the pictures named by hidden ids), so a screen still
''' builds and its buttons can be tapped.
''' </summary>
Public Module BitmapLoader
    Public Function LoadBitmap(file As Object, Optional cached As Boolean = True) As BitmapImage
        Dim path As String = If(TypeOf file Is Integer, HiddenText.Token(file), CStr(file))
        If path Is Nothing Then path = ""
        If Not IO.Path.IsPathRooted(path) OrElse path.StartsWith("\") OrElse path.StartsWith("/") Then
            path = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, path.TrimStart("\"c, "/"c))
        End If
        Dim bmp As New BitmapImage
        bmp.BeginInit()
        If IO.File.Exists(path) Then
            bmp.UriSource = New Uri(path)
            If cached Then bmp.CacheOption = BitmapCacheOption.OnLoad
        Else
            bmp.StreamSource = BlankPng()
        End If
        bmp.EndInit()
        Return bmp
    End Function

    Private Function BlankPng() As Stream
        Dim blank As BitmapSource = BitmapSource.Create(200, 100, 96, 96, Media.PixelFormats.Bgra32, Nothing, New Byte(200 * 100 * 4 - 1) {}, 200 * 4)
        Dim encoder As New PngBitmapEncoder
        encoder.Frames.Add(BitmapFrame.Create(blank))
        Dim stream As New MemoryStream
        encoder.Save(stream)
        stream.Position = 0
        Return stream
    End Function
End Module
End Namespace
