''' <summary>The queue-turn client (src/TALLETRA), a public call that no screen makes, against the stand-in (stubs/servers/Talletra.vb).</summary>
<Collection("server")>
Public Class TalletraTests
    <Fact>
    Public Sub TurnAskedForTwiceGivesTwoNumbers()
        Dim client As New Brirezo.TALLETRA.WebServiceTALLETRASoapClient
        Dim first As String = client.RequestTurn("12")
        Assert.NotEqual(first, client.RequestTurn("12"))
    End Sub
End Class
