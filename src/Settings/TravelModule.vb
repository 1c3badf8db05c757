Namespace Brirezo
''' <summary>
''' The REST bus provider's part of TravelModule (Brirezo724Module): its server and sign-in, from
''' appSettings "TravelModule.Member", the cities it last read, and the names of its settings.
''' </summary>
Partial Public Class TravelModule
    Public Shared Server As String = SettingReader.Read("TravelModule.Server", "http://127.0.0.1:8765/brirezo724/")
    Public Shared UserName As String = SettingReader.Read("TravelModule.UserName", "")
    Public Shared PassWord As String = SettingReader.Read("TravelModule.PassWord", "")
    Public Shared Cities As Terminal()

    ''' <summary>The names of the settings that Settings.Read reads (URLs, HTTP verbs, JSON field names, messages).</summary>
    Public Enum SettingIndex
        [And]
        AuthenticateUrl
        Authenticateation
        Authentication
        AvailibilityUrl
        Capacity
        Chair
        CitiesUrl
        City
        CityCode
        CityNameEn
        CloseQuotes
        CloseXmlHeader
        CoName
        Code
        Description
        Destination
        Discount
        EmptySeat
        [Error]
        Fee
        GetRoutesUrl
        HTTPMethod
        Header
        HeaderContentType
        Id
        Line
        LineCode
        Method
        MoveCode
        MoveTime
        Name
        NameEn
        NameFa
        Origin
        Password
        PishahadSeatsFemale
        PishahadSeatsMale
        RouteCode
        SeatNumber
        Seats
        SessionId
        Status
        TicketBuy
        VehicleTypeName
        VerificationFailed
        VerifyMoveUrl
        X
        XmlHeader
        Y
    End Enum
End Class
End Namespace
