' GetPatientData turns a reception code into a MelriLioModule.Patient: a fixed sample patient when
' the current profile's TotalTestMode is on, otherwise one built from a server reply. For the
' server path it posts the access code to a URL chosen by the code's length, wraps the reply text
' and converts it from JSON to XML, then splits the resulting text into reception records and
' colon-separated fields. Each field is matched by a key substring and copied, summed or appended
' onto one shared Patient. Failures come back as a Patient whose Error is set rather than as
' exceptions. The parse can also overwrite the global POS terminal and merchant codes.
Imports System.Net
Imports System.Xml
Imports Newtonsoft.Json
Imports System.IO
Imports Brirezo.A
Namespace Brirezo
Partial Public Class GardaBexModule
    ''' <summary>
    ''' The result is declared as Object, but each Return in the shown code hands back a Patient.
    ''' Errors raised inside the Try (request, read and parse) are caught and reported through the
    ''' Patient's Error property.
    ''' </summary>
    Public Function GetPatientData(ByVal ReceptionCode As String) As Object
        If GlobalParameters.CurrentProfile.TotalTestMode = True Then
            ' When the code contains the StringStore 9119 marker, the event is suppressed and the
            ' caller only gets the return value.
            Dim SendPatientDataEvent As Boolean = If(ReceptionCode.Contains(StringStore.GetString(9119)), False, True)
            ' The lists are created up front so the Add calls below and any later reading of them
            ' do not hit Nothing.
            Dim _Patient As New MelriLioModule.Patient
            _Patient.ReceptionCodes = New List(Of String)
            _Patient.ParaclinicReceptionCodes = New List(Of String)
            _Patient.Doctors = New List(Of String)
            _Patient.ReceptionDates = New List(Of String)
            _Patient.ParaclinicNames = New List(Of String)
            _Patient.PatientRates = New List(Of Long)
            _Patient.ENDRates = New List(Of Long)
            _Patient.InsuranceNames = New List(Of String)
            _Patient.InsuranceCodes = New List(Of String)
            _Patient.PurchaseIDs = New List(Of String)
            _Patient.PosAccountNos = New List(Of String)
            _Patient.ReceptionCode = 10
            _Patient.PatientCode = 100
            _Patient.FirstName = StringStore.GetString(8028)
            _Patient.LastName = StringStore.GetString(26609)
            _Patient.ServiceDescription = StringStore.GetString(27038)
            _Patient.ReceptionDate = StringStore.GetString(27049)
            _Patient.InsuranceSupplementaryName = StringStore.GetString(27066)
            _Patient.InsuranceCode = 1
            _Patient.InsuranceCodes.Add(1)
            _Patient.InsuranceName = StringStore.GetString(26618)
            _Patient.InsuranceNames.Add(StringStore.GetString(26618))
            _Patient.ParaclinicName = StringStore.GetString(25822)
            ' On a fresh Patient these += lines leave the literal values, so in test mode Amount
            ' ends up as the ENDRate of 1800.
            _Patient.FreeRate += 10000
            _Patient.InsuranceRate += 8000
            _Patient.PatientRate += 2000
            _Patient.DiscountRate += 100
            _Patient.ENDRate += 1800
            _Patient.ENDRates.Add(1800)
            _Patient.ScheduleCode = 1
            _Patient.ParaclinicReceptionCode = 11
            _Patient.Doctor = StringStore.GetString(27089)
            ' Doctors was just created empty, so this branch does not run here and Doctor keeps
            ' the StringStore value.
            If _Patient.Doctors IsNot Nothing AndAlso _
                                _Patient.Doctors.Count > 0 Then
                _Patient.Doctor = _Patient.Doctors(0)
            End If

            _Patient.Amount = _Patient.ENDRate

            If SendPatientDataEvent = True Then RaiseEvent PatientDataRecieved(_Patient)

            Return _Patient
        End If
        ' The flag must be read before the marker is stripped on the next line, or it would always
        ' be True.
        Dim SendPatientDataEvent_web As Boolean = If(ReceptionCode.Contains(StringStore.GetString(9119)), False, True)
        ReceptionCode = ReceptionCode.Replace(StringStore.GetString(9119), "")
        Dim GetPatientDataUrl As String

        ' A 10-character code is appended whole to one endpoint. Any other length goes to a second
        ' endpoint with only the text before the first comma, so "1234,5678" sends "1234".
        If ReceptionCode.Length = 10 Then
            GetPatientDataUrl = GlobalParameters.ServerUrl + StringStore.GetString(27108) + ReceptionCode
        Else
            GetPatientDataUrl = GlobalParameters.ServerUrl + StringStore.GetString(27169) + ReceptionCode.Split(",")(0)
        End If

        Dim objhttprequest As WebRequest = System.Net.HttpWebRequest.Create(GetPatientDataUrl)
        Dim htmlString As String = String.Empty

        Try
            With objhttprequest
                .Method = StringStore.GetString(20080)
                .ContentType = StringStore.GetString(25539)
                .Headers(StringStore.GetString(23114)) = StringStore.GetString(25606) + AccessCode

            End With

            ' The body is the same access code that is sent in the header.
            Dim byteData As Byte() = System.Text.Encoding.UTF8.GetBytes(AccessCode)

            ' ContentLength has to be set before GetRequestStream is called, because the request
            ' cannot change it once the body stream is open.
            objhttprequest.ContentLength = byteData.Length

            Dim writeStream As Stream = objhttprequest.GetRequestStream()
            writeStream.Write(byteData, 0, byteData.Length)
            writeStream.Close()

            Dim objresponse As WebResponse = objhttprequest.GetResponse()

            Using sr As New StreamReader(objresponse.GetResponseStream)
                Try
                    htmlString = sr.ReadToEnd()
                    ' The URL and raw reply are logged on every successful read, not only on
                    ' failure.
                    ErrorLogger.Log(New Exception(GetPatientDataUrl & If(htmlString Is Nothing, "", StringStore.GetString(9119) & htmlString)), False)
                Catch ex As Exception
                    ' If reading fails, htmlString stays empty, and the emptiness check below then
                    ' turns this into the 6836 exception.
                    MsgBox(StringStore.GetString(20106) & ex.ToString)
                End Try
            End Using

            Dim _Patient As New MelriLioModule.Patient

            ' Four StringStore substrings are removed. If nothing is left, the reply counts as
            ' empty and the 6836 message is thrown, which the Catch maps back to the same Error
            ' text.
            If htmlString.Replace(StringStore.GetString(26039), "").Replace(StringStore.GetString(22445), "").Replace(StringStore.GetString(22136), "").Replace(StringStore.GetString(146), "") = "" Then
                Throw New Exception(StringStore.GetString(6836))
            End If
            ErrorLogger.Log(New Exception(If(htmlString Is Nothing, "", htmlString)), False)


            _Patient.ReceptionCodes = New List(Of String)
            _Patient.ParaclinicReceptionCodes = New List(Of String)
            _Patient.Doctors = New List(Of String)
            _Patient.ReceptionDates = New List(Of String)
            _Patient.ParaclinicNames = New List(Of String)
            _Patient.PatientRates = New List(Of Long)
            _Patient.ENDRates = New List(Of Long)
            _Patient.PurchaseIDs = New List(Of String)
            _Patient.PosAccountNos = New List(Of String)

            ' Wrapping gives DeserializeXmlNode a single root object. The record list is then read
            ' as the inner text three child levels down.
            Dim ReceptionsJson As String = StringStore.GetString(3389) + htmlString + StringStore.GetString(3424)
            Dim xmlDoc As XmlDocument = JsonConvert.DeserializeXmlNode(ReceptionsJson)
            Dim Receptions() As String = xmlDoc.ChildNodes(0).ChildNodes(0).ChildNodes(0).InnerText.Split(New String() {StringStore.GetString(25621)}, StringSplitOptions.RemoveEmptyEntries)
            _Patient.InsuranceNames = New List(Of String)
            _Patient.InsuranceCodes = New List(Of String)

            ' Every record writes into the same Patient. Plain fields end with the last record's
            ' value, while the rate fields accumulate across records, so ENDRate values of 1800
            ' and 1200 give 3000.
            For rs = 0 To Receptions.Length - 1
                Dim _Reception() As String = Receptions(rs).Split(New String() {StringStore.GetString(27202)}, StringSplitOptions.RemoveEmptyEntries)

                For dr = 0 To _Reception.Length - 1
                    _Reception(dr) = _Reception(dr).Replace(StringStore.GetString(22136), "")

                    ' Keys are tested with Contains, in this order, against the part before the
                    ' first colon, and the first match wins. Values are split on every colon, so a
                    ' value containing colons keeps only its first segment unless index 2 is read
                    ' explicitly.
                    If _Reception(dr).Split(":")(0).Contains(StringStore.GetString(25628)) Then

                        ' String values are assigned to the Patient properties through implicit
                        ' conversion. Text that cannot convert raises an exception, which the
                        ' Catch reports.
                        _Patient.ReceptionCode = _Reception(dr).Split(":")(1).Replace(StringStore.GetString(26083), "").Replace(StringStore.GetString(22264), "")

                    ElseIf _Reception(dr).Split(":")(0).Contains(StringStore.GetString(27207)) Then
                        _Patient.PatientCode = _Reception(dr).Split(":")(1)

                    ElseIf _Reception(dr).Split(":")(0).Contains(StringStore.GetString(27228)) Then
                        ' This key is skipped on purpose, so it cannot fall through to a later,
                        ' looser Contains match.
                        Continue For

                    ElseIf _Reception(dr).Split(":")(0).Contains(StringStore.GetString(13753)) Then
                        _Patient.FirstName = _Reception(dr).Split(":")(1)

                    ElseIf _Reception(dr).Split(":")(0).Contains(StringStore.GetString(13772)) Then
                        _Patient.LastName = _Reception(dr).Split(":")(1)

                    ElseIf _Reception(dr).Split(":")(0).Contains(StringStore.GetString(13623)) Then
                        _Patient.ServiceDescription = _Reception(dr).Split(":")(1)

                    ElseIf _Reception(dr).Split(":")(0).Contains(StringStore.GetString(11212)) Then
                        ' Only the text before the first space is kept.
                        _Patient.ReceptionDate = _Reception(dr).Split(":")(1).Split(" ")(0)

                    ElseIf _Reception(dr).Split(":")(0).Contains(StringStore.GetString(27253)) Then
                        ' Three parts mean the value itself held a colon, and the name is taken
                        ' from the last part.
                        If _Reception(dr).Split(":").Length = 3 Then
                            _Patient.InsuranceSupplementaryName = _Reception(dr).Split(":")(2)

                        Else

                            _Patient.InsuranceSupplementaryName = _Reception(dr).Split(":")(1)

                        End If

                    ElseIf _Reception(dr).Split(":")(0).Contains(StringStore.GetString(27278)) Then
                        _Patient.InsuranceCode = _Reception(dr).Split(":")(1)
                        _Patient.InsuranceCodes.Add(_Reception(dr).Split(":")(1))

                    ElseIf _Reception(dr).Split(":")(0).Contains(StringStore.GetString(27303)) Then

                        ' With three parts, both the code and the name are recorded. With two
                        ' parts, only the name is added, so InsuranceNames and InsuranceCodes can
                        ' end up with different lengths.
                        If _Reception(dr).Split(":").Length = 3 Then
                            _Patient.InsuranceName = _Reception(dr).Split(":")(2)
                            _Patient.InsuranceCode = _Reception(dr).Split(":")(1)
                            _Patient.InsuranceNames.Add(_Reception(dr).Split(":")(2))
                            _Patient.InsuranceCodes.Add(_Reception(dr).Split(":")(1))
                        Else
                            _Patient.InsuranceName = _Reception(dr).Split(":")(1)
                            _Patient.InsuranceNames.Add(_Reception(dr).Split(":")(1))
                        End If


                    ElseIf _Reception(dr).Split(":")(0).Contains(StringStore.GetString(13390)) Then
                        _Patient.ParaclinicName = _Reception(dr).Split(":")(1)

                    ElseIf _Reception(dr).Split(":")(0).Contains(StringStore.GetString(27322)) Then
                        _Patient.FreeRate += _Reception(dr).Split(":")(1)

                    ElseIf _Reception(dr).Split(":")(0).Contains(StringStore.GetString(27343)) Then
                        _Patient.InsuranceRate += _Reception(dr).Split(":")(1)

                    ElseIf _Reception(dr).Split(":")(0).Contains(StringStore.GetString(27362)) Then
                        _Patient.PatientRate += _Reception(dr).Split(":")(1)

                    ElseIf _Reception(dr).Split(":")(0).Contains(StringStore.GetString(27377)) Then
                        _Patient.DiscountRate += _Reception(dr).Split(":")(1)

                    ElseIf _Reception(dr).Split(":")(0).Contains(StringStore.GetString(27402)) Then
                        _Patient.ENDRate += _Reception(dr).Split(":")(1)

                    ElseIf _Reception(dr).Split(":")(0).Contains(StringStore.GetString(27427)) Then
                        ' The same value feeds both ScheduleCode and ParaclinicReceptionCode.
                        _Patient.ScheduleCode = _Reception(dr).Split(":")(1)
                        _Patient.ParaclinicReceptionCode = _Reception(dr).Split(":")(1)

                    ElseIf _Reception(dr).Split(":")(0).Contains(StringStore.GetString(11462)) Then
                        _Patient.Doctor = _Reception(dr).Split(":")(1)

                    ElseIf _Reception(dr).Split(":")(0).Contains(StringStore.GetString(27438)) Then

                        ' A field containing any of these three markers is read as a purchase
                        ' list. Any other field under this key is read as a pair of POS codes.
                        If _Reception(dr).Contains(StringStore.GetString(8717)) Or _
                            _Reception(dr).Contains(StringStore.GetString(27457)) Or _
                            _Reception(dr).Contains(StringStore.GetString(27462)) Then
                            _Reception(dr) = _Reception(dr).Replace(StringStore.GetString(27467), StringStore.GetString(27488)).Replace(StringStore.GetString(22264), "").Replace(StringStore.GetString(22445), "")
                            ' After the replacements, the text is split on the 27513 separator and
                            ' the second piece is split on semicolons into id:amount:account
                            ' entries. For example, "P1:500:A9" adds P1 to PurchaseIDs, 500 to
                            ' ENDRates and A9 to PosAccountNos. An entry with fewer than three
                            ' parts throws, which ends in the Catch.
                            For Each Purchase In _Reception(dr).Replace(StringStore.GetString(146), "").Replace(StringStore.GetString(9119), "").Split(New String() {StringStore.GetString(27513)}, StringSplitOptions.RemoveEmptyEntries)(1).Split(";")
                                If Purchase = "" Then Continue For
                                _Patient.ENDRates.Add(Purchase.Split(":")(1))
                                _Patient.PurchaseIDs.Add(Purchase.Split(":")(0))
                                _Patient.PosAccountNos.Add(Purchase.Split(":")(2))
                            Next
                        Else
                            ' The value must be at least 30 characters long. The first 15 become
                            ' the terminal code and the next 15 the merchant code, stored in
                            ' process-wide GlobalParameters for all later callers.
                            GlobalParameters.PosTerminalCode = CULng(_Reception(dr).Split(":")(1).Substring(0, 15))
                            GlobalParameters.PosMerchantCode = CULng(_Reception(dr).Split(":")(1).Substring(15, 15))
                        End If


                    End If
                Next
            Next


            ' When no purchase entries were parsed, ENDRates gets the summed ENDRate, so the list
            ' is never empty on success.
            If _Patient.ENDRates.Count = 0 Then
                _Patient.ENDRates.Add(_Patient.ENDRate)
            End If
            ' Nothing in this parse adds to Doctors, so Doctor keeps the parsed value.
            If _Patient.Doctors IsNot Nothing AndAlso _
               _Patient.Doctors.Count > 0 Then
                _Patient.Doctor = _Patient.Doctors(0)
            End If

            ' Amount is the summed ENDRate field, not the total of the ENDRates list.
            _Patient.Amount = _Patient.ENDRate
            If SendPatientDataEvent_web = True Then RaiseEvent PatientDataRecieved(_Patient)

            Return _Patient
        Catch ex As Exception

            Dim _Patient As New MelriLioModule.Patient
            ' Known message substrings are mapped to fixed Error texts. Any other failure is
            ' logged together with the URL and reply, and its raw message becomes the Error.
            If ex.Message.Contains(StringStore.GetString(25128)) Or _
               ex.Message.Contains(StringStore.GetString(25145)) Or _
               ex.Message.Contains(StringStore.GetString(25160)) Then
                _Patient.Error = StringStore.GetString(7204)
            ElseIf ex.Message.Contains(StringStore.GetString(25237)) Then
                _Patient.Error = StringStore.GetString(25260)
            ElseIf ex.Message.Contains(StringStore.GetString(6836)) Then
                _Patient.Error = StringStore.GetString(6836)
            Else
                ErrorLogger.Log(New Exception(ex.Message & StringStore.GetString(9119) & GetPatientDataUrl & If(htmlString Is Nothing, "", StringStore.GetString(9119) & htmlString)), False)
                _Patient.Error = ex.Message


            End If
            ' The event fires for failures as well, under the same marker rule, so listeners see
            ' both outcomes.
            If SendPatientDataEvent_web = True Then RaiseEvent PatientDataRecieved(_Patient)

            Return _Patient
        End Try
    End Function

End Class
End Namespace
