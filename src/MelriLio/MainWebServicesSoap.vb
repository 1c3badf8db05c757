' Declares the SOAP operations a client calls on one remote service, in three kinds: lookups that
' return a DataTable, postings of payments, patients or reservations that return a String, Boolean
' or table, and a few calls that return plain text such as a name, a version or JSON. A caller
' gets a channel that implements this interface and calls a method. WCF then writes the arguments
' with XmlSerializer into a request tagged with that method's Action and reads the reply back into
' the declared return type. The interface keeps no state, so the order of calls is left to the
' caller, such as reading a list before posting a payment.
Imports System.Xml.Serialization

Namespace Brirezo.MelriLio
    
    ''' <summary>
    ''' Client-side contract for the hospital service. WCF builds the proxy from these attributes at
    ''' runtime, so every Action string, method name and parameter name here is part of the wire
    ''' format. The endpoint in the configuration file must name this contract as
    ''' "MelriLio.MainWebServicesSoap", and that name stays the same even if the interface is
    ''' renamed. No Namespace is given, so the contract uses the WCF default namespace, which is the
    ''' prefix every Action below starts with. Every call is synchronous: it blocks the calling
    ''' thread until the reply arrives or the binding's send timeout passes.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute(ConfigurationName:="MelriLio.MainWebServicesSoap")>  _
    Public Interface MainWebServicesSoap
        
        ''' <summary>
        ''' The return type is Object, so the contract fixes no reply type: XmlSerializer builds
        ''' whatever the reply element carries, and callers must test the runtime type before
        ''' casting. PaymentRate and PaymentType travel as Long, so only whole numbers can be sent;
        ''' an amount such as 12.5 has to be scaled or rounded first. FactorDate and FactorTime are
        ''' free text whose format this contract does not constrain.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/SmartMallAddPayment", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>  _
        Function SmartMallAddPayment(ByVal ShopNo As String, ByVal ShopUserName As String, ByVal ShopPassword As String, ByVal ShopUUID As String, ByVal PaymentRate As Long, ByVal PaymentType As Long, ByVal CustomerFirstName As String, ByVal CustomerLastName As String, ByVal MobileNumber As String, ByVal FactorNo As String, ByVal FactorDate As String, ByVal FactorTime As String, ByVal CustomerDescription As String) As Object
        
        ''' <summary>
        ''' XmlSerializer reads a DataTable as inline schema plus rows, so each returned table's
        ''' columns come from the reply, not from this contract, and callers should check column
        ''' names before indexing. FromDate and ToDate are strings, so the client checks neither
        ''' their format nor their order; a reversed range is sent as given, and the service decides
        ''' the result.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/CashLessByNationalNo", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>  _
        Function CashLessByNationalNo(ByVal FromDate As String, ByVal ToDate As String, ByVal NationalNo As String) As System.Data.DataTable
        
        ''' <summary>
        ''' A single text key is the whole request; no other filter is sent with it.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/CashLessPayForDoctors", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>  _
        Function CashLessPayForDoctors(ByVal CashCode As String) As System.Data.DataTable
        
        ''' <summary>
        ''' No arguments are sent, so the reply depends only on the service's state at call time,
        ''' and two calls in a row can return different rows.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/TebFABedriddenCurrent", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>  _
        Function TebFABedriddenCurrent() As System.Data.DataTable
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/CashLessListFullInventory", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>  _
        Function CashLessListFullInventory() As System.Data.DataTable
        
        ''' <summary>
        ''' CompanyID is a Long that goes unchecked on the client side, so zero or negative values
        ''' reach the service as they are.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ListFullEmployees", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>  _
        Function ListFullEmployees(ByVal CompanyID As Long) As System.Data.DataTable
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/CashLessListFullInsurace", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>  _
        Function CashLessListFullInsurace() As System.Data.DataTable
        
        ''' <summary>
        ''' These three beneficiary queries widen step by step: a single CurrentDate here, then a
        ''' FromDate/ToDate pair, then the same pair plus FromTime/ToTime. Each one sends
        ''' ParaclinicChildID as a Long. Each is a separate Action, so moving a caller from one to
        ''' another changes the server operation it calls, not only the filter.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/CashLessListFullBeneficiaryByTime", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>  _
        Function CashLessListFullBeneficiaryByTime(ByVal ParaclinicChildID As Long, ByVal CurrentDate As String) As System.Data.DataTable
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/CashLessListFullBeneficiaryByTimeFromDateToDate", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>  _
        Function CashLessListFullBeneficiaryByTimeFromDateToDate(ByVal ParaclinicChildID As Long, ByVal FromDate As String, ByVal ToDate As String) As System.Data.DataTable
        
        ''' <summary>
        ''' Dates and times go as four separate strings, so a window such as FromDate with FromTime
        ''' up to ToDate with ToTime is put together by the service, not the client.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/CashLessListFullBeneficiaryByTimeFromDateTimeToDateTime", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>  _
        Function CashLessListFullBeneficiaryByTimeFromDateTimeToDateTime(ByVal ParaclinicChildID As Long, ByVal FromDate As String, ByVal ToDate As String, ByVal FromTime As String, ByVal ToTime As String) As System.Data.DataTable
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/CashLessListFullParaclinic", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>  _
        Function CashLessListFullParaclinic() As System.Data.DataTable
        
        ''' <summary>
        ''' Returns a bare String rather than a table, so a lookup that finds nothing cannot be told
        ''' apart from a real name by its type alone.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/CashLessInsuranceName", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>  _
        Function CashLessInsuranceName(ByVal InsuranceCode As String) As String
        
        ''' <summary>
        ''' ParaclinicChildID is a String here but a Long in the by-time beneficiary queries above,
        ''' so a value taken from one must be converted before it is passed to the other.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/CashLessPatientManagementListFull", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>  _
        Function CashLessPatientManagementListFull(ByVal FromDate As String, ByVal ToDate As String, ByVal ParaclinicChildID As String) As System.Data.DataTable
        
        ''' <summary>
        ''' This has the same parameter list, in the same order, as
        ''' CashLessPatientManagementListFull, and the two differ only in Action. Whatever separates
        ''' their rows is decided entirely by the service.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/CashLessPatientManagementListFullWithZero", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>  _
        Function CashLessPatientManagementListFullWithZero(ByVal FromDate As String, ByVal ToDate As String, ByVal ParaclinicChildID As String) As System.Data.DataTable
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/CashLessPatientManagementByReceptionCode", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>  _
        Function CashLessPatientManagementByReceptionCode(ByVal ReceptionCode As String) As System.Data.DataTable
        
        ''' <summary>
        ''' CashLessReleaseAddPayment, CashLessAdvanceAddPayment and CashLessDrugInventoryAddPayment
        ''' share this operation's five parameters, in this order, and its String reply. A caller
        ''' can reuse the same argument values across them by switching only the method. PaymentRate
        ''' is a Long, so its range tops out at 9,223,372,036,854,775,807 and it carries no
        ''' fraction.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/CashLessPatientManagementAddPayment", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>  _
        Function CashLessPatientManagementAddPayment(ByVal ReceptionCode As String, ByVal InquiryCode As String, ByVal CardNumber As String, ByVal PaymentRate As Long, ByVal UserCode As String) As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/CashLessReleaseListFull", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>  _
        Function CashLessReleaseListFull(ByVal FromDate As String, ByVal ToDate As String) As System.Data.DataTable
        
        ''' <summary>
        ''' The signature matches CashLessPatientManagementAddPayment exactly. Because the arguments
        ''' are positional and four of them are strings, the compiler will not catch swapped
        ''' ReceptionCode, InquiryCode, CardNumber or UserCode values.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/CashLessReleaseAddPayment", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>  _
        Function CashLessReleaseAddPayment(ByVal ReceptionCode As String, ByVal InquiryCode As String, ByVal CardNumber As String, ByVal PaymentRate As Long, ByVal UserCode As String) As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ReservationListFullBeneficiary", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>  _
        Function ReservationListFullBeneficiary() As System.Data.DataTable
        
        ''' <summary>
        ''' The reply is a DataTable rather than a status flag, so the outcome of the booking has to
        ''' be read from its rows. TurnNo and PaymentRate are Longs, while SetDate and SetTime are
        ''' free text.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ReservationAdd", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>  _
        Function ReservationAdd(ByVal SetDate As String, ByVal SetTime As String, ByVal NationalNo As String, ByVal FirstName As String, ByVal Lastname As String, ByVal MobileNumber As String, ByVal Nezam As String, ByVal PaymentRate As Long, ByVal InquiryCode As String, ByVal TurnNo As Long) As System.Data.DataTable
        
        ''' <summary>
        ''' ReservationListFullFree takes one exact ReservationDate, while the next operation takes
        ''' a FromReservationDate. Choosing between them selects a different server operation, not
        ''' just a different filter value.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ReservationListFullFree", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>  _
        Function ReservationListFullFree(ByVal BeneficiaryCode As String, ByVal ReservationDate As String) As System.Data.DataTable
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ReservationListFullFreeFromReservationDate", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>  _
        Function ReservationListFullFreeFromReservationDate(ByVal BeneficiaryCode As String, ByVal FromReservationDate As String) As System.Data.DataTable
        
        ''' <summary>
        ''' The Boolean reply reports the service's answer, so False is a normal return, not an
        ''' error. Transport failures and SOAP faults surface as exceptions instead, with fault
        ''' details read through XmlSerializer because SupportFaults is set. AdvanceRate is a
        ''' whole-number Long.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ReservationSet", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>  _
        Function ReservationSet(ByVal ID As Long, ByVal FirstName As String, ByVal LastName As String, ByVal FatherName As String, ByVal NationalNumber As String, ByVal MobileNumber As String, ByVal Tell As String, ByVal AdvanceRate As Long, ByVal ReserveTransactional As String) As Boolean
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ReservationListFullFreeBeneficiary", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>  _
        Function ReservationListFullFreeBeneficiary(ByVal ReservationDate As String) As System.Data.DataTable
        
        ''' <summary>
        ''' This sends the same FromDate and ToDate string pair as CashLessReleaseListFull, and
        ''' neither value is checked on the client side.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/CashLessAdvanceListFull", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>  _
        Function CashLessAdvanceListFull(ByVal FromDate As String, ByVal ToDate As String) As System.Data.DataTable
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/CashLessAdvanceAddPayment", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>  _
        Function CashLessAdvanceAddPayment(ByVal ReceptionCode As String, ByVal InquiryCode As String, ByVal CardNumber As String, ByVal PaymentRate As Long, ByVal UserCode As String) As String
        
        ''' <summary>
        ''' ReceptionCode here yields a String description, while
        ''' CashLessDrugInventoryByReceptionCode takes the same key and yields a table.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/CashLessDrugInventoryServiceDescription", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>  _
        Function CashLessDrugInventoryServiceDescription(ByVal ReceptionCode As String) As String
        
        ''' <summary>
        ''' CashDate and CashLessDefaultUserCode are both text. The reply is a DataTable, so the
        ''' result of the approval is read from the returned rows.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/CashLessApprove", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>  _
        Function CashLessApprove(ByVal CashDate As String, ByVal CashLessDefaultUserCode As String) As System.Data.DataTable
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/CashLessDrugInventoryByReceptionCode", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>  _
        Function CashLessDrugInventoryByReceptionCode(ByVal ReceptionCode As String) As System.Data.DataTable
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/CashLessOtherListFull", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>  _
        Function CashLessOtherListFull() As System.Data.DataTable
        
        ''' <summary>
        ''' The record key is a Long OtherID rather than a String ReceptionCode. The other four
        ''' parameters keep the same order and types as the other AddPayment operations.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/CashLessOtherAddPayment", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>  _
        Function CashLessOtherAddPayment(ByVal OtherID As Long, ByVal InquiryCode As String, ByVal CardNumber As String, ByVal PaymentRate As Long, ByVal UserCode As String) As String
        
        ''' <summary>
        ''' This pair mirrors the patient-management list pair: identical parameters, with
        ''' InventoryID as a Long, and two Actions. Only the service decides how the WithZero
        ''' variant's rows differ.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/CashLessDrugInventoryListFull", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>  _
        Function CashLessDrugInventoryListFull(ByVal FromDate As String, ByVal ToDate As String, ByVal InventoryID As Long) As System.Data.DataTable
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/CashLessDrugInventoryListFullWithZero", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>  _
        Function CashLessDrugInventoryListFullWithZero(ByVal FromDate As String, ByVal ToDate As String, ByVal InventoryID As Long) As System.Data.DataTable
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/CashLessDrugInventoryAddPayment", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>  _
        Function CashLessDrugInventoryAddPayment(ByVal ReceptionCode As String, ByVal InquiryCode As String, ByVal CardNumber As String, ByVal PaymentRate As Long, ByVal UserCode As String) As String
        
        ''' <summary>
        ''' It takes no arguments, so it exercises the endpoint and binding without any input to
        ''' prepare, and returns plain text.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/Version", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>  _
        Function Version() As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/CashLessCustomerName", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>  _
        Function CashLessCustomerName() As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/CashLessListFullBeneficiary", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>  _
        Function CashLessListFullBeneficiary() As System.Data.DataTable
        
        ''' <summary>
        ''' All three keys go as strings, including ParaclinicChildID. The reply is a DataTable, so
        ''' any record the service creates is reported in its rows rather than as a single value.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/CashLessAddPatient", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>  _
        Function CashLessAddPatient(ByVal ParaclinicChildID As String, ByVal NationalNo As String, ByVal BeneficiaryCode As String) As System.Data.DataTable
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/CashLessListFullService", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>  _
        Function CashLessListFullService() As System.Data.DataTable
        
        ''' <summary>
        ''' BedriddenCurrentList takes no filter, while the next operation narrows the same request
        ''' by a BedCode string.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/BedriddenCurrentList", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>  _
        Function BedriddenCurrentList() As System.Data.DataTable
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/BedriddenCurrentListByBedCode", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>  _
        Function BedriddenCurrentListByBedCode(ByVal BedCode As String) As System.Data.DataTable
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/BedList", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>  _
        Function BedList() As System.Data.DataTable
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/DoctorsInList", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>  _
        Function DoctorsInList() As System.Data.DataTable
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/DoctorList", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>  _
        Function DoctorList() As System.Data.DataTable
        
        ''' <summary>
        ''' All four filters are required String parameters with no optional overloads, so every
        ''' call must supply each one. How the service treats an unused filter is not defined by
        ''' this contract.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/Clinic_Reception_List", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>  _
        Function Clinic_Reception_List(ByVal DocumentCode As String, ByVal ReceptionCode As String, ByVal BeneficiaryCode As String, ByVal ReceptionDate As String) As System.Data.DataTable
        
        ''' <summary>
        ''' ReferralDate is free text, like the other date parameters here.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/CheckupList", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>  _
        Function CheckupList(ByVal ReferralDate As String) As System.Data.DataTable
        
        ''' <summary>
        ''' From here through Clinic_list, most operations are parameterless catalogue reads, each
        ''' returning a DataTable whose columns come from the reply.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/Patient_list", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>  _
        Function Patient_list() As System.Data.DataTable
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/Patient_record", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>  _
        Function Patient_record(ByVal ReceptionCode As String) As System.Data.DataTable
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/Physician_list", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>  _
        Function Physician_list() As System.Data.DataTable
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/Disease_List", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>  _
        Function Disease_List() As System.Data.DataTable
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/BirthLocation_List", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>  _
        Function BirthLocation_List() As System.Data.DataTable
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/Relative_List", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>  _
        Function Relative_List() As System.Data.DataTable
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/Religion_List", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>  _
        Function Religion_List() As System.Data.DataTable
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/Ward_List", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>  _
        Function Ward_List() As System.Data.DataTable
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/Insurance_list", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>  _
        Function Insurance_list() As System.Data.DataTable
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/Drug_list", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>  _
        Function Drug_list() As System.Data.DataTable
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/Laboratory_testList", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>  _
        Function Laboratory_testList() As System.Data.DataTable
        
        ''' <summary>
        ''' This query is keyed by NationalNo, while the two result operations after it are keyed by
        ''' ReferralCode.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/LaboratoryAnswerByNationalCode", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>  _
        Function LaboratoryAnswerByNationalCode(ByVal NationalNo As String) As System.Data.DataTable
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/LaboratoryAnswer", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>  _
        Function LaboratoryAnswer(ByVal ReferralCode As String) As System.Data.DataTable
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/XRayAnswer", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>  _
        Function XRayAnswer(ByVal ReferralCode As String) As System.Data.DataTable
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/Radiology_testList", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>  _
        Function Radiology_testList() As System.Data.DataTable
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/Operation_list", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>  _
        Function Operation_list() As System.Data.DataTable
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/Clinic_list", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>  _
        Function Clinic_list() As System.Data.DataTable
        
        ''' <summary>
        ''' JSON comes back inside a SOAP string element, so XmlSerializer passes the text through
        ''' unchanged and callers must parse it themselves. An error from the service reaches the
        ''' caller as a fault, not as JSON.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/JSONReportMainList", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>  _
        Function JSONReportMainList() As String
        
        ''' <summary>
        ''' The contract does not link CategoryID to the text from JSONReportMainList. A caller that
        ''' takes the ID from that JSON must parse it into a Long before calling.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/JSONReportReportList", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>  _
        Function JSONReportReportList(ByVal CategoryID As Long) As String
        
        ''' <summary>
        ''' All three inputs are strings, so a year such as 1990 must be sent as the text "1990".
        ''' The String reply is returned as it is, with no parsing by the client.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/MinistryHealthIdentityActivated", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>  _
        Function MinistryHealthIdentityActivated(ByVal NationalNumber As String, ByVal BirthYear As String, ByVal PostNo As String) As String
    End Interface
    
End Namespace
