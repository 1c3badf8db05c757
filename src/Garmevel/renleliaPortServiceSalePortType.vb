' Declares a WCF client contract for the Garmevel service with five synchronous operations, from
' GetDestinations through VerifyTicket. Each operation takes a single request object and returns a
' single response object. Every operation is serialized with XmlSerializer in RPC style with
' SOAP-encoded use rather than WCF's default format. The interface keeps no state, so any data
' passed between calls travels through the caller's request objects.
Namespace Brirezo.Garmevel
    
    ''' <summary>
    ''' Namespace sets the XML namespace of the messages and must match the service's own, or the
    ''' server will not recognise the request elements.
    ''' </summary>
    <System.ServiceModel.ServiceContractAttribute(ConfigurationName:="Garmevel.renleliaPortServiceSalePortType", Namespace:="http://203.0.113.10/soap/PortServiceSale"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Interface renleliaPortServiceSalePortType
        
        ''' <summary>
        ''' A ReplyAction of an asterisk lets the client accept a reply carrying any action. The
        ''' XmlSerializerFormat settings select RPC style with encoded use, and SupportFaults makes
        ''' faults deserialize through XmlSerializer too. Every operation here repeats these
        ''' settings, so a new operation needs them as well to be encoded the same way.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://203.0.113.10/Kiosk/Test/saleTicket.php/GetDestinations", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(Style:=System.ServiceModel.OperationFormatStyle.Rpc, SupportFaults:=true, Use:=System.ServiceModel.OperationFormatUse.Encoded)>  _
        Function GetDestinations(ByVal request As Brirezo.Garmevel.GetDestinationsRequest) As Brirezo.Garmevel.GetDestinationsResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://203.0.113.10/Kiosk/Test/saleTicket.php/CheckNationalId", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(Style:=System.ServiceModel.OperationFormatStyle.Rpc, SupportFaults:=true, Use:=System.ServiceModel.OperationFormatUse.Encoded)>  _
        Function CheckNationalId(ByVal request As Brirezo.Garmevel.CheckNationalIdRequest) As Brirezo.Garmevel.CheckNationalIdResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://203.0.113.10/Kiosk/Test/saleTicket.php/SearchTravel", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(Style:=System.ServiceModel.OperationFormatStyle.Rpc, SupportFaults:=true, Use:=System.ServiceModel.OperationFormatUse.Encoded)>  _
        Function SearchTravel(ByVal request As Brirezo.Garmevel.SearchTravelRequest) As Brirezo.Garmevel.SearchTravelResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://203.0.113.10/Kiosk/Test/saleTicket.php/ReserveTicket", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(Style:=System.ServiceModel.OperationFormatStyle.Rpc, SupportFaults:=true, Use:=System.ServiceModel.OperationFormatUse.Encoded)>  _
        Function ReserveTicket(ByVal request As Brirezo.Garmevel.ReserveTicketRequest) As Brirezo.Garmevel.ReserveTicketResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://203.0.113.10/Kiosk/Test/saleTicket.php/VerifyTicket", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(Style:=System.ServiceModel.OperationFormatStyle.Rpc, SupportFaults:=true, Use:=System.ServiceModel.OperationFormatUse.Encoded)>  _
        Function VerifyTicket(ByVal request As Brirezo.Garmevel.VerifyTicketRequest) As Brirezo.Garmevel.VerifyTicketResponse
    End Interface
    
End Namespace
