' Declares the client-side WCF contract for the EvveroPatient service. Its operations read
' patient, encounter, laboratory, admission and triage records, and write admission and triage
' records. Each method is a synchronous SOAP request/reply call identified by the action on its
' attribute, and the interface keeps no state between calls. Identifiers are passed as String,
' Integer or Double depending on the operation, so callers convert them per call.
Namespace Brirezo.EvveroPatient
    
    <System.ServiceModel.ServiceContractAttribute(ConfigurationName:="EvveroPatient.IPatientService"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Interface IPatientService
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IPatientService/GetPatientEncountersByPatientID", ReplyAction:="http://tempuri.org/IPatientService/GetPatientEncountersByPatientIDResponse")>  _
        Function GetPatientEncountersByPatientID(ByVal PatientID As String) As Brirezo.EvveroPatient.PatientInfoObject
        
        ''' <summary>
        ''' Returns the same PatientInfoObject type as GetPatientEncountersByPatientID and differs
        ''' only in its action, so the server decides what each reply includes.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IPatientService/GetAllPatientEncountersByPatientID", ReplyAction:="http://tempuri.org/IPatientService/GetAllPatientEncountersByPatientIDResponse")>  _
        Function GetAllPatientEncountersByPatientID(ByVal PatientID As String) As Brirezo.EvveroPatient.PatientInfoObject
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IPatientService/GetPatientInfo", ReplyAction:="http://tempuri.org/IPatientService/GetPatientInfoResponse")>  _
        Function GetPatientInfo(ByVal PatientID As String) As Brirezo.EvveroPatient.PatientObject
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IPatientService/GetPatientInfoByNationalCode", ReplyAction:="http://tempuri.org/IPatientService/GetPatientInfoByNationalCodeResponse")>  _
        Function GetPatientInfoByNationalCode(ByVal NationalCode As String) As Brirezo.EvveroPatient.PatientInfoObject
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IPatientService/GetPatientInfoByEncounterID", ReplyAction:="http://tempuri.org/IPatientService/GetPatientInfoByEncounterIDResponse")>  _
        Function GetPatientInfoByEncounterID(ByVal EncounterID As String) As Brirezo.EvveroPatient.PatientInfoObject
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IPatientService/GetLaboratoryByPatientAndEncounter", ReplyAction:="http://tempuri.org/IPatientService/GetLaboratoryByPatientAndEncounterResponse")>  _
        Function GetLaboratoryByPatientAndEncounter(ByVal PatientID As String, ByVal EncounterID As String) As Brirezo.EvveroPatient.LaboratoryListObject
        
        ''' <summary>
        ''' Under the default serializer, parameter names become element names in the request
        ''' message. Renaming _PatientID or _EncounterID therefore changes the wire format, even
        ''' though positional call sites would still compile.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IPatientService/GetAdmissionPatient", ReplyAction:="http://tempuri.org/IPatientService/GetAdmissionPatientResponse")>  _
        Function GetAdmissionPatient(ByVal _PatientID As Integer, ByVal _EncounterID As Integer) As Brirezo.EvveroPatient.AdmissionObject
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IPatientService/GetTriageOfPatient", ReplyAction:="http://tempuri.org/IPatientService/GetTriageOfPatientResponse")>  _
        Function GetTriageOfPatient(ByVal _EncounterID As Integer) As Brirezo.EvveroPatient.TriageObject
        
        ''' <summary>
        ''' Unlike the other encounter operations, this one takes the encounter ID as a Double, so
        ''' an Integer widens to it implicitly. The result is a plain String rather than a result
        ''' object.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IPatientService/GetSequenceNumber", ReplyAction:="http://tempuri.org/IPatientService/GetSequenceNumberResponse")>  _
        Function GetSequenceNumber(ByVal _EncounterID As Double) As String
        
        ''' <summary>
        ''' SetAdmissionPatient returns an AdmissionObject, while UpdateAdmissionPatient below
        ''' returns only a ResultObject. A caller that needs the stored admission after an update
        ''' must read it again with GetAdmissionPatient.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IPatientService/SetAdmissionPatient", ReplyAction:="http://tempuri.org/IPatientService/SetAdmissionPatientResponse")>  _
        Function SetAdmissionPatient(ByVal _AdmissionObject As Brirezo.EvveroPatient.AdmissionObject) As Brirezo.EvveroPatient.AdmissionObject
        
        ''' <summary>
        ''' The parameter is spelled _AdnissionObject, and that name is the request element name, so
        ''' renaming it changes the message.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IPatientService/UpdateAdmissionPatient", ReplyAction:="http://tempuri.org/IPatientService/UpdateAdmissionPatientResponse")>  _
        Function UpdateAdmissionPatient(ByVal _AdnissionObject As Brirezo.EvveroPatient.AdmissionObject) As Brirezo.EvveroPatient.ResultObject
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IPatientService/SetTriageForPatient", ReplyAction:="http://tempuri.org/IPatientService/SetTriageForPatientResponse")>  _
        Function SetTriageForPatient(ByVal _TriageObject As Brirezo.EvveroPatient.TriageObject) As Brirezo.EvveroPatient.ResultObject
    End Interface
    
End Namespace
