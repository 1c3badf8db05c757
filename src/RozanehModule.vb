Imports System.IO
Imports System.Net
Imports Newtonsoft.Json
Imports System.Xml

Namespace Brirezo
Partial Public Class RozanehModule

    ''' <summary>
    ''' Raised once per lookup, with either the parsed patient or a patient carrying only Error, so
    ''' listeners receive both success and failure through this event.
    ''' </summary>
    Public Shared Event PatientDataRecieved(ByVal Patient As MelriLioModule.Patient)
    Public Shared Event PatientPaymentDataSend(ByVal Patient As MelriLioModule.Patient)
    Private SplitChar As Char = vbTab
    ''' <summary>
    ''' Shared across all instances; when it holds more than spaces, the lookup prefixes it to the
    ''' reception code and payment posting copies it into ParaclinicCode.
    ''' </summary>
    Public Shared DefaultClinicCode As String

    ''' <summary>
    ''' Sent as the UserInfo query value on both service calls.
    ''' </summary>
    Private MyGUID As String

    Public Function PatientListByReceptionCode(ByVal ReceptionCode As String)
        ' Authentication runs only when Token differs from the last token seen, then records it,
        ' so repeated lookups under one token skip it.
        If Token <> LastToken Then
            Authentication()
            LastToken = Token
        End If
        ' The prefixed code is also what is stored in ReceptionCode, so a later payment sends the
        ' prefixed value as its receipt.
        If Not DefaultClinicCode Is Nothing AndAlso DefaultClinicCode.Replace(" ", "") <> "" Then
            ReceptionCode = DefaultClinicCode & ReceptionCode
        End If
        Dim ServiceURL As String = Url & "GetPatientInfos?receipt=" & QueryValue(ReceptionCode) & "&UserInfo=" & QueryValue(MyGUID)
        Try
            Dim Request As HttpWebRequest = WebRequest.Create(ServiceURL)
            Dim Response As HttpWebResponse
            Dim reader As StreamReader
            Dim serviceResponse As String = String.Empty
            'Send the request to the server using GET method
            Request.Method = WebRequestMethods.Http.Get
            ' A GET sends no body, so the length is declared as zero.
            Request.ContentLength = 0
            Try
                Response = Request.GetResponse()
                reader = New StreamReader(Response.GetResponseStream())
                serviceResponse = reader.ReadToEnd()
                Response.Close()
            Catch webEx As WebException
                ' A WebException that carries a server response is rethrown with that status
                ' description; one without a response becomes the fixed connection message, which
                ' the outer handler passes through as Error.
                Response = webEx.Response
                If Response Is Nothing Then
                    Throw New Exception("خطا در ارتباط با سرور راهنا لطفا دقایقی دیگر مجددا تلاش فرمایید.")
                Else
                    Throw New Exception(Response.StatusDescription.ToString)
                End If
            End Try

            ' Wrapping the reply under a single "test" key gives DeserializeXmlNode the one root
            ' property it needs, whatever shape the reply has.
            Dim jsonStr As String = "{""test"":" & serviceResponse & "}"
            ' "Infos" is stripped before "Info" so the longer name disappears whole rather than
            ' leaving a stray "s" in the element name.
            Dim xmlDoc As XmlDocument = JsonConvert.DeserializeXmlNode(jsonStr.Replace("Infos", "").Replace("Info", ""))
            Dim Value As String = xmlDoc.ChildNodes(0).ChildNodes(0).ChildNodes(0).InnerText
            ' The node text is expected to hold JSON-like records separated by "},{"; each record
            ' is then split on commas into pairs and each pair on colons, so a value containing a
            ' comma or colon is cut short.
            Dim Patients() As String = Value.Split(New String() {"},{"}, StringSplitOptions.RemoveEmptyEntries)
            ' One Patient receives every record, so when several records arrive, later values
            ' overwrite earlier ones.
            Dim thePatient As New MelriLioModule.Patient
            For i As Integer = 0 To Patients.Length - 1
                For j As Integer = 0 To Patients(i).Split(",").Length - 1
                    ' Contains is case-sensitive and the checks run in order, so "description" and
                    ' later "TotalPrice" match empty branches and are ignored; TotalPrice is
                    ' tested before Price so it never sets Amount.
                    If Patients(i).Split(",")(j).Split(":")(0).Contains("ReceiptDate") Then
                        thePatient.ReceptionDate = Patients(i).Split(",")(j).Split(":")(1).Replace("""", "")
                    ElseIf Patients(i).Split(",")(j).Split(":")(0).Contains("PatientID") Then
                        thePatient.PatientCode = Patients(i).Split(",")(j).Split(":")(1).Replace("""", "")
                    ElseIf Patients(i).Split(",")(j).Split(":")(0).Contains("InsuranceName") Then
                        thePatient.InsuranceName = Patients(i).Split(",")(j).Split(":")(1).Replace("""", "")
                    ElseIf Patients(i).Split(",")(j).Split(":")(0).Contains("description") Then
                    ElseIf Patients(i).Split(",")(j).Split(":")(0).Contains("LastName") Then
                        thePatient.LastName = Patients(i).Split(",")(j).Split(":")(1).Replace("""", "")
                    ElseIf Patients(i).Split(",")(j).Split(":")(0).Contains("FirstName") Then
                        thePatient.FirstName = Patients(i).Split(",")(j).Split(":")(1).Replace("""", "")
                        ' Clears LastName, so the name keeps a LastName only when that key comes
                        ' after FirstName in the record.
                        thePatient.LastName = ""
                    ElseIf Patients(i).Split(",")(j).Split(":")(0).Contains("ReceiptTime") Then
                        ' Times contain colons, so the whole pair is kept and only quotes and the
                        ' key are removed: "ReceiptTime":"10:30" becomes :10:30.
                        thePatient.ReceptionTime = Patients(i).Split(",")(j).Replace("""", "").Replace("ReceiptTime", "")
                    ElseIf Patients(i).Split(",")(j).Split(":")(0).Contains("InsuranceRate") Then
                        thePatient.InsuranceRate = CLng(Patients(i).Split(",")(j).Split(":")(1).Replace("""", "").Replace("""", ""))
                    ElseIf Patients(i).Split(",")(j).Split(":")(0).Contains("TotalPrice") Then
                    ElseIf Patients(i).Split(",")(j).Split(":")(0).Contains("Price") Then
                        thePatient.Amount = CLng(Patients(i).Split(",")(j).Split(":")(1).Replace("""", ""))
                    ElseIf Patients(i).Split(",")(j).Split(":")(0).Contains("Patientage") Then
                    ElseIf Patients(i).Split(",")(j).Split(":")(0).Contains("Gender") Then
                        ' A value of 1 gives "M" and any other number "F"; non-numeric text makes
                        ' CDbl throw into the outer handler.
                        thePatient.Sex = If(CDbl(Patients(i).Split(",")(j).Split(":")(1).Replace("""", "")) = 1, "M", "F")
                    End If
                Next
            Next
            ' Example: InsuranceRate 30000 and Price 70000 give FreeRate 100000.
            thePatient.FreeRate = thePatient.InsuranceRate + thePatient.Amount
            thePatient.ReceptionCode = ReceptionCode
            thePatient.Services = New List(Of String)
            thePatient.Doctors = New List(Of String)
            ' The second top-level element is parsed the same way; each Service value goes to
            ' Services and each capital-D Description to Doctors, while Totalratio is ignored.
            Dim Infos() As String = xmlDoc.ChildNodes(0).ChildNodes(1).ChildNodes(0).InnerText.Split(New String() {"},{"}, StringSplitOptions.RemoveEmptyEntries)
            For i As Integer = 0 To Infos.Length - 1
                For j As Integer = 0 To Infos(i).Split(",").Length - 1
                    If Infos(i).Split(",")(j).Split(":")(0).Contains("Service") Then
                        thePatient.Services.Add(Infos(i).Split(",")(j).Split(":")(1).Replace("""", ""))
                    ElseIf Infos(i).Split(",")(j).Split(":")(0).Contains("Totalratio") Then
                    ElseIf Infos(i).Split(",")(j).Split(":")(0).Contains("Description") Then
                        thePatient.Doctors.Add(Infos(i).Split(",")(j).Split(":")(1).Replace("""", ""))
                    End If
                Next
            Next
            thePatient.ENDRate = thePatient.Amount
            RaiseEvent PatientDataRecieved(thePatient)
        Catch ex As Exception
            ' On any failure a fresh Patient is raised with only Error set; server-unreachable and
            ' internal-error messages are replaced by the fixed connection message.
            Dim thePatient As New MelriLioModule.Patient
            If ex.Message.Contains("Unable to connect to the remote server") Or ex.Message.Contains("Internal Server Error") Then
                thePatient.Error = "خطا در ارتباط با سرور راهنا لطفا دقایقی دیگر مجددا تلاش فرمایید."
            Else
                thePatient.Error = ex.Message
            End If
            RaiseEvent PatientDataRecieved(thePatient)
        End Try
        ' Result is always True; the outcome reaches callers only through the event.
        Return True
    End Function

    Public Function PatientListAddPayment(ByVal thePatient As MelriLioModule.Patient)
        If Not DefaultClinicCode Is Nothing AndAlso DefaultClinicCode.Replace(" ", "") <> "" Then
            thePatient.ParaclinicCode = DefaultClinicCode
        End If
        Dim ServiceURL As String = ""

        Try
            ' Every value passes through QueryValue, and dashes are removed from the card number
            ' before escaping.
            ServiceURL = Url & "Paid?receipt=" & QueryValue(thePatient.ReceptionCode) & "&UserInfo=" & QueryValue(MyGUID) & "&payDate=" & QueryValue(thePatient.PaymentData.DateAndTime) & "&CardNo=" & QueryValue(thePatient.PaymentData.CardNumber.Replace("-", "")) & "&Fee=" & QueryValue(thePatient.PaymentData.Amount) & "&RRN=" & QueryValue(thePatient.PaymentData.RRN) & "&posSerial=" & QueryValue(thePatient.PaymentData.TerminalID)
            Dim Request As HttpWebRequest = WebRequest.Create(ServiceURL)
            Dim Response As HttpWebResponse
            Dim reader As StreamReader
            Dim serviceResponse As String = String.Empty
            'Send the request to the server using GET method
            Request.Method = WebRequestMethods.Http.Get
            Request.ContentLength = 0
            Try
                Response = Request.GetResponse()
                reader = New StreamReader(Response.GetResponseStream())
                serviceResponse = reader.ReadToEnd()
                Response.Close()
            Catch webEx As WebException
                Response = webEx.Response
                If Response Is Nothing Then
                    Throw New Exception("خطا در ارتباط با سرور راهنا لطفا دقایقی دیگر مجددا تلاش فرمایید.")
                Else
                    Throw New Exception(Response.StatusDescription.ToString)
                End If
            End Try
            ' The local log line is appended, or the file created, and any logging failure is
            ' swallowed so it cannot change the payment result.
            Try
                Dim fileStream As FileStream
                Dim streamWriter As StreamWriter
                If Not IO.File.Exists(AppDomain.CurrentDomain.BaseDirectory & "payments.txt") Then
                    fileStream = New FileStream(AppDomain.CurrentDomain.BaseDirectory & "payments.txt", FileMode.Create)
                    streamWriter = New StreamWriter(fileStream)
                Else
                    fileStream = New FileStream(AppDomain.CurrentDomain.BaseDirectory & "payments.txt", FileMode.Append)
                    streamWriter = New StreamWriter(fileStream)
                End If

                ' Each line holds the full request URL, then reception code, RRN and amount joined
                ' by "},{", then the raw reply.
                streamWriter.WriteLine("Link=" & ServiceURL & vbTab & thePatient.ReceptionCode & "},{" & thePatient.PaymentData.RRN & "},{" & thePatient.Amount & vbTab & If(serviceResponse Is Nothing, "---", serviceResponse))
                streamWriter.Flush()
                streamWriter.Close()
                fileStream.Close()
            Catch ex As Exception

            End Try
            ' Quotes are stripped so a JSON string reply such as "12345" can be read as a number.
            serviceResponse = serviceResponse.Replace("""", "")
            Try
                ' A reply that converts to an integer is stored as PasCode; any other reply text
                ' is treated as the server's error message.
                Dim Num As Integer = CInt(serviceResponse)
                thePatient.PasCode = serviceResponse
            Catch ex As Exception
                thePatient.Error = serviceResponse
            End Try
            RaiseEvent PatientPaymentDataSend(thePatient)
            Return thePatient
        Catch ex As Exception
            ' Connection-type failures get the fixed message quietly; any other failure is also
            ' shown to the user together with the service URL before being stored in Error.
            If ex.Message.Contains("Unable to connect to the remote server") Or ex.Message.Contains("Internal Server Error") Then
                thePatient.Error = "خطا در ارتباط با سرور راهنا لطفا دقایقی دیگر مجددا تلاش فرمایید."
            Else
                MainWindow.MsgShow("یک اشکالی را به وجود آورده است. پیغام اشکال: " & vbCrLf & ex.Message & vbCrLf & "آدرس سرویس: " & ServiceURL, False, MsgBoxStyle.Exclamation, "", 0)
                thePatient.Error = ex.Message
            End If
            RaiseEvent PatientPaymentDataSend(thePatient)
        End Try
        ' The same Patient object passed in is returned, with either PasCode or Error filled.
        Return thePatient

    End Function

    Private Shared Function QueryValue(ByVal value As Object) As String
        ' Concatenating with String.Empty turns Nothing into an empty string before
        ' percent-encoding, so "a b" becomes "a%20b".
        Return Uri.EscapeDataString(CStr(String.Empty & value))
    End Function
End Class
End Namespace
