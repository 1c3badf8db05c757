Namespace Brirezo
''' <summary>
''' Settings owner: the kind of travel the kiosk sells, which sets the full-name rule.
''' </summary>
Public Class GlobalModule
    Public Class Config
        Public Shared Mode As TravelMode = SettingReader.Read("GlobalModule.Config.Mode", TravelMode.Bus)
    End Class

    Public Enum TravelMode
        Flight
        Train
        Bus
    End Enum
End Class
End Namespace
