' Stand-in for the Rozaneh hospital service that RozanehModule calls (under /rozaneh/): GetPatientInfos
' answers the receipt's patient and services, Paid records the card payment of a receipt and answers its
' payment code, or an error text when the receipt is unknown, already paid or the fee is not its price.
Imports System.Web.Script.Serialization

Namespace StandIn
    Public Class Rozaneh
        Implements IBackend

        Private ReadOnly Store As XElement = Http.Seed("rozaneh.xml")
        Private NextPasCode As Integer = 90001

        Public Function Handle(ctx As HttpListenerContext, body As String) As Boolean Implements IBackend.Handle
            Dim path = ctx.Request.Url.AbsolutePath.ToLowerInvariant()
            If Not path.StartsWith("/rozaneh/") Then Return False
            Dim q = ctx.Request.QueryString
            If String.IsNullOrEmpty(q("UserInfo")) Then Http.Reply(ctx, "no user", "text/plain", 401) : Return True
            Dim receipt = Store.<receipt>.FirstOrDefault(Function(r) r.@code = q("receipt"))
            Select Case path
                Case "/rozaneh/getpatientinfos"
                    If receipt Is Nothing Then Http.Reply(ctx, "no such receipt", "text/plain", 404) : Return True
                    Dim js As New JavaScriptSerializer
                    Dim patient = "[" & Rec(receipt) & "]"
                    Dim services = "[" & String.Join(",", receipt.<service>.Select(AddressOf Rec)) & "]"
                    Http.Reply(ctx, "{""PatientInfos"":" & js.Serialize(patient) & ",""ServiceInfos"":" & js.Serialize(services) & "}", "application/json")
                Case "/rozaneh/paid"
                    Dim answer As String
                    If receipt Is Nothing Then
                        answer = "receipt not found"
                    ElseIf receipt.@PasCode IsNot Nothing Then
                        answer = "receipt already paid"
                    ElseIf q("Fee") <> receipt.@Price Then
                        answer = "fee does not match the price"
                    Else
                        receipt.@PasCode = CStr(NextPasCode)
                        receipt.@RRN = q("RRN")
                        NextPasCode += 1
                        answer = """" & receipt.@PasCode & """"
                    End If
                    Http.Reply(ctx, answer, "application/json")
                Case Else
                    Return False
            End Select
            Return True
        End Function

        ''' <summary>One record with the element's attributes as fields, numbers bare; the module reads them in seed order.</summary>
        Private Shared Function Rec(e As XElement) As String
            Return "{" & String.Join(",", e.Attributes().Where(Function(a) a.Name <> "code").Select(
                Function(a) """" & a.Name.LocalName & """:" & If(IsNumeric(a.Value), a.Value, """" & a.Value & """"))) & "}"
        End Function
    End Class
End Namespace
