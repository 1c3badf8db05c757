' Stand-in for the OnBarcode linear barcode library that the Ixmemex ticket's barcode (IxmemexModule.Creat_Barcode)
' calls: only the members those lines use. It hands the drawing on to ZXing.Net (Code 128).
Imports System.Drawing
Imports ZXing
Imports ZXing.Common

Namespace OnBarcode.Barcode
Public Enum UnitOfMeasure
    PIXEL
End Enum

Public Enum AlignmentHori
    CENTER
End Enum

Public Enum Rotate
    Rotate0
End Enum

''' <summary>
''' A Code 128 barcode of Data. With AutoResize it fills the surface it is drawn on, else it is BarcodeWidth by
''' BarcodeHeight pixels; the bars only, as ShowText is off. The unit, module sizes, margins, resolution, alignment,
''' rotation, font and image format are kept as set and not drawn with.
''' </summary>
Public Class Linear
    Public Property Data As String
    Public Property UOM As UnitOfMeasure
    Public Property X As Single
    Public Property Y As Single
    Public Property LeftMargin As Single
    Public Property RightMargin As Single
    Public Property TopMargin As Single
    Public Property BottomMargin As Single
    Public Property Resolution As Integer
    Public Property BarcodeWidth As Single
    Public Property BarcodeHeight As Single
    Public Property BarAlignment As AlignmentHori
    Public Property AutoResize As Boolean
    Public Property Rotate As Rotate
    Public Property ShowText As Boolean
    Public Property TextFont As Font
    Public Property TextMargin As Single
    Public Property Format As Imaging.ImageFormat

    Public Sub drawBarcode(g As Graphics)
        Dim size = If(AutoResize, g.VisibleClipBounds.Size, New SizeF(BarcodeWidth, BarcodeHeight))
        Dim bars = New BarcodeWriter With {.Format = BarcodeFormat.CODE_128,
            .Options = New EncodingOptions With {.Width = CInt(size.Width), .Height = CInt(size.Height), .Margin = 0, .PureBarcode = Not ShowText}}.Write(Data)
        g.DrawImage(bars, New RectangleF(PointF.Empty, size))
    End Sub
End Class
End Namespace
