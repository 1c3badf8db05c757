Public Class DateModuleTests
    ''' <summary>The date screen draws 1 Farvardin 1403 (Wednesday 20 March 2024) in the Wednesday column of a 31-day month.</summary>
    <Fact>
    Public Sub MonthGridOfAPersianDate()
        Dim info = DateModule.GetFarsiDate(14030101)
        Assert.Equal("1403/01/01", info.FarsiDate)
        Assert.Equal(4, info.DayOfWeek)
        Assert.Equal(31, info.DayofMonth)
        Assert.Equal(DateModule.ArraySadeySmall()(0), info.MonthName)
    End Sub
End Class
