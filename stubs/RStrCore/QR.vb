' Stand-in for the RStrCore barcode library that the ship and bus ticket printer (MainWindow.22) calls.
' It hands the work on to ZXing.Net.
Imports System.Drawing
Imports ZXing
Imports ZXing.Common

Namespace RStrCore
Public Class QR
    ''' <summary>
    ''' The text as a QR code, PixelsPerModule pixels a module with a quiet zone of QuietZone modules.
    ''' The logo and the caption are not drawn.
    ''' </summary>
    Public Shared Function GetQrCode(Text As String, LogoPath As String, PixelsPerModule As Integer, Caption As String, QuietZone As Integer) As Image
        Dim size = New BarcodeWriter With {.Format = BarcodeFormat.QR_CODE, .Options = New EncodingOptions With {.Margin = QuietZone}}.Encode(Text).Width
        Return New BarcodeWriter With {.Format = BarcodeFormat.QR_CODE,
            .Options = New EncodingOptions With {.Width = size * PixelsPerModule, .Height = size * PixelsPerModule, .Margin = QuietZone}}.Write(Text)
    End Function

    ''' <summary>
    ''' The text as a Code 128 barcode of Width x Height pixels; a vertical one has its bars across the height.
    ''' </summary>
    Public Shared Function GetBarCode(Text As String, Width As Integer, Height As Integer, Vertical As Boolean) As Image
        Dim writer As New BarcodeWriter With {.Format = BarcodeFormat.CODE_128,
            .Options = New EncodingOptions With {.Width = If(Vertical, Height, Width), .Height = If(Vertical, Width, Height), .PureBarcode = True}}
        Dim picture As Bitmap = writer.Write(Text)
        If Vertical Then picture.RotateFlip(RotateFlipType.Rotate90FlipNone)
        Return picture
    End Function
End Class
End Namespace
