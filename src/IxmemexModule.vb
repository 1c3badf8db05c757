' Sells tickets through one of two back ends, chosen by Config.appconfig.XMLSERVER. The Zennetro
' back end is reached through Garmevel.renleliaPortServiceSalePortTypeClient: it exchanges strings
' and JSON, and the JSON is wrapped and converted to XML before it is read. The other back end is
' reached through Ixmemex.JSPSoapClient, with typed request and response bodies. The methods
' follow the sale flow: load origin and destination terminals, search availability, look up a
' passenger, reserve, verify payment, and cancel. Most of them report through shared events and
' put failures into an Error field instead of throwing. Ixmemex requests all send the shared
' clientInfo, whose token is stored by the handshake in GetDestinationTerminal.
Imports Newtonsoft.Json
Imports System.Xml
Imports System.IO

Namespace Brirezo
''' <summary>
''' Every field, event and method here is Shared, so clientInfo, LineCoCode and the event
''' subscriptions are common to all callers in the process.
''' </summary>
Public Class IxmemexModule
    Structure Passenger
        Dim FirstName As String
        Dim LastName As String
        Dim MelliCode As String
        Dim Sex As Boolean
        Dim AgeCategory As TravelModule.Age
        Dim TicketNo As String
    End Structure
    ''' <summary>
    ''' Client identity sent with every Ixmemex request. GetDestinationTerminal sets its IP, GUID,
    ''' name and token before and after the handshake, and SaleVerify later overwrites ClientName.
    ''' </summary>
    Shared clientInfo As New Ixmemex.ClientInfo
    ''' <summary>
    ''' When it is non-empty, GetDestinationTerminal sends it as clientInfo.ClientName in the
    ''' handshake.
    ''' </summary>
    Shared IxmemexToken As String
    ''' <summary>
    ''' Holds the client token as a GUID string. When set, it seeds clientInfo.clientToken before a
    ''' handshake, and a successful handshake writes the returned token back here. A value that is
    ''' not a GUID string makes New Guid throw, and the caller gets an error terminal.
    ''' </summary>
    Public Shared LineCoCode As String
    Public Shared Address As String
    ''' <summary>
    ''' Results are delivered through these events rather than return values. On failure, the data
    ''' events carry a single item whose Error holds the message or an Ixmemex_000xx code.
    ''' </summary>
    Public Shared Event DataRecieve(_Terminals() As TravelModule.Terminal)
    Public Shared Event DataRecieve_Availibility(_Travels() As TravelModule.Travel)
    Public Shared Event DataRecieve_Fare(_Travel As TravelModule.Travel)
    Public Shared Event Reserved(_Travel As TravelModule.Travel)
    Public Shared Event Bought(_Travel As TravelModule.Travel)
    Public Shared Event Canceled(_Travel As TravelModule.Travel)
    Public Shared Event TicketDataRecieve(_Travel As TravelModule.Travel)
    Public Shared Event TicketPrintDataRecieve(_Travel As TravelModule.Travel)
    ''' <summary>
    ''' Delay in milliseconds that each service method waits on the calling thread before starting.
    ''' Buy waits twice, once inside SaleVerify and once before raising Bought.
    ''' </summary>
    Shared DataRefreshingTime As Integer = 100
    ''' <summary>
    ''' Tab character that separates the fields of the local text files read by
    ''' GetDestinationTerminal.
    ''' </summary>
    Shared Splitter As Char = Chr(9)
    ''' <summary>
    ''' With an empty origin, loads the origin list from a tab-separated file in the base directory
    ''' into TERMINALS. Otherwise it builds the destinations for that origin from the selected
    ''' server into DESTINATIONTERMINALS. Either way the result is raised through DataRecieve, and
    ''' any exception becomes one terminal carrying the message.
    ''' </summary>
    Public Shared Sub GetDestinationTerminal(_Origin As String)
        Threading.Thread.Sleep(DataRefreshingTime)
        Try


            ' In Visual Basic, comparing Nothing to "" is true, so a null origin also reloads the
            ' origin list.
            If _Origin = "" Then
                Dim TerminalList As New List(Of TravelModule.Terminal)
                If IO.File.Exists(AppDomain.CurrentDomain.BaseDirectory & Chr(105) & Chr(116) & Chr(101) & Chr(109) & Chr(115) & Chr(46) & Chr(116) & Chr(120) & Chr(116)) = True Then
                    For Each Item As String In IO.File.ReadAllLines(AppDomain.CurrentDomain.BaseDirectory & Chr(105) & Chr(116) & Chr(101) & Chr(109) & Chr(115) & Chr(46) & Chr(116) & Chr(120) & Chr(116))
                        If Item <> "" Then
                            ' A line is kept only if it has at least three tab-separated fields
                            ' and a numeric first field. For example, 12<TAB>x<TAB>Name gives
                            ' CityCode 12 and CityName_Fa Name; the second field is not used.
                            If Item.Split(Splitter).Count < 3 Then
                                Continue For
                            ElseIf IsNumeric(Item.Split(Splitter)(0)) = False Then
                                Continue For
                            End If
                            Dim theTerminal As New TravelModule.Terminal
                            theTerminal.CityName_Fa = Item.Split(Splitter)(2)
                            theTerminal.CityCode = Item.Split(Splitter)(0)

                            TerminalList.Add(theTerminal)
                        End If
                    Next
                    ' TERMINALS is replaced only when at least one valid line was read. An empty
                    ' or missing file raises Ixmemex_00013.
                    If TerminalList.Count = 0 Then
                        Throw New Exception("Ixmemex_00013")
                    End If

                    Config.appconfig.TERMINALS = TerminalList.ToArray
                Else
                    Throw New Exception("Ixmemex_00013")
                End If
                ' The event receives a copy made by ToArray rather than the configured array
                ' itself.
                RaiseEvent DataRecieve(Config.appconfig.TERMINALS.ToArray)
            Else
                If Config.appconfig.XMLSERVER = Config.ServerType.Zennetro Then
                    Dim destinations As String = ""
                    Dim Sefrservice As New Garmevel.renleliaPortServiceSalePortTypeClient
                    Try
                        ' Any failure of the service call is reported as Ixmemex_00012 instead of
                        ' the exception's own text.
                        destinations = Sefrservice.GetDestinations
                    Catch ex As Exception

                        Throw New Exception("Ixmemex_00012")
                    End Try


                    ' A reply that is not valid JSON throws here, and the outer catch turns it
                    ' into an error terminal. The parsed text is not used, since dd is reassigned
                    ' on the next line.
                    Dim dd As String = JsonConvert.DeserializeObject(destinations).ToString

                    Try
                        ' The reply is treated as a JSON array. Wrapping it as destList/item makes
                        ' DeserializeXmlNode emit one item element per array entry under a single
                        ' destList root, so ChildNodes(0) is that root.
                        dd = "{""destList"":{""item"":" & destinations & "}}"
                        Dim destinationList As New List(Of TravelModule.Terminal)
                        Dim myxVD As XmlDocument = JsonConvert.DeserializeXmlNode(dd)

                        For i = 0 To myxVD.ChildNodes(0).ChildNodes.Count - 1

                            Dim theTerminal As New TravelModule.Terminal
                            ' Each item must have the city code as its first child and the name as
                            ' its second. A shorter item throws and ends in an error terminal.
                            theTerminal.CityCode = myxVD.ChildNodes(0).ChildNodes(i).ChildNodes(0).InnerText
                            theTerminal.CityName_Fa = myxVD.ChildNodes(0).ChildNodes(i).ChildNodes(1).InnerText


                            ' A destination is kept only if its code already appears in TERMINALS,
                            ' so the origin list must be loaded first. If TERMINALS is Nothing,
                            ' ToList throws and an error terminal is raised.
                            Dim position = Config.appconfig.TERMINALS.ToList.FindIndex(Function(terminal) terminal.CityCode = theTerminal.CityCode)

                            If position > -1 Then
                                ' The origin itself is never offered as a destination.
                                If theTerminal.CityCode = _Origin Then
                                    Continue For
                                End If
                                destinationList.Add(theTerminal)
                            End If
                        Next

                        Dim theTravel As New TravelModule.Travel
                        theTravel.Type = "1"
                        theTravel.MoveCode = "1"
                        ' This throw, like any parse failure, is passed on by the catch below, so
                        ' DESTINATIONTERMINALS keeps its earlier value and an error terminal is
                        ' raised instead.
                        If destinationList.Count = 0 Then
                            Throw New Exception("Ixmemex_00011")
                        End If

                        Config.appconfig.DESTINATIONTERMINALS = destinationList.ToArray

                    Catch ex As Exception
                        Throw
                    End Try

                Else
                    clientInfo.clientIP = Address
                    ' New Guid throws on a ClientCode that is not a GUID string, and the outer
                    ' catch raises that message as an error terminal.
                    clientInfo.clientGUID = New Guid(Config.ClientCode)
                    If Not IxmemexToken Is Nothing AndAlso IxmemexToken <> "" Then
                        clientInfo.ClientName = IxmemexToken
                    End If
                    If Not LineCoCode Is Nothing AndAlso LineCoCode <> "" Then
                        clientInfo.clientToken = New Guid(LineCoCode)
                    End If
                    Dim gBR As New Ixmemex.getHandShakeRequestBody(Config.ClientCode, clientInfo)
                    Dim gBRES As New Ixmemex.getHandShakeResponseBody(clientInfo)
                    Dim GR As New Ixmemex.getHandShakeRequest(gBR)
                    Dim grsp As New Ixmemex.getHandShakeResponse(gBRES)
                    Dim cl As New Ixmemex.JSPSoapClient
                    Dim resultxml As New XmlDocument

                    Try
                        ' The response objects built above only hold placeholders; grsp is
                        ' replaced by the service reply. A transport failure becomes
                        ' Ixmemex_00012.
                        grsp = cl.getHandShake(GR)
                    Catch ex As Exception


                        Throw New Exception("Ixmemex_00012")
                    End Try

                    ' A handshake error ends the method with the server's ErrorDes as the terminal
                    ' error. On success the returned token is kept in both clientInfo and
                    ' LineCoCode, so later handshakes send it again.
                    If grsp.Body.getHandShakeResult.HasError = True Then
                        Throw New Exception(grsp.Body.getHandShakeResult.ErrorDes)
                    Else
                        clientInfo.clientToken = grsp.Body.getHandShakeResult.clientToken
                        LineCoCode = grsp.Body.getHandShakeResult.clientToken.ToString
                    End If
                    Dim destinationList As New List(Of TravelModule.Terminal)

                    ' Each line of this second file holds a path ID, an origin code and a
                    ' destination code, separated by tabs. For example, 7<TAB>3<TAB>5 with origin
                    ' 3 and code 5 present in TERMINALS gives a terminal with CityCode 5, the name
                    ' from TERMINALS and PathID 7.
                    If IO.File.Exists(AppDomain.CurrentDomain.BaseDirectory & Chr(100) & Chr(101) & Chr(115) & Chr(116) & Chr(105) & Chr(110) & Chr(97) & Chr(116) & Chr(105) & Chr(111) & Chr(110) & Chr(115) & Chr(46) & Chr(116) & Chr(120) & Chr(116)) = True Then
                        For Each Item As String In IO.File.ReadAllLines(AppDomain.CurrentDomain.BaseDirectory & Chr(100) & Chr(101) & Chr(115) & Chr(116) & Chr(105) & Chr(110) & Chr(97) & Chr(116) & Chr(105) & Chr(111) & Chr(110) & Chr(115) & Chr(46) & Chr(116) & Chr(120) & Chr(116))

                            Dim theTerminal As New TravelModule.Terminal

                            If Item <> "" Then
                                If Item.Split(Splitter).Count < 3 Then
                                    Continue For
                                ElseIf IsNumeric(Item.Split(Splitter)(0)) = False Then
                                    Continue For
                                End If

                                theTerminal.CityCode = Item.Split(Splitter)(2)
                                ' Lines whose destination code is not in TERMINALS are dropped,
                                ' because the display name comes from there.
                                Dim position = Config.appconfig.TERMINALS.ToList.FindIndex(Function(terminal) terminal.CityCode = theTerminal.CityCode)
                                If position > -1 Then
                                    theTerminal.CityName_Fa = Config.appconfig.TERMINALS(position).CityName_Fa
                                    theTerminal.PathID = Item.Split(Splitter)(0)
                                    If Item.Split(Splitter)(1) = _Origin Then
                                        destinationList.Add(theTerminal)
                                    End If

                                End If
                            End If
                        Next
                        ' A missing file and a file with no match for this origin both end in
                        ' Ixmemex_00011, and DESTINATIONTERMINALS keeps its previous value.
                        If destinationList.Count = 0 Then
                            Throw New Exception("Ixmemex_00011")
                        End If
                        Config.appconfig.DESTINATIONTERMINALS = destinationList.ToArray
                    Else

                        Throw New Exception("Ixmemex_00011")
                    End If
                End If
                RaiseEvent DataRecieve(Config.appconfig.DESTINATIONTERMINALS.ToArray)
            End If
        Catch ex As Exception
            ' Every failure, including the Ixmemex_000xx codes thrown above, arrives as a
            ' one-element array in which only Error is set. Handlers must check Error before using
            ' the list.
            Dim theTerminal As New TravelModule.Terminal
            theTerminal.Error = ex.Message
            RaiseEvent DataRecieve(New TravelModule.Terminal() {theTerminal})
        End Try
    End Sub
    ''' <summary>
    ''' Searches travels for the given condition and raises DataRecieve_Availibility with the
    ''' travels found, or with one travel that carries an error.
    ''' </summary>
    Public Shared Sub GetAvailability(theTravels As TravelModule.TravelCondition)
        Threading.Thread.Sleep(DataRefreshingTime)
        Dim TravelLice As New List(Of TravelModule.Travel)
        Try

            If Config.appconfig.XMLSERVER = Config.ServerType.Zennetro Then 'Zennetro
                Dim sefrservice As New Garmevel.renleliaPortServiceSalePortTypeClient
                Dim Source As String = ""
                Try
                    ' The search sends theTravels.Destin as Origin, leaves Destination empty, and
                    ' formats PersianToday with the numeric pattern 0000/00/00. That pattern puts
                    ' slashes after the fourth and sixth digits of an eight-digit value.
                    Dim datain As String = "<travel><Origin>" & theTravels.Destin & "</Origin><Destination></Destination><tripdate>" & Config.PersianToday.ToString("0000/00/00") & "</tripdate></travel>"
                    Source = sefrservice.SearchTravel(datain)
                Catch ex As Exception
                    Throw New Exception("Ixmemex_00012")
                End Try
                ' A JSON string reply of Not_Found parses to plain text. In that case an empty
                ' array is raised, and the message is left only on the condition object passed in.
                ' A reply that is not valid JSON throws and becomes an error travel.
                Dim serializedString As String = JsonConvert.DeserializeObject(Source).ToString
                If serializedString = "Not_Found" Then
                    theTravels.Error = Localization.Travel_Details("Travel_Details_NotAvailible", Config.appconfig.LANG).ErrorMessage
                Else
                    Try
                        ' The same wrapping trick as for destinations: each array entry becomes
                        ' one travel element under the travelList root.
                        serializedString = "{""travelList"":{""travel"":" & Source & "}}"
                        Dim myxVD As XmlDocument = JsonConvert.DeserializeXmlNode(serializedString)


                        ' Child 0 is the move code, 1 the date and 2 the capacity. A parse failure
                        ' is passed on, and a single travel carrying the error is raised.
                        For i = 0 To myxVD.ChildNodes(0).ChildNodes.Count - 1
                            Dim theTravel As New TravelModule.Travel
                            theTravel.Type = "1"
                            theTravel.MoveCode = myxVD.ChildNodes(0).ChildNodes(i).ChildNodes(0).InnerText
                            theTravel.OriginCode = theTravels.Origin
                            theTravel.OriginName = theTravels.OriginName
                            theTravel.DestinCode = theTravels.Destin
                            theTravel.DestinName = theTravels.DestinName
                            theTravel.FinalCode = theTravels.Destin
                            theTravel.FinalName = theTravels.DestinName
                            theTravel.MoveDate = myxVD.ChildNodes(0).ChildNodes(i).ChildNodes(1).InnerText
                            theTravel.Capacity = myxVD.ChildNodes(0).ChildNodes(i).ChildNodes(2).InnerText
                            ' Every Zennetro travel gets these same fixed TypeE and Description
                            ' values.
                            theTravel.TypeE = "Ixmemex"
                            theTravel.Description = "آیلند"
                            TravelLice.Add(theTravel)
                        Next
                    Catch ex As Exception
                        Throw
                    End Try
                End If
            Else
                Dim cl As New Ixmemex.JSPSoapClient
                Dim JSPDATA As New Ixmemex.JSPDATA
                Dim getJSPDataRequestBody As New Ixmemex.getJSPDataRequestBody(clientInfo)
                Dim getJSPDataResponseBody As New Ixmemex.getJSPDataResponseBody(JSPDATA)


                Dim getJSPData As New Ixmemex.getJSPDataRequest(getJSPDataRequestBody)
                Dim getJSPDataRespo As New Ixmemex.getJSPDataResponse(getJSPDataResponseBody)
                Dim cclient As New Ixmemex.JSPSoapClient


                Try
                    ' The request carries only clientInfo, so the reply is not filtered by the
                    ' requested route. The route is applied below when choosing a path. A
                    ' transport failure becomes Ixmemex_00012.
                    getJSPDataRespo = cclient.Ixmemex_JSPSoap_getJSPData(getJSPData)
                Catch ex As Exception

                    Throw New Exception("Ixmemex_00012")
                End Try

                ' When the result is null, a single travel carrying the error is raised.
                If getJSPDataRespo.Body.getJSPDataResult Is Nothing Then
                    Dim theTravel As New TravelModule.Travel
                    theTravel.Error = Localization.Travel_Details("Travel_Details_NotAvailible", Config.appconfig.LANG).ErrorMessage
                    TravelLice.Add(theTravel)
                Else

                    ' Each ship type becomes one travel, with Type and MoveCode both set to
                    ' shipTypeID. If JSPShipTypeList or JSPSeaPathList is Nothing, Length throws
                    ' and an error travel is raised.
                    For i = 0 To getJSPDataRespo.Body.getJSPDataResult.JSPShipTypeList.Length - 1
                        Dim theTravel As New TravelModule.Travel
                        theTravel.Type = getJSPDataRespo.Body.getJSPDataResult.JSPShipTypeList(i).shipTypeID
                        theTravel.MoveCode = getJSPDataRespo.Body.getJSPDataResult.JSPShipTypeList(i).shipTypeID
                        For k = 0 To getJSPDataRespo.Body.getJSPDataResult.JSPSeaPathList.Length - 1
                            ' The first sea path whose fromPortID and toPortID equal the requested
                            ' origin and destination supplies PathID. If none matches, PathID
                            ' keeps its default, and Reserve later sends that default.
                            If getJSPDataRespo.Body.getJSPDataResult.JSPSeaPathList(k).fromPortID = theTravels.Origin And getJSPDataRespo.Body.getJSPDataResult.JSPSeaPathList(k).toPortID = theTravels.Destin Then
                                theTravel.PathID = getJSPDataRespo.Body.getJSPDataResult.JSPSeaPathList(k).pathID
                                Exit For
                            End If
                        Next
                        theTravel.OriginCode = theTravels.Origin
                        theTravel.OriginName = theTravels.OriginName
                        theTravel.DestinCode = theTravels.Destin
                        theTravel.DestinName = theTravels.DestinName
                        theTravel.FinalCode = theTravels.Destin
                        theTravel.FinalName = theTravels.DestinName
                        ' TypeE holds the ship type's availability value and Description its name,
                        ' not the fixed strings used for Zennetro.
                        theTravel.TypeE = getJSPDataRespo.Body.getJSPDataResult.JSPShipTypeList(i).shipTypeAvb
                        theTravel.Description = getJSPDataRespo.Body.getJSPDataResult.JSPShipTypeList(i).shipTypeName
                        TravelLice.Add(theTravel)
                    Next
                End If
            End If
            RaiseEvent DataRecieve_Availibility(TravelLice.ToArray)
        Catch ex As Exception
            Dim theTravel As New TravelModule.Travel
            theTravel.Error = ex.Message
            RaiseEvent DataRecieve_Availibility(New TravelModule.Travel() {theTravel})
        End Try
    End Sub
    ''' <summary>
    ''' Looks up a passenger by national code and returns a TravelModule.Seat whose Error starts
    ''' empty. It is declared without As, so it returns Object and callers must cast the result.
    ''' </summary>
    Public Shared Function GetPersonalInfo(_MelliCode As String)
        _MelliCode = _MelliCode
        Threading.Thread.Sleep(DataRefreshingTime)
        Dim theSeat As New TravelModule.Seat
        theSeat.Error = ""
        Dim counter As Integer = 0

        ' In this branch, service failures and invalid JSON are thrown to the caller instead of
        ' being written to the seat's Error. A reply whose fields can't be read gives Ixmemex_00012.
        If Config.appconfig.XMLSERVER = Config.ServerType.Zennetro Then
            Dim sefrservice As New Garmevel.renleliaPortServiceSalePortTypeClient
            Dim destinations As String = ""
            Try
                destinations = sefrservice.CheckNationalId(_MelliCode)
            Catch ex As Exception

                Throw New Exception("Ixmemex_00012")
            End Try
            ' Known plain-text replies get fixed messages, and any other reply without a brace is
            ' copied into Error as it stands.
            If destinations = "invalidFormat" Then
                theSeat.Error = "کد ملی نادرست است"
            ElseIf destinations = "linecodeisempty" Then
                theSeat.Error = "کد کانال فروش الزامی است مجدد تلاش فرمایید"
            ElseIf Not destinations.Contains("{") Then
                theSeat.Error = destinations
            Else
                Dim dd As String = JsonConvert.DeserializeObject(destinations).ToString
                Try
                    ' Wrapping under NationalID gives that root element. The loop reads the
                    ' children of the root's first child, so the fields must be nested one level
                    ' inside the reply's top object.
                    dd = "{""NationalID"":" & destinations & "}"

                    Dim myxVD As XmlDocument = JsonConvert.DeserializeXmlNode(dd)



                    ' Fields are recognised by name, but each value is read from a fixed position:
                    ' FName from child 0, LName from 1, Jensiat from 2 and birthDate from 3.
                    For i = 0 To myxVD.ChildNodes(0).ChildNodes(0).ChildNodes.Count - 1
                        If myxVD.ChildNodes(0).ChildNodes(0).ChildNodes(i).Name = "FName" Then
                            theSeat.FirstName = myxVD.ChildNodes(0).ChildNodes(0).ChildNodes(0).InnerText
                        ElseIf myxVD.ChildNodes(0).ChildNodes(0).ChildNodes(i).Name = "LName" Then
                            theSeat.LastName = myxVD.ChildNodes(0).ChildNodes(0).ChildNodes(1).InnerText
                        ElseIf myxVD.ChildNodes(0).ChildNodes(0).ChildNodes(i).Name = "Jensiat" Then
                            theSeat.Sex = myxVD.ChildNodes(0).ChildNodes(0).ChildNodes(2).InnerText
                        ElseIf myxVD.ChildNodes(0).ChildNodes(0).ChildNodes(i).Name = "birthDate" Then
                            ' Age is the current year part of PersianToday (the value divided by
                            ' 10000, remainder dropped) minus the birth value. If that year part
                            ' is Y, a birth value of Y-30 gives Age 30. A non-numeric birth value
                            ' throws and is caught below.
                            theSeat.Age = Config.PersianToday \ 10000 - myxVD.ChildNodes(0).ChildNodes(0).ChildNodes(3).InnerText
                        End If
                    Next

                Catch ex As Exception
                    ' Any parse or conversion failure keeps the fields already set and puts
                    ' Ixmemex_00012 in Error.
                    theSeat.Error = "Ixmemex_00012"
                End Try
            End If
        Else
            Dim Jsp As New Ixmemex.JSPSoapClient
            Dim person As New Ixmemex.JSPDATA
            Dim PersonCheck As New Ixmemex.PersonCheck
            Dim ticketInfo As New Ixmemex.TicketInfo

            Dim getPRequestBody As New Ixmemex.getPersonInfoRequestBody(clientInfo, _MelliCode)
            Dim getPResponseBody As New Ixmemex.getPersonInfoResponseBody(PersonCheck)
            Dim getr As New Ixmemex.getPersonInfoRequest(getPRequestBody)
            Dim getres As New Ixmemex.getPersonInfoResponse(getPResponseBody)

            Dim CL As New Ixmemex.JSPSoapClient

            ' In this branch nothing is thrown: a transport failure and a failure while reading
            ' the reply both set Error to Ixmemex_00012.
            Try
                getres = CL.getPersonInfo(getr)
                If getres.Body.getPersonInfoResult Is Nothing Then
                    theSeat.Error = Localization.Travel_Details("Travel_Details_NotAvailible", Config.appconfig.LANG).ErrorMessage
                Else

                    ' An errorCode above zero means the lookup failed, and errorDes is shown as
                    ' the error. Otherwise the name, passenger type, national code and sex are
                    ' taken from the server.
                    If getres.Body.getPersonInfoResult.errorCode > 0 Then
                        theSeat.Error = getres.Body.getPersonInfoResult.errorDes
                    Else
                        theSeat.FirstName = getres.Body.getPersonInfoResult.firstName
                        theSeat.LastName = getres.Body.getPersonInfoResult.lastName
                        theSeat.PassengerTypeID = getres.Body.getPersonInfoResult.passengerTypeID
                        theSeat.Age = Config.PersianToday \ 10000 - getres.Body.getPersonInfoResult.birthYear
                        theSeat.MelliCode = getres.Body.getPersonInfoResult.nationalCode
                        theSeat.Sex = getres.Body.getPersonInfoResult.sex
                    End If
                End If

            Catch ex As Exception
                theSeat.Error = "Ixmemex_00012"
            End Try
        End If
        Return (theSeat)
    End Function
    ''' <summary>
    ''' Reserves the selected seats, fills each seat's TicketID and Cost and sets TPrice to their
    ''' sum, then raises Reserved with the same object. Error is cleared first, so any text in it
    ''' afterwards comes from this call.
    ''' </summary>
    Public Shared Sub Reserve(_Travel As TravelModule.Travel)
        Threading.Thread.Sleep(DataRefreshingTime)
        _Travel.Error = ""
        Dim totallPrice As Integer = 0
        If Config.appconfig.XMLSERVER = Config.ServerType.Zennetro Then
            Dim sefrservice As New Garmevel.renleliaPortServiceSalePortTypeClient
            Dim gde As New Garmevel.GetDestinationsRequest
            Dim gdre As New Garmevel.GetDestinationsResponse

            Dim _seats As String = ""

            Dim utf8 As New System.Text.UTF8Encoding(True)

            If _Travel.SelectedSeats IsNot Nothing Then

                ' Each seat becomes a block opened and closed by ##, holding key$$value$$## pairs,
                ' and every block after the first is preceded by one extra #. For example, one
                ' seat with name A, family B and no national code gives
                ' ##name$$A$$##family$$B$$####.
                For c = 0 To _Travel.SelectedSeats.Length - 1
                    If c > 0 Then
                        _seats = _seats + "#"
                    End If
                    _seats = _seats + "##"
                    _seats = _seats & If(_Travel.SelectedSeats(c).FirstName Is Nothing, "", "name$$" & utf8.GetString(utf8.GetBytes(_Travel.SelectedSeats(c).FirstName)) & "$$##")

                    _seats = _seats & If(_Travel.SelectedSeats(c).LastName Is Nothing, "", "family$$" & utf8.GetString(utf8.GetBytes(_Travel.SelectedSeats(c).LastName)) & "$$##")

                    _seats = _seats & If(_Travel.SelectedSeats(c).MelliCode Is Nothing, "", "nationalCode$$" & _Travel.SelectedSeats(c).MelliCode & "$$##")
                    ' sex is always sent as false. sex and birthYear are only added when the
                    ' national code is present, and birthYear is the current year part of
                    ' PersianToday minus the seat's Age.
                    _seats = _seats & If(_Travel.SelectedSeats(c).MelliCode Is Nothing, "", "sex$$false$$##")
                    _seats = _seats & If(_Travel.SelectedSeats(c).MelliCode Is Nothing, "", "birthYear$$" & (Config.PersianToday \ 10000 - _Travel.SelectedSeats(c).Age) & "$$##")

                    _seats = _seats + "##"
                Next

            End If
            Dim _inputData As String
            ' If nothing is left once the markers are stripped, no seat had any field, and the
            ' passengers element is left out.
            If _seats.Replace("##", "").Replace("##", "").Replace("#", "") <> "" Then
                _inputData = "<input><moveCode>" & _Travel.MoveCode & "</moveCode><passengers>" & _seats & "</passengers></input>"
            Else
                _inputData = "<input><moveCode>" & _Travel.MoveCode & "</moveCode></input>"
            End If

            Dim datain As String = _inputData
            Dim Source As String = ""
            Try
                ' On failure Source stays empty, so the wrapped string below is invalid JSON and
                ' parsing fails as well.
                Source = sefrservice.ReserveTicket(datain)
            Catch ex As Exception
                _Travel.Error = "Ixmemex_00012"
            End Try
            Try
                Dim TicketList As XmlDocument

                Dim serializedString As String = "{""travels"":{""ticket"":" & Source & "}}"
                TicketList = JsonConvert.DeserializeXmlNode(serializedString)

                ' Returned tickets are matched to seats by national code (child 0), which gives
                ' TicketID from child 1 and Cost from child 2. Tickets with no matching seat are
                ' ignored, and a Nothing SelectedSeats throws into the Ixmemex_00016 path.
                For i = 0 To TicketList.ChildNodes(0).ChildNodes.Count - 1
                    Dim index = _Travel.SelectedSeats.ToList.FindIndex(Function(seat) seat.MelliCode = TicketList.ChildNodes(0).ChildNodes(i).ChildNodes(0).InnerText)
                    If index > -1 Then
                        _Travel.SelectedSeats(index).TicketID = TicketList.ChildNodes(0).ChildNodes(i).ChildNodes(1).InnerText
                        _Travel.SelectedSeats(index).Cost = TicketList.ChildNodes(0).ChildNodes(i).ChildNodes(2).InnerText
                        totallPrice = totallPrice + _Travel.SelectedSeats(index).Cost
                    End If
                Next
                _Travel.TPrice = totallPrice


            Catch ex As Exception

                ' A parse failure here overwrites a Ixmemex_00012 set by a failed call above.
                _Travel.Error = "Ixmemex_00016"
            End Try

        Else

            ' Unlike the Zennetro branch, SelectedSeats is not checked for Nothing here and must be
            ' set. One getNewTicket call is made per seat. The loop continues after a failure, so
            ' earlier seats stay reserved, and Error keeps only the last failure.
            For i = 0 To _Travel.SelectedSeats.Length - 1

                Dim cl As New Ixmemex.JSPSoapClient
                Dim JSPDATA As New Ixmemex.JSPDATA
                Dim personInfo As New Ixmemex.PersonInfo
                personInfo.firstName = _Travel.SelectedSeats(i).FirstName
                personInfo.lastName = _Travel.SelectedSeats(i).LastName
                personInfo.nationalCode = _Travel.SelectedSeats(i).MelliCode
                personInfo.sex = False
                personInfo.birthYear = Config.PersianToday \ 10000 - _Travel.SelectedSeats(i).Age
                ' Type and PathID come from the travel chosen in GetAvailability, and branchID is
                ' the client GUID. A ClientCode that is not a GUID string throws here, outside the
                ' per-seat catch.
                personInfo.shipTypeID = _Travel.Type
                personInfo.branchID = New Guid(Config.ClientCode)
                personInfo.pathID = _Travel.PathID
                Dim ticketInfo As New Ixmemex.TicketInfo


                Dim getNREQ As New Ixmemex.getNewTicketRequestBody(clientInfo, personInfo)
                Dim getNRESP As New Ixmemex.getNewTicketResponseBody(ticketInfo)
                Dim gt As New Ixmemex.getNewTicketRequest(getNREQ)
                Dim gtres As New Ixmemex.getNewTicketResponse(getNRESP)


                Dim cc As New Ixmemex.JSPSoapClient
                Try
                    gtres = cc.getNewTicket(gt)
                    If gtres.Body.getNewTicketResult Is Nothing Then
                        _Travel.Error = Localization.Travel_Details("Travel_Details_NotAvailible", Config.appconfig.LANG).ErrorMessage
                    Else
                        ' An errorCode above zero records errorDes, but the returned fields are
                        ' still copied into the seat and its cost is still added to the total.
                        If gtres.Body.getNewTicketResult.errorCode > 0 Then
                            _Travel.Error = gtres.Body.getNewTicketResult.errorDes
                        End If
                        _Travel.SelectedSeats(i).TicketID = gtres.Body.getNewTicketResult.ticketID
                        _Travel.SelectedSeats(i).Cost = gtres.Body.getNewTicketResult.cost
                        _Travel.SelectedSeats(i).Sex = gtres.Body.getNewTicketResult.sex
                        _Travel.SelectedSeats(i).QR = gtres.Body.getNewTicketResult.QR
                        _Travel.SelectedSeats(i).ExportGate = gtres.Body.getNewTicketResult.exportGate
                        _Travel.SelectedSeats(i).DownDes = gtres.Body.getNewTicketResult.downDes
                        _Travel.SelectedSeats(i).Title = gtres.Body.getNewTicketResult.title
                        _Travel.SelectedSeats(i).Number = gtres.Body.getNewTicketResult.number
                        _Travel.SelectedSeats(i).AgeTypeName = gtres.Body.getNewTicketResult.ageTypeName
                        _Travel.SelectedSeats(i).ShipTypeName = gtres.Body.getNewTicketResult.shipTypeName
                        _Travel.SelectedSeats(i).PersonTypeName = gtres.Body.getNewTicketResult.personTypeName
                        _Travel.SelectedSeats(i).PathName = gtres.Body.getNewTicketResult.pathName
                        totallPrice = totallPrice + gtres.Body.getNewTicketResult.cost
                    End If
                Catch ex As Exception
                    _Travel.Error = "Ixmemex_00012"
                End Try
            Next
            _Travel.TPrice = totallPrice
        End If
        ' If a Reserved handler throws, Error is set to the exception's message and the event is
        ' raised once more with the same object. An exception from that second raise is not caught
        ' here.
        Try

            RaiseEvent Reserved(_Travel)

        Catch ex As Exception
            _Travel.Error = ex.Message
            RaiseEvent Reserved(_Travel)
        End Try
    End Sub
    ''' <summary>
    ''' Confirms payment through SaleVerify, waits, then raises Bought with the same travel object.
    ''' Its Error field tells whether verification succeeded.
    ''' </summary>
    Public Shared Sub Buy(_Travel As TravelModule.Travel)
        Dim theresult = SaleVerify(_Travel)
        Threading.Thread.Sleep(DataRefreshingTime)
        RaiseEvent Bought(theresult)
    End Sub

    Public Shared Sub SaleCancel(_Travel As TravelModule.Travel)
        Threading.Thread.Sleep(DataRefreshingTime)


        ' MaxResendCount is 0, so counter < MaxResendCount is never true. The Do loop therefore
        ' runs once and ends at Exit Do.
        Dim counter As Integer = 0
        Dim MaxResendCount As Integer = 0
        _Travel.Error = ""
        Try
            Do
                ' For the Zennetro server nothing is cancelled, and Canceled is raised with an
                ' empty Error.
                If Config.appconfig.XMLSERVER = Config.ServerType.Zennetro Then
                Else
                    'For each seat 
                    'call canceltick
                    For i = 0 To _Travel.SelectedSeats.Length - 1

                        Dim cl As New Ixmemex.JSPSoapClient
                        Dim JSPDATA As New Ixmemex.JSPDATA
                        Dim personInfo As New Ixmemex.PersonInfo

                        Dim thejspres As New Ixmemex.JSPResult
                        ' Each seat is cancelled separately by its TicketID.
                        Dim getCancelTickrebo As New Ixmemex.getCancelTicketByIDRequestBody(clientInfo, _Travel.SelectedSeats(i).TicketID)
                        Dim getCancelTickresbo As New Ixmemex.getCancelTicketByIDResponseBody(thejspres)
                        Dim gt As New Ixmemex.getCancelTicketByIDRequest(getCancelTickrebo)
                        Dim gtres As New Ixmemex.getCancelTicketByIDResponse(getCancelTickresbo)
                        Dim cc As New Ixmemex.JSPSoapClient

                        Try
                            gtres = cc.getCancelTicketByID(gt)
                            ' Server errors from successive seats are joined with #.
                            If gtres.Body.getCancelTicketByIDResult.HasError = True Then

                                If _Travel.Error <> "" Then
                                    _Travel.Error = _Travel.Error & "#"
                                End If
                                _Travel.Error = _Travel.Error & gtres.Body.getCancelTicketByIDResult.ResultDes
                                If counter < MaxResendCount AndAlso Not _Travel.Error.Contains("Ixmemex_00014") Then
                                    counter = counter + 1
                                    Continue Do
                                End If
                            End If


                        Catch ex As Exception
                            ' An exception replaces the errors collected so far with
                            ' Ixmemex_00012.
                            _Travel.Error = "Ixmemex_00012"
                        End Try
                        Try
                            ' While Error is non-empty, it is appended as a line to a log file in
                            ' the base directory. Because Error accumulates, later seats write the
                            ' earlier messages again. Failures while writing the log are ignored.
                            If _Travel.Error Is Nothing OrElse _Travel.Error = "" Then
                            Else
                                Dim ErrorMessage As String = "Error : " & _Travel.Error

                                Dim myfs As FileStream

                                If System.IO.File.Exists(AppDomain.CurrentDomain.BaseDirectory & Chr(83) & Chr(97) & Chr(102) & Chr(97) & Chr(114) & Chr(76) & Chr(111) & Chr(103) & Chr(46) & Chr(116) & Chr(120) & Chr(116) + "") = False Then

                                    myfs = New FileStream(AppDomain.CurrentDomain.BaseDirectory & Chr(83) & Chr(97) & Chr(102) & Chr(97) & Chr(114) & Chr(76) & Chr(111) & Chr(103) & Chr(46) & Chr(116) & Chr(120) & Chr(116), FileMode.Create)
                                Else
                                    myfs = New FileStream(AppDomain.CurrentDomain.BaseDirectory & Chr(83) & Chr(97) & Chr(102) & Chr(97) & Chr(114) & Chr(76) & Chr(111) & Chr(103) & Chr(46) & Chr(116) & Chr(120) & Chr(116), FileMode.Append)
                                End If

                                Dim FileContent As New StreamWriter(myfs)
                                FileContent.WriteLine(ErrorMessage)
                                FileContent.Flush()
                                FileContent.Close()
                                myfs.Close()
                            End If

                        Catch ex As Exception

                        End Try
                    Next
                End If
                Exit Do
            Loop


            ' Error is cleared before Canceled is raised, so per-seat cancel failures reach only
            ' the log file. Only an exception outside the per-seat handling, such as a Nothing
            ' SelectedSeats, reaches the handler.
            _Travel.Error = ""
            RaiseEvent Canceled(_Travel)
        Catch ex As Exception
            _Travel.Error = ex.Message
            RaiseEvent Canceled(_Travel)
        End Try

    End Sub
    ''' <summary>
    ''' Confirms the reserved tickets using _Travel.PaymentData and returns the same object.
    ''' Failures go into Error, which is cleared at the start, and the outer catch turns any thrown
    ''' exception into its message.
    ''' </summary>
    Public Shared Function SaleVerify(_Travel As TravelModule.Travel) As TravelModule.Travel
        Threading.Thread.Sleep(DataRefreshingTime)
        _Travel.Error = ""
        Try
            Dim counter As Integer
            ' Outside demo mode, a Zennetro reply of invalidFormat or Not_Found is retried up to
            ' three more times. In demo mode it is not retried.
            If Config.appconfig.IsDemoMode = False Then
                counter = 3
            Else
                counter = 0
            End If

            Dim counterError As Integer

            If Config.appconfig.XMLSERVER = Config.ServerType.Zennetro Then
                counterError = 0
                Dim datain As String
                Dim logdata As String = ""
                Dim Source As String
                Do
                    Dim sefrservice As New Garmevel.renleliaPortServiceSalePortTypeClient
                    datain = ""

                    Dim tickettext As String = ""
                    ' Ticket IDs are joined with #; for example, IDs 11 and 12 give 11#12.
                    For i = 0 To _Travel.SelectedSeats.Length - 1
                        If i > 0 Then
                            tickettext = tickettext & "#"
                        End If
                        tickettext = tickettext & _Travel.SelectedSeats(i).TicketID
                    Next
                    datain = datain + "##"
                    datain = datain & "<verify><ticketNum>" & tickettext & "</ticketNum>"
                    datain = datain & "<trackingNum>" & _Travel.PaymentData.TerminalID & "</trackingNum>"
                    datain = datain & "<paymentCode>" & _Travel.PaymentData.TraceNumber & "</paymentCode>"
                    ' Dashes are removed from the card number, and ChrW(16) characters are
                    ' replaced by backslashes.
                    Dim cardText As String = _Travel.PaymentData.CardNumber.Replace("-", "").Replace(ChrW(16), "\")
                    datain = datain & "<CardNumber>" & cardText & "</CardNumber>"
                    ' The last three characters of DateAndTime are dropped. A value shorter than
                    ' three characters makes Substring throw, and that message ends up in Error.
                    datain = datain & "<Datentime>" & _Travel.PaymentData.DateAndTime.Substring(0, _Travel.PaymentData.DateAndTime.Length - 3) & "</Datentime>"
                    datain = datain & "</verify>"


                    datain = datain + "##"
                    ' The log copy has the card number passed through MaskCardNumber, while datain
                    ' with the full number is what the service receives.
                    logdata = datain.Replace("<CardNumber>" & cardText & "</CardNumber>", "<CardNumber>" & MaskCardNumber(cardText) & "</CardNumber>")
                    Source = ""
                    Try
                        Source = sefrservice.VerifyTicket(datain)
                        ' With counter at 3, a reply of Not_Found on every attempt gives four
                        ' calls in all: counterError goes 1, 2, 3, and then the check fails and
                        ' Exit Do runs.
                        If counterError < counter AndAlso (Source = "invalidFormat" Or Source = "Not_Found") Then
                            counterError = counterError + 1
                            Continue Do
                        End If
                        Exit Do


                    Catch ex As Exception
                        ' Exceptions are retried up to three times whatever the demo setting.
                        ' After that, Ixmemex_00012 is thrown and ends up in Error through the
                        ' outer catch.
                        If counterError < 3 Then
                            counterError = counterError + 1
                            Continue Do
                        End If
                        Throw New Exception("Ixmemex_00012")
                    End Try
                Loop
                ' After the loop, a final invalidFormat or Not_Found reply becomes Error, and any
                ' other reply text counts as success.
                If Source = "invalidFormat" Or Source = "Not_Found" Then
                    _Travel.Error = Source
                End If

                Try
                    ' Writes one log line of the form masked request # reply # retry count.
                    ' Failures while writing it are ignored.
                    If Not System.IO.File.Exists(AppDomain.CurrentDomain.BaseDirectory & Chr(83) & Chr(97) & Chr(102) & Chr(97) & Chr(114) & Chr(76) & Chr(111) & Chr(103) & Chr(46) & Chr(116) & Chr(120) & Chr(116)) = True Then
                        Dim myfs As New FileStream(AppDomain.CurrentDomain.BaseDirectory & Chr(83) & Chr(97) & Chr(102) & Chr(97) & Chr(114) & Chr(76) & Chr(111) & Chr(103) & Chr(46) & Chr(116) & Chr(120) & Chr(116), FileMode.Create)

                        Dim FileContent As New StreamWriter(myfs)
                        FileContent.WriteLine(logdata & "#" & If(Source Is Nothing, "", Source) & "#" & counterError)
                        FileContent.Flush()
                        FileContent.Close()
                        myfs.Close()
                    Else
                        Dim myfs As New FileStream(AppDomain.CurrentDomain.BaseDirectory & Chr(83) & Chr(97) & Chr(102) & Chr(97) & Chr(114) & Chr(76) & Chr(111) & Chr(103) & Chr(46) & Chr(116) & Chr(120) & Chr(116), FileMode.Append)

                        Dim FileContent As New StreamWriter(myfs)
                        FileContent.WriteLine(logdata & "#" & If(Source Is Nothing, "", Source) & "#" & counterError)
                        FileContent.Flush()
                        FileContent.Close()
                        myfs.Close()
                    End If
                Catch ex As Exception

                End Try
            Else
                ' clientInfo is shared, so ClientName stays set to this terminal ID for every
                ' later request, including handshakes when IxmemexToken is empty.
                clientInfo.ClientName = _Travel.PaymentData.TerminalID
                For i = 0 To _Travel.SelectedSeats.Length - 1
                    Dim cl As New Ixmemex.JSPSoapClient
                    Dim JSPDATA As New Ixmemex.JSPDATA
                    Dim personInfo As New Ixmemex.PersonInfo
                    Dim thejspres As New Ixmemex.JSPResult
                    ' Every seat's confirm sends the same PaymentData.Amount, converted with CLng,
                    ' and the same RRN.
                    Dim getCRREQ As New Ixmemex.getConfirmTicketByIDRRNRequestBody(clientInfo, _Travel.SelectedSeats(i).TicketID, CLng(_Travel.PaymentData.Amount), _Travel.PaymentData.RRN)
                    Dim getCRRESP As New Ixmemex.getConfirmTicketByIDRRNResponseBody(thejspres)
                    Dim getCR As New Ixmemex.getConfirmTicketByIDRRNRequest(getCRREQ)
                    Dim getCRRES As New Ixmemex.getConfirmTicketByIDRRNResponse(getCRRESP)

                    Try
                        getCRRES = cl.getConfirmTicketByIDRRN(getCR)
                        If getCRRES.Body.getConfirmTicketByIDRRNResult.HasError = True Then
                            If _Travel.Error <> "" Then
                                _Travel.Error = _Travel.Error & "#"
                            End If
                            _Travel.Error = _Travel.Error & getCRRES.Body.getConfirmTicketByIDRRNResult.ResultDes

                        End If
                        ' TicketNo is taken from ResultValue even when HasError is set.
                        _Travel.SelectedSeats(i).TicketNo = getCRRES.Body.getConfirmTicketByIDRRNResult.ResultValue
                    Catch ex As Exception
                        ' An exception appends Ixmemex_00012 directly to any earlier error text.
                        _Travel.Error = _Travel.Error & "Ixmemex_00012"
                    End Try

                    Try
                        ' The log line starts with the ticket ID and is followed by TicketNo,
                        ' Number, QR and Error, each preceded by #. QR is written whenever Number
                        ' is set.
                        Dim ErrorMessage As String = "Ticket ID : " & CStr(_Travel.SelectedSeats(i).TicketID)

                        Dim myfs As FileStream

                        If System.IO.File.Exists(AppDomain.CurrentDomain.BaseDirectory & Chr(83) & Chr(97) & Chr(102) & Chr(97) & Chr(114) & Chr(76) & Chr(111) & Chr(103) & Chr(46) & Chr(116) & Chr(120) & Chr(116) + "") = False Then

                            myfs = New FileStream(AppDomain.CurrentDomain.BaseDirectory & Chr(83) & Chr(97) & Chr(102) & Chr(97) & Chr(114) & Chr(76) & Chr(111) & Chr(103) & Chr(46) & Chr(116) & Chr(120) & Chr(116), FileMode.Create)
                        Else
                            myfs = New FileStream(AppDomain.CurrentDomain.BaseDirectory & Chr(83) & Chr(97) & Chr(102) & Chr(97) & Chr(114) & Chr(76) & Chr(111) & Chr(103) & Chr(46) & Chr(116) & Chr(120) & Chr(116), FileMode.Append)
                        End If

                        Dim FileContent As New StreamWriter(myfs)

                        If _Travel.SelectedSeats(i).TicketNo Is Nothing = False Then
                            ErrorMessage = ErrorMessage & "#" & _Travel.SelectedSeats(i).TicketNo
                        End If

                        If _Travel.SelectedSeats(i).Number Is Nothing = False Then
                            ErrorMessage = ErrorMessage & "#" & _Travel.SelectedSeats(i).Number
                        End If


                        If _Travel.SelectedSeats(i).Number Is Nothing = False Then
                            ErrorMessage = ErrorMessage & "#" & _Travel.SelectedSeats(i).QR
                        End If

                        If Not _Travel.Error Is Nothing AndAlso _Travel.Error <> "" Then
                            ErrorMessage = ErrorMessage & "#" & _Travel.Error
                        End If


                        FileContent.WriteLine(ErrorMessage)
                        FileContent.Flush()
                        FileContent.Close()
                        myfs.Close()
                    Catch ex As Exception

                    End Try

                    ' The loop stops at the first seat that leaves Error non-empty, so later seats
                    ' are not confirmed.
                    If _Travel.Error IsNot Nothing AndAlso _Travel.Error <> "" Then
                        Exit For
                    End If

                Next
            End If

            Return (_Travel)
        Catch ex As Exception
            _Travel.Error = ex.Message
            Return (_Travel)

        End Try


    End Function
    ''' <summary>
    ''' Keeps the last four characters and replaces the rest with *, so abcdefgh becomes ****efgh. A
    ''' value of four or fewer characters is fully masked, and Nothing gives an empty string.
    ''' </summary>
    Private Shared Function MaskCardNumber(_CardNumber As String) As String
        If _CardNumber Is Nothing Then Return ""
        If _CardNumber.Length <= 4 Then Return New String("*"c, _CardNumber.Length)
        Return New String("*"c, _CardNumber.Length - 4) & _CardNumber.Substring(_CardNumber.Length - 4)
    End Function
    ''' <summary>
    ''' Draws a linear barcode of _Data on a white bitmap twice the requested height, then copies
    ''' that bitmap's lower half into a new _Width by _Height bitmap. The new bitmap is returned as
    ''' Object.
    ''' </summary>
    Public Shared Function Creat_Barcode(_Data As String, _Width As Integer, _Height As Integer)
        Dim Barcode As New OnBarcode.Barcode.Linear With {.Data = _Data, .UOM = OnBarcode.Barcode.UnitOfMeasure.PIXEL, .X = 1, .Y = _Height, .LeftMargin = 0, .RightMargin = 0,
.TopMargin = 0, .BottomMargin = 0, .Resolution = 90 * 2, .BarcodeWidth = _Width * 2, .BarcodeHeight = _Height * 2 * 2, .BarAlignment = OnBarcode.Barcode.AlignmentHori.CENTER,
 .AutoResize = True, .Rotate = OnBarcode.Barcode.Rotate.Rotate0, .ShowText = False, .TextFont = New Drawing.Font(Chr(98) & Chr(97) & Chr(114) & Chr(99) & Chr(111) & Chr(100) & Chr(101) & Chr(49) & Chr(50) & Chr(56), 16, Drawing.FontStyle.Regular),
             .TextMargin = 6, .Format = Drawing.Imaging.ImageFormat.Gif}


        Dim bmp1 As New Drawing.Bitmap(_Width, _Height * 2)
        Dim graph1 As System.Drawing.Graphics
        graph1 = Drawing.Graphics.FromImage(bmp1)
        graph1.Clear(Drawing.Color.White)
        Barcode.drawBarcode(graph1)
        Dim bmp2 As New Drawing.Bitmap(_Width, _Height)
        Dim graph2 As System.Drawing.Graphics = Drawing.Graphics.FromImage(bmp2)
        ' Source rows _Height to 2*_Height-1 are copied to the top of bmp2. For example, with a
        ' width of 200 and a height of 50, the barcode is drawn on a 200 by 100 bitmap and rows 50
        ' to 99 are returned.
        graph2.DrawImage(bmp1, New Drawing.Rectangle(0, 0, _Width, _Height), New Drawing.Rectangle(0, _Height, _Width, _Height), Drawing.GraphicsUnit.Pixel)
        Return (bmp2)
    End Function

End Class
End Namespace
