Namespace Brirezo
''' <summary>
''' Settings of the bus-ticket web client (NiraModule), read from appSettings "MySetting.Member". The
''' two addresses end in a query prefix, since the module appends "pcpos/..." and "&amp;" parameters.
''' </summary>
Public Class MySetting
    Public Shared satetableLocation As String = SettingReader.Read("MySetting.satetableLocation", "http://127.0.0.1:8765/nira/?q=")
    Public Shared NET_Location As String = SettingReader.Read("MySetting.NET_Location", "http://127.0.0.1:8765/nira/net/?q=")
    Public Shared SelectedTerminal As String = SettingReader.Read("MySetting.SelectedTerminal", "")
    Public Shared NET_tokanstr As String = SettingReader.Read("MySetting.NET_tokanstr", "&token=")
    Public Shared PosToken As String = SettingReader.Read("MySetting.PosToken", "")
    Public Shared NET_deviceidstr As String = SettingReader.Read("MySetting.NET_deviceidstr", "&deviceid=")
    Public Shared DeviceID As String = SettingReader.Read("MySetting.DeviceID", "")
    Public Shared NET_classstr As String = SettingReader.Read("MySetting.NET_classstr", "&class=")
    ''' <summary>The last origin and destination lists GetDestinationTerminal read.</summary>
    Public Shared OriginList As TravelModule.Terminal()
    Public Shared DestinationList As TravelModule.Terminal()
End Class
End Namespace
