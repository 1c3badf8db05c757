Imports Brirezo.TravelModule

''' <summary>The SOAP bus provider against the stand-in (stubs/servers/Valnelor.vb, data/valnelor.xml).</summary>
<Collection("server")>
Public Class ValnelorModuleTests
    ''' <summary>
    ''' Searches through GetAvailability_old with the date split from NowDate as yyyymmdd. The
    ''' lambda is typed loosely and converted to the event's delegate type.
    ''' </summary>
    Private Shared Function Search(origin As String, destin As String) As Travel()
        Dim got As Travel() = Nothing
        Dim h = Sub(t As Travel()) got = t
        AddHandler ValnelorModule.DataRecieve_Availibility, h
        ValnelorModule.GetAvailability_old(New TravelCondition With {.Origin = origin, .Destin = destin, .Year = NowDate \ 10000, .Month = NowDate \ 100 Mod 100, .Day = NowDate Mod 100})
        RemoveHandler ValnelorModule.DataRecieve_Availibility, h
        Return got
    End Function

    ''' <summary>
    ''' Reads the seat map of service 301 for company token C1, which later asserts use to check
    ''' seat status.
    ''' </summary>
    Private Shared Function SeatMap() As Travel
        Dim got As Travel
        Dim h = Sub(t As Travel) got = t
        AddHandler ValnelorModule.DataRecieve_Fare, h
        ValnelorModule.GetFare(New Travel With {.MoveCode = "301", .CoToken = "C1"})
        RemoveHandler ValnelorModule.DataRecieve_Fare, h
        Return got
    End Function

    ''' <summary>
    ''' Unlike the other bus provider, each seat carries its own Gender here.
    ''' </summary>
    Private Shared Function Reserve(ParamArray seats As Seat()) As Travel
        Dim got As Travel
        Dim h = Sub(t As Travel) got = t
        AddHandler ValnelorModule.Reserved, h
        ValnelorModule.Reserve(New Travel With {.MoveCode = "301", .CoToken = "C1", .Mobile = "0912", .FullName = "Ali", .SelectedSeats = seats})
        RemoveHandler ValnelorModule.Reserved, h
        Return got
    End Function

    Private Shared Function Sold(t As Travel, seat As String) As Boolean
        Return t.Seats.First(Function(s) s.SeatNo = seat).Status = SeatStatus.Sold
    End Function

    <Fact>
    Public Sub CompaniesAreListedAndKeptForTheSearch()
        ' GetCompanies returns the list and also stores it in Companies, whose second entry, Seir
        ' then Safar, has GroupID G2.
        Dim got As Company() = ValnelorModule.GetCompanies()
        Assert.Equal({"Seir", "Safar"}, got.Select(Function(c) c.Name))
        Assert.Equal("G2", Companies(1).GroupID)
    End Sub

    <Fact>
    Public Sub SearchListsTheServicesAndNamesTheirCompany()
        ' Called first so the stored company list is filled before the search, which names each
        ' service's company from it (LineCoCode G2).
        ValnelorModule.GetCompanies()
        Dim got = Search("1", "2")
        Assert.Equal({"301", "302"}, got.Select(Function(t) t.MoveCode))
        Assert.Equal("G2", got(1).LineCoCode)
        Assert.Equal(2, got(1).Capacity)
        ' A route with no services gives a single item that carries the error, not an empty array.
        Assert.Equal("no route between these cities", Assert.Single(Search("2", "3")).Error)
    End Sub

    <Fact>
    Public Sub ReservationTakesTheSeats()
        Dim r = Reserve(New Seat With {.SeatNo = "1", .Gender = Gender.Male}, New Seat With {.SeatNo = "2", .Gender = Gender.Female})
        Assert.Equal("", r.Error)
        Assert.NotEmpty(r.VerifyID)
        ' Two seats cost 7000000, 3500000 each, the same price the reprinted ticket shows below.
        Assert.Equal(7000000, r.TPrice)
        Dim map = SeatMap()
        ' Seat 8 shows as sold even though this test never reserved it.
        Assert.True(Sold(map, "1") AndAlso Sold(map, "2") AndAlso Sold(map, "8"))
        Assert.False(Sold(map, "3"))
        Assert.Equal(Gender.Female, map.Seats.First(Function(s) s.SeatNo = "2").Gender)
    End Sub

    <Fact>
    Public Sub PaidReservationGetsItsTicketNumber()
        Dim r = Reserve(New Seat With {.SeatNo = "4", .Gender = Gender.Male})
        ' The POS result is attached before Buy, which verifies the sale.
        r.PaymentData = New Brirezo.POS.POS.POSResponseData With {.RRN = "R1", .TerminalID = "5501"}
        Dim got As Travel
        Dim h = Sub(t As Travel) got = t
        AddHandler ValnelorModule.Bought, h
        ValnelorModule.Buy(r)
        RemoveHandler ValnelorModule.Bought, h
        Assert.Equal("", got.Error)
        Assert.Equal(r.VerifyID, got.PNR)
        ' The PNR is the VerifyID, and the ticket number swaps its first character for T: for
        ' example, V123 gives T123.
        Assert.Equal("T" & r.VerifyID.Substring(1), got.TicketNo)

        ' SaleVerify returns its result directly. An unknown VerifyID gives an error that ends
        ' with the server's message.
        r.VerifyID = "V0"
        Assert.EndsWith("no such reservation", ValnelorModule.SaleVerify(r).Error)
    End Sub

    <Fact>
    Public Sub SmsReservationIsFoundByTheCodeTheTicketPageSetsAndSold()
        Dim found As Travel
        Dim h = Sub(t As Travel) found = t
        AddHandler ValnelorModule.SMSTicketDataRecieve, h
        ' The reservation is found by ReserveNo, the code the ticket page sets.
        ValnelorModule.GetSMSReserveInfo(New Travel With {.ReserveNo = "4455"})
        RemoveHandler ValnelorModule.SMSTicketDataRecieve, h
        Assert.Equal("", found.Error)
        Assert.Equal("Neda", found.FullName)
        Assert.Equal({"3", "4"}, found.SelectedSeats.Select(Function(s) s.SeatNo))
        Assert.Equal(2000000UI, found.Price)

        Dim sold As Travel
        Dim h2 = Sub(t As Travel) sold = t
        AddHandler ValnelorModule.SMSTicketReserved, h2
        ' The found Travel is sold as it is, and the result arrives through SMSTicketReserved with
        ' the reservation's VerifyID.
        ValnelorModule.SaleSMSReserve(found)
        RemoveHandler ValnelorModule.SMSTicketReserved, h2
        Assert.Equal("V900", sold.VerifyID)
        Assert.Equal(2000000UI, sold.Price)
    End Sub

    <Fact>
    Public Sub InternetTicketIsReprintedUpToThePackageLimit()
        Dim got As Travel
        Dim h = Sub(t As Travel) got = t
        AddHandler ValnelorModule.TicketPrintDataRecieve, h
        ' Allows one print. The first GetTicketInfo prints with PrintNo 1, the second goes past
        ' the limit, and the setting is put back to 0 afterwards.
        thePackage.PrintNo = 1
        ValnelorModule.GetTicketInfo(New Travel With {.TicketNo = "T901", .Mobile = "09122220000", .CoToken = "C1"})
        Assert.Equal("", got.Error)
        Assert.Equal("Omid", got.FullName)
        Assert.Equal(1, got.PrintNo)
        Assert.Equal(3500000UI, got.Price)
        ValnelorModule.GetTicketInfo(New Travel With {.TicketNo = "T901", .Mobile = "09122220000", .CoToken = "C1"})
        thePackage.PrintNo = 0
        RemoveHandler ValnelorModule.TicketPrintDataRecieve, h
        ' got now holds the second call's result, whose error starts with the limit message.
        Assert.StartsWith("پایان زمان و تعداد چاپ مجاز بلیط!", got.Error)
    End Sub
End Class
