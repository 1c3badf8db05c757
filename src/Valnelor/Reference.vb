' Declares the request and response messages for three SOAP operations: srvReq, seatReq and
' seatReserve. Every request starts with the same three fields, wbsId, user and pass, at body
' orders 0 to 2, followed by fields specific to its operation. Every response returns a single
' output string. seatReq and seatReserve both carry SrvNo and coToken at orders 3 and 4, and
' seatReserve adds seat, contact, payment and callback fields after them.
Option Strict On
Option Explicit On


Namespace Brirezo.Valnelor
    
    ''' <summary>
    ''' Wrapped request for srvReq. Its eight fields become children of an srvReq element in no
    ''' namespace, in the order given by each Order value.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperNamespace:="", WrapperName:="srvReq", IsWrapped:=true)>  _
    Public Class srvReqRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public wbsId As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=1)>  _
        Public user As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=2)>  _
        Public pass As String
        
        ''' <summary>
        ''' SoapElementAttribute with DataType integer types this element as xsd:integer under
        ''' SOAP-encoded XML serialization. The XML serializer maps that unbounded type to String,
        ''' so this field and the three after it hold digits as text, and nothing here checks them.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=3),  _
         System.Xml.Serialization.SoapElementAttribute(DataType:="integer")>  _
        Public sCityCode As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=4),  _
         System.Xml.Serialization.SoapElementAttribute(DataType:="integer")>  _
        Public dCityCode As String
        
        ''' <summary>
        ''' The date is also sent as an xsd:integer, so it has to be digit text rather than a
        ''' formatted date. This code does not define the digit layout.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=5),  _
         System.Xml.Serialization.SoapElementAttribute(DataType:="integer")>  _
        Public reqDate As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=6),  _
         System.Xml.Serialization.SoapElementAttribute(DataType:="integer")>  _
        Public reqTime As String
        
        ''' <summary>
        ''' Passenger count, another integer-typed string.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=7),  _
         System.Xml.Serialization.SoapElementAttribute(DataType:="integer")>  _
        Public passCount As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' The arguments follow wire orders 0 to 7, so callers passing them by position must keep
        ''' that order.
        ''' </summary>
        Public Sub New(ByVal wbsId As String, ByVal user As String, ByVal pass As String, ByVal sCityCode As String, ByVal dCityCode As String, ByVal reqDate As String, ByVal reqTime As String, ByVal passCount As String)
            MyBase.New
            Me.wbsId = wbsId
            Me.user = user
            Me.pass = pass
            Me.sCityCode = sCityCode
            Me.dCityCode = dCityCode
            Me.reqDate = reqDate
            Me.reqTime = reqTime
            Me.passCount = passCount
        End Sub
    End Class
    
    ''' <summary>
    ''' Response to srvReq. The wrapper is srvReqResponse, and the whole result is one output
    ''' string.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperNamespace:="", WrapperName:="srvReqResponse", IsWrapped:=true)>  _
    Public Class srvReqResponse
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public output As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal output As String)
            MyBase.New
            Me.output = output
        End Sub
    End Class
    
    ''' <summary>
    ''' Wrapped request for seatReq: the three common fields, then SrvNo and coToken, all plain
    ''' strings with no integer typing.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperNamespace:="", WrapperName:="seatReq", IsWrapped:=true)>  _
    Public Class seatReqRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public wbsId As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=1)>  _
        Public user As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=2)>  _
        Public pass As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=3)>  _
        Public SrvNo As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=4)>  _
        Public coToken As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal wbsId As String, ByVal user As String, ByVal pass As String, ByVal SrvNo As String, ByVal coToken As String)
            MyBase.New
            Me.wbsId = wbsId
            Me.user = user
            Me.pass = pass
            Me.SrvNo = SrvNo
            Me.coToken = coToken
        End Sub
    End Class
    
    ''' <summary>
    ''' Response to seatReq, returning one output string.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperNamespace:="", WrapperName:="seatReqResponse", IsWrapped:=true)>  _
    Public Class seatReqResponse
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public output As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal output As String)
            MyBase.New
            Me.output = output
        End Sub
    End Class
    
    ''' <summary>
    ''' Wrapped request for seatReserve. It is the largest message here, with eleven body members
    ''' ordered 0 to 10.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperNamespace:="", WrapperName:="seatReserve", IsWrapped:=true)>  _
    Public Class seatReserveRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public wbsId As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=1)>  _
        Public user As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=2)>  _
        Public pass As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=3)>  _
        Public SrvNo As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=4)>  _
        Public coToken As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=5)>  _
        Public seats As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=6)>  _
        Public telno As String
        
        ''' <summary>
        ''' No Name is set, so the member name is also the element name and appears on the wire as
        ''' name.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=7)>  _
        Public name As String
        
        ''' <summary>
        ''' gender and paymentType are integer-typed strings like the srvReq codes, so their values
        ''' have to be digit text.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=8),  _
         System.Xml.Serialization.SoapElementAttribute(DataType:="integer")>  _
        Public gender As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=9),  _
         System.Xml.Serialization.SoapElementAttribute(DataType:="integer")>  _
        Public paymentType As String
        
        ''' <summary>
        ''' Plain string carrying a callback URL. This code does not check its form.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=10)>  _
        Public callBackUrl As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' The parameters run in body order, from the common fields through callBackUrl.
        ''' </summary>
        Public Sub New(ByVal wbsId As String, ByVal user As String, ByVal pass As String, ByVal SrvNo As String, ByVal coToken As String, ByVal seats As String, ByVal telno As String, ByVal name As String, ByVal gender As String, ByVal paymentType As String, ByVal callBackUrl As String)
            MyBase.New
            Me.wbsId = wbsId
            Me.user = user
            Me.pass = pass
            Me.SrvNo = SrvNo
            Me.coToken = coToken
            Me.seats = seats
            Me.telno = telno
            Me.name = name
            Me.gender = gender
            Me.paymentType = paymentType
            Me.callBackUrl = callBackUrl
        End Sub
    End Class
    
    ''' <summary>
    ''' Response to seatReserve. Listing WrapperName before WrapperNamespace has no effect, because
    ''' named arguments can come in any order.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="seatReserveResponse", WrapperNamespace:="", IsWrapped:=true)>  _
    Public Class seatReserveResponse
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public output As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal output As String)
            MyBase.New
            Me.output = output
        End Sub
    End Class
End Namespace
