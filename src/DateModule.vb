Namespace Brirezo
''' <summary>
''' Persian (solar hijri) calendar helpers for the date screen, on System.Globalization.PersianCalendar.
''' Dates go as yyyymmdd integers of the Persian calendar; weekdays count from Saturday.
''' </summary>
Public Module DateModule
    Private ReadOnly Persian As New PersianCalendar

    ''' <summary>The Persian date yyyymmdd (0 = today) with its month's name and length and its weekday.</summary>
    Public Function GetFarsiDate(yyyymmdd As Integer) As DateInfo
        If yyyymmdd = 0 Then yyyymmdd = NowDate
        Dim info As New DateInfo With {.Year = yyyymmdd \ 10000, .Month = yyyymmdd \ 100 Mod 100, .FirstDay = yyyymmdd Mod 100}
        Dim day As Date = Persian.ToDateTime(info.Year, info.Month, info.FirstDay, 0, 0, 0, 0)
        info.FarsiDate = info.Year.ToString("0000") & "/" & info.Month.ToString("00") & "/" & info.FirstDay.ToString("00")
        info.DayOfWeek = (day.DayOfWeek + 1) Mod 7
        info.MonthName = ArraySadeySmall()(info.Month - 1)
        info.DayofMonth = Persian.GetDaysInMonth(info.Year, info.Month)
        Return info
    End Function

    ''' <summary>The twelve Persian month names.</summary>
    Public Function ArraySadeySmall() As String()
        Return {"فروردین", "اردیبهشت", "خرداد", "تیر", "مرداد", "شهریور", "مهر", "آبان", "آذر", "دی", "بهمن", "اسفند"}
    End Function

    ''' <summary>The seven weekday abbreviations, from Saturday.</summary>
    Public Function ArraySadeyAbrivation7() As String()
        Return {"ش", "ی", "د", "س", "چ", "پ", "ج"}
    End Function

    ''' <summary>The twelve Gregorian month names.</summary>
    Public Function Month_En_Names() As String()
        Return CultureInfo.InvariantCulture.DateTimeFormat.MonthNames.Take(12).ToArray()
    End Function
End Module

''' <summary>A Persian date as the date screen draws its month.</summary>
Public Class DateInfo
    ''' <summary>"yyyy/mm/dd"</summary>
    Public FarsiDate As String
    ''' <summary>The day of the month.</summary>
    Public FirstDay As Integer
    ''' <summary>The weekday of that day, Saturday = 0.</summary>
    Public DayOfWeek As Integer
    Public MonthName As String
    Public Year As Integer
    Public Month As Integer
    ''' <summary>The number of days in the month.</summary>
    Public DayofMonth As Integer
End Class
End Namespace
