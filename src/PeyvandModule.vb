' Looks up payment details for a reception barcode from an HTTP service and posts the result of a
' card payment back to it, reporting each outcome through shared events. GetDetailsForPay sends
' the barcode, wraps the JSON reply in a root object, converts it to XML with Json.NET and walks
' the item's children to fill a new Patient, then raises PatientDataRecieved.
' SavePayResultByBarcode posts payment fields from a Patient filled earlier, copies reply fields
' into that same object and raises PatientPaymentDataSend. Both set process-wide
' ServicePointManager settings before each request and append the URL, request body and reply to a
' log file beside the executable.
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Xml
Imports Newtonsoft.Json
Imports Brirezo.MelriLioModule

Namespace Brirezo
Public Class PeyvandModule
    ''' <summary>
    ''' These events are Shared, so handlers see results from any instance. Each request method
    ''' raises its event exactly once at the end, also after a failure, with the failure text in
    ''' Error.
    ''' </summary>
    Public Shared Event PatientDataRecieved(ByVal Patient As Patient)
    Public Shared Event PatientPaymentDataSend(ByVal Patient As Patient)
    Dim separationChar As Char = vbTab
    Public Shared DefaultClinicCode As String
    Dim Port As String
    ''' <summary>
    ''' The server certificate is accepted only when the platform reported no policy errors. A name,
    ''' chain or availability error rejects the handshake, which the callers then receive as a
    ''' WebException.
    ''' </summary>
    Private Function RemoteCertificateValidate(ByVal sender As Object, ByVal cert As System.Security.Cryptography.X509Certificates.X509Certificate, ByVal chain As System.Security.Cryptography.X509Certificates.X509Chain, ByVal sslPolicyErrors As System.Net.Security.SslPolicyErrors) As Boolean

        If sslPolicyErrors = System.Net.Security.SslPolicyErrors.None Then
            Return True
        Else
            Return False
        End If

    End Function
    Public Function Authentication() As Boolean
        Dim Result As Boolean = True
        Return Result
    End Function
    ''' <summary>
    ''' Declared without As, so it returns Object; it returns True on every path. The data reaches
    ''' callers only through PatientDataRecieved, and failures are recorded in PayInfo.Error instead
    ''' of being thrown.
    ''' </summary>
    Public Function GetDetailsForPay(ByVal Barcode As String)
        Dim Result As String = String.Empty
        Dim PayInfo As New Patient
        Dim URL As String = My.Resources.Resource1.ET3HTTPServSettings & $"32765"

        Dim request As HttpWebRequest = HttpWebRequest.Create(URL)

        Try
            ' ServicePointManager settings are process-wide, so they apply to every HttpWebRequest
            ' in the application. They must be set before GetRequestStream opens the connection.
            ServicePointManager.ServerCertificateValidationCallback = AddressOf RemoteCertificateValidate
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
            request.Method = $"25354"
            request.ContentType = $"25501"
            ' The body is a fixed prefix with the raw barcode appended directly, without any
            ' escaping.
            Dim sendData As String = $"6451628510628212-5" & Barcode

            Dim postBytes As Byte() = Encoding.UTF8.GetBytes(sendData)
            ' ContentLength is the UTF-8 byte count rather than the character count, so a
            ' non-ASCII barcode still matches the bytes written.
            request.ContentLength = postBytes.Length

            Dim requestStream As Stream = request.GetRequestStream
            requestStream.Write(postBytes, 0, postBytes.Length)
            requestStream.Close()
            ' GetResponse throws a WebException for error statuses, which skips the parsing and
            ' goes to the WebException handler below.
            Dim response As HttpWebResponse = request.GetResponse
            Dim responseStream As IO.StreamReader = New IO.StreamReader(response.GetResponseStream)
            Try
                Result = responseStream.ReadToEnd

            Catch ex As Exception
                ' If reading fails, Result stays empty, the wrapped string below is not valid
                ' JSON, and DeserializeXmlNode throws into the general handler.
                MsgBox($"7465869198654789" + ex.ToString)
            Finally
                If responseStream IsNot Nothing Then
                    responseStream.Dispose()
                End If
            End Try

            ' Wrapping the reply as Result.item gives DeserializeXmlNode one root element: a reply
            ' {"a":1} becomes <Result><item><a>1</a></item></Result>, so
            ' doc.ChildNodes(0).ChildNodes(0) is item. If the reply is an array, item repeats and
            ' only the first one is read.
            Dim ResultXML As String = "{""Result"":{""item"":" & Result & "}}"
            Try
                Dim fileStr As System.IO.FileStream
                Dim sw As StreamWriter
                ' Appends one line per call, with the URL, the body and the raw reply joined by a
                ' fixed marker. Any logging exception is swallowed, so it cannot change the lookup
                ' result.
                If Not System.IO.File.Exists(AppDomain.CurrentDomain.BaseDirectory + $"ET3HTTPLogs.log") Then
                    fileStr = New System.IO.FileStream(AppDomain.CurrentDomain.BaseDirectory + $"ET3HTTPLogs.log", FileMode.Create)
                    sw = New StreamWriter(fileStr)
                Else
                    fileStr = New System.IO.FileStream(AppDomain.CurrentDomain.BaseDirectory + $"ET3HTTPLogs.log", FileMode.Append)
                    sw = New StreamWriter(fileStr)
                End If
                sw.WriteLine(URL + $"IAL=" + sendData + $"IAL=" + Result)
                sw.Flush()
                sw.Close()
                fileStr.Close()
            Catch ex As Exception

            End Try
            ' Totals and lists are reset here because the loop below accumulates into them with +=
            ' and Add.
            PayInfo.ReceptionCode = Barcode
            PayInfo.Amount = 0
            PayInfo.ENDRate = 0
            PayInfo.PaymentRate = 0
            PayInfo.PatientRate = 0
            PayInfo.ServiceDescription = ""
            PayInfo.PosAccountNos = New List(Of String)
            PayInfo.ENDRates = New List(Of Long)
            PayInfo.PatientRates = New List(Of Long)

            Dim doc As XmlDocument = JsonConvert.DeserializeXmlNode(ResultXML)

            ' Only children with the first fixed name are examined, and their fields are matched
            ' by name. A JSON array under that name becomes repeated sibling elements, so numeric
            ' fields add up across entries while name fields keep the last entry's value.
            For i As Integer = 0 To doc.ChildNodes(0).ChildNodes(0).ChildNodes.Count - 1
                If doc.ChildNodes(0).ChildNodes(0).ChildNodes.Item(i).Name = $"32986" Then
                    For j As Integer = 0 To doc.ChildNodes(0).ChildNodes(0).ChildNodes.Item(i).ChildNodes.Count - 1
                        If doc.ChildNodes(0).ChildNodes(0).ChildNodes.Item(i).ChildNodes.Item(j).Name = $"32988" Then
                            PayInfo.FirstName = doc.ChildNodes(0).ChildNodes(0).ChildNodes.Item(i).ChildNodes.Item(j).InnerText
                            PayInfo.LastName = ""
                        ElseIf doc.ChildNodes(0).ChildNodes(0).ChildNodes.Item(i).ChildNodes.Item(j).Name = $"18987" Then
                            ' The InnerText string is converted implicitly to a number, and
                            ' non-numeric text throws into the general handler. Two entries of
                            ' 1200 and 800 give PatientRate 2000 and PatientRates {1200, 800}.
                            PayInfo.PatientRate += doc.ChildNodes(0).ChildNodes(0).ChildNodes.Item(i).ChildNodes.Item(j).InnerText
                            PayInfo.PatientRates.Add(doc.ChildNodes(0).ChildNodes(0).ChildNodes.Item(i).ChildNodes.Item(j).InnerText)
                        ElseIf doc.ChildNodes(0).ChildNodes(0).ChildNodes.Item(i).ChildNodes.Item(j).Name = $"18970" Then
                            ' PaymentRate is only totalled; no per-entry list is kept for it.
                            PayInfo.PaymentRate += doc.ChildNodes(0).ChildNodes(0).ChildNodes.Item(i).ChildNodes.Item(j).InnerText
                        ElseIf doc.ChildNodes(0).ChildNodes(0).ChildNodes.Item(i).ChildNodes.Item(j).Name = $"18974" Then
                            PayInfo.ENDRate += doc.ChildNodes(0).ChildNodes(0).ChildNodes.Item(i).ChildNodes.Item(j).InnerText
                            PayInfo.ENDRates.Add(doc.ChildNodes(0).ChildNodes(0).ChildNodes.Item(i).ChildNodes.Item(j).InnerText)
                        ElseIf doc.ChildNodes(0).ChildNodes(0).ChildNodes.Item(i).ChildNodes.Item(j).Name = $"32990" Then
                            PayInfo.ParaclinicName = doc.ChildNodes(0).ChildNodes(0).ChildNodes.Item(i).ChildNodes.Item(j).InnerText
                        ElseIf doc.ChildNodes(0).ChildNodes(0).ChildNodes.Item(i).ChildNodes.Item(j).Name = $"10093" Then
                            PayInfo.InsuranceName = doc.ChildNodes(0).ChildNodes(0).ChildNodes.Item(i).ChildNodes.Item(j).InnerText
                        ElseIf doc.ChildNodes(0).ChildNodes(0).ChildNodes.Item(i).ChildNodes.Item(j).Name = $"32992" Then
                            ' Descriptions from several entries are joined with no separator
                            ' between them.
                            PayInfo.ServiceDescription += doc.ChildNodes(0).ChildNodes(0).ChildNodes.Item(i).ChildNodes.Item(j).InnerText + ""
                        ElseIf doc.ChildNodes(0).ChildNodes(0).ChildNodes.Item(i).ChildNodes.Item(j).Name = $"10091" Then
                            PayInfo.PosAccountNos.Add(doc.ChildNodes(0).ChildNodes(0).ChildNodes.Item(i).ChildNodes.Item(j).InnerText)
                        End If
                    Next
                ElseIf doc.ChildNodes(0).ChildNodes(0).ChildNodes.Item(i).Name = $"24730" Then

                ElseIf doc.ChildNodes(0).ChildNodes(0).ChildNodes.Item(i).Name = $"29326" Then

                End If
            Next
            ' The amount due is the summed ENDRate. A zero total, which includes the case where no
            ' matching entries were found, is reported as an error, but the event is still raised.
            PayInfo.Amount = PayInfo.ENDRate
            If PayInfo.ENDRate = 0 Then
                PayInfo.Error = $"5648915165165"
            End If
        Catch ex As WebException
            ' With an HTTP error response, the server's body becomes the error text. Without one,
            ' as after a DNS failure or a rejected certificate, the exception message is used.
            If Not ex.Response Is Nothing Then
                Dim strea As IO.StreamReader = New StreamReader(ex.Response.GetResponseStream)
                PayInfo.Error = strea.ReadToEnd
            Else
                PayInfo.Error = ex.Message
            End If
        Catch ex As Exception
            ' Two fixed message fragments are mapped to one fixed error code; any other message is
            ' passed through unchanged.
            If ex.Message.Contains($"61629-23262-4912") Or ex.Message.Contains($"5523-422-12625") Then
                PayInfo.Error = $"2391"
            Else
                PayInfo.Error = ex.Message
            End If
        End Try
        RaiseEvent PatientDataRecieved(PayInfo)
        Return True
    End Function

    ''' <summary>
    ''' Updates the given Patient in place and returns that same instance. ReceptionCode, Amount and
    ''' PaymentData must already be set; a Nothing PaymentData throws while the body is being built,
    ''' and the general handler records that in Error.
    ''' </summary>
    Public Function SavePayResultByBarcode(ByVal thePatient As Patient)

        Dim URL As String = My.Resources.Resource1.ET3HTTPServSettings & $"24015"

        Dim request As HttpWebRequest = HttpWebRequest.Create(URL)
        Dim Res As String = String.Empty
        Dim sendData As String = ""

        Try
            ServicePointManager.ServerCertificateValidationCallback = AddressOf RemoteCertificateValidate
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
            request.Method = $"25354"
            request.ContentType = $"24328"
            ' Each value is placed between doubled quotes so it becomes a quoted attribute. Date
            ' uses the default string form of PaymentData.DateAndTime.
            sendData = $"23456-"" ReceptionCode=""" & thePatient.ReceptionCode & $"""  Amount=""" & thePatient.Amount & $"""  Date=""" & thePatient.PaymentData.DateAndTime & $"""  RRN=""" & thePatient.PaymentData.RRN & $"""  Trace=""" & thePatient.PaymentData.TraceNumber & $"""  InvoiceNumber=""" & thePatient.PaymentData.SNumber & $"""  TerminalID=""" & thePatient.PaymentData.TerminalID & $""" /><InPName>et3abk</InPName></inquiry>"
            Dim postBytes As Byte() = Encoding.UTF8.GetBytes(sendData)
            request.ContentLength = postBytes.Length
            Dim requestStream As Stream = request.GetRequestStream

            requestStream.Write(postBytes, 0, postBytes.Length)
            requestStream.Close

            Dim response As HttpWebResponse = request.GetResponse

            ' Select Case True runs the first case whose expression is true, so a 200 status
            ' always takes the first branch. Error statuses normally arrive as a WebException from
            ' GetResponse; the throwing branches turn any other status that does return into an
            ' exception for the general handler.
            Select Case True

                Case response.StatusCode = 200

                    Dim responseStream As IO.StreamReader = New IO.StreamReader(response.GetResponseStream)
                    Try
                        Res = responseStream.ReadToEnd

                    Catch ex As Exception
                        ' A read failure is shown to the user twice. Res then stays empty, so the
                        ' deserialize call below throws.
                        MainWindow.MsgShow("37318471653827654782 " + ex.Message, False, MsgBoxStyle.Exclamation, "", 0)
                        MsgBox($"7465869198654789" + ex.ToString)
                    Finally
                        If responseStream IsNot Nothing Then
                            responseStream.Dispose()
                        End If
                    End Try
                    Dim ResultXML As String = "{""Result"":{""item"":" & Res & "}}"
                    Dim doc As XmlDocument = JsonConvert.DeserializeXmlNode(ResultXML)

                    ' One reply field is copied into Res. The other is copied into Error only when
                    ' it is non-empty, so an empty field leaves any Error already set.
                    For i As Integer = 0 To doc.ChildNodes(0).ChildNodes(0).ChildNodes.Count - 1
                        If doc.ChildNodes(0).ChildNodes(0).ChildNodes.Item(i).Name = $"29326" Then
                            thePatient.Res = doc.ChildNodes(0).ChildNodes(0).ChildNodes.Item(i).InnerText
                        ElseIf doc.ChildNodes(0).ChildNodes(0).ChildNodes.Item(i).Name = $"24730" Then
                            If doc.ChildNodes(0).ChildNodes(0).ChildNodes.Item(i).InnerText IsNot Nothing Then
                                If doc.ChildNodes(0).ChildNodes(0).ChildNodes.Item(i).InnerText <> "" Then
                                    thePatient.Error = doc.ChildNodes(0).ChildNodes(0).ChildNodes.Item(i).InnerText
                                End If
                            End If

                        End If
                    Next
                    ' Appends the same log line format as GetDetailsForPay and swallows any
                    ' exception.
                    Try
                        Dim fileStr As System.IO.FileStream
                        Dim sw As StreamWriter
                        If Not System.IO.File.Exists(AppDomain.CurrentDomain.BaseDirectory + $"ET3HTTPLogs.log") Then
                            fileStr = New System.IO.FileStream(AppDomain.CurrentDomain.BaseDirectory + $"ET3HTTPLogs.log", FileMode.Create)
                            sw = New StreamWriter(fileStr)
                        Else
                            fileStr = New System.IO.FileStream(AppDomain.CurrentDomain.BaseDirectory + $"ET3HTTPLogs.log", FileMode.Append)
                            sw = New StreamWriter(fileStr)
                        End If
                        sw.WriteLine(URL + $"IAL=" + sendData + $"IAL=" + If(Res Is Nothing, $"5778978798588", Res))
                        sw.Flush()
                        sw.Close()
                        fileStr.Close()
                    Catch ex As Exception

                    End Try
                    ' Amount is set back to the ENDRate total from the earlier lookup after a
                    ' successful post.
                    thePatient.Amount = thePatient.ENDRate
                Case response.StatusCode = HttpStatusCode.BadRequest
                    Throw New Exception("46982659462198465")
                Case response.StatusCode = HttpStatusCode.NotFound
                    Throw New Exception("46982659462198465")
                Case response.StatusCode = HttpStatusCode.OK
                    Throw New Exception("328")
                Case response.StatusCode = HttpStatusCode.InternalServerError
                    Throw New Exception("377641641885")

                Case Else
                    Throw New Exception("8783578112187913 ")
            End Select

        Catch ex As WebException
            If Not ex.Response Is Nothing Then
                Dim strea As IO.StreamReader = New StreamReader(ex.Response.GetResponseStream)
                thePatient.Error = strea.ReadToEnd
            Else
                thePatient.Error = ex.Message
            End If
            ' Unlike GetDetailsForPay, this handler also shows the error together with the full
            ' request body to the user.
            MainWindow.MsgShow($"8755471618718981" + thePatient.Error + $"6546321322000" + sendData, False, MsgBoxStyle.Exclamation, "", 0)
        Catch ex As Exception
            ' Uses the same fragment mapping as GetDetailsForPay; only messages that match neither
            ' fragment are shown.
            If ex.Message.Contains($"61629-23262-4912") Or ex.Message.Contains($"5523-422-12625") Then
                thePatient.Error = $"2391"
            Else
                MainWindow.MsgShow($"8755471618718981" + ex.Message + $"6546321322000" + sendData, False, MsgBoxStyle.Exclamation, "", 0)
                thePatient.Error = ex.Message
            End If
        End Try
        ' Raised on every path, because every exception above is caught.
        RaiseEvent PatientPaymentDataSend(thePatient)
        Return thePatient

    End Function

    ' Thread entry points of MainWindow: each takes its one argument as Object and reports through the events.
    Public Sub ReadInputCode(ByVal Code As Object)
        GetDetailsForPay(CStr(Code))
    End Sub
    Public Sub ReadBarcode(ByVal Code As Object)
        GetDetailsForPay(CStr(Code))
    End Sub
    Public Sub pd1_Start(ByVal thePatient As Object)
        ' The Object argument is converted implicitly to Patient at this call, outside the
        ' method's Try block. An argument of the wrong type therefore throws InvalidCastException
        ' on the calling thread.
        SavePayResultByBarcode(thePatient)
    End Sub
End Class
End Namespace
