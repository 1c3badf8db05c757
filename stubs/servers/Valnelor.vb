' Stand-in for the bus-ticket service of ValnelorModule (SOAP RPC, /valnelor). Each reply's output is
' an XML fragment: one element is a result, an Output and an Error element an error. Seeded from
' data/valnelor.xml: a search answers the services of the route and day with their free seats, a
' reservation takes seats, a verify issues the ticket number (issued now), a print is counted.
Namespace StandIn
    Public Class Valnelor
        Implements IBackend

        Private ReadOnly Data As XElement = Seed("valnelor.xml")
        Private NextNo As Integer = 1000

        Public Function Handle(ctx As HttpListenerContext, body As String) As Boolean Implements IBackend.Handle
            If ctx.Request.Url.AbsolutePath <> "/valnelor" Then Return False
            Dim op = SoapOperation(body)
            Dim arg = Function(n As String) op.Elements().FirstOrDefault(Function(e) e.Name.LocalName = n)?.Value
            Dim output As String
            Try
                output = Answer(op.Name.LocalName, arg)
            Catch ex As Exception
                output = Failure(ex.Message)
            End Try
            If output Is Nothing Then Return False
            Reply(ctx, Soap(New XElement(op.Name.LocalName & "Response", New XElement("output", output)).ToString()))
            Return True
        End Function

        Private Function Answer(op As String, arg As Func(Of String, String)) As String
            Dim services = Data.Elements("service")
            Dim reservations = Data.Elements("reservation")
            Select Case op
                Case "getCompanies"
                    Return <r><%= From c In Data.Elements("company") Select <c><token><%= c.@token %></token><coName><%= c.@coName %></coName><coGroup><%= c.@coGroup %></coGroup><srcCityName><%= c.@srcCityName %></srcCityName></c> %></r>.ToString()
                Case "getPath"
                    Return <r><%= From p In Data.Elements("path") Select <p><o><%= p.@o %></o><d><%= p.@d %></d></p> %></r>.ToString()
                Case "srvReq"
                    If Not Data.Elements("path").Any(Function(p) p.@o = arg("sCityCode") AndAlso p.@d = arg("dCityCode")) Then Return Failure("no route between these cities")
                    Return <r><%= From s In services Where s.@src = arg("sCityCode") AndAlso s.@des = arg("dCityCode") AndAlso String.Concat(s.@date.Split("/"c).Reverse()) = arg("reqDate")
                                  Select <s><token><%= s.@token %></token><coGroup><%= s.@group %></coGroup><coName><%= s.@company %></coName><Service_No><%= s.@no %></Service_No>
                                             <srcCityId><%= s.@src %></srcCityId><srcCityName><%= s.@srcName %></srcCityName><desCityId><%= s.@des %></desCityId><desCityName><%= s.@desName %></desCityName>
                                             <Depart_Date><%= s.@date %></Depart_Date><Depart_Time><%= s.@time %></Depart_Time><Bus_Type><%= s.@busType %></Bus_Type>
                                             <cnt><%= CInt(s.@seats) - Taken(s).Count %></cnt><Price><%= s.@price %></Price></s> %></r>.ToString()
                Case "seatReq"
                    Dim s = services.FirstOrDefault(Function(x) x.@no = arg("SrvNo") AndAlso x.@token = arg("coToken"))
                    If s Is Nothing Then Return Failure("no such service")
                    Dim held = Taken(s)
                    Dim cells = Enumerable.Range(1, CInt(s.@seats)).Select(Function(n) n & "/" & n & "/" & If(held.ContainsKey(CStr(n)), held(CStr(n)), "0"))
                    Return <r><Capacity><%= s.@seats %></Capacity><Floor>1</Floor><Col><%= s.@col %></Col><Row><%= CInt(s.@seats) \ CInt(s.@col) %></Row><Space><%= s.@space %></Space>
                               <Seats><%= String.Join(",", cells) %></Seats></r>.ToString()
                Case "seatReserve"
                    Dim s = services.FirstOrDefault(Function(x) x.@no = arg("SrvNo") AndAlso x.@token = arg("coToken"))
                    If s Is Nothing Then Return Failure("no such service")
                    Dim wanted = arg("seats").Split(","c).Select(Function(p) p.Split("-"c)(0)).ToList()
                    If wanted.Any(Function(n) Taken(s).ContainsKey(n) OrElse CInt(n) < 1 OrElse CInt(n) > CInt(s.@seats)) Then Return Failure("seat is not free")
                    NextNo += 1
                    Dim r = <reservation verifyId=<%= "V" & NextNo %> service=<%= s.@no %> seats=<%= arg("seats") %> mobile=<%= arg("telno") %> name=<%= arg("name") %>/>
                    Data.Add(r)
                    Return <r><VerifyID><%= r.@verifyId %></VerifyID><SaleNo><%= NextNo %></SaleNo><TPrice><%= Total(r) %></TPrice><srcMoveDate><%= s.@date %></srcMoveDate>
                               <srcMoveTime><%= s.@time %></srcMoveTime><srcCityId><%= s.@src %></srcCityId><desCityId><%= s.@des %></desCityId></r>.ToString()
                Case "saleVerify"
                    Dim r = reservations.FirstOrDefault(Function(x) x.@verifyId = arg("verid"))
                    If r Is Nothing Then Return Failure("no such reservation")
                    If r.@ticketNo Is Nothing Then r.@ticketNo = "T" & r.@verifyId.Substring(1) : r.@printNo = "0" : r.@issued = PersianToday().Replace("/", "") & Now.ToString(" HH:mm")
                    Dim s = ServiceOf(r)
                    Return <r><VerifyID><%= r.@verifyId %></VerifyID><TicketNo><%= r.@ticketNo %></TicketNo><srcMoveDate><%= s.@date %></srcMoveDate><srcMoveTime><%= s.@time %></srcMoveTime>
                               <TPrice><%= Total(r) %></TPrice><srcCityId><%= s.@src %></srcCityId><desCityId><%= s.@des %></desCityId><SeatCount><%= SeatsOf(r).Count %></SeatCount>
                               <Seats><%= String.Join(",", SeatsOf(r)) %></Seats></r>.ToString()
                Case "getSMSReserveInfo", "saleSMSReserve"
                    Dim r = reservations.FirstOrDefault(Function(x) x.@reserveNo IsNot Nothing AndAlso x.@reserveNo = arg("reserveNo"))
                    If r Is Nothing Then Return Failure("no such reservation")
                    If op = "saleSMSReserve" Then Return <r><VerifyID><%= r.@verifyId %></VerifyID><TPrice><%= Total(r) %></TPrice></r>.ToString()
                    Return Details(r, <ReserveID><%= r.@reserveNo %></ReserveID>)
                Case "getTicketInfo2"
                    Dim r = reservations.FirstOrDefault(Function(x) x.@ticketNo = arg("ticketNo") AndAlso (arg("phone") = "" OrElse x.@mobile = arg("phone")))
                    If r Is Nothing Then Return Failure("no such ticket")
                    Dim s = ServiceOf(r)
                    Return Details(r, <srcCityName><%= s.@srcName %></srcCityName>, <srcCityId><%= s.@src %></srcCityId>, <MoveNo><%= s.@no %></MoveNo>,
                                   <TicketNo><%= r.@ticketNo %></TicketNo>, <IssueDateTime><%= r.@issued %></IssueDateTime>)
                Case "applyTicketPrint"
                    Dim r = reservations.FirstOrDefault(Function(x) x.@ticketNo = arg("ticketNo"))
                    If r Is Nothing Then Return Failure("no such ticket")
                    r.@printNo = CInt(r.@printNo) + 1
                    Return <PrintNo><%= r.@printNo %></PrintNo>.ToString()
            End Select
            Return Nothing
        End Function

        Private Function Details(r As XElement, ParamArray more As XElement()) As String
            Dim s = ServiceOf(r)
            Return <r><token><%= s.@token %></token><coName><%= s.@company %></coName><srcMoveDate><%= s.@date %></srcMoveDate><srcMoveTime><%= s.@time %></srcMoveTime>
                       <SeatCount><%= SeatsOf(r).Count %></SeatCount><TPrice><%= Total(r) %></TPrice><desCityName><%= s.@desName %></desCityName><desCityId><%= s.@des %></desCityId>
                       <FullName><%= r.@name %></FullName><Type><%= s.@busType %></Type><Gender><%= r.@seats.Split(","c)(0).Split("-"c)(1) %></Gender>
                       <BanNo><%= String.Join("-", SeatsOf(r)) %></BanNo><%= more %></r>.ToString()
        End Function

        Private Shared Function Failure(text As String) As String
            Return "<Output/><Error>" & text & "</Error>"
        End Function

        Private Function ServiceOf(r As XElement) As XElement
            Return Data.Elements("service").First(Function(s) s.@no = r.@service)
        End Function

        Private Shared Function SeatsOf(r As XElement) As List(Of String)
            Return r.@seats.Split(","c).Select(Function(p) p.Split("-"c)(0)).ToList()
        End Function

        Private Function Total(r As XElement) As Long
            Return CLng(ServiceOf(r).@price) * SeatsOf(r).Count
        End Function

        ''' <summary>The taken seats of a service with the gender code they were taken for (2 male, 1 female).</summary>
        Private Function Taken(s As XElement) As Dictionary(Of String, String)
            Dim d As New Dictionary(Of String, String)
            For Each r In Data.Elements("reservation").Where(Function(x) x.@service = s.@no)
                For Each p In r.@seats.Split(","c)
                    d(p.Split("-"c)(0)) = If(p.Split("-"c)(1) = "", "2", p.Split("-"c)(1))
                Next
            Next
            Return d
        End Function
    End Class
End Namespace
