Namespace Brirezo
''' <summary>The font of the main menu's tiles, from appSettings "FontSetting.MainFont" (empty: the default font).</summary>
Public Class FontSetting
    Public Shared MainFont As String = SettingReader.Read("FontSetting.MainFont", "")
End Class
End Namespace
