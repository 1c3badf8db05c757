Namespace Brirezo
''' <summary>Copies of the per-visit receipt (ShowPaperPage), from appSettings "PrintSettings.BarCodeImage".</summary>
Public Class PrintSettings
    Public Shared BarCodeImage As Integer = SettingReader.Read("PrintSettings.BarCodeImage", 3)
End Class
End Namespace
