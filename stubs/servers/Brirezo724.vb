' Stand-in for the REST bus server of Brirezo724Module (/brirezo724/), at the routes and with the JSON field
' names that the kiosk's "Settings.*" keys (src/App.config) give: sign-in (POST authenticate) hands out a
' session id that the other requests send as "Authorization: Bearer <id>"; cities and routes (GET) answer
' from data/brirezo724.xml.
Imports System.Web.Script.Serialization

Namespace StandIn
    Public Class Brirezo724
        Implements IBackend

        Private ReadOnly Data As XElement = XElement.Load(DataFile("brirezo724.xml"))
        ''' <summary>Sessions handed out by sign-in.</summary>
        Private ReadOnly Sessions As New List(Of String)

        Public Function Handle(ctx As HttpListenerContext, body As String) As Boolean Implements IBackend.Handle
            Dim path = ctx.Request.Url.AbsolutePath
            If Not path.StartsWith("/brirezo724/") Then Return False
            Dim route = path.Substring("/brirezo724/".Length)
            Dim answer As Object
            If route = "authenticate" Then
                Sessions.Add(Guid.NewGuid().ToString("N"))
                answer = New Dictionary(Of String, String) From {{"id", Sessions.Last()}}
            ElseIf Not Sessions.Contains(Replace(ctx.Request.Headers("Authorization"), "Bearer ", "")) Then
                Reply(ctx, "not signed in", "text/plain", 401) : Return True
            ElseIf route = "cities" Then
                answer = Data.Elements("city").Select(Function(c) New Dictionary(Of String, String) From {{"code", c.@code}, {"nameFa", c.@fa}, {"nameEn", c.@en}})
            ElseIf route = "routes" Then
                answer = Data.Elements("route").Select(Function(r) New Dictionary(Of String, String) From {{"cityCode", r.@city}, {"routeCode", r.@to}})
            Else
                Return False
            End If
            Reply(ctx, New JavaScriptSerializer().Serialize(answer), "application/json; charset=utf-8")
            Return True
        End Function
    End Class
End Namespace
