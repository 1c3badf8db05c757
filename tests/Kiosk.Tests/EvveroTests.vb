Imports Brirezo.MelriLioModule

''' <summary>The Evvero hospital jobs, through EvveroModule against the stand-in services.</summary>
<Collection("server")>
Public Class EvveroTests
    ''' <summary>The tiles are the service's paraclinics that the definition list names; Paraclinic-1.txt gets them all.</summary>
    <Fact>
    Public Sub ParaclinicTilesAreTheOnesTheDefinitionListNames()
        Dim tiles = New EvveroModule().CashLessListFullParaclinic()
        Assert.Equal({31, 33}, tiles.Select(Function(t) t.ID))
        Assert.Equal("فیزیوتراپی", tiles(1).Topic)
        Assert.Equal(3, IO.File.ReadAllLines(AppDomain.CurrentDomain.BaseDirectory & "Paraclinic-1.txt").Length)
    End Sub

    Private Shared Function Lookup(start As Action(Of EvveroModule)) As Patient
        Dim ra As New EvveroModule
        Dim got As Patient = Nothing
        AddHandler ra.PatientDataRecieved, Sub(p) got = p
        start(ra)
        Return got
    End Function

    ''' <summary>A list tile's patient comes with the encounter that still has an amount to pay.</summary>
    <Fact>
    Public Sub PatientOfATileComesWithTheEncounterLeftToPay()
        Dim p = Lookup(Sub(ra) ra.GetPatient("7002"))
        Assert.Null(p.Error)
        Assert.Equal("9003", p.ReceptionCode)
        Assert.Equal(250000, p.ENDRate)
        Assert.Equal("مریم", p.FirstName)
    End Sub

    <Fact>
    Public Sub NationalCodeFindsThePatient()
        Dim p = Lookup(Sub(ra) ra.ReadInputCode("0087654321"))
        Assert.Equal("7002", p.PatientCode)
        Assert.Equal("9003", p.ReceptionCode)
    End Sub

    <Fact>
    Public Sub UnknownBarcodeIsReportedAsError()
        Assert.Equal("7002", Lookup(Sub(ra) ra.ReadBarcode("9003")).PatientCode)
        Assert.Equal("patient not found", Lookup(Sub(ra) ra.ReadBarcode("1234")).Error)
    End Sub

    ''' <summary>A scanned visit is the one billed: a paid one has nothing left to pay, though its patient has another visit to pay.</summary>
    <Fact>
    Public Sub ScannedPaidVisitHasNothingToPay()
        Assert.Equal("لیست داده خالی بود.", Lookup(Sub(ra) ra.ReadBarcode("9002")).Error)
    End Sub

    ''' <summary>The payment after the POS is recorded once: the encounter is then paid, so a second one fails.</summary>
    <Fact>
    Public Sub PaymentIsRecordedOnce()
        Dim ra As New EvveroModule
        Dim sent As New List(Of Patient)
        AddHandler ra.PatientPaymentDataSend, Sub(p) sent.Add(p)
        Dim pat As New Patient With {.PatientCode = "7001", .ReceptionCode = "9001", .ENDRate = 180000, .Raise = True,
            .PaymentData = New POS.POS.POSResponseData With {.Amount = 180000, .RRN = "445566", .CardNumber = "603799******1234"}}
        ra.ra1_Start(pat)
        ra.ra1_Start(pat)
        Assert.Null(sent(0).Error)
        Assert.Equal("1", sent(0).Res)
        Assert.Equal("no unpaid encounter 9001", sent(1).Error)
    End Sub
End Class
