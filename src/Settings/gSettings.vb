Namespace Brirezo
''' <summary>
''' Ticket-number entry settings (settings "gSettings.Member").
''' </summary>
Public Class gSettings
    ''' <summary>
    ''' True asks for the mobile number again before an internet ticket is looked up.
    ''' </summary>
    Public Shared AskMobile As Boolean = SettingReader.Read("gSettings.AskMobile", False)
End Class
End Namespace
