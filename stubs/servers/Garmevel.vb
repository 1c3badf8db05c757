' Stand-in for the Zennetro ship-ticket service (SOAP RPC, /garmevel) that IxmemexModule calls when
' Config.appconfig.XMLSERVER is Zennetro. Every reply is a string: JSON, or a status word. Seeded from
' data/garmevel.xml; a reservation takes places on the travel and issues ticket ids, a verify marks
' them paid.
Imports System.Text.RegularExpressions
Imports System.Web.Script.Serialization

Namespace StandIn
    Public Class Garmevel
        Implements IBackend

        Private ReadOnly Data As XElement = Seed("garmevel.xml")
        Private NextTicket As Long = 880000
        ''' <summary>Tickets reserved (false) and paid (true), by ticket id.</summary>
        Public Shared ReadOnly Tickets As New Dictionary(Of Long, Boolean)

        Public Function Handle(ctx As HttpListenerContext, body As String) As Boolean Implements IBackend.Handle
            If ctx.Request.Url.AbsolutePath <> "/garmevel" Then Return False
            Dim op = SoapOperation(body)
            Dim arg = op.Elements().FirstOrDefault()?.Value
            Dim json As New JavaScriptSerializer
            Dim result As String
            Select Case op.Name.LocalName
                Case "GetDestinations"
                    result = json.Serialize(Data.Elements("destination").Select(Function(d) New With {.code = d.@code, .name = d.@name}))
                Case "CheckNationalId"
                    Dim p = Data.Elements("person").FirstOrDefault(Function(x) x.@nationalId = arg)
                    result = If(Not Regex.IsMatch(arg, "^\d{10}$"), "invalidFormat", If(p Is Nothing, "not registered",
                             json.Serialize(New With {.person = New With {.FName = p.@FName, .LName = p.@LName, .Jensiat = p.@Jensiat, .birthDate = p.@birthDate}})))
                Case "SearchTravel"
                    Dim s = XElement.Parse(arg)
                    Dim found = Data.Elements("travel").Where(Function(t) t.@dest = s.<Origin>.Value AndAlso t.@date = s.<tripdate>.Value)
                    result = If(found.Any(), json.Serialize(found.Select(Function(t) New With {.moveCode = t.@moveCode, .date = t.@date, .capacity = t.@capacity})), """Not_Found""")
                Case "ReserveTicket"
                    Dim s = XElement.Parse(arg)
                    Dim t = Data.Elements("travel").FirstOrDefault(Function(x) x.@moveCode = s.<moveCode>.Value)
                    Dim codes = Regex.Matches(s.<passengers>.Value, "nationalCode\$\$(\d+)\$\$").Cast(Of Match).Select(Function(m) m.Groups(1).Value).ToList()
                    If t Is Nothing OrElse CInt(t.@capacity) < codes.Count Then
                        result = If(t Is Nothing, "Not_Found", "noCapacity")
                    Else
                        t.@capacity = CInt(t.@capacity) - codes.Count
                        result = json.Serialize(codes.Select(Function(c)
                                                                 NextTicket += 1
                                                                 Tickets(NextTicket) = False
                                                                 Return New With {.nationalCode = c, .ticketID = NextTicket, .cost = t.@cost}
                                                             End Function).ToList())
                    End If
                Case "VerifyTicket"
                    Dim ids As List(Of Long) = Nothing
                    Try
                        ids = XElement.Parse(arg.Trim("#"c)).<ticketNum>.Value.Split("#"c).Select(Function(x) CLng(x)).ToList()
                    Catch ex As Exception
                    End Try
                    If ids Is Nothing Then
                        result = "invalidFormat"
                    ElseIf ids.Any(Function(id) Not Tickets.ContainsKey(id)) Then
                        result = "Not_Found"
                    Else
                        ids.ForEach(Sub(id) Tickets(id) = True)
                        result = "OK"
                    End If
                Case Else
                    Return False
            End Select
            Reply(ctx, Soap(New XElement(op.Name.LocalName & "Response", New XElement("return", result)).ToString()))
            Return True
        End Function
    End Class
End Namespace
