Namespace Brirezo
''' <summary>Copies of the zone receipt (PrintPecSysavio), from appSettings "MyMainWindow._PrintSetup".</summary>
Public Class MyMainWindow
    Public Shared _PrintSetup As Integer = SettingReader.Read("MyMainWindow._PrintSetup", 3)
End Class
End Namespace
