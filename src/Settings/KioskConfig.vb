Namespace Brirezo
''' <summary>
''' The kiosk's kind and the kind of travel it sells (settings "KioskConfig.Member").
''' </summary>
Public Class KioskConfig
    Public Shared TravelType As TravelEnum = SettingReader.Read("KioskConfig.TravelType", TravelEnum.Bus)
    Public Shared KioskKind As KioskKinds = SettingReader.Read("KioskConfig.KioskKind", KioskKinds.Ticket)
End Class

Public Enum TravelEnum
    Flight
    Train
    Bus
    SHIP
    BOAT
End Enum

''' <summary>
''' Ticket is the kiosk that neither takes clinic bills nor runs as a demo: the ticket flow's Else branches.
''' </summary>
Public Enum KioskKinds
    Ticket
    Clinic
    Demo
End Enum
End Namespace
