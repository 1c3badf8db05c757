' Stand-in for the REST bus server of Brirezo724Module (/brirezo724/), at the routes and with the JSON field
' names that the kiosk's "Settings.*" keys (src/App.config) give: sign-in (POST authenticate) hands out a
' session id that the other requests send as "Authorization: Bearer <id>"; then (GET) cities, routes,
' availability/<origin>/<destination>/<yyyy-MM-dd> (the trips of that route, which run every day at their
' time, with their free seats and fee) and availability/<trip code> (that trip's seats, taken by a man or a
' woman or empty), from data/brirezo724.xml.
Imports System.Web.Script.Serialization

Namespace StandIn
    Public Class Brirezo724
        Implements IBackend

        Private ReadOnly Data As XElement = Seed("brirezo724.xml")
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
            ElseIf route.StartsWith("availability/") Then
                Dim part = route.Split("/"c)
                If part.Length = 4 Then
                    answer = Data.Elements("trip").Where(Function(t) t.@origin = part(1) AndAlso t.@destination = part(2)).Select(Function(t) Trip(t, part(3)))
                Else
                    answer = Data.Elements("trip").Where(Function(t) t.@code = part(1)).Select(Function(t) New Dictionary(Of String, Object) From {{"code", t.@code}, {"seats", Seats(t)}})
                End If
            Else
                Return False
            End If
            Reply(ctx, New JavaScriptSerializer().Serialize(answer), "application/json; charset=utf-8")
            Return True
        End Function

        Private Function Trip(t As XElement, day As String) As Dictionary(Of String, Object)
            Return New Dictionary(Of String, Object) From {{"code", t.@code}, {"line", New Dictionary(Of String, String) From {{"lineCode", t.@line}, {"nameFa", t.@company}}},
                {"origin", New Dictionary(Of String, String) From {{"name", CityName(t.@origin)}}}, {"destination", New Dictionary(Of String, String) From {{"name", CityName(t.@destination)}}},
                {"vehicleTypeName", t.@type}, {"fee", t.@fee}, {"moveTime", day & "T" & t.@time & ":00Z"}, {"capacity", Seats(t).Count(Function(s) s("status") = "empty")}}
        End Function

        Private Function CityName(code As String) As String
            Return Data.Elements("city").First(Function(c) c.@code = code).@fa
        End Function

        ''' <summary>The seats of a trip, four to a row; the data file lists those taken by men and by women.</summary>
        Private Function Seats(t As XElement) As Dictionary(Of String, Object)()
            Return Enumerable.Range(1, CInt(t.@seats)).Select(Function(n) New Dictionary(Of String, Object) From {{"seatNumber", n}, {"x", (n - 1) Mod 4}, {"y", (n - 1) \ 4},
                {"status", If(t.@male.Split(","c).Contains(CStr(n)), "male", If(t.@female.Split(","c).Contains(CStr(n)), "female", "empty"))}}).ToArray()
        End Function
    End Class
End Namespace
