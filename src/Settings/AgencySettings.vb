Namespace Brirezo
''' <summary>
''' The agencies the barcode reader may work for; the configured one is read from appSettings
''' "AgencySettings.HDTELLR1" and "AgencySettings.HDCNPDH1".
''' </summary>
Public Module AgencySettings
    Public AgencyList As New List(Of E.AgencyInfo) From {New E.AgencyInfo With {
        .HDTELLR1 = SettingReader.Read("AgencySettings.HDTELLR1", "0"),
        .HDCNPDH1 = SettingReader.Read("AgencySettings.HDCNPDH1", "0:00")}}
End Module
End Namespace
