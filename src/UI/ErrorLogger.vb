Namespace Brirezo
''' <summary>
''' Writes an exception to the kiosk's log through MainWindow.MsgShow, shown on screen or not.
''' </summary>
Public Class ErrorLogger
    Public Shared Sub Log(ex As Exception, show As Boolean)
        MainWindow.MsgShow(ex.Source & ": " & ex.Message, show, MsgBoxStyle.Exclamation, "", GetErrorLine(ex, 0, ""))
    End Sub

    ''' <summary>
    ''' The source line where the exception was thrown (when the build carries line numbers), else the given default.
    ''' </summary>
    Public Shared Function GetErrorLine(ex As Exception, defaultLine As Integer, prefix As String) As Integer
        Dim trace = New StackTrace(ex, True)
        For Each frame In If(trace.GetFrames(), {})
            If frame.GetFileLineNumber() > 0 Then Return frame.GetFileLineNumber()
        Next
        Return defaultLine
    End Function
End Class
End Namespace
