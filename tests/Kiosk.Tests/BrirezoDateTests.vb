Public Class BrirezoDateTests
    ''' <summary>The main menu searches one day by the Shamsi date without its slashes (yyyymmdd, as the modules' dates) and the time "HH:mm".</summary>
    <Fact>
    Public Sub ShamsiDayOfTheMenuSearch()
        Dim d = Brirezo_Date.Now(0)
        Assert.Equal(CStr(GeneralModule.NowDate), d.Shamsi.Replace("/", ""))
        Assert.Matches("^\d{4}/\d\d/\d\d$", d.Shamsi)
        Assert.Matches("^\d\d:\d\d$", d.Time)
        Assert.Equal(Date.Today.AddDays(1), Brirezo_Date.Now(1).Gregorian.Date)
    End Sub
End Class
