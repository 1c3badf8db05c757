Namespace Brirezo
''' <summary>
''' The receipt printer's state, with the timer that the main menu resets on every tap.
''' </summary>
Public Class PrintModule
    Public Enum PrintState
        Ready
    End Enum

    Public Delegate Sub PrintDelegate(state As PrintState)

    Public Shared PrintTimer As New Timers.Timer
    Public Shared CurrentState As PrintState
End Class
End Namespace
