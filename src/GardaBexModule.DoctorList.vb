' Fetches the doctor list for a paraclinic and returns it as an array of Doctor records. In
' total-test mode it builds a fixed sample list; otherwise it posts to a remote SelectDoctor
' endpoint and parses the reply by splitting strings. Any failure on the network path becomes a
' one-element array whose Doctor carries only an Error text, so callers must check Error rather
' than catch exceptions.
Imports System.IO
Imports System.Net
Imports System.Text
Imports Brirezo.Models
Imports Brirezo.MelriLioModule
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Converters
Imports System.Xml

Namespace Brirezo
Partial Public Class GardaBexModule


    Public Function GetDoctorList(ParaclinicID As Integer) As MelriLioModule.Doctor()
        ' Test mode skips the network, so ParaclinicID is ignored here.
        If GlobalParameters.CurrentProfile.TotalTestMode Then
            Dim List As New List(Of MelriLioModule.Doctor)
            Dim DoctorListName As String() = {"کاظمی", "ذبیحی", "مداحی", "احمدی", "جمادی", "مظفری", "احمدی", "احمدلو", "شراهی"}
            Dim DoctorListname2 As String() = {"محمدرضا", "حجت", "رضا", "سمیرا", "مهدی", "ابوالفضل", "جواد", "نیکی", "وحید"}
            ' Only the first six of the nine entries in each name array are used.
            For i As Integer = 0 To 5
                Dim Doc As New MelriLioModule.Doctor
                ' For i = 2 this gives Code 201, SpecifyCode 21, and SpecifyName and ScheduleCount
                ' both 2.
                Doc.Code = i * 100 + 1
                Doc.FirstName = DoctorListName(i)
                Doc.LastName = DoctorListname2(i)
                Doc.SpecifyCode = i * 10 + 1
                Doc.SpecifyName = i
                Doc.ScheduleCount = i

                List.Add(Doc)
            Next
            If List.Count = 0 Then
                Throw New Exception("لیست خالی برگشت داده شد.")
            End If
            Return List.ToArray
        Else
            Dim Url = GlobalParameters.UrlSoltavan & "/SelectDoctor?ParaclinicID=" & ParaclinicID
            Dim req As WebRequest = WebRequest.Create(Url)
            Dim res As WebResponse

            Dim Content As String = String.Empty
            Try
                req.Method = "POST"
                req.ContentType = "application/x-www-form-urlencoded"
                ' The access code is sent twice: as a bearer header and as the raw request body
                ' written below.
                req.Headers("Authorization") = "Bearer " & AccessCode

                Dim pr = AccessCode
                Dim Data() As Byte = Encoding.UTF8.GetBytes(pr)
                req.ContentLength = Data.Length
                Dim stream As Stream = req.GetRequestStream
                stream.Write(Data, 0, Data.Length)
                stream.Close()
                res = req.GetResponse
                Using Reader As New StreamReader(res.GetResponseStream)

                    Try
                        Content = Reader.ReadToEnd
                    Catch ex As Exception
                        ' If reading fails, a message box is shown and Content stays empty, so the
                        ' empty-reply check below throws.
                        MsgBox("خطا در دریافت اطلاعات پزشک" & ex.ToString)
                    End Try

                End Using

                Dim ListDoctor As New List(Of Doctor)

                ' A reply made only of braces and quotes, such as {} or "", counts as empty.
                If Content.Replace("{", "").Replace("}", "").Replace("""", "") = "" Then
                    Throw New Exception("پاسخی از سرویس دهنده دریافت نشد.")
                End If
                Dim Json = "{""pr"":" & Content & "}"

                Dim XML As XmlDocument = JsonConvert.DeserializeXmlNode(Json.Replace("pr:", "").Replace("pr :", ""))

                ' The innermost node's text is cut into one piece per doctor at each "},", and
                ' each piece is split at commas into key:value fields.
                Dim p() As String = XML.ChildNodes.Item(0).ChildNodes.Item(0).ChildNodes.Item(0).InnerText.Split(New String() {"},"}, StringSplitOptions.RemoveEmptyEntries)

                For i = 0 To p.Length - 1
                    Dim doc As New MelriLioModule.Doctor

                    For k As Integer = 0 To p(i).Split(",").Length - 1
                        Dim ss As String = p(i).Split(",")(k)
                        ' Keys are matched with a case-sensitive Contains in this order, so the
                        ' first branch whose key text matches wins.
                        If ss.Split(":"c)(0).Contains("code") Then
                            ' A field such as "code":"101" splits into "code" and "101", and the
                            ' quotes are stripped before assignment.
                            doc.Code = p(i).Split(",")(k).Split(":"c)(1).Replace("""", "")
                        ElseIf ss.Split(":"c)(0).Contains("firstName") Then
                            doc.FirstName = p(i).Split(",")(k).Split(":"c)(1).Replace("""", "").Replace("}", "")
                        ElseIf ss.Split(":"c)(0).Contains("lastName") Then
                            doc.LastName = p(i).Split(",")(k).Split(":"c)(1).Replace("""", "").Replace("}", "")
                        ElseIf ss.Split(":"c)(0).Contains("specifyCode") Then
                            doc.SpecifyCode = p(i).Split(",")(k).Split(":"c)(1).Replace("""", "")
                        ElseIf ss.Split(":"c)(0).Contains("specifyName") Then
                            ' A specifyName field with three colon-separated parts takes the third
                            ' part as the value.
                            If p(i).Split(",")(k).Split(":"c).Length = 3 Then
                                doc.SpecifyName = p(i).Split(",")(k).Split(":"c)(2).Replace("""", "")
                            Else
                                doc.SpecifyName = p(i).Split(",")(k).Split(":"c)(1).Replace("""", "")
                            End If
                        ElseIf ss.Split(":"c)(0).Contains("scheduleCount") Then
                            doc.ScheduleCount = p(i).Split(",")(k).Split(":"c)(1).Replace("""", "")
                        End If
                    Next

                    ' The count is checked before adding, so at most 81 doctors are returned.
                    If ListDoctor.Count > 80 Then
                        Exit For
                    End If
                    ListDoctor.Add(doc)

                Next

                If ListDoctor.Count = 0 Then
                    Throw New Exception("لیست خالی برگشت داده شد.")
                End If
                Return ListDoctor.ToArray
            Catch ex As Exception
                Dim dd As New MelriLioModule.Doctor
                ' Messages containing 501, 400 or 500 map to a fixed unavailable-server text; only
                ' the unmatched case below is logged.
                If ex.Message.Contains("501") Or ex.Message.Contains("400") Or ex.Message.Contains("500") Then
                    dd.Error = "سرویس دهنده پاسخگو نیست"
                ElseIf ex.Message.Contains("NULL") Then
                    dd.Error = "پاسخگو نیست"
                ElseIf ex.Message.Contains("لیست خالی برگشت داده شد.") Then
                    dd.Error = ("لیست خالی برگشت داده شد.")
                Else
                    ' The log entry adds the request URL and any received content to the original
                    ' message.
                    Dim e As New Exception(ex.Message & vbCrLf & Url & If(Content Is Nothing, "", vbCrLf & Content))
                    ErrorLogger.Log(e, False)
                    dd.Error = ex.Message
                End If
                Return {dd}
            End Try
        End If
    End Function

End Class
End Namespace
