' Declares four SOAP RPC/encoded operations on a remote payment service. Each one takes a single
' request wrapper and returns a response wrapper, whose members WCF writes as RPC parameters under
' the contract's own namespace. The interface keeps no state, so callers choose the operations and
' the order in which they call them.
Imports System.CodeDom.Compiler
Imports System.ServiceModel
Imports System.Xml.Serialization

Namespace Brirezo.TeleKish
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute([Namespace]:="http://my.telekish.ir/soap/telekishPaymentService", ConfigurationName:="TeleKish.telekishPaymentServicePortType")>  _
    Public Interface telekishPaymentServicePortType
        
        ''' <summary>
        ''' Rpc style with Encoded use produces SOAP section-5 encoded messages, which only
        ''' XmlSerializerFormat can produce. Every operation here carries this same setting.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://my.telekish.ir/soap/server.php/bill", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(Style:=System.ServiceModel.OperationFormatStyle.Rpc, SupportFaults:=True, Use:=System.ServiceModel.OperationFormatUse.Encoded)>  _
        Function bill(ByVal request As billRequest) As billResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://my.telekish.ir/soap/server.php/confirm", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(Style:=System.ServiceModel.OperationFormatStyle.Rpc, SupportFaults:=True, Use:=System.ServiceModel.OperationFormatUse.Encoded)>  _
        Function confirm(ByVal request As confirmRequest) As confirmResponse
        
        ''' <summary>
        ''' This is its own Action, separate from bill and confirm, so calling it invokes a distinct
        ''' server operation rather than a client-side chain of the other two.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://my.telekish.ir/soap/server.php/billConfirm", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(Style:=System.ServiceModel.OperationFormatStyle.Rpc, SupportFaults:=True, Use:=System.ServiceModel.OperationFormatUse.Encoded)>  _
        Function billConfirm(ByVal request As billConfirmRequest) As billConfirmResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://my.telekish.ir/soap/server.php/SendData", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(Style:=System.ServiceModel.OperationFormatStyle.Rpc, SupportFaults:=True, Use:=System.ServiceModel.OperationFormatUse.Encoded)>  _
        Function SendData(ByVal request As SendDataRequest) As SendDataResponse
    End Interface
    
End Namespace
