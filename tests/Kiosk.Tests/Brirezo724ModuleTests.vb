Imports Brirezo.TravelModule

''' <summary>
''' The REST bus provider against the stand-in (stubs/servers/Brirezo724.vb, data/brirezo724.xml), with the
''' kiosk's "Settings.*" keys.
''' </summary>
<Collection("server")>
Public Class Brirezo724ModuleTests
    ''' <summary>
    ''' Attaches a handler to the Shared DataRecieve event, makes the call and detaches it again.
    ''' The result is read right after GetDestinationTerminal returns, so this only works if the
    ''' module raises the event before that call returns; otherwise got stays Nothing. Removing the
    ''' handler stops later tests from filling this local.
    ''' </summary>
    Private Shared Function Terminals(origin As String) As Terminal()
        Dim got As Terminal() = Nothing
        Dim h = Sub(t As Terminal()) got = t
        AddHandler Brirezo724Module.DataRecieve, h
        Brirezo724Module.GetDestinationTerminal(origin)
        RemoveHandler Brirezo724Module.DataRecieve, h
        Return got
    End Function

    <Fact>
    Public Sub OriginsAreTheCitiesAndDestinationsTheirRoutes()
        ' An empty origin asks for the origin cities. A city code such as "11" asks for the
        ' destinations reachable from it.
        Dim origins = Terminals("")
        Assert.Equal({11, 12}, origins.Select(Function(t) t.CityCode))
        Assert.Equal("Tehran", origins(0).CityName_Fa)
        Assert.Equal("Shiraz", Assert.Single(Terminals("11")).CityName_En)
    End Sub

    <Fact>
    Public Sub TripSearchGivesTheRoutesTripsAndATripItsSeats()
        Dim trips As Travel() = Nothing, fare As Travel = Nothing
        Dim h = Sub(t As Travel()) trips = t
        Dim f = Sub(t As Travel) fare = t
        AddHandler Brirezo724Module.DataRecieve_Availibility, h
        AddHandler Brirezo724Module.DataRecieve_Fare, f
        ' The destination code comes from the route lookup of origin 11 rather than a fixed value,
        ' so the search uses whatever city that lookup returns.
        Dim destination = Terminals("11")(0).CityCode
        Brirezo724Module.GetAvailability(New TravelCondition With {.Origin = "11", .Destin = CStr(destination), .Year_En = 2025, .Month_En = 3, .Day_En = 7})
        ' GetFare takes the first trip of the search. That trip exists only if the availability
        ' event has already filled trips during GetAvailability.
        Brirezo724Module.GetFare(trips(0))
        RemoveHandler Brirezo724Module.DataRecieve_Availibility, h
        RemoveHandler Brirezo724Module.DataRecieve_Fare, f
        Assert.Equal({"701", "702"}, trips.Select(Function(t) t.MoveCode))
        Assert.Equal({"2025-03-07", "Line 31", "Shiraz"}, {trips(0).MoveDate, trips(0).LineCoName, trips(0).DestinName})
        Assert.Equal(New TimeSpan(8, 30, 0), trips(0).MoveTime.TimeOfDay)
        Assert.Equal(3500000UI, trips(0).Price)
        Assert.Equal(5US, trips(0).Capacity)
        ' With a capacity of 5, Seats(4) is the fifth and last seat of the zero-based list. It is
        ' sold to a female passenger, while seat index 2 is free.
        Assert.Equal(SeatStatus.Sold, fare.Seats(4).Status)
        Assert.Equal(Gender.Female, fare.Seats(4).Gender)
        Assert.Equal(SeatStatus.Free, fare.Seats(2).Status)
    End Sub
End Class
