' Stand-in for the JSP ship-ticket service (SOAP document/literal, /ixmemex) that IxmemexModule calls
' when Config.appconfig.XMLSERVER is JSP. Seeded from data/ixmemex.xml: a handshake hands out a client
' token, a new ticket takes a place of its ship type, a confirm issues the ticket number, a cancel
' frees the place.
Namespace StandIn
    Public Class Ixmemex
        Implements IBackend

        Private Shared ReadOnly Ix As XNamespace = "http://ixmemex.ir/"
        Private Shared ReadOnly Sea As XNamespace = "http://seatickets.example/"
        Private ReadOnly Data As XElement = Seed("ixmemex.xml")
        Private ReadOnly Tokens As New HashSet(Of String)
        Private NextTicket As Long = 440000

        Public Function Handle(ctx As HttpListenerContext, body As String) As Boolean Implements IBackend.Handle
            If ctx.Request.Url.AbsolutePath <> "/ixmemex" Then Return False
            Dim op = SoapOperation(body)
            Dim ci = op.Element(Ix + "ci")
            Dim token = ci?.Element(Sea + "clientToken")?.Value
            Dim result As Object()
            Select Case op.Name.LocalName
                Case "getHandShake"
                    Dim t = Guid.NewGuid().ToString()
                    Tokens.Add(t)
                    result = {New XElement(Sea + "clientGUID", ci.Element(Sea + "clientGUID").Value), New XElement(Sea + "clientToken", t), New XElement(Sea + "HasError", "false")}
                Case Else
                    If Not Tokens.Contains(token) Then Return Answer(ctx, op, Nothing)
                    result = Work(op)
                    If result Is Nothing Then Return False
            End Select
            Return Answer(ctx, op, result)
        End Function

        Private Function Work(op As XElement) As Object()
            Select Case op.Name.LocalName
                Case "getJSPData"
                    Return {New XElement(Sea + "JSPSeaPathList", From p In Data.Elements("path") Select New XElement(Ix + "JSPSeaPath",
                                New XElement(Ix + "pathID", p.@pathID), New XElement(Ix + "pathName", p.@name), New XElement(Ix + "fromPortID", p.@from),
                                New XElement(Ix + "toPortID", p.@to), New XElement(Ix + "pathAvb", "true"))),
                            New XElement(Sea + "JSPShipTypeList", From s In Data.Elements("shipType") Select New XElement(Ix + "JSPShipType",
                                New XElement(Ix + "shipTypeID", s.@id), New XElement(Ix + "shipTypeName", s.@name), New XElement(Ix + "shipTypeAvb", s.@avb))),
                            New XElement(Sea + "HasError", "false")}
                Case "getPersonInfo"
                    Dim p = Data.Elements("person").FirstOrDefault(Function(x) x.@nationalCode = op.Element(Ix + "NationalCode")?.Value)
                    If p Is Nothing Then Return {El("passengerTypeID", 0), El("birthYear", 0), El("sex", "false"), El("errorCode", 1), El("errorDes", "unknown national code")}
                    Return {El("firstName", p.@firstName), El("lastName", p.@lastName), El("passengerTypeID", p.@passengerTypeID), El("nationalCode", p.@nationalCode),
                            El("birthYear", p.@birthYear), El("sex", p.@sex), El("errorCode", 0)}
                Case "getNewTicket"
                    Dim person = op.Element(Ix + "person")
                    Dim s = Data.Elements("shipType").FirstOrDefault(Function(x) x.@id = person.Element(Ix + "shipTypeID").Value)
                    Dim path = Data.Elements("path").FirstOrDefault(Function(x) x.@pathID = person.Element(Ix + "pathID").Value)
                    If s Is Nothing OrElse path Is Nothing OrElse CInt(s.@places) = 0 Then Return {El("cost", 0), El("errorCode", 2), El("errorDes", "no free place"), El("ticketID", 0)}
                    s.@places = CInt(s.@places) - 1
                    NextTicket += 1
                    Data.Add(<ticket id=<%= NextTicket %> shipType=<%= s.@id %> cost=<%= s.@cost %>/>)
                    Return {El("QR", "QR" & NextTicket), El("nationalCode", person.Element(Ix + "nationalCode")?.Value), El("pathName", path.@name), El("shipTypeName", s.@name),
                            El("cost", s.@cost), El("errorCode", 0), El("ticketID", NextTicket)}
                Case "getConfirmTicketByIDRRN", "getCancelTicketByID"
                    Dim t = Data.Elements("ticket").FirstOrDefault(Function(x) x.@id = op.Element(Ix + "ticketID").Value)
                    If t Is Nothing Then Return {El("ResultDes", "no such ticket"), El("HasError", "true"), El("ErrorCode", 3)}
                    If op.Name.LocalName = "getCancelTicketByID" Then
                        t.Remove()
                        Dim s = Data.Elements("shipType").First(Function(x) x.@id = t.@shipType)
                        s.@places = CInt(s.@places) + 1
                        Return {El("HasError", "false"), El("ErrorCode", 0)}
                    End If
                    t.@number = "S" & t.@id
                    Return {El("ResultValue", t.@number), El("HasError", "false"), El("ErrorCode", 0)}
            End Select
            Return Nothing
        End Function

        Private Shared Function El(name As String, value As Object) As XElement
            Return New XElement(Ix + name, value)
        End Function

        ''' <summary>opResponse/opResult holding the result's members; no result (an unknown client) leaves it empty.</summary>
        Private Shared Function Answer(ctx As HttpListenerContext, op As XElement, result As Object()) As Boolean
            Dim name = op.Name.LocalName
            Reply(ctx, Soap(New XElement(Ix + (name & "Response"), If(result Is Nothing, Nothing, New XElement(Ix + (name & "Result"), result))).ToString()))
            Return True
        End Function
    End Class
End Namespace
