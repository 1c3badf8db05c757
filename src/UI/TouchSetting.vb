Namespace Brirezo
''' <summary>
''' Whether the kiosk has a touch screen: the pages then wire their images to Touch events, else to Mouse events.
''' </summary>
Public Module TouchSetting
    Public isTouch As Boolean = SettingReader.Read("TouchSetting.isTouch", False)
End Module
End Namespace
