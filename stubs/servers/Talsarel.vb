' Stand-in for the Talsarel billing service that TalsarelModule calls (under /talsarel/): the sign-in, which
' hands out a bearer token to a known user, and the reception activities, which a plain request looks up and
' a request carrying a rate pays (the rate must be the unpaid total; each paid activity gets its code).
Imports System.Runtime.Serialization.Json

Namespace StandIn
    Public Class Talsarel
        Implements IBackend

        Private ReadOnly Store As XElement = Http.Seed("talsarel.xml")
        Private ReadOnly Tokens As New HashSet(Of String)
        Private NextActivity As Integer = 70001

        Public Function Handle(ctx As HttpListenerContext, body As String) As Boolean Implements IBackend.Handle
            Dim path = ctx.Request.Url.AbsolutePath
            If Not path.StartsWith("/talsarel/", StringComparison.OrdinalIgnoreCase) Then Return False
            Dim json As XElement
            Try
                json = XElement.Load(JsonReaderWriterFactory.CreateJsonReader(Text.Encoding.UTF8.GetBytes(body), New Xml.XmlDictionaryReaderQuotas()))
            Catch ex As Xml.XmlException
                Http.Reply(ctx, "malformed JSON", "text/plain", 400)
                Return True
            End Try
            If path.Equals("/talsarel/LOGIN_PATH", StringComparison.OrdinalIgnoreCase) Then
                If Not Store.<user>.Any(Function(u) u.@username = json.<username>.Value AndAlso u.@password = json.<password>.Value) Then
                    Http.Reply(ctx, "bad user", "text/plain", 400)
                Else
                    Dim token = Guid.NewGuid().ToString("N")
                    Tokens.Add(token)
                    Http.Reply(ctx, "{""access_token"":""" & token & """,""token_type"":""bearer""}", "application/json")
                End If
                Return True
            End If
            Const prefix = "/talsarel/api/activity/reception/"
            If Not path.StartsWith(prefix, StringComparison.OrdinalIgnoreCase) Then Return False
            Dim auth = If(ctx.Request.Headers("Authorization"), "")
            If Not auth.StartsWith("Bearer ") OrElse Not Tokens.Contains(auth.Substring(7)) Then
                Http.Reply(ctx, "no token", "text/plain", 401)
                Return True
            End If
            Dim rec = Store.<reception>.FirstOrDefault(Function(r) r.@code = path.Substring(prefix.Length))
            If rec Is Nothing Then
                Http.Reply(ctx, "no such reception", "text/plain", 404)
                Return True
            End If
            If json.<rate>.Any() Then
                Dim unpaid = rec.<activity>.Sum(Function(a) CLng(a.@paymentByEND))
                If unpaid = 0 OrElse CLng(json.<rate>.Value) <> unpaid Then
                    Http.Reply(ctx, "rate does not match the unpaid total", "text/plain", 406)
                    Return True
                End If
                For Each a In rec.<activity>
                    a.@activity_code = CStr(NextActivity)
                    a.@paymentByEND = "0"
                    a.@card = json.<card>.Value
                    a.@rrn = json.<rrn>.Value
                    NextActivity += 1
                Next
            End If
            Dim records = rec.<activity>.Select(Function(a) "{" & String.Join(",", a.Attributes().Select(
                Function(f) """" & f.Name.LocalName & """:""" & f.Value & """")) & "}")
            Http.Reply(ctx, "[" & String.Join(",", records) & "]", "application/json")
            Return True
        End Function
    End Class
End Namespace
