' Stand-in for the RStrCore QR code library that the ship ticket printer (MainWindow.BusTicketPrint.vb) calls.
' It hands the work on to ZXing.Net.
Imports System.Drawing
Imports ZXing
Imports ZXing.Common

Namespace RStrCore
Public Class QR
    ''' <summary>
    ''' The text as a QR code, PixelsPerModule pixels a module with a quiet zone of QuietZone modules.
    ''' The logo and the caption are not drawn. An empty text, which ZXing.Net refuses, is drawn as a blank
    ''' code the size of the smallest one (21 modules).
    ''' </summary>
    Public Shared Function GetQrCode(Text As String, LogoPath As String, PixelsPerModule As Integer, Caption As String, QuietZone As Integer) As Image
        If Text = "" Then Return New Rendering.BitmapRenderer().Render(New BitMatrix((21 + 2 * QuietZone) * PixelsPerModule), BarcodeFormat.QR_CODE, "")
        Dim size = New BarcodeWriter With {.Format = BarcodeFormat.QR_CODE, .Options = New EncodingOptions With {.Margin = QuietZone}}.Encode(Text).Width
        Return New BarcodeWriter With {.Format = BarcodeFormat.QR_CODE,
            .Options = New EncodingOptions With {.Width = size * PixelsPerModule, .Height = size * PixelsPerModule, .Margin = QuietZone}}.Write(Text)
    End Function
End Class
End Namespace
