' Declares the WCF client contract for the Valnelor service: seventeen synchronous operations sent
' as SOAP messages in RPC style with encoded use through XmlSerializer. Each operation takes one
' request object and returns one response object. The interface keeps no state between calls, so
' anything a later call needs from an earlier response must be carried over by the caller. Each
' action is a shared server path followed by the operation name, which is how the server tells the
' calls apart.
Namespace Brirezo.Valnelor
    
    ''' <summary>
    ''' ConfigurationName must match the endpoint contract in configuration, and Namespace sets the
    ''' XML namespace of the RPC wrapper elements. Both must agree with the service's own
    ''' definitions.
    ''' </summary>
    <System.ServiceModel.ServiceContractAttribute(ConfigurationName:="Valnelor.PscoPortType", Namespace:="http://203.0.113.20/soap/Psco"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Interface PscoPortType
        
        ''' <summary>
        ''' In RPC style the operation name becomes the wrapper element of the message body, and no
        ''' Name is set on any OperationContract. As a result, each VB method name, such as srvReq,
        ''' must match the server's operation exactly.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://203.0.113.20/kiosk/server.php/srvReq", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(Style:=System.ServiceModel.OperationFormatStyle.Rpc, SupportFaults:=true, Use:=System.ServiceModel.OperationFormatUse.Encoded)>  _
        Function srvReq(ByVal request As Brirezo.Valnelor.srvReqRequest) As Brirezo.Valnelor.srvReqResponse
        
        ''' <summary>
        ''' Each operation repeats the same XmlSerializerFormat arguments. A method added without
        ''' them falls back to WCF's default data contract format and would be serialized
        ''' differently from its neighbours.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://203.0.113.20/kiosk/server.php/seatReq", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(Style:=System.ServiceModel.OperationFormatStyle.Rpc, SupportFaults:=true, Use:=System.ServiceModel.OperationFormatUse.Encoded)>  _
        Function seatReq(ByVal request As Brirezo.Valnelor.seatReqRequest) As Brirezo.Valnelor.seatReqResponse
        
        ''' <summary>
        ''' seatReq and seatReserve are separate calls with separate request types, and nothing in
        ''' the contract carries a selection from one to the other. The caller must copy any needed
        ''' values between their request objects.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://203.0.113.20/kiosk/server.php/seatReserve", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(Style:=System.ServiceModel.OperationFormatStyle.Rpc, SupportFaults:=true, Use:=System.ServiceModel.OperationFormatUse.Encoded)>  _
        Function seatReserve(ByVal request As Brirezo.Valnelor.seatReserveRequest) As Brirezo.Valnelor.seatReserveResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://203.0.113.20/kiosk/server.php/saleVerify", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(Style:=System.ServiceModel.OperationFormatStyle.Rpc, SupportFaults:=true, Use:=System.ServiceModel.OperationFormatUse.Encoded)>  _
        Function saleVerify(ByVal request As Brirezo.Valnelor.saleVerifyRequest) As Brirezo.Valnelor.saleVerifyResponse
        
        ''' <summary>
        ''' The spelling saleCancle appears in both the action and the method name, and changing
        ''' either alters what the service receives.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://203.0.113.20/kiosk/server.php/saleCancle", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(Style:=System.ServiceModel.OperationFormatStyle.Rpc, SupportFaults:=true, Use:=System.ServiceModel.OperationFormatUse.Encoded)>  _
        Function saleCancle(ByVal request As Brirezo.Valnelor.saleCancleRequest) As Brirezo.Valnelor.saleCancleResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://203.0.113.20/kiosk/server.php/getPath", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(Style:=System.ServiceModel.OperationFormatStyle.Rpc, SupportFaults:=true, Use:=System.ServiceModel.OperationFormatUse.Encoded)>  _
        Function getPath(ByVal request As Brirezo.Valnelor.getPathRequest) As Brirezo.Valnelor.getPathResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://203.0.113.20/kiosk/server.php/getCityName", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(Style:=System.ServiceModel.OperationFormatStyle.Rpc, SupportFaults:=true, Use:=System.ServiceModel.OperationFormatUse.Encoded)>  _
        Function getCityName(ByVal request As Brirezo.Valnelor.getCityNameRequest) As Brirezo.Valnelor.getCityNameResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://203.0.113.20/kiosk/server.php/getCompanies", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(Style:=System.ServiceModel.OperationFormatStyle.Rpc, SupportFaults:=true, Use:=System.ServiceModel.OperationFormatUse.Encoded)>  _
        Function getCompanies(ByVal request As Brirezo.Valnelor.getCompaniesRequest) As Brirezo.Valnelor.getCompaniesResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://203.0.113.20/kiosk/server.php/getGroups", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(Style:=System.ServiceModel.OperationFormatStyle.Rpc, SupportFaults:=true, Use:=System.ServiceModel.OperationFormatUse.Encoded)>  _
        Function getGroups(ByVal request As Brirezo.Valnelor.getGroupsRequest) As Brirezo.Valnelor.getGroupsResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://203.0.113.20/kiosk/server.php/getServiceDetail", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(Style:=System.ServiceModel.OperationFormatStyle.Rpc, SupportFaults:=true, Use:=System.ServiceModel.OperationFormatUse.Encoded)>  _
        Function getServiceDetail(ByVal request As Brirezo.Valnelor.getServiceDetailRequest) As Brirezo.Valnelor.getServiceDetailResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://203.0.113.20/kiosk/server.php/saleSMSReserve", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(Style:=System.ServiceModel.OperationFormatStyle.Rpc, SupportFaults:=true, Use:=System.ServiceModel.OperationFormatUse.Encoded)>  _
        Function saleSMSReserve(ByVal request As Brirezo.Valnelor.saleSMSReserveRequest) As Brirezo.Valnelor.saleSMSReserveResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://203.0.113.20/kiosk/server.php/getSMSReserveInfo", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(Style:=System.ServiceModel.OperationFormatStyle.Rpc, SupportFaults:=true, Use:=System.ServiceModel.OperationFormatUse.Encoded)>  _
        Function getSMSReserveInfo(ByVal request As Brirezo.Valnelor.getSMSReserveInfoRequest) As Brirezo.Valnelor.getSMSReserveInfoResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://203.0.113.20/kiosk/server.php/getTicketInfo", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(Style:=System.ServiceModel.OperationFormatStyle.Rpc, SupportFaults:=true, Use:=System.ServiceModel.OperationFormatUse.Encoded)>  _
        Function getTicketInfo(ByVal request As Brirezo.Valnelor.getTicketInfoRequest) As Brirezo.Valnelor.getTicketInfoResponse
        
        ''' <summary>
        ''' getTicketInfo2 is a separate operation with its own action and its own request and
        ''' response types, not an overload of getTicketInfo, so their messages are not
        ''' interchangeable.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://203.0.113.20/kiosk/server.php/getTicketInfo2", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(Style:=System.ServiceModel.OperationFormatStyle.Rpc, SupportFaults:=true, Use:=System.ServiceModel.OperationFormatUse.Encoded)>  _
        Function getTicketInfo2(ByVal request As Brirezo.Valnelor.getTicketInfo2Request) As Brirezo.Valnelor.getTicketInfo2Response
        
        ''' <summary>
        ''' Even getLocalDate goes through a request object and an encoded reply, and because
        ''' ReplyAction is an asterisk, the client accepts whatever action the reply carries.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://203.0.113.20/kiosk/server.php/getLocalDate", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(Style:=System.ServiceModel.OperationFormatStyle.Rpc, SupportFaults:=true, Use:=System.ServiceModel.OperationFormatUse.Encoded)>  _
        Function getLocalDate(ByVal request As Brirezo.Valnelor.getLocalDateRequest) As Brirezo.Valnelor.getLocalDateResponse
        
        ''' <summary>
        ''' saleReverse, saleCancle and saleVerify are distinct operations with separate actions.
        ''' The contract enforces no order among them, so which one to call after a sale is the
        ''' caller's decision.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://203.0.113.20/kiosk/server.php/saleReverse", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(Style:=System.ServiceModel.OperationFormatStyle.Rpc, SupportFaults:=true, Use:=System.ServiceModel.OperationFormatUse.Encoded)>  _
        Function saleReverse(ByVal request As Brirezo.Valnelor.saleReverseRequest) As Brirezo.Valnelor.saleReverseResponse
        
        ''' <summary>
        ''' As with every operation here, a SOAP fault from the server surfaces to the caller as an
        ''' exception on this synchronous call. SupportFaults lets typed fault details be read
        ''' through XmlSerializer.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://203.0.113.20/kiosk/server.php/applyTicketPrint", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(Style:=System.ServiceModel.OperationFormatStyle.Rpc, SupportFaults:=true, Use:=System.ServiceModel.OperationFormatUse.Encoded)>  _
        Function applyTicketPrint(ByVal request As Brirezo.Valnelor.applyTicketPrintRequest) As Brirezo.Valnelor.applyTicketPrintResponse
    End Interface
    
End Namespace
