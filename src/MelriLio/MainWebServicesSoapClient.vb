' Forwards calls to a remote SOAP service described by the MainWebServicesSoap contract, covering
' payments, patients, reservations, beds, doctors, laboratory results and reports.
' MainWebServicesSoapClient holds no state of its own: its constructors choose how ClientBase
' builds the channel, and every operation passes its arguments unchanged to that channel and
' returns the service's answer. Most lookups come back as System.Data.DataTable, while the
' add-payment calls return a String, ReservationSet a Boolean and SmartMallAddPayment an Object,
' so callers must know which shape to expect. Calls block until a reply or a fault arrives, and
' errors surface as exceptions from the channel.
Option Strict On
Option Explicit On

Namespace Brirezo.MelriLio
    
    ''' <summary>
    ''' ClientBase keeps one channel per instance, so once that channel has faulted the client
    ''' cannot be reused and must be aborted and replaced. Successful calls can share one instance.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class MainWebServicesSoapClient
        Inherits System.ServiceModel.ClientBase(Of Brirezo.MelriLio.MainWebServicesSoap)
        Implements Brirezo.MelriLio.MainWebServicesSoap
        
        ''' <summary>
        ''' Reads the MainWebServicesSoap endpoint from the application configuration; with none, or
        ''' with several and no name given, ClientBase throws.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' endpointConfigurationName picks one endpoint element by name, which matters when the
        ''' configuration lists several endpoints for this contract.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Builds the client from code alone, for example from a binding and an EndpointAddress
        ''' made at run time, bypassing configuration.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' The result is typed Object, so under Option Strict On callers must convert it
        ''' explicitly, and its actual type is whatever the service returns. The shop credentials
        ''' and identifiers are sent in every call as ordinary string arguments. PaymentRate and
        ''' PaymentType are Long, and the factor date and time are strings left for the service to
        ''' interpret.
        ''' </summary>
        Public Function SmartMallAddPayment(ByVal ShopNo As String, ByVal ShopUserName As String, ByVal ShopPassword As String, ByVal ShopUUID As String, ByVal PaymentRate As Long, ByVal PaymentType As Long, ByVal CustomerFirstName As String, ByVal CustomerLastName As String, ByVal MobileNumber As String, ByVal FactorNo As String, ByVal FactorDate As String, ByVal FactorTime As String, ByVal CustomerDescription As String) As Object Implements Brirezo.MelriLio.MainWebServicesSoap.SmartMallAddPayment
            Return MyBase.Channel.SmartMallAddPayment(ShopNo, ShopUserName, ShopPassword, ShopUUID, PaymentRate, PaymentType, CustomerFirstName, CustomerLastName, MobileNumber, FactorNo, FactorDate, FactorTime, CustomerDescription)
        End Function
        
        ''' <summary>
        ''' FromDate and ToDate are passed exactly as given, with no format check or ordering, so a
        ''' reversed or malformed range goes to the service as is.
        ''' </summary>
        Public Function CashLessByNationalNo(ByVal FromDate As String, ByVal ToDate As String, ByVal NationalNo As String) As System.Data.DataTable Implements Brirezo.MelriLio.MainWebServicesSoap.CashLessByNationalNo
            Return MyBase.Channel.CashLessByNationalNo(FromDate, ToDate, NationalNo)
        End Function
        
        Public Function CashLessPayForDoctors(ByVal CashCode As String) As System.Data.DataTable Implements Brirezo.MelriLio.MainWebServicesSoap.CashLessPayForDoctors
            Return MyBase.Channel.CashLessPayForDoctors(CashCode)
        End Function
        
        ''' <summary>
        ''' Visual Basic allows parameterless operations to be invoked without an argument list.
        ''' Each call still goes over the wire every time, with nothing cached.
        ''' </summary>
        Public Function TebFABedriddenCurrent() As System.Data.DataTable Implements Brirezo.MelriLio.MainWebServicesSoap.TebFABedriddenCurrent
            Return MyBase.Channel.TebFABedriddenCurrent
        End Function
        
        Public Function CashLessListFullInventory() As System.Data.DataTable Implements Brirezo.MelriLio.MainWebServicesSoap.CashLessListFullInventory
            Return MyBase.Channel.CashLessListFullInventory
        End Function
        
        ''' <summary>
        ''' CompanyID is Long, while several other operations take identifiers as String, so callers
        ''' must match each signature exactly.
        ''' </summary>
        Public Function ListFullEmployees(ByVal CompanyID As Long) As System.Data.DataTable Implements Brirezo.MelriLio.MainWebServicesSoap.ListFullEmployees
            Return MyBase.Channel.ListFullEmployees(CompanyID)
        End Function
        
        Public Function CashLessListFullInsurace() As System.Data.DataTable Implements Brirezo.MelriLio.MainWebServicesSoap.CashLessListFullInsurace
            Return MyBase.Channel.CashLessListFullInsurace
        End Function
        
        ''' <summary>
        ''' ParaclinicChildID is Long in the three beneficiary-by-time operations but String in
        ''' CashLessPatientManagementListFull, CashLessPatientManagementListFullWithZero and
        ''' CashLessAddPatient. The same identifier therefore needs converting depending on the
        ''' call.
        ''' </summary>
        Public Function CashLessListFullBeneficiaryByTime(ByVal ParaclinicChildID As Long, ByVal CurrentDate As String) As System.Data.DataTable Implements Brirezo.MelriLio.MainWebServicesSoap.CashLessListFullBeneficiaryByTime
            Return MyBase.Channel.CashLessListFullBeneficiaryByTime(ParaclinicChildID, CurrentDate)
        End Function
        
        ''' <summary>
        ''' The three beneficiary-by-time operations differ only in the window they send: one date,
        ''' a date range, or a date range plus FromTime and ToTime. Each is a separate service
        ''' operation, not an overload.
        ''' </summary>
        Public Function CashLessListFullBeneficiaryByTimeFromDateToDate(ByVal ParaclinicChildID As Long, ByVal FromDate As String, ByVal ToDate As String) As System.Data.DataTable Implements Brirezo.MelriLio.MainWebServicesSoap.CashLessListFullBeneficiaryByTimeFromDateToDate
            Return MyBase.Channel.CashLessListFullBeneficiaryByTimeFromDateToDate(ParaclinicChildID, FromDate, ToDate)
        End Function
        
        Public Function CashLessListFullBeneficiaryByTimeFromDateTimeToDateTime(ByVal ParaclinicChildID As Long, ByVal FromDate As String, ByVal ToDate As String, ByVal FromTime As String, ByVal ToTime As String) As System.Data.DataTable Implements Brirezo.MelriLio.MainWebServicesSoap.CashLessListFullBeneficiaryByTimeFromDateTimeToDateTime
            Return MyBase.Channel.CashLessListFullBeneficiaryByTimeFromDateTimeToDateTime(ParaclinicChildID, FromDate, ToDate, FromTime, ToTime)
        End Function
        
        Public Function CashLessListFullParaclinic() As System.Data.DataTable Implements Brirezo.MelriLio.MainWebServicesSoap.CashLessListFullParaclinic
            Return MyBase.Channel.CashLessListFullParaclinic
        End Function
        
        ''' <summary>
        ''' Returns a single String for one InsuranceCode, whereas CashLessListFullInsurace above
        ''' returns a whole table.
        ''' </summary>
        Public Function CashLessInsuranceName(ByVal InsuranceCode As String) As String Implements Brirezo.MelriLio.MainWebServicesSoap.CashLessInsuranceName
            Return MyBase.Channel.CashLessInsuranceName(InsuranceCode)
        End Function
        
        ''' <summary>
        ''' This operation and its WithZero variant below take identical arguments, so swapping one
        ''' call for the other compiles without complaint.
        ''' </summary>
        Public Function CashLessPatientManagementListFull(ByVal FromDate As String, ByVal ToDate As String, ByVal ParaclinicChildID As String) As System.Data.DataTable Implements Brirezo.MelriLio.MainWebServicesSoap.CashLessPatientManagementListFull
            Return MyBase.Channel.CashLessPatientManagementListFull(FromDate, ToDate, ParaclinicChildID)
        End Function
        
        Public Function CashLessPatientManagementListFullWithZero(ByVal FromDate As String, ByVal ToDate As String, ByVal ParaclinicChildID As String) As System.Data.DataTable Implements Brirezo.MelriLio.MainWebServicesSoap.CashLessPatientManagementListFullWithZero
            Return MyBase.Channel.CashLessPatientManagementListFullWithZero(FromDate, ToDate, ParaclinicChildID)
        End Function
        
        ''' <summary>
        ''' ReceptionCode is a String here, while PaymentObject in the payment client holds its
        ''' ReceptionCode as a Double, so passing values between the two needs explicit formatting.
        ''' </summary>
        Public Function CashLessPatientManagementByReceptionCode(ByVal ReceptionCode As String) As System.Data.DataTable Implements Brirezo.MelriLio.MainWebServicesSoap.CashLessPatientManagementByReceptionCode
            Return MyBase.Channel.CashLessPatientManagementByReceptionCode(ReceptionCode)
        End Function
        
        ''' <summary>
        ''' Four of the five positional parameters are String, so swapping ReceptionCode,
        ''' InquiryCode, CardNumber or UserCode still compiles and sends values under the wrong
        ''' names. CashLessReleaseAddPayment, CashLessAdvanceAddPayment and
        ''' CashLessDrugInventoryAddPayment have the same signature and need the same care.
        ''' </summary>
        Public Function CashLessPatientManagementAddPayment(ByVal ReceptionCode As String, ByVal InquiryCode As String, ByVal CardNumber As String, ByVal PaymentRate As Long, ByVal UserCode As String) As String Implements Brirezo.MelriLio.MainWebServicesSoap.CashLessPatientManagementAddPayment
            Return MyBase.Channel.CashLessPatientManagementAddPayment(ReceptionCode, InquiryCode, CardNumber, PaymentRate, UserCode)
        End Function
        
        Public Function CashLessReleaseListFull(ByVal FromDate As String, ByVal ToDate As String) As System.Data.DataTable Implements Brirezo.MelriLio.MainWebServicesSoap.CashLessReleaseListFull
            Return MyBase.Channel.CashLessReleaseListFull(FromDate, ToDate)
        End Function
        
        Public Function CashLessReleaseAddPayment(ByVal ReceptionCode As String, ByVal InquiryCode As String, ByVal CardNumber As String, ByVal PaymentRate As Long, ByVal UserCode As String) As String Implements Brirezo.MelriLio.MainWebServicesSoap.CashLessReleaseAddPayment
            Return MyBase.Channel.CashLessReleaseAddPayment(ReceptionCode, InquiryCode, CardNumber, PaymentRate, UserCode)
        End Function
        
        Public Function ReservationListFullBeneficiary() As System.Data.DataTable Implements Brirezo.MelriLio.MainWebServicesSoap.ReservationListFullBeneficiary
            Return MyBase.Channel.ReservationListFullBeneficiary
        End Function
        
        ''' <summary>
        ''' Whatever the service reports comes back as table rows rather than a flag. TurnNo and
        ''' PaymentRate are Long, and every other argument is a string.
        ''' </summary>
        Public Function ReservationAdd(ByVal SetDate As String, ByVal SetTime As String, ByVal NationalNo As String, ByVal FirstName As String, ByVal Lastname As String, ByVal MobileNumber As String, ByVal Nezam As String, ByVal PaymentRate As Long, ByVal InquiryCode As String, ByVal TurnNo As Long) As System.Data.DataTable Implements Brirezo.MelriLio.MainWebServicesSoap.ReservationAdd
            Return MyBase.Channel.ReservationAdd(SetDate, SetTime, NationalNo, FirstName, Lastname, MobileNumber, Nezam, PaymentRate, InquiryCode, TurnNo)
        End Function
        
        Public Function ReservationListFullFree(ByVal BeneficiaryCode As String, ByVal ReservationDate As String) As System.Data.DataTable Implements Brirezo.MelriLio.MainWebServicesSoap.ReservationListFullFree
            Return MyBase.Channel.ReservationListFullFree(BeneficiaryCode, ReservationDate)
        End Function
        
        ''' <summary>
        ''' Takes a single FromReservationDate instead of ReservationListFullFree's exact
        ''' ReservationDate. Both put BeneficiaryCode first, so the argument order matches.
        ''' </summary>
        Public Function ReservationListFullFreeFromReservationDate(ByVal BeneficiaryCode As String, ByVal FromReservationDate As String) As System.Data.DataTable Implements Brirezo.MelriLio.MainWebServicesSoap.ReservationListFullFreeFromReservationDate
            Return MyBase.Channel.ReservationListFullFreeFromReservationDate(BeneficiaryCode, FromReservationDate)
        End Function
        
        ''' <summary>
        ''' Unlike ReservationAdd, this returns a Boolean. ID and AdvanceRate are Long, and
        ''' ReserveTransactional is passed as a String.
        ''' </summary>
        Public Function ReservationSet(ByVal ID As Long, ByVal FirstName As String, ByVal LastName As String, ByVal FatherName As String, ByVal NationalNumber As String, ByVal MobileNumber As String, ByVal Tell As String, ByVal AdvanceRate As Long, ByVal ReserveTransactional As String) As Boolean Implements Brirezo.MelriLio.MainWebServicesSoap.ReservationSet
            Return MyBase.Channel.ReservationSet(ID, FirstName, LastName, FatherName, NationalNumber, MobileNumber, Tell, AdvanceRate, ReserveTransactional)
        End Function
        
        Public Function ReservationListFullFreeBeneficiary(ByVal ReservationDate As String) As System.Data.DataTable Implements Brirezo.MelriLio.MainWebServicesSoap.ReservationListFullFreeBeneficiary
            Return MyBase.Channel.ReservationListFullFreeBeneficiary(ReservationDate)
        End Function
        
        Public Function CashLessAdvanceListFull(ByVal FromDate As String, ByVal ToDate As String) As System.Data.DataTable Implements Brirezo.MelriLio.MainWebServicesSoap.CashLessAdvanceListFull
            Return MyBase.Channel.CashLessAdvanceListFull(FromDate, ToDate)
        End Function
        
        Public Function CashLessAdvanceAddPayment(ByVal ReceptionCode As String, ByVal InquiryCode As String, ByVal CardNumber As String, ByVal PaymentRate As Long, ByVal UserCode As String) As String Implements Brirezo.MelriLio.MainWebServicesSoap.CashLessAdvanceAddPayment
            Return MyBase.Channel.CashLessAdvanceAddPayment(ReceptionCode, InquiryCode, CardNumber, PaymentRate, UserCode)
        End Function
        
        Public Function CashLessDrugInventoryServiceDescription(ByVal ReceptionCode As String) As String Implements Brirezo.MelriLio.MainWebServicesSoap.CashLessDrugInventoryServiceDescription
            Return MyBase.Channel.CashLessDrugInventoryServiceDescription(ReceptionCode)
        End Function
        
        ''' <summary>
        ''' CashDate and CashLessDefaultUserCode go to the service as given, and the returned table
        ''' is handed back without inspection.
        ''' </summary>
        Public Function CashLessApprove(ByVal CashDate As String, ByVal CashLessDefaultUserCode As String) As System.Data.DataTable Implements Brirezo.MelriLio.MainWebServicesSoap.CashLessApprove
            Return MyBase.Channel.CashLessApprove(CashDate, CashLessDefaultUserCode)
        End Function
        
        Public Function CashLessDrugInventoryByReceptionCode(ByVal ReceptionCode As String) As System.Data.DataTable Implements Brirezo.MelriLio.MainWebServicesSoap.CashLessDrugInventoryByReceptionCode
            Return MyBase.Channel.CashLessDrugInventoryByReceptionCode(ReceptionCode)
        End Function
        
        Public Function CashLessOtherListFull() As System.Data.DataTable Implements Brirezo.MelriLio.MainWebServicesSoap.CashLessOtherListFull
            Return MyBase.Channel.CashLessOtherListFull
        End Function
        
        ''' <summary>
        ''' Differs from the other add-payment calls only in its first argument, OtherID, which is a
        ''' Long rather than a ReceptionCode string.
        ''' </summary>
        Public Function CashLessOtherAddPayment(ByVal OtherID As Long, ByVal InquiryCode As String, ByVal CardNumber As String, ByVal PaymentRate As Long, ByVal UserCode As String) As String Implements Brirezo.MelriLio.MainWebServicesSoap.CashLessOtherAddPayment
            Return MyBase.Channel.CashLessOtherAddPayment(OtherID, InquiryCode, CardNumber, PaymentRate, UserCode)
        End Function
        
        Public Function CashLessDrugInventoryListFull(ByVal FromDate As String, ByVal ToDate As String, ByVal InventoryID As Long) As System.Data.DataTable Implements Brirezo.MelriLio.MainWebServicesSoap.CashLessDrugInventoryListFull
            Return MyBase.Channel.CashLessDrugInventoryListFull(FromDate, ToDate, InventoryID)
        End Function
        
        ''' <summary>
        ''' Takes the same arguments as CashLessDrugInventoryListFull, with InventoryID as a Long;
        ''' the two are separate operations on the service.
        ''' </summary>
        Public Function CashLessDrugInventoryListFullWithZero(ByVal FromDate As String, ByVal ToDate As String, ByVal InventoryID As Long) As System.Data.DataTable Implements Brirezo.MelriLio.MainWebServicesSoap.CashLessDrugInventoryListFullWithZero
            Return MyBase.Channel.CashLessDrugInventoryListFullWithZero(FromDate, ToDate, InventoryID)
        End Function
        
        Public Function CashLessDrugInventoryAddPayment(ByVal ReceptionCode As String, ByVal InquiryCode As String, ByVal CardNumber As String, ByVal PaymentRate As Long, ByVal UserCode As String) As String Implements Brirezo.MelriLio.MainWebServicesSoap.CashLessDrugInventoryAddPayment
            Return MyBase.Channel.CashLessDrugInventoryAddPayment(ReceptionCode, InquiryCode, CardNumber, PaymentRate, UserCode)
        End Function
        
        ''' <summary>
        ''' Version and CashLessCustomerName return plain strings produced by the service, and
        ''' nothing here parses or checks them.
        ''' </summary>
        Public Function Version() As String Implements Brirezo.MelriLio.MainWebServicesSoap.Version
            Return MyBase.Channel.Version
        End Function
        
        Public Function CashLessCustomerName() As String Implements Brirezo.MelriLio.MainWebServicesSoap.CashLessCustomerName
            Return MyBase.Channel.CashLessCustomerName
        End Function
        
        Public Function CashLessListFullBeneficiary() As System.Data.DataTable Implements Brirezo.MelriLio.MainWebServicesSoap.CashLessListFullBeneficiary
            Return MyBase.Channel.CashLessListFullBeneficiary
        End Function
        
        ''' <summary>
        ''' All three arguments are strings, and the result is a DataTable rather than a code or
        ''' flag.
        ''' </summary>
        Public Function CashLessAddPatient(ByVal ParaclinicChildID As String, ByVal NationalNo As String, ByVal BeneficiaryCode As String) As System.Data.DataTable Implements Brirezo.MelriLio.MainWebServicesSoap.CashLessAddPatient
            Return MyBase.Channel.CashLessAddPatient(ParaclinicChildID, NationalNo, BeneficiaryCode)
        End Function
        
        Public Function CashLessListFullService() As System.Data.DataTable Implements Brirezo.MelriLio.MainWebServicesSoap.CashLessListFullService
            Return MyBase.Channel.CashLessListFullService
        End Function
        
        Public Function BedriddenCurrentList() As System.Data.DataTable Implements Brirezo.MelriLio.MainWebServicesSoap.BedriddenCurrentList
            Return MyBase.Channel.BedriddenCurrentList
        End Function
        
        ''' <summary>
        ''' BedCode narrows the current bedridden list to one bed; BedriddenCurrentList above is the
        ''' unfiltered form.
        ''' </summary>
        Public Function BedriddenCurrentListByBedCode(ByVal BedCode As String) As System.Data.DataTable Implements Brirezo.MelriLio.MainWebServicesSoap.BedriddenCurrentListByBedCode
            Return MyBase.Channel.BedriddenCurrentListByBedCode(BedCode)
        End Function
        
        Public Function BedList() As System.Data.DataTable Implements Brirezo.MelriLio.MainWebServicesSoap.BedList
            Return MyBase.Channel.BedList
        End Function
        
        Public Function DoctorsInList() As System.Data.DataTable Implements Brirezo.MelriLio.MainWebServicesSoap.DoctorsInList
            Return MyBase.Channel.DoctorsInList
        End Function
        
        Public Function DoctorList() As System.Data.DataTable Implements Brirezo.MelriLio.MainWebServicesSoap.DoctorList
            Return MyBase.Channel.DoctorList
        End Function
        
        ''' <summary>
        ''' All four filters are strings, sent in the order DocumentCode, ReceptionCode,
        ''' BeneficiaryCode, ReceptionDate. How empty values are treated is left to the service.
        ''' </summary>
        Public Function Clinic_Reception_List(ByVal DocumentCode As String, ByVal ReceptionCode As String, ByVal BeneficiaryCode As String, ByVal ReceptionDate As String) As System.Data.DataTable Implements Brirezo.MelriLio.MainWebServicesSoap.Clinic_Reception_List
            Return MyBase.Channel.Clinic_Reception_List(DocumentCode, ReceptionCode, BeneficiaryCode, ReceptionDate)
        End Function
        
        ''' <summary>
        ''' ReferralDate is a string, with no local date handling.
        ''' </summary>
        Public Function CheckupList(ByVal ReferralDate As String) As System.Data.DataTable Implements Brirezo.MelriLio.MainWebServicesSoap.CheckupList
            Return MyBase.Channel.CheckupList(ReferralDate)
        End Function
        
        ''' <summary>
        ''' Patient_list takes no filter and returns the service's whole table, while Patient_record
        ''' below narrows it to one ReceptionCode.
        ''' </summary>
        Public Function Patient_list() As System.Data.DataTable Implements Brirezo.MelriLio.MainWebServicesSoap.Patient_list
            Return MyBase.Channel.Patient_list
        End Function
        
        Public Function Patient_record(ByVal ReceptionCode As String) As System.Data.DataTable Implements Brirezo.MelriLio.MainWebServicesSoap.Patient_record
            Return MyBase.Channel.Patient_record(ReceptionCode)
        End Function
        
        Public Function Physician_list() As System.Data.DataTable Implements Brirezo.MelriLio.MainWebServicesSoap.Physician_list
            Return MyBase.Channel.Physician_list
        End Function
        
        ''' <summary>
        ''' The reference lists from Physician_list through Clinic_list take no arguments, and each
        ''' returns a fresh DataTable from the service on every call.
        ''' </summary>
        Public Function Disease_List() As System.Data.DataTable Implements Brirezo.MelriLio.MainWebServicesSoap.Disease_List
            Return MyBase.Channel.Disease_List
        End Function
        
        Public Function BirthLocation_List() As System.Data.DataTable Implements Brirezo.MelriLio.MainWebServicesSoap.BirthLocation_List
            Return MyBase.Channel.BirthLocation_List
        End Function
        
        Public Function Relative_List() As System.Data.DataTable Implements Brirezo.MelriLio.MainWebServicesSoap.Relative_List
            Return MyBase.Channel.Relative_List
        End Function
        
        Public Function Religion_List() As System.Data.DataTable Implements Brirezo.MelriLio.MainWebServicesSoap.Religion_List
            Return MyBase.Channel.Religion_List
        End Function
        
        Public Function Ward_List() As System.Data.DataTable Implements Brirezo.MelriLio.MainWebServicesSoap.Ward_List
            Return MyBase.Channel.Ward_List
        End Function
        
        Public Function Insurance_list() As System.Data.DataTable Implements Brirezo.MelriLio.MainWebServicesSoap.Insurance_list
            Return MyBase.Channel.Insurance_list
        End Function
        
        Public Function Drug_list() As System.Data.DataTable Implements Brirezo.MelriLio.MainWebServicesSoap.Drug_list
            Return MyBase.Channel.Drug_list
        End Function
        
        Public Function Laboratory_testList() As System.Data.DataTable Implements Brirezo.MelriLio.MainWebServicesSoap.Laboratory_testList
            Return MyBase.Channel.Laboratory_testList
        End Function
        
        ''' <summary>
        ''' This lookup takes a national number, whereas LaboratoryAnswer and XRayAnswer below take
        ''' a ReferralCode; all three return DataTables.
        ''' </summary>
        Public Function LaboratoryAnswerByNationalCode(ByVal NationalNo As String) As System.Data.DataTable Implements Brirezo.MelriLio.MainWebServicesSoap.LaboratoryAnswerByNationalCode
            Return MyBase.Channel.LaboratoryAnswerByNationalCode(NationalNo)
        End Function
        
        Public Function LaboratoryAnswer(ByVal ReferralCode As String) As System.Data.DataTable Implements Brirezo.MelriLio.MainWebServicesSoap.LaboratoryAnswer
            Return MyBase.Channel.LaboratoryAnswer(ReferralCode)
        End Function
        
        Public Function XRayAnswer(ByVal ReferralCode As String) As System.Data.DataTable Implements Brirezo.MelriLio.MainWebServicesSoap.XRayAnswer
            Return MyBase.Channel.XRayAnswer(ReferralCode)
        End Function
        
        Public Function Radiology_testList() As System.Data.DataTable Implements Brirezo.MelriLio.MainWebServicesSoap.Radiology_testList
            Return MyBase.Channel.Radiology_testList
        End Function
        
        Public Function Operation_list() As System.Data.DataTable Implements Brirezo.MelriLio.MainWebServicesSoap.Operation_list
            Return MyBase.Channel.Operation_list
        End Function
        
        Public Function Clinic_list() As System.Data.DataTable Implements Brirezo.MelriLio.MainWebServicesSoap.Clinic_list
            Return MyBase.Channel.Clinic_list
        End Function
        
        ''' <summary>
        ''' The report operations return a String that the caller must parse itself, since no
        ''' deserialization happens in this client.
        ''' </summary>
        Public Function JSONReportMainList() As String Implements Brirezo.MelriLio.MainWebServicesSoap.JSONReportMainList
            Return MyBase.Channel.JSONReportMainList
        End Function
        
        ''' <summary>
        ''' CategoryID is a Long passed through unchanged, and the report list for it comes back as
        ''' text.
        ''' </summary>
        Public Function JSONReportReportList(ByVal CategoryID As Long) As String Implements Brirezo.MelriLio.MainWebServicesSoap.JSONReportReportList
            Return MyBase.Channel.JSONReportReportList(CategoryID)
        End Function
        
        ''' <summary>
        ''' NationalNumber, BirthYear and PostNo are all strings, so BirthYear is not range-checked
        ''' here. The service's reply is returned as a String.
        ''' </summary>
        Public Function MinistryHealthIdentityActivated(ByVal NationalNumber As String, ByVal BirthYear As String, ByVal PostNo As String) As String Implements Brirezo.MelriLio.MainWebServicesSoap.MinistryHealthIdentityActivated
            Return MyBase.Channel.MinistryHealthIdentityActivated(NationalNumber, BirthYear, PostNo)
        End Function
    End Class
End Namespace
