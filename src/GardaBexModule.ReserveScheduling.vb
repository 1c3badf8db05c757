' Fills a Patient with schedule, insurance and cost data, either from fixed test values or from
' chained POST calls to the server under GlobalParameters.RootUrl. The live path first finds the
' doctor's ScheduleCode, then lists the patient's insurances by national code, then asks for the
' cost of each insurance against that schedule. Each response is wrapped, turned into XML by
' Json.NET and then picked apart as plain text by splitting on "},{", "," and ":". The same
' Patient is returned and PatientDataRecieved is raised for it whether the calls succeed or fail;
' failures are reported through its Error field.
Imports System.IO
Imports System.Net
Imports System.Xml
Imports Newtonsoft.Json
Namespace Brirezo
Partial Public Class GardaBexModule

    ''' <summary>
    ''' The Patient passed in is changed in place and also returned. MelliCode has its Length read
    ''' on both paths, and the test path reads it outside any Try.
    ''' </summary>
    Public Function ReserveScheduling(thePatient As MelriLioModule.Patient) As MelriLioModule.Patient
        ' Test mode makes no network call and gives the patient one fake insurance with rates of
        ' 10000 free, 6000 insurance and 4000 for both the patient share and the final amount.
        If GlobalParameters.CurrentProfile.TotalTestMode Then
            Dim allDoctors As New List(Of MelriLioModule.Doctor)

            thePatient.InsuranceNames = New List(Of String)
            thePatient.InsuranceCodes = New List(Of String)
            ' Both loops run exactly once, so every list ends up with a single entry at index 0.
            For j As Integer = 0 To 0
                thePatient.FirstName = "بیمار تست"
                thePatient.LastName = "تست"
                thePatient.InsuranceNames.Add("تست ترها")
                thePatient.InsuranceCodes.Add(j)
                If thePatient.MelliCode.Length = 10 Then

                Else
                End If
                thePatient.InsuranceRates = New List(Of Long)
                thePatient.PatientRates = New List(Of Long)
                thePatient.FreeRates = New List(Of Long)
                thePatient.ENDRates = New List(Of Long)

                For i As Integer = 0 To 0
                    thePatient.FreeRates.Add(10000)
                    thePatient.InsuranceRates.Add(6000)
                    thePatient.PatientRates.Add(4000)
                    thePatient.ENDRates.Add(4000)
                Next
            Next
            ' Index 0 is the selected insurance, so Amount becomes the ENDRate of 4000.
            thePatient.InsuranceCode = thePatient.InsuranceCodes(0)
            thePatient.FreeRate = thePatient.FreeRates(0)
            thePatient.InsuranceRate = thePatient.InsuranceRates(0)
            thePatient.ENDRate = thePatient.ENDRates(0)
            thePatient.Amount = thePatient.ENDRates(0)
            RaiseEvent PatientDataRecieved(thePatient)
            Return thePatient
        End If
        Dim allDoctorsJSON As String = String.Empty
        ' The doctor code goes in the query string. The POST body is only the AccessCode text,
        ' which is also sent in a bearer header.
        Dim urlEndPoint As String = GlobalParameters.RootUrl & "/SoltavanModule/ReturnDoctorList3.aspx?docsCode=" & thePatient.DoctorCode
        Try
            Dim getDoctorListRequest As WebRequest = WebRequest.Create(urlEndPoint)
            getDoctorListRequest.Method = "POST"
            getDoctorListRequest.ContentType = "application/json; charset=utf-8"
            getDoctorListRequest.Headers("ClientAuthenticationToken") = "Bearer " & AccessCode
            Dim params = AccessCode
            ' These bytes are reused as the body of every later request in this method, so each
            ' request sets its ContentLength from them.
            Dim byteArray As Byte() = System.Text.Encoding.UTF8.GetBytes(params)
            getDoctorListRequest.ContentLength = byteArray.Length
            Dim dataStream As Stream = getDoctorListRequest.GetRequestStream()
            dataStream.Write(byteArray, 0, byteArray.Length)
            dataStream.Close()
            Dim getPatientWebResponse As WebResponse = getDoctorListRequest.GetResponse()
            ' A read failure only shows a message box. Execution then goes on with the text still
            ' empty.
            Using reader As New StreamReader(getPatientWebResponse.GetResponseStream())
                Try
                    allDoctorsJSON = reader.ReadToEnd()
                Catch ex As Exception
                    Dim b As MsgBoxResult = MsgBox("Error When Reading The Response " & ex.ToString())
                End Try
            End Using
            ' The response is wrapped in a results object and has its property prefix and "@"
            ' signs removed before Json.NET turns it into XML. The text three levels down the
            ' first-child chain is then parsed by hand.
            Dim tJson = "{results:" & allDoctorsJSON & "}"
            Dim doc As XmlDocument =
                JsonConvert.DeserializeXmlNode(
                    tJson.Replace("[{""property"":", "").Replace("@", ""))
            Dim Section = doc.ChildNodes(0).ChildNodes(0).ChildNodes(0).InnerText
            ' Splitting on "},{" gives one piece per record. Each piece is split on commas into
            ' fields and each field on colons; the key is the text before the first colon and the
            ' value is the text between the first and second colons. For example, the field
            ' "ScheduleCode":"77" gives the key "ScheduleCode" and, once quotes and backslashes
            ' are removed, the value 77.
            Dim parts As String() = Section.Split(New String() {"},{"}, StringSplitOptions.RemoveEmptyEntries)
            For index As Integer = 0 To parts.Length - 1
                For i As Integer = 0 To parts(index).Split(","c).Length - 1
                    ' Keys are matched with Contains. The last matching field across all records
                    ' sets the value.
                    If parts(index).Split(","c)(i).Split(":"c)(0).Contains("ScheduleCode") Then
                        thePatient.ScheduleCode = parts(index).Split(","c)(i).Split(":"c)(1).Replace("\", "").Replace("""", "")
                    End If
                Next
            Next
            ' The literal text false means the doctor has no schedule. The thrown message is
            ' matched again in the Catch below.
            If thePatient.ScheduleCode = "false" Then
                Throw New Exception("کد زمانبندی برای دکتر انتخابی موجود نیست")
            End If
            ' The second call lists the patient's insurances by national code and sends the same
            ' body and header as the first call.
            urlEndPoint = GlobalParameters.RootUrl & "/SoltavanModule/PatientInsuranceList.aspx?nationalCode=" & thePatient.MelliCode
            getDoctorListRequest = WebRequest.Create(urlEndPoint)
            allDoctorsJSON = String.Empty
            getDoctorListRequest.Method = "POST"
            getDoctorListRequest.ContentType = "application/json; charset=utf-8"
            getDoctorListRequest.Headers("ClientAuthenticationToken") = "Bearer " & AccessCode
            getDoctorListRequest.ContentLength = byteArray.Length
            dataStream = getDoctorListRequest.GetRequestStream()
            dataStream.Write(byteArray, 0, byteArray.Length)
            dataStream.Close()
            getPatientWebResponse = getDoctorListRequest.GetResponse()
            Using reader As New StreamReader(getPatientWebResponse.GetResponseStream())
                Try
                    allDoctorsJSON = reader.ReadToEnd()
                Catch ex As Exception
                    Dim b As MsgBoxResult = MsgBox("Error When Reading The Response " & ex.ToString())
                End Try
            End Using
            Dim allDoctorsList As New List(Of MelriLioModule.Doctor)
            ' A list such as [] or [""] reduces to an empty string. Any occurrence of null in the
            ' text is also treated as having no main insurance.
            If allDoctorsJSON.Replace("[", "").Replace("]", "").Replace("""", "") = "" Or allDoctorsJSON.Contains("null") Then
                Throw New Exception("بیمه اصلی برای کد ملی مورد نظر یافت نشد")
            End If
            ' Earlier values are dropped here, and these lists are rebuilt only from this
            ' response.
            thePatient.InsuranceNames = New List(Of String)
            thePatient.InsuranceCodes = New List(Of String)
            tJson = "{results:" & allDoctorsJSON & "}"
            doc =
                JsonConvert.DeserializeXmlNode(
                    tJson.Replace("[{""property"":", "").Replace("@", ""))
            Section = doc.ChildNodes(0).ChildNodes(0).ChildNodes(0).InnerText
            parts = Section.Split(New String() {"},{"}, StringSplitOptions.RemoveEmptyEntries)
            For index As Integer = 0 To parts.Length - 1
                For i As Integer = 0 To parts(index).Split(","c).Length - 1
                    ' Contains is case-sensitive, so the lowercase name check does not match
                    ' InsuranceName. The first and last names are overwritten by each record that
                    ' carries them, so the last such record wins.
                    If parts(index).Split(","c)(i).Split(":"c)(0).Contains("name") Then
                        thePatient.FirstName = parts(index).Split(","c)(i).Split(":"c)(1).Replace("""", "")
                    ElseIf parts(index).Split(","c)(i).Split(":"c)(0).Contains("family") Then
                        thePatient.LastName = parts(index).Split(","c)(i).Split(":"c)(1).Replace("""", "")
                    ElseIf parts(index).Split(","c)(i).Split(":"c)(0).Contains("InsuranceName") Then
                        thePatient.InsuranceNames.Add(
                            parts(index).Split(","c)(i).Split(":"c)(1).Replace("""", ""))
                    ElseIf parts(index).Split(","c)(i).Split(":"c)(0).Contains("InsuranceCode") Then
                        thePatient.InsuranceCodes.Add(
                            parts(index).Split(","c)(i).Split(":"c)(1).Replace("""", "").Replace("\", ""))
                    End If
                Next
                ' InsuranceCodes(index) assumes that each record adds one InsuranceCode, in order.
                ' If a record lacks one, the list is too short and the lookup throws into the
                ' generic Catch branch. A ten-character MelliCode is also sent as patientCode; any
                ' other length asks for the cost without it.
                If thePatient.MelliCode.Length = 10 Then
                    urlEndPoint = GlobalParameters.RootUrl & "/SoltavanModule/GetPatientCost3.aspx?insCode=" & thePatient.InsuranceCodes(index) & "&scheduleCode=" & thePatient.ScheduleCode & "&patientCode=" & thePatient.MelliCode
                Else
                    urlEndPoint = GlobalParameters.RootUrl & "/SoltavanModule/GetPatientCost3.aspx?insCode=" & thePatient.InsuranceCodes(index) & "&scheduleCode=" & thePatient.ScheduleCode
                End If

                ' Each insurance gets its own POST inside this loop, so n insurances mean n cost
                ' requests after the first two calls.
                getDoctorListRequest = WebRequest.Create(urlEndPoint)
                allDoctorsJSON = String.Empty
                getDoctorListRequest.Method = "POST"
                getDoctorListRequest.ContentType = "application/json; charset=utf-8"
                getDoctorListRequest.Headers("ClientAuthenticationToken") = "Bearer " & AccessCode
                getDoctorListRequest.ContentLength = byteArray.Length
                dataStream = getDoctorListRequest.GetRequestStream()
                dataStream.Write(byteArray, 0, byteArray.Length)
                dataStream.Close()
                getPatientWebResponse = getDoctorListRequest.GetResponse()
                Using reader As New StreamReader(getPatientWebResponse.GetResponseStream())
                    Try
                        allDoctorsJSON = reader.ReadToEnd()
                    Catch ex As Exception
                        Dim b As MsgBoxResult = MsgBox("Error When Reading The Response " & ex.ToString())
                    End Try
                End Using
                tJson = "{results:" & allDoctorsJSON & "}"
                doc =
                    JsonConvert.DeserializeXmlNode(
                        tJson.Replace("[{""property"":", "").Replace("@", ""))
                Section = doc.ChildNodes(0).ChildNodes(0).ChildNodes(0).InnerText
                Dim costParts As String() = Section.Split(New String() {"},{"}, StringSplitOptions.RemoveEmptyEntries)
                ' These lists are made at the first insurance and filled for every insurance, so
                ' index 0 holds the costs of InsuranceCodes(0).
                If index = 0 Then
                    thePatient.InsuranceRates = New List(Of Long)
                    thePatient.PatientRates = New List(Of Long)
                    thePatient.FreeRates = New List(Of Long)
                    thePatient.ENDRates = New List(Of Long)
                End If
                ' Under implicit conversion, each value's text becomes a Long as it is added. A
                ' value that is not a number throws and ends in the generic Catch branch.
                For costIndex As Integer = 0 To costParts.Length - 1
                    For i As Integer = 0 To costParts(costIndex).Split(","c).Length - 1
                        If costParts(costIndex).Split(","c)(i).Split(":"c)(0).Contains("FreeParticipate") Then
                            thePatient.FreeRates.Add(
                           costParts(costIndex).Split(","c)(i).Split(":"c)(1).Replace("""", "").Replace("\", ""))

                        ElseIf costParts(costIndex).Split(","c)(i).Split(":"c)(0).Contains("InsuranceParticipate") Then
                            thePatient.InsuranceRates.Add(
                           costParts(costIndex).Split(","c)(i).Split(":"c)(1).Replace("""", "").Replace("\", ""))
                        ElseIf costParts(costIndex).Split(","c)(i).Split(":"c)(0).Contains("PatientDefaultRate") Then
                            ' PatientDefaultRate fills both PatientRates and ENDRates, so the
                            ' final amount starts out equal to the patient's default share.
                            thePatient.PatientRates.Add(
                           costParts(costIndex).Split(","c)(i).Split(":"c)(1).Replace("""", "").Replace("\", ""))
                            thePatient.ENDRates.Add(
                           costParts(costIndex).Split(","c)(i).Split(":"c)(1).Replace("""", "").Replace("\", ""))
                        End If
                    Next
                Next
            Next

            ' The first insurance is the default selection. If the lists are empty, these lookups
            ' throw and the Catch reports the error.
            thePatient.InsuranceCode = thePatient.InsuranceCodes(0)
            thePatient.FreeRate = thePatient.FreeRates(0)
            thePatient.InsuranceRate = thePatient.InsuranceRates(0)
            thePatient.ENDRate = thePatient.ENDRates(0)
            thePatient.Amount = thePatient.ENDRates(0)
            RaiseEvent PatientDataRecieved(thePatient)
            Return thePatient
        Catch ex As Exception
            ' Errors are classified by their message text. The four known cases set a fixed Error
            ' string without logging, so callers can compare against those exact strings.
            If ex.Message.Contains("ERROR") Or ex.Message.Contains("Session Expired") Or ex.Message.Contains("Please Login Again") Then
                thePatient.Error = "ERROR"
            ElseIf ex.Message.Contains("The remote server returned an error: (500).") Then
                thePatient.Error = "The remote server returned an error: (500)."
            ElseIf ex.Message.Contains("کد زمانبندی برای دکتر انتخابی موجود نیست") Then
                thePatient.Error = "کد زمانبندی برای دکتر انتخابی موجود نیست"
            ElseIf ex.Message.Contains("بیمه اصلی برای کد ملی مورد نظر یافت نشد") Then
                thePatient.Error = "بیمه اصلی برای کد ملی مورد نظر یافت نشد"
            Else

                ' Any other error is logged with the last URL tried and the last response text,
                ' which shows which call failed. The patient then carries the raw message.
                Dim theEx = New Exception(ex.Message & vbNewLine & urlEndPoint &
                                   If(allDoctorsJSON Is Nothing, "", vbNewLine & allDoctorsJSON))
                ErrorLogger.Log(theEx, False)

                thePatient.Error = ex.Message
            End If
            ' The event also fires on failure, so listeners need to check Error before they use
            ' the rates.
            RaiseEvent PatientDataRecieved(thePatient)
            Return thePatient
        End Try
    End Function

End Class
End Namespace
