Namespace Brirezo
''' <summary>The settings of the Rozaneh connector: its address (ending in "/") and the kiosk's user info.</summary>
Partial Public Class RozanehModule
    Private Shared ReadOnly Url As String = SettingReader.Read("RozanehModule.Url", "http://127.0.0.1:8765/rozaneh/")
    Private Shared ReadOnly UserInfo As String = SettingReader.Read("RozanehModule.UserInfo", "")
End Class
End Namespace
