' Declares the client-side WCF service contract for the EvveroGeneral service: seven synchronous
' request/reply operations, each returning one typed result object. A proxy or channel built on
' this interface sends each call as a SOAP message identified by the action in the attribute above
' the method. The contract holds no state and imposes no call order.
Namespace Brirezo.EvveroGeneral
    
    ''' <summary>
    ''' ConfigurationName is the key that the client endpoint's contract setting in the application
    ''' configuration must match. Renaming it without updating the configuration stops the endpoint
    ''' from being found.
    ''' </summary>
    <System.ServiceModel.ServiceContractAttribute(ConfigurationName:="EvveroGeneral.IGeneralService"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Interface IGeneralService
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IGeneralService/GetInsurerList", ReplyAction:="http://tempuri.org/IGeneralService/GetInsurerListResponse")>  _
        Function GetInsurerList() As Brirezo.EvveroGeneral.InsurerListObject
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IGeneralService/GetLocationList", ReplyAction:="http://tempuri.org/IGeneralService/GetLocationListResponse")>  _
        Function GetLocationList() As Brirezo.EvveroGeneral.LocationListObject
        
        ''' <summary>
        ''' WardID is an Integer here but a String in GetEmptyEmergencyRooms, so a caller holding
        ''' one form must convert it before making the other call.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IGeneralService/GetRoomsAndBeds", ReplyAction:="http://tempuri.org/IGeneralService/GetRoomsAndBedsResponse")>  _
        Function GetRoomsAndBeds(ByVal WardID As Integer) As Brirezo.EvveroGeneral.WardObject
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IGeneralService/GetEmptyEmergencyRooms", ReplyAction:="http://tempuri.org/IGeneralService/GetEmptyEmergencyRoomsResponse")>  _
        Function GetEmptyEmergencyRooms(ByVal WardID As String) As Brirezo.EvveroGeneral.BedListObject
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IGeneralService/SearchPractitionerList", ReplyAction:="http://tempuri.org/IGeneralService/SearchPractitionerListResponse")>  _
        Function SearchPractitionerList() As Brirezo.EvveroGeneral.PractitionerListObject
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IGeneralService/GetServiceList", ReplyAction:="http://tempuri.org/IGeneralService/GetServiceListResponse")>  _
        Function GetServiceList() As Brirezo.EvveroGeneral.ServiceListObject
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IGeneralService/GetLabratoryList", ReplyAction:="http://tempuri.org/IGeneralService/GetLabratoryListResponse")>  _
        Function GetLabratoryList(ByVal Name As String, ByVal Code As String) As Brirezo.EvveroGeneral.ServiceAmountListObject
    End Interface
    
End Namespace
