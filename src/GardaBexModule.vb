' Reads patient and paraclinic lists for the clinic front end and hands results back either as
' return values or through its events. Authentication must run first: it loads the access code
' from a file beside the program, and GetCashList then sends that code both as the bearer header
' and as the request body. GetCashList either builds ten fixed patients in total test mode or
' posts to the configured server and parses the reply by hand. Failures become Error text on a
' single returned or raised item rather than exceptions for callers. The subs that take Object let
' MainWindow run this work on threads.
Imports System.Text
Imports System.Net
Imports System.IO
Imports Newtonsoft.Json

Namespace Brirezo
Partial Public Class GardaBexModule
    Public Event PatientsDataRecieved As PatientsDataRecievedEventHandler
    Public Event PatientDataRecieved As PatientDataRecievedEventHandler
    Public Event PatientPaymentDataSend As PatientPaymentDataSendEventHandler
    Public Event PatientReceptionSend As PatientReceptionSendEventHandler
    Public Event PatientRecieptDataRecieved As PatientRecieptDataRecievedEventHandler

    Private CashLessIns As MelriLioModule.FullInsurance()
    Private AccessCode As String
    ''' <summary>
    ''' Tab character that separates the fields of each ParaCodes.dat line.
    ''' </summary>
    Private SplitChar As Char = Chr(9)

    ''' <summary>
    ''' Always returns True; when the AccessCode file is missing, the placeholder text stays in
    ''' AccessCode and is what GetCashList later sends.
    ''' </summary>
    Public Function Authentication() As Boolean
        AccessCode = "Invalid AccessToken"
        If IO.File.Exists(AppDomain.CurrentDomain.BaseDirectory & "AccessCode") Then
            AccessCode = IO.File.ReadAllText(AppDomain.CurrentDomain.BaseDirectory & "AccessCode")
        End If
        Return True
    End Function
    ''' <summary>
    ''' Builds the paraclinic list from tab-separated lines of ParaCodes.dat, first field as ID and
    ''' second as Topic, or returns a one-item array whose Error is set.
    ''' </summary>
    Public Function CashLessListFullParaclini() As MelriLioModule.Paraclinic()
        Dim OutList As New System.Collections.Generic.List(Of MelriLioModule.Paraclinic)
        Try
            Dim Serial As New List(Of Integer)
            Dim ParaCodes As New List(Of String)
            If IO.File.Exists(AppDomain.CurrentDomain.BaseDirectory & "ParaCodes.dat") Then
                Dim Paras = IO.File.ReadAllLines(AppDomain.CurrentDomain.BaseDirectory & "ParaCodes.dat")
                For Each item As String In Paras
                    If item = "" Then Continue For
                    ' Serial only counts parsed lines, so a file holding nothing but empty lines
                    ' reaches the count check with 0 and throws. A line without a tab fails at
                    ' index 1, and the catch returns that message as Error.
                    Serial.Add(item.Split(SplitChar)(0))
                    Dim tmpParaCLi As New MelriLioModule.Paraclinic
                    tmpParaCLi.ID = item.Split(SplitChar)(0)
                    tmpParaCLi.Topic = item.Split(SplitChar)(1)
                    OutList.Add(tmpParaCLi)
                Next
                If Serial.Count = 0 Then
                    Throw New Exception("Invalid Por-Hazine Data!")
                End If
            Else
                Throw New Exception("Invalid Por-Hazine Data!")
            End If
            Return OutList.ToArray()
        Catch ex As Exception
            Dim PreError As New MelriLioModule.Paraclinic
            ' Known network messages collapse to "Connection Error"; the data message keeps its
            ' own text; anything else passes its message through unchanged.
            If ex.Message.Contains("The operation has timed out") = True Or ex.Message.Contains("Unable to connect to the remote server") = True Or ex.Message.Contains("The remote name could not be resolved:") = True Then
                PreError.Error = "Connection Error"
            Else
                If ex.Message.Contains("Invalid Por-Hazine Data!") Then
                    PreError.Error = "Invalid Por-Hazine Data!"
                Else
                    PreError.Error = ex.Message
                End If
            End If
            Return {PreError}
        End Try
    End Function
    Public Function GetCashList(_SC As MelriLioModule.SearchCondition)
        Dim outList As New List(Of MelriLioModule.Patient)
        ' Test mode skips the server: ten patients with ReceptionCode 1001 to 1010 and PatientCode
        ' 10001 to 10010, using only the first ten family names.
        If GlobalParameters.CurrentProfile.TotalTestMode Then
            Dim values() As String = {"محمد حسن", "بتول", "مسلم", "محمد حسن", "بتول", "زینب", "بتول", "زینب", "بتول", "مسلم"}
            Dim ValuesFamily As String() = {"محمودی", "نوری", "بهروز", "صبوحی", "بتول", "میبدی", "طیبی", "قوامی", "ستاری", "کیالی", "قربانیان", "رضایی"}
            For index As Integer = 0 To 9
                Dim tmpP As New MelriLioModule.Patient
                tmpP.ReceptionCode = 1001 + index
                tmpP.FirstName = values(index)
                tmpP.LastName = ValuesFamily(index)
                tmpP.PatientCode = 10001 + index
                outList.Add(tmpP)
            Next
            If outList.Count = 0 Then
                Throw New Exception("عدم وجود بیمار با مشخصات وارده")
            End If
            RaiseEvent PatientsDataRecieved(outList.ToArray)
        Else
            ' Address is the configured base, the fixed path, then the first default clinic code.
            Dim uri As String = GlobalParameters.PayamGostar & "TransportData/Data/" & GlobalParameters.DefaultClinicCode(0)
            Dim req As WebRequest = WebRequest.Create(uri)
            Dim postData As String = String.Empty

            Try
                req.Method = "POST"
                req.ContentType = "application/json; charset=UTF-8"
                req.Headers("Authorization") = "Bearer " & AccessCode
                ' The body is the access code itself; ContentLength is set from its UTF-8 byte
                ' count before the stream is written.
                Dim tokenData As String = AccessCode
                Dim byteArray() As Byte = Encoding.UTF8.GetBytes(tokenData)
                req.ContentLength = byteArray.Length
                Dim datastream As Stream = req.GetRequestStream()
                datastream.Write(byteArray, 0, byteArray.Length)
                datastream.Close()
                Dim response As WebResponse = req.GetResponse()
                Dim sr As StreamReader = New StreamReader(response.GetResponseStream())
                Try
                    postData = sr.ReadToEnd()
                Catch ex As Exception
                    ' A failed read shows a message and is passed on to the outer handler.
                    MsgBox("خطا در دریافت اطلاعات " &
                        ex.ToString)
                    Throw
                Finally
                    If Not sr Is Nothing Then
                        CType(sr, IDisposable).Dispose()
                    End If
                End Try
                ' The raw reply is wrapped under a ReceptionList key so the JSON-to-XML conversion
                ' has a single root element.
                Dim jsonData As String = "{""ReceptionList"":" & postData & "}"
                Dim data = Newtonsoft.Json.JsonConvert.DeserializeXmlNode(jsonData)
                ' The inner text of the first grandchild node is split on "},{" so each piece
                ' holds one record's key/value text.
                Dim dataList() As String = data.ChildNodes(0).ChildNodes(0).ChildNodes(0).InnerText.Split(New String() {"},{"}, StringSplitOptions.RemoveEmptyEntries)
                For indexO As Integer = 0 To dataList.Length - 1
                    Dim tmpP As New MelriLioModule.Patient
                    ' Each piece is split on commas into pairs and each pair on its first colon
                    ' part, so a value is taken only up to its first comma or colon; for
                    ' "FirstName":"Ali" the key part holds the quoted name and the value becomes
                    ' Ali once quotes are removed.
                    For index As Integer = 0 To dataList(indexO).Split(",").Length - 1
                        ' Keys are matched together with the text just before them: the escape text and
                        ' quote of ReceptionCode, the quote of the others, so each must appear in that form.
                        If dataList(indexO).Split(",")(index).Split(":")(0).Contains("\u200f""ReceptionCode") Then
                            tmpP.ReceptionCode = dataList(indexO).Split(",")(index).Split(":")(1)
                        ElseIf dataList(indexO).Split(",")(index).Split(":")(0).Contains("""FirstName") Then
                            tmpP.FirstName = dataList(indexO).Split(",")(index).Split(":")(1).Replace("""", "")
                        ElseIf dataList(indexO).Split(",")(index).Split(":")(0).Contains("""LastName") Then
                            tmpP.LastName = dataList(indexO).Split(",")(index).Split(":")(1).Replace("""", "")
                        ElseIf dataList(indexO).Split(",")(index).Split(":")(0).Contains("""PatientCode") Then
                            tmpP.PatientCode = dataList(indexO).Split(",")(index).Split(":")(1)
                        End If
                    Next
                    ' The check runs before the add, so at most 65 patients are collected: at 64
                    ' one more is added, at 65 the loop stops.
                    If outList.Count > 64 Then Exit For
                    ' Records without a non-empty last name are dropped.
                    If tmpP.LastName IsNot Nothing AndAlso tmpP.LastName.Replace("""", "") <> "" Then
                        outList.Add(tmpP)
                    End If
                Next
                ' This message matches neither known case below, so an empty result is logged and
                ' raised as the patient's Error text.
                If outList.Count = 0 Then Throw New Exception("عدم وجود بیمار با مشخصات وارده")

                RaiseEvent PatientsDataRecieved(outList.ToArray)
            Catch ex As Exception
                Dim PreError As New MelriLioModule.Patient
                If ex.Message.Contains("The operation has timed out") = True Or ex.Message.Contains("Unable to connect to the remote server") = True Or ex.Message.Contains("The remote name could not be resolved:") = True Or ex.Message.Contains("The specified network name is no longer available") = True Then
                    PreError.Error = "Connection Error"
                Else
                    If ex.Message.Contains("Invalid Por-Hazine Data!") Then
                        PreError.Error = "Invalid Por-Hazine Data!"
                    Else
                        ' The log keeps the address and the raw reply alongside the message, so a
                        ' parse failure can be traced to the server text.
                        Dim ex2 As New Exception(ex.Message & vbNewLine & uri & If(postData Is Nothing, "", vbNewLine & postData))
                        ErrorLogger.Log(ex2, False)
                        PreError.Error = ex.Message
                    End If
                End If
                RaiseEvent PatientsDataRecieved({PreError})
            End Try
        End If
        ' Always True; callers get patients or the error only through PatientsDataRecieved.
        Return True
    End Function

    ' Messages of PatientReception: their texts are hidden (HiddenText).
    Private Shared ReadOnly Msg0006 As String = HiddenText.Token(6)
    Private Shared ReadOnly Msg0007 As String = HiddenText.Token(7)

    ''' <summary>The reception code the server answers when the schedule has no free place left.</summary>
    Public Enum ReceptionCodes
        Reached = -1
    End Enum

    Public Class PatientErrorMessage
        Public Const NotReserved As String = "نوبت رزرو نشد"
        Public Const PatientNotInService As String = "این خدمت برای بیمار ارائه نمی شود"
    End Class

    ' Thread entry points of MainWindow: each takes its one argument as Object and reports through the events.
    Public Sub GetPatient(ByVal ReceptionCode As Object)
        GetPatientData(CStr(ReceptionCode))
    End Sub
    Public Sub ReadInputCode(ByVal Code As Object)
        GetPatientData(CStr(Code))
    End Sub
    Public Sub ReadBarcode(ByVal Code As Object)
        GetPatientData(CStr(Code))
    End Sub
    Public Sub ReadPatient(ByVal thePatient As Object)
        ReserveScheduling(thePatient)
    End Sub
    Public Sub GetStreamForDoctor(ByVal SearchCondition As Object)
        GetCashList(SearchCondition)
    End Sub
    ''' <summary>
    ''' These four entry points all run the same payment routine; they differ only in the name the
    ''' caller starts.
    ''' </summary>
    Public Sub da1_Start(ByVal thePatient As Object)
        PatientListAddPayment(thePatient)
    End Sub
    Public Sub da2_Start(ByVal thePatient As Object)
        PatientListAddPayment(thePatient)
    End Sub
    Public Sub updateThPayFactor(ByVal thePatient As Object)
        PatientListAddPayment(thePatient)
    End Sub
    Public Sub updateShetabTalsarel(ByVal thePatient As Object)
        PatientListAddPayment(thePatient)
    End Sub

    ''' <summary>
    ''' Reads the paid reception again for its receipt, without a PatientDataRecieved event. When it can't be read,
    ''' PatientRecieptDataRecieved tells MainWindow so.
    ''' </summary>
    Public Function GetPatientReciept(thePatient As MelriLioModule.Patient) As MelriLioModule.Patient
        ' The reception code, with a stored suffix appended, is looked up again; on success five
        ' display fields are copied onto thePatient, which is changed in place and returned either
        ' way.
        Dim Reciept As MelriLioModule.Patient = GetPatientData(thePatient.ReceptionCode & StringStore.GetString(9119))
        If Reciept.Error IsNot Nothing AndAlso Reciept.Error <> "" Then
            RaiseEvent PatientRecieptDataRecieved(thePatient)
        Else
            thePatient.FirstName = Reciept.FirstName
            thePatient.LastName = Reciept.LastName
            thePatient.ServiceDescription = Reciept.ServiceDescription
            thePatient.InsuranceName = Reciept.InsuranceName
            thePatient.Doctor = Reciept.Doctor
        End If
        Return thePatient
    End Function
End Class
End Namespace
