' Declares the WCF client contract for the Ixmemex service: eight synchronous operations, each
' taking one request object and returning one response object. Unlike the RPC-encoded contracts,
' these operations carry no XmlSerializerFormat attribute, so WCF's default document style
' applies. The interface keeps no state between calls.
Namespace Brirezo.Ixmemex
    
    ''' <summary>
    ''' Namespace fixes the XML namespace of every message in this contract, and each Action below
    ''' begins with the same value.
    ''' </summary>
    <System.ServiceModel.ServiceContractAttribute(ConfigurationName:="Ixmemex.JSPSoap", Namespace:="http://ticket.example/"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Interface JSPSoap
        
        ''' <summary>
        ''' The contract does not require getHandShake to be called before the other operations, so
        ''' any sequencing between the handshake and later calls is left to callers. A ReplyAction
        ''' of an asterisk means the client accepts a reply with any action.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://ticket.example/getHandShake", ReplyAction:="*")>  _
        Function getHandShake(ByVal request As Brirezo.Ixmemex.getHandShakeRequest) As Brirezo.Ixmemex.getHandShakeResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://ticket.example/getJSPData", ReplyAction:="*")>  _
        Function getJSPData(ByVal request As Brirezo.Ixmemex.getJSPDataRequest) As Brirezo.Ixmemex.getJSPDataResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://ticket.example/getPersonInfo", ReplyAction:="*")>  _
        Function getPersonInfo(ByVal request As Brirezo.Ixmemex.getPersonInfoRequest) As Brirezo.Ixmemex.getPersonInfoResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://ticket.example/getGroupTicketStat", ReplyAction:="*")>  _
        Function getGroupTicketStat(ByVal request As Brirezo.Ixmemex.getGroupTicketStatRequest) As Brirezo.Ixmemex.getGroupTicketStatResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://ticket.example/getCancelTicketByID", ReplyAction:="*")>  _
        Function getCancelTicketByID(ByVal request As Brirezo.Ixmemex.getCancelTicketByIDRequest) As Brirezo.Ixmemex.getCancelTicketByIDResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://ticket.example/getConfirmTicketByID", ReplyAction:="*")>  _
        Function getConfirmTicketByID(ByVal request As Brirezo.Ixmemex.getConfirmTicketByIDRequest) As Brirezo.Ixmemex.getConfirmTicketByIDResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://ticket.example/getConfirmTicketByIDRRN", ReplyAction:="*")>  _
        Function getConfirmTicketByIDRRN(ByVal request As Brirezo.Ixmemex.getConfirmTicketByIDRRNRequest) As Brirezo.Ixmemex.getConfirmTicketByIDRRNResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://ticket.example/getNewTicket", ReplyAction:="*")>  _
        Function getNewTicket(ByVal request As Brirezo.Ixmemex.getNewTicketRequest) As Brirezo.Ixmemex.getNewTicketResponse
    End Interface
    
End Namespace
