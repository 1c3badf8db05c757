Namespace Brirezo
''' <summary>
''' Helpers the modules call unqualified: the error text and the clock values of the hospital searches.
''' </summary>
Partial Public Module GeneralModule

    ''' <summary>
    ''' Where an exception was thrown: the method and line of the first stack frame that has a line
    ''' (a line exists only when symbol files are deployed), after the caller's code and text when given.
    ''' </summary>
    Public Function GetErrorMessage(ex As Exception, code As Integer, text As String) As String
        Dim where As String = ""
        Dim st As New StackTrace(ex, True)
        For i As Integer = 0 To st.FrameCount - 1
            Dim frame As StackFrame = st.GetFrame(i)
            If frame.GetMethod() Is Nothing Then Continue For
            If where = "" Then where = frame.GetMethod().Name
            If frame.GetFileLineNumber() > 0 Then
                where = frame.GetMethod().Name & " : " & frame.GetFileLineNumber()
                Exit For
            End If
        Next
        Return If(code <> 0, code & " ", "") & text & where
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
