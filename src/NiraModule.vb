' Wraps a remote ticketing web service. Each public call builds a GET URL from MySetting values
' and fields of the passed Travel or TravelCondition, blocks on WebRequest, and parses the reply
' as XML, with Json.NET converting JSON replies first. It then copies recognised element names
' into TravelModule objects. Results mostly leave through the shared events declared below rather
' than as return values, and failures arrive the same way, as an object whose Error text is filled
' in. The calls depend on each other's output: terminal codes feed GetAvailability, whose MoveCode
' feeds GetFare and Reserve, whose PNR and ticket numbers feed Change_Status, Refund and the
' ticket download. Reserve, Refund, Change_Status, GetTicketInfo and DownloadTicket also append
' each request URL, with the token masked, and the raw reply to SeatService.txt in the
' application's base directory.
Imports System.Net
Imports TravelModule
Imports System.Threading
Imports Newtonsoft.Json

Namespace Brirezo
Public Class NiraModule
#Region "DATA"
    ''' <summary>
    ''' Every event is Shared, so one subscription sees results from every caller in the process,
    ''' and handlers run synchronously on the thread that called the fetching method.
    ''' </summary>
    Public Delegate Sub TicketDataRecieveEventHandler(ByVal _Travel As TravelModule.Travel)
    ''' <summary>
    ''' Raised at the end of GetTicketInfo with the same Travel it was given, whether parsing
    ''' succeeded or not.
    ''' </summary>
    Public Shared Event TicketDataRecieve As TicketDataRecieveEventHandler
    Public Delegate Sub TicketPrintDataRecieveEventHandler(ByVal _Travel As TravelModule.Travel)
    ''' <summary>
    ''' Raised by GetTicketPrintData with the Travel that DownloadTicket filled in.
    ''' </summary>
    Public Shared Event TicketPrintDataRecieve As TicketPrintDataRecieveEventHandler

    Public Delegate Sub DataRecieveEventHandler(ByVal _Terminals() As TravelModule.Terminal)
    ''' <summary>
    ''' Carries the parsed terminal list from GetDestinationTerminal; on failure it carries a
    ''' one-element array whose Terminal has Error set.
    ''' </summary>
    Public Shared Event DataRecieve As DataRecieveEventHandler

    Public Delegate Sub DataRecieve_AvailibilityEventHandler(ByVal _Travels() As TravelModule.Travel)
    ''' <summary>
    ''' Carries GetAvailability results; a failure arrives as a Travel in the array whose Error is
    ''' set.
    ''' </summary>
    Public Shared Event DataRecieve_Availibility As DataRecieve_AvailibilityEventHandler

    Public Delegate Sub DataRecieve_FareEventHandler(ByVal _Travel As TravelModule.Travel)
    ''' <summary>
    ''' Raised by GetFare with the caller's own Travel, updated in place with price, seats or Error.
    ''' </summary>
    Public Shared Event DataRecieve_Fare As DataRecieve_FareEventHandler

    Public Delegate Sub ReservedEventHandler(ByVal _Travel As TravelModule.Travel)
    ''' <summary>
    ''' Raised by Reserve with the caller's Travel after the service reply has been applied to it.
    ''' </summary>
    Public Shared Event Reserved As ReservedEventHandler

    Public Delegate Sub BoughtEventHandler(ByVal _Travel As TravelModule.Travel)
    ''' <summary>
    ''' Raised by Buy with whatever DownloadTicket returned, which is the Travel that Change_Status
    ''' handed on.
    ''' </summary>
    Public Shared Event Bought As BoughtEventHandler

    Public Delegate Sub CanceledEventHandler(ByVal _Travel As TravelModule.Travel)
    ''' <summary>
    ''' Raised once per Refund call, and by Change_Status when the Travel's Status is Cancel instead
    ''' of returning it.
    ''' </summary>
    Public Shared Event Canceled As CanceledEventHandler


#End Region

    ''' <summary>
    ''' Milliseconds slept before most requests (after them in Buy); it holds up the calling thread,
    ''' since every call here is synchronous.
    ''' </summary>
    Private Shared WorkingDelay As Integer = 100

    ''' <summary>
    ''' Decodes the replies of every endpoint except the terminal list and DownloadTicket.
    ''' </summary>
    Private Shared UTF8 As Text.Encoding = Text.Encoding.UTF8
    ''' <summary>
    ''' The windows-1256 code page, used for the terminal list and DownloadTicket replies; on
    ''' runtimes without built-in code pages, an encoding provider must be registered before this
    ''' class is first touched, or its shared initialiser fails.
    ''' </summary>
    Private Shared Persian As Text.Encoding = Text.Encoding.GetEncoding("windows-1256")

    ''' <summary>
    ''' Fetches terminals: an empty origin requests the origin list, otherwise the list for that
    ''' origin is stored as DestinationList; either way the result is raised through DataRecieve.
    ''' </summary>
    Public Shared Sub GetDestinationTerminal(ByVal _Origin As String)
        Thread.Sleep(WorkingDelay)
        ' Optional parts are added only when set: an origin of "THR" adds "&orig=THR&", and a
        ' non-empty SelectedTerminal adds a class parameter. VB string comparison treats Nothing
        ' as "", so a Nothing origin behaves like an empty one.
        Dim theURL As String = MySetting.satetableLocation & "pcpos/terminal" & If(_Origin <> "", "&orig=" & _Origin & "&", "") & If(MySetting.SelectedTerminal = "", "", "&class=" & MySetting.SelectedTerminal & "&") & MySetting.NET_tokanstr & MySetting.PosToken & MySetting.NET_deviceidstr & MySetting.DeviceID

        Dim RecieveText As String = String.Empty
        ' WebRequest.Create runs before the Try, so a malformed URL throws to the caller instead
        ' of arriving as a DataRecieve error.
        Dim _Request As WebRequest = WebRequest.Create(theURL)
        Dim _Response As WebResponse
        ' With no resolver, external DTDs or entities referenced by the reply are not fetched
        ' while loading.
        Dim theXDoc As New Xml.XmlDocument With {.XmlResolver = Nothing}
        Dim _Terminals As List(Of TravelModule.Terminal)
        Try
            Try
                ' A connection or HTTP error is reported as a single Terminal carrying the
                ' message, and the method returns before touching MySetting.
                _Response = _Request.GetResponse
            Catch ex As Exception
                Dim T As New TravelModule.Terminal
                T.Error = ex.Message
                RaiseEvent DataRecieve(New TravelModule.Terminal() {T})
                Return

            End Try
            ' The body is decoded as windows-1256, not UTF-8, so the Persian city names come out
            ' right only in that code page.
            Using tmpReader As New System.IO.StreamReader(_Response.GetResponseStream(), Persian)
                RecieveText = tmpReader.ReadToEnd
            End Using


            ' The root is taken as ChildNodes(1), which assumes a leading node such as an XML
            ' declaration; without one the index yields Nothing and the next access fails into the
            ' outer Catch.
            theXDoc.LoadXml(RecieveText)
            _Terminals = New System.Collections.Generic.List(Of TravelModule.Terminal)

            ' Each child of the root is one terminal whose first three children are read by
            ' position (abbreviation, English name, Persian name); element names are ignored, so a
            ' reordered reply would swap fields.
            For x As Integer = 0 To theXDoc.ChildNodes(1).ChildNodes.Count - 1
                Dim Ter As New TravelModule.Terminal
                Ter.Abb = theXDoc.ChildNodes(1).ChildNodes(x).ChildNodes(0).InnerText
                Ter.CityName_En = theXDoc.ChildNodes(1).ChildNodes(x).ChildNodes(1).InnerText
                Ter.CityName_Fa = theXDoc.ChildNodes(1).ChildNodes(x).ChildNodes(2).InnerText
                _Terminals.Add(Ter)


            Next

            ' Empty origin means the origin list was requested; otherwise DestinationList is
            ' filled. Either list is replaced wholesale, not merged.
            If _Origin = "" Then
                MySetting.OriginList = _Terminals.ToArray

            Else
                MySetting.DestinationList = _Terminals.ToArray
            End If
            ' Raised after MySetting is updated, so handlers can use either the argument or the
            ' stored list.
            RaiseEvent DataRecieve(_Terminals.ToArray)
        Catch ex As Exception
            ' Parse and indexing failures use the same one-element error array as connection
            ' failures, so handlers only need to test the first item's Error.
            Dim T As New TravelModule.Terminal
            T.Error = ex.Message
            RaiseEvent DataRecieve(New TravelModule.Terminal() {T})

        End Try

    End Sub

    ''' <summary>
    ''' Searches travels for an origin, destination and date, keeps those matching SelectedTerminal,
    ''' and raises them as an array through DataRecieve_Availibility, with any error carried inside
    ''' that array.
    ''' </summary>
    Public Shared Sub GetAvailability(ByVal theTravels As TravelModule.TravelCondition)

        Thread.Sleep(WorkingDelay)
        ' The date is Year followed by zero-padded month and day, so month 3 and day 7 append
        ' "0307" after the year.
        Dim theURL As String = MySetting.NET_Location & "pcpos/gettravels" & MySetting.NET_tokanstr & MySetting.PosToken & MySetting.NET_deviceidstr & MySetting.DeviceID & "&orig=" & theTravels.Origin & MySetting.NET_classstr & MySetting.SelectedTerminal & "&dat=" & theTravels.Year & theTravels.Month.ToString("00") & theTravels.Day.ToString("00") & "&dst=" & theTravels.Destin

        Dim RecieveText As String = String.Empty

        Dim _Request As WebRequest = WebRequest.Create(theURL)
        Dim _Response As WebResponse
        Dim theXDoc As New Xml.XmlDocument With {.XmlResolver = Nothing}
        Dim AvailDataList As System.Collections.Generic.List(Of TravelModule.Travel)
        Try
            AvailDataList = New System.Collections.Generic.List(Of TravelModule.Travel)
            Try
                _Response = _Request.GetResponse
            Catch ex As Exception
                Dim Tra As New TravelModule.Travel
                Tra.Error = ex.Message
                RaiseEvent DataRecieve_Availibility(New TravelModule.Travel() {Tra})
                Return
            End Try
            Using tmpReader As New System.IO.StreamReader(_Response.GetResponseStream(), UTF8)
                RecieveText = tmpReader.ReadToEnd
            End Using
            ' A body that is empty or holds only byte-order marks (U+FEFF) counts as no data and
            ' yields one Travel with a fixed Persian error text instead of being parsed.
            If RecieveText.Replace(ChrW(&HFEFF), "") = "" Then
                Dim _Travel As New TravelModule.Travel
                _Travel.Error = "اطلاعاتی دریافت نشد"
                AvailDataList.Add(_Travel)
            Else
                ' This Travel receives either the service error or the parsed record fields below.
                Dim _Travel As New TravelModule.Travel

                Try
                    ' Json.NET turns the JSON object into XML with its properties as elements; if
                    ' that throws, the raw text is wrapped in a data element and loaded as XML,
                    ' and a failure there reaches the outer Catch.
                    theXDoc = JsonConvert.DeserializeXmlNode(RecieveText)
                Catch ex As Exception
                    theXDoc.LoadXml("<data>" & RecieveText & "</data>")
                End Try


                ' Looks for an ltr--car element among the root's children; its text "null" means
                ' no error, and the scan ends at the first match.
                For x As Integer = 0 To theXDoc.ChildNodes(0).ChildNodes.Count - 1
                    If theXDoc.ChildNodes(0).ChildNodes(x).Name = "ltr--car" Then

                        If theXDoc.ChildNodes(0).ChildNodes(x).InnerText <> "null" Then
                            ' The error text is read from the root's first child rather than from
                            ' the matched element, and the Travel is added so the handler receives
                            ' it.
                            _Travel.Error = theXDoc.ChildNodes(0).ChildNodes(0).InnerText
                            AvailDataList.Add(_Travel)

                        End If
                        ' Leaves the loop once the marker is handled; with no marker at all
                        ' nothing is added and parsing goes ahead.
                        GoTo Ok

                    End If
                Next
Ok:
                ' Records are parsed only when no error was recorded, so an error result holds
                ' just that one Travel.
                If _Travel.Error = "" Then
                    ' Records are the children of the root's first child; each m is one travel and
                    ' each n one of its fields, matched by element name, so field order does not
                    ' matter and unknown names are skipped.
                    For m As Integer = 0 To theXDoc.ChildNodes(0).ChildNodes(0).ChildNodes.Count - 1
                        For n As Integer = 0 To theXDoc.ChildNodes(0).ChildNodes(0).ChildNodes(m).ChildNodes.Count - 1
                            If theXDoc.ChildNodes(0).ChildNodes(0).ChildNodes(m).ChildNodes(n).Name = "CompanyCode" Then
                                _Travel.LineCoCode = theXDoc.ChildNodes(0).ChildNodes(0).ChildNodes(m).ChildNodes(n).InnerText
                            ElseIf theXDoc.ChildNodes(0).ChildNodes(0).ChildNodes(m).ChildNodes(n).Name = "MovementCompanyName" Then
                                _Travel.LineCoName = theXDoc.ChildNodes(0).ChildNodes(0).ChildNodes(m).ChildNodes(n).InnerText
                            ElseIf theXDoc.ChildNodes(0).ChildNodes(0).ChildNodes(m).ChildNodes(n).Name = "CarCode" Then
                                _Travel.MoveCode = theXDoc.ChildNodes(0).ChildNodes(0).ChildNodes(m).ChildNodes(n).InnerText
                            ElseIf theXDoc.ChildNodes(0).ChildNodes(0).ChildNodes(m).ChildNodes(n).Name = "OriginCode" Then
                                _Travel.OriginCode = theXDoc.ChildNodes(0).ChildNodes(0).ChildNodes(m).ChildNodes(n).InnerText
                            ElseIf theXDoc.ChildNodes(0).ChildNodes(0).ChildNodes(m).ChildNodes(n).Name = "OriginName" Then
                                _Travel.OriginName = theXDoc.ChildNodes(0).ChildNodes(0).ChildNodes(m).ChildNodes(n).InnerText
                            ElseIf theXDoc.ChildNodes(0).ChildNodes(0).ChildNodes(m).ChildNodes(n).Name = "DestinationCode" Then
                                _Travel.DestinCode = theXDoc.ChildNodes(0).ChildNodes(0).ChildNodes(m).ChildNodes(n).InnerText
                            ElseIf theXDoc.ChildNodes(0).ChildNodes(0).ChildNodes(m).ChildNodes(n).Name = "DestinationName" Then
                                _Travel.DestinName = theXDoc.ChildNodes(0).ChildNodes(0).ChildNodes(m).ChildNodes(n).InnerText
                            ElseIf theXDoc.ChildNodes(0).ChildNodes(0).ChildNodes(m).ChildNodes(n).Name = "FinalStationCode" Then
                                _Travel.FinalCode = theXDoc.ChildNodes(0).ChildNodes(0).ChildNodes(m).ChildNodes(n).InnerText
                            ElseIf theXDoc.ChildNodes(0).ChildNodes(0).ChildNodes(m).ChildNodes(n).Name = "FinalStationName" Then
                                _Travel.FinalName = theXDoc.ChildNodes(0).ChildNodes(0).ChildNodes(m).ChildNodes(n).InnerText
                            ElseIf theXDoc.ChildNodes(0).ChildNodes(0).ChildNodes(m).ChildNodes(n).Name = "MovementDate" Or theXDoc.ChildNodes(0).ChildNodes(0).ChildNodes(m).ChildNodes(n).Name = "tarikh" Then
                                _Travel.MoveDate = theXDoc.ChildNodes(0).ChildNodes(0).ChildNodes(m).ChildNodes(n).InnerText

                            ElseIf theXDoc.ChildNodes(0).ChildNodes(0).ChildNodes(m).ChildNodes(n).Name = "zaman" Then
                                _Travel.MoveTime = theXDoc.ChildNodes(0).ChildNodes(0).ChildNodes(m).ChildNodes(n).InnerText

                            ElseIf theXDoc.ChildNodes(0).ChildNodes(0).ChildNodes(m).ChildNodes(n).Name = "SeatClassType" Then
                                _Travel.Type = theXDoc.ChildNodes(0).ChildNodes(0).ChildNodes(m).ChildNodes(n).InnerText
                            ElseIf theXDoc.ChildNodes(0).ChildNodes(0).ChildNodes(m).ChildNodes(n).Name = "Type_E" Then
                                _Travel.TypeE = theXDoc.ChildNodes(0).ChildNodes(0).ChildNodes(m).ChildNodes(n).InnerText
                            ElseIf theXDoc.ChildNodes(0).ChildNodes(0).ChildNodes(m).ChildNodes(n).Name = "tedad" Then
                                _Travel.Capacity = theXDoc.ChildNodes(0).ChildNodes(0).ChildNodes(m).ChildNodes(n).InnerText
                            ElseIf theXDoc.ChildNodes(0).ChildNodes(0).ChildNodes(m).ChildNodes(n).Name = "Price" Or theXDoc.ChildNodes(0).ChildNodes(0).ChildNodes(m).ChildNodes(n).Name = "mablagh" Then
                                _Travel.Price = theXDoc.ChildNodes(0).ChildNodes(0).ChildNodes(m).ChildNodes(n).InnerText
                            ElseIf theXDoc.ChildNodes(0).ChildNodes(0).ChildNodes(m).ChildNodes(n).Name = "DisAmount" Then
                                _Travel.DisAmount = theXDoc.ChildNodes(0).ChildNodes(0).ChildNodes(m).ChildNodes(n).InnerText

                            ElseIf theXDoc.ChildNodes(0).ChildNodes(0).ChildNodes(m).ChildNodes(n).Name = "DisPer" Then
                                _Travel.DisPer = theXDoc.ChildNodes(0).ChildNodes(0).ChildNodes(m).ChildNodes(n).InnerText

                            ElseIf theXDoc.ChildNodes(0).ChildNodes(0).ChildNodes(m).ChildNodes(n).Name = "DisStb" Then
                                _Travel.DisDes = theXDoc.ChildNodes(0).ChildNodes(0).ChildNodes(m).ChildNodes(n).InnerText


                            ElseIf theXDoc.ChildNodes(0).ChildNodes(0).ChildNodes(m).ChildNodes(n).Name = "jaySavar" Then
                                _Travel.RidingPlace = theXDoc.ChildNodes(0).ChildNodes(0).ChildNodes(m).ChildNodes(n).InnerText


                            ElseIf theXDoc.ChildNodes(0).ChildNodes(0).ChildNodes(m).ChildNodes(n).Name = "jaypiyade" Then
                                _Travel.GetoffPlace = theXDoc.ChildNodes(0).ChildNodes(0).ChildNodes(m).ChildNodes(n).InnerText

                            ElseIf theXDoc.ChildNodes(0).ChildNodes(0).ChildNodes(m).ChildNodes(n).Name = "Description" Then
                                _Travel.Description = theXDoc.ChildNodes(0).ChildNodes(0).ChildNodes(m).ChildNodes(n).InnerText

                            End If


                        Next n
                        ' With no SelectedTerminal every record is kept; otherwise only records
                        ' whose CompanyCode equals it, e.g. SelectedTerminal "12" keeps
                        ' CompanyCode "12" and drops "7".
                        If MySetting.SelectedTerminal = "" OrElse _Travel.LineCoCode = MySetting.SelectedTerminal Then
                            AvailDataList.Add(_Travel)
                        End If

                    Next m
                End If

            End If

            ' An empty array is raised when the first child holds no records or every record was
            ' filtered out.
            RaiseEvent DataRecieve_Availibility(AvailDataList.ToArray)
        Catch ex As Exception
            ' Any parse or indexing failure is reported as a one-element array holding the
            ' exception message.
            Dim Tra As New TravelModule.Travel
            Tra.Error = ex.Message
            RaiseEvent DataRecieve_Availibility(New TravelModule.Travel() {Tra})
        End Try


    End Sub

    ''' <summary>
    ''' Fetches price, boarding points and the seat map for one travel into the same Travel, then
    ''' raises DataRecieve_Fare; OriginCode, DestinCode and MoveCode must already be set, normally
    ''' from GetAvailability.
    ''' </summary>
    Public Shared Sub GetFare(ByVal _Travel As TravelModule.Travel)
        Thread.Sleep(WorkingDelay)
        ' Cleared first so the checks below, which compare Error with "", see only this call's
        ' outcome.
        _Travel.Error = ""
        ' Uses the gettravels endpoint with a fixed gora parameter and cd set to the travel's
        ' MoveCode.
        Dim theURL As String = MySetting.NET_Location & "pcpos/GetTravels" & "&gora=gora" & "&orig=" & _Travel.OriginCode & MySetting.NET_tokanstr & MySetting.PosToken & MySetting.NET_deviceidstr & MySetting.DeviceID & "&dst=" & _Travel.DestinCode & MySetting.NET_classstr & MySetting.SelectedTerminal & "&cd=" & _Travel.MoveCode

        Dim RecieveText As String = String.Empty
        Dim _Request As WebRequest = WebRequest.Create(theURL)
        Dim _Response As WebResponse
        Dim theXDoc As New Xml.XmlDocument With {.XmlResolver = Nothing}
        Try
            Try
                _Response = _Request.GetResponse
            Catch ex As Exception
                _Travel.Error = ex.Message
                RaiseEvent DataRecieve_Fare(_Travel)
                Return
            End Try
            Using tmpReader As New System.IO.StreamReader(_Response.GetResponseStream(), UTF8)
                RecieveText = tmpReader.ReadToEnd
            End Using

            Try
                ' This first conversion only decides whether the body is JSON; its result is
                ' replaced below when the body is not blank.
                theXDoc = Newtonsoft.Json.JsonConvert.DeserializeXmlNode(RecieveText)
            Catch ex As Exception

                theXDoc.LoadXml("<data>" & RecieveText & "</data>")

            End Try
            ' Same byte-order-mark check as GetAvailability: a blank body sets the fixed no-data
            ' message and skips parsing.
            If RecieveText.Replace(ChrW(&HFEFF), "") = "" Then

                _Travel.Error = "اطلاعاتی دریافت نشد"

            Else

                ' Converted again without the XML fallback, so a body that is not JSON throws here
                ' and the outer Catch reports the exception message.
                theXDoc = Newtonsoft.Json.JsonConvert.DeserializeXmlNode(RecieveText)


                ' Same ltr--car scan as GetAvailability: a marker other than "null" copies the
                ' root's first child text into Error, and Ok is reached either way.
                For x As Integer = 0 To theXDoc.ChildNodes(0).ChildNodes.Count - 1
                    If theXDoc.ChildNodes(0).ChildNodes(x).Name = "ltr--car" Then

                        If theXDoc.ChildNodes(0).ChildNodes(x).InnerText <> "null" Then
                            _Travel.Error = theXDoc.ChildNodes(0).ChildNodes(0).InnerText

                        End If
                        GoTo Ok
                    End If
                Next
Ok:

                ' Fields come only from the first record, the root's first child, matched by
                ' element name.
                If _Travel.Error = "" Then


                    For x As Integer = 0 To theXDoc.ChildNodes(0).ChildNodes(0).ChildNodes.Count - 1

                        If theXDoc.ChildNodes(0).ChildNodes(0).ChildNodes(x).Name = "Price" Then

                            _Travel.Price = theXDoc.ChildNodes(0).ChildNodes(0).ChildNodes(x).InnerText

                        ElseIf theXDoc.ChildNodes(0).ChildNodes(0).ChildNodes(x).Name = "Description" Then
                            _Travel.Description = theXDoc.ChildNodes(0).ChildNodes(0).ChildNodes(x).InnerText

                        ElseIf theXDoc.ChildNodes(0).ChildNodes(0).ChildNodes(x).Name = "jaypiyade" Then

                            _Travel.GetoffPlace = theXDoc.ChildNodes(0).ChildNodes(0).ChildNodes(x).InnerText
                        ElseIf theXDoc.ChildNodes(0).ChildNodes(0).ChildNodes(x).Name = "jaySavar" Then

                            _Travel.RidingPlace = theXDoc.ChildNodes(0).ChildNodes(0).ChildNodes(x).InnerText


                        ElseIf theXDoc.ChildNodes(0).ChildNodes(0).ChildNodes(x).Name = "listseattravel" Then
                            ' Each child of listseattravel becomes one Seat, built from its named
                            ' children.
                            Dim _Seats As New System.Collections.Generic.List(Of TravelModule.Seat)

                            For y As Integer = 0 To theXDoc.ChildNodes(0).ChildNodes(0).ChildNodes(x).ChildNodes.Count - 1
                                Dim _seat As New TravelModule.Seat
                                For z As Integer = 0 To theXDoc.ChildNodes(0).ChildNodes(0).ChildNodes(x).ChildNodes(y).ChildNodes.Count - 1
                                    If theXDoc.ChildNodes(0).ChildNodes(0).ChildNodes(x).ChildNodes(y).ChildNodes(z).Name = "SeatNo" Then

                                        _seat.SeatNo = theXDoc.ChildNodes(0).ChildNodes(0).ChildNodes(x).ChildNodes(y).ChildNodes(z).InnerText
                                    ElseIf theXDoc.ChildNodes(0).ChildNodes(0).ChildNodes(x).ChildNodes(y).ChildNodes(z).Name = "Class" Then
                                        _seat.Class = theXDoc.ChildNodes(0).ChildNodes(0).ChildNodes(x).ChildNodes(y).ChildNodes(z).InnerText

                                    ElseIf theXDoc.ChildNodes(0).ChildNodes(0).ChildNodes(x).ChildNodes(y).ChildNodes(z).Name = "IsFree" Then
                                        ' IsFree "0" marks the seat Sold and "1" Free; any other
                                        ' value leaves Status at the Seat's default.
                                        If theXDoc.ChildNodes(0).ChildNodes(0).ChildNodes(x).ChildNodes(y).ChildNodes(z).InnerText = "0" Then
                                            _seat.Status = SeatStatus.Sold
                                        ElseIf theXDoc.ChildNodes(0).ChildNodes(0).ChildNodes(x).ChildNodes(y).ChildNodes(z).InnerText = "1" Then
                                            _seat.Status = SeatStatus.Free
                                        End If
                                    ElseIf theXDoc.ChildNodes(0).ChildNodes(0).ChildNodes(x).ChildNodes(y).ChildNodes(z).Name = "X" Then
                                        _seat.X = theXDoc.ChildNodes(0).ChildNodes(0).ChildNodes(x).ChildNodes(y).ChildNodes(z).InnerText
                                    ElseIf theXDoc.ChildNodes(0).ChildNodes(0).ChildNodes(x).ChildNodes(y).ChildNodes(z).Name = "Y" Then
                                        _seat.Y = theXDoc.ChildNodes(0).ChildNodes(0).ChildNodes(x).ChildNodes(y).ChildNodes(z).InnerText
                                    ElseIf theXDoc.ChildNodes(0).ChildNodes(0).ChildNodes(x).ChildNodes(y).ChildNodes(z).Name = "Gennder" Then

                                        ' Gennder "1" gives Male; anything else, including empty
                                        ' text, gives Female.
                                        If theXDoc.ChildNodes(0).ChildNodes(0).ChildNodes(x).ChildNodes(y).ChildNodes(z).InnerText = "1" Then
                                            _seat.Gender = Gender.Male
                                        Else
                                            _seat.Gender = Gender.Female
                                        End If


                                    End If
                                Next

                                _Seats.Add(_seat)
                            Next
                            ' An empty seat list sets a fixed Persian error, stops scanning the
                            ' remaining fields and leaves Seats unchanged.
                            If _Seats.Count = 0 Then
                                _Travel.Error = "صندلی موجود نیست"
                                Exit For
                            End If
                            ' Seats is replaced, not merged, with the seats in reply order.
                            _Travel.Seats = _Seats.ToArray

                        End If
                    Next
                End If

            End If
            ' Raised with the caller's own object, so Price, Seats and Error are already visible
            ' to anyone holding it.
            RaiseEvent DataRecieve_Fare(_Travel)
        Catch ex As Exception
            ' Any failure overwrites Error with the exception message, discarding a no-data or
            ' marker error set earlier.
            _Travel.Error = ex.Message
            RaiseEvent DataRecieve_Fare(_Travel)
        End Try


    End Sub

    ''' <summary>
    ''' Books SelectedSeats on a travel, logs request and reply, and on success stores the PNR and
    ''' per-seat ticket numbers before raising Reserved. SelectedSeats must not be Nothing, because
    ''' its Length is read before anything else.
    ''' </summary>
    Public Shared Sub Reserve(ByVal _Travel As TravelModule.Travel)
        Thread.Sleep(WorkingDelay)
        _Travel.Error = ""

        Dim seatsstring As String = ""
        ' Joins seat numbers with commas and no spaces: seats 5, 6 and 7 give "5,6,7", and an
        ' empty array gives "".
        For a As Integer = 1 To _Travel.SelectedSeats.Length

            If a > 1 Then
                seatsstring += ","
            End If
            seatsstring += _Travel.SelectedSeats(a - 1).SeatNo


        Next
        ' A FullName of Nothing is sent as noName; every value, including SeatClass and Gender,
        ' goes in as its plain string form with no URL encoding.
        Dim theURL As String = MySetting.satetableLocation & "pcpos/rez" & MySetting.NET_classstr & MySetting.SelectedTerminal & "&orig=" & _Travel.OriginCode & "&dst=" & _Travel.DestinCode & MySetting.NET_tokanstr & MySetting.PosToken & MySetting.NET_deviceidstr & MySetting.DeviceID & "&cd=" & _Travel.MoveCode & "&MobileClient=" & _Travel.Mobile & "&ClientName=" & (If(_Travel.FullName IsNot Nothing, _Travel.FullName, "noName")) & "&selectedseats=" & seatsstring & "&travelTypeE=" & _Travel.SeatClass & "&Gender=" & _Travel.Gender
        Dim RecieveText As String = String.Empty
        Dim _Request As WebRequest = WebRequest.Create(theURL)
        Dim _Response As WebResponse
        Dim theXDoc As New Xml.XmlDocument With {.XmlResolver = Nothing}
        Try
            Try
                ' Everything from the request to the event sits in this inner Try, so any failure
                ' sets Error to the message and still raises Reserved.
                _Response = _Request.GetResponse
                Using tmpReader As New System.IO.StreamReader(_Response.GetResponseStream(), UTF8)
                    RecieveText = tmpReader.ReadToEnd
                End Using
                ' Logging is best-effort: file errors are swallowed so they cannot change the
                ' reservation result.
                Try
                    Dim fsl As IO.FileStream
                    Dim strl As IO.StreamWriter
                    If Not IO.File.Exists(AppDomain.CurrentDomain.BaseDirectory & "SeatService.txt") Then
                        fsl = New IO.FileStream(AppDomain.CurrentDomain.BaseDirectory & "SeatService.txt", IO.FileMode.Create)
                        strl = New IO.StreamWriter(fsl)
                    Else
                        fsl = New IO.FileStream(AppDomain.CurrentDomain.BaseDirectory & "SeatService.txt", IO.FileMode.Append)
                        strl = New IO.StreamWriter(fsl)
                    End If
                    ' The URL is logged through HideToken so PosToken does not appear in the file.
                    strl.WriteLine(HideToken(theURL))

                    ' Byte-order marks are stripped from the logged copy only; the unmodified text
                    ' is parsed below.
                    strl.WriteLine(RecieveText.Replace(ChrW(&HFEFF), ""))
                    strl.Flush()
                    strl.Close()
                    fsl.Close()
                Catch ex As Exception

                End Try


                ' Parsed as plain XML, with ChildNodes(1) again taken as the root after a leading
                ' declaration.
                theXDoc.LoadXml(RecieveText)
                ' The response element is looked for at the root's first, then second child; if
                ' neither holds it, Error stays "" and no reservation fields are read.
                If theXDoc.ChildNodes(1).ChildNodes(0).Name = "response" Then
                    _Travel.Error = theXDoc.ChildNodes(1).ChildNodes(0).InnerText
                ElseIf theXDoc.ChildNodes(1).ChildNodes(1).Name = "response" Then
                    _Travel.Error = theXDoc.ChildNodes(1).ChildNodes(1).InnerText
                End If


                ' A response text of "null" means success, after which recnum becomes the PNR; any
                ' other text stays in Error for the handler.
                If _Travel.Error = "null" Then
                    Dim seats As String = ""
                    For x As Integer = 0 To theXDoc.ChildNodes(1).ChildNodes.Count - 1

                        If theXDoc.ChildNodes(1).ChildNodes(x).Name = "recnum" Then
                            _Travel.PNR = theXDoc.ChildNodes(1).ChildNodes(x).InnerText
                        ElseIf theXDoc.ChildNodes(1).ChildNodes(x).Name = "ticked_ids" Then
                            ' The log block starts with the PNR set so far, so it is right only
                            ' when recnum precedes ticked_ids in the reply.
                            seats += _Travel.PNR & vbNewLine
                            For y As Integer = 0 To theXDoc.ChildNodes(1).ChildNodes(x).ChildNodes.Count - 1
                                ' Ticket ids match SelectedSeats by position, first id to first
                                ' selected seat; more ids than selected seats would index past the
                                ' array and end in the inner Catch.
                                _Travel.SelectedSeats(y).TicketNo = theXDoc.ChildNodes(1).ChildNodes(x).ChildNodes(y).InnerText
                                seats += _Travel.SelectedSeats(y).TicketNo & vbNewLine
                            Next
                        End If
                    Next

                    ' Appends the PNR and ticket numbers, one per line, to the same log, again
                    ' ignoring file errors.
                    Try
                        Dim fsl2 As IO.FileStream
                        Dim strw2 As IO.StreamWriter
                        If Not IO.File.Exists(AppDomain.CurrentDomain.BaseDirectory & "SeatService.txt") Then
                            fsl2 = New IO.FileStream(AppDomain.CurrentDomain.BaseDirectory & "SeatService.txt", IO.FileMode.Create)
                            strw2 = New IO.StreamWriter(fsl2)
                        Else
                            fsl2 = New IO.FileStream(AppDomain.CurrentDomain.BaseDirectory & "SeatService.txt", IO.FileMode.Append)
                            strw2 = New IO.StreamWriter(fsl2)
                        End If
                        strw2.WriteLine(seats)
                        strw2.Flush()
                        strw2.Close()
                        fsl2.Close()

                    Catch ex As Exception

                    End Try

                    ' Success reaches the handler as an empty Error, replacing the "null" text.
                    _Travel.Error = ""

                End If

                ' Raised on success and on a service error alike; handlers tell them apart by
                ' Error.
                RaiseEvent Reserved(_Travel)
            Catch ex As Exception
                _Travel.Error = ex.Message
                RaiseEvent Reserved(_Travel)
            End Try

        Catch ex As Exception
            _Travel.Error = ex.Message
            RaiseEvent Reserved(_Travel)

        End Try


    End Sub

    ''' <summary>
    ''' Issues the ticket: Change_Status confirms the reserved PNR, DownloadTicket fetches the
    ''' ticket details into the same Travel, and Bought carries the result, with errors from either
    ''' step in its Error field.
    ''' </summary>
    Public Shared Sub Buy(ByVal _Travel As TravelModule.Travel)
        Dim TicketDetail As TravelModule.Travel
        ' Change_Status returns the Travel unless its Status is Cancel, in which case it raises
        ' Canceled and returns Nothing.
        Dim theTravel As TravelModule.Travel = Change_Status(_Travel)
        TicketDetail = DownloadTicket(theTravel)
        ' Here the delay comes after both requests rather than before.
        Thread.Sleep(WorkingDelay)
        RaiseEvent Bought(TicketDetail)
    End Sub

    ''' <summary>
    ''' Cancels every selected seat with one request per ticket number, collecting each reply's
    ''' message into Error, then raises Canceled once.
    ''' </summary>
    Public Shared Sub Refund(ByVal _Travel As TravelModule.Travel)
        Thread.Sleep(WorkingDelay)
        _Travel.Error = ""
        Try
            ' An empty SelectedSeats array sends nothing and raises Canceled with an empty Error.
            For x As Integer = 0 To _Travel.SelectedSeats.Length - 1

                ' Each request names one seat's TicketNo, so those must have been filled in by
                ' Reserve or GetTicketInfo first.
                Dim theURL As String = MySetting.NET_Location & "pcpos/rez_cancel" & "&orig=" & _Travel.OriginCode & MySetting.NET_classstr & MySetting.SelectedTerminal & "&ticketid=" & _Travel.SelectedSeats(x).TicketNo & MySetting.NET_tokanstr & MySetting.PosToken & MySetting.NET_deviceidstr & MySetting.DeviceID

                Dim RecieveText As String = String.Empty
                Dim _Request As WebRequest = WebRequest.Create(theURL)
                Dim _Response As WebResponse
                Dim theXDoc As New Xml.XmlDocument With {.XmlResolver = Nothing}
                Try
                    _Response = _Request.GetResponse
                Catch ex3 As Exception
                    ' A connection failure appends the message, raises Canceled and returns, so
                    ' later seats are not attempted while earlier ones may already be cancelled.
                    _Travel.Error &= vbNewLine & ex3.Message
                    RaiseEvent Canceled(_Travel)
                    Return
                End Try
                Using tmpReader As New System.IO.StreamReader(_Response.GetResponseStream(), UTF8)
                    RecieveText = tmpReader.ReadToEnd
                End Using
                Try
                    Dim fsl As IO.FileStream
                    Dim strl As IO.StreamWriter
                    If Not IO.File.Exists(AppDomain.CurrentDomain.BaseDirectory & "SeatService.txt") Then
                        fsl = New IO.FileStream(AppDomain.CurrentDomain.BaseDirectory & "SeatService.txt", IO.FileMode.Create)
                        strl = New IO.StreamWriter(fsl)
                    Else
                        fsl = New IO.FileStream(AppDomain.CurrentDomain.BaseDirectory & "SeatService.txt", IO.FileMode.Append)
                        strl = New IO.StreamWriter(fsl)
                    End If
                    strl.WriteLine(HideToken(theURL))

                    strl.WriteLine(RecieveText.Replace(ChrW(&HFEFF), ""))
                    strl.Flush()
                    strl.Close()
                    fsl.Close()
                Catch ex2 As Exception

                End Try

                ' The outcome is the text of the first element under the root (ChildNodes(1),
                ' after the declaration).
                theXDoc.LoadXml(RecieveText)
                If theXDoc.ChildNodes(1).ChildNodes(0).InnerText <> "null" Then
                    ' Messages are joined with line breaks: if only the second of two seats fails,
                    ' Error becomes a newline followed by that seat's message.
                    _Travel.Error &= vbNewLine & theXDoc.ChildNodes(1).ChildNodes(0).InnerText

                End If


            Next
            ' One Canceled event covers all seats; Error is "" only when every reply read "null".
            RaiseEvent Canceled(_Travel)
        Catch ex As Exception
            ' An unexpected failure replaces every message gathered so far with the exception
            ' message.
            _Travel.Error = ex.Message
            RaiseEvent Canceled(_Travel)

        End Try

    End Sub

    ''' <summary>
    ''' Sends a status change for a PNR. For a non-cancel status it returns the updated Travel; for
    ''' Cancel it raises Canceled and returns Nothing, so callers must handle both outcomes.
    ''' </summary>
    Public Shared Function Change_Status(ByVal _Travel As TravelModule.Travel) As TravelModule.Travel
        Thread.Sleep(WorkingDelay)
        _Travel.Error = ""
        Try

            ' status carries "X" only for TicketStatuse.Cancel; every other status sends an empty
            ' value.
            Dim theURL As String = MySetting.NET_Location & "pcpos/changeTicket" & "&orig=" & _Travel.OriginCode & MySetting.NET_classstr & MySetting.SelectedTerminal & "&PNR=" & _Travel.PNR & "&status=" & (If(_Travel.Status <> TravelModule.TicketStatuse.Cancel, "", "X")) & MySetting.NET_tokanstr & MySetting.PosToken & MySetting.NET_deviceidstr & MySetting.DeviceID


            Dim RecieveText As String = String.Empty
            Dim _Request As WebRequest = WebRequest.Create(theURL)
            Dim _Response As WebResponse
            Dim theXDoc As New Xml.XmlDocument
            Try
                _Response = _Request.GetResponse

            Catch ex As Exception
                ' Error is appended to, not replaced, so its text begins with a line break.
                _Travel.Error &= vbNewLine & ex.Message
                If _Travel.Status = TravelModule.TicketStatuse.Cancel Then

                    RaiseEvent Canceled(_Travel)
                    Return Nothing
                Else
                    Return _Travel

                End If

            End Try
            Using tmpReader As New System.IO.StreamReader(_Response.GetResponseStream(), UTF8)
                RecieveText = tmpReader.ReadToEnd
            End Using
            Try
                Dim fsl As IO.FileStream
                Dim strl As IO.StreamWriter
                If Not IO.File.Exists(AppDomain.CurrentDomain.BaseDirectory & "SeatService.txt") Then
                    fsl = New IO.FileStream(AppDomain.CurrentDomain.BaseDirectory & "SeatService.txt", IO.FileMode.Create)
                    strl = New IO.StreamWriter(fsl)
                Else
                    fsl = New IO.FileStream(AppDomain.CurrentDomain.BaseDirectory & "SeatService.txt", IO.FileMode.Append)
                    strl = New IO.StreamWriter(fsl)
                End If
                strl.WriteLine(HideToken(theURL))

                strl.WriteLine(RecieveText.Replace(ChrW(&HFEFF), ""))
                strl.Flush()
                strl.Close()
                fsl.Close()
            Catch ex As Exception

            End Try

            ' JSON only, without the XML fallback used elsewhere; a non-JSON reply ends in the
            ' Catch below.
            theXDoc = JsonConvert.DeserializeXmlNode(RecieveText)


            ' Walks the root's children in order; reaching ltr--car ends the walk, so fields after
            ' it are not read while earlier ones are kept.
            For x As Integer = 0 To theXDoc.ChildNodes(0).ChildNodes.Count - 1
                If theXDoc.ChildNodes(0).ChildNodes(x).Name = "ltr--car" Then

                    If theXDoc.ChildNodes(0).ChildNodes(x).InnerText <> "null" Then
                        ' As in the other parsers, the message comes from the root's first child.
                        _Travel.Error &= vbNewLine & theXDoc.ChildNodes(0).ChildNodes(0).InnerText

                    End If
                    Exit For


                ElseIf theXDoc.ChildNodes(0).ChildNodes(x).Name = "ticket_no" Then
                    ' ticket_no fills TicketNo and Voucher with the same value.
                    _Travel.TicketNo = theXDoc.ChildNodes(0).ChildNodes(x).InnerText
                    _Travel.Voucher = theXDoc.ChildNodes(0).ChildNodes(x).InnerText


                ElseIf theXDoc.ChildNodes(0).ChildNodes(x).Name = "ticked_ids" Then

                    ' Ticket ids go to SelectedSeats by position; the array must already hold at
                    ' least as many seats as there are ids.
                    For c As Integer = 0 To theXDoc.ChildNodes(0).ChildNodes(x).ChildNodes.Count - 1
                        _Travel.SelectedSeats(c).TicketID = theXDoc.ChildNodes(0).ChildNodes(x).ChildNodes(c).InnerText

                    Next

                End If
            Next
            ' In the Cancel case control reaches End Function without a Return, so the function
            ' yields Nothing.
            If _Travel.Status = TravelModule.TicketStatuse.Cancel Then
                RaiseEvent Canceled(_Travel)
            Else
                Return _Travel

            End If
        Catch ex As Exception
            ' The exception message replaces any appended messages; the Cancel and non-cancel
            ' split then matches the normal path.
            _Travel.Error = ex.Message
            If _Travel.Status = TravelModule.TicketStatuse.Cancel Then
                RaiseEvent Canceled(_Travel)
            Else

                Return _Travel
            End If
        End Try
    End Function


    ''' <summary>
    ''' Looks up a booking by PNR and rebuilds the Travel from the reply, including its seat list,
    ''' then raises TicketDataRecieve once with the result or the error.
    ''' </summary>
    Public Shared Sub GetTicketInfo(ByVal _Travel As TravelModule.Travel)

        Thread.Sleep(WorkingDelay)
        _Travel.Error = ""

        '------------------------------------------------------------------------------------------------------------------------------------
        Dim theURL As String = MySetting.NET_Location & "pcpos/vovoucher" & "&orig=" & _Travel.OriginCode & MySetting.NET_classstr & MySetting.SelectedTerminal & "&PNR=" & _Travel.PNR & MySetting.NET_tokanstr & MySetting.PosToken & MySetting.NET_deviceidstr & MySetting.DeviceID

        Dim RecieveText As String = String.Empty
        Dim _Request As WebRequest = WebRequest.Create(theURL)
        Dim _Response As WebResponse
        Dim theXDoc As New Xml.XmlDocument
        Try
            Try
                ' Request, logging and parsing share the inner Try; any failure sets Error to the
                ' message and falls through to the single event.
                _Response = _Request.GetResponse

                Using tmpReader As New System.IO.StreamReader(_Response.GetResponseStream(), UTF8)
                    RecieveText = tmpReader.ReadToEnd
                End Using
                Try
                    Dim fsl As IO.FileStream
                    Dim strl As IO.StreamWriter
                    If Not IO.File.Exists(AppDomain.CurrentDomain.BaseDirectory & "SeatService.txt") Then
                        fsl = New IO.FileStream(AppDomain.CurrentDomain.BaseDirectory & "SeatService.txt", IO.FileMode.Create)
                        strl = New IO.StreamWriter(fsl)
                    Else
                        fsl = New IO.FileStream(AppDomain.CurrentDomain.BaseDirectory & "SeatService.txt", IO.FileMode.Append)
                        strl = New IO.StreamWriter(fsl)
                    End If
                    strl.WriteLine(HideToken(theURL))

                    strl.WriteLine(RecieveText.Replace(ChrW(&HFEFF), ""))
                    strl.Flush()
                    strl.Close()
                    fsl.Close()

                Catch ex2 As Exception

                End Try

                ' Converted from JSON with no XML fallback.
                theXDoc = JsonConvert.DeserializeXmlNode(RecieveText)

                ' Marker scan as in Change_Status: an ltr--car other than "null" appends the
                ' root's first child text and ends the scan.
                For x As Integer = 0 To theXDoc.ChildNodes(0).ChildNodes.Count - 1
                    If theXDoc.ChildNodes(0).ChildNodes(x).Name = "ltr--car" Then

                        If theXDoc.ChildNodes(0).ChildNodes(x).InnerText <> "null" Then
                            _Travel.Error &= vbNewLine & theXDoc.ChildNodes(0).ChildNodes(0).InnerText

                        End If
                        Exit For


                    End If
                Next
                ' Fields are copied only when no marker error was appended, matched by name among
                ' the root's children.
                If _Travel.Error = "" Then

                    For x As Integer = 0 To theXDoc.ChildNodes(0).ChildNodes.Count - 1
                        If theXDoc.ChildNodes(0).ChildNodes(x).Name = "cd" Then
                            _Travel.MoveCode = theXDoc.ChildNodes(0).ChildNodes(x).InnerText

                        ElseIf theXDoc.ChildNodes(0).ChildNodes(x).Name = "recnum" Then
                            _Travel.PNR = theXDoc.ChildNodes(0).ChildNodes(x).InnerText

                        ElseIf theXDoc.ChildNodes(0).ChildNodes(x).Name = "Origin" Then
                            _Travel.OriginCode = theXDoc.ChildNodes(0).ChildNodes(x).InnerText

                        ElseIf theXDoc.ChildNodes(0).ChildNodes(x).Name = "oname" Then
                            _Travel.OriginName = theXDoc.ChildNodes(0).ChildNodes(x).InnerText

                        ElseIf theXDoc.ChildNodes(0).ChildNodes(x).Name = "Destin" Then
                            _Travel.DestinCode = theXDoc.ChildNodes(0).ChildNodes(x).InnerText

                        ElseIf theXDoc.ChildNodes(0).ChildNodes(x).Name = "dname" Then
                            _Travel.DestinName = theXDoc.ChildNodes(0).ChildNodes(x).InnerText

                        ElseIf theXDoc.ChildNodes(0).ChildNodes(x).Name = "f_dest" Then
                            _Travel.FinalCode = theXDoc.ChildNodes(0).ChildNodes(x).InnerText

                        ElseIf theXDoc.ChildNodes(0).ChildNodes(x).Name = "f_dname" Then
                            _Travel.FinalName = theXDoc.ChildNodes(0).ChildNodes(x).InnerText

                        ElseIf theXDoc.ChildNodes(0).ChildNodes(x).Name = "ticket_no" Then
                            _Travel.Voucher = theXDoc.ChildNodes(0).ChildNodes(x).InnerText
                            _Travel.TicketNo = theXDoc.ChildNodes(0).ChildNodes(x).InnerText


                        ElseIf theXDoc.ChildNodes(0).ChildNodes(x).Name = "MovementDate" Then
                            _Travel.MoveDate = theXDoc.ChildNodes(0).ChildNodes(x).InnerText

                        ElseIf theXDoc.ChildNodes(0).ChildNodes(x).Name = "zaman" Then
                            _Travel.MoveTime = theXDoc.ChildNodes(0).ChildNodes(x).InnerText

                        ElseIf theXDoc.ChildNodes(0).ChildNodes(x).Name = "fullname" Then
                            _Travel.FullName = theXDoc.ChildNodes(0).ChildNodes(x).InnerText
                        ElseIf theXDoc.ChildNodes(0).ChildNodes(x).Name = "MobileNum" Then
                            _Travel.Mobile = theXDoc.ChildNodes(0).ChildNodes(x).InnerText


                        ElseIf theXDoc.ChildNodes(0).ChildNodes(x).Name = "selected_seats" Then
                            ' ReDim without Preserve discards the previous seats and sizes the
                            ' array to the number of children; zero children give an empty array.
                            ReDim _Travel.SelectedSeats(theXDoc.ChildNodes(0).ChildNodes(x).ChildNodes.Count - 1)
                            For a As Integer = 0 To theXDoc.ChildNodes(0).ChildNodes(x).ChildNodes.Count - 1
                                ' Only children named seat are read, and each fills the slot at
                                ' its own index, so a non-seat child leaves its slot untouched.
                                If theXDoc.ChildNodes(0).ChildNodes(x).ChildNodes(a).Name = "seat" Then
                                    For b As Integer = 0 To theXDoc.ChildNodes(0).ChildNodes(x).ChildNodes(a).ChildNodes.Count - 1

                                        If theXDoc.ChildNodes(0).ChildNodes(x).ChildNodes(a).ChildNodes(b).Name = "ticket_no" Then

                                            _Travel.SelectedSeats(a).TicketNo = theXDoc.ChildNodes(0).ChildNodes(x).ChildNodes(a).ChildNodes(b).InnerText
                                        ElseIf theXDoc.ChildNodes(0).ChildNodes(x).ChildNodes(a).ChildNodes(b).Name = "seat_no" Then
                                            _Travel.SelectedSeats(a).SeatNo = theXDoc.ChildNodes(0).ChildNodes(x).ChildNodes(a).ChildNodes(b).InnerText

                                        ElseIf theXDoc.ChildNodes(0).ChildNodes(x).ChildNodes(a).ChildNodes(b).Name = "fullname" Then
                                            _Travel.SelectedSeats(a).LastName = theXDoc.ChildNodes(0).ChildNodes(x).ChildNodes(a).ChildNodes(b).InnerText

                                            ' Each seat's fullname also overwrites the Travel's
                                            ' FullName, so after the loop it holds the last seat's
                                            ' name.
                                            _Travel.FullName = theXDoc.ChildNodes(0).ChildNodes(x).ChildNodes(a).ChildNodes(b).InnerText

                                        ElseIf theXDoc.ChildNodes(0).ChildNodes(x).ChildNodes(a).ChildNodes(b).Name = "sex" Then

                                            _Travel.SelectedSeats(a).Sex = theXDoc.ChildNodes(0).ChildNodes(x).ChildNodes(a).ChildNodes(b).InnerText
                                        End If
                                    Next
                                End If

                            Next

                        End If

                    Next

                End If
            Catch ex As Exception
                ' Parse or request failures replace Error with the exception message.
                _Travel.Error = ex.Message

            End Try
        Catch ex As Exception
            _Travel.Error = ex.Message

        End Try


        ' Raised once for every call that gets past building the request, after the parsed data or
        ' an error has been written into the caller's Travel.
        RaiseEvent TicketDataRecieve(_Travel)

        '------------------------------------------------------------------------------------------------------------------------------------

    End Sub

    ''' <summary>
    ''' Fetches the printable ticket for a PNR and writes its fields into th_Travel, returning that
    ''' same object typed as Object; request and parse errors are stored in Error rather than
    ''' thrown.
    ''' </summary>
    Private Shared Function DownloadTicket(ByVal th_Travel As TravelModule.Travel) As Object

        ' Only the part of PNR before the first comma is sent, so "123,456" sends "123"; a PNR of
        ' Nothing throws here, before the Try.
        Dim theURL As String = MySetting.satetableLocation & "pcpos/vovoucher" & "&orig=" & th_Travel.OriginCode & MySetting.NET_classstr & MySetting.SelectedTerminal & "&PNR=" & th_Travel.PNR.Split(","c)(0) & MySetting.NET_tokanstr & MySetting.PosToken & MySetting.NET_deviceidstr & MySetting.DeviceID

        Dim RecieveText As String = String.Empty
        Dim _Request As WebRequest = WebRequest.Create(theURL)
        Dim _Response As WebResponse
        Dim theXDoc As New Xml.XmlDocument With {.XmlResolver = Nothing}
        Try
            Try
                _Response = _Request.GetResponse
            Catch ex As Exception
                ' Rethrown as a plain Exception with the same message so the outer Catch stores it
                ' in Error.
                Throw New Exception(ex.Message)
            End Try
            ' Decoded as windows-1256, like the terminal list.
            Using tmpReader As New System.IO.StreamReader(_Response.GetResponseStream(), Persian)
                RecieveText = tmpReader.ReadToEnd
            End Using
            Try
                Dim fsl As IO.FileStream
                Dim strl As IO.StreamWriter
                If Not IO.File.Exists(AppDomain.CurrentDomain.BaseDirectory & "SeatService.txt") Then
                    fsl = New IO.FileStream(AppDomain.CurrentDomain.BaseDirectory & "SeatService.txt", IO.FileMode.Create)
                    strl = New IO.StreamWriter(fsl)
                Else
                    fsl = New IO.FileStream(AppDomain.CurrentDomain.BaseDirectory & "SeatService.txt", IO.FileMode.Append)
                    strl = New IO.StreamWriter(fsl)
                End If
                strl.WriteLine(HideToken(theURL))

                strl.WriteLine(RecieveText.Replace(ChrW(&HFEFF), ""))
                strl.Flush()
                strl.Close()
                fsl.Close()

            Catch ex2 As Exception

            End Try
            theXDoc.LoadXml(RecieveText)
            ' The status text is the root's second child when it exists, otherwise the first; the
            ' XmlNodeList indexer returns Nothing for a missing index, which is what this test
            ' relies on.
            Dim tmpResponse As String = If(theXDoc.ChildNodes(1).ChildNodes(1) IsNot Nothing, theXDoc.ChildNodes(1).ChildNodes(1).InnerText, theXDoc.ChildNodes(1).ChildNodes(0).InnerText)


            ' On "null" the ticket fields are the children of the root's first child, matched by
            ' name.
            If tmpResponse = "null" Then

                For m As Integer = 0 To theXDoc.ChildNodes(1).ChildNodes(0).ChildNodes.Count - 1
                    If theXDoc.ChildNodes(1).ChildNodes(0).ChildNodes(m).Name = "gcode" Then
                        th_Travel.CodeName = theXDoc.ChildNodes(1).ChildNodes(0).ChildNodes(m).InnerText
                    ElseIf theXDoc.ChildNodes(1).ChildNodes(0).ChildNodes(m).Name = "Melli_code" Then
                        th_Travel.MelliCode = theXDoc.ChildNodes(1).ChildNodes(0).ChildNodes(m).InnerText
                    ElseIf theXDoc.ChildNodes(1).ChildNodes(0).ChildNodes(m).Name = "Name_Family" Then
                        th_Travel.FullName = theXDoc.ChildNodes(1).ChildNodes(0).ChildNodes(m).InnerText
                    ElseIf theXDoc.ChildNodes(1).ChildNodes(0).ChildNodes(m).Name = "Origin" Then
                        th_Travel.OriginName = theXDoc.ChildNodes(1).ChildNodes(0).ChildNodes(m).InnerText
                    ElseIf theXDoc.ChildNodes(1).ChildNodes(0).ChildNodes(m).Name = "Destin" Then
                        th_Travel.DestinName = theXDoc.ChildNodes(1).ChildNodes(0).ChildNodes(m).InnerText
                    ElseIf theXDoc.ChildNodes(1).ChildNodes(0).ChildNodes(m).Name = "price" Then
                        ' Compared with the number 0, so VB converts the text to a number: "0"
                        ' keeps the previous Price, "1500" replaces it, and non-numeric text
                        ' throws into the outer Catch.
                        If theXDoc.ChildNodes(1).ChildNodes(0).ChildNodes(m).InnerText <> 0 Then

                            th_Travel.Price = theXDoc.ChildNodes(1).ChildNodes(0).ChildNodes(m).InnerText
                        End If
                    ElseIf theXDoc.ChildNodes(1).ChildNodes(0).ChildNodes(m).Name = "countseat" Then
                        th_Travel.Count = theXDoc.ChildNodes(1).ChildNodes(0).ChildNodes(m).InnerText
                    ElseIf theXDoc.ChildNodes(1).ChildNodes(0).ChildNodes(m).Name = "Tprice" Then
                        If theXDoc.ChildNodes(1).ChildNodes(0).ChildNodes(m).InnerText <> 0 Then

                            th_Travel.TPrice = theXDoc.ChildNodes(1).ChildNodes(0).ChildNodes(m).InnerText
                        End If
                    ElseIf theXDoc.ChildNodes(1).ChildNodes(0).ChildNodes(m).Name = "IssueDate" Then
                        th_Travel.IssueDate = theXDoc.ChildNodes(1).ChildNodes(0).ChildNodes(m).InnerText
                    ElseIf theXDoc.ChildNodes(1).ChildNodes(0).ChildNodes(m).Name = "IssueTime" Then
                        th_Travel.IssueTime = theXDoc.ChildNodes(1).ChildNodes(0).ChildNodes(m).InnerText
                    ElseIf theXDoc.ChildNodes(1).ChildNodes(0).ChildNodes(m).Name = "tarikh" Then
                        th_Travel.MoveDate = theXDoc.ChildNodes(1).ChildNodes(0).ChildNodes(m).InnerText
                    ElseIf theXDoc.ChildNodes(1).ChildNodes(0).ChildNodes(m).Name = "zaman" Then
                        th_Travel.MoveTime = theXDoc.ChildNodes(1).ChildNodes(0).ChildNodes(m).InnerText
                    ElseIf theXDoc.ChildNodes(1).ChildNodes(0).ChildNodes(m).Name = "ruz" Then
                        th_Travel.DayofWeek = theXDoc.ChildNodes(1).ChildNodes(0).ChildNodes(m).InnerText
                    ElseIf theXDoc.ChildNodes(1).ChildNodes(0).ChildNodes(m).Name = "jaySavar" Then
                        th_Travel.RidingPlace = theXDoc.ChildNodes(1).ChildNodes(0).ChildNodes(m).InnerText
                    ElseIf theXDoc.ChildNodes(1).ChildNodes(0).ChildNodes(m).Name = "jaypiyade" Then
                        th_Travel.GetoffPlace = theXDoc.ChildNodes(1).ChildNodes(0).ChildNodes(m).InnerText
                    ElseIf theXDoc.ChildNodes(1).ChildNodes(0).ChildNodes(m).Name = "seat_no" Then

                        ' seat_no is a comma list spread over SelectedSeats by position: "4,5"
                        ' sets the first two seats' SeatNo, so SelectedSeats must already have at
                        ' least that many entries.
                        Dim seatnumbers() As String = theXDoc.ChildNodes(1).ChildNodes(0).ChildNodes(m).InnerText.Split(","c)
                        For c As Integer = 0 To seatnumbers.Length - 1
                            th_Travel.SelectedSeats(c).SeatNo = seatnumbers(c)

                        Next
                    ElseIf theXDoc.ChildNodes(1).ChildNodes(0).ChildNodes(m).Name = "ticket_no" Then
                        th_Travel.TicketNo = theXDoc.ChildNodes(1).ChildNodes(0).ChildNodes(m).InnerText
                    ElseIf theXDoc.ChildNodes(1).ChildNodes(0).ChildNodes(m).Name = "description" Then
                        th_Travel.Description = theXDoc.ChildNodes(1).ChildNodes(0).ChildNodes(m).InnerText

                    End If
                Next
            Else
                ' Any other status text becomes the error, and no ticket fields are read.
                th_Travel.Error = tmpResponse
            End If
        Catch ex As Exception
            th_Travel.Error = ex.Message
        End Try


        ' Returns the caller's object, so the returned value and the argument are the same Travel.
        Return th_Travel
    End Function

    ''' <summary>
    ''' Downloads the ticket and hands it to TicketPrintDataRecieve without the WorkingDelay; any
    ''' failure is in the Travel's Error field.
    ''' </summary>
    Public Shared Sub GetTicketPrintData(ByVal _Travel As TravelModule.Travel)
        Dim _Ticket As TravelModule.Travel = DownloadTicket(_Travel)

        RaiseEvent TicketPrintDataRecieve(_Ticket)
    End Sub

    ''' <summary>
    ''' Masks the POS token in a URL before it is written to SeatService.txt.
    ''' </summary>
    Private Shared Function HideToken(ByVal theURL As String) As String
        Dim token As String = MySetting.PosToken
        ' With no token there is nothing to mask, and String.Replace would throw on an empty
        ' search string.
        If String.IsNullOrEmpty(token) Then Return theURL
        ' Every occurrence is replaced: token "abc" turns "u?abc&k=abc" into "u?****&k=****",
        ' including matches outside the token parameter.
        Return theURL.Replace(token, "****")
    End Function

End Class
End Namespace
