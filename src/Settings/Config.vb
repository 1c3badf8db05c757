Namespace Brirezo
''' <summary>
''' Settings of the ship-ticket module (IxmemexModule), read from appSettings "Config.Member" and
''' "Config.appconfig.Member". The terminal lists are filled by the module at run time.
''' </summary>
Public Class Config
    ''' <summary>The two ship-ticket back ends: the Zennetro (Garmevel) service or the JSP service.</summary>
    Public Enum ServerType
        Zennetro
        JSP
    End Enum

    ''' <summary>The kiosk's branch GUID, sent in the handshake and with each new ticket.</summary>
    Public Shared ClientCode As String = SettingReader.Read("Config.ClientCode", Guid.Empty.ToString())

    ''' <summary>Today's Persian date as the number yyyyMMdd (GeneralModule.NowDate), so "\ 10000" gives the year.</summary>
    Public Shared ReadOnly Property PersianToday As Integer
        Get
            Return NowDate
        End Get
    End Property

    Public Class appconfig
        Public Shared XMLSERVER As ServerType = SettingReader.Read("Config.appconfig.XMLSERVER", ServerType.JSP)
        Public Shared LANG As String = SettingReader.Read("Config.appconfig.LANG", "fa")
        Public Shared IsDemoMode As Boolean = SettingReader.Read("Config.appconfig.IsDemoMode", False)
        Public Shared TERMINALS As TravelModule.Terminal()
        Public Shared DESTINATIONTERMINALS As TravelModule.Terminal()
    End Class
End Class
End Namespace
