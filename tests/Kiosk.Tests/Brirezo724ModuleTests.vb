Imports Brirezo.TravelModule

''' <summary>
''' The REST bus provider against the stand-in (stubs/servers/Brirezo724.vb, data/brirezo724.xml), with the
''' kiosk's "Settings.*" keys.
''' </summary>
<Collection("server")>
Public Class Brirezo724ModuleTests
    Private Shared Function Terminals(origin As String) As Terminal()
        Dim got As Terminal() = Nothing
        Dim h = Sub(t As Terminal()) got = t
        AddHandler Brirezo724Module.DataRecieve, h
        Brirezo724Module.GetDestinationTerminal(origin)
        RemoveHandler Brirezo724Module.DataRecieve, h
        Return got
    End Function

    <Fact>
    Public Sub OriginsAreTheCitiesAndDestinationsTheirRoutes()
        Dim origins = Terminals("")
        Assert.Equal({11, 12}, origins.Select(Function(t) t.CityCode))
        Assert.Equal("Tehran", origins(0).CityName_Fa)
        Assert.Equal("Shiraz", Assert.Single(Terminals("11")).CityName_En)
    End Sub
End Class
