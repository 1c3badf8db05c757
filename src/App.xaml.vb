Imports System.IO

Namespace Brirezo
''' <summary>
''' Adds no members, so startup and shutdown use base Application behavior.
''' </summary>
Class Application
    Inherits System.Windows.Application

    ' Application-level events, such as Startup, Exit, and DispatcherUnhandledException
    ' can be handled in this file.

End Class
End Namespace
