Namespace Brirezo
''' <summary>Copies of the receipt (PrintReqeustOnline; three labelled parts unless set), from appSettings "AppConfig.PrintNumber".</summary>
Public Class AppConfig
    Public Shared PrintNumber As Integer = SettingReader.Read("AppConfig.PrintNumber", 3)
End Class
End Namespace
