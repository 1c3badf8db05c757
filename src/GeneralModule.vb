Namespace Brirezo
''' <summary>
''' Helpers the modules call unqualified: the error text and the clock values of the hospital searches.
''' </summary>
Partial Public Module GeneralModule

    ''' <summary>
    ''' Where an exception was thrown, after the prefix: the method and line of the first stack frame that
    ''' has a line (lines exist only when symbol files are deployed), else the first method and the default line.
    ''' </summary>
    Public Function GetErrorMessage(ex As Exception, defaultLine As Integer, prefix As String) As String
        Dim method As String = ""
        Dim line As Integer = defaultLine
        For Each frame As StackFrame In If(New StackTrace(ex, True).GetFrames(), {})
            If method = "" AndAlso frame.GetMethod() IsNot Nothing Then method = frame.GetMethod().Name
            If frame.GetFileLineNumber() > 0 Then
                method = frame.GetMethod().Name
                line = frame.GetFileLineNumber()
                Exit For
            End If
        Next
        Return prefix & method & " : " & line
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
