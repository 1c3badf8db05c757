Namespace Brirezo
''' <summary>The settings of the Talsarel billing connector: its address and the kiosk's sign-in.</summary>
Partial Public Class TalsarelModule
    Private Shared ReadOnly TalsarelUrl As String = SettingReader.Read("TalsarelModule.TalsarelUrl", "http://127.0.0.1:8765/talsarel")
    Private Shared ReadOnly UserName As String = SettingReader.Read("TalsarelModule.UserName", "")
    Private Shared ReadOnly Password As String = SettingReader.Read("TalsarelModule.Password", "")
End Class
End Namespace
