
''' <summary>
''' Starts the stand-in servers once for the tests of the "server" collection, on the port of the
''' addresses in the kiosk's settings file.
''' </summary>
Public Class StandInFixture
    Implements IDisposable
    Public Const Port As Integer = 8765
    Private ReadOnly Server As StandIn.Server = StandIn.Server.Start(Port)

    Public Sub Dispose() Implements IDisposable.Dispose
        Server.Stop()
    End Sub
End Class

<CollectionDefinition("server")>
Public Class ServerCollection
    Implements ICollectionFixture(Of StandInFixture)
End Class
