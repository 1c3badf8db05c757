' Wraps a remote bus-ticket SOAP service. Each shared method builds a request from the shared
' credentials and a Travel or TravelCondition, calls the service, and turns its XML text output
' into Travel, Company or Terminal objects. Results are reported through a shared event whose
' argument carries an Error string, rather than by throwing. GetCompanies and
' GetDestinationTerminal("") should run first, because later lookups read the shared Companies and
' Terminals arrays they fill. One Travel then moves through GetAvailability, GetFare, Reserve and
' Buy (which runs SaleVerify); SMS bookings use GetSMSReserveInfo then SaleSMSReserve, and
' printing uses GetTicketInfo, which calls ApplyTicketPrint.
Imports System.IO
Imports System.Net
Imports System.ServiceModel
Imports System.Threading
Imports System.Xml.Serialization
Imports Newtonsoft.Json
Namespace Brirezo
''' <summary>
''' Every member declared here is Shared, so callers never construct it. Results leave through the
''' shared events, so any subscriber sees the outcome of every call, whoever started it.
''' </summary>
Public Class ValnelorModule
    ''' <summary>
    ''' Milliseconds that each service method sleeps on the calling thread before working. At 100,
    ''' every call waits a tenth of a second longer, and so does each GoTo retry in SaleVerify.
    ''' </summary>
    Private Shared _Delay As Integer = 100
    ''' <summary>
    ''' Tab character used for two things: splitting the columns of CityTerminals.txt, and
    ''' separating the server value from the local value in SaleVerify's change log, e.g.
    ''' "Price:150" tab "140".
    ''' </summary>
    Private Shared _delim As Char = vbTab
    ''' <summary>
    ''' Target type for XmlSerializer in GetAvailability. The decoded reply's root element must be
    ''' named ServicesList, and each repeated Service child becomes one list entry.
    ''' </summary>
    <Serializable()>
    <XmlRoot("ServicesList")>
    Public Class ServicesList
        ''' <summary>
        ''' With XmlElement, Service items sit directly under the root with no wrapping collection
        ''' element. The list starts out empty, so a reply with no Service children gives Count 0
        ''' instead of Nothing.
        ''' </summary>
        <XmlElement("Service")>
        Public Service As List(Of Service) = New List(Of Service)
    End Class

    ''' <summary>
    ''' XmlSerializer matches each property to a child element with exactly the same name. Every
    ''' value arrives as text, and GetAvailability does arithmetic on cnt, Price and fullPrice
    ''' through late-bound conversion.
    ''' </summary>
    <Serializable()>
    Public Class Service
        ''' <summary>
        ''' GetAvailability copies this value into CoToken, which GetFare, ApplyTicketPrint and
        ''' GetTicketInfo later send back to the service.
        ''' </summary>
        Public Property token As String
        Public Property coName As String
        Public Property coGroup As String
        Public Property Service_No As String
        Public Property Depart_Date As String
        Public Property Depart_Time As String
        Public Property Bus_Type As String
        Public Property srcCityName As String
        Public Property srcCityId As String
        Public Property desCityName As String
        Public Property desCityId As String
        ''' <summary>
        ''' Free-seat count as text. GetAvailability drops any Service whose value converts to 0.
        ''' </summary>
        Public Property cnt As String
        Public Property Price As String
        ''' <summary>
        ''' Price before any reduction. GetAvailability computes the discount amount and percentage
        ''' from this value and Price.
        ''' </summary>
        Public Property fullPrice As String
        Public Property description As String
        Public Property finalDesCityId As String
        Public Property finalDesCityName As String
        Public Property otherDestinations As destination
        Public Property SiteIdCode As String
    End Class
    ''' <summary>
    ''' Name and id pair. It is the item type of otherDestinations' list and the type of
    ''' Service.otherDestinations.
    ''' </summary>
    <Serializable()>
    Public Class destination
        Public Property name As String
        Public Property id As String
    End Class
    ''' <summary>
    ''' Holds repeated destination elements. XmlElement names each item destination, with no extra
    ''' container element around them.
    ''' </summary>
    <Serializable()>
    Public Class otherDestinations
        <XmlElement("destination")>
        Public dt As List(Of destination) = New List(Of destination)
    End Class
    ''' <summary>
    ''' Each service method raises its event on both success and failure, and puts the failure text
    ''' in Error. A handler must check Error before trusting any other field.
    ''' </summary>
    Public Shared Event SMSTicketDataRecieve(_Travel As Travel)
    Public Shared Event SMSTicketReserved(_Travel As Travel)
    Public Shared Event TicketPrintDataRecieve(_Travel As Travel)
    ''' <summary>
    ''' Raised by GetDestinationTerminal in both of its modes. A single entry with Error set means
    ''' the request failed.
    ''' </summary>
    Public Shared Event DataRecieve(_Terminals() As Terminal)
    ''' <summary>
    ''' Raised by both availability methods. An empty array can mean no service had free seats, or a
    ''' reply that held neither records nor an Error node.
    ''' </summary>
    Public Shared Event DataRecieve_Availibility(_Travels() As Travel)
    Public Shared Event DataRecieve_Fare(_Travel As Travel)
    Public Shared Event Reserved(_Travel As Travel)
    Public Shared Event Bought(_Travel As Travel)
    Public Shared Event Canceled(_Travel As Travel)
    ''' <summary>
    ''' Asks the service for the ticket's print counter, keyed by CoToken and TicketNo, and stores
    ''' it in PrintNo when the reply holds exactly one top-level element. Every failure is swallowed
    ''' by the outer Catch, including the connection error thrown inside. The caller then gets the
    ''' same Travel back with PrintNo unchanged. GetTicketInfo compares this counter with the
    ''' package's print limit.
    ''' </summary>
    Public Shared Function ApplyTicketPrint(_Travel As Travel)
        Thread.Sleep(_Delay)

        Dim theCompanies As New List(Of Company)
        Dim theCompany As New Company
        Try

            Dim theSvc As New Valnelor.PscoPortTypeClient
            ' Credentials and currency code are the same for every request in this class. CoToken
            ' and TicketNo must already be set on the Travel, as GetTicketInfo ensures before
            ' calling here.
            Dim Sndreq = New Valnelor.applyTicketPrintRequest(theApiUserName, theApiPass, theCcyCode, _Travel.CoToken, _Travel.TicketNo)
            Dim rslt = New Valnelor.applyTicketPrintResponse
            Dim xmlDoc As New Xml.XmlDocument
            Try
                rslt = theSvc.applyTicketPrint(Sndreq)
            Catch ex As Exception
                ' The exception's details are dropped and replaced by a fixed message, so callers
                ' learn only that the call failed. Here the outer Catch discards even that
                ' message.
                Throw New Exception("خطای اتصال اینترنت") 'Request Timeout Exception
            End Try
            ' Wrapping the output in a root element lets LoadXml accept a sequence of sibling
            ' elements, which would otherwise fail as multiple roots. The number of root children
            ' then separates a single result from an Output/Error pair.
            xmlDoc.LoadXml("<root>" + rslt.output + "</root>")
            ' With exactly one child, its text is the print number. With two or more children,
            ' such as Output plus Error, PrintNo is left alone and no error is recorded.
            If xmlDoc.ChildNodes(0).ChildNodes.Count = 1 Then
                _Travel.PrintNo = xmlDoc.ChildNodes(0).ChildNodes(0).InnerText
            End If
        Catch ex As Exception
        End Try
        Return _Travel
    End Function
    ''' <summary>
    ''' Returns an array of Company typed as Object, also kept in Companies. On failure it holds one
    ''' Company carrying Error.
    ''' </summary>
    Public Shared Function GetCompanies()
        Thread.Sleep(_Delay)
        Dim theCompanies As New List(Of Company)
        ' This one Company object carries any error. On success a new object is created for each
        ' record, so the error branches below reuse this first, empty one.
        Dim theCompany As New Company

        Try

            Dim theSvc As New Valnelor.PscoPortTypeClient
            Dim Sndreq = New Valnelor.getCompaniesRequest(theApiUserName, theApiPass, theCcyCode, "")
            Dim rslt = New Valnelor.getCompaniesResponse
            Dim xmlDoc As New Xml.XmlDocument
            Try
                rslt = theSvc.getCompanies(Sndreq)
            Catch ex As Exception
                Throw New Exception("خطای اتصال اینترنت") 'Request Timeout Exception
            End Try
            xmlDoc.LoadXml("<root>" + rslt.output + "</root>")
            ' One top-level element is taken to be the company list, and its children are the
            ' records.
            If xmlDoc.ChildNodes(0).ChildNodes.Count = 1 Then
                ' Parsed again without the wrapper, so ChildNodes(0) is the list element itself. A
                ' list element with two record children gives two companies.
                xmlDoc.LoadXml(rslt.output)
                If xmlDoc.ChildNodes.Count > 0 AndAlso xmlDoc.ChildNodes(0).ChildNodes.Count > 0 Then
                    For i = 0 To xmlDoc.ChildNodes(0).ChildNodes.Count - 1
                        theCompany = New Company
                        ' Fields are matched by element name in any order. Unknown names are
                        ' ignored, and a missing field leaves that Company property at its
                        ' default.
                        For j = 0 To xmlDoc.ChildNodes(0).ChildNodes(i).ChildNodes.Count - 1
                            If xmlDoc.ChildNodes(0).ChildNodes(i).ChildNodes(j).Name = "token" Then
                                theCompany.Token = xmlDoc.ChildNodes(0).ChildNodes(i).ChildNodes(j).InnerText
                            ElseIf xmlDoc.ChildNodes(0).ChildNodes(i).ChildNodes(j).Name = "coName" Then
                                theCompany.Name = xmlDoc.ChildNodes(0).ChildNodes(i).ChildNodes(j).InnerText
                            ElseIf xmlDoc.ChildNodes(0).ChildNodes(i).ChildNodes(j).Name = "coGroup" Then
                                theCompany.GroupID = xmlDoc.ChildNodes(0).ChildNodes(i).ChildNodes(j).InnerText
                            ElseIf xmlDoc.ChildNodes(0).ChildNodes(i).ChildNodes(j).Name = "srcCityName" Then
                                theCompany.OriginCity = xmlDoc.ChildNodes(0).ChildNodes(i).ChildNodes(j).InnerText
                            End If
                        Next
                        theCompanies.Add(theCompany)
                    Next
                End If
            Else
                ' With several top-level elements, Output nodes are skipped and the first Error
                ' node's text becomes the single returned entry. If there is no Error node, the
                ' array is empty.
                For i = 0 To xmlDoc.ChildNodes(0).ChildNodes.Count - 1
                    If xmlDoc.ChildNodes(0).ChildNodes(i).Name = "Output" Then
                    ElseIf xmlDoc.ChildNodes(0).ChildNodes(i).Name = "Error" Then
                        theCompany.Error = xmlDoc.ChildNodes(0).ChildNodes(i).InnerText
                        theCompanies.Add(theCompany)
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
            ' Any exception becomes the Error of one entry, including the fixed connection
            ' message. If records were already added before the failure, this error entry is
            ' appended after them.
            theCompany.Error = ex.Message
            theCompanies.Add(theCompany)
        End Try
        ' Companies is overwritten on every call, even when it holds only the error entry. The
        ' availability methods search it by company name to fill in missing group codes, so call
        ' this method first.
        Companies = theCompanies.ToArray
        Return theCompanies.ToArray
    End Function
    ''' <summary>
    ''' Works in two modes. An empty origin loads the local city list into the shared Terminals
    ''' array. Any other origin asks the service for every path, keeps those that start at that
    ''' origin, resolves each destination code against Terminals, and stores the result in
    ''' DestinTerminals. Terminals must therefore be loaded by an empty-origin call before
    ''' destinations are requested. Both modes end by raising DataRecieve with the list built here.
    ''' </summary>
    Public Shared Sub GetDestinationTerminal(_Origin As String)
        Thread.Sleep(_Delay)
        Dim theTerminals As New List(Of Terminal)
        Dim theTerminal As New Terminal
        Dim line As String()
        Try
            If _Origin = "" Then

                ' A missing file is not treated as an error: Terminals becomes an empty array and
                ' the event fires with no entries.
                If System.IO.File.Exists(AppDomain.CurrentDomain.BaseDirectory & "\Logs\CityTerminals.txt") Then
                    line = IO.File.ReadAllLines(AppDomain.CurrentDomain.BaseDirectory & "\Logs\CityTerminals.txt")
                    For Each lin As String In line
                        ' Each line holds CityCode, CountryCode and CityName_Fa, separated by
                        ' tabs. Blank lines, lines with fewer than three fields, and lines whose
                        ' second field is not numeric are skipped, and extra fields are ignored.
                        ' For example, "A" tab "12" tab "B" is kept, while "A" tab "x" tab "B" is
                        ' dropped.
                        If lin = "" OrElse Not lin.Split(_delim).Count >= 3 OrElse Not IsNumeric(lin.Split(_delim)(1)) Then
                        Else
                            theTerminal = New Terminal
                            theTerminal.CityName_Fa = lin.Split(_delim)(2)
                            theTerminal.CountryCode = lin.Split(_delim)(1)
                            theTerminal.CityCode = lin.Split(_delim)(0)

                            theTerminals.Add(theTerminal)
                        End If
                    Next
                End If
                ' Replaced on every empty-origin call. The destination branch below searches this
                ' array.
                Terminals = theTerminals.ToArray

            Else
                Dim theSvc As New Valnelor.PscoPortTypeClient
                ' getPath takes no origin, so the whole path table comes back and the filtering
                ' happens locally.
                Dim Sndreq = New Valnelor.getPathRequest(theApiUserName, theApiPass, theCcyCode)
                Dim rslt = New Valnelor.getPathResponse
                Dim rslt2 = New Valnelor.getCityNameResponse
                Dim xmlDoc As New Xml.XmlDocument
                Dim theEnvelope As EnvelopeVersion = EnvelopeVersion.Soap11
                Try
                    rslt = theSvc.getPath(Sndreq)
                Catch ex As Exception
                    Throw New Exception("خطای اتصال اینترنت") 'Request Timeout Exception
                End Try
                ' The reply may contain the character reference &#x3;, which XML 1.0 does not
                ' allow, so LoadXml would throw unless it is removed first.
                xmlDoc.LoadXml("<root>" + rslt.output.Replace("&#x3;", "") + "</root>")
                ' A single top-level element holds the path records. Any other shape goes to the
                ' Error scan below.
                If xmlDoc.ChildNodes(0).ChildNodes.Count = 1 Then
                    xmlDoc.LoadXml(rslt.output.Replace("&#x3;", ""))
                    If xmlDoc.ChildNodes.Count > 0 AndAlso xmlDoc.ChildNodes(0).ChildNodes.Count > 0 Then
                        For i = 0 To xmlDoc.ChildNodes(0).ChildNodes.Count - 1
                            ' Position decides the fields, not element name: each record's first
                            ' child is compared with the origin, and its second child is the
                            ' destination code. The reply must therefore keep this child order.
                            If xmlDoc.ChildNodes(0).ChildNodes(i).ChildNodes(0).InnerText = _Origin Then
                                theTerminal = New Terminal
                                theTerminal.CityCode = xmlDoc.ChildNodes(0).ChildNodes(i).ChildNodes(1).InnerText

                                ' Names and country codes come from Terminals. A destination code
                                ' missing there shows a message and is left out, so an empty
                                ' Terminals array hides every destination.
                                Dim theTerminal_Index = Terminals.ToList.FindIndex(Function(cc) cc.CityCode = theTerminal.CityCode)
                                If theTerminal_Index = -1 Then
                                    MainWindow.MsgShow("استان با کد" & theTerminal.CityCode, True, MsgBoxStyle.Exclamation, "", 0)
                                Else
                                    theTerminal.CityName_Fa = Terminals(theTerminal_Index).CityName_Fa
                                    theTerminal.CountryCode = Terminals(theTerminal_Index).CountryCode
                                    theTerminals.Add(theTerminal)
                                End If
                            End If
                        Next
                        ' Assigned only when the reply had records. On an empty list or an error
                        ' reply, DestinTerminals keeps its previous contents, while the event
                        ' still reports the fresh result.
                        DestinTerminals = theTerminals.ToArray
                    End If
                Else
                    For i = 0 To xmlDoc.ChildNodes(0).ChildNodes.Count - 1
                        If xmlDoc.ChildNodes(0).ChildNodes(i).Name = "Output" Then
                        ElseIf xmlDoc.ChildNodes(0).ChildNodes(i).Name = "Error" Then
                            theTerminal.Error = xmlDoc.ChildNodes(0).ChildNodes(i).InnerText
                            theTerminals.Add(theTerminal)
                            Exit For
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            ' A failure becomes one Terminal with Error set, appended after any entries already
            ' gathered.
            theTerminal.Error = ex.Message
            theTerminals.Add(theTerminal)
        End Try

        ' Raised in both modes and on failure, always with the local list rather than the shared
        ' arrays.
        RaiseEvent DataRecieve(theTerminals.ToArray)
    End Sub
    ''' <summary>
    ''' Availability query through the generated client's srvReq call, reading each service element
    ''' field by field into a Travel. Trips with zero capacity are dropped, and missing company
    ''' group codes are filled from Companies by company name. The trips, or a single Travel
    ''' carrying Error, are raised through DataRecieve_Availibility.
    ''' </summary>
    Public Shared Sub GetAvailability_old(theTravels As TravelCondition)
        Thread.Sleep(_Delay)
        Dim theTravel As New Travel
        Try
            theTravel.Error = ""
            Dim xmlDoc As New Xml.XmlDocument
            Dim theSvc As New Valnelor.PscoPortTypeClient
            Dim rslt = New Valnelor.srvReqResponse

            Dim theTravelList As New List(Of Travel)
            ' The date is the year followed by a two-digit month and day, so month 3 and day 7
            ' become 03 and 07.
            Dim theTravelListDate As String = theTravels.Year & theTravels.Month.ToString("00") & theTravels.Day.ToString("00")
            Dim Sndreq As Valnelor.srvReqRequest
            ' The loop exits only on a successful call or by throwing. Each failure either moves
            ' Destin along the chain below or throws, so a search starting at CX makes at most
            ' five calls.
            While (True)
                ' The last two request arguments are fixed at 1 and 1. The request is rebuilt on
                ' each pass because Destin may have changed.
                Sndreq = New Valnelor.srvReqRequest(theApiUserName, theApiPass, theCcyCode, theTravels.Origin, theTravels.Destin, theTravelListDate, 1, 1)
                Try
                    rslt = theSvc.srvReq(Sndreq)
                    Exit While

                Catch ex As Exception
                    ' After a failed call, a Destin of CX, FO, QY or VD is replaced by the next
                    ' code in that chain and the call is retried, ending at YE. For example, CX
                    ' fails, FO fails, then QY succeeds. Any other Destin, including YE, throws
                    ' with the origin, destination, date and exception text. The change is written
                    ' into the caller's TravelCondition, so it persists after this method returns.
                    If theTravels.Destin = "CX" Then
                        theTravels.Destin = "FO"
                        Continue While
                    ElseIf theTravels.Destin = "FO" Then
                        theTravels.Destin = "QY"
                        Continue While
                    ElseIf theTravels.Destin = "QY" Then
                        theTravels.Destin = "VD"
                        Continue While
                    ElseIf theTravels.Destin = "VD" Then
                        theTravels.Destin = "YE"
                        Continue While
                    Else
                        Throw New Exception("خطای اتصال اینترنت!" & vbCrLf &
                        "لطفا حجم درخواست را تنظیم و مجدد تلاش فرمایید!" &
                            vbCrLf & "جهت اطلاعات بیشتر لاگ پرواز را بررسی فرمایید!" & vbCrLf & "Origin=" & theTravels.Origin & ", Destin=" & theTravels.Destin & ", Date=" & theTravelListDate & vbCrLf & "Error: " & ex.Message
                )
                    End If
                End Try
            End While
            xmlDoc.LoadXml("<root>" + rslt.output + "</root>")
            If xmlDoc.ChildNodes(0).ChildNodes.Count = 1 Then
                xmlDoc.LoadXml(rslt.output)
                ' Requires a list element whose first record has children. A list whose first
                ' record is empty yields no trips and no error.
                If xmlDoc.ChildNodes.Count > 0 AndAlso xmlDoc.ChildNodes(0).ChildNodes.Count > 0 AndAlso xmlDoc.ChildNodes(0).ChildNodes(0).ChildNodes.Count > 0 Then
                    For i = 0 To xmlDoc.ChildNodes(0).ChildNodes.Count - 1
                        theTravel = New Travel
                        For j = 0 To xmlDoc.ChildNodes(0).ChildNodes(i).ChildNodes.Count - 1
                            ' Fields are copied by element name, and every value is assigned as
                            ' text. Any numeric conversion happens through the types of Travel's
                            ' properties.
                            If xmlDoc.ChildNodes(0).ChildNodes(i).ChildNodes(j).Name = "token" Then
                                theTravel.CoToken = xmlDoc.ChildNodes(0).ChildNodes(i).ChildNodes(j).InnerText
                            ElseIf xmlDoc.ChildNodes(0).ChildNodes(i).ChildNodes(j).Name = "coGroup" Then
                                theTravel.LineCoCode = xmlDoc.ChildNodes(0).ChildNodes(i).ChildNodes(j).InnerText
                            ElseIf xmlDoc.ChildNodes(0).ChildNodes(i).ChildNodes(j).Name = "coName" Then
                                theTravel.LineCoName = xmlDoc.ChildNodes(0).ChildNodes(i).ChildNodes(j).InnerText
                            ElseIf xmlDoc.ChildNodes(0).ChildNodes(i).ChildNodes(j).Name = "Service_No" Then
                                theTravel.MoveCode = xmlDoc.ChildNodes(0).ChildNodes(i).ChildNodes(j).InnerText
                            ElseIf xmlDoc.ChildNodes(0).ChildNodes(i).ChildNodes(j).Name = "srcCityId" Then
                                theTravel.OriginCode = xmlDoc.ChildNodes(0).ChildNodes(i).ChildNodes(j).InnerText
                            ElseIf xmlDoc.ChildNodes(0).ChildNodes(i).ChildNodes(j).Name = "srcCityName" Then
                                theTravel.OriginName = xmlDoc.ChildNodes(0).ChildNodes(i).ChildNodes(j).InnerText
                            ElseIf xmlDoc.ChildNodes(0).ChildNodes(i).ChildNodes(j).Name = "desCityId" Then
                                theTravel.DestinCode = xmlDoc.ChildNodes(0).ChildNodes(i).ChildNodes(j).InnerText
                            ElseIf xmlDoc.ChildNodes(0).ChildNodes(i).ChildNodes(j).Name = "desCityName" Then
                                theTravel.DestinName = xmlDoc.ChildNodes(0).ChildNodes(i).ChildNodes(j).InnerText
                            ElseIf xmlDoc.ChildNodes(0).ChildNodes(i).ChildNodes(j).Name = "finalDesCityId" Then
                                theTravel.FinalCode = xmlDoc.ChildNodes(0).ChildNodes(i).ChildNodes(j).InnerText
                            ElseIf xmlDoc.ChildNodes(0).ChildNodes(i).ChildNodes(j).Name = "finalDesCityName" Then
                                theTravel.FinalName = xmlDoc.ChildNodes(0).ChildNodes(i).ChildNodes(j).InnerText
                            ElseIf xmlDoc.ChildNodes(0).ChildNodes(i).ChildNodes(j).Name = "Depart_Date" Then
                                theTravel.MoveDate = xmlDoc.ChildNodes(0).ChildNodes(i).ChildNodes(j).InnerText
                            ElseIf xmlDoc.ChildNodes(0).ChildNodes(i).ChildNodes(j).Name = "Depart_Time" Then
                                theTravel.MoveTime = xmlDoc.ChildNodes(0).ChildNodes(i).ChildNodes(j).InnerText
                            ElseIf xmlDoc.ChildNodes(0).ChildNodes(i).ChildNodes(j).Name = "Bus_Type" Then
                                theTravel.Type = xmlDoc.ChildNodes(0).ChildNodes(i).ChildNodes(j).InnerText
                            ElseIf xmlDoc.ChildNodes(0).ChildNodes(i).ChildNodes(j).Name = "TypeE" Then
                                theTravel.TypeE = xmlDoc.ChildNodes(0).ChildNodes(i).ChildNodes(j).InnerText
                            ElseIf xmlDoc.ChildNodes(0).ChildNodes(i).ChildNodes(j).Name = "cnt" Then
                                theTravel.Capacity = xmlDoc.ChildNodes(0).ChildNodes(i).ChildNodes(j).InnerText
                            ElseIf xmlDoc.ChildNodes(0).ChildNodes(i).ChildNodes(j).Name = "Price" Then
                                theTravel.Price = xmlDoc.ChildNodes(0).ChildNodes(i).ChildNodes(j).InnerText
                            ElseIf xmlDoc.ChildNodes(0).ChildNodes(i).ChildNodes(j).Name = "DisAmount" Then
                                theTravel.DisAmount = xmlDoc.ChildNodes(0).ChildNodes(i).ChildNodes(j).InnerText
                            ElseIf xmlDoc.ChildNodes(0).ChildNodes(i).ChildNodes(j).Name = "DisPer" Then
                                theTravel.DisPer = xmlDoc.ChildNodes(0).ChildNodes(i).ChildNodes(j).InnerText
                            ElseIf xmlDoc.ChildNodes(0).ChildNodes(i).ChildNodes(j).Name = "DisDes" Then
                                theTravel.DisDes = xmlDoc.ChildNodes(0).ChildNodes(i).ChildNodes(j).InnerText
                            ElseIf xmlDoc.ChildNodes(0).ChildNodes(i).ChildNodes(j).Name = "RidingPlace" Then
                                theTravel.RidingPlace = xmlDoc.ChildNodes(0).ChildNodes(i).ChildNodes(j).InnerText
                            ElseIf xmlDoc.ChildNodes(0).ChildNodes(i).ChildNodes(j).Name = "GetoffPlace" Then
                                theTravel.GetoffPlace = xmlDoc.ChildNodes(0).ChildNodes(i).ChildNodes(j).InnerText
                            ElseIf xmlDoc.ChildNodes(0).ChildNodes(i).ChildNodes(j).Name = "Description" Then
                                theTravel.Description = xmlDoc.ChildNodes(0).ChildNodes(i).ChildNodes(j).InnerText
                            End If
                        Next
                        ' When the reply gives no group code, it is looked up in Companies by
                        ' exact company name, and no match leaves it empty. Companies must already
                        ' be filled by GetCompanies; otherwise this lookup throws and the whole
                        ' call reports an error.
                        If theTravel.LineCoCode = "" Then
                            Dim theComp_Index = Companies.ToList.FindIndex(Function(cc) cc.Name = theTravel.LineCoName)
                            If theComp_Index > -1 Then
                                theTravel.LineCoCode = Companies(theComp_Index).GroupID
                            End If
                        End If
                        ' Trips with no free seats are not returned: cnt 0 is dropped, while cnt 1
                        ' is kept.
                        If theTravel.Capacity = 0 Then
                        Else
                            theTravelList.Add(theTravel)
                        End If
                    Next
                End If
            Else
                For i = 0 To xmlDoc.ChildNodes(0).ChildNodes.Count - 1
                    If xmlDoc.ChildNodes(0).ChildNodes(i).Name = "Output" Then
                    ElseIf xmlDoc.ChildNodes(0).ChildNodes(i).Name = "Error" Then
                        theTravel.Error = xmlDoc.ChildNodes(0).ChildNodes(i).InnerText
                        theTravelList.Add(theTravel)
                        Exit For
                    End If
                Next
            End If

            RaiseEvent DataRecieve_Availibility(theTravelList.ToArray)
        Catch ex As Exception
            ' theTravel may already hold fields from a partly parsed trip. Only Error is set
            ' before it is raised on its own.
            theTravel.Error = ex.Message

            RaiseEvent DataRecieve_Availibility({theTravel})
        End Try
    End Sub
    ''' <summary>
    ''' Availability query sent as a hand-built SOAP envelope over WebRequest, not through the
    ''' generated client. The reply's second top-level node holds the service list as escaped text.
    ''' That text is deserialized into ServicesList and mapped onto Travel objects, with the
    ''' discount amount and percentage computed from fullPrice and Price. Zero-capacity trips are
    ''' dropped and missing group codes are filled from Companies, before the result goes to
    ''' DataRecieve_Availibility.
    ''' </summary>
    Public Shared Sub GetAvailability(theTravels As TravelCondition)
        Thread.Sleep(_Delay)
        Try

            Dim xmlDoc As New Xml.XmlDocument
            Dim xmlNode As Xml.XmlNode
            Dim xmlRslt As String
            Dim theTravelList As New List(Of Travel)
            ' Same date format as the other variant: the year, then a two-digit month and day.
            Dim theTravelListDate As String = theTravels.Year & theTravels.Month.ToString("00") & theTravels.Day.ToString("00")
            Dim postreqstream As Stream
            Dim WrittenData() As Byte
            Dim request As WebRequest
            Dim postdata As String
            Dim reader As StreamReader
            Dim response As WebResponse
            Dim post_response As String = String.Empty

            request = WebRequest.Create(theGetAvailability_Url)
            Try
                postdata = ""
                ' The envelope's default namespace is the SOAP 1.1 envelope namespace, so Body and
                ' the operation element need no prefix.
                postdata = postdata & "<Envelope xmlns=""http://schemas.xmlsoap.org/soap/envelope/"" xmlns:ns1=""http://valnelor.com/psco/"">"
                postdata = postdata & "<Body>"
                postdata = postdata & "<PscoGetAvailability>"

                postdata = postdata & "<ApiUserName>" & theApiUserName & "</ApiUserName>"
                postdata = postdata & "<ApiPass>" & theApiPass & "</ApiPass>"
                postdata = postdata & "<CcyCode>" & theCcyCode & "</CcyCode>"
                postdata = postdata & "<Origin>" & theTravels.Origin & "</Origin>"
                postdata = postdata & "<Destin>" & theTravels.Destin & "</Destin>"
                postdata = postdata & "<DepartDate>" & theTravelListDate & "</DepartDate>"
                ' Passenger count and PkgOnly are both sent as the fixed value 1.
                postdata = postdata & "<NumOfPas>" & "1" & "</NumOfPas>"
                postdata = postdata & "<PkgOnly>" & "1" & "</PkgOnly>"
                postdata = postdata & "</PscoGetAvailability>"
                postdata = postdata & "</Body>"
                postdata = postdata & "</Envelope>"

                ' ContentLength must be the UTF-8 byte count, not the character count, because
                ' non-ASCII characters in the values take more than one byte each.
                WrittenData = System.Text.Encoding.UTF8.GetBytes(postdata)
                request.Method = "POST"
                request.ContentType = "text/xml"
                request.ContentLength = WrittenData.Length
                ' The request body is written and its stream closed before GetResponse, which
                ' sends the request and waits for the reply.
                postreqstream = request.GetRequestStream
                postreqstream.Write(WrittenData, 0, WrittenData.Length)
                postreqstream.Close()

                response = request.GetResponse
                reader = New StreamReader(response.GetResponseStream)

                Try
                    post_response = reader.ReadToEnd
                Catch ex As Exception
                    MsgBox("Error=" + ex.ToString)
                Finally
                    If Not reader Is Nothing Then reader.Dispose()
                End Try

                Using fileReader As StreamReader = New StreamReader(AppDomain.CurrentDomain.BaseDirectory & "\travel.xml")
                    Try
                        post_response = fileReader.ReadToEnd
                    Catch ex As Exception
                        MsgBox("Error=" + ex.ToString)
                    End Try
                End Using

            Catch

            End Try


            ' Only &gt; is unescaped; escaped &lt; stays as it is. The document therefore still
            ' parses, the inner service list survives as node text, and InnerText then decodes it.
            post_response = post_response.Replace("&gt;", ">")

            xmlDoc.LoadXml(post_response)
            ' Index 1 assumes another top-level node, such as an XML declaration, comes before the
            ' envelope. InnerText joins all text beneath that node, and the result must be exactly
            ' the ServicesList XML.
            xmlNode = xmlDoc.ChildNodes(1)
            xmlRslt = xmlNode.InnerText

            ' Deserialization throws if the text's root is not ServicesList. The outer Catch turns
            ' that into a single Travel with Error set.
            Dim reader2 As XmlSerializer = New XmlSerializer(GetType(ServicesList))
            Dim theServicesList As ServicesList
            Using file = New StringReader(xmlRslt)
                theServicesList = CType(reader2.Deserialize(file), ServicesList)
            End Using

            ' A list with no Service entries falls through to the Error scan below.
            If theServicesList.Service.Count > 0 Then
                For i = 0 To theServicesList.Service.Count - 1
                    Dim theTravel As Travel
                    theTravel = New Travel

                    ' Fields are copied one to one. TypeE, DisDes, RidingPlace and GetoffPlace
                    ' have no Service counterpart, so they stay at their defaults here.
                    theTravel.CoToken = theServicesList.Service(i).token
                    theTravel.LineCoCode = theServicesList.Service(i).coGroup
                    theTravel.LineCoName = theServicesList.Service(i).coName
                    theTravel.MoveCode = theServicesList.Service(i).Service_No
                    theTravel.OriginCode = theServicesList.Service(i).srcCityId
                    theTravel.OriginName = theServicesList.Service(i).srcCityName
                    theTravel.DestinCode = theServicesList.Service(i).desCityId
                    theTravel.DestinName = theServicesList.Service(i).desCityName
                    theTravel.FinalCode = theServicesList.Service(i).finalDesCityId
                    theTravel.FinalName = theServicesList.Service(i).finalDesCityName
                    theTravel.MoveDate = theServicesList.Service(i).Depart_Date
                    theTravel.MoveTime = theServicesList.Service(i).Depart_Time
                    theTravel.Type = theServicesList.Service(i).Bus_Type
                    theTravel.Capacity = theServicesList.Service(i).cnt
                    theTravel.Price = theServicesList.Service(i).Price
                    ' The discount comes from the two prices: fullPrice 200 and Price 150 give
                    ' DisAmount 50 and DisPer 100 - 75 = 25. The String operands are converted by
                    ' late binding, so non-numeric text throws and fails the whole call.
                    theTravel.DisAmount = theServicesList.Service(i).fullPrice - theServicesList.Service(i).Price
                    theTravel.DisPer = 100 - (theServicesList.Service(i).Price / theServicesList.Service(i).fullPrice * 100)
                    theTravel.Description = theServicesList.Service(i).description

                    ' Same group-code lookup by company name as the other variant, and it needs
                    ' Companies already filled.
                    If theTravel.LineCoCode = "" Then
                        Dim theComp_Index = Companies.ToList.FindIndex(Function(cc) cc.Name = theTravel.LineCoName)
                        If theComp_Index > -1 Then
                            theTravel.LineCoCode = Companies(theComp_Index).GroupID
                        End If
                    End If
                    If theTravel.Capacity = 0 Then
                    Else
                        theTravelList.Add(theTravel)
                    End If

                Next


            Else

                ' Scans the children of the document's first top-level node for an Error element.
                ' If none is found, the event carries an empty array.
                For i = 0 To xmlDoc.ChildNodes(0).ChildNodes.Count - 1
                    If xmlDoc.ChildNodes(0).ChildNodes(i).Name = "Output" Then
                    ElseIf xmlDoc.ChildNodes(0).ChildNodes(i).Name = "Error" Then
                        Dim theTravel As Travel = New Travel
                        theTravel.Error = xmlDoc.ChildNodes(0).ChildNodes(i).InnerText
                        theTravelList.Add(theTravel)
                        Exit For
                    End If
                Next

            End If
            RaiseEvent DataRecieve_Availibility(theTravelList.ToArray)

        Catch ex As Exception

            Dim theTravel As Travel = New Travel
            theTravel.Error = ex.Message

            RaiseEvent DataRecieve_Availibility({theTravel})
        End Try
    End Sub
    ''' <summary>
    ''' Fetches the seat map for one trip, fills Capacity, Floor, Col, Row, Space and Seats on the
    ''' same Travel, and raises DataRecieve_Fare. Seats arrive as comma-separated entries of
    ''' position/seat number/status. Each non-zero seat is placed on a grid computed from its
    ''' position, Col and Space.
    ''' </summary>
    Public Shared Sub GetFare(_Travel As Travel)
        Thread.Sleep(_Delay)
        ' Cleared up front so a stale message from an earlier step does not reach the handler.
        _Travel.Error = ""


        Try

            Dim xmlDoc As New Xml.XmlDocument
            Dim theSvc As New Valnelor.PscoPortTypeClient
            Dim Sndreq = New Valnelor.seatReqRequest(theApiUserName, theApiPass, theCcyCode, _Travel.MoveCode, _Travel.CoToken)
            Dim rslt = New Valnelor.seatReqResponse
            Try
                rslt = theSvc.seatReq(Sndreq)
            Catch ex As Exception
                Throw New Exception("خطای اتصال اینترنت") 'Request Timeout Exception
            End Try
            xmlDoc.LoadXml("<root>" + rslt.output + "</root>")
            If xmlDoc.ChildNodes(0).ChildNodes.Count = 1 Then
                xmlDoc.LoadXml(rslt.output)
                ' Children are processed in document order, and seat coordinates use the Col and
                ' Space values read so far. The reply must therefore list Col and Space before
                ' Seats.
                For j = 0 To xmlDoc.ChildNodes(0).ChildNodes.Count - 1
                    If xmlDoc.ChildNodes(0).ChildNodes(j).Name = "Capacity" Then
                        _Travel.Capacity = xmlDoc.ChildNodes(0).ChildNodes(j).InnerText
                    ElseIf xmlDoc.ChildNodes(0).ChildNodes(j).Name = "Floor" Then
                        _Travel.Floor = xmlDoc.ChildNodes(0).ChildNodes(j).InnerText
                    ElseIf xmlDoc.ChildNodes(0).ChildNodes(j).Name = "Col" Then
                        _Travel.Col = xmlDoc.ChildNodes(0).ChildNodes(j).InnerText
                    ElseIf xmlDoc.ChildNodes(0).ChildNodes(j).Name = "Row" Then
                        _Travel.Row = xmlDoc.ChildNodes(0).ChildNodes(j).InnerText
                    ElseIf xmlDoc.ChildNodes(0).ChildNodes(j).Name = "Space" Then
                        _Travel.Space = xmlDoc.ChildNodes(0).ChildNodes(j).InnerText
                    Else
                        If xmlDoc.ChildNodes(0).ChildNodes(j).Name = "Seats" Then
                            Dim theSeats As New List(Of Seat)
                            Dim TempSeatNo() As String
                            Dim SeatNo As String
                            ' Each entry splits on "/" into position, seat number and status. For
                            ' example, "7/12/2" is position 7, seat 12, sold with gender Male.
                            TempSeatNo = xmlDoc.ChildNodes(0).ChildNodes(j).InnerText.Split(",")
                            SeatNo = String.Join(vbNewLine, TempSeatNo)
                            For i = 0 To TempSeatNo.Length - 1
                                Dim theSeat As New Seat
                                theSeat.SeatNo = TempSeatNo(i).Split("/")(1)
                                ' Seat number 0 marks a position that is not a seat, and it is
                                ' skipped.
                                If theSeat.SeatNo = 0 Then
                                Else
                                    ' A status above 0 means sold: 2 sets Male, 1 sets Female, and
                                    ' other positive codes leave Gender at its default. Status 0
                                    ' leaves Status at its default.
                                    If TempSeatNo(i).Split("/")(2) > 0 Then
                                        theSeat.Status = SeatStatus.Sold
                                        If TempSeatNo(i).Split("/")(2) = 2 Then
                                            theSeat.Gender = Gender.Male
                                        ElseIf TempSeatNo(i).Split("/")(2) = 1 Then
                                            theSeat.Gender = Gender.Female
                                        End If
                                    End If
                                    ' cntr is the zero-based column of the position within its
                                    ' row. Columns after the first Space columns shift one step
                                    ' further, which leaves a gap. With Col 4 and Space 2,
                                    ' positions 5, 6, 7 and 8 get X 5, 4, 2 and 1 and Y 1, so X 3
                                    ' stays empty.
                                    Dim cntr As Integer = (TempSeatNo(i).Split("/")(0) - 1) Mod _Travel.Col
                                    If cntr > _Travel.Space - 1 Then
                                        theSeat.X = _Travel.Col + 1 - (cntr + 1)

                                    Else
                                        theSeat.X = _Travel.Col + 1 - cntr
                                    End If
                                    theSeat.Y = (TempSeatNo(i).Split("/")(0) - 1) \ _Travel.Col
                                    theSeats.Add(theSeat)
                                End If
                            Next
                            ' A map with no numbered seats ends the loop and sets Error, instead
                            ' of assigning an empty Seats array.
                            If theSeats.Count = 0 Then
                                _Travel.Error = "خطا در دریافت نقشه صندلی! (عدم شماره گذاری)"
                                Exit For
                            Else
                                _Travel.Seats = theSeats.ToArray
                            End If
                        End If
                    End If
                Next
            Else
                For i = 0 To xmlDoc.ChildNodes(0).ChildNodes.Count - 1
                    If xmlDoc.ChildNodes(0).ChildNodes(i).Name = "Output" Then
                    ElseIf xmlDoc.ChildNodes(0).ChildNodes(i).Name = "Error" Then
                        _Travel.Error = xmlDoc.ChildNodes(0).ChildNodes(i).InnerText
                        Exit For
                    End If
                Next
            End If
            RaiseEvent DataRecieve_Fare(_Travel)
        Catch ex As Exception
            _Travel.Error = ex.Message
            RaiseEvent DataRecieve_Fare(_Travel)
        End Try

    End Sub
    ''' <summary>
    ''' Reserves the selected seats for the trip. It copies VerifyID, SaleNo, TPrice, date, time and
    ''' city codes from the reply onto the Travel, then raises Reserved. SaleVerify later sends this
    ''' VerifyID, so the reservation must succeed before Buy. The raw reply is appended to
    ''' Logs\Refresh.txt before parsing.
    ''' </summary>
    Public Shared Sub Reserve(_Travel As Travel)
        Thread.Sleep(_Delay)
        Dim seats As String = ""
        ' Starts at 2 and ends as the gender code of the last seat that had one. This single value
        ' is sent alongside the per-seat codes.
        Dim theGender As String = 2
        ' Builds seat-gender pairs joined by commas: seat 12 (male) and seat 13 (female) give
        ' "12-2,13-1". A seat with neither gender gets no code, as in "12-". SelectedSeats must be
        ' set before the call, because this loop runs outside the Try and its exceptions reach the
        ' caller instead of Reserved.
        For i = 1 To _Travel.SelectedSeats.Length
            If i > 1 Then
                seats = seats & ","
            End If
            seats = seats & _Travel.SelectedSeats(i - 1).SeatNo & "-"

            If _Travel.SelectedSeats(i - 1).Gender = Gender.Male Then
                seats = seats & 2
                theGender = 2
            ElseIf _Travel.SelectedSeats(i - 1).Gender = Gender.Female Then
                seats = seats & 1
                theGender = 1
            End If
        Next
        _Travel.Error = ""

        Try
            Dim xmlDoc As New Xml.XmlDocument
            Dim theSvc As New Valnelor.PscoPortTypeClient
            ' The two arguments after the gender are fixed at 1 and 0.
            Dim Sndreq = New Valnelor.seatReserveRequest(theApiUserName, theApiPass, theCcyCode, _Travel.MoveCode, _Travel.CoToken, seats, _Travel.Mobile, _Travel.FullName, theGender, 1, 0)
            Dim rslt = New Valnelor.seatReserveResponse
            Try
                rslt = theSvc.seatReserve(Sndreq)
            Catch ex As Exception
                Throw New Exception("خطای اتصال اینترنت") 'Request Timeout Exception
            End Try

            ' Logging is best-effort: any file error is ignored and parsing continues. The Logs
            ' folder must already exist, because FileStream creates the file but not the
            ' directory.
            Try
                Dim writer As FileStream
                Dim writer2 As StreamWriter
                If Not System.IO.File.Exists(AppDomain.CurrentDomain.BaseDirectory + "\Logs\Refresh.txt") Then
                    writer = New FileStream(AppDomain.CurrentDomain.BaseDirectory + "\Logs\Refresh.txt", FileMode.Create)
                    writer2 = New StreamWriter(writer)
                Else
                    writer = New FileStream(AppDomain.CurrentDomain.BaseDirectory + "\Logs\Refresh.txt", FileMode.Append)
                    writer2 = New StreamWriter(writer)
                End If

                ' The prefix lets readers of the shared log tell which operation wrote each line.
                writer2.WriteLine("Seat Reserve:" + rslt.output) ' write a line of text
                writer2.Flush()
                writer2.Close()
                writer.Close()
            Catch ex As Exception

            End Try
            xmlDoc.LoadXml("<root>" + rslt.output + "</root>")
            If xmlDoc.ChildNodes(0).ChildNodes.Count = 1 Then
                xmlDoc.LoadXml(rslt.output)
                Dim classicTickets As String = ""
                ' Recognised names are copied onto the Travel. The reply's date, time and city
                ' codes replace the values chosen at search time.
                For j = 0 To xmlDoc.ChildNodes(0).ChildNodes.Count - 1
                    If xmlDoc.ChildNodes(0).ChildNodes(j).Name = "VerifyID" Then
                        _Travel.VerifyID = xmlDoc.ChildNodes(0).ChildNodes(j).InnerText
                    ElseIf xmlDoc.ChildNodes(0).ChildNodes(j).Name = "SaleNo" Then
                        _Travel.SaleNo = xmlDoc.ChildNodes(0).ChildNodes(j).InnerText
                    ElseIf xmlDoc.ChildNodes(0).ChildNodes(j).Name = "TPrice" Then
                        _Travel.TPrice = xmlDoc.ChildNodes(0).ChildNodes(j).InnerText
                    ElseIf xmlDoc.ChildNodes(0).ChildNodes(j).Name = "srcMoveDate" Then
                        _Travel.MoveDate = xmlDoc.ChildNodes(0).ChildNodes(j).InnerText
                    ElseIf xmlDoc.ChildNodes(0).ChildNodes(j).Name = "srcMoveTime" Then
                        _Travel.MoveTime = xmlDoc.ChildNodes(0).ChildNodes(j).InnerText
                    ElseIf xmlDoc.ChildNodes(0).ChildNodes(j).Name = "srcCityId" Then
                        _Travel.OriginCode = xmlDoc.ChildNodes(0).ChildNodes(j).InnerText
                    ElseIf xmlDoc.ChildNodes(0).ChildNodes(j).Name = "desCityId" Then
                        _Travel.DestinCode = xmlDoc.ChildNodes(0).ChildNodes(j).InnerText
                    End If
                Next
            Else
                For i = 0 To xmlDoc.ChildNodes(0).ChildNodes.Count - 1
                    If xmlDoc.ChildNodes(0).ChildNodes(i).Name = "Output" Then
                    ElseIf xmlDoc.ChildNodes(0).ChildNodes(i).Name = "Error" Then
                        ' Service errors get a fixed prefix and a line break. The caller still
                        ' receives Reserved, with Error set.
                        _Travel.Error = "خطا در انجام عملیات (خطای سرویس)" & vbCrLf & xmlDoc.ChildNodes(0).ChildNodes(i).InnerText
                        Exit For
                    End If
                Next
            End If
            RaiseEvent Reserved(_Travel)
        Catch ex As Exception
            _Travel.Error = "خطا در انجام عملیات (خطای سرویس)" & vbCrLf & ex.Message
            RaiseEvent Reserved(_Travel)
        End Try
    End Sub

    ''' <summary>
    ''' Runs SaleVerify synchronously, waits the delay, then raises Bought with the result. The
    ''' outcome is in the returned Travel's PNR, TicketNo and Error.
    ''' </summary>
    Public Shared Sub Buy(_Travel As Travel)
        Dim theTravel = SaleVerify(_Travel)

        Thread.Sleep(_Delay)
        RaiseEvent Bought(theTravel)
    End Sub

    ''' <summary>
    ''' Confirms a reserved sale using VerifyID plus the payment's RRN and TerminalID, and stores
    ''' the returned VerifyID as PNR along with TicketNo. The returned date, time, price, cities,
    ''' seat count and seats are compared with the local Travel; differences are only logged, never
    ''' reported as errors. If no PNR came back, the request is sent once more. The outcome and raw
    ''' reply are then appended to Logs\Refresh.txt and the same Travel is returned.
    ''' </summary>
    Public Shared Function SaleVerify(_Travel As Travel) As Travel
        ' Counts finished attempts across the GoTo jump. It is declared above the label so the
        ' jump does not reset it.
        Dim passCount As Integer = 0
ReVerify:
        Thread.Sleep(_Delay)
        ' Cleared on each attempt, so an error from the first attempt disappears if the second one
        ' succeeds.
        _Travel.Error = ""
        ' Reset on each attempt, so only the last attempt's differences are logged.
        Dim IsDataChanged As String = ""
        Dim xmlDoc As New Xml.XmlDocument
        Dim theSvc As New Valnelor.PscoPortTypeClient
        Dim rslt = New Valnelor.saleVerifyResponse
        Dim Sndreq As Valnelor.saleVerifyRequest
        Try
            ' PaymentData must be set. If it is missing, the code throws inside the Try and the
            ' failure is reported as Error with no retry.
            Sndreq = New Valnelor.saleVerifyRequest(theApiUserName, theApiPass, theCcyCode, _Travel.VerifyID, _Travel.PaymentData.RRN, _Travel.PaymentData.TerminalID)
            Try
                rslt = theSvc.saleVerify(Sndreq)
            Catch ex As Exception
                Throw New Exception("خطای اتصال اینترنت") 'Request Timeout Exception
            End Try

            xmlDoc.LoadXml("<root>" + rslt.output + "</root>")
            If xmlDoc.ChildNodes(0).ChildNodes.Count = 1 Then
                xmlDoc.LoadXml(rslt.output)
                xmlDoc.LoadXml(rslt.output)
                For j = 0 To xmlDoc.ChildNodes(0).ChildNodes.Count - 1
                    If xmlDoc.ChildNodes(0).ChildNodes(j).Name = "VerifyID" Then
                        ' The reply's VerifyID becomes PNR, which the retry test below checks.
                        _Travel.PNR = xmlDoc.ChildNodes(0).ChildNodes(j).InnerText
                    ElseIf xmlDoc.ChildNodes(0).ChildNodes(j).Name = "TicketNo" Then
                        ' This TicketNo is the value that ApplyTicketPrint and GetTicketInfo later
                        ' send.
                        _Travel.TicketNo = xmlDoc.ChildNodes(0).ChildNodes(j).InnerText

                    ElseIf xmlDoc.ChildNodes(0).ChildNodes(j).Name = "srcMoveDate" Then
                        ' Each difference is appended as Label:serverValue, a tab, then
                        ' localValue, with no separator between entries.
                        If xmlDoc.ChildNodes(0).ChildNodes(j).InnerText <> _Travel.MoveDate Then
                            IsDataChanged = IsDataChanged & "MoveDate:" & xmlDoc.ChildNodes(0).ChildNodes(j).InnerText & _delim & _Travel.MoveDate
                        End If
                    ElseIf xmlDoc.ChildNodes(0).ChildNodes(j).Name = "srcMoveTime" Then
                        If xmlDoc.ChildNodes(0).ChildNodes(j).InnerText <> _Travel.MoveTime Then
                            IsDataChanged = IsDataChanged & "MoveTime:" & xmlDoc.ChildNodes(0).ChildNodes(j).InnerText & _delim & _Travel.MoveTime
                        End If
                    ElseIf xmlDoc.ChildNodes(0).ChildNodes(j).Name = "TPrice" Then
                        If xmlDoc.ChildNodes(0).ChildNodes(j).InnerText <> _Travel.Price Then
                            IsDataChanged = IsDataChanged & "Price:" & xmlDoc.ChildNodes(0).ChildNodes(j).InnerText & _delim & _Travel.Price
                        End If
                    ElseIf xmlDoc.ChildNodes(0).ChildNodes(j).Name = "srcCityId" Then
                        ' Origin is compared only when OriginCode is set. The other fields are
                        ' compared even when the local value is empty.
                        If _Travel.OriginCode IsNot Nothing AndAlso xmlDoc.ChildNodes(0).ChildNodes(j).InnerText <> _Travel.OriginCode Then
                            IsDataChanged = IsDataChanged & "Origin:" & xmlDoc.ChildNodes(0).ChildNodes(j).InnerText & _delim & _Travel.OriginCode
                        End If
                    ElseIf xmlDoc.ChildNodes(0).ChildNodes(j).Name = "desCityId" Then
                        If xmlDoc.ChildNodes(0).ChildNodes(j).InnerText <> _Travel.DestinCode Then
                            IsDataChanged = IsDataChanged & "Destin:" & xmlDoc.ChildNodes(0).ChildNodes(j).InnerText & _delim & _Travel.DestinCode
                        End If
                    ElseIf xmlDoc.ChildNodes(0).ChildNodes(j).Name = "SeatCount" Then
                        If xmlDoc.ChildNodes(0).ChildNodes(j).InnerText <> _Travel.Count Then
                            IsDataChanged = IsDataChanged & "Count:" & xmlDoc.ChildNodes(0).ChildNodes(j).InnerText & _delim & _Travel.Count
                        End If
                    ElseIf xmlDoc.ChildNodes(0).ChildNodes(j).Name = "Seats" Then
                        Dim theStr As String = ""
                        ' Local seat numbers are joined by commas without gender, e.g. "12,13",
                        ' and compared as exact text, so the order and spacing must match the
                        ' reply.
                        For k = 1 To _Travel.SelectedSeats.Length
                            If k > 1 Then
                                theStr = theStr & ","
                            End If
                            theStr = theStr & _Travel.SelectedSeats(k - 1).SeatNo
                        Next
                        If xmlDoc.ChildNodes(0).ChildNodes(j).InnerText <> theStr Then
                            IsDataChanged = IsDataChanged & "Seats:" & xmlDoc.ChildNodes(0).ChildNodes(j).InnerText & _delim & theStr
                        End If
                    End If
                Next
                ' OrderChanel becomes Kiosk only when the reply had a single top-level element.
                _Travel.OrderChanel = OrderChanel.Kiosk
            Else
                For i = 0 To xmlDoc.ChildNodes(0).ChildNodes.Count - 1
                    If xmlDoc.ChildNodes(0).ChildNodes(i).Name = "Output" Then
                    ElseIf xmlDoc.ChildNodes(0).ChildNodes(i).Name = "Error" Then
                        _Travel.Error = "خطا در انجام عملیات (خطای سرویس)" & xmlDoc.ChildNodes(0).ChildNodes(i).InnerText
                        Exit For
                    End If
                Next
            End If
            ' At most two attempts: passCount is 1 after the first, which allows one jump back,
            ' and 2 after the second, which stops. VB treats Nothing as equal to an empty string,
            ' so an unset PNR also retries, as does an error reply that has no PNR.
            passCount += 1
            If _Travel.PNR = "" AndAlso passCount < 2 Then
                GoTo ReVerify
            End If
        Catch ex As Exception
            ' An exception ends the attempts at once: the GoTo is skipped, Error is set, and the
            ' log below still runs.
            _Travel.Error = "خطا در انجام عملیات (خطای سرویس)" & vbCrLf & ex.Message
        End Try
        Try
            Dim writer As FileStream
            Dim writer2 As StreamWriter
            If Not System.IO.File.Exists(AppDomain.CurrentDomain.BaseDirectory + "\Logs\Refresh.txt") Then
                writer = New FileStream(AppDomain.CurrentDomain.BaseDirectory + "\Logs\Refresh.txt", FileMode.Create)
                writer2 = New StreamWriter(writer)
            Else
                writer = New FileStream(AppDomain.CurrentDomain.BaseDirectory + "\Logs\Refresh.txt", FileMode.Append)
                writer2 = New StreamWriter(writer)
            End If

            ' Writes one line with any error, any changes and the payment RRN, then the raw reply.
            ' A failure while writing is ignored.
            writer2.WriteLine("SaleVerify:" + If(_Travel.Error <> "", " Error:" + _Travel.Error, "") + If(IsDataChanged <> "", " Changes: " + IsDataChanged, "") + " VerifyID:" + _Travel.PaymentData.RRN + vbCrLf + rslt.output) ' write a line of text
            writer2.Flush()
            writer2.Close()
            writer.Close()
        Catch ex As Exception
        End Try

        Return _Travel
    End Function
    ''' <summary>
    ''' Loads an SMS reservation, keyed by ReserveNo, into the Travel: company, date, time, seat
    ''' count, total price, destination, passenger, type, gender and seat numbers. The raw reply is
    ''' logged first. A per-seat Price is derived from the total, and SMSTicketDataRecieve is always
    ''' raised, with Error set on failure. SaleSMSReserve depends on the SelectedSeats filled here.
    ''' </summary>
    Public Shared Sub GetSMSReserveInfo(_Travel As Travel)
        Thread.Sleep(_Delay)
        _Travel.Error = ""

        Try
            Dim xmlDoc As New Xml.XmlDocument
            Dim theSvc As New Valnelor.PscoPortTypeClient
            Dim rslt = New Valnelor.getSMSReserveInfoResponse
            Dim Sndreq = New Valnelor.getSMSReserveInfoRequest(theApiUserName, theApiPass, theCcyCode, _Travel.ReserveNo)
            Try
                rslt = theSvc.getSMSReserveInfo(Sndreq)
            Catch ex As Exception
                Throw New Exception("خطای اتصال اینترنت") 'Request Timeout Exception
            End Try

            Try
                Dim writer As FileStream
                Dim writer2 As StreamWriter
                If Not System.IO.File.Exists(AppDomain.CurrentDomain.BaseDirectory + "\Logs\Refresh.txt") Then
                    writer = New FileStream(AppDomain.CurrentDomain.BaseDirectory + "\Logs\Refresh.txt", FileMode.Create)
                    writer2 = New StreamWriter(writer)
                Else
                    writer = New FileStream(AppDomain.CurrentDomain.BaseDirectory + "\Logs\Refresh.txt", FileMode.Append)
                    writer2 = New StreamWriter(writer)
                End If

                writer2.WriteLine("BestSMS_Response: " + rslt.output) ' write a line of text
                writer2.Flush()
                writer2.Close()
                writer.Close()
            Catch ex As Exception
            End Try

            xmlDoc.LoadXml("<root>" + rslt.output + "</root>")
            If xmlDoc.ChildNodes(0).ChildNodes.Count = 1 Then
                xmlDoc.LoadXml(rslt.output)
                For j = 0 To xmlDoc.ChildNodes(0).ChildNodes.Count - 1
                    If xmlDoc.ChildNodes(0).ChildNodes(j).Name = "token" Then
                        _Travel.CoToken = xmlDoc.ChildNodes(0).ChildNodes(j).InnerText
                    ElseIf xmlDoc.ChildNodes(0).ChildNodes(j).Name = "ReserveID" Then
                        _Travel.PathID = xmlDoc.ChildNodes(0).ChildNodes(j).InnerText
                    ElseIf xmlDoc.ChildNodes(0).ChildNodes(j).Name = "coName" Then
                        _Travel.LineCoName = xmlDoc.ChildNodes(0).ChildNodes(j).InnerText
                    ElseIf xmlDoc.ChildNodes(0).ChildNodes(j).Name = "srcMoveDate" Then
                        _Travel.MoveDate = xmlDoc.ChildNodes(0).ChildNodes(j).InnerText
                    ElseIf xmlDoc.ChildNodes(0).ChildNodes(j).Name = "srcMoveTime" Then
                        _Travel.MoveTime = xmlDoc.ChildNodes(0).ChildNodes(j).InnerText
                    ElseIf xmlDoc.ChildNodes(0).ChildNodes(j).Name = "SeatCount" Then
                        _Travel.Count = xmlDoc.ChildNodes(0).ChildNodes(j).InnerText
                    ElseIf xmlDoc.ChildNodes(0).ChildNodes(j).Name = "TPrice" Then
                        _Travel.TPrice = xmlDoc.ChildNodes(0).ChildNodes(j).InnerText
                    ElseIf xmlDoc.ChildNodes(0).ChildNodes(j).Name = "desCityName" Then
                        _Travel.DestinName = xmlDoc.ChildNodes(0).ChildNodes(j).InnerText
                    ElseIf xmlDoc.ChildNodes(0).ChildNodes(j).Name = "desCityId" Then
                        _Travel.DestinCode = xmlDoc.ChildNodes(0).ChildNodes(j).InnerText
                    ElseIf xmlDoc.ChildNodes(0).ChildNodes(j).Name = "FullName" Then
                        _Travel.FullName = xmlDoc.ChildNodes(0).ChildNodes(j).InnerText
                    ElseIf xmlDoc.ChildNodes(0).ChildNodes(j).Name = "Type" Then
                        _Travel.Type = xmlDoc.ChildNodes(0).ChildNodes(j).InnerText
                    ElseIf xmlDoc.ChildNodes(0).ChildNodes(j).Name = "Gender" Then
                        ' Gender text "2" means Male; any other value, including "1", is stored as
                        ' Female. Non-numeric text fails the conversion in this comparison and
                        ' ends in the Catch.
                        _Travel.Gender = If(xmlDoc.ChildNodes(0).ChildNodes(j).InnerText = 2, Gender.Male, Gender.Female)
                    ElseIf xmlDoc.ChildNodes(0).ChildNodes(j).Name = "BanNo" Then
                        ' BanNo lists seat numbers separated by hyphens, and spaces are removed
                        ' first, so "12 - 13" gives seats 12 and 13. Only SeatNo is set on each
                        ' Seat.
                        Dim theSeats() = xmlDoc.ChildNodes(0).ChildNodes(j).InnerText.Replace(" ", "").Split("-")
                        Dim theSelectedSeats = New List(Of Seat)
                        For I = 0 To theSeats.Length - 1
                            Dim theSelectedSeat = New Seat
                            theSelectedSeat.SeatNo = theSeats(I)
                            theSelectedSeats.Add(theSelectedSeat)
                        Next
                        _Travel.SelectedSeats = theSelectedSeats.ToArray
                    End If
                Next
                If _Travel.SelectedSeats.Length = 0 Then
                    _Travel.Error = "خطا در دریافت اطلاعات!"
                Else
                    ' The per-seat Price is the total divided by the seat count: TPrice 300000
                    ' with two seats gives 150000.
                    _Travel.Price = _Travel.TPrice / _Travel.SelectedSeats.Length
                End If
            Else
                For i = 0 To xmlDoc.ChildNodes(0).ChildNodes.Count - 1
                    If xmlDoc.ChildNodes(0).ChildNodes(i).Name = "Output" Then
                    ElseIf xmlDoc.ChildNodes(0).ChildNodes(i).Name = "Error" Then
                        _Travel.Error = "خطا در انجام عملیات" & vbCrLf & xmlDoc.ChildNodes(0).ChildNodes(i).InnerText
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
            _Travel.Error = "خطا در انجام عملیات" & vbCrLf & ex.Message
        End Try
        RaiseEvent SMSTicketDataRecieve(_Travel)
    End Sub
    ''' <summary>
    ''' Completes the sale of an SMS reservation identified by ReserveNo. It stores the returned
    ''' VerifyID and a per-seat Price, sets the order channel to SMS, and raises SMSTicketReserved.
    ''' The price step divides by the SelectedSeats count, so GetSMSReserveInfo should run on this
    ''' Travel first. If a TPrice element arrives while SelectedSeats is unset, the Length access
    ''' throws and Error is set.
    ''' </summary>
    Public Shared Sub SaleSMSReserve(_Travel As Travel)
        Thread.Sleep(_Delay)
        _Travel.Error = ""
        Try
            Dim xmlDoc As New Xml.XmlDocument
            Dim theSvc As New Valnelor.PscoPortTypeClient
            Dim rslt = New Valnelor.saleSMSReserveResponse
            Dim Sndreq = New Valnelor.saleSMSReserveRequest(theApiUserName, theApiPass, theCcyCode, _Travel.ReserveNo)
            Try
                rslt = theSvc.saleSMSReserve(Sndreq)
            Catch ex As Exception
                Throw New Exception("خطای اتصال اینترنت") 'Request Timeout Exception
            End Try

            Try
                Dim writer As FileStream
                Dim writer2 As StreamWriter
                If Not System.IO.File.Exists(AppDomain.CurrentDomain.BaseDirectory + "\Logs\Refresh.txt") Then
                    writer = New FileStream(AppDomain.CurrentDomain.BaseDirectory + "\Logs\Refresh.txt", FileMode.Create)
                    writer2 = New StreamWriter(writer)
                Else
                    writer = New FileStream(AppDomain.CurrentDomain.BaseDirectory + "\Logs\Refresh.txt", FileMode.Append)
                    writer2 = New StreamWriter(writer)
                End If

                writer2.WriteLine("BestSMSSale_Response: " + rslt.output) ' write a line of text
                writer2.Flush()
                writer2.Close()
                writer.Close()
            Catch ex As Exception
            End Try

            xmlDoc.LoadXml("<root>" + rslt.output + "</root>")
            If xmlDoc.ChildNodes(0).ChildNodes.Count = 1 Then
                xmlDoc.LoadXml(rslt.output)
                For j = 0 To xmlDoc.ChildNodes(0).ChildNodes.Count - 1
                    If xmlDoc.ChildNodes(0).ChildNodes(j).Name = "VerifyID" Then
                        _Travel.VerifyID = xmlDoc.ChildNodes(0).ChildNodes(j).InnerText
                    ElseIf xmlDoc.ChildNodes(0).ChildNodes(j).Name = "TPrice" Then
                        ' TPrice in the reply is a total, so dividing by the seat count gives the
                        ' per-seat price: 300000 over 2 seats is 150000.
                        _Travel.Price = xmlDoc.ChildNodes(0).ChildNodes(j).InnerText / _Travel.SelectedSeats.Length
                    End If
                Next
                ' The channel is set only when the reply has a single top-level element.
                _Travel.OrderChanel = OrderChanel.SMS
            Else
                For i = 0 To xmlDoc.ChildNodes(0).ChildNodes.Count - 1
                    If xmlDoc.ChildNodes(0).ChildNodes(i).Name = "Output" Then
                    ElseIf xmlDoc.ChildNodes(0).ChildNodes(i).Name = "Error" Then
                        _Travel.Error = "خطا در انجام عملیات (خطای تاییدیه)" & vbCrLf & xmlDoc.ChildNodes(0).ChildNodes(i).InnerText
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
            _Travel.Error = "خطا در انجام عملیات (خطای تاییداشتراکی)" & vbCrLf & ex.Message
        End Try
        RaiseEvent SMSTicketReserved(_Travel)
    End Sub
    ''' <summary>
    ''' Looks up an issued ticket by TicketNo, Mobile and CoToken and fills in trip, passenger and
    ''' seat data. Empty values for time, seat count, total and seats are skipped, so earlier values
    ''' survive. It then calls ApplyTicketPrint for the print counter, derives a per-seat Price,
    ''' checks the counter against thePackage.PrintNo, and raises TicketPrintDataRecieve.
    ''' </summary>
    Public Shared Sub GetTicketInfo(_Travel As Travel)
        Thread.Sleep(_Delay)
        _Travel.Error = ""

        Try
            Dim xmlDoc As New Xml.XmlDocument
            Dim theSvc As New Valnelor.PscoPortTypeClient
            Dim rslt = New Valnelor.getTicketInfo2Response
            Dim Sndreq = New Valnelor.getTicketInfo2Request(theApiUserName, theApiPass, theCcyCode, _Travel.TicketNo, _Travel.Mobile, _Travel.CoToken)
            Try
                rslt = theSvc.getTicketInfo2(Sndreq)
            Catch ex As Exception
                Throw New Exception("خطای اتصال اینترنت") 'Request Timeout Exception
            End Try

            Try
                Dim writer As FileStream
                Dim writer2 As StreamWriter
                If Not System.IO.File.Exists(AppDomain.CurrentDomain.BaseDirectory + "\Logs\Refresh.txt") Then
                    writer = New FileStream(AppDomain.CurrentDomain.BaseDirectory + "\Logs\Refresh.txt", FileMode.Create)
                    writer2 = New StreamWriter(writer)
                Else
                    writer = New FileStream(AppDomain.CurrentDomain.BaseDirectory + "\Logs\Refresh.txt", FileMode.Append)
                    writer2 = New StreamWriter(writer)
                End If

                writer2.WriteLine("BestPrint_Response: " + rslt.output) ' write a line of text
                writer2.Flush()
                writer2.Close()
                writer.Close()
            Catch ex As Exception
            End Try

            xmlDoc.LoadXml("<root>" + rslt.output + "</root>")
            If xmlDoc.ChildNodes(0).ChildNodes.Count = 1 Then
                xmlDoc.LoadXml(rslt.output)
                For j = 0 To xmlDoc.ChildNodes(0).ChildNodes.Count - 1
                    If xmlDoc.ChildNodes(0).ChildNodes(j).Name = "token" Then
                        _Travel.CoToken = xmlDoc.ChildNodes(0).ChildNodes(j).InnerText
                    ElseIf xmlDoc.ChildNodes(0).ChildNodes(j).Name = "ReserveID" Then
                        _Travel.PathID = xmlDoc.ChildNodes(0).ChildNodes(j).InnerText
                    ElseIf xmlDoc.ChildNodes(0).ChildNodes(j).Name = "coName" Then
                        _Travel.LineCoName = xmlDoc.ChildNodes(0).ChildNodes(j).InnerText
                    ElseIf xmlDoc.ChildNodes(0).ChildNodes(j).Name = "srcMoveDate" Then
                        _Travel.MoveDate = xmlDoc.ChildNodes(0).ChildNodes(j).InnerText
                    ElseIf xmlDoc.ChildNodes(0).ChildNodes(j).Name = "srcMoveTime" Then
                        ' An empty value leaves the existing field in place. The same rule applies
                        ' to SeatCount, TPrice and BanNo below.
                        If xmlDoc.ChildNodes(0).ChildNodes(j).InnerText <> "" Then
                            _Travel.MoveTime = xmlDoc.ChildNodes(0).ChildNodes(j).InnerText
                        End If
                    ElseIf xmlDoc.ChildNodes(0).ChildNodes(j).Name = "SeatCount" Then
                        If xmlDoc.ChildNodes(0).ChildNodes(j).InnerText <> "" Then
                            _Travel.Count = xmlDoc.ChildNodes(0).ChildNodes(j).InnerText
                        End If
                    ElseIf xmlDoc.ChildNodes(0).ChildNodes(j).Name = "TPrice" Then
                        If xmlDoc.ChildNodes(0).ChildNodes(j).InnerText <> "" Then
                            _Travel.TPrice = xmlDoc.ChildNodes(0).ChildNodes(j).InnerText
                        End If
                    ElseIf xmlDoc.ChildNodes(0).ChildNodes(j).Name = "desCityName" Then
                        _Travel.DestinName = xmlDoc.ChildNodes(0).ChildNodes(j).InnerText
                    ElseIf xmlDoc.ChildNodes(0).ChildNodes(j).Name = "srcCityName" Then
                        _Travel.OriginName = xmlDoc.ChildNodes(0).ChildNodes(j).InnerText
                    ElseIf xmlDoc.ChildNodes(0).ChildNodes(j).Name = "desCityId" Then
                        _Travel.DestinCode = xmlDoc.ChildNodes(0).ChildNodes(j).InnerText
                    ElseIf xmlDoc.ChildNodes(0).ChildNodes(j).Name = "srcCityId" Then
                        _Travel.OriginCode = xmlDoc.ChildNodes(0).ChildNodes(j).InnerText
                    ElseIf xmlDoc.ChildNodes(0).ChildNodes(j).Name = "FullName" Then
                        _Travel.FullName = xmlDoc.ChildNodes(0).ChildNodes(j).InnerText
                    ElseIf xmlDoc.ChildNodes(0).ChildNodes(j).Name = "Type" Then
                        _Travel.Type = xmlDoc.ChildNodes(0).ChildNodes(j).InnerText
                    ElseIf xmlDoc.ChildNodes(0).ChildNodes(j).Name = "Gender" Then
                        _Travel.Gender = If(xmlDoc.ChildNodes(0).ChildNodes(j).InnerText = 2, Gender.Male, Gender.Female)
                    ElseIf xmlDoc.ChildNodes(0).ChildNodes(j).Name = "BanNo" Then
                        If xmlDoc.ChildNodes(0).ChildNodes(j).InnerText <> "" Then
                            ' Seat separators may be hyphens or commas: "12-13,14" gives seats 12,
                            ' 13 and 14.
                            Dim theSeats() = xmlDoc.ChildNodes(0).ChildNodes(j).InnerText.Replace(" ", "").Split("-"c, ","c)
                            Dim theSelectedSeats = New List(Of Seat)
                            For I = 0 To theSeats.Length - 1
                                Dim theSelectedSeat = New Seat
                                theSelectedSeat.SeatNo = theSeats(I)
                                theSelectedSeats.Add(theSelectedSeat)
                            Next
                            _Travel.SelectedSeats = theSelectedSeats.ToArray
                        End If
                    ElseIf xmlDoc.ChildNodes(0).ChildNodes(j).Name = "MoveNo" Then
                        _Travel.MoveCode = xmlDoc.ChildNodes(0).ChildNodes(j).InnerText
                    ElseIf xmlDoc.ChildNodes(0).ChildNodes(j).Name = "TicketNo" Then
                        ' An empty TicketNo sets Error, but parsing continues and the per-seat
                        ' Price step below is skipped.
                        If xmlDoc.ChildNodes(0).ChildNodes(j).InnerText = "" Then
                            _Travel.Error = "روش فروش غیر مجاز برای این شرکت"
                        Else
                            _Travel.TicketNo = xmlDoc.ChildNodes(0).ChildNodes(j).InnerText
                        End If
                    ElseIf xmlDoc.ChildNodes(0).ChildNodes(j).Name = "IssueDateTime" Then
                        ' The value is split on spaces: the first part becomes IssueDate and the
                        ' second, if present, IssueTime.
                        _Travel.IssueDate = xmlDoc.ChildNodes(0).ChildNodes(j).InnerText.Split(" ")(0)
                        If xmlDoc.ChildNodes(0).ChildNodes(j).InnerText.Split(" ").Length > 1 Then _Travel.IssueTime = xmlDoc.ChildNodes(0).ChildNodes(j).InnerText.Split(" ")(1)

                    ElseIf xmlDoc.ChildNodes(0).ChildNodes(j).Name = "Capacity" Then

                    End If
                Next

                ' ApplyTicketPrint swallows its own failures and returns this same Travel, so
                ' PrintNo may stay at whatever value it held before.
                _Travel = ApplyTicketPrint(_Travel)
                _Travel.OrderChanel = OrderChanel.Internet

                ' The per-seat price is computed only when no error has been set, e.g. TPrice
                ' 300000 with two seats gives 150000. SelectedSeats must be set, from BanNo or
                ' earlier, or the Length access throws into the Catch.
                If _Travel.Error = "" Then
                    _Travel.Price = _Travel.TPrice / _Travel.SelectedSeats.Length
                End If

                ' A limit of 0 turns the check off. With a limit of 3, print number 4 gets the
                ' over-limit Error, while 3 passes. The check runs even when an earlier Error was
                ' set, and replaces that Error.
                If thePackage.PrintNo > 0 AndAlso _Travel.PrintNo > thePackage.PrintNo Then
                    _Travel.Error = "پایان زمان و تعداد چاپ مجاز بلیط!" & vbCrLf & "لطفا جهت چاپ مجدد از منوی الحاقی استفاده نمایید!"
                End If

            Else
                For i = 0 To xmlDoc.ChildNodes(0).ChildNodes.Count - 1
                    If xmlDoc.ChildNodes(0).ChildNodes(i).Name = "Output" Then
                    ElseIf xmlDoc.ChildNodes(0).ChildNodes(i).Name = "Error" Then
                        _Travel.Error = "خطا در انجام عملیات" & vbCrLf & xmlDoc.ChildNodes(0).ChildNodes(i).InnerText
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
            _Travel.Error = "خطا در انجام عملیات" & vbCrLf & ex.Message
        End Try

        RaiseEvent TicketPrintDataRecieve(_Travel)
    End Sub

End Class
End Namespace
