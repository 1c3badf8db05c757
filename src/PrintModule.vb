Namespace Brirezo
''' <summary>
''' The receipt printer's state, with the timer and the dispatcher that the main menu resets on every tap.
''' </summary>
Public Class PrintModule
    Public Enum PrintState
        Ready
    End Enum

    Public Delegate Sub PrintDelegate(state As PrintState)

    Public Shared PrintTimer As New Timers.Timer
    Public Shared CurrentState As PrintState

    Public Shared ReadOnly Property PrintDispatcher As System.Windows.Threading.Dispatcher
        Get
            Return System.Windows.Application.Current.Dispatcher
        End Get
    End Property
End Class
End Namespace
