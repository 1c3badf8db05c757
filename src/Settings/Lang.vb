Namespace Brirezo
''' <summary>Messages of the bill-payment module (TeleKishModule), from appSettings "Lang.Member".</summary>
Public Class Lang
    Public Shared TimeOut As String = SettingReader.Read("Lang.TimeOut", "خطای اتصال اینترنت")
    Public Shared Invalid_Response As String = SettingReader.Read("Lang.Invalid_Response", "خطا در دریافت اطلاعات!")
End Class
End Namespace
