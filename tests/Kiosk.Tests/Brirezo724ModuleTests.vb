Imports Brirezo.TravelModule

''' <summary>
''' The REST bus provider against the stand-in (stubs/servers/Brirezo724.vb). Its routes and JSON
''' wrappers are hidden setting texts, so a reply can't be read: the destination list signs in first
''' and then reports that failure to the page.
''' </summary>
<Collection("server")>
Public Class Brirezo724ModuleTests
    <Fact>
    Public Sub DestinationListSignsInAndReportsTheUnreadableReply()
        Dim got As Terminal() = Nothing
        Dim h = Sub(t As Terminal()) got = t
        Dim before = StandIn.Brirezo724.Sessions.Count
        AddHandler Brirezo724Module.DataRecieve, h
        Brirezo724Module.GetDestinationTerminal("11")
        RemoveHandler Brirezo724Module.DataRecieve, h
        Assert.Equal(before + 1, StandIn.Brirezo724.Sessions.Count)
        Assert.NotEmpty(Assert.Single(got).Error)
    End Sub
End Class
