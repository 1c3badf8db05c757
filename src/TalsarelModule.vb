' Talks to a JSON web service over HTTP for a Patient object. Authentication posts the credentials
' and keeps the returned access_token in TalsarelToken. PatientListAddPayment sends that token as
' a Bearer header, so the token must be fetched on the same instance first. PatientListAddPayment
' posts either a lookup or a payment report for a reception code and turns the JSON reply into XML
' with Json.NET. It takes single fields from the first reply item and sums amounts over all items.
' Failures become text in Patient.Error rather than thrown exceptions, and the Sub entry points
' each take one Object, the shape a parameterized thread start needs.
Imports System.Data.OleDb
Imports System.IO
Imports System.Net
Imports System.Xml
Imports System.Dynamic
Imports System.Text
Imports System.Collections.Generic
Imports System.Data
Imports System.Windows.Threading
Imports System.Threading.Thread
Imports Newtonsoft.Json

Namespace Brirezo
''' <summary>
''' TalsarelToken is an instance field, so each instance needs its own successful Authentication.
''' The two events are Shared: handlers attach to the type, and a raise from any instance reaches
''' all of them.
''' </summary>
Public Class TalsarelModule
    ''' <summary>
    ''' Handlers run synchronously on whatever thread called ReadInputCode or ReadBarcode. When
    ''' those run as thread starts, a UI handler has to marshal back itself.
    ''' </summary>
    Public Shared Event PatientDataRecieved(ByVal Patient As MelriLioModule.Patient)
    ''' <summary>
    ''' Raised at the end of PatientListAddPayment with the same Patient it was given, both after a
    ''' good reply and after Error was filled in.
    ''' </summary>
    Public Shared Event PatientPaymentDataSend(ByVal Patient As MelriLioModule.Patient)
    ''' <summary>
    ''' Stays unset until Authentication or Logout finds an access_token. Until then the
    ''' Authorization header sent by PatientListAddPayment is "Bearer " followed by nothing.
    ''' </summary>
    Dim TalsarelToken As String
    Dim Seperator As Char = Chr(9)
    Public Shared DefaultClinicCode() As String
    ''' <summary>
    ''' Posts the user name and password as JSON and returns True as soon as the first reply item
    ''' holds an access_token, storing its text in TalsarelToken. A reply without that field, or any
    ''' exception raised inside the Try, ends in False, so callers only learn success or failure,
    ''' not the reason.
    ''' </summary>
    Public Function Authentication() As Boolean
        Dim request As WebRequest = WebRequest.Create(TalsarelUrl + "/LOGIN_PATH")
        Dim responseFromServer As String = ""
        request.Method = "POST"
        request.ContentType = "application/json"
        Dim json As String = "{""username"": """ & UserName & """, ""password"": """ & Password & """}"
        Dim byteArray As Byte() = System.Text.Encoding.UTF8.GetBytes(json)
        ' ContentLength must be the UTF-8 byte count, not the character count. A five-letter
        ' Persian name adds ten bytes, because each of those letters takes two bytes in UTF-8.
        request.ContentLength = byteArray.Length
        Try
            Dim dataStream As Stream = request.GetRequestStream()
            dataStream.Write(byteArray, 0, byteArray.Length)
            dataStream.Close()
            Dim response As WebResponse
            response = request.GetResponse()
            ' If reading fails, a message box shows the exception and responseFromServer stays
            ' empty. The wrapped text then has nothing after "item":, which is not valid JSON, so
            ' the parse below fails and the method returns False.
            Using reader As StreamReader = New StreamReader(response.GetResponseStream())
                Try
                    responseFromServer = reader.ReadToEnd()
                Catch ex As Exception
                    MsgBox("Exception ReadToEnd: " & ex.ToString())
                End Try
            End Using
            ' DeserializeXmlNode needs a single root property, so the reply is wrapped under
            ' Root/item. For a reply of {"access_token":"abc","x":1} the document is
            ' <Root><item><access_token>abc</access_token><x>1</x></item></Root>. That puts the
            ' reply's fields at ChildNodes(0).ChildNodes(0).ChildNodes.
            Dim Response2 As String = "{""Root"":{""item"":" + responseFromServer + "}}"
            Dim xml As XmlDocument = JsonConvert.DeserializeXmlNode(Response2)
            ' Only the first item's children are scanned, and the scan stops at the first
            ' access_token. If no child has that name, the loop ends and the method returns False.
            For XMLCounter = 0 To xml.ChildNodes(0).ChildNodes(0).ChildNodes.Count - 1
                If xml.ChildNodes(0).ChildNodes(0).ChildNodes(XMLCounter).Name = "access_token" Then
                    TalsarelToken = xml.ChildNodes(0).ChildNodes(0).ChildNodes(XMLCounter).InnerText
                    Return True
                End If
            Next
        Catch wex As WebException
            ' wex.Response is Nothing when no HTTP reply came back at all, for example when the
            ' name does not resolve or the connection fails. That case is described through
            ' GetErrorMessage instead of a status code.
            Dim httpResponse As HttpWebResponse = wex.Response
            Dim HttpText As String = ""
            If Not httpResponse Is Nothing Then
                If httpResponse.StatusCode = HttpStatusCode.BadRequest Then
                    HttpText = "کاربر تأیید نشد"
                ElseIf httpResponse.StatusCode = HttpStatusCode.NotFound Then
                    HttpText = "کاربر وجود ندارد"
                ElseIf httpResponse.StatusCode = HttpStatusCode.NotImplemented Then
                    HttpText = "دسترسی غیرمجاز"
                ElseIf httpResponse.StatusCode = HttpStatusCode.OK Then
                    HttpText = "سرویس برای استفاده آماده است"
                ElseIf httpResponse.StatusCode = HttpStatusCode.InternalServerError Then
                    HttpText = "خطای سرور داخلی"
                Else
                    ' For statuses not listed above, the body the server sent with the error is
                    ' read as the message text.
                    Dim sr = New StreamReader(wex.Response.GetResponseStream())
                    HttpText = sr.ReadToEnd()
                End If
            Else
                HttpText = GetErrorMessage(wex, 0, "") & vbCrLf & wex.Message
            End If
        Catch ex As Exception
        End Try
        Return False
    End Function
    ''' <summary>
    ''' Sends the same request to the same path as Authentication and stores any access_token it
    ''' gets back, returning True in that case. Unlike Authentication it has no Try, so network,
    ''' HTTP and JSON errors reach the caller as exceptions.
    ''' </summary>
    Public Function Logout() As Boolean
        Dim request As WebRequest = WebRequest.Create(TalsarelUrl + "/LOGIN_PATH")
        Dim responseFromServer As String = String.Empty
        request.Method = "POST"
        request.ContentType = "application/json"
        Dim json As String = "{""username"": """ & UserName & """, ""password"": """ & Password & """}"
        Dim byteArray As Byte() = System.Text.Encoding.UTF8.GetBytes(json)
        request.ContentLength = byteArray.Length
        Dim dataStream As Stream = request.GetRequestStream()
        dataStream.Write(byteArray, 0, byteArray.Length)
        dataStream.Close()
        Dim response As WebResponse
        response = request.GetResponse()
        Using reader As StreamReader = New StreamReader(response.GetResponseStream())
            Try
                responseFromServer = reader.ReadToEnd()
            Catch ex As Exception
                MsgBox("Exception ReadToEnd: " & ex.ToString())
            End Try
        End Using
        Dim Response2 As String = "{""Root"":{""item"":" + responseFromServer + "}}"
        Dim xml As XmlDocument
        xml = JsonConvert.DeserializeXmlNode(Response2)
        For XMLCounter = 0 To xml.ChildNodes(0).ChildNodes(0).ChildNodes.Count - 1
            If xml.ChildNodes(0).ChildNodes(0).ChildNodes(XMLCounter).Name = "access_token" Then
                TalsarelToken = xml.ChildNodes(0).ChildNodes(0).ChildNodes(XMLCounter).InnerText
                Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Has no declared return type, so it returns Object; the value is always the Patient it was
    ''' given. ENDRate decides the mode: above zero it reports a finished payment, otherwise it only
    ''' looks up the reception. Either way the reply then overwrites the Patient's fields, lists and
    ''' totals. ReceptionCode must not be Nothing, because its Length is read before any check.
    ''' </summary>
    Public Function PatientListAddPayment(thePatient As MelriLioModule.Patient)
        Dim NoCode As Integer
        ' NoCode is 1 when there is no ParaclinicCode, so the URL carries the reception code
        ' alone. Otherwise the two codes are joined with no separator: ParaclinicCode "12" and
        ' ReceptionCode "345" give ".../reception/12345".
        NoCode = If(thePatient.ParaclinicCode Is Nothing OrElse thePatient.ParaclinicCode Is DBNull.Value, 1, 0)
        Dim CurrentTransactionID As String
        Dim Request As HttpWebRequest
        Dim TalsarelActivityUrl As String
        If NoCode Then
            TalsarelActivityUrl = TalsarelUrl + "/api/activity/reception/" + thePatient.ReceptionCode
        Else
            TalsarelActivityUrl = TalsarelUrl + "/api/activity/reception/" + thePatient.ParaclinicCode + thePatient.ReceptionCode
        End If
        ' The URL is built before the reception code is padded below. With ReceptionCode "7", the
        ' URL ends in "/reception/7" while the body carries "0007".
        Request = HttpWebRequest.Create(TalsarelActivityUrl)
        Dim responseFromServer As String = String.Empty
        Dim srequest As String = ""
        ' Cleared first so a Patient object passed in again does not keep an old message. An empty
        ' Error after the call is how success shows.
        thePatient.Error = ""
        Try
            Request.Method = "POST"
            Request.ContentType = "application/json"
            ' Uses the token from the last Authentication on this instance.
            Request.Headers("Authorization") = "Bearer " + TalsarelToken
            ' Codes shorter than four characters go through Integer and come back zero-padded, so
            ' "42" becomes "0042". A short code that is not a number, such as "ab", throws
            ' InvalidCastException here. The general handler below then reports it.
            If thePatient.ReceptionCode.Length < 4 Then
                Dim Code As Integer
                Code = thePatient.ReceptionCode
                thePatient.ReceptionCode = Code.ToString("0000")
            End If
            ' A positive ENDRate means payment details are present in PaymentData and are reported
            ' with the reception code. Zero or less sends only the code with the reception date
            ' and time.
            If thePatient.ENDRate > 0 Then
                ' The date's slashes become commas, so "a/b/c" is sent as "a,b,c". The time field
                ' is always the literal "INET". isdevcode is added only when
                ' TerminalInfo.IsTalsarelDeviceCode is set.
                srequest = "{""reception_code"": """ + thePatient.ParaclinicCode + thePatient.ReceptionCode + _
                                                                       """, ""date"": """ & thePatient.PaymentData.DateAndTime.Replace("/", ",") & _
                                                                       """, ""time"": ""INET""" & _
                                                                       ", ""card"": """ + thePatient.PaymentData.CardNumber + _
                                                                       """, ""rate"": " & thePatient.PaymentData.Amount & _
                                                                       ",""rrn"":""" & thePatient.PaymentData.RRN & _
                                                                      """, ""devicecode"": """ & thePatient.PaymentData.TerminalID & """" & (If(TerminalInfo.IsTalsarelDeviceCode, ", ""isdevcode""" & " : true", "")) & "}"
            Else
                ' Date and time share one "date" field, joined by a comma. ReceptionDate "D" and
                ' ReceptionTime "T" are sent as "D,T".
                srequest = "{""reception_code"": """ + thePatient.ParaclinicCode + thePatient.ReceptionCode + _
                                        """, ""date"": """ & thePatient.ReceptionDate + _
                                        "," & thePatient.ReceptionTime & """}"
            End If
            Dim byteArray As Byte() = System.Text.Encoding.UTF8.GetBytes(srequest)
            Request.ContentLength = byteArray.Length
            Dim dataStream As Stream = Request.GetRequestStream()
            dataStream.Write(byteArray, 0, byteArray.Length)
            dataStream.Close()
            Dim response As HttpWebResponse = Request.GetResponse()
            ' Only a 200 reply is parsed. Any other status that reaches this point is turned into
            ' an exception with a fixed message, and the general handler below copies it into
            ' Error.
            If response.StatusCode = HttpStatusCode.OK Then
                Using reader As StreamReader = New StreamReader(response.GetResponseStream())
                    Try
                        responseFromServer = reader.ReadToEnd()
                    Catch ex As Exception
                        ' If the body cannot be read, two messages are shown and
                        ' responseFromServer stays empty. The wrapped text is then not valid JSON,
                        ' and the parse below throws into the general handler.
                        MainWindow.MsgShow("عدم دریافت جواب سرور" & vbCrLf & ex.Message, False, MsgBoxStyle.Exclamation, "", 0)
                        MsgBox("Exception ReadToEnd: " & ex.ToString())
                    End Try
                End Using
                ' When the reply is a JSON array, Json.NET writes one item element per entry under
                ' Root. So [{...},{...}] becomes <Root><item>…</item><item>…</item></Root>. The
                ' first loop reads only ChildNodes(0).ChildNodes(0); the second walks every child
                ' of Root.
                Dim Response2 As String = "{""Root"":{""item"":" + responseFromServer + "}}"
                Dim xml As XmlDocument
                xml = JsonConvert.DeserializeXmlNode(Response2)
                ' Every list is replaced with a fresh empty one so that entries from an earlier
                ' call on this Patient never mix with this reply. The totals are reset separately
                ' further down.
                thePatient.Doctors = New List(Of String)()
                thePatient.ExpertNames = New List(Of String)()
                thePatient.PatientRates = New List(Of Long)()
                thePatient.ReceptionCodes = New List(Of String)()
                thePatient.PasCodes = New List(Of String)()
                thePatient.ParaclinicNames = New List(Of String)()
                thePatient.CashActivityTypes = New List(Of String)()
                thePatient.ENDRates = New List(Of Long)()
                thePatient.FreeRates = New List(Of Long)()
                thePatient.SubsidyRates = New List(Of Long)()
                thePatient.DiscountRates = New List(Of Long)()
                thePatient.InsuranceRates = New List(Of Long)()
                thePatient.InsuranceSupplementaryRates = New List(Of Long)()
                thePatient.LabAnswerDates = New List(Of String)()
                thePatient.BeneficiaryNames = New List(Of String)()
                thePatient.RemainingRates = New List(Of Long)()
                thePatient.Drugs = New List(Of MelriLioModule.Drug)
                ' First pass: plain fields are copied from the first item only. Names that are not
                ' listed are ignored. A field missing from the reply keeps whatever value the
                ' Patient already had, because nothing here resets it.
                For XMLCounter = 0 To xml.ChildNodes(0).ChildNodes(0).ChildNodes.Count - 1
                    If xml.ChildNodes(0).ChildNodes(0).ChildNodes(XMLCounter).Name = "activity_code" Then
                        thePatient.PasCode = xml.ChildNodes(0).ChildNodes(0).ChildNodes(XMLCounter).InnerText
                    ElseIf xml.ChildNodes(0).ChildNodes(0).ChildNodes(XMLCounter).Name = "reception_name" Then
                        thePatient.Doctor = xml.ChildNodes(0).ChildNodes(0).ChildNodes(XMLCounter).InnerText
                    ElseIf xml.ChildNodes(0).ChildNodes(0).ChildNodes(XMLCounter).Name = "activity_details" Then
                        ' activity_details holds either a plain paraclinic name or text that is
                        ' itself JSON describing drugs; the word "topic" in the text decides
                        ' which. The text is parsed a second time, so the drug details are
                        ' expected to arrive as a string containing JSON.
                        If (xml.ChildNodes(0).ChildNodes(0).ChildNodes(XMLCounter).InnerText.Contains("topic")) Then
                            Dim DrugXMLDoc As System.Xml.XmlDocument = JsonConvert.DeserializeXmlNode("{""Root"":{""item"":" + xml.ChildNodes(0).ChildNodes(0).ChildNodes(XMLCounter).InnerText + "}}")
                            ' After wrapping, DrugXMLDoc.ChildNodes(0) is Root and its children
                            ' are the item elements, one per drug when the string holds an array.
                            ' A Drug is added for every item, even one with no recognised
                            ' property.
                            For DrugCounter = 0 To DrugXMLDoc.ChildNodes(0).ChildNodes.Count - 1
                                Dim theDrug As New MelriLioModule.Drug()
                                For DrugDetailsCounter = 0 To DrugXMLDoc.ChildNodes(0).ChildNodes(DrugCounter).ChildNodes.Count - 1
                                    ' Each property has its own Try. If a value will not convert,
                                    ' a message box shows its raw text, that Drug property keeps
                                    ' its previous value, and the remaining properties are still
                                    ' read.
                                    Try
                                        If DrugXMLDoc.ChildNodes(0).ChildNodes(DrugCounter).ChildNodes(DrugDetailsCounter).Name = "topic" Then
                                            theDrug.Topic = DrugXMLDoc.ChildNodes(0).ChildNodes(DrugCounter).ChildNodes(DrugDetailsCounter).InnerText
                                        ElseIf DrugXMLDoc.ChildNodes(0).ChildNodes(DrugCounter).ChildNodes(DrugDetailsCounter).Name = "number" Then
                                            ' Unlike price and the two shares, a "number" that is
                                            ' not numeric has no fallback, so Number keeps its
                                            ' default instead of being set to 0.
                                            If IsNumeric(DrugXMLDoc.ChildNodes(0).ChildNodes(DrugCounter).ChildNodes(DrugDetailsCounter).InnerText) Then
                                                theDrug.Number = DrugXMLDoc.ChildNodes(0).ChildNodes(DrugCounter).ChildNodes(DrugDetailsCounter).InnerText
                                            ElseIf IsNumeric(DrugXMLDoc.ChildNodes(0).ChildNodes(DrugCounter).ChildNodes(DrugDetailsCounter).Value) Then
                                                theDrug.Number = DrugXMLDoc.ChildNodes(0).ChildNodes(DrugCounter).ChildNodes(DrugDetailsCounter).Value
                                            End If
                                        ElseIf DrugXMLDoc.ChildNodes(0).ChildNodes(DrugCounter).ChildNodes(DrugDetailsCounter).Name = "price" Then
                                            If IsNumeric(DrugXMLDoc.ChildNodes(0).ChildNodes(DrugCounter).ChildNodes(DrugDetailsCounter).InnerText) Then
                                                theDrug.price = DrugXMLDoc.ChildNodes(0).ChildNodes(DrugCounter).ChildNodes(DrugDetailsCounter).InnerText
                                            ElseIf IsNumeric(DrugXMLDoc.ChildNodes(0).ChildNodes(DrugCounter).ChildNodes(DrugDetailsCounter).Value) Then
                                                theDrug.price = DrugXMLDoc.ChildNodes(0).ChildNodes(DrugCounter).ChildNodes(DrugDetailsCounter).Value
                                            Else
                                                theDrug.price = 0
                                            End If
                                        ElseIf DrugXMLDoc.ChildNodes(0).ChildNodes(DrugCounter).ChildNodes(DrugDetailsCounter).Name = "paymentByInsurance" Then
                                            If IsNumeric(DrugXMLDoc.ChildNodes(0).ChildNodes(DrugCounter).ChildNodes(DrugDetailsCounter).InnerText) Then
                                                theDrug.InsuranceShare = DrugXMLDoc.ChildNodes(0).ChildNodes(DrugCounter).ChildNodes(DrugDetailsCounter).InnerText
                                            ElseIf IsNumeric(DrugXMLDoc.ChildNodes(0).ChildNodes(DrugCounter).ChildNodes(DrugDetailsCounter).Value) Then
                                                theDrug.InsuranceShare = DrugXMLDoc.ChildNodes(0).ChildNodes(DrugCounter).ChildNodes(DrugDetailsCounter).Value
                                            Else
                                                theDrug.InsuranceShare = 0
                                            End If
                                        ElseIf DrugXMLDoc.ChildNodes(0).ChildNodes(DrugCounter).ChildNodes(DrugDetailsCounter).Name = "paymentText" Then
                                            If IsNumeric(DrugXMLDoc.ChildNodes(0).ChildNodes(DrugCounter).ChildNodes(DrugDetailsCounter).InnerText) Then
                                                theDrug.PatientShare = DrugXMLDoc.ChildNodes(0).ChildNodes(DrugCounter).ChildNodes(DrugDetailsCounter).InnerText
                                            ElseIf IsNumeric(DrugXMLDoc.ChildNodes(0).ChildNodes(DrugCounter).ChildNodes(DrugDetailsCounter).Value) Then
                                                theDrug.PatientShare = DrugXMLDoc.ChildNodes(0).ChildNodes(DrugCounter).ChildNodes(DrugDetailsCounter).Value
                                            Else
                                                theDrug.PatientShare = 0
                                            End If
                                        End If
                                    Catch ex As Exception
                                        MsgBox(DrugXMLDoc.ChildNodes(0).ChildNodes(DrugCounter).ChildNodes(DrugDetailsCounter).InnerText)
                                    End Try
                                Next
                                ' Drugs was replaced with an empty list above, so it holds only
                                ' the drugs of this reply's first item.
                                thePatient.Drugs.Add(theDrug)
                            Next
                        End If
                    ElseIf xml.ChildNodes(0).ChildNodes(0).ChildNodes(XMLCounter).Name = "hospital_name" Then
                        thePatient.HospitalName = xml.ChildNodes(0).ChildNodes(0).ChildNodes(XMLCounter).InnerText
                    ElseIf xml.ChildNodes(0).ChildNodes(0).ChildNodes(XMLCounter).Name = "cash_name" Then
                        thePatient.CashName = xml.ChildNodes(0).ChildNodes(0).ChildNodes(XMLCounter).InnerText
                    ElseIf xml.ChildNodes(0).ChildNodes(0).ChildNodes(XMLCounter).Name = "reception_date" Then
                        thePatient.ReceptionDate = xml.ChildNodes(0).ChildNodes(0).ChildNodes(XMLCounter).InnerText
                    ElseIf xml.ChildNodes(0).ChildNodes(0).ChildNodes(XMLCounter).Name = "reception_time" Then
                        thePatient.ReceptionTime = xml.ChildNodes(0).ChildNodes(0).ChildNodes(XMLCounter).InnerText
                    ElseIf xml.ChildNodes(0).ChildNodes(0).ChildNodes(XMLCounter).Name = "bastari" Then
                        thePatient.Bastari = xml.ChildNodes(0).ChildNodes(0).ChildNodes(XMLCounter).InnerText
                    ElseIf xml.ChildNodes(0).ChildNodes(0).ChildNodes(XMLCounter).Name = "firstname" Then
                        thePatient.FirstName = xml.ChildNodes(0).ChildNodes(0).ChildNodes(XMLCounter).InnerText
                    ElseIf xml.ChildNodes(0).ChildNodes(0).ChildNodes(XMLCounter).Name = "lastname" Then
                        thePatient.LastName = xml.ChildNodes(0).ChildNodes(0).ChildNodes(XMLCounter).InnerText
                    ElseIf xml.ChildNodes(0).ChildNodes(0).ChildNodes(XMLCounter).Name = "insurance_name" Then
                        thePatient.InsuranceName = xml.ChildNodes(0).ChildNodes(0).ChildNodes(XMLCounter).InnerText
                    ElseIf xml.ChildNodes(0).ChildNodes(0).ChildNodes(XMLCounter).Name = "insurance_code" Then
                        thePatient.InsuranceCode = xml.ChildNodes(0).ChildNodes(0).ChildNodes(XMLCounter).InnerText
                    ElseIf xml.ChildNodes(0).ChildNodes(0).ChildNodes(XMLCounter).Name = "patientcode" Then
                        thePatient.PatientCode = xml.ChildNodes(0).ChildNodes(0).ChildNodes(XMLCounter).InnerText
                    ElseIf xml.ChildNodes(0).ChildNodes(0).ChildNodes(XMLCounter).Name = "beneficiary_name" Then
                        thePatient.BeneficiaryName = xml.ChildNodes(0).ChildNodes(0).ChildNodes(XMLCounter).InnerText
                    ElseIf xml.ChildNodes(0).ChildNodes(0).ChildNodes(XMLCounter).Name = "cash_activity_type" Then
                        thePatient.CashActivityType = xml.ChildNodes(0).ChildNodes(0).ChildNodes(XMLCounter).InnerText
                    ElseIf xml.ChildNodes(0).ChildNodes(0).ChildNodes(XMLCounter).Name = "paybill_type" Then
                        thePatient.PayBillType = xml.ChildNodes(0).ChildNodes(0).ChildNodes(XMLCounter).InnerText
                    ElseIf xml.ChildNodes(0).ChildNodes(0).ChildNodes(XMLCounter).Name = "fileno" Then
                        thePatient.FileNo = xml.ChildNodes(0).ChildNodes(0).ChildNodes(XMLCounter).InnerText
                    ElseIf xml.ChildNodes(0).ChildNodes(0).ChildNodes(XMLCounter).Name = "serviceno" Then
                        thePatient.ServiceNo = xml.ChildNodes(0).ChildNodes(0).ChildNodes(XMLCounter).InnerText
                    ElseIf xml.ChildNodes(0).ChildNodes(0).ChildNodes(XMLCounter).Name = "servicedescription" Then
                        thePatient.ServiceDescription = xml.ChildNodes(0).ChildNodes(0).ChildNodes(XMLCounter).InnerText
                    ElseIf xml.ChildNodes(0).ChildNodes(0).ChildNodes(XMLCounter).Name = "mellicode" Then
                        thePatient.MelliCode = xml.ChildNodes(0).ChildNodes(0).ChildNodes(XMLCounter).InnerText
                    ElseIf xml.ChildNodes(0).ChildNodes(0).ChildNodes(XMLCounter).Name = "supplementary_insurance_name" Then
                        thePatient.InsuranceSupplementaryName = xml.ChildNodes(0).ChildNodes(0).ChildNodes(XMLCounter).InnerText
                    ElseIf xml.ChildNodes(0).ChildNodes(0).ChildNodes(XMLCounter).Name = "scheduletitle" Then
                        thePatient.ScheduleCode = xml.ChildNodes(0).ChildNodes(0).ChildNodes(XMLCounter).InnerText
                    ElseIf xml.ChildNodes(0).ChildNodes(0).ChildNodes(XMLCounter).Name = "reception_title" Then
                        thePatient.ReceptionName = xml.ChildNodes(0).ChildNodes(0).ChildNodes(XMLCounter).InnerText
                    ElseIf xml.ChildNodes(0).ChildNodes(0).ChildNodes(XMLCounter).Name = "ExpertName" Then
                        thePatient.ExpertName = xml.ChildNodes(0).ChildNodes(0).ChildNodes(XMLCounter).InnerText
                    ElseIf xml.ChildNodes(0).ChildNodes(0).ChildNodes(XMLCounter).Name = "mobile" Then
                        thePatient.Mobile = xml.ChildNodes(0).ChildNodes(0).ChildNodes(XMLCounter).InnerText
                    ElseIf xml.ChildNodes(0).ChildNodes(0).ChildNodes(XMLCounter).Name = "DoctorSpecify" Then
                        thePatient.DoctorSpecify = xml.ChildNodes(0).ChildNodes(0).ChildNodes(XMLCounter).InnerText
                    End If
                Next
                ' All totals are zeroed before the second pass because it adds into them with +=.
                ' Without this, a repeated call on the same Patient would add the new shares on
                ' top of the old ones.
                ' PatientRate and ENDRate are saved before the totals are reset. If the response
                ' sums to zero, the earlier value is put back afterwards.
                Dim Rate As Integer = thePatient.PatientRate
                ' These values are read before the totals are reset so they can be put back after
                ' the second pass.
                Dim ENDRate As Integer = thePatient.ENDRate
                thePatient.ENDRate = 0
                thePatient.SubsidyRate = 0
                thePatient.PatientRate = 0
                thePatient.FreeRate = 0
                thePatient.DiscountRate = 0
                thePatient.InsuranceRate = 0
                thePatient.InsuranceSupplementaryRate = 0
                thePatient.RemainingRate = 0
                ' Holds the name of the field being read, so the error message below can show
                ' which field stopped the walk.
                Dim ParaclinicCounter As String = ""
                Try
                    ' Second pass: every item is visited and each amount field is appended to its
                    ' list and added to its total. Two items with paymentByPatient "10,000 ریال"
                    ' and "5000" give PatientRates [10000, 5000] and PatientRate 15000.
                    For XMLCounter = 0 To xml.ChildNodes(0).ChildNodes.Count - 1
                        For ParaclinicCounter2 = 0 To xml.ChildNodes(0).ChildNodes(XMLCounter).ChildNodes.Count - 1
                            ParaclinicCounter = xml.ChildNodes(0).ChildNodes(XMLCounter).ChildNodes(ParaclinicCounter2).Name
                            If xml.ChildNodes(0).ChildNodes(XMLCounter).ChildNodes(ParaclinicCounter2).Name = "activity_code" Then
                                thePatient.PasCodes.Add(xml.ChildNodes(0).ChildNodes(XMLCounter).ChildNodes(ParaclinicCounter2).InnerText)
                            ElseIf xml.ChildNodes(0).ChildNodes(XMLCounter).ChildNodes(ParaclinicCounter2).Name = "reception_name" Then
                                thePatient.Doctors.Add(xml.ChildNodes(0).ChildNodes(XMLCounter).ChildNodes(ParaclinicCounter2).InnerText)
                            ElseIf xml.ChildNodes(0).ChildNodes(XMLCounter).ChildNodes(ParaclinicCounter2).Name = "activity_details" Then
                                ' Only plain-text details are kept as paraclinic names. Drug JSON
                                ' was already handled in the first pass.
                                If Not xml.ChildNodes(0).ChildNodes(XMLCounter).ChildNodes(ParaclinicCounter2).InnerText.Contains("topic") Then
                                    thePatient.ParaclinicNames.Add(xml.ChildNodes(0).ChildNodes(XMLCounter).ChildNodes(ParaclinicCounter2).InnerText)
                                End If
                            ElseIf xml.ChildNodes(0).ChildNodes(XMLCounter).ChildNodes(ParaclinicCounter2).Name = "patientcode" Then
                                ' patientcode values are collected into ReceptionCodes, one per
                                ' item that has the field.
                                thePatient.ReceptionCodes.Add(xml.ChildNodes(0).ChildNodes(XMLCounter).ChildNodes(ParaclinicCounter2).InnerText)
                            ElseIf xml.ChildNodes(0).ChildNodes(XMLCounter).ChildNodes(ParaclinicCounter2).Name = "beneficiary_name" Then
                                thePatient.BeneficiaryNames.Add(xml.ChildNodes(0).ChildNodes(XMLCounter).ChildNodes(ParaclinicCounter2).InnerText)
                            ElseIf xml.ChildNodes(0).ChildNodes(XMLCounter).ChildNodes(ParaclinicCounter2).Name = "cash_activity_type" Then
                                thePatient.CashActivityTypes.Add(xml.ChildNodes(0).ChildNodes(XMLCounter).ChildNodes(ParaclinicCounter2).InnerText)
                            ElseIf xml.ChildNodes(0).ChildNodes(XMLCounter).ChildNodes(ParaclinicCounter2).Name = "paymentByEND" Then
                                Dim ss = ""
                                ' A missing value leaves ss empty, and empty is stored as 0 below.
                                If Not xml.ChildNodes(0).ChildNodes(XMLCounter).ChildNodes(ParaclinicCounter2).InnerText Is Nothing AndAlso Not xml.ChildNodes(0).ChildNodes(XMLCounter).ChildNodes(ParaclinicCounter2).InnerText Is DBNull.Value Then
                                    ss = xml.ChildNodes(0).ChildNodes(XMLCounter).ChildNodes(ParaclinicCounter2).InnerText
                                End If
                                ' Commas and the word ریال are stripped, and a value that is then
                                ' blank counts as 0. Otherwise the stripped text is converted to
                                ' Long, and text that will not convert throws into the catch below.
                                ' That abandons the rest of the walk but keeps whatever was already
                                ' summed.
                                thePatient.ENDRates.Add(If(ss.Replace(",", "").Replace("ریال", "") = "", 0, CType(ss.Replace(",", "").Replace("ریال", ""), Long)))
                                thePatient.ENDRate += thePatient.ENDRates(thePatient.ENDRates.Count - 1)
                            ElseIf xml.ChildNodes(0).ChildNodes(XMLCounter).ChildNodes(ParaclinicCounter2).Name = "paymentByPatient" Then
                                Dim ss = ""
                                If Not xml.ChildNodes(0).ChildNodes(XMLCounter).ChildNodes(ParaclinicCounter2).InnerText Is Nothing AndAlso Not xml.ChildNodes(0).ChildNodes(XMLCounter).ChildNodes(ParaclinicCounter2).InnerText Is DBNull.Value Then
                                    ss = xml.ChildNodes(0).ChildNodes(XMLCounter).ChildNodes(ParaclinicCounter2).InnerText
                                End If
                                ' Follows the same stripping and conversion as paymentByEND. A
                                ' blank value still adds a 0 entry, so each item that has the
                                ' field adds exactly one entry to the list.
                                thePatient.PatientRates.Add(If(ss.Replace(",", "").Replace("ریال", "") = "", 0, CType(ss.Replace(",", "").Replace("ریال", ""), Long)))
                                thePatient.PatientRate += thePatient.PatientRates(thePatient.PatientRates.Count - 1)
                            ElseIf xml.ChildNodes(0).ChildNodes(XMLCounter).ChildNodes(ParaclinicCounter2).Name = "LabAnswerDate" Then
                                Dim ss = ""
                                If Not xml.ChildNodes(0).ChildNodes(XMLCounter).ChildNodes(ParaclinicCounter2).InnerText Is Nothing AndAlso Not xml.ChildNodes(0).ChildNodes(XMLCounter).ChildNodes(ParaclinicCounter2).InnerText Is DBNull.Value Then
                                    ss = xml.ChildNodes(0).ChildNodes(XMLCounter).ChildNodes(ParaclinicCounter2).InnerText
                                End If
                                ' The empty test strips commas and the currency word, but the
                                ' stored text does not. A non-blank date is kept exactly as
                                ' received, and a blank one still adds an entry.
                                thePatient.LabAnswerDates.Add(If(ss.Replace(",", "").Replace("ریال", "") = "", 0, CType(ss, String)))
                            ElseIf xml.ChildNodes(0).ChildNodes(XMLCounter).ChildNodes(ParaclinicCounter2).Name = "paymentByInsurance" Then
                                Dim ss = ""
                                If Not xml.ChildNodes(0).ChildNodes(XMLCounter).ChildNodes(ParaclinicCounter2).InnerText Is Nothing AndAlso Not xml.ChildNodes(0).ChildNodes(XMLCounter).ChildNodes(ParaclinicCounter2).InnerText Is DBNull.Value Then
                                    ss = xml.ChildNodes(0).ChildNodes(XMLCounter).ChildNodes(ParaclinicCounter2).InnerText
                                End If
                                thePatient.InsuranceRates.Add(If(ss.Replace(",", "").Replace("ریال", "") = "", 0, CType(ss.Replace(",", "").Replace("ریال", ""), Long)))
                                thePatient.InsuranceRate += thePatient.InsuranceRates(thePatient.InsuranceRates.Count - 1)
                            ElseIf xml.ChildNodes(0).ChildNodes(XMLCounter).ChildNodes(ParaclinicCounter2).Name = "paymentBySupplementaryInsurance" Then
                                Dim ss = ""
                                If Not xml.ChildNodes(0).ChildNodes(XMLCounter).ChildNodes(ParaclinicCounter2).InnerText Is Nothing AndAlso Not xml.ChildNodes(0).ChildNodes(XMLCounter).ChildNodes(ParaclinicCounter2).InnerText Is DBNull.Value Then
                                    ss = xml.ChildNodes(0).ChildNodes(XMLCounter).ChildNodes(ParaclinicCounter2).InnerText
                                End If
                                thePatient.InsuranceSupplementaryRates.Add(If(ss.Replace(",", "").Replace("ریال", "") = "", 0, CType(ss.Replace(",", "").Replace("ریال", ""), Long)))
                                thePatient.InsuranceSupplementaryRate += thePatient.InsuranceSupplementaryRates(thePatient.InsuranceSupplementaryRates.Count - 1)
                            ElseIf xml.ChildNodes(0).ChildNodes(XMLCounter).ChildNodes(ParaclinicCounter2).Name = "discount" Then
                                Dim ss = ""
                                If Not xml.ChildNodes(0).ChildNodes(XMLCounter).ChildNodes(ParaclinicCounter2).InnerText Is Nothing AndAlso Not xml.ChildNodes(0).ChildNodes(XMLCounter).ChildNodes(ParaclinicCounter2).InnerText Is DBNull.Value Then
                                    ss = xml.ChildNodes(0).ChildNodes(XMLCounter).ChildNodes(ParaclinicCounter2).InnerText
                                End If
                                ' The field named "discount" feeds FreeRates and FreeRate, while
                                ' "DiscountStandard" feeds DiscountRates and DiscountRate.
                                thePatient.FreeRates.Add(If(ss.Replace(",", "").Replace("ریال", "") = "", 0, CType(ss.Replace(",", "").Replace("ریال", ""), Long)))
                                thePatient.FreeRate += thePatient.FreeRates(thePatient.FreeRates.Count - 1)
                            ElseIf xml.ChildNodes(0).ChildNodes(XMLCounter).ChildNodes(ParaclinicCounter2).Name = "DiscountStandard" Then
                                Dim ss = ""
                                If Not xml.ChildNodes(0).ChildNodes(XMLCounter).ChildNodes(ParaclinicCounter2).InnerText Is Nothing AndAlso Not xml.ChildNodes(0).ChildNodes(XMLCounter).ChildNodes(ParaclinicCounter2).InnerText Is DBNull.Value Then
                                    ss = xml.ChildNodes(0).ChildNodes(XMLCounter).ChildNodes(ParaclinicCounter2).InnerText
                                End If
                                thePatient.DiscountRates.Add(If(ss.Replace(",", "").Replace("ریال", "") = "", 0, CType(ss.Replace(",", "").Replace("ریال", ""), Long)))
                                thePatient.DiscountRate += thePatient.DiscountRates(thePatient.DiscountRates.Count - 1)
                            ElseIf xml.ChildNodes(0).ChildNodes(XMLCounter).ChildNodes(ParaclinicCounter2).Name = "ExpertName" Then
                                thePatient.ExpertNames.Add(xml.ChildNodes(0).ChildNodes(XMLCounter).ChildNodes(ParaclinicCounter2).InnerText)
                            ElseIf xml.ChildNodes(0).ChildNodes(XMLCounter).ChildNodes(ParaclinicCounter2).Name = "subsidy" Then
                                Dim ss = ""
                                If Not xml.ChildNodes(0).ChildNodes(XMLCounter).ChildNodes(ParaclinicCounter2).InnerText Is Nothing AndAlso Not xml.ChildNodes(0).ChildNodes(XMLCounter).ChildNodes(ParaclinicCounter2).InnerText Is DBNull.Value Then
                                    ss = xml.ChildNodes(0).ChildNodes(XMLCounter).ChildNodes(ParaclinicCounter2).InnerText
                                End If
                                ' The field named "subsidy" feeds SubsidyRates and SubsidyRate.
                                thePatient.SubsidyRates.Add(If(ss.Replace(",", "").Replace("ریال", "") = "", 0, CType(ss.Replace(",", "").Replace("ریال", ""), Long)))
                                thePatient.SubsidyRate += thePatient.SubsidyRates(thePatient.SubsidyRates.Count - 1)
                            ElseIf xml.ChildNodes(0).ChildNodes(XMLCounter).ChildNodes(ParaclinicCounter2).Name = "paymentBySubsidy" Then
                                Dim ss = ""
                                If Not xml.ChildNodes(0).ChildNodes(XMLCounter).ChildNodes(ParaclinicCounter2).InnerText Is Nothing AndAlso Not xml.ChildNodes(0).ChildNodes(XMLCounter).ChildNodes(ParaclinicCounter2).InnerText Is DBNull.Value Then
                                    ss = xml.ChildNodes(0).ChildNodes(XMLCounter).ChildNodes(ParaclinicCounter2).InnerText
                                End If
                                ' The field named "paymentBySubsidy" feeds RemainingRates and
                                ' RemainingRate.
                                thePatient.RemainingRates.Add(If(ss.Replace(",", "").Replace("ریال", "") = "", 0, CType(ss.Replace(",", "").Replace("ریال", ""), Long)))
                                thePatient.RemainingRate += thePatient.RemainingRates(thePatient.RemainingRates.Count - 1)
                            End If
                        Next
                    Next
                Catch ex As Exception
                    ' Shows the failing field name, the error and the whole wrapped reply, but
                    ' leaves Error empty. The call therefore still counts as successful, and the
                    ' lists and totals hold only what was summed before the failure.
                    MainWindow.MsgShow("بروز خطا" + vbCrLf + ParaclinicCounter + vbCrLf + GetErrorMessage(ex, 0, "") + vbCrLf + Response2, False, MsgBoxStyle.Exclamation, "", 0)
                End Try
                ' Only PatientRate and ENDRate get their earlier values back. SubsidyRate,
                ' FreeRate, DiscountRate, InsuranceRate, InsuranceSupplementaryRate and
                ' RemainingRate stay at 0 when the reply has none of their fields.
                If thePatient.PatientRate = 0 Then
                    thePatient.PatientRate = Rate
                End If
                If thePatient.ENDRate = 0 Then
                    thePatient.ENDRate = ENDRate
                End If

                ' Appends two blocks to RequestedPayments.log in the application's base directory.
                ' The first holds the time, URL, reception code, RRN, amount, raw reply and
                ' request body; the second holds counts taken from this reply. Any failure while
                ' writing is swallowed, so logging never changes the result.
                Try
                    Dim fstream As FileStream
                    Dim writer As StreamWriter
                    If Not (File.Exists(System.AppDomain.CurrentDomain.BaseDirectory() + "\RequestedPayments.log")) Then
                        fstream = New FileStream(System.AppDomain.CurrentDomain.BaseDirectory() + "\RequestedPayments.log", FileMode.Create)
                        writer = New StreamWriter(fstream)
                    Else
                        fstream = New FileStream(System.AppDomain.CurrentDomain.BaseDirectory() + "\RequestedPayments.log", FileMode.Append)
                        writer = New StreamWriter(fstream)
                    End If
                    ' The time is written without zero padding, so 9 hours, 5 minutes and 7
                    ' seconds appear as "9:5:7".
                    writer.WriteLine(vbCrLf + vbCrLf + vbCrLf & Now.Hour & ":" & Now.Minute & ":" & Now.Second & vbCrLf & TalsarelActivityUrl & vbCrLf & thePatient.ReceptionCode & vbCrLf & thePatient.PaymentData.RRN & vbCrLf & thePatient.Amount & vbCrLf & If(responseFromServer Is Nothing, "NoValue", responseFromServer) & vbCrLf & " - درخواست ارسال شده" & vbTab & vbTab & vbTab & srequest)
                    writer.WriteLine(vbCrLf + vbCrLf + vbCrLf & Now.Hour & ":" & Now.Minute & ":" & Now.Second & " - تعداد گزارشات: " & xml.ChildNodes(0).ChildNodes.Count() & vbCrLf & " - تعداد پرداختهای تارنا: " & thePatient.PatientRates.Count() & vbCrLf & " - تعداد پرداختهای انجام شده: " & thePatient.ReceptionCodes.Count() & vbCrLf & " - تعداد پرداختهای تسویه نشده: " & thePatient.CashActivityTypes.Count() & vbCrLf & " - تعداد اقلام شرکت داده شده: " & thePatient.ParaclinicNames.Count() & vbCrLf & " - تعداد ارجاع به آزمایشگاه/رادیولوژی داده شده: " & thePatient.PatientRates.Count())
                    writer.Flush()
                    writer.Close()
                    fstream.Close()
                Catch ex As Exception
                End Try

                ' Amount is set only after ENDRate may have been restored. If the reply has no
                ' paymentByEND at all, Amount equals the ENDRate the caller passed in.
                thePatient.Amount = thePatient.ENDRate
            ElseIf response.StatusCode = HttpStatusCode.BadRequest Then
                ' These exceptions are caught by the general handler below. Their messages contain
                ' neither of the two phrases it looks for, so each ends in a message box and a
                ' filled Error.
                Throw New Exception("اطلاعات واردشده نامعتبر")
            ElseIf response.StatusCode = HttpStatusCode.NotImplemented Then
                Throw New Exception("مجوز دسترسی ندارید")
            ElseIf response.StatusCode = HttpStatusCode.NotFound Then
                Throw New Exception("وجود ندارد")
            ElseIf response.StatusCode = HttpStatusCode.InternalServerError Then
                Throw New Exception("خطای سرور داخلی")
            ElseIf response.StatusCode = HttpStatusCode.Unauthorized Then
                Throw New Exception("خطای کالری")
            Else
                Throw New Exception("خطای ناشناخته در پرداخت" & response.StatusCode)
            End If
        Catch wex As WebException
            ' GetResponse raises WebException for error statuses. Each known status gets a fixed
            ' Error text, other statuses use the body the server sent, and no reply at all is
            ' described through GetErrorMessage.
            Dim httpResponse As HttpWebResponse = wex.Response
            If Not httpResponse Is Nothing Then
                If httpResponse.StatusCode = HttpStatusCode.BadRequest Then
                    thePatient.Error = "کاربر تأیید نشد"
                ElseIf httpResponse.StatusCode = HttpStatusCode.NotImplemented Then
                    thePatient.Error = "بروز خطای سرور"
                ElseIf httpResponse.StatusCode = HttpStatusCode.NotFound Then
                    thePatient.Error = "وجود ندارد"
                ElseIf httpResponse.StatusCode = HttpStatusCode.Unauthorized Then
                    thePatient.Error = "عدم تعیین مسول صندوق"
                ElseIf httpResponse.StatusCode = HttpStatusCode.InternalServerError Then
                    thePatient.Error = "خطای سرور داخلی"
                Else
                    Dim sr = New StreamReader(wex.Response.GetResponseStream())
                    thePatient.Error = sr.ReadToEnd()
                End If
            Else
                thePatient.Error = GetErrorMessage(wex, 0, "") & vbCrLf & wex.Message
            End If
            ' A message box follows in every branch above, showing the Error text together with
            ' the URL and the request body that was sent.
            MainWindow.MsgShow("بروز خطا در ارتباط " & thePatient.Error & vbCrLf & TalsarelActivityUrl & vbCrLf & srequest & (If(responseFromServer Is Nothing, "", Environment.NewLine + responseFromServer)), False, MsgBoxStyle.Exclamation, "", 0)
        Catch ex As Exception
            ' An exception whose message holds either of the two fixed phrases sets a short Error
            ' without showing a message box. Every other exception is shown and also copied into
            ' Error.
            If ex.Message.Contains("سطر گزارش برای این پرداخت وجود ندارد") Or ex.Message.Contains("گزارش برای این کد نسخه، وجود ندارد!") Then
                thePatient.Error = "کد نسخه نامعتبر"
            Else
                MainWindow.MsgShow("بروز خطا" + vbCrLf + ex.Message + vbCrLf + TalsarelActivityUrl + vbCrLf + srequest + (If(responseFromServer Is Nothing, "", Environment.NewLine + responseFromServer)), False, MsgBoxStyle.Exclamation, "", 0)
                thePatient.Error = GetErrorMessage(ex, 0, "") + vbCrLf + ex.Message
            End If
        End Try
        ' Error is an empty string after a good reply, so this Replace also runs then, with no
        ' effect. Any English status phrase inside the Error text is swapped for a fixed Persian
        ' text.
        If Not thePatient.Error Is Nothing Then
            thePatient.Error = thePatient.Error.Replace("Bad Gateway", "خطای سرور داخلی").Replace("Not Found", "خطا در ارتباط با درگاه پرداخت").Replace("Internal Server Error", "بروز خطای سرور").Replace("Not Implemented", "وجود ندارد")
        End If
        ' Handlers receive the Patient after both success and failure. They tell the two apart by
        ' Error being empty or holding text.
        RaiseEvent PatientPaymentDataSend(thePatient)
        Return thePatient
    End Function

    ' Thread entry points of MainWindow: each takes its one argument as Object and reports through the events.
    ' A lookup (no ENDRate) goes through PatientListAddPayment and comes back as PatientDataRecieved.
    Public Sub ReadInputCode(ByVal Code As Object)
        ' A new Patient has ENDRate 0, which is what makes this a lookup. For one code,
        ' PatientPaymentDataSend is raised first inside the call, and PatientDataRecieved follows
        ' with the same Patient.
        RaiseEvent PatientDataRecieved(PatientListAddPayment(New MelriLioModule.Patient With {.ReceptionCode = CStr(Code)}))
    End Sub
    Public Sub ReadBarcode(ByVal Code As Object)
        ' A scanned barcode is handled exactly like a typed code.
        ReadInputCode(Code)
    End Sub
    ''' <summary>
    ''' The Object is converted to a Patient at run time, so passing anything else throws
    ''' InvalidCastException here, and it is not caught in this method. The return value is dropped:
    ''' results reach the caller only through the changed Patient and PatientPaymentDataSend, never
    ''' PatientDataRecieved.
    ''' </summary>
    Public Sub th1_Start(ByVal thePatient As Object)
        PatientListAddPayment(thePatient)
    End Sub
    ''' <summary>
    ''' Does the same as th1_Start, with the same conversion rule and the same single event.
    ''' </summary>
    Public Sub RunGardaBexModule(ByVal thePatient As Object)
        PatientListAddPayment(thePatient)
    End Sub
End Class
End Namespace
