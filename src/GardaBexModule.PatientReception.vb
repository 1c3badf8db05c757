' Sends a patient reception request to a remote web service and records the outcome on the Patient
' object passed in. PatientReception builds a URL from the patient's codes, posts the access code,
' and scans the returned text for message, status, ReceptionCode and coverage fields, writing the
' coverage values onto the current global profile. A test mode skips the network call. Failures in
' the live path are caught inside the function and become Error text on the patient, and
' PatientReceptionSend is raised whenever the patient's Raise flag is set.
Imports System.IO
Imports System.Net
Imports System.Xml
Imports MelriLioModule
Imports Newtonsoft.Json


Namespace Brirezo
Partial Public Class GardaBexModule

    Public Event PatientReceptionComplete As PatientReceptionSendEventHandler

#Region " PatientReception "
    ''' <summary>
    ''' Returns the same Patient it received, both on success and after a caught failure, so callers
    ''' read thePatient.Error instead of catching exceptions, except in test mode, where the Reached
    ''' check throws outside the Try.
    ''' </summary>
    Public Function PatientReception(thePatient As Patient)
        Dim result As String = Nothing
        Dim e_message As String = Nothing
        Dim e As Integer
        ' Test mode never contacts the server: with Url_Address 2 it sets reception code 110, and
        ' a Reached result throws straight to the caller because this block runs before the Try.
        If GlobalParameters.CurrentProfile.TotalTestMode Then
            e = 1
            If GlobalParameters.CurrentProfile.Url_Address = 2 Then
                e_message = Msg0007
                e = 1
                thePatient.ReceptionCode = CStr(110)
                If e <> 1 Then
                    thePatient.Error = e_message
                    Dim exp As New Exception(e_message)
                    ErrorLogger.Log(exp, False)
                    Throw New Exception(e_message)
                End If
                If thePatient.ReceptionCode = GardaBexModule.ReceptionCodes.Reached Then
                    thePatient.Error = GardaBexModule.PatientErrorMessage.NotReserved
                    Dim exp As New Exception(e_message)
                    ErrorLogger.Log(exp, False)
                    Throw New Exception(e_message)
                End If
            End If
            If thePatient.Raise Then
                RaiseEvent PatientReceptionSend(thePatient)
            End If
            Return thePatient
        End If
        Dim params As String = ""
        ' The request body is the access code itself, UTF-8 encoded, and the same code is sent
        ' again in the VendorIdentifire header with an ehr_ prefix.
        Dim rowData As String = AccessCode
        Dim postData As Byte() = System.Text.Encoding.UTF8.GetBytes(rowData)
        ' status starts at 1, the success value, so a response with no status field counts as
        ' success.
        Dim status As Integer = 1

        Try
            ' Only Url_Address 2 sends a request; any other value skips to raising the event and
            ' returns the patient unchanged.
            If GlobalParameters.CurrentProfile.Url_Address = 2 Then
                ' Segments are joined with slashes in a fixed order, and the mobile segment is
                ' added only when Mobile is not Nothing.
                params = GlobalParameters.BaseURL + GlobalParameters.PatientReceptionPath + thePatient.MelliCode + "/" + thePatient.InsuranceCode + "/" + thePatient.ScheduleCode + "/" + GlobalParameters.FacilityName + If(thePatient.Mobile Is Nothing, "", "/" & thePatient.Mobile)
                result = String.Empty
                Dim request As System.Net.WebRequest
                request = System.Net.WebRequest.Create(params)
                request.Method = "POST"

                request.ContentType = "application/x-www-form-urlencoded"
                request.Headers.Item("VendorIdentifire") = "ehr_" + AccessCode


                request.ContentLength = postData.Length

                Dim requestStream As Stream


                requestStream = request.GetRequestStream()
                requestStream.Write(postData, 0, postData.Length)
                requestStream.Close()

                Dim response As WebResponse

                response = request.GetResponse()


                Using reader As New StreamReader(response.GetResponseStream())
                    Try
                        result = reader.ReadToEnd()
                    Catch ex As Exception
                        ' A read failure shows a message box and leaves result empty, which the
                        ' next check then rejects with Msg0006.
                        Dim value As MsgBoxResult = MsgBox("Error 263946 : " & ex.ToString)
                    End Try
                End Using
                ' Backslashes, quote marks and the letters n and r are stripped before the test,
                ' so a body made only of quotes and \r\n escape text counts as empty.
                If result.Replace("\", "").Replace("n", "").Replace("""", "").Replace("r", "") = "" Then
                    Throw New Exception(Msg0006)
                End If
                ' Wrapping the raw text as the value of a one-property JSON object lets Json.NET
                ' turn it into an XmlDocument whose root element holds it as text; literal \n and
                ' \r sequences are removed first.
                Dim valueResult As String = "{ ""value"" : """ & result & """}"

                Dim document As XmlDocument
                document = JsonConvert.DeserializeXmlNode(valueResult.Replace("\n", "").Replace("\r", ""))

                ' The root's first child is the text content, split into lines on line feeds with
                ' empty lines dropped.
                Dim response_strs As String() = document.ChildNodes(0).ChildNodes(0).InnerText.Split(New String() {vbLf}, StringSplitOptions.RemoveEmptyEntries)


                For response_index = 0 To response_strs.Length - 1
                    ' Each line is read as comma-separated key:value tokens, and keys are matched
                    ' with Contains, so a key containing message wins over the later branches; a
                    ' value holding a comma or colon is cut at that character.
                    For response_tokens_index = 0 To response_strs(response_index).Split(",").Length - 1
                        If response_strs(response_index).Split(",")(response_tokens_index).Split(":")(0).Contains("message") Then
                            e_message = response_strs(response_index).Split(",")(response_tokens_index).Split(":")(1).Replace("""", "")
                        ElseIf response_strs(response_index).Split(",")(response_tokens_index).Split(":")(0).Contains("status") Then
                            status = response_strs(response_index).Split(",")(response_tokens_index).Split(":")(1).Replace("""", "")
                        ElseIf response_strs(response_index).Split(",")(response_tokens_index).Split(":")(0).Contains("ReceptionCode") Then
                            thePatient.ReceptionCode = response_strs(response_index).Split(",")(response_tokens_index).Split(":")(1).Replace("""", "").Replace("\", "")
                        ElseIf response_strs(response_index).Split(",")(response_tokens_index).Split(":")(0).Contains("CoverageTypeCode") Then
                            ' The stripped value needs at least 30 characters: characters 0 to 14
                            ' become CoverageTypeCode and 15 to 29 SubCoverageTypeCode, so
                            ' 000000000000001000000000000002 gives 1 and 2; shorter input throws
                            ' into the Catch.
                            GlobalParameters.CurrentProfile.CoverageTypeCode = CULng(response_strs(response_index).Split(",")(response_tokens_index).Split(":")(1).Replace("""", "").Replace("\", "").Substring(0, 15))
                            GlobalParameters.CurrentProfile.SubCoverageTypeCode = CULng(response_strs(response_index).Split(",")(response_tokens_index).Split(":")(1).Replace("""", "").Replace("\", "").Substring(15, 15))
                        End If
                    Next

                Next

                ' A non-1 status or a Reached reception code is logged with the URL and response,
                ' then thrown so the Catch below sets the patient's Error.
                If status <> 1 Then
                    thePatient.Error = e_message
                    Dim myExp As New Exception(e_message & vbNewLine & params & If((result Is Nothing), "", vbNewLine & result))
                    ErrorLogger.Log(myExp, False)
                    Throw New Exception(e_message)
                End If
                If thePatient.ReceptionCode = ReceptionCodes.Reached Then
                    thePatient.Error = PatientErrorMessage.NotReserved
                    Dim myExp As New Exception(e_message & vbNewLine & params & If((result Is Nothing), "", vbNewLine & result))
                    ErrorLogger.Log(myExp, False)
                    Throw New Exception(e_message)
                End If
            End If

            If thePatient.Raise Then
                RaiseEvent PatientReceptionSend(thePatient)
            End If
            Return thePatient
        Catch exp As Exception

            ' Codes 641, 642 or 643 map to PatientNotInService; a message containing Error gets a
            ' fixed network-failure text without logging; anything else is logged with the URL and
            ' response and copied to Error as is.
            If exp.Message.Contains("641") Or exp.Message.Contains("642") Or exp.Message.Contains("643") Then
                thePatient.Error = GardaBexModule.PatientErrorMessage.PatientNotInService
            Else
                If exp.Message.Contains("Error") Then
                    thePatient.Error = "مشکلی در اتصال به شبکه بوجود آمده است، لطفا بعدا اقدام نمایید"
                Else
                    Dim myExp As New Exception(exp.Message & vbNewLine & params & If((result Is Nothing), "", vbNewLine & result))
                    ErrorLogger.Log(myExp, False)
                    thePatient.Error = exp.Message
                End If
            End If

            ' Subscribers also get the event after a failure, so they must check Error.
            If thePatient.Raise Then
                RaiseEvent PatientReceptionSend(thePatient)
            End If
            Return thePatient
        End Try
    End Function


#End Region


End Class
End Namespace
