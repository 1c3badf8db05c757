' Fetches the list of specialities as Paraclinic records, either as fixed sample data in
' total-test mode or by POSTing to the web service and parsing the JSON reply by hand. Failures
' are not thrown to the caller. They come back as a one-element array whose Error field holds the
' message, so callers must check Error before using the records.
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Xml
Imports Newtonsoft.Json

Namespace Brirezo
Partial Public Class GardaBexModule
    Public Function GetSpecialities() As MelriLioModule.Paraclinic()
        If GlobalParameters.CurrentProfile.TotalTestMode Then
            Dim Specialities As New List(Of MelriLioModule.Paraclinic)
            Dim SpecCodes As String() = {"5421", "5222", "5214", "5207", "5203", "5201", "5221",
                                         "5215", "5274"}
            ' Only the first six of the nine codes are used, giving IDs 0 to 5 and ScheduleCount
            ' 0, 10, …, 50.
            For i = 0 To 5
                Dim NewSpec As New MelriLioModule.Paraclinic With {.ID = i,
                                                                    .Topic = SpecCodes(i), .ScheduleCount = i * 10}
                Specialities.Add(NewSpec)
            Next
            If Specialities.Count = 0 Then Throw New Exception("هیچ خدمتی یافت نشد")
            Return Specialities.ToArray
        End If
        Dim URI As String = GlobalParameters.WebserviceAddress & "/api/v2/specialties"
        Dim W As WebRequest = WebRequest.Create(URI)
        Dim R As String = String.Empty
        Try
            W.Method = "POST"
            W.ContentType = "application/json"
            W.Headers("Authorization") = "Bearer " & AccessCode
            Dim data As String = AccessCode
            Dim byteData As Byte() = Encoding.UTF8.GetBytes(data)
            W.ContentLength = byteData.Length
            Dim postreqstream As Stream = W.GetRequestStream()
            postreqstream.Write(byteData, 0, byteData.Length)
            postreqstream.Close()
            Dim response As WebResponse = W.GetResponse()
            Using reader As StreamReader = New StreamReader(response.GetResponseStream())
                Try
                    R = reader.ReadToEnd()
                Catch ex As Exception
                    ' If reading fails, R stays empty, so the check below throws the not-found
                    ' exception.
                    MsgBox("خطای شبکه" & vbCrLf & ex.ToString)
                End Try
            End Using

            Dim Specialities As New List(Of MelriLioModule.Paraclinic)
            ' An empty body or a bare "[]" counts as no results and ends in the catch as the
            ' not-found error.
            If R.Replace("[", "").Replace("]", "").Replace("""", "") = "" Then Throw New Exception("هیچ خدمتی یافت نشد")
            ' The reply is wrapped under a single ROOT property because
            ' JsonConvert.DeserializeXmlNode needs one root object.
            Dim S As String = "{""ROOT"":" & R & "}"
            ' The "@" and "#" prefixes are stripped because Json.NET maps property names starting
            ' with them to XML attributes and text nodes.
            Dim xD As XmlDocument = JsonConvert.DeserializeXmlNode(S.Replace("@", "").Replace("#", ""))
            Dim D() As String = xD.ChildNodes(0).ChildNodes(0).ChildNodes(0).InnerText.Split({"},{"}, StringSplitOptions.RemoveEmptyEntries)
            For i = 0 To D.Length - 1
                Dim NewSpec As New MelriLioModule.Paraclinic
                ' Each record is split on commas and each pair on its first colon. "id" is tested
                ' first, so a pair like "id":"7" sets ID to 7.
                For f = 0 To D(i).Split(",").Length - 1
                    If D(i).Split(",")(f).Split(":")(0).Contains("id") Then
                        NewSpec.ID = D(i).Split(",")(f).Split(":")(1).Replace("""", "")
                    ElseIf D(i).Split(",")(f).Split(":")(0).Contains("name") Then
                        NewSpec.Topic = D(i).Split(",")(f).Split(":")(1).Replace("""", "")
                    ElseIf D(i).Split(",")(f).Split(":")(0).Contains("access") Then
                        NewSpec.ScheduleCount = D(i).Split(",")(f).Split(":")(1).Replace("""", "").Replace("}", "")
                    End If
                Next
                ' The test runs before the add, so at most 81 records are kept.
                If Specialities.Count > 80 Then Exit For
                Specialities.Add(NewSpec)
            Next
            If Specialities.Count = 0 Then Throw New Exception("هیچ خدمتی یافت نشد")
            Return Specialities.ToArray
        Catch ex As Exception
            Dim NewSpec As New MelriLioModule.Paraclinic
            ' The message is matched on text fragments, including an Italian-localized one, to map
            ' DNS failures and 401 responses to fixed messages.
            If ex.Message.Contains("The remote name could not be resolved:") Or ex.Message.Contains("host name could not be resolved") Or ex.Message.Contains("non è nota") Then
                NewSpec.Error = "عدم برقراری ارتباط با سرور"
            ElseIf ex.Message.Contains("The remote server returned an error: (401) Unauthorized") Then
                NewSpec.Error = "شما مجاز نیستید"
            ElseIf ex.Message.Contains("هیچ خدمتی یافت نشد") Then
                NewSpec.Error = "هیچ خدمتی یافت نشد"
            Else
                ' Unrecognized errors are logged with the URI and any response body so the failing
                ' request can be traced.
                Dim MyEx As New Exception(ex.Message & vbCrLf & URI & If(R Is Nothing, "", vbCrLf & R))
                ErrorLogger.Log(MyEx, False)
                NewSpec.Error = ex.Message
            End If
            Return {NewSpec}
        End Try
    End Function
End Class
End Namespace
