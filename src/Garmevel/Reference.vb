' Defines the SOAP message shapes and the client proxy for a ticket-sale service with five
' operations: GetDestinations, CheckNationalId, SearchTravel, ReserveTicket and VerifyTicket. Each
' request and response class is a wrapped message contract with at most one string field. Every
' payload therefore travels as a single text element inside an element named after the operation.
' For each operation the client class offers two layers. A message-level method forwards to the
' channel that ClientBase supplies. A string-level method builds the request message, calls the
' message-level method through the service interface, and returns the response's return field.
Option Strict On
Option Explicit On


Namespace Brirezo.Garmevel
    
    ''' <summary>
    ''' Response to GetDestinations. Because IsWrapped is true, the body is one element named
    ''' GetDestinationsResponse in no namespace, and its single child holds the returned text.
    ''' </summary>
    <System.ServiceModel.MessageContractAttribute(WrapperNamespace:="", WrapperName:="GetDestinationsResponse", IsWrapped:=true),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Public Class GetDestinationsResponse
        
        ''' <summary>
        ''' The brackets escape the Visual Basic keyword Return, so the XML child element is named
        ''' return. Order 0 places it first, and an empty Namespace leaves it unqualified.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public [return] As String
        
        ''' <summary>
        ''' The serializer uses this parameterless constructor to create an empty instance before it
        ''' fills the field from the incoming message.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Sets the single body field. The parameter shadows the field, which is why the assignment
        ''' needs the Me qualifier.
        ''' </summary>
        Public Sub New(ByVal [return] As String)
            MyBase.New
            Me.[return] = [return]
        End Sub
    End Class
    
    ''' <summary>
    ''' Response to CheckNationalId, shaped like GetDestinationsResponse: one unqualified return
    ''' element inside a CheckNationalIdResponse wrapper.
    ''' </summary>
    <System.ServiceModel.MessageContractAttribute(WrapperNamespace:="", WrapperName:="CheckNationalIdResponse", IsWrapped:=true),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Public Class CheckNationalIdResponse
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public [return] As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal [return] As String)
            MyBase.New
            Me.[return] = [return]
        End Sub
    End Class
    
    ''' <summary>
    ''' Response to SearchTravel. The service's result arrives as one string in the return element,
    ''' and any structure inside that string is left for the caller to parse.
    ''' </summary>
    <System.ServiceModel.MessageContractAttribute(WrapperNamespace:="", WrapperName:="SearchTravelResponse", IsWrapped:=true),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Public Class SearchTravelResponse
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public [return] As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal [return] As String)
            MyBase.New
            Me.[return] = [return]
        End Sub
    End Class
    
    ''' <summary>
    ''' Request for ReserveTicket. WrapperName sets the XML name separately from the class name, so
    ''' the wrapper element is ReserveTicket rather than ReserveTicketRequest, and renaming the
    ''' class does not change the message.
    ''' </summary>
    <System.ServiceModel.MessageContractAttribute(WrapperNamespace:="", WrapperName:="ReserveTicket", IsWrapped:=true),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Public Class ReserveTicketRequest
        
        ''' <summary>
        ''' Reservation details travel as one opaque string. Nothing here checks its content, so the
        ''' caller must build whatever format the service expects.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public ObjReserveTicket As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal ObjReserveTicket As String)
            MyBase.New
            Me.ObjReserveTicket = ObjReserveTicket
        End Sub
    End Class
    
    ''' <summary>
    ''' Response to ReserveTicket, with the service's answer in a single return string.
    ''' </summary>
    <System.ServiceModel.MessageContractAttribute(WrapperNamespace:="", WrapperName:="ReserveTicketResponse", IsWrapped:=true),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Public Class ReserveTicketResponse
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public [return] As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal [return] As String)
            MyBase.New
            Me.[return] = [return]
        End Sub
    End Class
    
    ''' <summary>
    ''' Request for VerifyTicket, wrapped in an element named VerifyTicket and carrying one string
    ''' field.
    ''' </summary>
    <System.ServiceModel.MessageContractAttribute(WrapperNamespace:="", WrapperName:="VerifyTicket", IsWrapped:=true),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Public Class VerifyTicketRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public ObjVerifyTicket As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal ObjVerifyTicket As String)
            MyBase.New
            Me.ObjVerifyTicket = ObjVerifyTicket
        End Sub
    End Class
    
    ''' <summary>
    ''' Client proxy for the sale port type. ClientBase creates and caches the channel from the
    ''' binding and address given to a constructor, so one instance can serve several calls. Once
    ''' its channel has faulted, the instance cannot be reused.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class renleliaPortServiceSalePortTypeClient
        Inherits System.ServiceModel.ClientBase(Of Brirezo.Garmevel.renleliaPortServiceSalePortType)
        Implements Brirezo.Garmevel.renleliaPortServiceSalePortType
        
        ''' <summary>
        ''' Uses the single endpoint configured for this contract in the application configuration.
        ''' ClientBase throws if it finds no matching endpoint, or more than one.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Selects a named endpoint from configuration, which is needed when several endpoints
        ''' share this contract.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub
        
        ''' <summary>
        ''' Takes the binding settings from the named configuration entry but replaces its address
        ''' with the given URI string.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Builds the client entirely in code, with no lookup in the configuration file.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Message-level implementation of the interface operation. It hands the request straight
        ''' to the channel, which serializes it, sends it and deserializes the reply.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetDestinations(ByVal request As Brirezo.Garmevel.GetDestinationsRequest) As Brirezo.Garmevel.GetDestinationsResponse Implements Brirezo.Garmevel.renleliaPortServiceSalePortType.GetDestinations
            Return MyBase.Channel.GetDestinations(request)
        End Function
        
        ''' <summary>
        ''' String-level overload. GetDestinations takes no input, so the request message is sent
        ''' empty and only the return text of the reply is passed back.
        ''' </summary>
        Public Function GetDestinations() As String
            Dim inValue As Brirezo.Garmevel.GetDestinationsRequest = New Brirezo.Garmevel.GetDestinationsRequest()
            ' The two methods differ in parameters, so casting Me to the interface dispatches to
            ' the message-level method above instead of recursing into this overload.
            Dim retVal As Brirezo.Garmevel.GetDestinationsResponse = CType(Me,Brirezo.Garmevel.renleliaPortServiceSalePortType).GetDestinations(inValue)
            Return retVal.[return]
        End Function
        
        ''' <summary>
        ''' Implements binds this differently named function to the interface's CheckNationalId,
        ''' which leaves the name CheckNationalId free for the string-level method below.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function Garmevel_renleliaPortServiceSalePortType_CheckNationalId(ByVal request As Brirezo.Garmevel.CheckNationalIdRequest) As Brirezo.Garmevel.CheckNationalIdResponse Implements Brirezo.Garmevel.renleliaPortServiceSalePortType.CheckNationalId
            Return MyBase.Channel.CheckNationalId(request)
        End Function
        
        ''' <summary>
        ''' Puts NationalCode into a CheckNationalIdRequest, calls through the interface and returns
        ''' the reply's return text unchanged. A Nothing argument is passed on as it is.
        ''' </summary>
        Public Function CheckNationalId(ByVal NationalCode As String) As String
            Dim inValue As Brirezo.Garmevel.CheckNationalIdRequest = New Brirezo.Garmevel.CheckNationalIdRequest()
            inValue.NationalCode = NationalCode
            ' If the reply has no return element, the field stays Nothing, and this method returns
            ' Nothing.
            Dim retVal As Brirezo.Garmevel.CheckNationalIdResponse = CType(Me,Brirezo.Garmevel.renleliaPortServiceSalePortType).CheckNationalId(inValue)
            Return retVal.[return]
        End Function
        
        ''' <summary>
        ''' Forwards SearchTravel messages to the channel. The string-level SearchTravel below
        ''' reaches this method through the interface cast.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function Garmevel_renleliaPortServiceSalePortType_SearchTravel(ByVal request As Brirezo.Garmevel.SearchTravelRequest) As Brirezo.Garmevel.SearchTravelResponse Implements Brirezo.Garmevel.renleliaPortServiceSalePortType.SearchTravel
            Return MyBase.Channel.SearchTravel(request)
        End Function
        
        ''' <summary>
        ''' Sends the search criteria string as ObjcmnSearch and returns the service's result
        ''' string.
        ''' </summary>
        Public Function SearchTravel(ByVal ObjcmnSearch As String) As String
            Dim inValue As Brirezo.Garmevel.SearchTravelRequest = New Brirezo.Garmevel.SearchTravelRequest()
            inValue.ObjcmnSearch = ObjcmnSearch
            Dim retVal As Brirezo.Garmevel.SearchTravelResponse = CType(Me,Brirezo.Garmevel.renleliaPortServiceSalePortType).SearchTravel(inValue)
            Return retVal.[return]
        End Function
        
        ''' <summary>
        ''' Forwards ReserveTicket messages to the channel without changing them.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function Garmevel_renleliaPortServiceSalePortType_ReserveTicket(ByVal request As Brirezo.Garmevel.ReserveTicketRequest) As Brirezo.Garmevel.ReserveTicketResponse Implements Brirezo.Garmevel.renleliaPortServiceSalePortType.ReserveTicket
            Return MyBase.Channel.ReserveTicket(request)
        End Function
        
        ''' <summary>
        ''' Follows the same build, call and unwrap steps as the other string-level methods, with
        ''' ObjReserveTicket as the only body field.
        ''' </summary>
        Public Function ReserveTicket(ByVal ObjReserveTicket As String) As String
            Dim inValue As Brirezo.Garmevel.ReserveTicketRequest = New Brirezo.Garmevel.ReserveTicketRequest()
            inValue.ObjReserveTicket = ObjReserveTicket
            Dim retVal As Brirezo.Garmevel.ReserveTicketResponse = CType(Me,Brirezo.Garmevel.renleliaPortServiceSalePortType).ReserveTicket(inValue)
            Return retVal.[return]
        End Function
        
        ''' <summary>
        ''' Forwards VerifyTicket messages to the channel without changing them.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function Garmevel_renleliaPortServiceSalePortType_VerifyTicket(ByVal request As Brirezo.Garmevel.VerifyTicketRequest) As Brirezo.Garmevel.VerifyTicketResponse Implements Brirezo.Garmevel.renleliaPortServiceSalePortType.VerifyTicket
            Return MyBase.Channel.VerifyTicket(request)
        End Function
        
        ''' <summary>
        ''' Sends ObjVerifyTicket and returns the return field of the reply.
        ''' </summary>
        Public Function VerifyTicket(ByVal ObjVerifyTicket As String) As String
            Dim inValue As Brirezo.Garmevel.VerifyTicketRequest = New Brirezo.Garmevel.VerifyTicketRequest()
            inValue.ObjVerifyTicket = ObjVerifyTicket
            Dim retVal As Brirezo.Garmevel.VerifyTicketResponse = CType(Me,Brirezo.Garmevel.renleliaPortServiceSalePortType).VerifyTicket(inValue)
            Return retVal.[return]
        End Function
    End Class
    
    ''' <summary>
    ''' Request for GetDestinations. It has no body members, so the wrapped message is an empty
    ''' GetDestinations element.
    ''' </summary>
    <System.ServiceModel.MessageContractAttribute(WrapperNamespace:="", WrapperName:="GetDestinations", IsWrapped:=true),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Public Class GetDestinationsRequest
        
        Public Sub New()
            MyBase.New
        End Sub
    End Class
    
    ''' <summary>
    ''' Request for CheckNationalId. Its one unqualified child element is NationalCode.
    ''' </summary>
    <System.ServiceModel.MessageContractAttribute(WrapperNamespace:="", WrapperName:="CheckNationalId", IsWrapped:=true),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Public Class CheckNationalIdRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public NationalCode As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal NationalCode As String)
            MyBase.New
            Me.NationalCode = NationalCode
        End Sub
    End Class
    
    ''' <summary>
    ''' Request for SearchTravel, carrying the search criteria in ObjcmnSearch.
    ''' </summary>
    <System.ServiceModel.MessageContractAttribute(WrapperNamespace:="", WrapperName:="SearchTravel", IsWrapped:=true),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Public Class SearchTravelRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public ObjcmnSearch As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal ObjcmnSearch As String)
            MyBase.New
            Me.ObjcmnSearch = ObjcmnSearch
        End Sub
    End Class
    
    ''' <summary>
    ''' Response to VerifyTicket, returning one string in the return element.
    ''' </summary>
    <System.ServiceModel.MessageContractAttribute(WrapperNamespace:="", WrapperName:="VerifyTicketResponse", IsWrapped:=true),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Public Class VerifyTicketResponse
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public [return] As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal [return] As String)
            MyBase.New
            Me.[return] = [return]
        End Sub
    End Class
End Namespace
