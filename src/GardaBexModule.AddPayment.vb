' Posts a patient's payment to a remote service and turns the reply into a status, a message and
' settlement state. It also provides helpers that step a compact date and time backwards.
' PatientListAddPayment normalizes the payment fields and, when needed, first gets a reception
' code through PatientReception. It then sends the request, parses the reply and appends a record
' to a local file. Depending on the status, it either fetches a receipt or checks the patient
' again through GetPatientData. Settlement values read from one reply are kept in GlobalParameters
' and added to the URL of later payment requests, and PreHour depends on PreDate, which depends on
' IsLeap.
Imports System.Net
Imports Newtonsoft.Json
Imports System.IO
Namespace Brirezo
Partial Public Class GardaBexModule


    Public Delegate Sub PatientReceptionSendEventHandler(Patient As MelriLioModule.Patient)
    Public Delegate Sub PatientPaymentDataSendEventHandler(Patient As MelriLioModule.Patient)

    ''' <summary>
    ''' Declared without a return type, so it returns Object. The value is whatever thePatient holds
    ''' at the end, which is the object returned by PatientReception or GetPatientReciept whenever
    ''' those are called. In total test mode nothing is sent: the event is raised and the argument
    ''' is returned unchanged.
    ''' </summary>
    Public Function PatientListAddPayment(thePatient As MelriLioModule.Patient)
        Dim _Result As String
        Dim _Message As String
        Dim _Data As Byte()
        Dim _Json As String
        Dim _Body As String
        Dim _Request As HttpWebRequest
        Dim _Status As Integer
        Dim _Rows As String()
        Dim _RequestStream As Stream
        Dim _Url As String
        Dim _Response As HttpWebResponse
        Dim _Xml As System.Xml.XmlDocument
        Dim _LogException As Exception
        Dim i As Integer
        Dim j As Integer
        Dim _File As FileStream
        Dim _Writer As StreamWriter
        Dim _Check As MelriLioModule.Patient

        If GlobalParameters.CurrentProfile.TotalTestMode Then
            RaiseEvent PatientPaymentDataSend(thePatient)
            Return thePatient
        End If

        If Not GlobalParameters.CurrentProfile.TotalTestMode Then
            ' Time is parsed as an integer and reformatted, Date_Fa keeps only its first 8
            ' characters as an integer, and CardNumber has characters stripped. A non-numeric
            ' value or a Date_Fa shorter than 8 characters throws here, outside the Try, so the
            ' exception reaches the caller and no event is raised.
            If thePatient.PaymentData.Time IsNot Nothing Then
                thePatient.PaymentData.Time = CInt(thePatient.PaymentData.Time).ToString("")
            End If
            If thePatient.PaymentData.Date_Fa IsNot Nothing Then
                thePatient.PaymentData.Date_Fa = CInt(thePatient.PaymentData.Date_Fa.Substring(0, 8)).ToString("")
            End If
            If thePatient.PaymentData.CardNumber IsNot Nothing Then
                thePatient.PaymentData.CardNumber = thePatient.PaymentData.CardNumber.Replace("", "").Replace("", "")
            End If
        End If

        _Url = ""
        ' The access code is sent both as the request body and in a header. _Status starts at 1,
        ' so the payment request is made unless the reception step below reports an error.
        _Body = AccessCode
        _Data = System.Text.Encoding.UTF8.GetBytes(_Body)
        _Status = 1
        Try
            If GlobalParameters.CurrentProfile.TotalTestMode Then
                If thePatient.ReceptionCode Is Nothing Then
                    MsgBox("")
                Else
                    MsgBox(thePatient.ReceptionCode)
                End If
            End If

            ' In reception mode 2, a patient whose reception code is null or blank after the
            ' replace is first registered through PatientReception. Raise is switched off for that
            ' call and its saved value is then set on the returned patient. Any Error on that
            ' patient sets _Status to 0, which skips the whole payment request.
            If GlobalParameters.ReceptionMode = 2 AndAlso (thePatient.ReceptionCode Is Nothing OrElse thePatient.ReceptionCode.Replace("", "") = "") Then
                Dim _Raise As Boolean = thePatient.Raise
                thePatient.Raise = False
                thePatient = PatientReception(thePatient)
                thePatient.Raise = _Raise
                If thePatient.Error IsNot Nothing AndAlso thePatient.Error <> "" Then
                    _Status = 0
                End If
                If GlobalParameters.CurrentProfile.TotalTestMode Then
                    If thePatient.ReceptionCode Is Nothing Then
                        MsgBox("")
                    Else
                        MsgBox("" & thePatient.ReceptionCode)
                    End If
                End If
            End If

            If _Status = 1 Then
                _Result = String.Empty
                Try
                    ' A positive ENDRate sends the payment fields, amount and machine name.
                    ' Settlement ids are appended only when at least one is nonzero, so they carry
                    ' values parsed from an earlier reply. A zero or negative rate sends only the
                    ' reception code, rate and machine name.
                    If thePatient.ENDRate > 0 Then
                        _Url = GlobalParameters.ServiceUrl & "" & thePatient.ReceptionCode & "" & thePatient.PaymentData.TerminalID & "" & thePatient.PaymentData.SNumber & "" & thePatient.PaymentData.CardNumber & "" & thePatient.PaymentData.TraceNumber & "" & thePatient.PaymentData.Date_Fa & "" & thePatient.PaymentData.Time & "" & CStr(thePatient.ENDRate) & "" & thePatient.PaymentData.RRN & "" & My.Computer.Name & If(GlobalParameters.SettlementId1 = 0 And GlobalParameters.SettlementId2 = 0, "", "" & GlobalParameters.SettlementId1.ToString("") & GlobalParameters.SettlementId2.ToString(""))
                    Else
                        _Url = GlobalParameters.ServiceUrl & "" & thePatient.ReceptionCode & "" & CStr(thePatient.ENDRate) & "" & My.Computer.Name & ""
                    End If

                    _Request = CType(WebRequest.Create(_Url), HttpWebRequest)
                    _Request.Method = ""
                    _Request.ContentType = ""
                    _Request.Headers("") = "" & AccessCode
                    _Request.ContentLength = _Data.Length
                    _RequestStream = _Request.GetRequestStream()
                    _RequestStream.Write(_Data, 0, _Data.Length)
                    _RequestStream.Close()
                    Try
                        ' Every successful reply is written to ErrorLogger together with the URL,
                        ' not only failures.
                        _Response = CType(_Request.GetResponse(), HttpWebResponse)
                        Using _Reader As New StreamReader(_Response.GetResponseStream())
                            _Result = _Reader.ReadToEnd()
                            _LogException = New Exception(_Url & If(_Result Is Nothing, "", "" & _Result))
                            ErrorLogger.Log(_LogException, False)
                        End Using
                    Catch exWeb As WebException
                        ' An HTTP error becomes an exception carrying the URL and the server's
                        ' error body, which the inner catch rethrows and the outer catch
                        ' classifies by text. Any other send failure is only shown in a message
                        ' box, and execution continues with an empty _Result.
                        Dim _ErrorReader As New StreamReader(exWeb.Response.GetResponseStream())
                        Throw New Exception(_Url & "" & _ErrorReader.ReadToEnd())
                    Catch exSend As Exception
                        MsgBox("" & thePatient.ReceptionCode & "" & exSend.ToString())
                    End Try

                    ' The reply is wrapped, cleaned and converted to XML with Json.NET. The text
                    ' of the first node three levels down is taken as the payload, and a reply
                    ' lacking that depth throws into the outer catch.
                    _Json = "" & _Result & ""
                    _Xml = JsonConvert.DeserializeXmlNode(_Json.Replace("", "").Replace("", ""))
                    Dim _Text As String = _Xml.ChildNodes(0).ChildNodes(0).ChildNodes(0).InnerText
                    ' Rows split into comma-separated pairs, and each pair is split on colons,
                    ' with only the text between the first and second colon used as the value.
                    ' Keys are tested by substring in a fixed order, so a pair matching an earlier
                    ' test never reaches a later one. Later rows overwrite earlier values, and a
                    ' matching pair without a colon throws.
                    _Rows = _Text.Split(New String() {""}, StringSplitOptions.RemoveEmptyEntries)
                    For i = 0 To _Rows.Length - 1
                        For j = 0 To _Rows(i).Split(","c).Length - 1
                            If _Rows(i).Split(","c)(j).Split(":"c)(0).Contains("") Then
                                _Message = _Rows(i).Split(","c)(j).Split(":"c)(1).Replace("", "").Replace("", "")
                            ElseIf _Rows(i).Split(","c)(j).Split(":"c)(0).Contains("") Then
                                _Message = If(_Message, "") & _Rows(i).Split(","c)(j).Split(":"c)(1).Replace("", "").Replace("", "")
                            ElseIf _Rows(i).Split(","c)(j).Split(":"c)(0).Contains("") Then
                                ' The reply's status replaces the initial 1; a non-numeric value
                                ' throws.
                                _Status = CInt(_Rows(i).Split(","c)(j).Split(":"c)(1).Replace("", ""))
                            ElseIf _Rows(i).Split(","c)(j).Split(":"c)(0).Contains("") Then
                                ' The settlement value is read from the current pair. Its first 15 characters go to
                                ' SettlementId1 and the rest to SettlementId2, so a 20-digit value
                                ' yields 15 and 5 digits. A value shorter than 15 characters
                                ' throws.
                                GlobalParameters.SettlementId1 = CULng(_Rows(i).Split(","c)(j).Split(":"c)(1).Substring(0, 15))
                                GlobalParameters.SettlementId2 = CULng(_Rows(i).Split(","c)(j).Split(":"c)(1).Substring(15))
                            End If
                        Next
                    Next

                    Try
                        ' A line with reception code, RRN, amount, print flag and the raw reply is
                        ' appended to a file in the application's base directory, which is created
                        ' on first use. Any file error is swallowed, so writing it never changes
                        ' the payment result.
                        If Not File.Exists(AppDomain.CurrentDomain.BaseDirectory & "") Then
                            _File = New FileStream(AppDomain.CurrentDomain.BaseDirectory & "", FileMode.Create)
                            _Writer = New StreamWriter(_File)
                        Else
                            _File = New FileStream(AppDomain.CurrentDomain.BaseDirectory & "", FileMode.Append)
                            _Writer = New StreamWriter(_File)
                        End If
                        _Writer.WriteLine(thePatient.ReceptionCode & "" & thePatient.PaymentData.RRN & "" & CStr(thePatient.Amount) & "" & thePatient.GetPrintData.ToString() & "" & If(_Result Is Nothing, "", _Result))
                        _Writer.Flush()
                        _Writer.Close()
                        _File.Close()
                    Catch exLog As Exception
                    End Try

                    ' Status 1, or a zero rate, counts as success. The receipt is fetched only
                    ' when GetPrintData is set, and the flag is cleared before the call.
                    If _Status = 1 Or thePatient.ENDRate = 0 Then
                        If thePatient.GetPrintData Then
                            thePatient.GetPrintData = False
                            thePatient = GetPatientReciept(thePatient)
                        End If
                    Else
                        ' For status 0, the patient is looked up again. Only if two lookups one
                        ' second apart both show the expected Error value is the payment treated
                        ' as confirmed and the receipt fetched. Any other status, or an
                        ' unconfirmed lookup, stores the server message, or a fixed fallback when
                        ' there is none, in Error.
                        Dim _Confirmed As Boolean = False
                        If _Status = 0 Then
                            _Check = GetPatientData(thePatient.ReceptionCode & "")
                            If _Check.Error IsNot Nothing AndAlso _Check.Error = "" Then
                                Threading.Thread.Sleep(1000)
                                _Check = GetPatientData(thePatient.ReceptionCode & "")
                                If _Check.Error IsNot Nothing AndAlso _Check.Error = "" Then
                                    thePatient.GetPrintData = False
                                    thePatient = GetPatientReciept(thePatient)
                                    _Confirmed = True
                                End If
                            End If
                        End If
                        If Not _Confirmed Then
                            thePatient.Error = If(_Message Is Nothing OrElse _Message = "", "", _Message)
                        End If
                    End If
                Catch exInner As Exception
                    ' Inner failures are rethrown as a plain exception carrying only the message,
                    ' which is the text the outer catch classifies by.
                    Throw New Exception(exInner.Message)
                End Try
            End If
            ' Amount is set to ENDRate on every path that does not throw, including when the
            ' reception step failed.
            thePatient.Amount = thePatient.ENDRate
        Catch exOuter As Exception
            ' Certain message substrings map to fixed Error texts without logging. Anything else
            ' is logged with the URL and any reply, and the raw message becomes the patient's
            ' Error.
            If exOuter.Message.Contains("") Or exOuter.Message.Contains("") Or exOuter.Message.Contains("") Then
                thePatient.Error = ""
            ElseIf exOuter.Message.Contains("") Then
                thePatient.Error = ""
            Else
                Dim _Error As New Exception(exOuter.Message & "" & _Url & If(_Result Is Nothing, "", "" & _Result))
                ErrorLogger.Log(_Error, False)
                thePatient.Error = exOuter.Message
            End If
        End Try

        ' Reached whether or not the payment succeeded, so handlers must inspect Error.
        RaiseEvent PatientPaymentDataSend(thePatient)
        Return thePatient
    End Function

    ''' <summary>
    ''' Moves an HHMM integer time back by _Delta in the same units, updating both values by
    ''' reference. For example, 30 with delta 100 becomes 2330 and the date moves to the previous
    ''' day through PreDate, while 1430 with delta 100 becomes 1330 on the same day.
    ''' </summary>
    Public Sub PreHour(ByRef _NowDate As Integer, ByRef _NowTime As Integer, _Delta As Integer)

        If (_NowTime < _Delta) Then
            _NowTime = _NowTime + 2400 - _Delta
            _NowDate = PreDate(_NowDate)

        Else
            _NowTime = _NowTime - _Delta
        End If

    End Sub
    ''' <summary>
    ''' Returns the day before a YYYYMMDD integer. A day above 1 is simply decremented. Day 1 goes
    ''' to the previous month's last day: 30 when the month is above 7, 31 for months 2 to 7, and
    ''' for month 1 day 29 or 30 of month 12 of the previous year. For example, 14030801 gives
    ''' 14030730, 14030201 gives 14030131, 14030101 gives 14021229 and 14040101 gives 14031230.
    ''' </summary>
    Public Function PreDate(_NowDate As Integer)
        Dim _PreDate As Integer = _NowDate
        If (_NowDate Mod 100 > 1) Then

            _PreDate = _NowDate - 1

        ElseIf (Math.Floor((_NowDate Mod 10000) / 100) > 7) Then

            _PreDate = _NowDate - 100 + 29


        ElseIf (Math.Floor((_NowDate Mod 10000) / 100) > 1) Then

            _PreDate = _NowDate - 100 + 30


        ElseIf (Math.Floor((_NowDate Mod 10000) / 100) = 1) Then
            ' The year part comes from Math.Floor as a Double and is converted to Integer for
            ' IsLeap. A month of 0 never reaches here, and the date is returned unchanged.
            If Not IsLeap(Math.Floor(_NowDate / 10000) - 1) Then

                _PreDate = _NowDate - 10000 + 1100 + 28

            Else
                _PreDate = _NowDate - 10000 + 1100 + 29
            End If

        End If
        Return _PreDate
    End Function
    ''' <summary>
    ''' A year is leap when its remainder modulo 33 is one of the eight listed values. For example,
    ''' 1403 leaves 17 and is leap, while 1402 leaves 16 and is not; a negative year gives a
    ''' negative remainder and is never leap.
    ''' </summary>
    Public Function IsLeap(_Year As Integer)
        Dim _R = _Year Mod 33
        Dim _LeapReminder As Integer() = New Integer() {1, 5, 9, 13, 17, 22, 26, 30}
        Dim _Indexer As Integer = _LeapReminder.ToList().FindIndex(Function(_P As Integer) _P = _R)
        If (_Indexer > -1) Then
            Return True
        Else
            Return False
        End If
    End Function


    Public Delegate Sub PatientRecieptDataRecievedEventHandler(Patient As MelriLioModule.Patient)
    Public Delegate Sub PatientsDataRecievedEventHandler(Patients As MelriLioModule.Patient())
    Public Delegate Sub PatientDataRecievedEventHandler(Patients As MelriLioModule.Patient)
End Class
End Namespace
