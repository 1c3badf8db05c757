' Gives callers a typed client for the patient service: each method passes its arguments to the
' channel that ClientBase builds for IPatientService and returns the service's reply as it is. The
' constructors decide how that channel is set up, either from a named endpoint section in the
' application configuration (optionally with a different address) or from a binding and address
' built in code. No state is kept beyond what ClientBase holds. A caller creates an instance,
' makes any number of calls, then closes it, or aborts it after a fault.
Option Strict On
Option Explicit On


Namespace Brirezo.EvveroPatient
    
    ''' <summary>
    ''' DebuggerStepThrough makes the debugger step over these members, so stepping into a call
    ''' lands nowhere here; put a breakpoint on the service side or on the caller instead.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class PatientServiceClient
        Inherits System.ServiceModel.ClientBase(Of Brirezo.EvveroPatient.IPatientService)
        Implements Brirezo.EvveroPatient.IPatientService
        
        ''' <summary>
        ''' Reads the single endpoint configured for IPatientService; ClientBase throws
        ''' InvalidOperationException if the configuration holds no such endpoint or more than one.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Picks the endpoint element by its name, which is needed when the configuration lists
        ''' several endpoints for this contract.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub
        
        ''' <summary>
        ''' Keeps the binding and behaviors of the named endpoint but sends calls to remoteAddress
        ''' instead; the string becomes an EndpointAddress, so it must be a well-formed absolute
        ''' URI.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Builds the channel entirely from code without reading any configuration, so binding
        ''' settings such as timeouts and message size limits must be set on the binding passed in.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Each operation is a plain pass-through: the first call opens the channel if it is not
        ''' yet open, and any service fault or communication error surfaces to the caller as an
        ''' exception, with nothing caught here.
        ''' </summary>
        Public Function GetPatientEncountersByPatientID(ByVal PatientID As String) As PatientInfoObject Implements Brirezo.EvveroPatient.IPatientService.GetPatientEncountersByPatientID
            Return MyBase.Channel.GetPatientEncountersByPatientID(PatientID)
        End Function
        
        ''' <summary>
        ''' Sends the same argument as GetPatientEncountersByPatientID and differs only in the
        ''' service operation it invokes, so any difference in which encounters come back is decided
        ''' by the service.
        ''' </summary>
        Public Function GetAllPatientEncountersByPatientID(ByVal PatientID As String) As PatientInfoObject Implements Brirezo.EvveroPatient.IPatientService.GetAllPatientEncountersByPatientID
            Return MyBase.Channel.GetAllPatientEncountersByPatientID(PatientID)
        End Function
        
        Public Function GetPatientInfo(ByVal PatientID As String) As PatientObject Implements Brirezo.EvveroPatient.IPatientService.GetPatientInfo
            Return MyBase.Channel.GetPatientInfo(PatientID)
        End Function
        
        Public Function GetPatientInfoByNationalCode(ByVal NationalCode As String) As PatientInfoObject Implements Brirezo.EvveroPatient.IPatientService.GetPatientInfoByNationalCode
            Return MyBase.Channel.GetPatientInfoByNationalCode(NationalCode)
        End Function
        
        Public Function GetPatientInfoByEncounterID(ByVal EncounterID As String) As PatientInfoObject Implements Brirezo.EvveroPatient.IPatientService.GetPatientInfoByEncounterID
            Return MyBase.Channel.GetPatientInfoByEncounterID(EncounterID)
        End Function
        
        Public Function GetLaboratoryByPatientAndEncounter(ByVal PatientID As String, ByVal EncounterID As String) As LaboratoryListObject Implements Brirezo.EvveroPatient.IPatientService.GetLaboratoryByPatientAndEncounter
            Return MyBase.Channel.GetLaboratoryByPatientAndEncounter(PatientID, EncounterID)
        End Function
        
        ''' <summary>
        ''' These operations take integer ids, while the lookups above take strings, so callers
        ''' holding string ids must convert them before calling.
        ''' </summary>
        Public Function GetAdmissionPatient(ByVal _PatientID As Integer, ByVal _EncounterID As Integer) As AdmissionObject Implements Brirezo.EvveroPatient.IPatientService.GetAdmissionPatient
            Return MyBase.Channel.GetAdmissionPatient(_PatientID, _EncounterID)
        End Function
        
        Public Function GetTriageOfPatient(ByVal _EncounterID As Integer) As TriageObject Implements Brirezo.EvveroPatient.IPatientService.GetTriageOfPatient
            Return MyBase.Channel.GetTriageOfPatient(_EncounterID)
        End Function
        
        ''' <summary>
        ''' The encounter id goes out as a Double here, unlike the Integer used by the neighbouring
        ''' operations.
        ''' </summary>
        Public Function GetSequenceNumber(ByVal _EncounterID As Double) As String Implements Brirezo.EvveroPatient.IPatientService.GetSequenceNumber
            Return MyBase.Channel.GetSequenceNumber(_EncounterID)
        End Function
        
        ''' <summary>
        ''' The argument is serialized and sent by value, so anything the service fills in appears
        ''' only on the returned AdmissionObject and never on the object passed in.
        ''' </summary>
        Public Function SetAdmissionPatient(ByVal _AdmissionObject As AdmissionObject) As AdmissionObject Implements Brirezo.EvveroPatient.IPatientService.SetAdmissionPatient
            Return MyBase.Channel.SetAdmissionPatient(_AdmissionObject)
        End Function
        
        ''' <summary>
        ''' Returns only a ResultObject status rather than the updated record, so callers wanting
        ''' the stored state must fetch it again with GetAdmissionPatient.
        ''' </summary>
        Public Function UpdateAdmissionPatient(ByVal _AdnissionObject As AdmissionObject) As ResultObject Implements Brirezo.EvveroPatient.IPatientService.UpdateAdmissionPatient
            Return MyBase.Channel.UpdateAdmissionPatient(_AdnissionObject)
        End Function
        
        Public Function SetTriageForPatient(ByVal _TriageObject As TriageObject) As ResultObject Implements Brirezo.EvveroPatient.IPatientService.SetTriageForPatient
            Return MyBase.Channel.SetTriageForPatient(_TriageObject)
        End Function
    End Class
End Namespace
