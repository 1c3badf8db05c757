Imports System.Drawing
Imports System.Drawing.Imaging

Public Class ImageHelperTests
    ''' <summary>A receipt image goes out as Base64 JPEG and comes back as the same picture size.</summary>
    <Fact>
    Public Sub ReceiptImageSurvivesTheBase64RoundTrip()
        Using bmp As New Bitmap(40, 20)
            Using g = Graphics.FromImage(bmp)
                g.Clear(Color.White)
            End Using
            Dim text As String = ImageHelper.ImageToBase64String(bmp, ImageFormat.Jpeg)
            Dim back As Image = ImageHelper.ImageFromBase64String(text)
            Assert.Equal(New Size(40, 20), back.Size)
            Assert.Equal(ImageFormat.Jpeg.Guid, back.RawFormat.Guid)
        End Using
    End Sub
End Class
