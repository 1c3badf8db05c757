''' <summary>
''' The MelriLio patient searches step their start back by the configured hours (PreHour), which can
''' cross midnight into the day before today (PreDate, with the 33-year leap cycle of IsLeap).
''' </summary>
Public Class MelriLioModuleTests
    Private ReadOnly TP As New MelriLioModule

    <Theory>
    <InlineData(14020815, 14020814)>
    <InlineData(14020801, 14020730)>
    <InlineData(14020501, 14020431)>
    <InlineData(14030101, 14021229)>
    <InlineData(14040101, 14031230)>
    Public Sub PreDateStepsBackOnePersianDay(today As Integer, dayBefore As Integer)
        Assert.Equal(dayBefore, CInt(TP.PreDate(today)))
    End Sub

    <Fact>
    Public Sub PreHourMovesTheStartToTheDayBeforeTodayOnlyPastMidnight()
        Dim fromDate As Integer = 14020815, time As Integer = 1100
        TP.PreHour(fromDate, time, 300)
        Assert.Equal((14020815, 800), (fromDate, time))
        time = 130
        TP.PreHour(fromDate, time, 300)
        Assert.Equal((CInt(TP.PreDate(NowDate)), 2230), (fromDate, time))
    End Sub
End Class
