' Wraps a remote travel-booking web service. Each public method joins TravelModule.Server with a
' path read through Settings.Read, sends the stored SessionID in a configured header, reads the
' whole reply, wraps it in configured text and converts it with Json.NET into an XmlDocument. It
' then walks that document by comparing node names with further Settings values. Authentication
' fills SessionID, and GetCities and GetRoutes fill the shared Cities and Lines arrays that
' GetDestinationTerminal joins. GetAvailability and GetFare report only through events, while
' SaleVerify returns the Travel it was given and appends to a log file.
Imports Microsoft.VisualBasic
Imports System.IO
Imports System.ComponentModel
Imports System.Threading
Imports System.Xml.Serialization
Imports System.Data
Imports System.Data.SqlClient
Imports Newtonsoft.Json
Imports System.Net
Imports System.Text
Imports System.Xml
Imports System.Collections.Generic


Namespace Brirezo
''' <summary>
''' Stateless apart from shared fields. Authentication must succeed first, because every later
''' request sends the SessionID it stores; GetDestinationTerminal signs in and reads the cities and
''' routes it needs. Most results reach callers through the shared events; some methods also
''' return them.
''' </summary>
Public Class Brirezo724Module

#Region "Events and Variables"

  ''' <summary>
  ''' All events are Shared, so one handler added anywhere receives the results of every call made
  ''' through this class, from whichever thread made the call.
  ''' </summary>
  Public Shared Event SMSTicketDataRecieve(ByVal _Travel As TravelModule.Travel)
  Public Shared Event SMSTicketReserved(ByVal _Travel As TravelModule.Travel)
  Public Shared Event TicketPrintDataRecieve(ByVal _Travel As TravelModule.Travel)
  ''' <summary>
  ''' Raised by GetCities with the city list and by GetDestinationTerminal with the destination
  ''' list, so a handler gets both kinds of list, and a one-element array carrying Error when a
  ''' request fails.
  ''' </summary>
  Public Shared Event DataRecieve(ByVal _Terminals() As TravelModule.Terminal)
  ''' <summary>
  ''' Raised by GetAvailability, either with one Travel per trip in the reply or with a single
  ''' Travel holding only Error.
  ''' </summary>
  Public Shared Event DataRecieve_Availibility(ByVal _Travels() As TravelModule.Travel)
  ''' <summary>
  ''' Raised by GetFare with the same Travel object the caller passed in, after its Seats or Error
  ''' has been set.
  ''' </summary>
  Public Shared Event DataRecieve_Fare(ByVal _Travel As TravelModule.Travel)
  Public Shared Event Reserved(ByVal _Travel As TravelModule.Travel)
  Public Shared Event Bought(ByVal _Travel As TravelModule.Travel)
  Public Shared Event Canceled(ByVal _Travel As TravelModule.Travel)

  ''' <summary>
  ''' Written only by Authentication. Every later request sends the SessionId setting text followed
  ''' by this value in the configured header; while it is Nothing, only the prefix text goes out.
  ''' </summary>
  Private Shared SessionID As String
  ''' <summary>
  ''' Filled by GetCities and searched by GetDestinationTerminal to turn a destination code into
  ''' names. GetDestinationTerminal reads it without loading it, so GetCities must have succeeded
  ''' before a non-empty origin is asked for, or that call ends in its Catch with Error set.
  ''' </summary>
  Private Shared Cities() As TravelModule.Terminal
  ''' <summary>
  ''' Route pairs from GetRoutes: CityCode holds the origin code and PathID a destination code
  ''' reachable from it. GetDestinationTerminal loads it only while it is Nothing, so after the
  ''' first load it is not fetched again by that method.
  ''' </summary>
  Private Shared Lines() As TravelModule.Terminal
  ''' <summary>
  ''' Milliseconds that each request method (all but Authentication) blocks the calling thread
  ''' before building its request, which spaces out back-to-back calls to the service.
  ''' </summary>
  Private Shared DelayTime As Integer = 100
  Private Shared TabChar As Char = ControlChars.Tab

#End Region

  ''' <summary>
  ''' Posts the credentials and keeps the session id. The reply is searched under the first child of
  ''' the document's root for a node named by the Id setting. Returns True at the first match and
  ''' False if none exists. The request itself is made outside any Try, so a connection or HTTP
  ''' failure here reaches the caller as an exception.
  ''' </summary>
  Public Shared Function Authentication() As Boolean

    Dim _Post As String
    Dim _PostResponse As String
    ' The URL is plain string joining, so Server must end where the configured path begins.
    Dim _Url As String = TravelModule.Server & Settings.Read(TravelModule.SettingIndex.AuthenticateUrl)
    Dim myReq As WebRequest = WebRequest.Create(_Url)
    _PostResponse = String.Empty

    ' Uses the Method setting, as SaleVerify does, because these two send a body; the other
    ' requests use the HTTPMethod setting and send none.
    myReq.Method = Settings.Read(TravelModule.SettingIndex.Method)
    myReq.ContentType = Settings.Read(TravelModule.SettingIndex.HeaderContentType)

    ' The body is built by concatenation: each setting supplies the text that comes before the
    ' value after it, so the settings together decide the body's format.
    _Post = Settings.Read(TravelModule.SettingIndex.Authentication) & TravelModule.UserName & Settings.Read(TravelModule.SettingIndex.Password) & TravelModule.PassWord

    Dim ByteArrayPost As Byte() = System.Text.Encoding.UTF8.GetBytes(_Post)
    ' ContentLength must equal the UTF-8 byte count, not the character count, and must be set
    ' before GetRequestStream is called.
    myReq.ContentLength = ByteArrayPost.Length
    Dim RequestStream As Stream = myReq.GetRequestStream()
    RequestStream.Write(ByteArrayPost, 0, ByteArrayPost.Length)
    RequestStream.Close()
    Dim myrsp As WebResponse = myReq.GetResponse()
    Dim _StreamReader As New StreamReader(myrsp.GetResponseStream())

    Try
      _PostResponse = _StreamReader.ReadToEnd()
    Catch ex As Exception
      ' A read failure shows a message box and leaves _PostResponse empty, so the lookup below
      ' finds no id and the method returns False or throws on the missing nodes.
      MsgBox(Settings.Read(TravelModule.SettingIndex.Authenticateation) & ex.ToString)
    Finally
      If _StreamReader IsNot Nothing Then

        CType(_StreamReader, IDisposable).Dispose()

      End If
    End Try

    ' The reply is placed between configured opening and closing text before conversion, so that
    ' DeserializeXmlNode gets one wrapper around it; ChildNodes(0) in each parser is the element
    ' built from that wrapper.
    Dim xml As String = Settings.Read(TravelModule.SettingIndex.XmlHeader) & _PostResponse & Settings.Read(TravelModule.SettingIndex.CloseXmlHeader)
    Dim _document As XmlDocument = JsonConvert.DeserializeXmlNode(xml)

    ' If the root has no first child this line throws instead of reaching Return False.
    For i As Integer = 0 To _document.ChildNodes(0).ChildNodes(0).ChildNodes.Count - 1

      If _document.ChildNodes(0).ChildNodes(0).ChildNodes(i).Name = Settings.Read(TravelModule.SettingIndex.Id) Then

        SessionID = _document.ChildNodes(0).ChildNodes(0).ChildNodes(i).InnerText

        ' Only the first node with the Id name is used; any later one is ignored.
        Return True
      End If

    Next
    Return False
  End Function

  ''' <summary>
  ''' Reads the city list and builds one Terminal for each child of the root. CityCode, CityName_Fa
  ''' and CityName_En come from child nodes matched by name, unmatched nodes are skipped, and a
  ''' missing node leaves its property unset. On success the list goes to Cities,
  ''' TravelModule.Cities, the DataRecieve event and the return value.
  ''' </summary>
  Public Shared Function GetCities() As TravelModule.Terminal()
    Thread.Sleep(DelayTime)
    Dim _Post As String
    Dim _PostResponse As String
    Dim _Url As String = TravelModule.Server & Settings.Read(TravelModule.SettingIndex.CitiesUrl)
    Dim myReq As WebRequest = WebRequest.Create(_Url)
    _PostResponse = String.Empty
    _Post = ""
    myReq.Method = Settings.Read(TravelModule.SettingIndex.HTTPMethod)
    myReq.ContentType = Settings.Read(TravelModule.SettingIndex.HeaderContentType)

    myReq.Headers(Settings.Read(TravelModule.SettingIndex.Header)) = Settings.Read(TravelModule.SettingIndex.SessionId) & SessionID

    Try
      Dim myrsp As WebResponse

      Try
        ' A failed request is reported twice, through DataRecieve and through the return value, as
        ' one Terminal carrying only Error; Cities keeps its previous contents.
        myrsp = myReq.GetResponse()
      Catch ex As Exception
        Dim _e As New TravelModule.Terminal With {.[Error] = ex.Message}
        RaiseEvent DataRecieve({_e})
        Return {_e}
      End Try

      Dim _StreamReader As New StreamReader(myrsp.GetResponseStream())
      Try
        _PostResponse = _StreamReader.ReadToEnd()
      Finally

        If _StreamReader IsNot Nothing Then

          CType(_StreamReader, IDisposable).Dispose()

        End If
      End Try

      Dim xml As String = Settings.Read(TravelModule.SettingIndex.XmlHeader) & _PostResponse & Settings.Read(TravelModule.SettingIndex.CloseXmlHeader)
      Dim _document As XmlDocument = JsonConvert.DeserializeXmlNode(xml)
      Dim _Cities As New List(Of TravelModule.Terminal)

      ' Each child of the root becomes one Terminal in reply order: a root holding three city
      ' elements gives a three-entry list.
      For i As Integer = 0 To _document.ChildNodes(0).ChildNodes.Count - 1
        Dim _Terminal As New TravelModule.Terminal

        For j As Integer = 0 To _document.ChildNodes(0).ChildNodes(i).ChildNodes.Count - 1

          If _document.ChildNodes(0).ChildNodes(i).ChildNodes(j).Name = Settings.Read(TravelModule.SettingIndex.Code) Then

            _Terminal.CityCode = _document.ChildNodes(0).ChildNodes(i).ChildNodes(j).InnerText

          ElseIf _document.ChildNodes(0).ChildNodes(i).ChildNodes(j).Name = Settings.Read(TravelModule.SettingIndex.NameFa) Then

            _Terminal.CityName_Fa = _document.ChildNodes(0).ChildNodes(i).ChildNodes(j).InnerText

          ElseIf _document.ChildNodes(0).ChildNodes(i).ChildNodes(j).Name = Settings.Read(TravelModule.SettingIndex.CityNameEn) Then
            ' A failure on this one field shows a message box and the loop goes on, so the
            ' Terminal is still added without its English name.
            Try
              _Terminal.CityName_En = _document.ChildNodes(0).ChildNodes(i).ChildNodes(j).InnerText
            Catch ex As Exception
              MsgBox(ex.Message)
            End Try
          End If
        Next
        _Cities.Add(_Terminal)
      Next

      ' Three separate arrays are made from the list, so replacing an element in one array does
      ' not affect the others, but the Terminal objects inside them are the same objects.
      Cities = _Cities.ToArray

      TravelModule.Cities = _Cities.ToArray
      RaiseEvent DataRecieve(_Cities.ToArray)

      Return _Cities.ToArray

    Catch ex As Exception
      ' A conversion or parsing failure returns the error Terminal without raising DataRecieve,
      ' unlike a failed request above, and leaves Cities unchanged.
      Dim _t As New TravelModule.Terminal With {.[Error] = ex.Message}
      Return {_t}
    End Try

  End Function

  ''' <summary>
  ''' Uses the same request pattern as GetCities, but each child of the root becomes a Terminal
  ''' whose CityCode is the origin and PathID the destination. The result is stored in Lines and
  ''' returned, and no event is raised. On failure, a single Terminal carrying Error is returned and
  ''' Lines stays as it was.
  ''' </summary>
  Public Shared Function GetRoutes() As TravelModule.Terminal()
    Thread.Sleep(DelayTime)
    Dim _Post As String
    Dim _PostResponse As String
    Dim _Url As String = TravelModule.Server & Settings.Read(TravelModule.SettingIndex.GetRoutesUrl)
    Dim myReq As WebRequest = WebRequest.Create(_Url)
    _PostResponse = String.Empty
    _Post = ""
    myReq.Method = Settings.Read(TravelModule.SettingIndex.HTTPMethod)
    myReq.ContentType = Settings.Read(TravelModule.SettingIndex.HeaderContentType)

    myReq.Headers(Settings.Read(TravelModule.SettingIndex.Header)) = Settings.Read(TravelModule.SettingIndex.SessionId) & SessionID

    Try
      Dim myrsp As WebResponse

      Try
        myrsp = myReq.GetResponse()
      Catch ex As Exception
        ' Lines stays unchanged here. If it was still Nothing, GetDestinationTerminal's loop then
        ' fails on Lines.Length and its Catch reports the error.
        Dim _e As New TravelModule.Terminal With {.[Error] = ex.Message}
        Return {_e}
      End Try

      Dim _StreamReader As New StreamReader(myrsp.GetResponseStream())
      Try
        _PostResponse = _StreamReader.ReadToEnd()
      Finally

        If _StreamReader IsNot Nothing Then

          CType(_StreamReader, IDisposable).Dispose()

        End If

      End Try

      Dim xml As String = Settings.Read(TravelModule.SettingIndex.XmlHeader) & _PostResponse & Settings.Read(TravelModule.SettingIndex.CloseXmlHeader)
      Dim _document As XmlDocument = JsonConvert.DeserializeXmlNode(xml)
      Dim Terminals As New List(Of TravelModule.Terminal)

      For i As Integer = 0 To _document.ChildNodes(0).ChildNodes.Count - 1
        Dim _Terminal As New TravelModule.Terminal

        For j As Integer = 0 To _document.ChildNodes(0).ChildNodes(i).ChildNodes.Count - 1

          ' The origin code comes from the CityCode setting name, unlike GetCities, which matches
          ' the Code setting for the same property.
          If _document.ChildNodes(0).ChildNodes(i).ChildNodes(j).Name = Settings.Read(TravelModule.SettingIndex.CityCode) Then

            _Terminal.CityCode = _document.ChildNodes(0).ChildNodes(i).ChildNodes(j).InnerText

          ElseIf _document.ChildNodes(0).ChildNodes(i).ChildNodes(j).Name = Settings.Read(TravelModule.SettingIndex.RouteCode) Then

            _Terminal.PathID = _document.ChildNodes(0).ChildNodes(i).ChildNodes(j).InnerText

          End If
        Next
        Terminals.Add(_Terminal)
      Next

      Lines = Terminals.ToArray

      ' Returns the shared array itself, not a copy, so a caller changing its elements changes
      ' what GetDestinationTerminal reads later.
      Return Lines

    Catch ex As Exception
      Dim _t As New TravelModule.Terminal With {.[Error] = ex.Message}
      Return {_t}
    End Try

  End Function

  ''' <summary>
  ''' Raises DataRecieve in every case. Terminals is replaced only when the loop completes. If
  ''' sign-in or a list fails, the exception is caught and reported through td.Error.
  ''' </summary>
  Public Shared Sub GetDestinationTerminal(ByVal _Origin As String)
    Thread.Sleep(DelayTime)
    Dim _Terminals As New List(Of TravelModule.Terminal)
    Dim td As New TravelModule.Terminal
    Try
      ' Signs in first, an empty origin asks for the cities (GetCities raises DataRecieve), and the
      ' routes are read once, before the first destination list.
      If SessionID Is Nothing Then Authentication()
      ' VB string comparison treats Nothing as equal to the empty string, so a Nothing origin also
      ' takes this path. The Return sits inside the Try, so the DataRecieve at the end of this
      ' method is skipped and GetCities' own event is the only one raised.
      If _Origin = "" Then GetCities() : Return
      If Lines Is Nothing Then GetRoutes()
      For i As Integer = 0 To Lines.Length - 1
        ' Codes are compared by exact, case-sensitive string equality, so _Origin must match the
        ' route data exactly.
        If Lines(i).CityCode = _Origin Then

          td.CityCode = Lines(i).PathID

          ' Finds the destination code among the city codes; FindIndex gives -1 when no city has
          ' that code.
          Dim index = Cities.ToList.FindIndex(Function(e) e.CityCode = Lines(i).PathID)

          If index > -1 Then
            td.CityName_Fa = Cities(index).CityName_Fa
            td.CityName_En = Cities(index).CityName_En
            _Terminals.Add(td)
          Else
            ' Without a matching city, the route code itself is used for both names so the entry
            ' still has text to show.
            td.CityName_Fa = Lines(i).PathID
            td.CityName_En = Lines(i).PathID
            _Terminals.Add(td)
          End If


        End If
      Next

      Terminals = _Terminals.ToArray

    Catch ex As Exception
      ' Entries gathered before the failure stay in the list, and the entry carrying the message
      ' is added after them before the event is raised.
      td.Error = ex.Message
      _Terminals.Add(td)
    End Try
    RaiseEvent DataRecieve(_Terminals.ToArray)
  End Sub

  ''' <summary>
  ''' Asks for trips between theTravels.Origin and Destin on one day and parses each child of the
  ''' root into a Travel. The result is raised through DataRecieve_Availibility, and nothing is
  ''' returned. Any request or conversion failure raises the event with a single Travel holding only
  ''' Error.
  ''' </summary>
  Public Shared Sub GetAvailability(ByVal theTravels As TravelModule.TravelCondition)
    Thread.Sleep(DelayTime)

    Dim _Post As String
    Dim _PostResponse As String

    ' Month and day are padded to two digits, so month 3 and day 7 become 03 and 07. Year, month
    ' and day are joined with hyphens.
    Dim DDate As String = theTravels.Year_En & "-" & theTravels.Month_En.ToString("00") & "-" & theTravels.Day_En.ToString("00")
    ' Origin, destination and date are appended to the path with the And setting between them,
    ' without URL encoding.
    Dim _Url As String = TravelModule.Server & Settings.Read(TravelModule.SettingIndex.AvailibilityUrl) & theTravels.Origin & Settings.Read(TravelModule.SettingIndex.And) & theTravels.Destin & Settings.Read(TravelModule.SettingIndex.And) & DDate
    _PostResponse = String.Empty
    _Post = ""

    Dim myReq As WebRequest = WebRequest.Create(_Url)
    myReq.Method = Settings.Read(TravelModule.SettingIndex.HTTPMethod)
    myReq.ContentType = Settings.Read(TravelModule.SettingIndex.HeaderContentType)

    myReq.Headers(Settings.Read(TravelModule.SettingIndex.Header)) = Settings.Read(TravelModule.SettingIndex.SessionId) & SessionID

    Dim _Travels As New List(Of TravelModule.Travel)

    Try
      Dim myrsp As WebResponse

      Try
        myrsp = myReq.GetResponse()
      Catch ex As Exception
        ' Rethrown as a plain Exception with the same message so that the outer Catch reports it
        ' through the event.
        Throw (New Exception(ex.Message))
      End Try

      Dim _StreamReader As New StreamReader(myrsp.GetResponseStream())
      Try
        _PostResponse = _StreamReader.ReadToEnd()
      Finally

        If _StreamReader IsNot Nothing Then

          CType(_StreamReader, IDisposable).Dispose()

        End If

      End Try

      Dim xml As String = Settings.Read(TravelModule.SettingIndex.XmlHeader) & _PostResponse & Settings.Read(TravelModule.SettingIndex.CloseXmlHeader)
      Dim _document As XmlDocument = JsonConvert.DeserializeXmlNode(xml)

      For i As Integer = 0 To _document.ChildNodes(0).ChildNodes.Count - 1
        Dim _Travel As New TravelModule.Travel

        For j As Integer = 0 To _document.ChildNodes(0).ChildNodes(i).ChildNodes.Count - 1
          ' Each field is parsed inside its own Try, so one bad field shows a message box while
          ' the rest of the Travel is still filled and added.
          Try
            If _document.ChildNodes(0).ChildNodes(i).ChildNodes(j).Name = Settings.Read(TravelModule.SettingIndex.Code) Then

              _Travel.MoveCode = _document.ChildNodes(0).ChildNodes(i).ChildNodes(j).InnerText

            ElseIf _document.ChildNodes(0).ChildNodes(i).ChildNodes(j).Name = Settings.Read(TravelModule.SettingIndex.Line) Then
              ' A Line element has its own children: its code goes to LineCoCode and its name to
              ' LineCoName.
              For k As Integer = 0 To _document.ChildNodes(0).ChildNodes(i).ChildNodes(j).ChildNodes.Count - 1

                If _document.ChildNodes(0).ChildNodes(i).ChildNodes(j).ChildNodes(k).Name = Settings.Read(TravelModule.SettingIndex.LineCode) Then

                  _Travel.LineCoCode = _document.ChildNodes(0).ChildNodes(i).ChildNodes(j).ChildNodes(k).InnerText

                ElseIf _document.ChildNodes(0).ChildNodes(i).ChildNodes(j).ChildNodes(k).Name = Settings.Read(TravelModule.SettingIndex.NameFa) Then

                  _Travel.LineCoName = _document.ChildNodes(0).ChildNodes(i).ChildNodes(j).ChildNodes(k).InnerText

                ElseIf _document.ChildNodes(0).ChildNodes(i).ChildNodes(j).ChildNodes(k).Name = Settings.Read(TravelModule.SettingIndex.City) Then

                End If

              Next
            ElseIf _document.ChildNodes(0).ChildNodes(i).ChildNodes(j).Name = Settings.Read(TravelModule.SettingIndex.CoName) Then

              ' A top-level CoName also writes LineCoName, so whichever of Line and CoName comes
              ' later in the reply decides the value.
              _Travel.LineCoName = _document.ChildNodes(0).ChildNodes(i).ChildNodes(j).InnerText

            ElseIf _document.ChildNodes(0).ChildNodes(i).ChildNodes(j).Name = Settings.Read(TravelModule.SettingIndex.Origin) Then

              For k As Integer = 0 To _document.ChildNodes(0).ChildNodes(i).ChildNodes(j).ChildNodes.Count - 1

                If _document.ChildNodes(0).ChildNodes(i).ChildNodes(j).ChildNodes(k).Name = Settings.Read(TravelModule.SettingIndex.Name) Then

                  _Travel.OriginName = _document.ChildNodes(0).ChildNodes(i).ChildNodes(j).ChildNodes(k).InnerText

                ElseIf _document.ChildNodes(0).ChildNodes(i).ChildNodes(j).ChildNodes(k).Name = Settings.Read(TravelModule.SettingIndex.NameEn) Then

                  ' The English origin name is appended straight after the earlier text with no
                  ' separator: Name X followed by NameEn Y gives XY.
                  _Travel.OriginName = _Travel.OriginName & _document.ChildNodes(0).ChildNodes(i).ChildNodes(j).ChildNodes(k).InnerText

                ElseIf _document.ChildNodes(0).ChildNodes(i).ChildNodes(j).ChildNodes(k).Name = Settings.Read(TravelModule.SettingIndex.City) Then

                End If

              Next
            ElseIf _document.ChildNodes(0).ChildNodes(i).ChildNodes(j).Name = Settings.Read(TravelModule.SettingIndex.Destination) Then
              For k As Integer = 0 To _document.ChildNodes(0).ChildNodes(i).ChildNodes(j).ChildNodes.Count - 1
                If _document.ChildNodes(0).ChildNodes(i).ChildNodes(j).ChildNodes(k).Name = Settings.Read(TravelModule.SettingIndex.Name) Then

                  ' Name and NameEn both set DestinName and FinalName, so the one appearing later
                  ' in the reply overwrites the other.
                  _Travel.DestinName = _document.ChildNodes(0).ChildNodes(i).ChildNodes(j).ChildNodes(k).InnerText
                  _Travel.FinalName = _document.ChildNodes(0).ChildNodes(i).ChildNodes(j).ChildNodes(k).InnerText
                ElseIf _document.ChildNodes(0).ChildNodes(i).ChildNodes(j).ChildNodes(k).Name = Settings.Read(TravelModule.SettingIndex.NameEn) Then

                  _Travel.DestinName = _document.ChildNodes(0).ChildNodes(i).ChildNodes(j).ChildNodes(k).InnerText
                  _Travel.FinalName = _document.ChildNodes(0).ChildNodes(i).ChildNodes(j).ChildNodes(k).InnerText
                ElseIf _document.ChildNodes(0).ChildNodes(i).ChildNodes(j).ChildNodes(k).Name = Settings.Read(TravelModule.SettingIndex.City) Then

                End If
              Next

            ElseIf _document.ChildNodes(0).ChildNodes(i).ChildNodes(j).Name = Settings.Read(TravelModule.SettingIndex.VehicleTypeName) Then

              _Travel.Type = _document.ChildNodes(0).ChildNodes(i).ChildNodes(j).InnerText
            ElseIf _document.ChildNodes(0).ChildNodes(i).ChildNodes(j).Name = Settings.Read(TravelModule.SettingIndex.Fee) Then

              _Travel.Price = _document.ChildNodes(0).ChildNodes(i).ChildNodes(j).InnerText
            ElseIf _document.ChildNodes(0).ChildNodes(i).ChildNodes(j).Name = Settings.Read(TravelModule.SettingIndex.Discount) Then

            ElseIf _document.ChildNodes(0).ChildNodes(i).ChildNodes(j).Name = Settings.Read(TravelModule.SettingIndex.MoveTime) Then

              ' The time text is split at T: the part before it becomes MoveDate, and the part
              ' after it, cut at Z, is parsed by CDate as the time. For example, text ending in
              ' T08:30:00Z gives the time 08:30:00. Text with no T fails at index 1, and that is
              ' caught by the field's Try.
              _Travel.MoveDate = _document.ChildNodes(0).ChildNodes(i).ChildNodes(j).InnerText.Split("T"c)(0)
              Dim timeInString As String = _document.ChildNodes(0).ChildNodes(i).ChildNodes(j).InnerText.Split("T"c)(1).Split("Z"c)(0)

              _Travel.MoveTime = CDate(timeInString)

            ElseIf _document.ChildNodes(0).ChildNodes(i).ChildNodes(j).Name = Settings.Read(TravelModule.SettingIndex.Capacity) Then

              _Travel.Capacity = _document.ChildNodes(0).ChildNodes(i).ChildNodes(j).InnerText
            ElseIf _document.ChildNodes(0).ChildNodes(i).ChildNodes(j).Name = Settings.Read(TravelModule.SettingIndex.Status) Then

            ElseIf _document.ChildNodes(0).ChildNodes(i).ChildNodes(j).Name = Settings.Read(TravelModule.SettingIndex.Description) Then

              _Travel.Description = _document.ChildNodes(0).ChildNodes(i).ChildNodes(j).InnerText

            End If
          Catch ex As Exception
            MsgBox(ex.Message)
          End Try
        Next
        ' The Travel is added even when some of its fields failed or were absent, so the list has
        ' exactly one entry per child of the root.
        _Travels.Add(_Travel)
      Next

      RaiseEvent DataRecieve_Availibility(_Travels.ToArray)
    Catch ex As Exception
      Dim tmp As New TravelModule.Travel With {.[Error] = ex.Message}
      RaiseEvent DataRecieve_Availibility({tmp})
    End Try

  End Sub

  ''' <summary>
  ''' Requests the service with the given Travel's MoveCode appended to the configured path and
  ''' walks each child of the root the way GetAvailability does, with a Seats branch added. The
  ''' Travel passed in is the object raised through DataRecieve_Fare, whether or not the call
  ''' succeeds.
  ''' </summary>
  Public Shared Sub GetFare(ByVal _Travel As TravelModule.Travel)
    Thread.Sleep(DelayTime)

    Dim _Post As String
    Dim _PostResponse As String
    Dim _Url As String = TravelModule.Server & Settings.Read(TravelModule.SettingIndex.AvailibilityUrl) & _Travel.MoveCode
    _PostResponse = String.Empty
    _Post = ""
    Dim myReq As WebRequest = WebRequest.Create(_Url)
    myReq.Method = Settings.Read(TravelModule.SettingIndex.HTTPMethod)
    myReq.ContentType = Settings.Read(TravelModule.SettingIndex.HeaderContentType)

    myReq.Headers(Settings.Read(TravelModule.SettingIndex.Header)) = Settings.Read(TravelModule.SettingIndex.SessionId) & SessionID

    Dim _Travels As New List(Of TravelModule.Travel)

    Try
      Dim myrsp As WebResponse

      Try
        myrsp = myReq.GetResponse()
      Catch ex As Exception
        Throw (New Exception(ex.Message))
      End Try

      Dim _StreamReader As New StreamReader(myrsp.GetResponseStream())
      Try
        _PostResponse = _StreamReader.ReadToEnd()
      Finally

        If _StreamReader IsNot Nothing Then

          CType(_StreamReader, IDisposable).Dispose()

        End If

      End Try

      Dim xml As String = Settings.Read(TravelModule.SettingIndex.XmlHeader) & _PostResponse & Settings.Read(TravelModule.SettingIndex.CloseXmlHeader)
      Dim _document As XmlDocument = JsonConvert.DeserializeXmlNode(xml)

      For i As Integer = 0 To _document.ChildNodes(0).ChildNodes.Count - 1
        Dim theTravel As New TravelModule.Travel
        Dim _Seats As New List(Of TravelModule.Seat)

        For j As Integer = 0 To _document.ChildNodes(0).ChildNodes(i).ChildNodes.Count - 1
          Try
            If _document.ChildNodes(0).ChildNodes(i).ChildNodes(j).Name = Settings.Read(TravelModule.SettingIndex.Code) Then

              theTravel.MoveCode = _document.ChildNodes(0).ChildNodes(i).ChildNodes(j).InnerText

            ElseIf _document.ChildNodes(0).ChildNodes(i).ChildNodes(j).Name = Settings.Read(TravelModule.SettingIndex.Line) Then
              For k As Integer = 0 To _document.ChildNodes(0).ChildNodes(i).ChildNodes(j).ChildNodes.Count - 1

                If _document.ChildNodes(0).ChildNodes(i).ChildNodes(j).ChildNodes(k).Name = Settings.Read(TravelModule.SettingIndex.LineCode) Then

                  theTravel.LineCoCode = _document.ChildNodes(0).ChildNodes(i).ChildNodes(j).ChildNodes(k).InnerText

                ElseIf _document.ChildNodes(0).ChildNodes(i).ChildNodes(j).ChildNodes(k).Name = Settings.Read(TravelModule.SettingIndex.NameFa) Then

                  theTravel.LineCoName = _document.ChildNodes(0).ChildNodes(i).ChildNodes(j).ChildNodes(k).InnerText

                ElseIf _document.ChildNodes(0).ChildNodes(i).ChildNodes(j).ChildNodes(k).Name = Settings.Read(TravelModule.SettingIndex.City) Then

                End If

              Next
            ElseIf _document.ChildNodes(0).ChildNodes(i).ChildNodes(j).Name = Settings.Read(TravelModule.SettingIndex.CoName) Then

              theTravel.LineCoName = _document.ChildNodes(0).ChildNodes(i).ChildNodes(j).InnerText

            ElseIf _document.ChildNodes(0).ChildNodes(i).ChildNodes(j).Name = Settings.Read(TravelModule.SettingIndex.Origin) Then

              For k As Integer = 0 To _document.ChildNodes(0).ChildNodes(i).ChildNodes(j).ChildNodes.Count - 1

                If _document.ChildNodes(0).ChildNodes(i).ChildNodes(j).ChildNodes(k).Name = Settings.Read(TravelModule.SettingIndex.Name) Then

                  theTravel.OriginName = _document.ChildNodes(0).ChildNodes(i).ChildNodes(j).ChildNodes(k).InnerText

                ElseIf _document.ChildNodes(0).ChildNodes(i).ChildNodes(j).ChildNodes(k).Name = Settings.Read(TravelModule.SettingIndex.NameEn) Then

                  theTravel.OriginName = theTravel.OriginName & _document.ChildNodes(0).ChildNodes(i).ChildNodes(j).ChildNodes(k).InnerText

                ElseIf _document.ChildNodes(0).ChildNodes(i).ChildNodes(j).ChildNodes(k).Name = Settings.Read(TravelModule.SettingIndex.City) Then

                End If

              Next
            ElseIf _document.ChildNodes(0).ChildNodes(i).ChildNodes(j).Name = Settings.Read(TravelModule.SettingIndex.Destination) Then
              For k As Integer = 0 To _document.ChildNodes(0).ChildNodes(i).ChildNodes(j).ChildNodes.Count - 1
                If _document.ChildNodes(0).ChildNodes(i).ChildNodes(j).ChildNodes(k).Name = Settings.Read(TravelModule.SettingIndex.Name) Then

                  theTravel.DestinName = _document.ChildNodes(0).ChildNodes(i).ChildNodes(j).ChildNodes(k).InnerText
                  theTravel.FinalName = _document.ChildNodes(0).ChildNodes(i).ChildNodes(j).ChildNodes(k).InnerText
                ElseIf _document.ChildNodes(0).ChildNodes(i).ChildNodes(j).ChildNodes(k).Name = Settings.Read(TravelModule.SettingIndex.NameEn) Then
                  theTravel.DestinName = _document.ChildNodes(0).ChildNodes(i).ChildNodes(j).ChildNodes(k).InnerText
                  theTravel.FinalName = _document.ChildNodes(0).ChildNodes(i).ChildNodes(j).ChildNodes(k).InnerText
                ElseIf _document.ChildNodes(0).ChildNodes(i).ChildNodes(j).ChildNodes(k).Name = Settings.Read(TravelModule.SettingIndex.City) Then

                End If
              Next

            ElseIf _document.ChildNodes(0).ChildNodes(i).ChildNodes(j).Name = Settings.Read(TravelModule.SettingIndex.VehicleTypeName) Then

              theTravel.Type = _document.ChildNodes(0).ChildNodes(i).ChildNodes(j).InnerText
            ElseIf _document.ChildNodes(0).ChildNodes(i).ChildNodes(j).Name = Settings.Read(TravelModule.SettingIndex.Fee) Then

              theTravel.Price = _document.ChildNodes(0).ChildNodes(i).ChildNodes(j).InnerText
            ElseIf _document.ChildNodes(0).ChildNodes(i).ChildNodes(j).Name = Settings.Read(TravelModule.SettingIndex.Discount) Then

            ElseIf _document.ChildNodes(0).ChildNodes(i).ChildNodes(j).Name = Settings.Read(TravelModule.SettingIndex.MoveTime) Then

              theTravel.MoveDate = _document.ChildNodes(0).ChildNodes(i).ChildNodes(j).InnerText.Split("T"c)(0)
              Dim timeInString As String = _document.ChildNodes(0).ChildNodes(i).ChildNodes(j).InnerText.Split("T"c)(1).Split("Z"c)(0)

              theTravel.MoveTime = CDate(timeInString)

            ElseIf _document.ChildNodes(0).ChildNodes(i).ChildNodes(j).Name = Settings.Read(TravelModule.SettingIndex.Capacity) Then

              theTravel.Capacity = _document.ChildNodes(0).ChildNodes(i).ChildNodes(j).InnerText
            ElseIf _document.ChildNodes(0).ChildNodes(i).ChildNodes(j).Name = Settings.Read(TravelModule.SettingIndex.Status) Then

            ElseIf _document.ChildNodes(0).ChildNodes(i).ChildNodes(j).Name = Settings.Read(TravelModule.SettingIndex.Description) Then
              theTravel.Description = _document.ChildNodes(0).ChildNodes(i).ChildNodes(j).InnerText

            ElseIf _document.ChildNodes(0).ChildNodes(i).ChildNodes(j).Name = Settings.Read(TravelModule.SettingIndex.Chair) Then

            ElseIf _document.ChildNodes(0).ChildNodes(i).ChildNodes(j).Name = Settings.Read(TravelModule.SettingIndex.Seats) Then
              ' Each Seats element becomes one Seat. Its children give SeatNo, X and Y, and a
              ' status text that is compared with three configured values.
              Dim _Seat As New TravelModule.Seat
              For k As Integer = 0 To _document.ChildNodes(0).ChildNodes(i).ChildNodes(j).ChildNodes.Count - 1
                If _document.ChildNodes(0).ChildNodes(i).ChildNodes(j).ChildNodes(k).Name = Settings.Read(TravelModule.SettingIndex.SeatNumber) Then

                  _Seat.SeatNo = _document.ChildNodes(0).ChildNodes(i).ChildNodes(j).ChildNodes(k).InnerText

                ElseIf _document.ChildNodes(0).ChildNodes(i).ChildNodes(j).ChildNodes(k).Name = Settings.Read(TravelModule.SettingIndex.X) Then

                  _Seat.X = _document.ChildNodes(0).ChildNodes(i).ChildNodes(j).ChildNodes(k).InnerText

                ElseIf _document.ChildNodes(0).ChildNodes(i).ChildNodes(j).ChildNodes(k).Name = Settings.Read(TravelModule.SettingIndex.Y) Then

                  _Seat.Y = _document.ChildNodes(0).ChildNodes(i).ChildNodes(j).ChildNodes(k).InnerText

                ElseIf _document.ChildNodes(0).ChildNodes(i).ChildNodes(j).ChildNodes(k).Name = Settings.Read(TravelModule.SettingIndex.Status) Then

                  ' Both configured gender status values map to Sold with the matching Gender, and
                  ' the empty-seat value maps to Free. Any other text leaves Status and Gender at
                  ' their defaults.
                  If _document.ChildNodes(0).ChildNodes(i).ChildNodes(j).ChildNodes(k).InnerText = Settings.Read(TravelModule.SettingIndex.PishahadSeatsMale) Then
                    _Seat.Status = TravelModule.SeatStatus.Sold
                    _Seat.Gender = TravelModule.Gender.Male

                  ElseIf _document.ChildNodes(0).ChildNodes(i).ChildNodes(j).ChildNodes(k).InnerText = Settings.Read(TravelModule.SettingIndex.PishahadSeatsFemale) Then
                    _Seat.Status = TravelModule.SeatStatus.Sold
                    _Seat.Gender = TravelModule.Gender.Female

                  ElseIf _document.ChildNodes(0).ChildNodes(i).ChildNodes(j).ChildNodes(k).InnerText = Settings.Read(TravelModule.SettingIndex.EmptySeat) Then
                    _Seat.Status = TravelModule.SeatStatus.Free

                  End If

                End If
              Next
              _Seats.Add(_Seat)
            ElseIf _document.ChildNodes(0).ChildNodes(i).ChildNodes(j).Name = Settings.Read(TravelModule.SettingIndex.Chair) Then

            End If
          Catch ex As Exception
            MsgBox(ex.Message)
          End Try
        Next
        ' Runs once per child of the root and replaces Seats each time, so the caller's Travel
        ' ends up with the seats gathered for the last child.
        _Travel.Seats = _Seats.ToArray
      Next

      RaiseEvent DataRecieve_Fare(_Travel)
    Catch ex As Exception
      ' A request or conversion failure sets Error on the caller's Travel, and that same object is
      ' raised so the handler sees the message.
      _Travel.[Error] = ex.Message
      RaiseEvent DataRecieve_Fare(_Travel)
    End Try

  End Sub

  ''' <summary>
  ''' Posts the Travel's MoveCode for verification and returns the same Travel object. Its Error is
  ''' empty when the request and the conversion of the reply both succeed, and holds the
  ''' VerificationFailed text plus the exception message when either fails. Each call also appends
  ''' one line to a log file in the application folder.
  ''' </summary>
  Public Shared Function SaleVerify(ByVal _Travel As TravelModule.Travel) As TravelModule.Travel

    Thread.Sleep(DelayTime)
    Dim _Post As String
    Dim _PostResponse As String

    Dim _Url As String = TravelModule.Server & Settings.Read(TravelModule.SettingIndex.VerifyMoveUrl)

    ' The body is the configured opening text, then MoveCode, then the configured closing quote;
    ' MoveCode is inserted as is.
    _Post = Settings.Read(TravelModule.SettingIndex.MoveCode) & _Travel.MoveCode & Settings.Read(TravelModule.SettingIndex.CloseQuotes)

    Dim ByteArray As Byte() = System.Text.Encoding.UTF8.GetBytes(_Post)

    ' Cleared first so that a message left from an earlier call is not taken as a failure in the
    ' return value or the log line.
    _Travel.[Error] = ""

    Dim myReq As WebRequest = WebRequest.Create(_Url)
    _PostResponse = String.Empty
    _Post = ""
    myReq.Method = Settings.Read(TravelModule.SettingIndex.Method)
    myReq.ContentType = Settings.Read(TravelModule.SettingIndex.HeaderContentType)

    myReq.Headers(Settings.Read(TravelModule.SettingIndex.Header)) = Settings.Read(TravelModule.SettingIndex.SessionId) & SessionID
    myReq.ContentLength = ByteArray.Length
    ' The body is sent before the Try below, so a failure while opening or writing the request
    ' stream reaches the caller as an exception and is not put in Error.
    Dim DataStream As Stream = myReq.GetRequestStream()
    DataStream.Write(ByteArray, 0, ByteArray.Length)
    DataStream.Close()
    Dim _Travels As New List(Of TravelModule.Travel)

    Try
      Dim myrsp As WebResponse

      Try
        myrsp = myReq.GetResponse()
      Catch ex As Exception
        Throw (New Exception(ex.Message))
      End Try

      Dim _StreamReader As New StreamReader(myrsp.GetResponseStream())
      Try
        _PostResponse = _StreamReader.ReadToEnd()
      Finally

        If _StreamReader IsNot Nothing Then

          CType(_StreamReader, IDisposable).Dispose()

        End If

      End Try

      Dim xml As String = Settings.Read(TravelModule.SettingIndex.XmlHeader) & _PostResponse & Settings.Read(TravelModule.SettingIndex.CloseXmlHeader)
      Dim _document As XmlDocument = JsonConvert.DeserializeXmlNode(xml)

      For i As Integer = 0 To _document.ChildNodes(0).ChildNodes.Count - 1
      Next
    Catch ex As Exception
      ' Error becomes the VerificationFailed text followed by the message, which the log line
      ' below then repeats.
      _Travel.[Error] = Settings.Read(TravelModule.SettingIndex.VerificationFailed) & ex.Message
    End Try

    'LOGS
    Try
      ' The file is created on first use and appended to after that, and both branches write the
      ' same line. The line starts with the VerificationFailed text in every case, and the
      ' TicketBuy text and Error are added only when Error is not empty. Any logging exception is
      ' swallowed, so it cannot change the returned Travel.
      If Not File.Exists(AppDomain.CurrentDomain.BaseDirectory & Settings.Read(TravelModule.SettingIndex.Error)) Then
        Dim fs As New FileStream(AppDomain.CurrentDomain.BaseDirectory & Settings.Read(TravelModule.SettingIndex.Error), FileMode.Create)
        Dim sw As New StreamWriter(fs)
        sw.WriteLine(Settings.Read(TravelModule.SettingIndex.VerificationFailed) & If(_Travel.[Error] <> "", Settings.Read(TravelModule.SettingIndex.TicketBuy) & _Travel.[Error], ""))
        sw.Flush()
        sw.Close()
        fs.Close()
      Else
        Dim fs As New FileStream(AppDomain.CurrentDomain.BaseDirectory & Settings.Read(TravelModule.SettingIndex.Error), FileMode.Append)
        Dim sw As New StreamWriter(fs)
        sw.WriteLine(Settings.Read(TravelModule.SettingIndex.VerificationFailed) & If(_Travel.[Error] <> "", Settings.Read(TravelModule.SettingIndex.TicketBuy) & _Travel.[Error], ""))
        sw.Flush()
        sw.Close()
        fs.Close()
      End If
    Catch ex As Exception

    End Try

    ' The caller gets back the object it passed in, so the Error set above is also visible through
    ' the caller's own reference.
    Return _Travel
  End Function

End Class
End Namespace
