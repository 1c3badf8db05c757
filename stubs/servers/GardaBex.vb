' Stand-in for the GardaBex hospital information system that GardaBexModule calls (under /gardabex/): the
' speciality, doctor and day-patient lists, the visit pricing pages and the visit registration. Every call
' must carry the access code of the seed as its body, and as "Bearer <code>" where it sends that header. Replies are shaped as the module reads them: an object
' whose one property holds the records as a JSON text, each record ending in a spare "x" field.
Imports System.Web.Script.Serialization

Namespace StandIn
    Public Class GardaBex
        Implements IBackend

        Private ReadOnly Store As XElement = Http.Seed("gardabex.xml")
        Private NextReception As Integer = 5001

        Public Function Handle(ctx As HttpListenerContext, body As String) As Boolean Implements IBackend.Handle
            Dim path = ctx.Request.Url.AbsolutePath
            If Not path.StartsWith("/gardabex/", StringComparison.OrdinalIgnoreCase) Then Return False
            Dim auth = If(ctx.Request.Headers("Authorization"), ctx.Request.Headers("ClientAuthenticationToken"))
            If body <> Store.@accessCode OrElse (auth IsNot Nothing AndAlso auth <> "Bearer " & Store.@accessCode) Then
                Http.Reply(ctx, "unauthorized", "text/plain", 401)
                Return True
            End If
            Dim q = ctx.Request.QueryString
            Dim parts = path.Substring("/gardabex/".Length).Split("/"c)
            Select Case parts(0).ToLowerInvariant()
                Case "api"
                    Reply(ctx, Store.<specialty>.Select(Function(s) Rec("id", s.@id, "name", s.@name, "access", s.@access)))
                Case "selectdoctor"
                    Reply(ctx, Doctors(q("ParaclinicID")).Select(Function(d) Rec("code", d.@code, "firstName", d.@firstName, "lastName", d.@lastName,
                                                                             "specifyCode", d.@specifyCode, "specifyName", d.@specifyName, "scheduleCount", d.@capacity)))
                Case "transportdata"
                    ' The module finds the reception code only behind a right-to-left mark written as an escape.
                    Dim recs = Store.<reception>.Where(Function(r) r.@clinic = parts(2)).Select(
                        Function(r) "{""FirstName"":""" & r.@firstName & """,""LastName"":""" & r.@lastName & """,\u200f""ReceptionCode"":" & r.@receptionCode &
                                    ",""PatientCode"":" & r.@patientCode & ",""x"":0}")
                    Http.Reply(ctx, Wrap("[" & String.Join(",", recs) & "]"), "application/json")
                Case "soltavanmodule"
                    Pricing(ctx, parts(1).ToLowerInvariant(), q)
                Case "patientreception"
                    Register(ctx, parts)
                Case Else
                    Return False
            End Select
            Return True
        End Function

        Private Function Doctors(paraclinic As String) As IEnumerable(Of XElement)
            Return Store.<doctor>.Where(Function(d) d.@paraclinic = paraclinic)
        End Function

        Private Sub Pricing(ctx As HttpListenerContext, page As String, q As Specialized.NameValueCollection)
            Select Case page
                Case "returndoctorlist3.aspx"
                    Dim d = Store.<doctor>.FirstOrDefault(Function(x) x.@code = q("docsCode"))
                    If d Is Nothing Then Http.Reply(ctx, "no such doctor", "text/plain", 404) : Return
                    Reply(ctx, {Rec("ScheduleCode", d.@scheduleCode)})
                Case "patientinsurancelist.aspx"
                    Dim p = Store.<insured>.Where(Function(x) x.@nationalCode = q("nationalCode"))
                    If Not p.Any() Then Http.Reply(ctx, "null", "application/json") : Return
                    Reply(ctx, p.Select(Function(x) Rec("name", x.@name, "family", x.@family, "InsuranceName", x.@insuranceName, "InsuranceCode", x.@insuranceCode)))
                Case "getpatientcost3.aspx"
                    Dim c = Store.<cost>.FirstOrDefault(Function(x) x.@insCode = q("insCode") AndAlso x.@scheduleCode = q("scheduleCode"))
                    If c Is Nothing Then Http.Reply(ctx, "no tariff", "text/plain", 500) : Return
                    Reply(ctx, {Rec("FreeParticipate", c.@free, "InsuranceParticipate", c.@insurance, "PatientDefaultRate", c.@patient)})
                Case Else
                    Http.Reply(ctx, "no such page", "text/plain", 404)
            End Select
        End Sub

        ''' <summary>patientreception/melli/insurance/schedule/facility[/mobile]: takes one place of the schedule.</summary>
        Private Sub Register(ctx As HttpListenerContext, parts As String())
            Dim d = Store.<doctor>.FirstOrDefault(Function(x) x.@scheduleCode = parts(3))
            Dim text As String
            If d Is Nothing OrElse CInt(d.@capacity) = 0 Then
                text = "{\""status\"":0,\""message\"":\""no free place\"",\""x\"":0}"
            Else
                d.@capacity = CStr(CInt(d.@capacity) - 1)
                text = "{\""status\"":1,\""message\"":\""\"",\""ReceptionCode\"":\""" & NextReception & "\"",\""x\"":0}"
                NextReception += 1
            End If
            Http.Reply(ctx, text, "text/plain")
        End Sub

        Private Shared Function Rec(ParamArray kv As String()) As String
            Dim fields As New List(Of String)
            For i = 0 To kv.Length - 1 Step 2
                fields.Add("""" & kv(i) & """:""" & kv(i + 1) & """")
            Next
            Return "{" & String.Join(",", fields) & ",""x"":0}"
        End Function

        Private Shared Sub Reply(ctx As HttpListenerContext, records As IEnumerable(Of String))
            Http.Reply(ctx, Wrap("[" & String.Join(",", records) & "]"), "application/json")
        End Sub

        Private Shared Function Wrap(records As String) As String
            Return "{""d"":" & New JavaScriptSerializer().Serialize(records) & "}"
        End Function
    End Class
End Namespace
