Namespace Brirezo
''' <summary>
''' Helpers the modules call unqualified: the error line and the clock values of the hospital searches.
''' </summary>
Partial Public Module GeneralModule

    ''' <summary>The error-line helper under the name the hospital modules call: ErrorLogger.GetErrorLine.</summary>
    Public Function GetErrorMessage(ex As Exception, defaultLine As Integer, prefix As String) As String
        Return ErrorLogger.GetErrorLine(ex, defaultLine, prefix)
    End Function

    ''' <summary>Today's Persian date as yyyymmdd.</summary>
    Public ReadOnly Property NowDate As Integer
        Get
            Dim pc As New Globalization.PersianCalendar
            Dim d As Date = Date.Now
            Return pc.GetYear(d) * 10000 + pc.GetMonth(d) * 100 + pc.GetDayOfMonth(d)
        End Get
    End Property

    ''' <summary>The time of day as hhmm.</summary>
    Public ReadOnly Property NowTime As Integer
        Get
            Return Date.Now.Hour * 100 + Date.Now.Minute
        End Get
    End Property

End Module
End Namespace
