' Calls a SOAP service over WCF: JSPSoapClient derives from ClientBase(Of JSPSoap) and offers each
' operation twice, once taking and returning a whole message object and once taking plain
' arguments. The plain overload fills a new request and its Body, calls the message form through
' the JSPSoap interface, which hands the request to the channel held by the base class, and
' returns the single result field of the response Body. The remaining classes are those request,
' response and body objects. Their element Names, Namespaces and Order values fix the XML the
' service sees, so they must stay in step with the service contract.
Option Strict On
Option Explicit On


Namespace Brirezo.Ixmemex
    
    ''' <summary>
    ''' One instance wraps one channel managed by ClientBase, and every call below goes over it.
    ''' Nothing here catches exceptions, so transport errors and service faults raised by the
    ''' channel reach the caller unchanged.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class JSPSoapClient
        Inherits System.ServiceModel.ClientBase(Of JSPSoap)
        Implements JSPSoap
        
        ''' <summary>
        ''' Takes the endpoint from configuration; with no name given, ClientBase needs exactly one
        ''' endpoint configured for the JSPSoap contract.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Selects a named endpoint element from configuration, which supplies both the binding and
        ''' the address.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub
        
        ''' <summary>
        ''' Keeps the named configuration's binding but replaces its address with this string, which
        ''' must parse as an absolute URI.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Bypasses configuration: binding and address both come from code, so nothing in the
        ''' config file applies to this client.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Message form: hands the request to the channel as it is, so the caller must already have
        ''' set its Body. It shares its name with the overload below and differs from it only in
        ''' parameter count.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function getHandShake(ByVal request As getHandShakeRequest) As getHandShakeResponse Implements JSPSoap.getHandShake
            Return MyBase.Channel.getHandShake(request)
        End Function
        
        ''' <summary>
        ''' Builds a request from branchCode and ci, sends it, and returns the ClientInfo the
        ''' service puts in getHandShakeResult.
        ''' </summary>
        Public Function getHandShake(ByVal branchCode As String, ByVal ci As ClientInfo) As ClientInfo
            ' A fresh request and Body are created on every call, so nothing from an earlier call
            ' carries over.
            Dim inValue As getHandShakeRequest = New getHandShakeRequest()
            inValue.Body = New getHandShakeRequestBody()
            inValue.Body.branchCode = branchCode
            inValue.Body.ci = ci
            ' The call goes through the JSPSoap interface, reaching whichever method implements
            ' that member. Here that is the message form above. For getJSPData and
            ' getGroupTicketStat the implementing method has a different public name, so the same
            ' cast is how those overloads reach it.
            Dim retVal As getHandShakeResponse = CType(Me,JSPSoap).getHandShake(inValue)
            ' If the response arrives without a Body, this line throws NullReferenceException
            ' rather than returning Nothing.
            Return retVal.Body.getHandShakeResult
        End Function
        
        ''' <summary>
        ''' Implements JSPSoap.getJSPData under another public name, so on the class getJSPData
        ''' means only the ClientInfo overload below. Code holding a JSPSoap reference still calls
        ''' this method as getJSPData.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function Ixmemex_JSPSoap_getJSPData(ByVal request As getJSPDataRequest) As getJSPDataResponse Implements JSPSoap.getJSPData
            Return MyBase.Channel.getJSPData(request)
        End Function
        
        ''' <summary>
        ''' Sends ci alone and returns the JSPDATA from the response Body. ci may be Nothing, in
        ''' which case its element is left out.
        ''' </summary>
        Public Function getJSPData(ByVal ci As ClientInfo) As JSPDATA
            Dim inValue As getJSPDataRequest = New getJSPDataRequest()
            inValue.Body = New getJSPDataRequestBody()
            inValue.Body.ci = ci
            Dim retVal As getJSPDataResponse = CType(Me,JSPSoap).getJSPData(inValue)
            Return retVal.Body.getJSPDataResult
        End Function
        
        ''' <summary>
        ''' Message form for the person lookup. No argument checks happen on the client side, and
        ''' the request is serialized as built.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function getPersonInfo(ByVal request As getPersonInfoRequest) As getPersonInfoResponse Implements JSPSoap.getPersonInfo
            Return MyBase.Channel.getPersonInfo(request)
        End Function
        
        ''' <summary>
        ''' Wraps ci and NationalCode into one Body and returns the PersonCheck found in
        ''' getPersonInfoResult.
        ''' </summary>
        Public Function getPersonInfo(ByVal ci As ClientInfo, ByVal NationalCode As String) As PersonCheck
            Dim inValue As getPersonInfoRequest = New getPersonInfoRequest()
            inValue.Body = New getPersonInfoRequestBody()
            inValue.Body.ci = ci
            inValue.Body.NationalCode = NationalCode
            Dim retVal As getPersonInfoResponse = CType(Me,JSPSoap).getPersonInfo(inValue)
            Return retVal.Body.getPersonInfoResult
        End Function
        
        ''' <summary>
        ''' Renamed in the same way as Ixmemex_JSPSoap_getJSPData, which leaves the name
        ''' getGroupTicketStat on the class for the Boolean overload.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function Ixmemex_JSPSoap_getGroupTicketStat(ByVal request As getGroupTicketStatRequest) As getGroupTicketStatResponse Implements JSPSoap.getGroupTicketStat
            Return MyBase.Channel.getGroupTicketStat(request)
        End Function
        
        ''' <summary>
        ''' getGroupTicketStatResult is a Boolean field that defaults to False. A reply that leaves
        ''' the element out therefore comes back as False, the same as an explicit False from the
        ''' service.
        ''' </summary>
        Public Function getGroupTicketStat(ByVal ci As ClientInfo) As Boolean
            Dim inValue As getGroupTicketStatRequest = New getGroupTicketStatRequest()
            inValue.Body = New getGroupTicketStatRequestBody()
            inValue.Body.ci = ci
            Dim retVal As getGroupTicketStatResponse = CType(Me,JSPSoap).getGroupTicketStat(inValue)
            Return retVal.Body.getGroupTicketStatResult
        End Function
        
        ''' <summary>
        ''' Message form of cancellation, passed straight to the channel.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function getCancelTicketByID(ByVal request As getCancelTicketByIDRequest) As getCancelTicketByIDResponse Implements JSPSoap.getCancelTicketByID
            Return MyBase.Channel.getCancelTicketByID(request)
        End Function
        
        ''' <summary>
        ''' ticketID is a Long with no EmitDefaultValue override, so it is always written; 0 goes
        ''' out as 0 and is never omitted.
        ''' </summary>
        Public Function getCancelTicketByID(ByVal ci As ClientInfo, ByVal ticketID As Long) As JSPResult
            Dim inValue As getCancelTicketByIDRequest = New getCancelTicketByIDRequest()
            inValue.Body = New getCancelTicketByIDRequestBody()
            inValue.Body.ci = ci
            inValue.Body.ticketID = ticketID
            Dim retVal As getCancelTicketByIDResponse = CType(Me,JSPSoap).getCancelTicketByID(inValue)
            Return retVal.Body.getCancelTicketByIDResult
        End Function
        
        ''' <summary>
        ''' Message form of confirmation by ticket ID.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function getConfirmTicketByID(ByVal request As getConfirmTicketByIDRequest) As getConfirmTicketByIDResponse Implements JSPSoap.getConfirmTicketByID
            Return MyBase.Channel.getConfirmTicketByID(request)
        End Function
        
        ''' <summary>
        ''' Same request layout as cancellation, ci then ticketID, but sent under the
        ''' getConfirmTicketByID element, and its own result field is read back.
        ''' </summary>
        Public Function getConfirmTicketByID(ByVal ci As ClientInfo, ByVal ticketID As Long) As JSPResult
            Dim inValue As getConfirmTicketByIDRequest = New getConfirmTicketByIDRequest()
            inValue.Body = New getConfirmTicketByIDRequestBody()
            inValue.Body.ci = ci
            inValue.Body.ticketID = ticketID
            Dim retVal As getConfirmTicketByIDResponse = CType(Me,JSPSoap).getConfirmTicketByID(inValue)
            Return retVal.Body.getConfirmTicketByIDResult
        End Function
        
        ''' <summary>
        ''' Message form of the confirmation variant that also carries payment details.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function getConfirmTicketByIDRRN(ByVal request As getConfirmTicketByIDRRNRequest) As getConfirmTicketByIDRRNResponse Implements JSPSoap.getConfirmTicketByIDRRN
            Return MyBase.Channel.getConfirmTicketByIDRRN(request)
        End Function
        
        ''' <summary>
        ''' Four values go out in Body Order 0 to 3: ci, ticketID, paymentValue, RRN. Neither Long
        ''' is range-checked here. RRN and ci are omitted from the XML when Nothing, while both
        ''' Longs are always written.
        ''' </summary>
        Public Function getConfirmTicketByIDRRN(ByVal ci As ClientInfo, ByVal ticketID As Long, ByVal paymentValue As Long, ByVal RRN As String) As JSPResult
            Dim inValue As getConfirmTicketByIDRRNRequest = New getConfirmTicketByIDRRNRequest()
            inValue.Body = New getConfirmTicketByIDRRNRequestBody()
            inValue.Body.ci = ci
            inValue.Body.ticketID = ticketID
            inValue.Body.paymentValue = paymentValue
            inValue.Body.RRN = RRN
            Dim retVal As getConfirmTicketByIDRRNResponse = CType(Me,JSPSoap).getConfirmTicketByIDRRN(inValue)
            Return retVal.Body.getConfirmTicketByIDRRNResult
        End Function
        
        ''' <summary>
        ''' Message form for creating a ticket.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function getNewTicket(ByVal request As getNewTicketRequest) As getNewTicketResponse Implements JSPSoap.getNewTicket
            Return MyBase.Channel.getNewTicket(request)
        End Function
        
        ''' <summary>
        ''' Both ci and person are reference fields with EmitDefaultValue false. Passing Nothing for
        ''' either leaves its element out of the request instead of sending a nil element.
        ''' </summary>
        Public Function getNewTicket(ByVal ci As ClientInfo, ByVal person As PersonInfo) As TicketInfo
            Dim inValue As getNewTicketRequest = New getNewTicketRequest()
            inValue.Body = New getNewTicketRequestBody()
            inValue.Body.ci = ci
            inValue.Body.person = person
            Dim retVal As getNewTicketResponse = CType(Me,JSPSoap).getNewTicket(inValue)
            Return retVal.Body.getNewTicketResult
        End Function
    End Class
    
    ''' <summary>
    ''' Body of the group-ticket-stat request. Its data contract namespace is the namespace in which
    ''' ci is written.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://ixmemex.ir/")>  _
    Public Class getGroupTicketStatRequestBody
        
        ''' <summary>
        ''' With EmitDefaultValue false, a Nothing ci produces no element at all.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public ci As ClientInfo
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' The client above uses the parameterless constructor and then sets ci, which ends in the
        ''' same state as calling this one.
        ''' </summary>
        Public Sub New(ByVal ci As ClientInfo)
            MyBase.New
            Me.ci = ci
        End Sub
    End Class
    
    ''' <summary>
    ''' Unwrapped message contract: with IsWrapped false no extra wrapper is added, so the Body
    ''' member's own element sits directly in the SOAP body.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class getGroupTicketStatResponse
        
        ''' <summary>
        ''' The reply must carry an element with exactly this Name and namespace for Body to be
        ''' filled from it.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://ixmemex.ir/", Name:="getGroupTicketStatResponse", Order:=0)>  _
        Public Body As getGroupTicketStatResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As getGroupTicketStatResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Data contract holding the single Boolean the group-ticket-stat call returns.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://ixmemex.ir/")>  _
    Public Class getGroupTicketStatResponseBody
        
        ''' <summary>
        ''' False is still written when serializing. When deserializing, a missing element leaves
        ''' the field at its default of False.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=0)>  _
        Public getGroupTicketStatResult As Boolean
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Used when building a body directly; the client path above only reads this field.
        ''' </summary>
        Public Sub New(ByVal getGroupTicketStatResult As Boolean)
            MyBase.New
            Me.getGroupTicketStatResult = getGroupTicketStatResult
        End Sub
    End Class
    
    ''' <summary>
    ''' Outgoing unwrapped message for cancellation; the Body element, named getCancelTicketByID,
    ''' serves as the operation element in the SOAP body.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class getCancelTicketByIDRequest
        
        ''' <summary>
        ''' This Name and Namespace decide the element the service receives, and they must match
        ''' what it expects for this operation.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://ixmemex.ir/", Name:="getCancelTicketByID", Order:=0)>  _
        Public Body As getCancelTicketByIDRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As getCancelTicketByIDRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Carries the arguments of cancellation.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://ixmemex.ir/")>  _
    Public Class getCancelTicketByIDRequestBody
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public ci As ClientInfo
        
        ''' <summary>
        ''' Order 1 places ticketID after ci. Elements are written in Order sequence, so changing
        ''' these values changes the wire layout.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=1)>  _
        Public ticketID As Long
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal ci As ClientInfo, ByVal ticketID As Long)
            MyBase.New
            Me.ci = ci
            Me.ticketID = ticketID
        End Sub
    End Class
    
    ''' <summary>
    ''' Incoming unwrapped message for cancellation. Only its Body member is read by the client.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class getCancelTicketByIDResponse
        
        ''' <summary>
        ''' The reply element is looked up under this Name and Namespace.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://ixmemex.ir/", Name:="getCancelTicketByIDResponse", Order:=0)>  _
        Public Body As getCancelTicketByIDResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As getCancelTicketByIDResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Data contract holding the JSPResult of cancellation.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://ixmemex.ir/")>  _
    Public Class getCancelTicketByIDResponseBody
        
        ''' <summary>
        ''' A Nothing result is not written. On the client, a reply without this element leaves the
        ''' field Nothing, and the plain overload returns that Nothing as is.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public getCancelTicketByIDResult As JSPResult
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal getCancelTicketByIDResult As JSPResult)
            MyBase.New
            Me.getCancelTicketByIDResult = getCancelTicketByIDResult
        End Sub
    End Class
    
    ''' <summary>
    ''' Outgoing unwrapped message for confirmation by ID. It has the same shape as the cancel
    ''' request and differs only in its element Name.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class getConfirmTicketByIDRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://ixmemex.ir/", Name:="getConfirmTicketByID", Order:=0)>  _
        Public Body As getConfirmTicketByIDRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As getConfirmTicketByIDRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Arguments of confirmation: ci at Order 0, ticketID at Order 1, the same layout as
    ''' cancellation.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://ixmemex.ir/")>  _
    Public Class getConfirmTicketByIDRequestBody
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public ci As ClientInfo
        
        ''' <summary>
        ''' Always written, including 0, since no EmitDefaultValue override is given.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=1)>  _
        Public ticketID As Long
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal ci As ClientInfo, ByVal ticketID As Long)
            MyBase.New
            Me.ci = ci
            Me.ticketID = ticketID
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply message for confirmation by ID. Its single Body member is deserialized from the
    ''' element named below.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class getConfirmTicketByIDResponse
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://ixmemex.ir/", Name:="getConfirmTicketByIDResponse", Order:=0)>  _
        Public Body As getConfirmTicketByIDResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As getConfirmTicketByIDResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Data contract for the JSPResult of confirmation.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://ixmemex.ir/")>  _
    Public Class getConfirmTicketByIDResponseBody
        
        ''' <summary>
        ''' Omitted when Nothing; a reply lacking it yields Nothing from getConfirmTicketByID.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public getConfirmTicketByIDResult As JSPResult
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal getConfirmTicketByIDResult As JSPResult)
            MyBase.New
            Me.getConfirmTicketByIDResult = getConfirmTicketByIDResult
        End Sub
    End Class
    
    ''' <summary>
    ''' Outgoing unwrapped message for the RRN variant of confirmation.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class getConfirmTicketByIDRRNRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://ixmemex.ir/", Name:="getConfirmTicketByIDRRN", Order:=0)>  _
        Public Body As getConfirmTicketByIDRRNRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As getConfirmTicketByIDRRNRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Arguments of the RRN variant, in the order ci, ticketID, paymentValue, RRN.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://ixmemex.ir/")>  _
    Public Class getConfirmTicketByIDRRNRequestBody
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public ci As ClientInfo
        
        ''' <summary>
        ''' Order 1; the Order values 0 through 3 on this class fix the element sequence on the
        ''' wire.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=1)>  _
        Public ticketID As Long
        
        ''' <summary>
        ''' paymentValue is a Long that is always written. The client passes the caller's value
        ''' through unchanged, with no conversion or check.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=2)>  _
        Public paymentValue As Long
        
        ''' <summary>
        ''' The only String member here; when it is Nothing, no RRN element is sent.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=3)>  _
        Public RRN As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Assigns all four members in the same order as their Order values.
        ''' </summary>
        Public Sub New(ByVal ci As ClientInfo, ByVal ticketID As Long, ByVal paymentValue As Long, ByVal RRN As String)
            MyBase.New
            Me.ci = ci
            Me.ticketID = ticketID
            Me.paymentValue = paymentValue
            Me.RRN = RRN
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply message for the RRN variant; the plain overload reads only Body.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class getConfirmTicketByIDRRNResponse
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://ixmemex.ir/", Name:="getConfirmTicketByIDRRNResponse", Order:=0)>  _
        Public Body As getConfirmTicketByIDRRNResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As getConfirmTicketByIDRRNResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Data contract for the JSPResult of the RRN variant.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://ixmemex.ir/")>  _
    Public Class getConfirmTicketByIDRRNResponseBody
        
        ''' <summary>
        ''' Left Nothing when the reply omits the element, and returned that way to the caller.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public getConfirmTicketByIDRRNResult As JSPResult
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal getConfirmTicketByIDRRNResult As JSPResult)
            MyBase.New
            Me.getConfirmTicketByIDRRNResult = getConfirmTicketByIDRRNResult
        End Sub
    End Class
    
    ''' <summary>
    ''' Outgoing unwrapped message for ticket creation, with its Body under the getNewTicket
    ''' element.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class getNewTicketRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://ixmemex.ir/", Name:="getNewTicket", Order:=0)>  _
        Public Body As getNewTicketRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As getNewTicketRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Arguments of ticket creation, ci first and person second.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://ixmemex.ir/")>  _
    Public Class getNewTicketRequestBody
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public ci As ClientInfo
        
        ''' <summary>
        ''' Order 1 places person after ci, and with EmitDefaultValue false, a Nothing person is
        ''' left out of the XML.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public person As PersonInfo
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal ci As ClientInfo, ByVal person As PersonInfo)
            MyBase.New
            Me.ci = ci
            Me.person = person
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply message for ticket creation.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class getNewTicketResponse
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://ixmemex.ir/", Name:="getNewTicketResponse", Order:=0)>  _
        Public Body As getNewTicketResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As getNewTicketResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Data contract for the TicketInfo of ticket creation.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://ixmemex.ir/")>  _
    Public Class getNewTicketResponseBody
        
        ''' <summary>
        ''' A reply without this element leaves it Nothing, which getNewTicket then returns to its
        ''' caller.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public getNewTicketResult As TicketInfo
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Used when building a reply body directly; the client only reads the field.
        ''' </summary>
        Public Sub New(ByVal getNewTicketResult As TicketInfo)
            MyBase.New
            Me.getNewTicketResult = getNewTicketResult
        End Sub
    End Class
End Namespace
