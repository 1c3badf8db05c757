' Stand-in for the query-style bus-ticket server of NiraModule (pcpos/* routes). Two hosts share one
' store: /nira/ answers what MySetting.satetableLocation is sent (terminals, reserve, voucher as
' windows-1256 XML), /nira/net/ what MySetting.NET_Location is sent (travels, fare, status, refund,
' ticket info as JSON). Seeded from data/nira.xml; a reservation takes seats, a purchase issues the
' ticket number, a cancel or refund frees the seats.
Imports System.Text

Namespace StandIn
    Public Class Nira
        Implements IBackend

        Private ReadOnly Data As XElement = Seed("nira.xml")
        Private ReadOnly Persian As Encoding = Encoding.GetEncoding("windows-1256")
        Private NextNo As Integer = 6000

        Public Function Handle(ctx As HttpListenerContext, body As String) As Boolean Implements IBackend.Handle
            Dim path = ctx.Request.Url.AbsolutePath
            If Not path.StartsWith("/nira/") Then Return False
            Dim q = ctx.Request.QueryString
            Dim op = q("q")
            Dim travels = Data.Elements("travel").Where(Function(t) q("class") = "" OrElse t.@company = q("class"))
            Select Case op
                Case "pcpos/terminal"
                    Dim codes = If(q("orig") Is Nothing, Data.Elements("terminal").Select(Function(t) t.@abb),
                                   travels.Where(Function(t) t.@orig = q("orig")).Select(Function(t) t.@dst).Distinct())
                    Xml1256(ctx, <terminals><%= From c In codes Let t = Data.Elements("terminal").First(Function(x) x.@abb = c)
                                                Select <terminal><abb><%= c %></abb><en><%= t.@en %></en><fa><%= t.@fa %></fa></terminal> %></terminals>)
                Case "pcpos/gettravels"
                    Dim found = travels.Where(Function(t) t.@orig = q("orig") AndAlso t.@dst = q("dst") AndAlso String.Concat(t.@date.Split("/"c).Reverse()) = q("dat"))
                    Json(ctx, New With {.result = New With {.travels = New With {.travel = found.Select(Function(t) TripOf(t)).ToArray()}, .ltr__car = "null"}})
                Case "pcpos/GetTravels"
                    Dim t = travels.First(Function(x) x.@cd = q("cd"))
                    Json(ctx, New With {.result = New With {.fare = New With {.Price = t.@price, .Description = t.@type, .jaySavar = t.@orig, .jaypiyade = t.@dst,
                        .listseattravel = New With {.seat = t.@seats.Split(","c).Select(Function(s, i) SeatOf(t, s, i)).ToArray()}}, .ltr__car = "null"}})
                Case "pcpos/rez"
                    Dim t = travels.FirstOrDefault(Function(x) x.@cd = q("cd"))
                    Dim wanted = q("selectedseats").Split(","c)
                    If t Is Nothing OrElse wanted.Any(Function(s) Not t.@seats.Split(","c).Contains(s) OrElse Holder(t.@cd, s) IsNot Nothing) Then
                        Xml1256(ctx, <rez><response>seat is not free</response></rez>) : Return True
                    End If
                    NextNo += 1
                    Dim r = <reservation recnum=<%= NextNo %> cd=<%= t.@cd %> seats=<%= q("selectedseats") %> name=<%= q("ClientName") %> mobile=<%= q("MobileClient") %> gender=<%= q("Gender") %>
                                tickets=<%= String.Join(",", wanted.Select(Function(s, i) CStr(NextNo * 10 + i))) %>/>
                    Data.Add(r)
                    Xml1256(ctx, <rez><response>null</response><recnum><%= r.@recnum %></recnum><ticked_ids><%= From id In r.@tickets.Split(","c) Select <id><%= id %></id> %></ticked_ids></rez>)
                Case "pcpos/changeTicket"
                    Dim r = Reservation(q("PNR"))
                    If r Is Nothing Then Json(ctx, New With {.result = New With {.ltr__car = "no such reservation"}}) : Return True
                    If q("status") = "X" Then r.Remove() Else r.@ticket_no = "NT" & r.@recnum
                    Json(ctx, New With {.result = New With {.ticket_no = r.@ticket_no, .ticked_ids = New With {.id = r.@tickets.Split(","c)}, .ltr__car = "null"}})
                Case "pcpos/rez_cancel"
                    Dim r = Data.Elements("reservation").FirstOrDefault(Function(x) x.@tickets.Split(","c).Contains(q("ticketid")))
                    If r Is Nothing Then Xml1256(ctx, <cancel><response>no such ticket</response></cancel>) : Return True
                    Dim i = Array.IndexOf(r.@tickets.Split(","c), q("ticketid"))
                    Dim seats = r.@seats.Split(","c).ToList() : seats.RemoveAt(i)
                    Dim tickets = r.@tickets.Split(","c).ToList() : tickets.RemoveAt(i)
                    If seats.Count = 0 Then r.Remove() Else r.@seats = String.Join(",", seats) : r.@tickets = String.Join(",", tickets)
                    Xml1256(ctx, <cancel><response>null</response></cancel>)
                Case "pcpos/vovoucher"
                    Dim r = Reservation(q("PNR"))
                    Dim t = If(r Is Nothing, Nothing, Data.Elements("travel").First(Function(x) x.@cd = r.@cd))
                    If path.StartsWith("/nira/net/") Then
                        If r Is Nothing Then Json(ctx, New With {.result = New With {.ltr__car = "no such ticket"}}) : Return True
                        Json(ctx, New With {.result = New With {.ltr__car = "null", .cd = r.@cd, .recnum = r.@recnum, .Origin = t.@orig, .Destin = t.@dst, .ticket_no = r.@ticket_no,
                            .MovementDate = t.@date, .zaman = t.@time, .fullname = r.@name, .MobileNum = r.@mobile,
                            .selected_seats = New With {.seat = r.@seats.Split(","c).Select(Function(s, i) New With {.ticket_no = r.@tickets.Split(","c)(i), .seat_no = s, .fullname = r.@name, .sex = r.@gender}).ToArray()}}})
                    ElseIf r Is Nothing OrElse r.@ticket_no Is Nothing Then
                        Xml1256(ctx, <voucher><ticket/><response>ticket is not issued</response></voucher>)
                    Else
                        Xml1256(ctx, <voucher><ticket><gcode><%= r.@recnum %></gcode><Name_Family><%= r.@name %></Name_Family><Origin><%= t.@orig %></Origin><Destin><%= t.@dst %></Destin>
                                             <price><%= t.@price %></price><countseat><%= r.@seats.Split(","c).Length %></countseat><Tprice><%= CLng(t.@price) * r.@seats.Split(","c).Length %></Tprice>
                                             <tarikh><%= t.@date %></tarikh><zaman><%= t.@time %></zaman><seat_no><%= r.@seats %></seat_no><ticket_no><%= r.@ticket_no %></ticket_no></ticket>
                                     <response>null</response></voucher>)
                    End If
                Case Else
                    Return False
            End Select
            Return True
        End Function

        Private Function Reservation(pnr As String) As XElement
            Return Data.Elements("reservation").FirstOrDefault(Function(r) r.@recnum = pnr)
        End Function

        ''' <summary>The reservation holding a seat of a travel, or Nothing when the seat is free.</summary>
        Private Function Holder(cd As String, seat As String) As XElement
            Return Data.Elements("reservation").FirstOrDefault(Function(r) r.@cd = cd AndAlso r.@seats.Split(","c).Contains(seat))
        End Function

        Private Function TripOf(t As XElement) As Object
            Dim total = t.@seats.Split(","c).Length
            Dim taken = Data.Elements("reservation").Where(Function(r) r.@cd = t.@cd).Sum(Function(r) r.@seats.Split(","c).Length)
            Return New With {.CompanyCode = t.@company, .MovementCompanyName = t.@companyName, .CarCode = t.@cd, .OriginCode = t.@orig, .DestinationCode = t.@dst,
                .FinalStationCode = t.@dst, .MovementDate = t.@date, .zaman = t.@time, .SeatClassType = t.@type, .tedad = total - taken, .Price = t.@price}
        End Function

        Private Function SeatOf(t As XElement, s As String, i As Integer) As Object
            Dim r = Holder(t.@cd, s)
            Return New With {.SeatNo = s, .IsFree = If(r Is Nothing, "1", "0"), .X = i Mod 4, .Y = i \ 4, .Gennder = If(r Is Nothing, "", r.@gender)}
        End Function

        Private Sub Xml1256(ctx As HttpListenerContext, x As XElement)
            Reply(ctx, Persian.GetBytes("<?xml version=""1.0"" encoding=""windows-1256""?>" & x.ToString(SaveOptions.DisableFormatting)), "text/xml; charset=windows-1256")
        End Sub

        ''' <summary>Anonymous objects as JSON; a member named ltr__car goes out as "ltr--car".</summary>
        Private Sub Json(ctx As HttpListenerContext, o As Object)
            Reply(ctx, New System.Web.Script.Serialization.JavaScriptSerializer().Serialize(o).Replace("""ltr__car""", """ltr--car"""), "application/json; charset=utf-8")
        End Sub
    End Class
End Namespace
