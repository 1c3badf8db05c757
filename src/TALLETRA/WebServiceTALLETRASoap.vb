' Declares the WCF client contract for the TALLETRA service with three synchronous SOAP
' operations, each taking one request object and returning one response object. No Namespace is
' set, so the default WCF namespace applies to the messages.
Namespace Brirezo.TALLETRA
    
    <System.ServiceModel.ServiceContractAttribute(ConfigurationName:="TALLETRA.WebServiceTALLETRASoap"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Interface WebServiceTALLETRASoap
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/RequestTurn", ReplyAction:="*")>  _
        Function RequestTurn(ByVal request As Brirezo.TALLETRA.RequestTurnRequest) As Brirezo.TALLETRA.RequestTurnResponse
        
        ''' <summary>
        ''' This operation is sent under a different action from RequestTurn, so the service treats
        ''' it as a separate operation.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/RequestTurnWithServiceType", ReplyAction:="*")>  _
        Function RequestTurnWithServiceType(ByVal request As Brirezo.TALLETRA.RequestTurnWithServiceTypeRequest) As Brirezo.TALLETRA.RequestTurnWithServiceTypeResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/BranchStatus", ReplyAction:="*")>  _
        Function BranchStatus(ByVal request As Brirezo.TALLETRA.BranchStatusRequest) As Brirezo.TALLETRA.BranchStatusResponse
    End Interface
    
End Namespace
