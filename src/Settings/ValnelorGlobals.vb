Namespace Brirezo
''' <summary>
''' The globals of the bus-ticket module ValnelorModule: its API credentials (appSettings
''' "ValnelorGlobals.Member"), sent first in every request, and the lists it keeps.
''' </summary>
Public Module ValnelorGlobals
    Public theApiUserName As String = SettingReader.Read("ValnelorGlobals.theApiUserName", "")
    Public theApiPass As String = SettingReader.Read("ValnelorGlobals.theApiPass", "")
    Public theCcyCode As String = SettingReader.Read("ValnelorGlobals.theCcyCode", "")
    Public theGetAvailability_Url As String = SettingReader.Read("ValnelorGlobals.theGetAvailability_Url", "http://127.0.0.1:8765/valnelor/availability")
    ''' <summary>All terminals (from CityTerminals.txt), and the destinations of the last origin.</summary>
    Public Terminals As TravelModule.Terminal()
    Public DestinTerminals As TravelModule.Terminal()
    ''' <summary>The bus companies, filled by GetCompanies; a search names a line's company from it.</summary>
    Public Companies As TravelModule.Company() = {}
End Module
End Namespace
