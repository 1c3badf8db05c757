Imports Brirezo.MelriLioModule

''' <summary>The MelriLio hospital jobs, through MelriLioModule against the stand-in service.</summary>
<Collection("server")>
Public Class MelriLioTests
    ''' <summary>The tiles are the service's paraclinics that the kiosk's list file names, after its two fixed tiles; every service row is dumped.</summary>
    <Fact>
    Public Sub ParaclinicTilesAreTheOnesTheListFileNames()
        Dim tiles = New MelriLioModule().CashLessListFullParaclini()
        Assert.Equal({-1, -2, 11, 12}, tiles.Select(Function(t) t.ID))
        Assert.Equal("آزمایشگاه", tiles(2).Topic)
        Dim dump = IO.File.ReadAllLines(AppDomain.CurrentDomain.BaseDirectory & "CashLessListFullParaclini1.text")
        Assert.Equal({"11" & vbTab & "آزمایشگاه", "12" & vbTab & "رادیولوژی", "13" & vbTab & "سونوگرافی"}, dump)
    End Sub

    <Fact>
    Public Sub InventoriesAreTheOnesTheCodeFileNames()
        Dim inventories = New MelriLioModule().CashLessListFullInventory()
        Assert.Equal({21}, inventories.Select(Function(t) t.ID))
        Assert.Equal("داروخانه سرپایی", inventories(0).Topic)
    End Sub

    <Fact>
    Public Sub InsurersComeFromTheService()
        Dim insurers = New MelriLioModule().CashLessListFullInsurace()
        Assert.Equal({1, 2}, insurers.Select(Function(t) t.ID))
        Assert.Null(insurers(0).Error)
    End Sub

    ''' <summary>A paraclinic tile with no one awaiting payment reports one error item through the event.</summary>
    <Fact>
    Public Sub EmptyPatientListIsReportedAsOneErrorItem()
        Dim tp As New MelriLioModule
        Dim got As Patient() = Nothing
        AddHandler tp.PatientsDataRecieved, Sub(p) got = p
        tp.svc_GetParaclinic_SearchStreamsFromFile(New SearchCondition With {.Paraclinic_InventoryID = 13, .FromDate = 14030101, .ToDate = 14031230})
        Assert.Single(got)
        Assert.Contains("بیماری واجد شرایط یافت نشد.", got(0).Error)
    End Sub

    ''' <summary>The payment after the POS goes to the AddPayment of the patient's list; the reception is then paid, so a second one fails.</summary>
    <Fact>
    Public Sub PaymentIsRecordedOnceWithTheServicesAnswer()
        Dim tp As New MelriLioModule
        Dim sent As New List(Of Patient)
        AddHandler tp.PatientPaymentDataSend, Sub(p) sent.Add(p)
        Dim pat As New Patient With {.ReceptionCode = "5003", .Inquirycode = "5003", .ENDRate = 300000, .ServiceType = ServiceType.Paraclinic,
            .Raise = True, .PaymentData = New POS.POS.POSResponseData With {.CardNumber = "603799******1234", .RRN = "1"}}
        tp.tp1_Start(pat)
        tp.tp1_Start(pat)
        Assert.Null(sent(0).Error)
        Assert.False(String.IsNullOrEmpty(sent(0).Res))
        Assert.True(sent(0).Raise)
        Assert.Contains("no unpaid reception 5003", sent(1).Error)
    End Sub

    ''' <summary>
    ''' The patient searches step their start back by the configured hours (PreHour), which can cross midnight into
    ''' the day before the start date (PreDate, with the 33-year leap cycle of IsLeap): one row per branch.
    ''' </summary>
    <Theory>
    <InlineData(14020815, 14020814)>
    <InlineData(14020801, 14020730)>
    <InlineData(14020501, 14020431)>
    <InlineData(14030101, 14021229)>
    <InlineData(14040101, 14031230)>
    Public Sub PreDateStepsBackOnePersianDay(today As Integer, dayBefore As Integer)
        Assert.Equal(dayBefore, CInt(New MelriLioModule().PreDate(today)))
    End Sub

    <Fact>
    Public Sub PreHourMovesTheStartToTheDayBeforeOnlyPastMidnight()
        Dim tp As New MelriLioModule
        Dim fromDate As Integer = 14020815, time As Integer = 1100
        tp.PreHour(fromDate, time, 300)
        Assert.Equal((14020815, 800), (fromDate, time))
        time = 130
        tp.PreHour(fromDate, time, 300)
        Assert.Equal((14020814, 2230), (fromDate, time))
    End Sub
End Class
