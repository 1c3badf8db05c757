' Declares the client-side WCF contract for the EvveroPayment service. One call lists patients for
' payment by location and date range, and the other records a payment and returns a ResultObject.
Namespace Brirezo.EvveroPayment
    
    <System.ServiceModel.ServiceContractAttribute(ConfigurationName:="EvveroPayment.IPaymentService"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Interface IPaymentService
        
        ''' <summary>
        ''' Dates travel as Strings, so the contract enforces no format and the caller and service
        ''' must agree on one.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IPaymentService/GetPatientListForPayment", ReplyAction:="http://tempuri.org/IPaymentService/GetPatientListForPaymentResponse")>  _
        Function GetPatientListForPayment(ByVal locationID As String, ByVal StartDate As String, ByVal EndDate As String) As Brirezo.EvveroPayment.PaymentPatientListObject
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IPaymentService/RecordPayment", ReplyAction:="http://tempuri.org/IPaymentService/RecordPaymentResponse")>  _
        Function RecordPayment(ByVal PaymentObject As Brirezo.EvveroPayment.PaymentObject) As Brirezo.EvveroPayment.ResultObject
    End Interface
    
End Namespace
