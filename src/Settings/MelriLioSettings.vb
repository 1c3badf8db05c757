Namespace Brirezo
''' <summary>Copies of the medical receipt (PrintTebTicket), from appSettings "MelriLioSettings.PrintCount".</summary>
Public Class MelriLioSettings
    Public Shared PrintCount As Integer = SettingReader.Read("MelriLioSettings.PrintCount", 1)
End Class
End Namespace
