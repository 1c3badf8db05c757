Namespace Brirezo.Valnelor
    
    ''' <summary>
    ''' Wrapped request for the saleVerify operation. IsWrapped puts the six fields inside one
    ''' saleVerify element with no namespace, and the service matches that wrapper name, not the
    ''' class name. DebuggerStepThrough makes the debugger skip these members. EditorBrowsable
    ''' Advanced can hide the type from IntelliSense lists.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="saleVerify", WrapperNamespace:="", IsWrapped:=true)>  _
    Public Class saleVerifyRequest
        
        ''' <summary>
        ''' Namespace:="" leaves each child element unqualified. Giving it a namespace would change
        ''' the element name the service receives.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public wbsId As String
        
        ''' <summary>
        ''' user sits at Order 1, right after wbsId. Because Namespace is empty, it is written as a
        ''' plain &lt;user&gt; child of &lt;saleVerify&gt;.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=1)>  _
        Public user As String
        
        ''' <summary>
        ''' pass closes the shared block at Order 2. Values go out exactly as assigned, with no
        ''' trimming or change beyond the XML escaping the serializer applies.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=2)>  _
        Public pass As String
        
        ''' <summary>
        ''' Order fixes where each element sits inside the wrapper. wbsId, user and pass take Orders
        ''' 0 to 2 in every request here, so the operation-specific fields start at 3.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=3)>  _
        Public verid As String
        
        ''' <summary>
        ''' With verid at 3, refnum at 4 and terminalId at 5, the wrapper always reads wbsId, user,
        ''' pass, verid, refnum, terminalId. That order comes from the Order values, whatever order
        ''' the fields are declared in.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=4)>  _
        Public refnum As String
        
        ''' <summary>
        ''' terminalId is the last element, at Order 5. A field appended after it would take Order 6
        ''' so the existing positions stay where the service expects them.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=5)>  _
        Public terminalId As String
        
        ''' <summary>
        ''' The parameterless form leaves all six fields Nothing, so any field a caller does not
        ''' assign afterwards stays Nothing.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' The parameters follow the same sequence as the Order values, so positional arguments
        ''' line up with the wire layout. No argument is checked here; every value is passed through
        ''' as given.
        ''' </summary>
        Public Sub New(ByVal wbsId As String, ByVal user As String, ByVal pass As String, ByVal verid As String, ByVal refnum As String, ByVal terminalId As String)
            ' Each assignment needs Me. because the parameters share the fields' names. Without
            ' it, the line would assign a parameter to itself and leave the field Nothing.
            MyBase.New
            Me.wbsId = wbsId
            Me.user = user
            Me.pass = pass
            Me.verid = verid
            Me.refnum = refnum
            ' Example: New("W","U","P","V1","R1","T1") gives verid V1, refnum R1 and terminalId T1
            ' at Orders 3, 4 and 5, after the three shared values.
            Me.terminalId = terminalId
        End Sub
    End Class
    
    ''' <summary>
    ''' The response carries a single output string and nothing here parses it. Callers must
    ''' interpret its content themselves.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="saleVerifyResponse", WrapperNamespace:="", IsWrapped:=true)>  _
    Public Class saleVerifyResponse
        
        ''' <summary>
        ''' output is the reply's only body element, at Order 0 inside &lt;saleVerifyResponse&gt;. A
        ''' child under any other name does not map onto it.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public output As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal output As String)
            MyBase.New
            ' output keeps the given string unchanged, whether it is an empty string or Nothing.
            Me.output = output
        End Sub
    End Class
    
    ''' <summary>
    ''' The wrapper is spelled saleCancleResponse, and the incoming element must carry exactly that
    ''' name. A reply under any other spelling will not map onto this class.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="saleCancleResponse", WrapperNamespace:="", IsWrapped:=true)>  _
    Public Class saleCancleResponse
        
        ''' <summary>
        ''' Like the saleVerify reply, this holds a single output string at Order 0. The two classes
        ''' differ only in the wrapper name they match.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public output As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Fills output straight from the argument. Building a reply this way needs no other field,
        ''' since output is the only one.
        ''' </summary>
        Public Sub New(ByVal output As String)
            MyBase.New
            Me.output = output
        End Sub
    End Class
    
    ''' <summary>
    ''' Takes only the three fields every request shares; nothing here narrows the result.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="getPath", WrapperNamespace:="", IsWrapped:=true)>  _
    Public Class getPathRequest
        
        ''' <summary>
        ''' These are the three shared fields, at Orders 0 to 2. getGroupsRequest and
        ''' getLocalDateRequest carry this same layout under their own wrapper names.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public wbsId As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=1)>  _
        Public user As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=2)>  _
        Public pass As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Example: New("W","U","P") yields
        ''' &lt;getPath&gt;&lt;wbsId&gt;W&lt;/wbsId&gt;&lt;user&gt;U&lt;/user&gt;&lt;pass&gt;P&lt;/pass&gt;&lt;/getPath&gt;,
        ''' which is the whole request body.
        ''' </summary>
        Public Sub New(ByVal wbsId As String, ByVal user As String, ByVal pass As String)
            MyBase.New
            Me.wbsId = wbsId
            Me.user = user
            Me.pass = pass
        End Sub
    End Class
    
    ''' <summary>
    ''' Request for getCityName; the one extra field is cityNo at Order 3.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="getCityName", WrapperNamespace:="", IsWrapped:=true)>  _
    Public Class getCityNameRequest
        
        ''' <summary>
        ''' wbsId, user and pass are repeated in each request class that carries them, with no
        ''' shared base class. A change to one of them has to be made in every such class.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public wbsId As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=1)>  _
        Public user As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=2)>  _
        Public pass As String
        
        ''' <summary>
        ''' cityNo is declared as xsd:integer but held as a String, because xsd:integer has no size
        ''' limit and no fixed-width .NET integer covers it. It should hold integer text such as
        ''' "12". SoapElementAttribute only takes effect under SOAP-encoded XmlSerializer
        ''' formatting.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=3),  _
         System.Xml.Serialization.SoapElementAttribute(DataType:="integer")>  _
        Public cityNo As String
        
        ''' <summary>
        ''' With this constructor cityNo starts as Nothing, so callers assign it along with the
        ''' three shared fields.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' cityNo is stored exactly as passed. No digits-only check happens before sending.
        ''' </summary>
        Public Sub New(ByVal wbsId As String, ByVal user As String, ByVal pass As String, ByVal cityNo As String)
            MyBase.New
            Me.wbsId = wbsId
            Me.user = user
            Me.pass = pass
            Me.cityNo = cityNo
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply to getCityNameRequest. Whatever the service returns arrives as one raw string in
    ''' output at Order 0.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="getCityNameResponse", WrapperNamespace:="", IsWrapped:=true)>  _
    Public Class getCityNameResponse
        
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
    ''' coToken sits at Order 3 here, at 4 in getServiceDetailRequest and at 5 in
    ''' getTicketInfo2Request. Positions belong to each message, so copying a field between classes
    ''' means renumbering it for that message.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="getCompanies", WrapperNamespace:="", IsWrapped:=true)>  _
    Public Class getCompaniesRequest
        
        ''' <summary>
        ''' coToken follows the shared three at Order 3. A new field placed before it would shift
        ''' coToken's position and change the element order on the wire.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public wbsId As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=1)>  _
        Public user As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=2)>  _
        Public pass As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=3)>  _
        Public coToken As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Arguments go into the fields in declaration order, so New("W","U","P","C") sends coToken
        ''' C immediately after pass.
        ''' </summary>
        Public Sub New(ByVal wbsId As String, ByVal user As String, ByVal pass As String, ByVal coToken As String)
            MyBase.New
            Me.wbsId = wbsId
            Me.user = user
            Me.pass = pass
            Me.coToken = coToken
        End Sub
    End Class
    
    ''' <summary>
    ''' Holds only the reply's text in output at Order 0. No list or typed object is built from it
    ''' in this class.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="getCompaniesResponse", WrapperNamespace:="", IsWrapped:=true)>  _
    Public Class getCompaniesResponse
        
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
    ''' Carries only the three shared fields, like getPathRequest. The wrapper name alone separates
    ''' the two on the wire.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="getGroups", WrapperNamespace:="", IsWrapped:=true)>  _
    Public Class getGroupsRequest
        
        ''' <summary>
        ''' Orders count from zero within each message. Body members are written sorted by Order, so
        ''' these three always lead the getGroups wrapper.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public wbsId As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=1)>  _
        Public user As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=2)>  _
        Public pass As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal wbsId As String, ByVal user As String, ByVal pass As String)
            MyBase.New
            Me.wbsId = wbsId
            Me.user = user
            Me.pass = pass
        End Sub
    End Class
    
    ''' <summary>
    ''' The reply wrapper is getGroupsResponse: the request's wrapper name plus "Response", the
    ''' pattern every reply class here follows.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="getGroupsResponse", WrapperNamespace:="", IsWrapped:=true)>  _
    Public Class getGroupsResponse
        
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
    ''' SrvNo keeps its capital S as the element name. Renaming the field would change the XML
    ''' element the service reads.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="getServiceDetail", WrapperNamespace:="", IsWrapped:=true)>  _
    Public Class getServiceDetailRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public wbsId As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=1)>  _
        Public user As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=2)>  _
        Public pass As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=3)>  _
        Public SrvNo As String
        
        ''' <summary>
        ''' Here coToken is at Order 4 because SrvNo takes 3. The same value sent in
        ''' getCompaniesRequest lands at Order 3 because that message has no SrvNo.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=4)>  _
        Public coToken As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' SrvNo comes before coToken here, matching Orders 3 and 4.
        ''' </summary>
        Public Sub New(ByVal wbsId As String, ByVal user As String, ByVal pass As String, ByVal SrvNo As String, ByVal coToken As String)
            ' Example: New("W","U","P","S1","C1") sends SrvNo S1, then coToken C1. Passing the two
            ' swapped still compiles, since both are String, but sends each value under the
            ' other's element.
            MyBase.New
            Me.wbsId = wbsId
            Me.user = user
            Me.pass = pass
            Me.SrvNo = SrvNo
            Me.coToken = coToken
        End Sub
    End Class
    
    ''' <summary>
    ''' The service detail comes back as one string in output, with no structure imposed by this
    ''' class.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="getServiceDetailResponse", WrapperNamespace:="", IsWrapped:=true)>  _
    Public Class getServiceDetailResponse
        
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
    ''' Has the same body fields in the same Orders as getSMSReserveInfoRequest. Only the wrapper
    ''' element differs, so the two classes are not interchangeable even though they compile the
    ''' same way.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="saleSMSReserve", WrapperNamespace:="", IsWrapped:=true)>  _
    Public Class saleSMSReserveRequest
        
        ''' <summary>
        ''' The first three elements match every request that carries them. Only reserveNo, at Order
        ''' 3, is specific to saleSMSReserve.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public wbsId As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=1)>  _
        Public user As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=2)>  _
        Public pass As String
        
        ''' <summary>
        ''' reserveNo is plain text. No format or length is enforced here.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=3)>  _
        Public reserveNo As String
        
        ''' <summary>
        ''' Leaves reserveNo and the shared fields Nothing until the caller sets them.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Example: New("W","U","P","R9") sends &lt;saleSMSReserve&gt; with reserveNo R9 as its
        ''' fourth and last child.
        ''' </summary>
        Public Sub New(ByVal wbsId As String, ByVal user As String, ByVal pass As String, ByVal reserveNo As String)
            MyBase.New
            Me.wbsId = wbsId
            Me.user = user
            Me.pass = pass
            Me.reserveNo = reserveNo
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply to saleSMSReserve. Order 0 is its only position, so any extra element in the reply has
    ''' no field to land in.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="saleSMSReserveResponse", WrapperNamespace:="", IsWrapped:=true)>  _
    Public Class saleSMSReserveResponse
        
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
    ''' Lookup counterpart of saleSMSReserveRequest, with identical fields. The wrapper name
    ''' getSMSReserveInfo is what marks it as a query.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="getSMSReserveInfo", WrapperNamespace:="", IsWrapped:=true)>  _
    Public Class getSMSReserveInfoRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public wbsId As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=1)>  _
        Public user As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=2)>  _
        Public pass As String
        
        ''' <summary>
        ''' reserveNo sits at Order 3, the same position as in saleSMSReserveRequest, so one value
        ''' can be passed to both classes unchanged.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=3)>  _
        Public reserveNo As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal wbsId As String, ByVal user As String, ByVal pass As String, ByVal reserveNo As String)
            MyBase.New
            Me.wbsId = wbsId
            Me.user = user
            Me.pass = pass
            Me.reserveNo = reserveNo
        End Sub
    End Class
    
    ''' <summary>
    ''' Looks up a ticket by verid alone. Compare getTicketInfo2Request, which uses ticketNo, phone
    ''' and coToken instead.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="getTicketInfo", WrapperNamespace:="", IsWrapped:=true)>  _
    Public Class getTicketInfoRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public wbsId As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=1)>  _
        Public user As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=2)>  _
        Public pass As String
        
        ''' <summary>
        ''' verid is at Order 3 here, as it is in saleVerifyRequest and saleReverseRequest, so one
        ''' verid value lines up at the same position in all three.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=3)>  _
        Public verid As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Example: New("W","U","P","V1") gives a &lt;getTicketInfo&gt; body whose fourth child is
        ''' verid V1.
        ''' </summary>
        Public Sub New(ByVal wbsId As String, ByVal user As String, ByVal pass As String, ByVal verid As String)
            MyBase.New
            Me.wbsId = wbsId
            Me.user = user
            Me.pass = pass
            Me.verid = verid
        End Sub
    End Class
    
    ''' <summary>
    ''' The ticket details arrive as a single string at Order 0 under getTicketInfoResponse.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="getTicketInfoResponse", WrapperNamespace:="", IsWrapped:=true)>  _
    Public Class getTicketInfoResponse
        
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
    ''' A separate operation with its own wrapper, not an extension of getTicketInfoRequest. The two
    ''' share no field beyond the three common ones.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="getTicketInfo2", WrapperNamespace:="", IsWrapped:=true)>  _
    Public Class getTicketInfo2Request
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public wbsId As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=1)>  _
        Public user As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=2)>  _
        Public pass As String
        
        ''' <summary>
        ''' ticketNo sits at Order 3, with phone and coToken after it. All six children therefore
        ''' appear as wbsId, user, pass, ticketNo, phone, coToken.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=3)>  _
        Public ticketNo As String
        
        ''' <summary>
        ''' phone is sent as free text between ticketNo and coToken. Its position is Order 4
        ''' whatever value it holds.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=4)>  _
        Public phone As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=5)>  _
        Public coToken As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Six String parameters in wire order. With New("W","U","P","T5","N1","C1"), ticketNo is
        ''' T5, phone is N1 and coToken is C1, and nothing checks that phone holds digits.
        ''' </summary>
        Public Sub New(ByVal wbsId As String, ByVal user As String, ByVal pass As String, ByVal ticketNo As String, ByVal phone As String, ByVal coToken As String)
            MyBase.New
            Me.wbsId = wbsId
            Me.user = user
            Me.pass = pass
            Me.ticketNo = ticketNo
            Me.phone = phone
            Me.coToken = coToken
        End Sub
    End Class
    
    ''' <summary>
    ''' Request for the server's date; only the shared fields are sent.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="getLocalDate", WrapperNamespace:="", IsWrapped:=true)>  _
    Public Class getLocalDateRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public wbsId As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=1)>  _
        Public user As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=2)>  _
        Public pass As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Fills the only three fields. The parameterless form leaves all three Nothing.
        ''' </summary>
        Public Sub New(ByVal wbsId As String, ByVal user As String, ByVal pass As String)
            MyBase.New
            Me.wbsId = wbsId
            Me.user = user
            Me.pass = pass
        End Sub
    End Class
    
    ''' <summary>
    ''' output holds the date as a string. No format is fixed or parsed here, so any conversion
    ''' belongs to the caller.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="getLocalDateResponse", WrapperNamespace:="", IsWrapped:=true)>  _
    Public Class getLocalDateResponse
        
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
    ''' Same leading fields as saleVerifyRequest, but it stops at refnum with no terminalId.
    ''' Building it from saleVerify values means dropping that field.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="saleReverse", WrapperNamespace:="", IsWrapped:=true)>  _
    Public Class saleReverseRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public wbsId As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=1)>  _
        Public user As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=2)>  _
        Public pass As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=3)>  _
        Public verid As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=4)>  _
        Public refnum As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' verid and refnum go to Orders 3 and 4, the same positions they hold in
        ''' saleVerifyRequest.
        ''' </summary>
        Public Sub New(ByVal wbsId As String, ByVal user As String, ByVal pass As String, ByVal verid As String, ByVal refnum As String)
            ' Example: New("W","U","P","V1","R1") sends verid V1 and refnum R1. A
            ' saleVerifyRequest with the same values plus a terminalId differs only by that sixth
            ' element and its wrapper name.
            MyBase.New
            Me.wbsId = wbsId
            Me.user = user
            Me.pass = pass
            Me.verid = verid
            Me.refnum = refnum
        End Sub
    End Class
    
    ''' <summary>
    ''' The outcome of saleReverse arrives as one string. This class does not tell success from
    ''' failure, so that reading falls to the code that holds output.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="saleReverseResponse", WrapperNamespace:="", IsWrapped:=true)>  _
    Public Class saleReverseResponse
        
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
    ''' Confirms printing of a ticket. The element here is named token, not coToken, so a value
    ''' meant for coToken fields must still be sent under this name.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="applyTicketPrint", WrapperNamespace:="", IsWrapped:=true)>  _
    Public Class applyTicketPrintRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public wbsId As String
        
        ''' <summary>
        ''' user and pass at Orders 1 and 2 come before token, which makes the element named token
        ''' the fourth child.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=1)>  _
        Public user As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=2)>  _
        Public pass As String
        
        ''' <summary>
        ''' token precedes ticketNo on the wire (Order 3, then 4).
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=3)>  _
        Public token As String
        
        ''' <summary>
        ''' ticketNo is at Order 4 here but at Order 3 in getTicketInfo2Request, because token takes
        ''' Order 3 in this message.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=4)>  _
        Public ticketNo As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' The argument order token, ticketNo matches the Order values. Swapping the two string
        ''' arguments still compiles but sends the values under the wrong elements.
        ''' </summary>
        Public Sub New(ByVal wbsId As String, ByVal user As String, ByVal pass As String, ByVal token As String, ByVal ticketNo As String)
            MyBase.New
            Me.wbsId = wbsId
            Me.user = user
            Me.pass = pass
            Me.token = token
            ' Example: New("W","U","P","K1","T5") sends token K1, then ticketNo T5.
            Me.ticketNo = ticketNo
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply to applyTicketPrint: one output string at Order 0, matched only under the
    ''' applyTicketPrintResponse wrapper.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="applyTicketPrintResponse", WrapperNamespace:="", IsWrapped:=true)>  _
    Public Class applyTicketPrintResponse
        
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
    ''' saleCancle carries a single field, verid, and none of the three shared fields, so its body
    ''' is just &lt;saleCancle&gt;&lt;verid&gt;…&lt;/verid&gt;&lt;/saleCancle&gt;.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="saleCancle", WrapperNamespace:="", IsWrapped:=true)>  _
    Public Class saleCancleRequest
        
        ''' <summary>
        ''' Order 0 is the only position in this message, so verid leads the wrapper, whereas the
        ''' other requests that carry verid place it at Order 3.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="", Order:=0)>  _
        Public verid As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Example: New("V1") produces a body whose single child is verid V1.
        ''' </summary>
        Public Sub New(ByVal verid As String)
            MyBase.New
            Me.verid = verid
        End Sub
    End Class
    
    ''' <summary>
    ''' Declared apart from getPathRequest but paired with it by wrapper name. output at Order 0 is
    ''' the whole reply.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="getPathResponse", WrapperNamespace:="", IsWrapped:=true)>  _
    Public Class getPathResponse
        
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
    ''' Reply to getSMSReserveInfo. It is kept separate from saleSMSReserveResponse, although both
    ''' hold one output string, because each matches its own wrapper.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="getSMSReserveInfoResponse", WrapperNamespace:="", IsWrapped:=true)>  _
    Public Class getSMSReserveInfoResponse
        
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
    ''' Reply to getTicketInfo2. It is distinct from getTicketInfoResponse by wrapper name only, and
    ''' both keep output as raw text at Order 0.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="getTicketInfo2Response", WrapperNamespace:="", IsWrapped:=true)>  _
    Public Class getTicketInfo2Response
        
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
