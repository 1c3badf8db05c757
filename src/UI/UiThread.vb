Namespace Brirezo
''' <summary>
''' The dispatcher of the kiosk's UI thread, for work that worker threads and timers hand to the screens.
''' </summary>
Public Module UiThread
    Public ReadOnly Property MainDispatcher As Dispatcher
        Get
            Return System.Windows.Application.Current.Dispatcher
        End Get
    End Property
End Module
End Namespace
