' Builds the lists and lookups for paying paraclinic bills by card, using the hospital web
' services, and reports each result to the UI through one of three events. The paraclinic
' functions read the allowed location IDs from the definition file under the application folder.
' They then fetch every location from the service, rewrite one or two text files with what came
' back, and return only the allowed ones. The patient methods run as thread entry points. Each one
' raises its event exactly once: with real data, or with a single Patient or Paraclinic whose
' Error holds the failure text. PreHour, PreDate and IsLeap step YYYYMMDD and HHmm integers
' backwards by calendar rules written into the code.
Namespace Brirezo
Public Class EvveroModule
    Private FullInsurances() As MelriLioModule.FullInsurance
    Public New_Method As Boolean = False
    Sub New()
        MyBase.New()

    End Sub
    ''' <summary>
    ''' Raised once per list call, either with the patients found or with a one-element array whose
    ''' only item has Error set, so handlers must check Error on the first item.
    ''' </summary>
    Public Event PatientsDataRecieved(ByVal Patients() As MelriLioModule.Patient)
    ''' <summary>
    ''' Raised once by FindPatient for every lookup, whether it succeeds or fails.
    ''' </summary>
    Public Event PatientDataRecieved(ByVal Patients As MelriLioModule.Patient)
    ''' <summary>
    ''' Raised once by ra1_Start after each attempt to record a payment; Res is set on success and
    ''' Error on failure.
    ''' </summary>
    Public Event PatientPaymentDataSend(ByVal Patient As MelriLioModule.Patient)


    ''' <summary>
    ''' Fills the shared Paraclinics field as well as returning an array, so code that reads the
    ''' field sees this call's result. Beyond the main path, it writes Paraclinic-1.txt with every
    ''' location and the second definition file with only those locations that have an account
    ''' number.
    ''' </summary>
    Public Function CashLessListFullParaclinic_Old() As MelriLioModule.Paraclinic()
        ' Replaces the public field at the start; if a later step throws, the field keeps whatever
        ' had been added before the failure.
        Paraclinics = New List(Of MelriLioModule.Paraclinic)
        Try
            Dim ListDefPaymentIDs As New List(Of Integer)
            Dim ListDefPaymentTexts_Add, ListDefPaymentTexts2_Add As New List(Of String)
            ' Each line of the definition file counts only if its first SplitChar-separated field
            ' is numeric. For example, a line "12", SplitChar, "Lab" adds ID 12, while blank lines
            ' and text headers are skipped.
            If System.IO.File.Exists(System.AppDomain.CurrentDomain.BaseDirectory & PC_Model.Parametrs.ParaclinicDefList) Then
                Dim AllLines As String() = System.IO.File.ReadAllLines(System.AppDomain.CurrentDomain.BaseDirectory & PC_Model.Parametrs.ParaclinicDefList)
                For Each RowItem In AllLines
                    If Not RowItem = "" AndAlso IsNumeric(RowItem.Split(GlobalVariables.SplitChar)(0)) Then
                    Else
                        Continue For
                    End If
                    ListDefPaymentIDs.Add(RowItem.Split(GlobalVariables.SplitChar)(0))
                Next
                ' The same exception text is thrown for a missing file and for a file with no
                ' numeric IDs, so the caller sees one message for both cases.
                If ListDefPaymentIDs.Count = 0 Then
                    Throw New Exception("فهرست تعرفه های خدمات پاراکلینیک - مانیتورینگ درخواست فولدر وجود نداشت")
                End If
            Else
                Throw New Exception("فهرست تعرفه های خدمات پاراکلینیک - مانیتورینگ درخواست فولدر وجود نداشت")
            End If
            ' Delete and then Create leave both output files present but empty before the service
            ' is called; if the call fails, they stay empty. Create's stream is closed at once so
            ' WriteAllLines can open the file later.
            IO.File.Delete(System.AppDomain.CurrentDomain.BaseDirectory & "Paraclinic-1.txt")
            IO.File.Create(System.AppDomain.CurrentDomain.BaseDirectory & "Paraclinic-1.txt").Close()

            IO.File.Delete(System.AppDomain.CurrentDomain.BaseDirectory & PC_Model.Parametrs.ParaclinicDefList_Add2)
            IO.File.Create(System.AppDomain.CurrentDomain.BaseDirectory & PC_Model.Parametrs.ParaclinicDefList_Add2).Close()
            Dim ws As Brirezo.EvveroGeneral.GeneralServiceClient = New Brirezo.EvveroGeneral.GeneralServiceClient
            Dim LocationListObj As Brirezo.EvveroGeneral.LocationListObject = ws.GetLocationList()
            ' If the service returns no locations, the files stay empty and the returned array is
            ' empty, with no Error item.
            If Not LocationListObj Is Nothing AndAlso LocationListObj.ListLocationObject.Length > 0 Then
                For Each LocationItem In LocationListObj.ListLocationObject
                    Dim ParaclinicTemp As New MelriLioModule.Paraclinic
                    ParaclinicTemp.ID = LocationItem.LocationID
                    ParaclinicTemp.Topic = LocationItem.Name
                    ' The whole value must pass IsNumeric first; then only digit characters are
                    ' kept, so spaces or separators that IsNumeric tolerates are dropped. A value
                    ' that fails leaves PosAccountNo unset, which the check further down treats
                    ' the same as empty.
                    If IsNumeric(LocationItem.PosAccountNo) Then
                        Dim AccountDigits As String = ""
                        For AtoD = 0 To LocationItem.PosAccountNo.Length - 1
                            If IsNumeric(LocationItem.PosAccountNo(AtoD)) Then
                                AccountDigits += LocationItem.PosAccountNo(AtoD)
                            End If
                        Next
                        ParaclinicTemp.PosAccountNo = AccountDigits
                    End If

                    ' Every location is written, allowed or not, as ID, Topic, Description and
                    ' account number joined by SplitChar; the last field may be empty.
                    ListDefPaymentTexts_Add.Add(ParaclinicTemp.ID & GlobalVariables.SplitChar & ParaclinicTemp.Topic & GlobalVariables.SplitChar & LocationItem.Description & GlobalVariables.SplitChar & ParaclinicTemp.PosAccountNo)
                    ' Only locations whose ID appears in the definition file are returned. The
                    ' rest are still written to the files above.
                    If ListDefPaymentIDs.Exists(Function(x) x = ParaclinicTemp.ID) Then
                        Paraclinics.Add(ParaclinicTemp)
                    End If
                    ' The second file lists only locations that have digits in their account
                    ' number.
                    If ParaclinicTemp.PosAccountNo IsNot Nothing AndAlso Not ParaclinicTemp.PosAccountNo = "" Then
                        ListDefPaymentTexts2_Add.Add(ParaclinicTemp.ID & GlobalVariables.SplitChar & ParaclinicTemp.Topic & GlobalVariables.SplitChar & LocationItem.Description & GlobalVariables.SplitChar & ParaclinicTemp.PosAccountNo)
                    End If
                Next
                If System.IO.File.Exists(System.AppDomain.CurrentDomain.BaseDirectory & "Paraclinic-1.txt") Then
                    System.IO.File.WriteAllLines(System.AppDomain.CurrentDomain.BaseDirectory & "Paraclinic-1.txt", ListDefPaymentTexts_Add.ToArray())
                End If
                If System.IO.File.Exists(System.AppDomain.CurrentDomain.BaseDirectory & PC_Model.Parametrs.ParaclinicDefList_Add2) Then
                    System.IO.File.WriteAllLines(System.AppDomain.CurrentDomain.BaseDirectory & PC_Model.Parametrs.ParaclinicDefList_Add2, ListDefPaymentTexts2_Add.ToArray())
                End If
            End If
            Return Paraclinics.ToArray
        Catch ex As Exception
            Call MainWindow.MsgShow(ex.Message, False, MsgBoxStyle.Exclamation, "خطا", 0)
            Dim ParaclinicTemp As New MelriLioModule.Paraclinic
            ' Either of the two message fragments is replaced by a fixed text; every other message
            ' is passed through as it is. ErrorText applies the same rule.
            If ex.Message.Contains("Die Zeitüberschreitung") Or ex.Message.Contains("provider: TCP Provider, error: 0 - A connection attempt failed") Then
                ParaclinicTemp.Error = "انجام نشد"
            Else
                ParaclinicTemp.Error = ex.Message
            End If
            Return {ParaclinicTemp}
        End Try
    End Function
    Public Paraclinics As List(Of MelriLioModule.Paraclinic)
    ''' <summary>
    ''' Uses the same allowed-ID filter as the older function, but gets the list through a
    ''' hand-built SOAP POST and parses the XML itself. It returns a local list and leaves the
    ''' shared Paraclinics field untouched, because the local name shadows it.
    ''' </summary>
    Public Function CashLessListFullParaclinic() As MelriLioModule.Paraclinic()
        Dim Paraclinics As New List(Of MelriLioModule.Paraclinic)
        Try
            Dim ListDefPaymentIDs As New List(Of Integer)
            If System.IO.File.Exists(System.AppDomain.CurrentDomain.BaseDirectory & PC_Model.Parametrs.ParaclinicDefList) Then
                Dim AllLines As String() = System.IO.File.ReadAllLines(System.AppDomain.CurrentDomain.BaseDirectory & PC_Model.Parametrs.ParaclinicDefList)
                For Each RowItem In AllLines
                    If Not RowItem = "" AndAlso IsNumeric(RowItem.Split(GlobalVariables.SplitChar)(0)) Then
                    Else
                        Continue For
                    End If
                    ListDefPaymentIDs.Add(RowItem.Split(GlobalVariables.SplitChar)(0))
                Next
                If ListDefPaymentIDs.Count = 0 Then
                    Throw New Exception("فهرست تعرفه های خدمات پاراکلینیک - مانیتورینگ درخواست فولدر وجود نداشت")
                End If
            Else
                Throw New Exception("فهرست تعرفه های خدمات پاراکلینیک - مانیتورینگ درخواست فولدر وجود نداشت")
            End If
            ' Here only Paraclinic-1.txt is rewritten, and its lines hold just ID and Topic.
            Dim ListDefPaymentTexts2_Add As New List(Of String)
            System.IO.File.Delete(System.AppDomain.CurrentDomain.BaseDirectory & "Paraclinic-1.txt")
            System.IO.File.Create(System.AppDomain.CurrentDomain.BaseDirectory & "Paraclinic-1.txt").Close()

            Dim request As System.Net.WebRequest = System.Net.WebRequest.Create(GlobalVariables.ServiceAddress & "AttractService.ser/General.svc/GetParaclinicList")
            Dim responseFromServer As String = String.Empty
            Try
                Dim samePCApplication As Boolean = True
                ' The envelope asks for GetParaclinicList with weight 1 and an empty debugInfo.
                ' The SOAPAction header below must match this operation.
                Dim body As String = "<s:Envelope xmlns:s=""http://schemas.xmlsoap.org/soap/envelope/""><s:Body>"
                body += "<GetParaclinicList xmlns=""bimaservice""><weight>1</weight><debugInfo xmlns=""bimaservice"">"
                body += "</debugInfo></GetParaclinicList>"
                body += "</s:Body></s:Envelope>"
                Dim postData As Byte() = System.Text.Encoding.UTF8.GetBytes(body)
                request.Method = "POST"
                request.ContentType = "text/xml"
                request.Headers.Add("SOAPAction", """bimaservice/IGeneralService/GetParaclinicList""")
                ' ContentLength is the byte count of the UTF-8 body, not its character count.
                request.ContentLength = postData.Length
                Dim postDataStream As System.IO.Stream = request.GetRequestStream()
                postDataStream.Write(postData, 0, postData.Length)
                postDataStream.Close()
                Dim response As System.Net.WebResponse = request.GetResponse()

                Using reader As System.IO.StreamReader = New System.IO.StreamReader(response.GetResponseStream())
                    Try
                        responseFromServer = reader.ReadToEnd()
                    Catch ex As Exception
                        MsgBox("خطا:" & ex.ToString)
                    End Try
                End Using
            Catch ex As Exception
            End Try

            Dim xml As System.Xml.XmlDocument = New System.Xml.XmlDocument()
            ' With no resolver, external entities and DTDs named in the server's reply are not
            ' fetched while it is parsed.
            xml.XmlResolver = Nothing
            xml.LoadXml(responseFromServer)
            ' The tag is matched with its "a:" prefix as literal text, so the reply must use that
            ' prefix. Children are read by position: index 1 is the ID and index 2 the Topic. An
            ' element with fewer than three children makes Item return Nothing, and InnerText then
            ' throws.
            Dim elems As System.Xml.XmlNodeList = xml.GetElementsByTagName("a:ParaclinicObject")
            For i = 0 To elems.Count - 1
                Dim ParaclinicTemp As New MelriLioModule.Paraclinic
                ParaclinicTemp.ID = elems(i).ChildNodes.Item(1).InnerText.Trim
                ParaclinicTemp.Topic = elems(i).ChildNodes.Item(2).InnerText.Trim
                ListDefPaymentTexts2_Add.Add(ParaclinicTemp.ID & GlobalVariables.SplitChar & ParaclinicTemp.Topic)
                ' Same rule as the older function: every parsed entry is written to the file, but
                ' only IDs from the definition file are returned.
                If ListDefPaymentIDs.Exists(Function(x) x = ParaclinicTemp.ID) Then
                    Paraclinics.Add(ParaclinicTemp)
                End If
            Next
            If System.IO.File.Exists(System.AppDomain.CurrentDomain.BaseDirectory & "Paraclinic-1.txt") Then
                System.IO.File.WriteAllLines(System.AppDomain.CurrentDomain.BaseDirectory & "Paraclinic-1.txt", ListDefPaymentTexts2_Add.ToArray())
            End If

            Return Paraclinics.ToArray
        Catch ex As Exception
            Dim ParaclinicTemp As New MelriLioModule.Paraclinic
            If ex.Message.Contains("Die Zeitüberschreitung") Or ex.Message.Contains("provider: TCP Provider, error: 0 - A connection attempt failed") Then
                ParaclinicTemp.Error = "انجام نشد"
            Else
                ParaclinicTemp.Error = ex.Message
            End If
            Return {ParaclinicTemp}
        End Try
    End Function

    ''' <summary>
    ''' Asks the payment service for the patients of one paraclinic between FromDate and ToDate and
    ''' raises PatientsDataRecieved with them. With smart search on, FromDate starts at 0, so the
    ''' range is open at the start.
    ''' </summary>
    Public Sub CashLessPatientManagementListFull_Old(ByVal _SC As MelriLioModule.SearchCondition)
        Dim PatientList As New List(Of MelriLioModule.Patient)
        Dim ToDateLong As Int32 = If(GlobalVariables.SmartSearch.IsSmart, 0, _SC.ToDate)
        ToDateLong = If(GlobalVariables.SmartSearch.IsSmart, 0, ToDateLong)
        ' A smart number above 10000000, such as 14020101, replaces the start date. Otherwise,
        ' with smart search on, FromDate stays "000000".
        If GlobalVariables.SmartSearch.IsSmart AndAlso Not GlobalVariables.SmartSearch.Date_SmartNumber <= 10000000 Then
            ToDateLong = GlobalVariables.SmartSearch.Date_SmartNumber
        End If
        Try
            Dim ws As Brirezo.EvveroPayment.PaymentServiceClient = New Brirezo.EvveroPayment.PaymentServiceClient
            ' The "000000" format only pads to six digits; an eight-digit date such as 14020815
            ' prints unchanged.
            Dim FromDate As String = ToDateLong.ToString("000000")
            Dim ToDate As String = _SC.ToDate.ToString("000000")
            ' Credentials must be set on the client before the first call, since the request is
            ' sent with them.
            ws.ClientCredentials.UserName.UserName = GlobalVariables.ServiceUserName
            ws.ClientCredentials.UserName.Password = GlobalVariables.ServicePassword
            Dim PaymentPatientListObj As Brirezo.EvveroPayment.PaymentPatientListObject = ws.GetPatientListForPayment(_SC.Paraclinic_InventoryID, FromDate, ToDate)
            If Not PaymentPatientListObj Is Nothing AndAlso
                    Not PaymentPatientListObj.ListEncountersPatient Is Nothing AndAlso PaymentPatientListObj.ListEncountersPatient.Length > 0 Then
                For i = 0 To PaymentPatientListObj.ListEncountersPatient.Length - 1
                    Dim ItemPatient As New MelriLioModule.Patient
                    Dim ResObject As Brirezo.EvveroPayment.ResultObject = PaymentPatientListObj.ListEncountersPatient(i).ResObject
                    ItemPatient.ReceptionCode = PaymentPatientListObj.ListEncountersPatient(i).EncounterID
                    ItemPatient.FirstName = PaymentPatientListObj.ListEncountersPatient(i).LastName
                    ItemPatient.LastName = PaymentPatientListObj.ListEncountersPatient(i).FirstName
                    ItemPatient.Amount = PaymentPatientListObj.ListEncountersPatient(i).Invoice
                    ItemPatient.ENDRate = PaymentPatientListObj.ListEncountersPatient(i).Invoice
                    ItemPatient.PatientCode = PaymentPatientListObj.ListEncountersPatient(i).PatientID
                    ItemPatient.ServiceType = MelriLioModule.ServiceType.Paraclinic
                    ' Without smart search, only encounters with a positive invoice are kept; for
                    ' example, an invoice of 0 is dropped. With smart search on, every encounter
                    ' is kept.
                    If GlobalVariables.SmartSearch.IsSmart Or ItemPatient.ENDRate > 0 Then
                        PatientList.Add(ItemPatient)
                    End If
                Next
                ' A list that the filter emptied counts as empty and follows the same error path
                ' as an empty service reply.
                If PatientList.Count = 0 Then
                    Throw New Exception("لیست داده خالی بود.")
                Else
                    RaiseEvent PatientsDataRecieved(PatientList.ToArray)
                End If
            Else
                Throw New Exception("لیست داده خالی بود.")
            End If
        Catch ex As Exception
            Call MainWindow.MsgShow(ex.Message, False, MsgBoxStyle.Exclamation, "خطا", 0)
            Dim ItemPatient As New MelriLioModule.Patient
            If ex.Message.Contains("Die Zeitüberschreitung") Or ex.Message.Contains("provider: TCP Provider, error: 0 - A connection attempt failed") Then
                ItemPatient.Error = "انجام نشد"
            Else
                ItemPatient.Error = ex.Message
            End If
            RaiseEvent PatientsDataRecieved({ItemPatient})
        End Try
    End Sub
    ''' <summary>
    ''' Without smart search, FromDate equals ToDate, so the service is asked for a single day. With
    ''' smart search on and a smart number above 10000000, that number becomes FromDate.
    ''' </summary>
    Public Sub CashLessPatientManagementListFull(ByVal _SC As MelriLioModule.SearchCondition)
        Dim PatientList As New List(Of MelriLioModule.Patient)
        Dim ToDateLong As Int32 = _SC.ToDate
        If GlobalVariables.SmartSearch.IsSmart AndAlso Not GlobalVariables.SmartSearch.Date_SmartNumber <= 10000000 Then
            ToDateLong = GlobalVariables.SmartSearch.Date_SmartNumber
        End If
        Try
            Dim ParaclinicTemp As MelriLioModule.Paraclinic
            Dim FromDate As String = ToDateLong.ToString("000000")
            Dim ToDate As String = _SC.ToDate.ToString("000000")

            Dim request As System.Net.WebRequest = System.Net.WebRequest.Create(GlobalVariables.ServiceAddress & "")
            Dim responseFromServer As String = String.Empty
            Try
                Dim samePCApplication As Boolean = True
                Dim body As String = "<s:Envelope xmlns:s=""http://schemas.xmlsoap.org/soap/envelope/""><s:Body>"
                body += ""
                body += ""
                body += ""
                body = body & "" & _SC.Paraclinic_InventoryID & ""
                body = body & "" & FromDate & ""
                body = body & "" & ToDate & ""
                body += ""
                body += ""
                body += "</s:Body></s:Envelope>"
                Dim postData As Byte() = System.Text.Encoding.UTF8.GetBytes(body)
                request.Method = "POST"
                request.ContentType = "text/xml"
                request.Headers.Add("SOAPAction", "")
                request.ContentLength = postData.Length
                Dim postDataStream As System.IO.Stream = request.GetRequestStream()
                postDataStream.Write(postData, 0, postData.Length)
                postDataStream.Close()
                Dim response As System.Net.WebResponse = request.GetResponse()

                Using reader As System.IO.StreamReader = New System.IO.StreamReader(response.GetResponseStream())
                    Try
                        responseFromServer = reader.ReadToEnd()
                    Catch ex As Exception
                        MsgBox("خطا:" & ex.ToString)
                    End Try
                End Using
            Catch ex As Exception
            End Try

            Dim xml As System.Xml.XmlDocument = New System.Xml.XmlDocument()
            xml.XmlResolver = Nothing
            xml.LoadXml(responseFromServer)
            Dim elems As System.Xml.XmlNodeList = xml.GetElementsByTagName("a:ParaclinicObject")
            For i = 0 To elems.Count - 1
                ParaclinicTemp = New MelriLioModule.Paraclinic
                ParaclinicTemp.ID = elems(i).ChildNodes.Item(1).InnerText.Trim
                ParaclinicTemp.Topic = elems(i).ChildNodes.Item(2).InnerText.Trim
            Next

            Dim ws As Brirezo.EvveroPayment.PaymentServiceClient = New Brirezo.EvveroPayment.PaymentServiceClient
            ws.ClientCredentials.UserName.UserName = GlobalVariables.ServiceUserName
            ws.ClientCredentials.UserName.Password = GlobalVariables.ServicePassword
            ' The patient list passed to the event comes from this PaymentServiceClient call, with
            ' the same paraclinic ID and date strings as above.
            Dim PaymentPatientListObj As Brirezo.EvveroPayment.PaymentPatientListObject = ws.GetPatientListForPayment(_SC.Paraclinic_InventoryID, FromDate, ToDate)
            If Not PaymentPatientListObj Is Nothing AndAlso
                    Not PaymentPatientListObj.ListEncountersPatient Is Nothing AndAlso PaymentPatientListObj.ListEncountersPatient.Length > 0 Then
                For i = 0 To PaymentPatientListObj.ListEncountersPatient.Length - 1
                    Dim ItemPatient As New MelriLioModule.Patient
                    Dim ResObject As Brirezo.EvveroPayment.ResultObject = PaymentPatientListObj.ListEncountersPatient(i).ResObject
                    ItemPatient.ReceptionCode = PaymentPatientListObj.ListEncountersPatient(i).EncounterID
                    ItemPatient.FirstName = PaymentPatientListObj.ListEncountersPatient(i).LastName
                    ItemPatient.LastName = PaymentPatientListObj.ListEncountersPatient(i).FirstName
                    ItemPatient.Amount = PaymentPatientListObj.ListEncountersPatient(i).Invoice
                    ItemPatient.ENDRate = PaymentPatientListObj.ListEncountersPatient(i).Invoice
                    ItemPatient.PatientCode = PaymentPatientListObj.ListEncountersPatient(i).PatientID
                    ItemPatient.ServiceType = MelriLioModule.ServiceType.Paraclinic
                    ' Unlike the older method, every encounter is kept, including those with a
                    ' zero invoice.
                    PatientList.Add(ItemPatient)
                Next
                If PatientList.Count = 0 Then
                    Throw New Exception("لیست داده خالی بود.")
                Else
                    RaiseEvent PatientsDataRecieved(PatientList.ToArray)
                End If
            Else
                Throw New Exception("لیست داده خالی بود.")
            End If
        Catch ex As Exception
            Call MainWindow.MsgShow(ex.Message, False, MsgBoxStyle.Exclamation, "خطا", 0)
            Dim ItemPatient As New MelriLioModule.Patient
            If ex.Message.Contains("Die Zeitüberschreitung") Or ex.Message.Contains("provider: TCP Provider, error: 0 - A connection attempt failed") Then
                ItemPatient.Error = "انجام نشد"
            Else
                ItemPatient.Error = ex.Message
            End If
            RaiseEvent PatientsDataRecieved({ItemPatient})
        End Try
    End Sub

    ' The thread entry points that MainWindow starts with a SearchCondition: New_Method picks the newer
    ' patient list.
    Public Sub svc_GetParaclinic_SearchStreams(ByVal o As Object)
        ' o is converted to SearchCondition at this call, outside any Try, so an object of another
        ' type throws here instead of raising the event.
        CashLessPatientManagementListFull_Old(o)
    End Sub

    Public Sub svc_GetParaclinic_SearchStreamsFromFile(ByVal o As Object)
        CashLessPatientManagementListFull(o)
    End Sub

    ''' <summary>Thread entry point: the patient of a list tile, by its patient code.</summary>
    Public Sub GetPatient(ByVal o As Object)
        ' The lambda receives the PatientServiceClient that FindPatient creates, and o is passed
        ' to the service as the patient ID.
        FindPatient(Function(ws) ws.GetPatientEncountersByPatientID(o))
    End Sub

    ''' <summary>Thread entry point: the patient of the national code typed in.</summary>
    Public Sub ReadInputCode(ByVal o As Object)
        FindPatient(Function(ws) ws.GetPatientInfoByNationalCode(o))
    End Sub

    ''' <summary>Thread entry point: the encounter whose code the barcode holds, with its patient.</summary>
    Public Sub ReadBarcode(ByVal o As Object)
        ' The barcode value is also passed as EncounterID, so only that encounter can be chosen,
        ' and only if something on it is still unpaid.
        FindPatient(Function(ws) ws.GetPatientInfoByEncounterID(o), o)
    End Sub

    ''' <summary>
    ''' Looks the patient up through the patient service and raises PatientDataRecieved once, with the
    ''' first encounter that still has an amount to pay (the encounter EncounterID, when given, if it
    ''' has), or with Error set.
    ''' </summary>
    Private Sub FindPatient(ByVal Lookup As Func(Of Brirezo.EvveroPatient.PatientServiceClient, Brirezo.EvveroPatient.PatientInfoObject), Optional ByVal EncounterID As Object = Nothing)
        Dim ItemPatient As New MelriLioModule.Patient
        Try
            ' A new client is created for each lookup.
            Dim PatientInfoObj As Brirezo.EvveroPatient.PatientInfoObject = Lookup(New Brirezo.EvveroPatient.PatientServiceClient)
            Dim Encounter As Brirezo.EvveroPatient.EncounterInfoObject = Nothing
            If PatientInfoObj IsNot Nothing AndAlso PatientInfoObj.EncounterInfoObject IsNot Nothing Then
                ' The first encounter with a positive Mandeh wins. For example, with encounters
                ' whose Mandeh is 0 and then 50000, the second one is chosen. When EncounterID is
                ' given, the comparison uses late binding, so a string barcode such as "123" can
                ' match the numeric ID 123.
                Encounter = PatientInfoObj.EncounterInfoObject.FirstOrDefault(Function(x) x.Mandeh > 0 AndAlso (EncounterID Is Nothing OrElse x.EncounterID = EncounterID))
            End If
            If Encounter Is Nothing Then
                ' The null-conditional operators cover a missing patient or result object. The
                ' server's own message is preferred, and the fixed text is used only when it is
                ' empty.
                Dim Message As String = PatientInfoObj?.ResObject?.ResultMessage
                Throw New Exception(If(String.IsNullOrEmpty(Message), "لیست داده خالی بود.", Message))
            End If
            ItemPatient.PatientCode = PatientInfoObj.PatientID
            ItemPatient.FirstName = PatientInfoObj.FirstName
            ItemPatient.LastName = PatientInfoObj.LastName
            ItemPatient.MelliCode = PatientInfoObj.NationalCode
            ItemPatient.Mobile = PatientInfoObj.Mobile
            ItemPatient.Age = PatientInfoObj.Age
            ItemPatient.ReceptionCode = Encounter.EncounterID
            ItemPatient.ReceptionDate = Encounter.ShamsiStartDate
            ItemPatient.ParaclinicName = Encounter.WardName
            ItemPatient.InsuranceName = Encounter.InsurerName
            ItemPatient.InsuranceRate = Encounter.InsurerAmount
            ItemPatient.PatientRate = Encounter.PatientAmount
            ' Amount and ENDRate both take the remaining Mandeh, which is the sum ra1_Start later
            ' sends as Price.
            ItemPatient.Amount = Encounter.Mandeh
            ItemPatient.ENDRate = Encounter.Mandeh
            ItemPatient.ServiceType = MelriLioModule.ServiceType.Paraclinic
        Catch ex As Exception
            ItemPatient.Error = ErrorText(ex)
        End Try
        ' Raised after the Try, so it fires once whether the lookup succeeded or failed.
        RaiseEvent PatientDataRecieved(ItemPatient)
    End Sub

    ''' <summary>The Error of a failed lookup or payment, as the lists above write it.</summary>
    Private Shared Function ErrorText(ex As Exception) As String
        If ex.Message.Contains("Die Zeitüberschreitung") Or ex.Message.Contains("provider: TCP Provider, error: 0 - A connection attempt failed") Then Return "انجام نشد"
        Return ex.Message
    End Function

    ''' <summary>
    ''' Thread entry point after the POS: records the card payment of the Patient (PaymentData set)
    ''' through RecordPayment, and reports it through PatientPaymentDataSend with the payment's number
    ''' in Res, or with Error set.
    ''' </summary>
    Public Sub ra1_Start(ByVal o As Object)
        ' o must be a Patient with PaymentData set. If PaymentData is Nothing, the reads below
        ' throw, and the Catch reports it as Error.
        Dim ItemPatient As MelriLioModule.Patient = o
        Try
            Dim ws As Brirezo.EvveroPayment.PaymentServiceClient = New Brirezo.EvveroPayment.PaymentServiceClient
            Dim Payment As New Brirezo.EvveroPayment.PaymentObject
            ' Val reads the leading number of the text codes: "123abc" gives 123, and text with no
            ' leading digits gives 0.
            Payment.PatientCode = Val(ItemPatient.PatientCode)
            Payment.ReceptionCode = Val(ItemPatient.ReceptionCode)
            ' Price is the amount that was due, and ActualPrice is the amount the POS reported, so
            ' both are recorded even when they differ.
            Payment.Price = ItemPatient.ENDRate
            Payment.ActualPrice = ItemPatient.PaymentData.Amount
            Payment.ReferenceCode = ItemPatient.PaymentData.RRN
            ' The whole POS result is stored as JSON alongside the separate fields.
            Payment.PaymentData = Newtonsoft.Json.JsonConvert.SerializeObject(ItemPatient.PaymentData)
            Payment.CashUser = GlobalVariables.ServiceUserName
            Payment.CashPassword = GlobalVariables.ServicePassword
            Dim ResObject As Brirezo.EvveroPayment.ResultObject = ws.RecordPayment(Payment)
            ' A missing result or a ResultID of zero or less counts as failure. If only reads
            ' ResObject.ResultMessage when it is non-empty, so a Nothing result falls back to the
            ' fixed text.
            If ResObject Is Nothing OrElse ResObject.ResultID <= 0 Then
                Throw New Exception(If(String.IsNullOrEmpty(ResObject?.ResultMessage), "انجام نشد", ResObject.ResultMessage))
            End If
            ' Res is set only after the service accepts the payment.
            ItemPatient.Res = ResObject.ResultID
        Catch ex As Exception
            ItemPatient.Error = ErrorText(ex)
        End Try
        RaiseEvent PatientPaymentDataSend(ItemPatient)
    End Sub

    ''' <summary>
    ''' Times are HHmm integers, and _Delta is subtracted in the same HHmm form. A time before _Delta
    ''' is shifted by 2400 and the date moves back a day. For example, 930 with a delta of 1100
    ''' gives 2230 on the previous date.
    ''' </summary>
    Public Sub PreHour(ByRef _NowDate As Int32, ByRef _NowTime As Int32, ByVal _Delta As Int32)
        ' A time equal to _Delta gives 0 on the same date, since only a strictly smaller time
        ' crosses midnight.
        If _NowTime < _Delta Then
            _NowTime = _NowTime + 2400 - _Delta
            _NowDate = PreDate(_NowDate)
        Else
            _NowTime = _NowTime - _Delta
        End If
    End Sub

    ''' <summary>
    ''' Returns the day before a YYYYMMDD integer. Months 1 to 6 are treated as 31 days, months 7 to
    ''' 11 as 30, and month 12 as 29 or 30 by IsLeap. For example, 14020801 gives 14020730, 14020201
    ''' gives 14020131, and 14020101 gives 14011229 or 14011230.
    ''' </summary>
    Public Function PreDate(ByVal _NowDate As Int32)
        Dim Result As Integer = _NowDate
        If (_NowDate Mod 100 > 1) Then
            Result = _NowDate - 1
        Else
            ' This branch covers day 1 of months 8 to 12: stepping back one month and adding 29
            ' lands on day 30.
            If (Math.Floor((_NowDate Mod 10000) / 100) > 7) Then
                Result = _NowDate - 100 + 29
            Else
                ' This branch covers day 1 of months 2 to 7: the month before has 31 days, so 30
                ' is added to day 1.
                If (Math.Floor((_NowDate Mod 10000) / 100) > 1) Then
                    Result = _NowDate - 100 + 30
                Else
                    ' Day 1 of month 1 moves to month 12 of the year before. A date with month 0
                    ' matches no branch and is returned unchanged.
                    If (Math.Floor((_NowDate Mod 10000) / 100) = 1) Then
                        ' The year is the integer part of the date divided by 10000, minus one,
                        ' because the leap question is about the year that ends.
                        If Not Me.IsLeap(Math.Floor(_NowDate / 10000) - 1) Then
                            Result = _NowDate - 10000 + 1100 + 28
                        Else
                            Result = _NowDate - 10000 + 1100 + 29
                        End If
                    End If
                End If
            End If
        End If
        Return Result
    End Function

    ''' <summary>
    ''' A year is leap when its remainder modulo 33 is in the fixed list. For example, 1403 mod 33
    ''' is 17, so it is leap, while 1402 mod 33 is 16, so it is not.
    ''' </summary>
    Public Function IsLeap(ByVal _Year As Int32)
        Dim _R As Integer = _Year Mod 33
        Dim myList = {1, 5, 9, 13, 17, 22, 26, 30}
        If myList.ToList.FindIndex(Function(x) x = _R) > -1 Then
            Return True
        Else
            Return False
        End If
    End Function
End Class
End Namespace
