Namespace Brirezo
''' <summary>
''' Settings owner: the Persian dates (yyyymmdd) between which the barcode screen plays its background video.
''' </summary>
Public Class szr
    Public Class CurentF
        Public Shared A1Tarix As Integer = SettingReader.Read("szr.CurentF.A1Tarix", 0)
        Public Shared A2Tarix As Integer = SettingReader.Read("szr.CurentF.A2Tarix", 99999999)
    End Class
End Class
End Namespace
