Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO

Namespace Brirezo
Public Class ImageHelper

    Public Shared Function ImageToBase64String(ByVal image As Image, ByVal imageFormat As ImageFormat)
        Using m As New MemoryStream()
            ' The chosen format sets the byte encoding; decoding detects it again.
            image.Save(m, imageFormat)
            Dim imageBase64String As String = Convert.ToBase64String(m.ToArray())
            m.Close()
            Return imageBase64String
        End Using
    End Function
    Public Shared Function ImageFromBase64String(ByVal base64 As String)
        ' Invalid base64 text throws FormatException before any image is read.
        ' The stream stays open for the image's lifetime, as GDI+ reads from it lazily.
        Dim m As New MemoryStream(Convert.FromBase64String(base64))
        Dim imgResult As Image = Image.FromStream(m)
        Return imgResult
    End Function

End Class
End Namespace
