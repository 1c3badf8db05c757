Namespace Brirezo
''' <summary>The kiosk's card terminal as the hospital connectors report it.</summary>
Public Class TerminalInfo
    ''' <summary>Talsarel knows the terminal by its device code (isdevcode in the payment report).</summary>
    Public Shared IsTalsarelDeviceCode As Boolean = SettingReader.Read("TerminalInfo.IsTalsarelDeviceCode", False)
End Class
End Namespace
