Option Strict On
Option Explicit On


Namespace Brirezo.Valnelor
    
    ''' <summary>
    ''' Client for the ticket service's port type. Each operation appears twice. The message form
    ''' implements the contract and passes the request object straight to the channel. The string
    ''' form fills that request object field by field and returns only its output string. Call
    ''' failures surface as WCF exceptions and nothing here catches them. Once the channel has
    ''' faulted, later calls through the same instance also fail, so callers need a new client.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class PscoPortTypeClient
        Inherits System.ServiceModel.ClientBase(Of Brirezo.Valnelor.PscoPortType)
        Implements Brirezo.Valnelor.PscoPortType
        
        ''' <summary>
        ''' Binding and address come from the endpoint for this contract in the configuration file.
        ''' </summary>
        Public Sub New()
            ' ClientBase looks up the endpoint element whose contract is PscoPortType. If there is
            ' no such element, or more than one and no name to choose between them, construction
            ' throws here rather than at the first call.
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' The name must match an endpoint element in the configuration file.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String)
            ' The lookup uses the endpoint element's name attribute, so a name with no matching
            ' element throws here, not at the first operation.
            MyBase.New(endpointConfigurationName)
        End Sub
        
        ''' <summary>
        ''' Configuration still supplies the binding; the string replaces only the address.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            ' The string is turned into an endpoint address during construction, so a value that
            ' is not a valid absolute URI fails before any operation is called.
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Works like the string form, but the caller builds the EndpointAddress, so any identity
        ''' or headers already set on it are kept instead of a bare URI.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Needs no configuration: binding and address both come from the caller.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            ' The binding must suit the address scheme. For example, a plain HTTP binding paired
            ' with an https address is rejected once the channel is built.
            MyBase.New(binding, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' EditorBrowsable hides this form from IntelliSense so callers use the string overload
        ''' below. It is still public and behaves the same.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function srvReq(ByVal request As Brirezo.Valnelor.srvReqRequest) As Brirezo.Valnelor.srvReqResponse Implements Brirezo.Valnelor.PscoPortType.srvReq
            ' Channel is the single proxy this instance holds. The first operation opens it, and
            ' every later call on the instance, in string or message form, reuses it. Overload
            ' resolution chooses by argument type: srvReq(New srvReqRequest()) lands here, while
            ' srvReq with eight String arguments lands on the string form below.
            Return MyBase.Channel.srvReq(request)
        End Function
        
        ''' <summary>
        ''' Every argument goes over the wire as text, including date, time and passenger count.
        ''' Only the service checks their format. The raw output string is left for the caller to
        ''' parse.
        ''' </summary>
        Public Function srvReq(ByVal wbsId As String, ByVal user As String, ByVal pass As String, ByVal sCityCode As String, ByVal dCityCode As String, ByVal reqDate As String, ByVal reqTime As String, ByVal passCount As String) As String
            ' A new request object is built for each call, so no value from an earlier srvReq call
            ' carries over into this one.
            Dim inValue As Brirezo.Valnelor.srvReqRequest = New Brirezo.Valnelor.srvReqRequest()
            ' Each parameter is copied to the request member of the same name with no trimming,
            ' defaulting or validation. An argument of Nothing stays Nothing in the request.
            inValue.wbsId = wbsId
            inValue.user = user
            inValue.pass = pass
            inValue.sCityCode = sCityCode
            inValue.dCityCode = dCityCode
            inValue.reqDate = reqDate
            inValue.reqTime = reqTime
            inValue.passCount = passCount
            ' The response object is not kept; only its output member reaches the caller.
            Dim retVal As Brirezo.Valnelor.srvReqResponse = CType(Me,Brirezo.Valnelor.PscoPortType).srvReq(inValue)
            ' Whatever output holds, Nothing included, goes back to the caller unchanged, so check
            ' it before parsing.
            Return retVal.output
        End Function
        
        ''' <summary>
        ''' This Function has no access modifier, and Visual Basic procedures in a class default to
        ''' Public. It is therefore as callable as the explicitly Public srvReq form above.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function seatReq(ByVal request As Brirezo.Valnelor.seatReqRequest) As Brirezo.Valnelor.seatReqResponse Implements Brirezo.Valnelor.PscoPortType.seatReq
            ' The request reaches the channel unchanged, and any exception from the call
            ' propagates to the caller of either seatReq form.
            Return MyBase.Channel.seatReq(request)
        End Function
        
        ''' <summary>
        ''' Sends the same wbsId, user and pass as every other string-form call except saleCancle.
        ''' </summary>
        Public Function seatReq(ByVal wbsId As String, ByVal user As String, ByVal pass As String, ByVal SrvNo As String, ByVal coToken As String) As String
            ' SrvNo and coToken are the same two fields, under the same names, that seatReserve
            ' and getServiceDetail send.
            Dim inValue As Brirezo.Valnelor.seatReqRequest = New Brirezo.Valnelor.seatReqRequest()
            inValue.wbsId = wbsId
            inValue.user = user
            inValue.pass = pass
            inValue.SrvNo = SrvNo
            inValue.coToken = coToken
            ' Through the interface cast, the call lands on the Implements member, the
            ' message-form seatReq above, which then forwards to the channel.
            Dim retVal As Brirezo.Valnelor.seatReqResponse = CType(Me,Brirezo.Valnelor.PscoPortType).seatReq(inValue)
            Return retVal.output
        End Function
        
        ''' <summary>
        ''' As with every message form here, the request type's own members define what is sent.
        ''' This function adds nothing to the request and removes nothing from it.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function seatReserve(ByVal request As Brirezo.Valnelor.seatReserveRequest) As Brirezo.Valnelor.seatReserveResponse Implements Brirezo.Valnelor.PscoPortType.seatReserve
            Return MyBase.Channel.seatReserve(request)
        End Function
        
        ''' <summary>
        ''' Seats, passenger details, payment type and callback address are sent exactly as given.
        ''' Nothing here checks that seats is non-empty or that telno holds digits.
        ''' </summary>
        Public Function seatReserve(ByVal wbsId As String, ByVal user As String, ByVal pass As String, ByVal SrvNo As String, ByVal coToken As String, ByVal seats As String, ByVal telno As String, ByVal name As String, ByVal gender As String, ByVal paymentType As String, ByVal callBackUrl As String) As String
            ' With eleven fields, this is the largest request built in the class. The first five
            ' match seatReq, and the six booking values follow in parameter order.
            Dim inValue As Brirezo.Valnelor.seatReserveRequest = New Brirezo.Valnelor.seatReserveRequest()
            inValue.wbsId = wbsId
            inValue.user = user
            inValue.pass = pass
            inValue.SrvNo = SrvNo
            inValue.coToken = coToken
            ' seats is a single string, so any list of seats must already be joined by the caller
            ' in the form the service expects.
            inValue.seats = seats
            inValue.telno = telno
            inValue.name = name
            inValue.gender = gender
            inValue.paymentType = paymentType
            ' callBackUrl is stored as plain text, not as a Uri, so a malformed address is never
            ' rejected on this side.
            inValue.callBackUrl = callBackUrl
            Dim retVal As Brirezo.Valnelor.seatReserveResponse = CType(Me,Brirezo.Valnelor.PscoPortType).seatReserve(inValue)
            Return retVal.output
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function saleVerify(ByVal request As Brirezo.Valnelor.saleVerifyRequest) As Brirezo.Valnelor.saleVerifyResponse Implements Brirezo.Valnelor.PscoPortType.saleVerify
            Return MyBase.Channel.saleVerify(request)
        End Function
        
        ''' <summary>
        ''' saleReverse sends the same verid and refnum but no terminalId.
        ''' </summary>
        Public Function saleVerify(ByVal wbsId As String, ByVal user As String, ByVal pass As String, ByVal verid As String, ByVal refnum As String, ByVal terminalId As String) As String
            ' terminalId appears in no other request built in this class.
            Dim inValue As Brirezo.Valnelor.saleVerifyRequest = New Brirezo.Valnelor.saleVerifyRequest()
            inValue.wbsId = wbsId
            inValue.user = user
            inValue.pass = pass
            inValue.verid = verid
            inValue.refnum = refnum
            inValue.terminalId = terminalId
            Dim retVal As Brirezo.Valnelor.saleVerifyResponse = CType(Me,Brirezo.Valnelor.PscoPortType).saleVerify(inValue)
            Return retVal.output
        End Function
        
        ''' <summary>
        ''' The contract member is implemented under a different name. A call to saleCancle can only
        ''' reach it through the interface, as done below.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function Valnelor_PscoPortType_saleCancle(ByVal request As Brirezo.Valnelor.saleCancleRequest) As Brirezo.Valnelor.saleCancleResponse Implements Brirezo.Valnelor.PscoPortType.saleCancle
            ' On the channel, typed as PscoPortType, the member keeps its contract name
            ' saleCancle, so no cast is needed on this side.
            Return MyBase.Channel.saleCancle(request)
        End Function
        
        ''' <summary>
        ''' Unlike every other string-form call, this one sends no wbsId, user or pass; the request
        ''' carries only verid.
        ''' </summary>
        Public Function saleCancle(ByVal verid As String) As String
            Dim inValue As Brirezo.Valnelor.saleCancleRequest = New Brirezo.Valnelor.saleCancleRequest()
            inValue.verid = verid
            ' The cast is required here. On the class, the name saleCancle refers only to this
            ' string overload, and under Option Strict On a saleCancleRequest argument would not
            ' compile.
            Dim retVal As Brirezo.Valnelor.saleCancleResponse = CType(Me,Brirezo.Valnelor.PscoPortType).saleCancle(inValue)
            ' As in every string form, only output is returned, and the rest of the response
            ' object is dropped.
            Return retVal.output
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function getPath(ByVal request As Brirezo.Valnelor.getPathRequest) As Brirezo.Valnelor.getPathResponse Implements Brirezo.Valnelor.PscoPortType.getPath
            Return MyBase.Channel.getPath(request)
        End Function
        
        ''' <summary>
        ''' getPath sends only the three fields common to most calls, the same set as getGroups and
        ''' getLocalDate. The operation invoked is the only thing that tells these three requests
        ''' apart.
        ''' </summary>
        Public Function getPath(ByVal wbsId As String, ByVal user As String, ByVal pass As String) As String
            Dim inValue As Brirezo.Valnelor.getPathRequest = New Brirezo.Valnelor.getPathRequest()
            inValue.wbsId = wbsId
            inValue.user = user
            inValue.pass = pass
            Dim retVal As Brirezo.Valnelor.getPathResponse = CType(Me,Brirezo.Valnelor.PscoPortType).getPath(inValue)
            Return retVal.output
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function getCityName(ByVal request As Brirezo.Valnelor.getCityNameRequest) As Brirezo.Valnelor.getCityNameResponse Implements Brirezo.Valnelor.PscoPortType.getCityName
            Return MyBase.Channel.getCityName(request)
        End Function
        
        ''' <summary>
        ''' cityNo is sent as text, so a code with leading zeros reaches the service unchanged: "07"
        ''' stays "07" rather than becoming 7.
        ''' </summary>
        Public Function getCityName(ByVal wbsId As String, ByVal user As String, ByVal pass As String, ByVal cityNo As String) As String
            Dim inValue As Brirezo.Valnelor.getCityNameRequest = New Brirezo.Valnelor.getCityNameRequest()
            inValue.wbsId = wbsId
            inValue.user = user
            inValue.pass = pass
            inValue.cityNo = cityNo
            Dim retVal As Brirezo.Valnelor.getCityNameResponse = CType(Me,Brirezo.Valnelor.PscoPortType).getCityName(inValue)
            Return retVal.output
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function getCompanies(ByVal request As Brirezo.Valnelor.getCompaniesRequest) As Brirezo.Valnelor.getCompaniesResponse Implements Brirezo.Valnelor.PscoPortType.getCompanies
            Return MyBase.Channel.getCompanies(request)
        End Function
        
        ''' <summary>
        ''' coToken is the only extra field. It is shared with seatReq, seatReserve,
        ''' getServiceDetail and getTicketInfo2.
        ''' </summary>
        Public Function getCompanies(ByVal wbsId As String, ByVal user As String, ByVal pass As String, ByVal coToken As String) As String
            Dim inValue As Brirezo.Valnelor.getCompaniesRequest = New Brirezo.Valnelor.getCompaniesRequest()
            inValue.wbsId = wbsId
            inValue.user = user
            inValue.pass = pass
            inValue.coToken = coToken
            Dim retVal As Brirezo.Valnelor.getCompaniesResponse = CType(Me,Brirezo.Valnelor.PscoPortType).getCompanies(inValue)
            Return retVal.output
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function getGroups(ByVal request As Brirezo.Valnelor.getGroupsRequest) As Brirezo.Valnelor.getGroupsResponse Implements Brirezo.Valnelor.PscoPortType.getGroups
            Return MyBase.Channel.getGroups(request)
        End Function
        
        ''' <summary>
        ''' Because getGroups, getPath and getLocalDate take identical parameters, calling the wrong
        ''' one of the three still compiles and sends a well-formed request.
        ''' </summary>
        Public Function getGroups(ByVal wbsId As String, ByVal user As String, ByVal pass As String) As String
            Dim inValue As Brirezo.Valnelor.getGroupsRequest = New Brirezo.Valnelor.getGroupsRequest()
            inValue.wbsId = wbsId
            inValue.user = user
            inValue.pass = pass
            Dim retVal As Brirezo.Valnelor.getGroupsResponse = CType(Me,Brirezo.Valnelor.PscoPortType).getGroups(inValue)
            Return retVal.output
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function getServiceDetail(ByVal request As Brirezo.Valnelor.getServiceDetailRequest) As Brirezo.Valnelor.getServiceDetailResponse Implements Brirezo.Valnelor.PscoPortType.getServiceDetail
            Return MyBase.Channel.getServiceDetail(request)
        End Function
        
        ''' <summary>
        ''' The request uses the same five values as seatReq. The two differ only in which operation
        ''' the channel invokes.
        ''' </summary>
        Public Function getServiceDetail(ByVal wbsId As String, ByVal user As String, ByVal pass As String, ByVal SrvNo As String, ByVal coToken As String) As String
            Dim inValue As Brirezo.Valnelor.getServiceDetailRequest = New Brirezo.Valnelor.getServiceDetailRequest()
            inValue.wbsId = wbsId
            inValue.user = user
            inValue.pass = pass
            inValue.SrvNo = SrvNo
            inValue.coToken = coToken
            Dim retVal As Brirezo.Valnelor.getServiceDetailResponse = CType(Me,Brirezo.Valnelor.PscoPortType).getServiceDetail(inValue)
            Return retVal.output
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function saleSMSReserve(ByVal request As Brirezo.Valnelor.saleSMSReserveRequest) As Brirezo.Valnelor.saleSMSReserveResponse Implements Brirezo.Valnelor.PscoPortType.saleSMSReserve
            Return MyBase.Channel.saleSMSReserve(request)
        End Function
        
        ''' <summary>
        ''' saleSMSReserve and getSMSReserveInfo send an identical field set keyed by reserveNo.
        ''' Swapping the two calls would still compile and send a well-formed request, so check the
        ''' method name when editing callers.
        ''' </summary>
        Public Function saleSMSReserve(ByVal wbsId As String, ByVal user As String, ByVal pass As String, ByVal reserveNo As String) As String
            Dim inValue As Brirezo.Valnelor.saleSMSReserveRequest = New Brirezo.Valnelor.saleSMSReserveRequest()
            inValue.wbsId = wbsId
            inValue.user = user
            inValue.pass = pass
            inValue.reserveNo = reserveNo
            Dim retVal As Brirezo.Valnelor.saleSMSReserveResponse = CType(Me,Brirezo.Valnelor.PscoPortType).saleSMSReserve(inValue)
            Return retVal.output
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function getSMSReserveInfo(ByVal request As Brirezo.Valnelor.getSMSReserveInfoRequest) As Brirezo.Valnelor.getSMSReserveInfoResponse Implements Brirezo.Valnelor.PscoPortType.getSMSReserveInfo
            Return MyBase.Channel.getSMSReserveInfo(request)
        End Function
        
        Public Function getSMSReserveInfo(ByVal wbsId As String, ByVal user As String, ByVal pass As String, ByVal reserveNo As String) As String
            Dim inValue As Brirezo.Valnelor.getSMSReserveInfoRequest = New Brirezo.Valnelor.getSMSReserveInfoRequest()
            inValue.wbsId = wbsId
            inValue.user = user
            inValue.pass = pass
            inValue.reserveNo = reserveNo
            Dim retVal As Brirezo.Valnelor.getSMSReserveInfoResponse = CType(Me,Brirezo.Valnelor.PscoPortType).getSMSReserveInfo(inValue)
            Return retVal.output
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function getTicketInfo(ByVal request As Brirezo.Valnelor.getTicketInfoRequest) As Brirezo.Valnelor.getTicketInfoResponse Implements Brirezo.Valnelor.PscoPortType.getTicketInfo
            Return MyBase.Channel.getTicketInfo(request)
        End Function
        
        ''' <summary>
        ''' verid here is the same field that saleVerify, saleReverse and saleCancle send.
        ''' </summary>
        Public Function getTicketInfo(ByVal wbsId As String, ByVal user As String, ByVal pass As String, ByVal verid As String) As String
            Dim inValue As Brirezo.Valnelor.getTicketInfoRequest = New Brirezo.Valnelor.getTicketInfoRequest()
            inValue.wbsId = wbsId
            inValue.user = user
            inValue.pass = pass
            inValue.verid = verid
            Dim retVal As Brirezo.Valnelor.getTicketInfoResponse = CType(Me,Brirezo.Valnelor.PscoPortType).getTicketInfo(inValue)
            Return retVal.output
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function getTicketInfo2(ByVal request As Brirezo.Valnelor.getTicketInfo2Request) As Brirezo.Valnelor.getTicketInfo2Response Implements Brirezo.Valnelor.PscoPortType.getTicketInfo2
            Return MyBase.Channel.getTicketInfo2(request)
        End Function
        
        ''' <summary>
        ''' Looks a ticket up by ticketNo and phone, whereas getTicketInfo looks it up by verid.
        ''' </summary>
        Public Function getTicketInfo2(ByVal wbsId As String, ByVal user As String, ByVal pass As String, ByVal ticketNo As String, ByVal phone As String, ByVal coToken As String) As String
            ' The request holds six fields: the common three, then ticketNo, phone and coToken in
            ' parameter order. Because all are strings, passing ticketNo and phone in the wrong
            ' order compiles without complaint.
            Dim inValue As Brirezo.Valnelor.getTicketInfo2Request = New Brirezo.Valnelor.getTicketInfo2Request()
            inValue.wbsId = wbsId
            inValue.user = user
            inValue.pass = pass
            inValue.ticketNo = ticketNo
            inValue.phone = phone
            inValue.coToken = coToken
            Dim retVal As Brirezo.Valnelor.getTicketInfo2Response = CType(Me,Brirezo.Valnelor.PscoPortType).getTicketInfo2(inValue)
            Return retVal.output
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function getLocalDate(ByVal request As Brirezo.Valnelor.getLocalDateRequest) As Brirezo.Valnelor.getLocalDateResponse Implements Brirezo.Valnelor.PscoPortType.getLocalDate
            Return MyBase.Channel.getLocalDate(request)
        End Function
        
        ''' <summary>
        ''' Only the common three fields are sent. The service's answer comes back as text, and any
        ''' date parsing is left to the caller.
        ''' </summary>
        Public Function getLocalDate(ByVal wbsId As String, ByVal user As String, ByVal pass As String) As String
            Dim inValue As Brirezo.Valnelor.getLocalDateRequest = New Brirezo.Valnelor.getLocalDateRequest()
            inValue.wbsId = wbsId
            inValue.user = user
            inValue.pass = pass
            Dim retVal As Brirezo.Valnelor.getLocalDateResponse = CType(Me,Brirezo.Valnelor.PscoPortType).getLocalDate(inValue)
            Return retVal.output
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function saleReverse(ByVal request As Brirezo.Valnelor.saleReverseRequest) As Brirezo.Valnelor.saleReverseResponse Implements Brirezo.Valnelor.PscoPortType.saleReverse
            Return MyBase.Channel.saleReverse(request)
        End Function
        
        ''' <summary>
        ''' Same verid and refnum pair as saleVerify, without terminalId.
        ''' </summary>
        Public Function saleReverse(ByVal wbsId As String, ByVal user As String, ByVal pass As String, ByVal verid As String, ByVal refnum As String) As String
            ' The fields are filled like saleVerify's, but into a separate saleReverseRequest
            ' type, so one request object cannot be reused for the other operation.
            Dim inValue As Brirezo.Valnelor.saleReverseRequest = New Brirezo.Valnelor.saleReverseRequest()
            inValue.wbsId = wbsId
            inValue.user = user
            inValue.pass = pass
            inValue.verid = verid
            inValue.refnum = refnum
            Dim retVal As Brirezo.Valnelor.saleReverseResponse = CType(Me,Brirezo.Valnelor.PscoPortType).saleReverse(inValue)
            Return retVal.output
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function applyTicketPrint(ByVal request As Brirezo.Valnelor.applyTicketPrintRequest) As Brirezo.Valnelor.applyTicketPrintResponse Implements Brirezo.Valnelor.PscoPortType.applyTicketPrint
            Return MyBase.Channel.applyTicketPrint(request)
        End Function
        
        ''' <summary>
        ''' Sends token, which is a separate request field from the coToken used by other calls.
        ''' </summary>
        Public Function applyTicketPrint(ByVal wbsId As String, ByVal user As String, ByVal pass As String, ByVal token As String, ByVal ticketNo As String) As String
            ' ticketNo has the same field name that getTicketInfo2 sends, but here it is paired
            ' with token rather than phone.
            Dim inValue As Brirezo.Valnelor.applyTicketPrintRequest = New Brirezo.Valnelor.applyTicketPrintRequest()
            inValue.wbsId = wbsId
            inValue.user = user
            inValue.pass = pass
            inValue.token = token
            inValue.ticketNo = ticketNo
            Dim retVal As Brirezo.Valnelor.applyTicketPrintResponse = CType(Me,Brirezo.Valnelor.PscoPortType).applyTicketPrint(inValue)
            Return retVal.output
        End Function
    End Class
End Namespace
