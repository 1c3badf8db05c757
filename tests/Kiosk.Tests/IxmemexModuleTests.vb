Imports Brirezo.TravelModule

''' <summary>
''' The ship-ticket provider on both its back ends, the Zennetro service and the JSP service, against
''' the stand-ins (stubs/servers/Garmevel.vb and Ixmemex.vb).
''' </summary>
<Collection("server")>
Public Class IxmemexModuleTests
    ''' <summary>
    ''' Each helper sets the Shared XMLSERVER before calling. A later direct module call, such as
    ''' GetPersonalInfo, uses whichever server the last helper set. The handler is attached only for
    ''' that one call, so the event must fire before the call returns.
    ''' </summary>
    Private Shared Function Terminals(server As Config.ServerType, origin As String) As Terminal()
        Config.appconfig.XMLSERVER = server
        Dim got As Terminal() = Nothing
        Dim h = Sub(t As Terminal()) got = t
        AddHandler IxmemexModule.DataRecieve, h
        IxmemexModule.GetDestinationTerminal(origin)
        RemoveHandler IxmemexModule.DataRecieve, h
        Return got
    End Function

    Private Shared Function Search(server As Config.ServerType, origin As String, destin As String) As Travel()
        Config.appconfig.XMLSERVER = server
        Dim got As Travel() = Nothing
        Dim h = Sub(t As Travel()) got = t
        AddHandler IxmemexModule.DataRecieve_Availibility, h
        IxmemexModule.GetAvailability(New TravelCondition With {.Origin = origin, .Destin = destin})
        RemoveHandler IxmemexModule.DataRecieve_Availibility, h
        Return got
    End Function

    ''' <summary>
    ''' Replaces the travel's SelectedSeats with one passenger per national code, with fixed names
    ''' and age 30. The travel object itself is changed, so a test that reuses it sees the new
    ''' seats.
    ''' </summary>
    Private Shared Function Reserve(server As Config.ServerType, travel As Travel, ParamArray codes As String()) As Travel
        Config.appconfig.XMLSERVER = server
        Dim got As Travel
        Dim h = Sub(t As Travel) got = t
        AddHandler IxmemexModule.Reserved, h
        travel.SelectedSeats = codes.Select(Function(c) New Seat With {.FirstName = "A", .LastName = "B", .MelliCode = c, .Age = 30}).ToArray()
        IxmemexModule.Reserve(travel)
        RemoveHandler IxmemexModule.Reserved, h
        Return got
    End Function

    ''' <summary>
    ''' Returns a fixed POS answer that a test attaches to a reservation before verifying or buying
    ''' it.
    ''' </summary>
    Private Shared Function Payment() As Brirezo.POS.POS.POSResponseData
        Return New Brirezo.POS.POS.POSResponseData With {.RRN = "R77", .TerminalID = "5501", .TraceNumber = "12", .CardNumber = "6037-9911-2233-4455",
                                                          .DateAndTime = "14040920101112000", .Amount = 900000}
    End Function

    <Fact>
    Public Sub ZennetroDestinationsAreTheKnownTerminalsBesideTheOrigin()
        ' Of the three configured terminals, only 21 comes back for origin 23. When the origin is
        ' the only configured terminal, no destination remains and the module reports
        ' Ixmemex_00011.
        Config.appconfig.TERMINALS = {New Terminal With {.CityCode = 21}, New Terminal With {.CityCode = 23}, New Terminal With {.CityCode = 1}}
        Dim got = Terminals(Config.ServerType.Zennetro, "23")
        Assert.Equal("Kish", Assert.Single(got).CityName_Fa)
        Assert.Equal(21, got(0).CityCode)
        Config.appconfig.TERMINALS = {New Terminal With {.CityCode = 22}}
        Assert.Equal("Ixmemex_00011", Assert.Single(Terminals(Config.ServerType.Zennetro, "22")).Error)
    End Sub

    <Fact>
    Public Sub JspDestinationsShakeHandsFirst()
        ' LineCoCode is cleared so the JSP path must shake hands again. The terminal list still
        ' comes back as Ixmemex_00011, but LineCoCode is now set. New Guid throws on text that is
        ' not in GUID form, so this line also checks that format.
        IxmemexModule.LineCoCode = Nothing
        Assert.Equal("Ixmemex_00011", Assert.Single(Terminals(Config.ServerType.JSP, "1")).Error)
        Assert.NotEqual(Guid.Empty, New Guid(IxmemexModule.LineCoCode))
    End Sub

    <Fact>
    Public Sub ZennetroSearchListsTodaysTravelsToTheDestination()
        ' From 1 to 21 there is exactly one travel, move 501 with 40 places. A destination with no
        ' travels gives an empty list rather than an error entry.
        Dim t = Assert.Single(Search(Config.ServerType.Zennetro, "1", "21"))
        Assert.Equal("501", t.MoveCode)
        Assert.Equal(40, t.Capacity)
        Assert.Empty(Search(Config.ServerType.Zennetro, "1", "22"))
    End Sub

    <Fact>
    Public Sub JspSearchGivesOneTravelPerShipTypeOnThePath()
        ' Called only for its side effect: the JSP search needs the handshake that fills
        ' LineCoCode.
        Terminals(Config.ServerType.JSP, "1")
        Dim got = Search(Config.ServerType.JSP, "1", "2")
        Assert.Equal({"Catamaran", "Ferry"}, got.Select(Function(t) t.Description))
        Assert.All(got, Sub(t) Assert.Equal(11, t.PathID))
    End Sub

    <Fact>
    Public Sub PassengerIsFoundByNationalCodeOnBothServers()
        Config.appconfig.XMLSERVER = Config.ServerType.Zennetro
        Dim z As Seat = IxmemexModule.GetPersonalInfo("0012345678")
        Assert.Equal({"Reza", "Karimi"}, {z.FirstName, z.LastName})
        ' The year is the date number divided by 10000. For example, 14040920 \ 10000 = 1404, and
        ' 1404 - 1370 = 34 is the expected age.
        Assert.Equal(Config.PersianToday \ 10000 - 1370, z.Age)
        Assert.Equal("کد ملی نادرست است", CType(IxmemexModule.GetPersonalInfo("12"), Seat).Error)

        Terminals(Config.ServerType.JSP, "1")
        Dim j As Seat = IxmemexModule.GetPersonalInfo("0098765432")
        ' A successful JSP lookup leaves Error as an empty string, not Nothing.
        Assert.Equal("", j.Error)
        Assert.Equal("Ahmadi", j.LastName)
        Assert.Equal("unknown national code", CType(IxmemexModule.GetPersonalInfo("0000000001"), Seat).Error)
    End Sub

    <Fact>
    Public Sub ZennetroReservationIssuesTicketsThatTheVerifyAccepts()
        ' Two passengers on move 502 cost 3000000 in total, and each seat must receive a ticket id
        ' other than 0.
        Dim r = Reserve(Config.ServerType.Zennetro, New Travel With {.MoveCode = "502"}, "0012345678", "0012345679")
        Assert.Equal("", r.Error)
        Assert.Equal(3000000, r.TPrice)
        Assert.All(r.SelectedSeats, Sub(s) Assert.NotEqual(0L, s.TicketID))
        r.PaymentData = Payment()
        Dim v = IxmemexModule.SaleVerify(r)
        Assert.Equal("", v.Error)
        ' Changing the first seat's ticket id to 1 makes the verify fail with Not_Found. This
        ' shows the verify checks the ids that the reservation issued.
        r.SelectedSeats(0).TicketID = 1
        Assert.Equal("Not_Found", IxmemexModule.SaleVerify(r).Error)
    End Sub

    <Fact>
    Public Sub JspTicketIsReservedConfirmedAndItsPlaceFreedByCancel()
        Terminals(Config.ServerType.JSP, "1")
        Dim ferry = Search(Config.ServerType.JSP, "1", "2").First(Function(t) t.Description = "Ferry")
        Dim r = Reserve(Config.ServerType.JSP, ferry, "0098765432")
        Assert.Equal("", r.Error)
        Assert.Equal(600000, r.TPrice)
        ' The ferry has room for only one passenger, so a second reservation on the same travel is
        ' refused. After SaleCancel, the same reservation succeeds, showing the place was freed.
        Assert.Equal("no free place", Reserve(Config.ServerType.JSP, ferry, "0098765433").Error)

        r.PaymentData = Payment()
        Dim bought As Travel
        Dim h = Sub(t As Travel) bought = t
        AddHandler IxmemexModule.Bought, h
        IxmemexModule.Buy(r)
        RemoveHandler IxmemexModule.Bought, h
        Assert.Equal("", bought.Error)
        ' The bought ticket number is "S" followed by the ticket id that the reservation gave.
        Assert.Equal("S" & r.SelectedSeats(0).TicketID, bought.SelectedSeats(0).TicketNo)

        IxmemexModule.SaleCancel(r)
        Assert.Equal("", Reserve(Config.ServerType.JSP, ferry, "0098765433").Error)
    End Sub

    <Fact>
    Public Sub ZennetroReservationBeyondThePlacesIsRefused()
        ' Three passengers on move 502 exceed its places and give Ixmemex_00016, while two
        ' passengers on the same move are accepted in another test.
        Assert.Equal("Ixmemex_00016", Reserve(Config.ServerType.Zennetro, New Travel With {.MoveCode = "502"}, "0012345678", "0012345679", "0012345670").Error)
    End Sub
End Class
