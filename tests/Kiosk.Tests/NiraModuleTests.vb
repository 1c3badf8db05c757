Imports Brirezo.TravelModule

''' <summary>The query-style bus provider against the stand-in (stubs/servers/Nira.vb, data/nira.xml).</summary>
<Collection("server")>
Public Class NiraModuleTests
    ''' <summary>
    ''' Subscribes a handler to the shared DataRecieve event, calls GetDestinationTerminal and
    ''' unsubscribes again, returning what the last raise delivered, or Nothing if the event never
    ''' fired. The capture relies on the event being raised before the call returns. Removing the
    ''' handler keeps later tests, which share the static event, from writing into this closure. An
    ''' empty origin gives the list of origins and an origin code gives its destinations.
    ''' </summary>
    Private Shared Function Terminals(origin As String) As Terminal()
        Dim got As Terminal() = Nothing
        Dim h As NiraModule.DataRecieveEventHandler = Sub(t) got = t
        AddHandler NiraModule.DataRecieve, h
        NiraModule.GetDestinationTerminal(origin)
        RemoveHandler NiraModule.DataRecieve, h
        Return got
    End Function

    ''' <summary>
    ''' Reads the seat map of a travel on the THR to MHD route through DataRecieve_Fare, with the
    ''' same subscribe, call and unsubscribe steps. Later tests read seat status from it to see what
    ''' reservations and cancellations left behind.
    ''' </summary>
    Private Shared Function Fare(cd As String) As Travel
        Dim got As Travel
        Dim h As NiraModule.DataRecieve_FareEventHandler = Sub(t) got = t
        AddHandler NiraModule.DataRecieve_Fare, h
        NiraModule.GetFare(New Travel With {.MoveCode = cd, .OriginCode = "THR", .DestinCode = "MHD"})
        RemoveHandler NiraModule.DataRecieve_Fare, h
        Return got
    End Function

    ''' <summary>
    ''' Reserves the given seat numbers on travel 7001 for one passenger. Gender goes as the text
    ''' "1", and the seat map afterwards reports Gender.Male for the taken seat.
    ''' </summary>
    Private Shared Function Reserve(ParamArray seats As String()) As Travel
        Dim got As Travel
        Dim h As NiraModule.ReservedEventHandler = Sub(t) got = t
        AddHandler NiraModule.Reserved, h
        NiraModule.Reserve(New Travel With {.MoveCode = "7001", .OriginCode = "THR", .DestinCode = "MHD", .FullName = "Ali", .Mobile = "0912", .Gender = "1",
                                            .SelectedSeats = seats.Select(Function(s) New Seat With {.SeatNo = s}).ToArray()})
        RemoveHandler NiraModule.Reserved, h
        Return got
    End Function

    ''' <summary>
    ''' First throws when the seat number is not on the map, so a missing seat fails the test
    ''' instead of counting as taken.
    ''' </summary>
    Private Shared Function IsFree(t As Travel, seat As String) As Boolean
        Return t.Seats.First(Function(s) s.SeatNo = seat).Status = SeatStatus.Free
    End Function

    <Fact>
    Public Sub OriginsAndTheirDestinationsComeFromTheTerminalList()
        ' The empty origin also fills MySetting.OriginList, which the next asserts check holds the
        ' same three origins.
        Dim origins = Terminals("")
        Assert.Equal({"THR", "MHD", "ISF"}, origins.Select(Function(t) t.Abb))
        Assert.Equal("تهران", origins(0).CityName_Fa)
        Assert.Equal(3, MySetting.OriginList.Length)
        ' The destinations of THR leave THR itself out.
        Assert.Equal({"MHD", "ISF"}, Terminals("THR").Select(Function(t) t.Abb))
    End Sub

    <Fact>
    Public Sub SearchListsTheTravelsOfThatRouteAndDay()
        Dim got As Travel() = Nothing
        Dim h As NiraModule.DataRecieve_AvailibilityEventHandler = Sub(list) got = list
        AddHandler NiraModule.DataRecieve_Availibility, h
        ' NowDate is split as a yyyymmdd integer: 14030512 \ 10000 = 1403, 14030512 \ 100 Mod 100
        ' = 5, 14030512 Mod 100 = 12.
        NiraModule.GetAvailability(New TravelCondition With {.Origin = "THR", .Destin = "MHD", .Year = NowDate \ 10000, .Month = NowDate \ 100 Mod 100, .Day = NowDate Mod 100})
        RemoveHandler NiraModule.DataRecieve_Availibility, h
        Dim t = Assert.Single(got)
        Assert.Equal("7001", t.MoveCode)
        Assert.Equal(4500000UI, t.Price)
        ' Only the time of day is compared, because the date part follows the searched day.
        Assert.Equal(New TimeSpan(8, 30, 0), t.MoveTime.TimeOfDay)
    End Sub

    <Fact>
    Public Sub ReservationTakesTheSeats()
        ' On success Error is the empty string rather than Nothing, so it is compared with "" and
        ' not checked with Assert.Null.
        Dim r = Reserve("1", "2")
        Assert.Equal("", r.Error)
        Assert.NotEmpty(r.PNR)
        Assert.All(r.SelectedSeats, Sub(s) Assert.NotEmpty(s.TicketNo))
        ' The server keeps state for the whole collection, so each test reserves its own seats (1
        ' and 2 here, 4, then 5 to 7) and none of them sees another's reservation. Seat 3 is never
        ' taken and stays free.
        Dim f = Fare("7001")
        Assert.False(IsFree(f, "1"))
        Assert.True(IsFree(f, "3"))
        Assert.Equal(Gender.Male, f.Seats.First(Function(s) s.SeatNo = "1").Gender)
    End Sub

    <Fact>
    Public Sub BuyingConfirmsTheReservationAndDownloadsTheTicket()
        Dim r = Reserve("4")
        Dim got As Travel
        Dim h As NiraModule.BoughtEventHandler = Sub(t) got = t
        AddHandler NiraModule.Bought, h
        ' Status is set to Buy before the call, and the ticket number comes back as "NT" followed
        ' by the PNR.
        r.Status = TicketStatuse.Buy
        NiraModule.Buy(r)
        RemoveHandler NiraModule.Bought, h
        Assert.Equal("", got.Error)
        Assert.Equal("NT" & r.PNR, got.TicketNo)
        Assert.Equal("Ali", got.FullName)
        Assert.Equal(4500000UI, got.Price)
    End Sub

    <Fact>
    Public Sub CancelAndRefundFreeTheSeats()
        Dim got As Travel
        Dim h As NiraModule.CanceledEventHandler = Sub(t) got = t
        AddHandler NiraModule.Canceled, h
        ' The handler stays subscribed across both calls, so got first holds the result of Refund
        ' and is then overwritten by the result of the Change_Status cancel.
        Dim r = Reserve("5", "6")
        NiraModule.Refund(r)
        Assert.Equal("", got.Error)
        Dim r2 = Reserve("7")
        r2.Status = TicketStatuse.Cancel
        NiraModule.Change_Status(r2)
        RemoveHandler NiraModule.Canceled, h
        Assert.Equal("", got.Error)
        Dim f = Fare("7001")
        ' All three seats are free again after the refund and the cancel.
        Assert.True({"5", "6", "7"}.All(Function(s) IsFree(f, s)))
    End Sub

    <Fact>
    Public Sub CancelThatCannotReachTheServerIsReportedOnce()
        ' The counter shows how many times Canceled is raised when the request fails, and the test
        ' expects exactly one raise.
        Dim count = 0
        Dim got As Travel
        Dim h As NiraModule.CanceledEventHandler = Sub(t)
                                                      count += 1
                                                      got = t
                                                  End Sub
        Dim saved = MySetting.NET_Location
        ' Nothing listens on port 1 of the loopback address, so the request cannot connect. The
        ' saved address is put back before the asserts so later tests reach the real server.
        MySetting.NET_Location = "http://127.0.0.1:1/?q="
        AddHandler NiraModule.Canceled, h
        NiraModule.Change_Status(New Travel With {.PNR = "5100", .Status = TicketStatuse.Cancel})
        RemoveHandler NiraModule.Canceled, h
        MySetting.NET_Location = saved
        Assert.Equal(1, count)
        Assert.NotEmpty(got.Error)
    End Sub

    <Fact>
    Public Sub TicketCodeFindsTheTicketAndItsPrintData()
        Dim info As Travel, print As Travel
        Dim h1 As NiraModule.TicketDataRecieveEventHandler = Sub(t) info = t
        Dim h2 As NiraModule.TicketPrintDataRecieveEventHandler = Sub(t) print = t
        AddHandler NiraModule.TicketDataRecieve, h1
        AddHandler NiraModule.TicketPrintDataRecieve, h2
        NiraModule.GetTicketInfo(New Travel With {.PNR = "5100", .OriginCode = "THR"})
        ' Order matters here: GetTicketPrintData is given the Travel that TicketDataRecieve
        ' delivered, so info has to be filled by the first call.
        NiraModule.GetTicketPrintData(info)
        RemoveHandler NiraModule.TicketDataRecieve, h1
        RemoveHandler NiraModule.TicketPrintDataRecieve, h2
        Assert.Equal("", info.Error)
        Assert.Equal("NT5100", info.TicketNo)
        Assert.Equal("8", Assert.Single(info.SelectedSeats).SeatNo)
        Assert.Equal("", print.Error)
        Assert.Equal("NT5100", print.TicketNo)
        Assert.Equal("Sara", print.FullName)
    End Sub

    <Fact>
    Public Sub UnknownTicketCodeGivesTheServersMessage()
        Dim info As Travel
        Dim h As NiraModule.TicketDataRecieveEventHandler = Sub(t) info = t
        AddHandler NiraModule.TicketDataRecieve, h
        NiraModule.GetTicketInfo(New Travel With {.PNR = "999", .OriginCode = "THR"})
        RemoveHandler NiraModule.TicketDataRecieve, h
        ' The server's message comes through with a vbNewLine in front of it.
        Assert.Equal(vbNewLine & "no such ticket", info.Error)
    End Sub
End Class
