' A client for a SOAP payment service, built on WCF, with a typed proxy class, one
' request/response message contract pair per operation, and the SOAP-encoded result type
' billConfirm. Each of the four operations (bill, confirm, billConfirm, SendData) has two
' overloads on the client. The flattened overload copies its arguments into a new request message
' and calls the message overload through the service contract interface. That overload forwards to
' the ClientBase channel, and the flattened overload then returns the response wrapper's single
' return member. Callers build a client, call operations on it, and close it through ClientBase
' like any WCF proxy.
Option Strict On
Option Explicit On


Namespace Brirezo.TeleKish
    
    ''' <summary>
    ''' Result type shared by the confirm and billConfirm operations, serialized with SOAP encoding
    ''' (SoapType) rather than as a plain literal element. Each setter stores the new value before
    ''' it raises PropertyChanged, so a handler that reads the property back sees the updated value.
    ''' The event fires on every set, including one that assigns the value already stored, and a
    ''' deserializer that fills the object through the setters also raises it.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3062.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.SoapTypeAttribute([Namespace]:="http://my.telekish.ir/soap/telekishPaymentService")>  _
    Public Class billConfirm
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Until it is set, this backing field and the three below hold their type defaults: False,
        ''' False, Nothing and 0.
        ''' </summary>
        Private accessField As Boolean
        
        Private statusField As Boolean
        
        Private subscriberField As String
        
        Private amountField As Long
        
        Public Property access() As Boolean
            Get
                Return Me.accessField
            End Get
            Set
                Me.accessField = value
                ' The name passed here must match the property name exactly, because binding code
                ' uses it to decide which property to re-read; renaming the property without this
                ' string leaves listeners refreshing nothing.
                Me.RaisePropertyChanged("access")
            End Set
        End Property
        
        Public Property status() As Boolean
            Get
                Return Me.statusField
            End Get
            Set
                Me.statusField = value
                Me.RaisePropertyChanged("status")
            End Set
        End Property
        
        ''' <summary>
        ''' The subscriber is a String here, while the request messages send subscriber as Long, so
        ''' any conversion between the two is left to the caller.
        ''' </summary>
        Public Property subscriber() As String
            Get
                Return Me.subscriberField
            End Get
            Set
                Me.subscriberField = value
                Me.RaisePropertyChanged("subscriber")
            End Set
        End Property
        
        Public Property amount() As Long
            Get
                Return Me.amountField
            End Get
            Set
                Me.amountField = value
                Me.RaisePropertyChanged("amount")
            End Set
        End Property
        
        ''' <summary>
        ''' In VB the compiler-declared backing field for this event is PropertyChangedEvent, which
        ''' RaisePropertyChanged reads directly.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Protected, so a subclass can raise notifications for properties it adds.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' The handler list is copied to a local first, so a handler removed on another thread
            ' between the test and the call cannot leave a Nothing delegate to be invoked.
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            ' Is binds tighter than Not in VB, so this reads as Not (propertyChanged Is Nothing),
            ' and the event is raised only when at least one handler is attached.
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    ''' <summary>
    ''' Wrapped request message for the bill operation: the body is one element named by
    ''' WrapperName, and the fields below become its children. The empty Namespace makes those
    ''' children unqualified, and Order fixes their sequence on the wire, so changing either alters
    ''' what the service receives.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="bill", WrapperNamespace:="https://my.telekish.ir/paymentService?wsdl", IsWrapped:=true)>  _
    Public Class billRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=0)>  _
        Public token As String
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=1)>  _
        Public subscriber As Long
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=2)>  _
        Public midTerm As Boolean
        
        ''' <summary>
        ''' The parameterless constructor leaves token as Nothing, subscriber as 0 and midTerm as
        ''' False; the flattened client overload uses it and then assigns each field.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub
        
        Public Sub New(ByVal token As String, ByVal subscriber As Long, ByVal midTerm As Boolean)
            MyBase.New()
            Me.token = token
            Me.subscriber = subscriber
            Me.midTerm = midTerm
        End Sub
    End Class
    
    ''' <summary>
    ''' Response to bill; its only body member is named return, which the brackets escape because
    ''' Return is a VB keyword.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="billResponse", WrapperNamespace:="https://my.telekish.ir/paymentService?wsdl", IsWrapped:=true)>  _
    Public Class billResponse
        
        ''' <summary>
        ''' billInfo is passed through as is: the client's flattened bill overload hands this object
        ''' straight back to its caller.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=0)>  _
        Public [return] As billInfo
        
        Public Sub New()
            MyBase.New()
        End Sub
        
        Public Sub New(ByVal [return] As billInfo)
            MyBase.New()
            Me.[return] = [return]
        End Sub
    End Class
    
    ''' <summary>
    ''' Request for the confirm operation, with six ordered body members from token (Order 0)
    ''' through terminal (Order 5); amount, period and terminal are sent as 64-bit integers,
    ''' reference as a string.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="confirm", WrapperNamespace:="https://my.telekish.ir/paymentService?wsdl", IsWrapped:=true)>  _
    Public Class confirmRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=0)>  _
        Public token As String
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=1)>  _
        Public subscriber As Long
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=2)>  _
        Public amount As Long
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=3)>  _
        Public period As Long
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=4)>  _
        Public reference As String
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=5)>  _
        Public terminal As Long
        
        Public Sub New()
            MyBase.New()
        End Sub
        
        Public Sub New(ByVal token As String, ByVal subscriber As Long, ByVal amount As Long, ByVal period As Long, ByVal reference As String, ByVal terminal As Long)
            MyBase.New()
            Me.token = token
            Me.subscriber = subscriber
            Me.amount = amount
            Me.period = period
            Me.reference = reference
            Me.terminal = terminal
        End Sub
    End Class
    
    ''' <summary>
    ''' Response to confirm, carrying a billConfirm result whose access, status, subscriber and
    ''' amount values come from the service.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="confirmResponse", WrapperNamespace:="https://my.telekish.ir/paymentService?wsdl", IsWrapped:=true)>  _
    Public Class confirmResponse
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=0)>  _
        Public [return] As billConfirm
        
        Public Sub New()
            MyBase.New()
        End Sub
        
        Public Sub New(ByVal [return] As billConfirm)
            MyBase.New()
            Me.[return] = [return]
        End Sub
    End Class
    
    ''' <summary>
    ''' Request for the billConfirm operation. The wrapper element shares its name with the
    ''' billConfirm result class, but the two are separate: this class is the outgoing body, and the
    ''' class holds the reply. Unlike confirm, it identifies the payment by billId and paymentId
    ''' instead of subscriber, amount and period.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="billConfirm", WrapperNamespace:="https://my.telekish.ir/paymentService?wsdl", IsWrapped:=true)>  _
    Public Class billConfirmRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=0)>  _
        Public token As String
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=1)>  _
        Public billId As Long
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=2)>  _
        Public paymentId As Long
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=3)>  _
        Public reference As String
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=4)>  _
        Public terminal As Long
        
        Public Sub New()
            MyBase.New()
        End Sub
        
        Public Sub New(ByVal token As String, ByVal billId As Long, ByVal paymentId As Long, ByVal reference As String, ByVal terminal As Long)
            MyBase.New()
            Me.token = token
            Me.billId = billId
            Me.paymentId = paymentId
            Me.reference = reference
            Me.terminal = terminal
        End Sub
    End Class
    
    ''' <summary>
    ''' Response to billConfirm; it uses the same billConfirm result type as confirmResponse, so
    ''' both confirmation paths yield an object of identical shape.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="billConfirmResponse", WrapperNamespace:="https://my.telekish.ir/paymentService?wsdl", IsWrapped:=true)>  _
    Public Class billConfirmResponse
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=0)>  _
        Public [return] As billConfirm
        
        Public Sub New()
            MyBase.New()
        End Sub
        
        Public Sub New(ByVal [return] As billConfirm)
            MyBase.New()
            Me.[return] = [return]
        End Sub
    End Class
    
    ''' <summary>
    ''' Request for SendData: credentials travel as username and password in the message body
    ''' instead of a token. Every member except kind is a String, including billId and PayId, which
    ''' other requests send as Long, and txnDateTime, whose format is whatever the caller supplies.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="SendData", WrapperNamespace:="https://my.telekish.ir/paymentService?wsdl", IsWrapped:=true)>  _
    Public Class SendDataRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=0)>  _
        Public username As String
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=1)>  _
        Public password As String
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=2)>  _
        Public billId As String
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=3)>  _
        Public PayId As String
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=4)>  _
        Public rrn As String
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=5)>  _
        Public kind As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=6)>  _
        Public txnDateTime As String
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=7)>  _
        Public bankId As String
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=8)>  _
        Public additionalData As String
        
        ''' <summary>
        ''' Fields start as Nothing and kind as 0 until assigned.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub
        
        Public Sub New(ByVal username As String, ByVal password As String, ByVal billId As String, ByVal PayId As String, ByVal rrn As String, ByVal kind As Integer, ByVal txnDateTime As String, ByVal bankId As String, ByVal additionalData As String)
            MyBase.New()
            Me.username = username
            Me.password = password
            Me.billId = billId
            Me.PayId = PayId
            Me.rrn = rrn
            Me.kind = kind
            Me.txnDateTime = txnDateTime
            Me.bankId = bankId
            Me.additionalData = additionalData
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="SendDataResponse", WrapperNamespace:="https://my.telekish.ir/paymentService?wsdl", IsWrapped:=true)>  _
    Public Class SendDataResponse
        
        ''' <summary>
        ''' SendData returns a bare 64-bit integer rather than a structured object; the code gives
        ''' no meaning to particular values.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=0)>  _
        Public [return] As Long
        
        Public Sub New()
            MyBase.New()
        End Sub
        
        Public Sub New(ByVal [return] As Long)
            MyBase.New()
            Me.[return] = [return]
        End Sub
    End Class
    
    ''' <summary>
    ''' Typed proxy: ClientBase owns the channel to the endpoint and its open, close and abort
    ''' lifecycle, and this class adds one pair of methods per service operation. Instances follow
    ''' the usual ClientBase rules, so a channel that has faulted cannot be reused and needs a new
    ''' client.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class telekishPaymentServicePortTypeClient
        Inherits System.ServiceModel.ClientBase(Of Brirezo.TeleKish.telekishPaymentServicePortType)
        Implements Brirezo.TeleKish.telekishPaymentServicePortType
        
        ''' <summary>
        ''' Takes the endpoint from configuration; this works only when configuration defines one
        ''' endpoint for the contract, because ClientBase cannot choose among several.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Selects a named endpoint element from configuration, using its binding and address.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub
        
        ''' <summary>
        ''' Uses the named configuration's binding but replaces its address with the one given here.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Needs no configuration at all: binding and address are supplied in code.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Message-contract overload, the actual implementation of the interface member. Channel is
        ''' opened on first use if it is not open yet, and SOAP faults or transport failures come
        ''' back as exceptions from this call.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function bill(ByVal request As Brirezo.TeleKish.billRequest) As Brirezo.TeleKish.billResponse Implements Brirezo.TeleKish.telekishPaymentServicePortType.bill
            Return MyBase.Channel.bill(request)
        End Function
        
        ''' <summary>
        ''' Flattened overload: for example, bill("t", 42, True) builds a billRequest with token
        ''' "t", subscriber 42 and midTerm True, sends it, and returns the billInfo from the
        ''' response's return member.
        ''' </summary>
        Public Function bill(ByVal token As String, ByVal subscriber As Long, ByVal midTerm As Boolean) As Brirezo.TeleKish.billInfo
            Dim inValue As Brirezo.TeleKish.billRequest = New Brirezo.TeleKish.billRequest()
            inValue.token = token
            inValue.subscriber = subscriber
            inValue.midTerm = midTerm
            ' Casting Me to the interface makes the call resolve to the message overload above
            ' rather than to this same-named flattened method, so every call goes through one
            ' channel path.
            Dim retVal As Brirezo.TeleKish.billResponse = CType(Me,telekishPaymentServicePortType).bill(inValue)
            Return retVal.[return]
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function confirm(ByVal request As Brirezo.TeleKish.confirmRequest) As Brirezo.TeleKish.confirmResponse Implements Brirezo.TeleKish.telekishPaymentServicePortType.confirm
            Return MyBase.Channel.confirm(request)
        End Function
        
        ''' <summary>
        ''' Copies its six arguments into a confirmRequest in the same order as the message's Order
        ''' values, sends it, and unwraps the billConfirm result.
        ''' </summary>
        Public Function confirm(ByVal token As String, ByVal subscriber As Long, ByVal amount As Long, ByVal period As Long, ByVal reference As String, ByVal terminal As Long) As Brirezo.TeleKish.billConfirm
            Dim inValue As Brirezo.TeleKish.confirmRequest = New Brirezo.TeleKish.confirmRequest()
            inValue.token = token
            inValue.subscriber = subscriber
            inValue.amount = amount
            inValue.period = period
            inValue.reference = reference
            inValue.terminal = terminal
            Dim retVal As Brirezo.TeleKish.confirmResponse = CType(Me,telekishPaymentServicePortType).confirm(inValue)
            Return retVal.[return]
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function billConfirm(ByVal request As Brirezo.TeleKish.billConfirmRequest) As Brirezo.TeleKish.billConfirmResponse Implements Brirezo.TeleKish.telekishPaymentServicePortType.billConfirm
            Return MyBase.Channel.billConfirm(request)
        End Function
        
        ''' <summary>
        ''' Same pattern for billConfirm: five arguments become a billConfirmRequest, and the
        ''' returned billConfirmResponse is reduced to its billConfirm result.
        ''' </summary>
        Public Function billConfirm(ByVal token As String, ByVal billId As Long, ByVal paymentId As Long, ByVal reference As String, ByVal terminal As Long) As Brirezo.TeleKish.billConfirm
            Dim inValue As Brirezo.TeleKish.billConfirmRequest = New Brirezo.TeleKish.billConfirmRequest()
            inValue.token = token
            inValue.billId = billId
            inValue.paymentId = paymentId
            inValue.reference = reference
            inValue.terminal = terminal
            Dim retVal As Brirezo.TeleKish.billConfirmResponse = CType(Me,telekishPaymentServicePortType).billConfirm(inValue)
            Return retVal.[return]
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function SendData(ByVal request As Brirezo.TeleKish.SendDataRequest) As Brirezo.TeleKish.SendDataResponse Implements Brirezo.TeleKish.telekishPaymentServicePortType.SendData
            Return MyBase.Channel.SendData(request)
        End Function
        
        ''' <summary>
        ''' Builds a SendDataRequest from nine arguments that map one to one onto its members, then
        ''' returns only the Long from the response, so callers never see the SendDataResponse
        ''' wrapper.
        ''' </summary>
        Public Function SendData(ByVal username As String, ByVal password As String, ByVal billId As String, ByVal PayId As String, ByVal rrn As String, ByVal kind As Integer, ByVal txnDateTime As String, ByVal bankId As String, ByVal additionalData As String) As Long
            Dim inValue As Brirezo.TeleKish.SendDataRequest = New Brirezo.TeleKish.SendDataRequest()
            inValue.username = username
            inValue.password = password
            inValue.billId = billId
            inValue.PayId = PayId
            inValue.rrn = rrn
            inValue.kind = kind
            inValue.txnDateTime = txnDateTime
            inValue.bankId = bankId
            inValue.additionalData = additionalData
            Dim retVal As Brirezo.TeleKish.SendDataResponse = CType(Me,telekishPaymentServicePortType).SendData(inValue)
            Return retVal.[return]
        End Function
    End Class
    
End Namespace
