' Fetches cashless patient lists, tile lists and insurance lists from the MelriLio SOAP web
' service, and turns each returned DataTable row into a Patient through Set_PatientData. The fetch
' methods catch their own exceptions and hand back, or raise through PatientsDataRecieved, a
' single element whose Error field is set, so callers tell failure apart by Error and not by
' count. The tile lists keep only the service rows whose IDs appear as the first tab-separated
' field of lines in local text files in the application folder. The date-window lists may move
' their start date back one day through PreHour and PreDate, which work on yyyymmdd and hhmm
' integers. After the POS step, tp1_Start posts the card payment to the AddPayment operation that
' matches the Patient's ServiceType and reports the outcome through PatientPaymentDataSend.
Imports Brirezo.POS
Imports System.Windows
Imports System.Data.SqlClient
Namespace Brirezo
Public Class MelriLioModule

#Region "Properties"
    ''' <summary>The cashier user code that the AddPayment operations record.</summary>
    Public Shared UserCode As String = SettingReader.Read("MelriLioModule.UserCode", "")
    ''' <summary>
    ''' جهت نمایش آخرین بیماران در صفحه نخست
    ''' </summary>
    ''' <remarks></remarks>
    Dim DescOrder As Boolean = True
#End Region

#Region "Structures And Events"
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
#Region "Structures"
    ''' <summary>
    ''' اطلاعات بیمه های رسمی
    ''' </summary>
    ''' <remarks></remarks>
    Public Structure FullInsurance
        Public ID As Integer
        Public Topic As String
        ''' <summary>
        ''' Set only on the single element returned when the fetch fails; ID and Topic then keep
        ''' their default values.
        ''' </summary>
        Public [Error] As String
    End Structure
    ''' <summary>
    ''' Replaced only after a successful CashLessListFullInsurace. A failed call leaves the previous
    ''' array in place, and the field is Nothing until the first success.
    ''' </summary>
    Dim InsuranceList_Global() As FullInsurance
    ''' <summary>
    ''' اطلاعات خدمات پاراکلینیک
    ''' </summary>
    ''' <remarks></remarks>
    Public Structure Paraclinic
        Public Topic As String
        Public ID As Integer
        Public ScheduleCount As Integer
        ''' <summary>
        ''' Set only on the single failure element that the tile lists return; check it before using
        ''' ID or Topic.
        ''' </summary>
        Public [Error] As String
        Public PosAccountNo As String
    End Structure
    ''' <summary>
    ''' اطلاعات بیماران
    ''' </summary>
    ''' <remarks></remarks>

    Public Structure Patient
        ''' <summary>
        ''' Res takes the web service's answer from tp1_Start. Error is set either on the single
        ''' failure element of a list or on a failed payment.
        ''' </summary>
        Dim Res, [Error] As String
        Dim ServiceDescription, CashDescription, ReceptionCode, ReceptionCode2, ReceptionCode3 As String
        Dim ReceptionCodes As List(Of String)
        Dim FirstName, LastName As String
        Dim ReceptionDate As String
        Dim ReceptionDates As List(Of String)
        Dim ReceptionTime As String
        Dim ReceptionName As String
        ''' <summary>
        ''' Amount and ENDRate are both loaded from PayBills.PayAmount. ENDRate is the sum sent to
        ''' AddPayment and the value the paraclinic list filters on.
        ''' </summary>
        Dim Amount As Long
        Dim MelliCode As String
        Dim MelliCodes As List(Of String)
        Dim Comment As String
        Dim ENDRate As Long
        Dim ENDRates As List(Of Long)
        Dim FreeRate As Long
        Dim ActualPrice As Double
        Dim FreeRates As List(Of Long)
        Dim PatientRate As Long
        Dim PatientRates As List(Of Long)
        Dim PaymentRate As Long
        Dim DiscountRate As Long
        Dim DiscountRates As List(Of Long)
        Dim RemainingRate As Long
        Dim RemainingRates As List(Of Long)
        Dim SubsidyRate As Long
        Dim SubsidyRates As List(Of Long)
        Dim DiscountAmountRates As List(Of Long)
        Dim InsuranceRate As Long
        Dim InsuranceRates As List(Of Long)
        Dim InsuranceCode As String
        Dim InsuranceCodes As List(Of String)
        Dim InsuranceName As String
        Dim InsuranceNames As List(Of String)
        Dim ParaclinicName As String
        Dim ParaclinicNames As List(Of String)
        Dim ParaclinicCodes As List(Of String)
        Dim LocationNames As List(Of String)
        Dim HospitalName As String
        Dim ParaclinicReceptionCode As String
        Dim ParaclinicReceptionCodes As List(Of String)
        Dim ParaclinicCode As String
        Dim PasCode As String
        Dim PasCodes As List(Of String)
        Dim BeneficiaryName As String
        Dim BeneficiaryNames As List(Of String)
        Dim InsuranceSupplementaryName As String
        Dim InsuranceSupplementaryRate As Long
        Dim InsuranceSupplementaryRates As List(Of Long)
        ''' <summary>
        ''' tp1_Start reads CardNumber from this, so it must be filled from the POS response before
        ''' the Patient is passed there.
        ''' </summary>
        Dim PaymentData As POS.POS.POSResponseData
        Dim Raise As Boolean
        Dim Sex As String
        Dim Age As String
        Dim AgeType As String
        Dim CashName As String
        Dim Bastari As String
        ''' <summary>
        ''' Set by each list method after Set_PatientData, and it selects the AddPayment operation
        ''' in tp1_Start. Its default value, Paraclinic, goes to the same Case Else branch as an
        ''' explicit Paraclinic.
        ''' </summary>
        Dim ServiceType As ServiceType
        Dim PatientCode As String
        Dim PatientRecordNo As String
        Dim CashActivityType As String
        Dim PayBillType As String
        Dim FileNo As String
        Dim ServiceNo As String
        Dim Doctor As String
        Dim ExpertName As String
        Dim DoctorSpecify As String
        Dim DoctorCode As String
        Dim ScheduleCode As String
        Dim ExpertNames As List(Of String)
        Dim Doctors As List(Of String)
        Dim Doctors_1 As List(Of String)
        Dim CashActivityTypes As List(Of String)
        Dim DoctorCodes As List(Of String)
        Dim ScheduleCodes As List(Of String)
        Dim Admit_Types As List(Of String)
        Dim Admit_Date As String
        Dim Admit_Dates As List(Of String)
        Dim ScheduleTimes As List(Of String)
        Dim Bill_Nos As List(Of String)
        Dim DoctorRooms As List(Of String)
        Dim Commit_Costs As List(Of String)
        Dim Barcodes As List(Of String)
        Dim Services As List(Of String)
        Dim Radiologists As List(Of String)
        Dim Users As List(Of String)
        Dim LabAnswerCodes As List(Of String)
        Dim LabTraceNos As List(Of String)
        Dim LabAnswerDates As List(Of String)
        Dim ReceptTypes As List(Of String)
        Dim SelectedItems As List(Of String)
        Dim PosAccountNos As List(Of String)
        Dim PurchaseIDs As List(Of String)
        Dim MasterServices As List(Of String)
        Dim MasterMasterServices As List(Of String)
        Dim HIDCodes As List(Of String)
        Dim GetPrintData As Boolean
        Dim Mobile As String
        ''' <summary>
        ''' Falls back to ReceptionCode when the row has no InquiryCode or holds an empty one, so it
        ''' always has a value to send.
        ''' </summary>
        Dim Inquirycode As String
        Dim Nobat As String
        Dim MedicalPrice, DrugPrice, MatPrice As Long
        Dim ID1, ID2, ID3, IBAN1, IBAN2, IBAN3 As String
        Public Drugs As List(Of Drug)
    End Structure
    ''' <summary>
    ''' اطلاعات داروهای بیمار
    ''' </summary>
    ''' <remarks></remarks>
    Public Structure Drug
        Dim Topic As String
        Dim Number As Integer
        Dim price As UInt64
        Dim PatientShare As UInt64
        Dim InsuranceShare As UInt64
    End Structure
    ''' <summary>
    ''' اطلاعات پزشکان
    ''' </summary>
    ''' <remarks></remarks>
    Public Structure Doctor
        Dim Code As String
        Dim FirstName As String
        Dim LastName As String
        Dim SpecifyCode As String
        Dim SpecifyName As String
        Dim ScheduleCount As Integer
        Dim [Error] As String
    End Structure
    ''' <summary>
    ''' Dates are yyyymmdd integers. FromDate may be moved back by PreHour or replaced by the
    ''' calendar default, while ToDate is passed to the service unchanged. Paraclinic_InventoryID is
    ''' sent only by the drug and paraclinic lists.
    ''' </summary>
    Public Structure SearchCondition
        Dim Paraclinic_InventoryID As Integer
        Dim FromDate As Integer
        Dim ToDate As Integer
    End Structure
    Public Enum ServiceType
        Paraclinic
        Release
        Advance
        Drugstore
    End Enum
#End Region

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
#Region "Events"
    ''' <summary>
    ''' Raised once for each list call, with either the sorted patients or a single element whose
    ''' Error is set.
    ''' </summary>
    Public Event PatientsDataRecieved(ByVal Patients() As MelriLioModule.Patient)
    ''' <summary>
    ''' Raised by tp1_Start after each payment attempt, whether it succeeded or failed.
    ''' </summary>
    Public Event PatientPaymentDataSend(ByVal Patient As MelriLioModule.Patient)
#End Region

#End Region

#Region "Methodes"
    ''' <summary>
    ''' The tab that splits "ID&lt;tab&gt;Topic" lines in the tile files. Only the first field is
    ''' read, and it must be numeric.
    ''' </summary>
    Private cashLessKey As Char = Chr(9)

#Region "Popolate Structs"
    ''' <summary>
    ''' Returns, in the service's row order, the inventories whose Inventory.ID is listed in
    ''' InventotyCode.text. For example, a file line "12&lt;tab&gt;anything" keeps the service row
    ''' with ID 12. A missing file, or a file with no numeric first fields, throws inside the Try,
    ''' so the caller gets one element with Error set.
    ''' </summary>
    Public Function CashLessListFullInventory() As Paraclinic()
        Dim MelriLio As New MelriLio.MainWebServicesSoapClient
        Dim Out As New List(Of MelriLioModule.Paraclinic)
        Try
            Dim Dt As DataTable = MelriLio.CashLessListFullInventory()
            Dim InventotyCode As New List(Of Integer)

            If IO.File.Exists(AppDomain.CurrentDomain.BaseDirectory & "InventotyCode.text") Then
                Dim rows = IO.File.ReadAllLines(AppDomain.CurrentDomain.BaseDirectory & "InventotyCode.text")
                For Each Row In rows
                    ' Blank lines and lines whose first field is not numeric are skipped. The Add
                    ' converts the numeric text to Integer implicitly.
                    If Row = "" OrElse Not IsNumeric(Row.Split(cashLessKey)(0)) Then Continue For
                    InventotyCode.Add(Row.Split(cashLessKey)(0))
                Next
                If InventotyCode.Count = 0 Then
                    Throw New Exception("خطا در بازیابی اطلاعات انبار های پاراکلینیکی شناسایی شده در سیستم کشور کیش")
                End If
            Else
                Throw New Exception("خطا در بازیابی اطلاعات انبار های پاراکلینیکی شناسایی شده در سیستم کشور کیش")
            End If

            If Dt IsNot Nothing AndAlso Dt.Rows.Count > 0 Then
                For Each Row As DataRow In Dt.Rows
                    Dim parac As New Paraclinic
                    parac.ID = CType(Row("Inventory.ID"), Integer)
                    parac.Topic = CType(Row("Set_Inventory.Topic"), String)
                    ' The check is a linear search of the file's IDs for each row. Listing an ID
                    ' twice in the file does not add the row twice.
                    If InventotyCode.Exists(Function(y As Integer) y = parac.ID) Then
                        Out.Add(parac)
                    End If


                Next
            End If
        Catch ex As Exception
            Dim doctor As New Paraclinic
            ' A timeout or an unreachable endpoint gets a fixed connection message. Any other
            ' exception gets GetErrorMessage's text followed by the raw message.
            If ex.Message.Contains("timed") Or ex.Message.Contains("there was no endpoint listening") Then
                doctor.Error = "ارتباط با وب سرویس کشور کیش برقرار نشد"
            Else
                doctor.Error = GetErrorMessage(ex, 0, "") & vbCrLf & " " & ex.Message
            End If
            ' A single-element array carries the failure, so a caller must test Error rather than
            ' the length.
            Dim docArr(0) As Paraclinic
            docArr(0) = doctor
            Return docArr
        End Try
        Return Out.ToArray
       
    End Function

    ''' <summary>
    ''' Works like CashLessListFullInventory, but uses CashLessListFullParaclini.text and may place
    ''' two synthetic tiles first: -1 and -2, in that order, when the file lists them. The service's
    ''' paraclinics follow in row order. It also rewrites CashLessListFullParaclini1.text with every
    ''' row the service returned as "ID&lt;tab&gt;Topic", so that file can serve as a list from
    ''' which to build the filter file.
    ''' </summary>
    Public Function CashLessListFullParaclini() As Paraclinic()
        Dim MelriLio As New MelriLio.MainWebServicesSoapClient
        Dim Out As New List(Of MelriLioModule.Paraclinic)
        Try
            Dim Dt As DataTable = MelriLio.CashLessListFullParaclinic()
            Dim InventotyCode As New List(Of Integer)
            Dim InventotyCodes As New List(Of String)
            If IO.File.Exists(AppDomain.CurrentDomain.BaseDirectory & "CashLessListFullParaclini.text") Then
                Dim rows = IO.File.ReadAllLines(AppDomain.CurrentDomain.BaseDirectory & "CashLessListFullParaclini.text")
                For Each Row In rows
                    If Row = "" OrElse Not IsNumeric(Row.Split(cashLessKey)(0)) Then Continue For
                    InventotyCode.Add(Row.Split(cashLessKey)(0))
                Next
                If InventotyCode.Count = 0 Then
                    Throw New Exception("خطا در بازیابی اطلاعات انبار های پاراکلینیکی شناسایی شده در سیستم کشور کیش")
                End If
            Else
                Throw New Exception("خطا در بازیابی اطلاعات انبار های پاراکلینیکی شناسایی شده در سیستم کشور کیش")
            End If
            ''''پزشکی
            If InventotyCode.Exists(Function(x As Integer) x = -1) Then
                Dim prnc As New Paraclinic
                prnc.ID = -1
                prnc.Topic = "پزشکی"
                Out.Add(prnc)
            End If

            ''''دارویی
            If InventotyCode.Exists(Function(x As Integer) x = -2) Then
                Dim prnc As New Paraclinic
                prnc.ID = -2
                prnc.Topic = "دارویی"
                Out.Add(prnc)
            End If

            ' Deleting and then recreating the file leaves it empty. The write below then finds it
            ' in place, and the file stays empty when the service returns no rows.
            IO.File.Delete(AppDomain.CurrentDomain.BaseDirectory & "CashLessListFullParaclini1.text") : IO.File.Create(AppDomain.CurrentDomain.BaseDirectory & "CashLessListFullParaclini1.text").Close()
            If Dt IsNot Nothing AndAlso Dt.Rows.Count > 0 Then
                For Each Row As DataRow In Dt.Rows
                    Dim parac As New Paraclinic
                    parac.ID = CType(Row("ID"), Integer)
                    parac.Topic = CType(Row("Topic"), String)
                    ' Every row is recorded here, including rows the filter file does not list, so
                    ' the "1" file holds the service's full list.
                    InventotyCodes.Add(parac.ID & cashLessKey & parac.Topic)
                    If InventotyCode.Exists(Function(y As Integer) y = parac.ID) Then Out.Add(parac)
                Next
                If IO.File.Exists(AppDomain.CurrentDomain.BaseDirectory & "CashLessListFullParaclini1.text") Then IO.File.WriteAllLines(AppDomain.CurrentDomain.BaseDirectory & "CashLessListFullParaclini1.text", InventotyCodes.ToArray)

            End If
        Catch ex As Exception
            Dim doctor As New Paraclinic
            If ex.Message.Contains("timed") Or ex.Message.Contains("there was no endpoint listening") Then
                doctor.Error = "ارتباط با وب سرویس کشور کیش برقرار نشد"
            Else
                doctor.Error = GetErrorMessage(ex, 0, "") & vbCrLf & " " & ex.Message
            End If
            Dim docArr(0) As Paraclinic
            docArr(0) = doctor
            Return docArr
        End Try
        Return Out.ToArray


    End Function
    ''' <summary>
    ''' لیست کامل بیمه های رسمی را ااستخراج میکند
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CashLessListFullInsurace() As FullInsurance()
        ' No file filter here: every insurance row the service returns is kept, and the result
        ' also replaces InsuranceList_Global.
        Dim MelriLio As New MelriLio.MainWebServicesSoapClient
        Dim List As New List(Of FullInsurance)

        Try
            Dim Dt As DataTable = MelriLio.CashLessListFullInsurace()
            If Dt IsNot Nothing AndAlso Dt.Rows.Count > 0 Then
                Dim Counter As New List(Of Integer)
                For Each Row As DataRow In Dt.Rows
                    Dim Ins As New FullInsurance
                    Ins.ID = Row("InsComp.ID")
                    Ins.Topic = Row("Person_Info.Topic")
                    List.Add(Ins)
                Next

            End If

            InsuranceList_Global = List.ToArray
            Return List.ToArray
        Catch ex As Exception
            Dim docs As New FullInsurance
            ' Only a timeout maps to the connection message here. Any other failure, an
            ' unreachable endpoint included, goes through GetErrorMessage.
            If ex.Message.Contains("timed") Then
                docs.Error = "ارتباط با وب سرویس کشور کیش برقرار نشد"
            Else
                docs.Error = GetErrorMessage(ex, 0, "") & vbCrLf & " " & ex.Message
            End If
            Dim docArr(0) As FullInsurance
            docArr(0) = docs
            Return docArr
        End Try

    End Function

    ''' <summary>
    ''' Both raises PatientsDataRecieved and returns the same array, on success and on failure. The
    ''' other three lists only raise the event.
    ''' </summary>
    Public Function CashLessRelease(ByVal _SC As SearchCondition) As Patient()
        Dim Out As New List(Of MelriLioModule.Patient)
        Dim _FromDate As Integer = _SC.FromDate
        Dim _ToDate As Integer = NowTime
        ' Only _FromDate is used after this step. It moves back one day only when
        ' MelriLio_DeltaTime hours reach past midnight; otherwise it keeps _SC.FromDate.
        PreHour(_FromDate, _ToDate, (AppSettings.MelriLio_DeltaTime * 100))
        ' When the calendar is enabled and the default date has at least eight digits, that date
        ' replaces the start computed by PreHour.
        If AppSettings.MelriLio_IsCalendarEnable AndAlso AppSettings.MelriLio_DefaultDate > 10000000 Then _FromDate = AppSettings.MelriLio_DefaultDate
        Try
            Dim MelriLio As New MelriLio.MainWebServicesSoapClient
            ' The start date may have been adjusted, while _SC.ToDate is sent as given.
            ' ToString("") uses the default integer format, for example "14020815".
            Dim Dt As DataTable = MelriLio.CashLessReleaseListFull(_FromDate.ToString(""), _SC.ToDate.ToString(""))
            If Dt IsNot Nothing AndAlso Dt.Rows.Count > 0 Then
                Dim I As Integer = 0
                For Each Row As DataRow In Dt.Rows
                    Dim Pat As New Patient
                    Pat = Set_PatientData(Pat, Row)
                    Pat.ServiceType = ServiceType.Release
                    Out.Add(Pat)
                    I += 1
                Next
                If Out.Count = 0 Then Throw New Exception("هیچ بیمار مشمول خدماتی سه ماهه وجود ندارد.")
                Try
                    ' Sorts ascending by date string, then by time string. The strings compare as
                    ' text, so equal widths are needed for chronological order. Any exception the
                    ' sort raises is swallowed, and the list goes on to the reverse and the event
                    ' in whatever order it is left.
                    Out.Sort(Function(Pat1 As Patient, Pat2 As Patient) If(Pat1.ReceptionDate = Pat2.ReceptionDate, Pat1.ReceptionTime.CompareTo(Pat2.ReceptionTime), Pat1.ReceptionDate.CompareTo(Pat2.ReceptionDate)))
                Catch ex As Exception
                End Try
                If DescOrder = True Then Out.Reverse()
                RaiseEvent PatientsDataRecieved(Out.ToArray)
            Else
                Throw New Exception("هیچ بیمار مشمول خدماتی سه ماهه وجود ندارد.")
            End If
            Return Out.ToArray
        Catch ex As Exception
            Dim docs As New Patient
            If ex.Message.Contains("timed") Or ex.Message.Contains("there was no endpoint listening") Then
                docs.Error = "ارتباط با وب سرویس کشور کیش برقرار نشد"
            Else
                docs.Error = GetErrorMessage(ex, 0, "") & vbCrLf & " " & ex.Message
            End If
            ' The UI receives the failure through the event as well as through the return value.
            RaiseEvent PatientsDataRecieved(New Patient() {docs})
            Return New Patient() {docs}
        End Try

    End Function

    ''' <summary>
    ''' Same flow as CashLessRelease, but against the advance list and tagged Advance. Results reach
    ''' the caller only through PatientsDataRecieved.
    ''' </summary>
    Public Sub CashLessAdvance(ByVal _SC As SearchCondition)
        Dim List As New List(Of Patient)
        Dim _FromDate As Integer = _SC.FromDate
        Dim _ToDate As Integer = NowTime
        PreHour(_FromDate, _ToDate, (AppSettings.MelriLio_DeltaTime * 100))
        If AppSettings.MelriLio_IsCalendarEnable AndAlso AppSettings.MelriLio_DefaultDate > 10000000 Then _FromDate = AppSettings.MelriLio_DefaultDate
        Try
            Dim MelriLio As New MelriLio.MainWebServicesSoapClient
            Dim Dt As DataTable = MelriLio.CashLessAdvanceListFull(_FromDate.ToString(""), _SC.ToDate.ToString(""))
            If Dt IsNot Nothing AndAlso Dt.Rows.Count > 0 Then
                Dim i As Integer = 0
                For Each Row As DataRow In Dt.Rows
                    Dim Pat As New Patient
                    Pat = Set_PatientData(Pat, Row)
                    Pat.ServiceType = ServiceType.Advance
                    List.Add(Pat)
                    i += 1
                Next
                If List.Count = 0 Then Throw New Exception("هیچ بیماری دارای خدمات پیشپرداختی وجود ندارد.")
                Try
                    List.Sort(Function(Pat1 As Patient, Pat2 As Patient) If(Pat1.ReceptionDate = Pat2.ReceptionDate, Pat1.ReceptionTime.CompareTo(Pat2.ReceptionTime), Pat1.ReceptionDate.CompareTo(Pat2.ReceptionDate)))
                Catch ex As Exception
                End Try

                If DescOrder = True Then
                    List.Reverse()
                End If

                RaiseEvent PatientsDataRecieved(List.ToArray)
            Else
                Throw New Exception("هیچ بیماری دارای خدمات پیشپرداختی وجود ندارد.")
            End If
        Catch ex As Exception
            Dim docs As New Patient
            If ex.Message.Contains("timed") Or ex.Message.Contains("there was no endpoint listening") Then
                docs.Error = "ارتباط با وب سرویس کشور کیش برقرار نشد"
            Else
                docs.Error = GetErrorMessage(ex, 0, "") & vbCrLf & " " & ex.Message
            End If
            RaiseEvent PatientsDataRecieved(New Patient() {docs})
        End Try
    End Sub

    ''' <summary>
    ''' Same date handling as the other lists. It also sends Paraclinic_InventoryID, so the service
    ''' returns only that inventory's drug patients, which are tagged Drugstore.
    ''' </summary>
    Public Sub CashLesssDrugInventory(ByVal _SC As SearchCondition)
        Dim List As New List(Of Patient)
        Dim _FromDate As Integer = _SC.FromDate
        Dim _ToDate As Integer = NowTime
        PreHour(_FromDate, _ToDate, (AppSettings.MelriLio_DeltaTime * 100))
        If AppSettings.MelriLio_IsCalendarEnable AndAlso AppSettings.MelriLio_DefaultDate > 10000000 Then _FromDate = AppSettings.MelriLio_DefaultDate
        Try
            Dim MelriLio As New MelriLio.MainWebServicesSoapClient
            ' The inventory ID is the tile's ID as chosen from CashLessListFullInventory.
            Dim Dt As DataTable = MelriLio.CashLessDrugInventoryListFull(_FromDate.ToString(""), _SC.ToDate.ToString(""), _SC.Paraclinic_InventoryID)
            If Dt IsNot Nothing AndAlso Dt.Rows.Count > 0 Then
                Dim i As Integer = 0
                For Each Row As DataRow In Dt.Rows
                    Dim Pat As New Patient
                    Pat = Set_PatientData(Pat, Row)
                    Pat.ServiceType = ServiceType.Drugstore
                    List.Add(Pat)
                    i += 1
                Next

                If List.Count = 0 Then Throw New Exception("بیماری واجد شرایط یافت نشد.")

                Try
                    List.Sort(Function(Pat1 As Patient, Pat2 As Patient) If(Pat1.ReceptionDate = Pat2.ReceptionDate, Pat1.ReceptionTime.CompareTo(Pat2.ReceptionTime), Pat1.ReceptionDate.CompareTo(Pat2.ReceptionDate)))
                Catch ex As Exception
                End Try

                If DescOrder = True Then List.Reverse()
                RaiseEvent PatientsDataRecieved(List.ToArray)
            Else
                Throw New Exception("بیماری واجد شرایط یافت نشد.")
            End If
        Catch ex As Exception
            Dim docs As New Patient
            If ex.Message.Contains("timed") Or ex.Message.Contains("there was no endpoint listening") Then
                docs.Error = "ارتباط با وب سرویس کشور کیش برقرار نشد"
            Else
                docs.Error = GetErrorMessage(ex, 0, "") & vbCrLf & " " & ex.Message
            End If
            RaiseEvent PatientsDataRecieved(New Patient() {docs})
        End Try
    End Sub

    ''' <summary>
    ''' Sends the inventory ID like the drug list, but keeps only patients with a positive ENDRate.
    ''' For example, rows paying 0 and 15000 leave one patient. If every row pays 0, the list is
    ''' empty and the not-found exception becomes the error element.
    ''' </summary>
    Public Sub CashLessPatientManagementListFull(ByVal _SC As SearchCondition)
        Dim List As New List(Of Patient)
        Dim _FromDate As Integer = _SC.FromDate
        Dim _ToDate As Integer = NowTime
        PreHour(_FromDate, _ToDate, (AppSettings.MelriLio_DeltaTime * 100))
        If AppSettings.MelriLio_IsCalendarEnable AndAlso AppSettings.MelriLio_DefaultDate > 10000000 Then _FromDate = AppSettings.MelriLio_DefaultDate
        Try
            Dim MelriLio As New MelriLio.MainWebServicesSoapClient
            Dim Dt As DataTable = MelriLio.CashLessPatientManagementListFull(_FromDate.ToString(""), _SC.ToDate.ToString(""), _SC.Paraclinic_InventoryID)
            If Dt IsNot Nothing AndAlso Dt.Rows.Count > 0 Then
                Dim i As Integer = 0
                For Each Row As DataRow In Dt.Rows
                    Dim Pat As New Patient
                    Pat = Set_PatientData(Pat, Row)
                    Pat.ServiceType = ServiceType.Paraclinic
                    If Pat.ENDRate > 0 Then List.Add(Pat)
                    i += 1
                Next
                If List.Count = 0 Then Throw New Exception("بیماری واجد شرایط یافت نشد.")
                Try
                    List.Sort(Function(Pat1 As Patient, Pat2 As Patient) If(Pat1.ReceptionDate = Pat2.ReceptionDate, Pat1.ReceptionTime.CompareTo(Pat2.ReceptionTime), Pat1.ReceptionDate.CompareTo(Pat2.ReceptionDate)))
                Catch ex As Exception
                End Try

                If DescOrder = True Then
                    List.Reverse()
                End If

                RaiseEvent PatientsDataRecieved(List.ToArray)
            Else
                Throw New Exception("بیماری واجد شرایط یافت نشد.")
            End If
        Catch ex As Exception
            Dim docs As New Patient
            If ex.Message.Contains("timed") Or ex.Message.Contains("there was no endpoint listening") Then
                docs.Error = "ارتباط با وب سرویس کشور کیش برقرار نشد"
            Else
                docs.Error = GetErrorMessage(ex, 0, "") & vbCrLf & " " & ex.Message
            End If
            RaiseEvent PatientsDataRecieved(New Patient() {docs})
        End Try
    End Sub

    ' The thread entry points that MainWindow starts with a SearchCondition. Each runs one of the lists
    ' above, which reports through PatientsDataRecieved. The tiles -1 and -2 of CashLessListFullParaclini
    ' carry no ID of the service, so they take the two lists searched by date alone; a paraclinic tile
    ' takes its patient list, and an inventory tile its drug list.
    Public Sub svc_GetDoctor_SearchStreamsFromFile(ByVal o As Object)
        ' o must box a SearchCondition. The array that CashLessRelease returns is discarded here,
        ' so the UI gets the list only through the event.
        CashLessRelease(o)
    End Sub

    Public Sub svc_GetRadiology_SearchStreamsFromFile(ByVal o As Object)
        CashLessAdvance(o)
    End Sub

    Public Sub svc_GetParaclinic_SearchStreamsFromFile(ByVal o As Object)
        CashLessPatientManagementListFull(o)
    End Sub

    Public Sub NewThread_Paraclinic_Streams_Filter(ByVal o As Object)
        CashLesssDrugInventory(o)
    End Sub

    ''' <summary>
    ''' Thread entry point after the POS: records the card payment of the Patient (PaymentData set) with
    ''' the AddPayment operation of its list, and reports it through PatientPaymentDataSend with the
    ''' service's answer in Res, or with Error set.
    ''' </summary>
    Public Sub tp1_Start(ByVal o As Object)
        ' Unboxes a copy. Changes to Pat reach the listener only through the event raised at the
        ' end.
        Dim Pat As Patient = o
        Try
            Dim MelriLio As New MelriLio.MainWebServicesSoapClient
            ' Throws if PaymentData holds no card data, and that failure is reported through Error
            ' like a service failure.
            Dim Card As String = Pat.PaymentData.CardNumber
            ' Release, Advance and Drugstore each have their own operation. Paraclinic, and any
            ' other value, goes to the patient-management operation.
            Select Case Pat.ServiceType
                Case ServiceType.Release
                    Pat.Res = MelriLio.CashLessReleaseAddPayment(Pat.ReceptionCode, Pat.Inquirycode, Card, Pat.ENDRate, UserCode)
                Case ServiceType.Advance
                    Pat.Res = MelriLio.CashLessAdvanceAddPayment(Pat.ReceptionCode, Pat.Inquirycode, Card, Pat.ENDRate, UserCode)
                Case ServiceType.Drugstore
                    Pat.Res = MelriLio.CashLessDrugInventoryAddPayment(Pat.ReceptionCode, Pat.Inquirycode, Card, Pat.ENDRate, UserCode)
                Case Else
                    Pat.Res = MelriLio.CashLessPatientManagementAddPayment(Pat.ReceptionCode, Pat.Inquirycode, Card, Pat.ENDRate, UserCode)
            End Select
        Catch ex As Exception
            If ex.Message.Contains("timed") Or ex.Message.Contains("there was no endpoint listening") Then
                Pat.Error = "ارتباط با وب سرویس کشور کیش برقرار نشد"
            Else
                Pat.Error = GetErrorMessage(ex, 0, "") & vbCrLf & " " & ex.Message
            End If
        End Try
        ' Raised on success and failure alike. After a failure, Res keeps whatever value it had
        ' when the Patient arrived.
        RaiseEvent PatientPaymentDataSend(Pat)
    End Sub

    ''' <summary>
    ''' Shared, so it can be called without an instance. It returns the filled copy because the
    ''' Structure is passed ByVal. The columns read without a Contains check must exist, or the
    ''' indexer throws. These are Receptions.ID, Person_Info.FirstName, LastName, Age and Gender,
    ''' the reception date and time, PayBills.PayAmount, NonSubCost, PureCost, and AzadCost when
    ''' FreeCost is absent. The calling list then ends in its error element.
    ''' </summary>
    Public Shared Function Set_PatientData(ByVal thePatient As MelriLioModule.Patient, ByVal ro As DataRow) As MelriLioModule.Patient
        If ro.Table.Columns.Contains("PayBills.Description") Then thePatient.CashDescription = ro("PayBills.Description")
        thePatient.ReceptionCode = ro("Receptions.ID")
        ' A null MellyCode stores 0, which becomes "0" in the String field. A non-null MellCode or
        ' MellyCode can still replace it further down.
        If ro.Table.Columns.Contains("MellyCode") Then thePatient.MelliCode = If(ro("MellyCode") Is DBNull.Value, 0, ro("MellyCode"))
        If ro.Table.Columns.Contains("PasCode") Then thePatient.PasCode = ro("PasCode")
        ' Keeps only the text before the first "/" of each name part. A name with no "/" is kept
        ' whole.
        thePatient.FirstName = ro("Person_Info.FirstName").ToString.Split("/")(0)
        thePatient.LastName = ro("Person_Info.LastName").ToString.Split("/")(0)

        thePatient.Age = ro("Person_Info.Age")
        ' Stores one of two fixed labels: the first when Gender is either of the two listed
        ' values, otherwise the second, including for empty or null text.
        thePatient.Sex = If(ro("Person_Info.Gender").ToString = "مرد" Or ro("Person_Info.Gender").ToString = "Male", "غلام", "کنیز")

        thePatient.ReceptionDate = ro("Receptions.Reception_Date")
        thePatient.ReceptionTime = ro("Receptions.Time")
        If ro.Table.Columns.Contains("PayBills.Comment") Then thePatient.Comment = If(ro("PayBills.Comment") Is DBNull.Value, "", ro("PayBills.Comment"))
        thePatient.Amount = If(ro("PayBills.PayAmount") Is DBNull.Value, 0, ro("PayBills.PayAmount"))
        ' Same source as Amount. A null PayAmount gives 0, which excludes the patient from the
        ' paraclinic list.
        thePatient.ENDRate = If(ro("PayBills.PayAmount") Is DBNull.Value, 0, ro("PayBills.PayAmount"))
        thePatient.PatientRate = If(ro("NonSubCost") Is DBNull.Value, 0, ro("NonSubCost"))

        ' FreeCost is used when present. Otherwise AzadCost must exist, or the lookup throws.
        If ro.Table.Columns.Contains("FreeCost") Then
            thePatient.FreeRate = If(ro("FreeCost") Is DBNull.Value, 0, ro("FreeCost"))
        Else
            thePatient.FreeRate = If(ro("AzadCost") Is DBNull.Value, 0, ro("AzadCost"))
        End If

        If ro.Table.Columns.Contains("CreditCost") Then thePatient.DiscountRate = If(ro("CreditCost") Is DBNull.Value, 0, ro("CreditCost"))
        thePatient.PaymentRate = If(ro("PureCost") Is DBNull.Value, 0, ro("PureCost"))
        If ro.Table.Columns.Contains("SubCost") Then thePatient.InsuranceRate = If(ro("SubCost") Is DBNull.Value, 0, ro("SubCost"))
        ' These assignments have no DBNull guard, so a null in these columns fails the conversion
        ' to String, and the calling list ends in its error element.
        If ro.Table.Columns.Contains("InsComp.ID") Then thePatient.InsuranceCode = ro("InsComp.ID")
        If ro.Table.Columns.Contains("Person_Info.Topic") Then thePatient.InsuranceName = ro("Person_Info.Topic")
        If ro.Table.Columns.Contains("Set_Inventory.Topic") Then thePatient.ParaclinicName = ro("Set_Inventory.Topic")
        If ro.Table.Columns.Contains("Party_No") Then thePatient.BeneficiaryName = ro("Party_No")
        If ro.Table.Columns.Contains("Inventory.ID") Then thePatient.ParaclinicReceptionCode = ro("Inventory.ID")
        If ro.Table.Columns.Contains("SupplementCost") Then thePatient.InsuranceSupplementaryRate = If(ro("SupplementCost") Is DBNull.Value, 0, ro("SupplementCost"))
        If ro.Table.Columns.Contains("InsuranceCompany") Then thePatient.InsuranceSupplementaryName = If(ro("InsuranceCompany") Is DBNull.Value, "", ro("InsuranceCompany"))
        If ro.Table.Columns.Contains("Topic") Then thePatient.ServiceDescription = ro("Topic")
        ' Order matters here. MellyCode, assigned after this line, overrides both MellCode and the
        ' null-guarded value set above when its column holds a value.
        If ro.Table.Columns.Contains("MellCode") AndAlso ro("MellCode") IsNot DBNull.Value Then thePatient.MelliCode = ro("MellCode")
        If ro.Table.Columns.Contains("MellyCode") AndAlso ro("MellyCode") IsNot DBNull.Value Then thePatient.MelliCode = ro("MellyCode")
        If ro.Table.Columns.Contains("Nobat") Then thePatient.Nobat = ro("Nobat")
        If ro.Table.Columns.Contains("InquiryCode") Then thePatient.Inquirycode = ro("InquiryCode")
        If ro.Table.Columns.Contains("Schedules.ID") Then thePatient.ScheduleCode = ro("Schedules.ID")
        ' Sets the fallback described on the field, after all columns are read, so a blank
        ' InquiryCode from the row is also replaced.
        If thePatient.Inquirycode Is Nothing OrElse thePatient.Inquirycode = "" Then thePatient.Inquirycode = thePatient.ReceptionCode
        ' Runs once for each row converted, so a list of n rows shows n summary messages.
        MainWindow.MsgShow("نام: " & thePatient.FirstName & _
                           " نام خانوادگی: " & thePatient.LastName & " " & _
                           "سهم بیمار: " & thePatient.ENDRate & _
                           " دستوری: " & thePatient.FreeRate & " " & "کد پذیرش: " & thePatient.ReceptionCode & " کد درخواست: " & thePatient.Inquirycode, False, MsgBoxStyle.Exclamation, "", 0)
        Return thePatient
    End Function

    ''' <summary>
    ''' Moves a date and time back by _Delta, writing both results into the caller's variables
    ''' through ByRef.
    ''' </summary>
    Public Sub PreHour(ByRef _NowDate As Integer, ByRef _NowTime As Integer, ByVal _Delta As Integer)
        ' Times are hhmm integers, and _Delta arrives in the same form (hours times 100). When the
        ' shift reaches back past midnight, the time wraps into the previous day: 0130 minus 0300
        ' gives 130 + 2100 = 2230. The date then becomes the day before _NowDate.
        If _NowTime < _Delta Then
            _NowTime += 2400 - _Delta
            _NowDate = PreDate(_NowDate)
        Else
            ' No wrap is needed here, so the date stays unchanged. For example, 1430 minus 300
            ' gives 1130.
            _NowTime -= _Delta

        End If
    End Sub
    ''' <summary>
    ''' Returns the day before a yyyymmdd integer. The previous month is given 31 days when the
    ''' current month is 2 to 7, and 30 days when it is 8 to 12. Going back from month 1 gives month
    ''' 12 of the prior year with 29 days, or 30 when IsLeap holds for that prior year. A value with
    ''' month 0 and day 0 or 1 is returned unchanged.
    ''' </summary>
    Public Function PreDate(ByVal _NowDate As Integer)
        Dim output As Integer = _NowDate
        ' Traces: 14020815 gives 14020814. 14020801 gives 14020730, and 14020301 gives 14020231.
        ' For 14020101, year 1401 mod 33 = 15 is not leap, so 14020101 - 10000 + 1100 + 28 =
        ' 14011229. For 14040101, 1403 mod 33 = 17 is leap, which gives 14031230.
        If _NowDate Mod 100 > 1 Then output = _NowDate - 1 _
        Else If Int((_NowDate Mod 10000) / 100) > 7 Then output = _NowDate - 100 + 29 _
       Else If Int((_NowDate Mod 10000) / 100) > 1 Then output = _NowDate - 100 + 30 _
       Else If Int((_NowDate Mod 10000) / 100) = 1 Then If Not IsLeap(Int(_NowDate / 10000) - 1) Then output = _NowDate - 10000 + 1100 + 28 Else output = _NowDate - 10000 + 1100 + 29
        Return output
    End Function
    ''' <summary>
    ''' A year is leap when its remainder mod 33 is one of the eight listed values. For example,
    ''' 1403 mod 33 = 17 gives True, and 1401 mod 33 = 15 gives False.
    ''' </summary>
    Public Function IsLeap(ByVal _Year As Integer)
        Dim JArr() As Integer = {1, 5, 9, 13, 17, 22, 26, 30}
        If JArr.ToList.FindIndex(Function(x As Integer) x = _Year Mod 33) > -1 Then Return True
        Return False
    End Function

#End Region

#End Region

End Class
End Namespace
