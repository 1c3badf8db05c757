' Provides the SOAP client for a turn service with three operations, RequestTurn,
' RequestTurnWithServiceType and BranchStatus, each keyed by a branch code. Every message here is
' an unwrapped message contract. Its single body member names the operation element and holds a
' data-contract body class that carries the real fields. A call passes through three layers. The
' client's string method creates the body and places it in the message. It then calls the
' message-level method through the service interface, which sends the message over the ClientBase
' channel. Finally it reads the Result field from the reply body. All elements share one XML
' namespace, and every field is a string.
Option Strict On
Option Explicit On

Namespace Brirezo.TALLETRA
    
    ''' <summary>
    ''' Request message for RequestTurn. IsWrapped false means no extra wrapper element is added, so
    ''' the Body member itself becomes the RequestTurn element.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class RequestTurnRequest
        
        ''' <summary>
        ''' Name fixes the XML element as RequestTurn in the service namespace, whatever the member
        ''' is called. Order 0 makes it the first and only body part.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=0, Name:="RequestTurn")>  _
        Public Body As RequestTurnRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As RequestTurnRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Fields of the RequestTurn element. The data contract serializer writes them in the same
    ''' namespace as the message element.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Namespace:="http://tempuri.org/")>  _
    Public Class RequestTurnRequestBody
        
        ''' <summary>
        ''' EmitDefaultValue false means a Nothing BranchCode is left out of the XML entirely rather
        ''' than sent as a nil element. The service then sees a missing child instead of an empty
        ''' one.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=0, EmitDefaultValue:=false)>  _
        Public BranchCode As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal BranchCode As String)
            MyBase.New
            Me.BranchCode = BranchCode
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply message for RequestTurn. Its RequestTurnResponse body element is read into a
    ''' RequestTurnResponseBody.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class RequestTurnResponse
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=0, Name:="RequestTurnResponse")>  _
        Public Body As RequestTurnResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As RequestTurnResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Request message for RequestTurnWithServiceType. It is built like RequestTurnRequest but
    ''' names its element RequestTurnWithServiceType.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class RequestTurnWithServiceTypeRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=0, Name:="RequestTurnWithServiceType")>  _
        Public Body As RequestTurnWithServiceTypeRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As RequestTurnWithServiceTypeRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Fields for a turn request that also names a service type.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Namespace:="http://tempuri.org/")>  _
    Public Class RequestTurnWithServiceTypeRequestBody
        
        ''' <summary>
        ''' Order 0 puts BranchCode before ServiceType. The data contract serializer expects members
        ''' in this order when reading, so swapping the Order values would change the wire format.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=0, EmitDefaultValue:=false)>  _
        Public BranchCode As String
        
        ''' <summary>
        ''' Like BranchCode, this field is left out of the XML when it is Nothing. The two fields
        ''' are independent, so either one can be missing.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=1, EmitDefaultValue:=false)>  _
        Public ServiceType As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Sets both fields, with the argument order matching the element order on the wire.
        ''' </summary>
        Public Sub New(ByVal BranchCode As String, ByVal ServiceType As String)
            MyBase.New
            Me.BranchCode = BranchCode
            Me.ServiceType = ServiceType
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply message for RequestTurnWithServiceType, holding its result body.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class RequestTurnWithServiceTypeResponse
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=0, Name:="RequestTurnWithServiceTypeResponse")>  _
        Public Body As RequestTurnWithServiceTypeResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As RequestTurnWithServiceTypeResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Request message for BranchStatus, carrying a BranchStatusRequestBody as the BranchStatus
    ''' element.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class BranchStatusRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=0, Name:="BranchStatus")>  _
        Public Body As BranchStatusRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As BranchStatusRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Client proxy for the SOAP port. ClientBase supplies the channel, and each operation is
    ''' exposed both as a message-level interface member and as a string method.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class WebServiceTALLETRASoapClient
        Inherits System.ServiceModel.ClientBase(Of Brirezo.TALLETRA.WebServiceTALLETRASoap)
        Implements Brirezo.TALLETRA.WebServiceTALLETRASoap
        
        ''' <summary>
        ''' Uses the single endpoint configured for this contract. ClientBase throws if it finds no
        ''' such endpoint, or more than one.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Selects a named endpoint from configuration.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub
        
        ''' <summary>
        ''' Keeps the binding from the named configuration entry but sends to the given address
        ''' string.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Configures the client entirely in code, with no configuration lookup.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Message-level RequestTurn, bound to the interface under a different name so the string
        ''' method can use the name RequestTurn. It passes the message to the channel untouched.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function TALLETRA_WebServiceTALLETRASoap_RequestTurn(ByVal request As Brirezo.TALLETRA.RequestTurnRequest) As Brirezo.TALLETRA.RequestTurnResponse Implements Brirezo.TALLETRA.WebServiceTALLETRASoap.RequestTurn
            Return MyBase.Channel.RequestTurn(request)
        End Function
        
        ''' <summary>
        ''' Builds the message in a fixed order: the message object, then its Body, then the body's
        ''' BranchCode. Body starts as Nothing, so setting BranchCode before creating Body would
        ''' fail.
        ''' </summary>
        Public Function RequestTurn(ByVal BranchCode As String) As String
            Dim inValue As Brirezo.TALLETRA.RequestTurnRequest = New Brirezo.TALLETRA.RequestTurnRequest()
            inValue.Body = New Brirezo.TALLETRA.RequestTurnRequestBody()
            inValue.Body.BranchCode = BranchCode
            ' The cast routes the call through the interface to the message-level method above,
            ' not back into this overload.
            Dim retVal As Brirezo.TALLETRA.RequestTurnResponse = CType(Me,Brirezo.TALLETRA.WebServiceTALLETRASoap).RequestTurn(inValue)
            ' The string comes from RequestTurnResult in the reply body. EmitDefaultValue false
            ' lets the service omit that element, and a reply body without it yields Nothing.
            Return retVal.Body.RequestTurnResult
        End Function
        
        ''' <summary>
        ''' This message-level method shares the name RequestTurnWithServiceType with the string
        ''' method below. They can coexist as overloads because one takes a message object and the
        ''' other takes two strings.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function RequestTurnWithServiceType(ByVal request As Brirezo.TALLETRA.RequestTurnWithServiceTypeRequest) As Brirezo.TALLETRA.RequestTurnWithServiceTypeResponse Implements Brirezo.TALLETRA.WebServiceTALLETRASoap.RequestTurnWithServiceType
            Return MyBase.Channel.RequestTurnWithServiceType(request)
        End Function
        
        ''' <summary>
        ''' Both arguments go into the same body. Either may be Nothing, in which case that element
        ''' is left out of the request.
        ''' </summary>
        Public Function RequestTurnWithServiceType(ByVal BranchCode As String, ByVal ServiceType As String) As String
            Dim inValue As Brirezo.TALLETRA.RequestTurnWithServiceTypeRequest = New Brirezo.TALLETRA.RequestTurnWithServiceTypeRequest()
            inValue.Body = New Brirezo.TALLETRA.RequestTurnWithServiceTypeRequestBody()
            inValue.Body.BranchCode = BranchCode
            inValue.Body.ServiceType = ServiceType
            ' The interface cast selects the message overload, so the call reaches the channel
            ' rather than this method again.
            Dim retVal As Brirezo.TALLETRA.RequestTurnWithServiceTypeResponse = CType(Me,Brirezo.TALLETRA.WebServiceTALLETRASoap).RequestTurnWithServiceType(inValue)
            Return retVal.Body.RequestTurnWithServiceTypeResult
        End Function
        
        ''' <summary>
        ''' Forwards BranchStatus messages to the channel without changing them.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function TALLETRA_WebServiceTALLETRASoap_BranchStatus(ByVal request As Brirezo.TALLETRA.BranchStatusRequest) As Brirezo.TALLETRA.BranchStatusResponse Implements Brirezo.TALLETRA.WebServiceTALLETRASoap.BranchStatus
            Return MyBase.Channel.BranchStatus(request)
        End Function
        
        ''' <summary>
        ''' Follows the same create, fill, call and unwrap steps as RequestTurn, and returns
        ''' BranchStatusResult from the reply.
        ''' </summary>
        Public Function BranchStatus(ByVal BranchCode As String) As String
            Dim inValue As Brirezo.TALLETRA.BranchStatusRequest = New Brirezo.TALLETRA.BranchStatusRequest()
            inValue.Body = New Brirezo.TALLETRA.BranchStatusRequestBody()
            inValue.Body.BranchCode = BranchCode
            Dim retVal As Brirezo.TALLETRA.BranchStatusResponse = CType(Me,Brirezo.TALLETRA.WebServiceTALLETRASoap).BranchStatus(inValue)
            Return retVal.Body.BranchStatusResult
        End Function
    End Class
    
    ''' <summary>
    ''' Body of the RequestTurn reply. Its one field holds the result text.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Namespace:="http://tempuri.org/")>  _
    Public Class RequestTurnResponseBody
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=0, EmitDefaultValue:=false)>  _
        Public RequestTurnResult As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal RequestTurnResult As String)
            MyBase.New
            Me.RequestTurnResult = RequestTurnResult
        End Sub
    End Class
    
    ''' <summary>
    ''' Body of the RequestTurnWithServiceType reply. Its one field is read by the string-level
    ''' RequestTurnWithServiceType.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Namespace:="http://tempuri.org/")>  _
    Public Class RequestTurnWithServiceTypeResponseBody
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=0, EmitDefaultValue:=false)>  _
        Public RequestTurnWithServiceTypeResult As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal RequestTurnWithServiceTypeResult As String)
            MyBase.New
            Me.RequestTurnWithServiceTypeResult = RequestTurnWithServiceTypeResult
        End Sub
    End Class
    
    ''' <summary>
    ''' Fields of the BranchStatus request element. Only the branch code is sent.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Namespace:="http://tempuri.org/")>  _
    Public Class BranchStatusRequestBody
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=0, EmitDefaultValue:=false)>  _
        Public BranchCode As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal BranchCode As String)
            MyBase.New
            Me.BranchCode = BranchCode
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply message for BranchStatus, unwrapped like the others, with its body element named
    ''' BranchStatusResponse.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class BranchStatusResponse
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=0, Name:="BranchStatusResponse")>  _
        Public Body As BranchStatusResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As BranchStatusResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Body of the BranchStatus reply.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Namespace:="http://tempuri.org/")>  _
    Public Class BranchStatusResponseBody
        
        ''' <summary>
        ''' Status text read by BranchStatus. It is Nothing when the service leaves the element out.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=0, EmitDefaultValue:=false)>  _
        Public BranchStatusResult As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal BranchStatusResult As String)
            MyBase.New
            Me.BranchStatusResult = BranchStatusResult
        End Sub
    End Class
End Namespace
