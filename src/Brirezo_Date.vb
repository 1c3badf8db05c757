Namespace Brirezo
''' <summary>
''' A moment in both calendars, as the main menu's searches use it: the Gregorian date, the Shamsi
''' (Persian) date "yyyy/MM/dd" and the time "HH:mm".
''' </summary>
Public Class Brirezo_Date
    Public Gregorian As Date
    Public Shamsi As String
    Public Time As String

    ''' <summary>The current moment moved by the given number of days.</summary>
    Public Shared Function Now(days As Integer) As Brirezo_Date
        Dim d = DateTime.Now.AddDays(days)
        Dim pc As New PersianCalendar()
        Return New Brirezo_Date With {
            .Gregorian = d,
            .Shamsi = pc.GetYear(d).ToString("0000") & "/" & pc.GetMonth(d).ToString("00") & "/" & pc.GetDayOfMonth(d).ToString("00"),
            .Time = d.ToString("HH:mm", CultureInfo.InvariantCulture)}
    End Function
End Class
End Namespace
