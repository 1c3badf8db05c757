' Stand-in for the tray program's two HTTPS hosts. app.portal.example: the Windows app's latest version and its
' file (with the file's real SHA-256), and the alerts held for the signed-in user (read, and added as the web
' app would). app.brirezo.example: the Google sign-in, a plain stand-in that signs in the seed user without
' asking Google, hands the browser back to the program with a one-time code and trades that code for a
' session cookie. Seeded from data/portal.json; the version's file lies beside it (the start script puts it there).
' The sessions outlast a restart of the stand-in, as the portal's own would: each sign-in is kept in data/relacie.txt.
Imports System.Security.Cryptography
Imports System.Web.Script.Serialization

Namespace StandIn
    Public Class Portal
        Implements IBackend
        Private ReadOnly Json As New JavaScriptSerializer
        Private ReadOnly Store As Dictionary(Of String, Object) = Json.Deserialize(Of Dictionary(Of String, Object))(File.ReadAllText(DataFile("portal.json")))
        Private ReadOnly Kody As New Dictionary(Of String, String)
        ''' <summary>Bytes that a test's own call hands in: the next download of the version's file serves them instead,
        ''' so they don't match the SHA-256 announced for it.</summary>
        Public Shared Podstrcene As Byte()

        Public Sub New()
            If Not File.Exists(DataFile("relacie.txt")) Then Return
            For Each r In File.ReadAllLines(DataFile("relacie.txt"))
                CType(Store("relacie"), Dictionary(Of String, Object))(r.Split(" "c)(0)) = r.Split(" "c)(1)
            Next
        End Sub

        Public Function Handle(ctx As HttpListenerContext, body As String) As Boolean Implements IBackend.Handle
            Dim host = ctx.Request.Url.Host
            If host <> "app.portal.example" AndAlso host <> "app.brirezo.example" Then Return False
            Dim verzia = CType(Store("verzia"), Dictionary(Of String, Object))
            Dim relacie = CType(Store("relacie"), Dictionary(Of String, Object))
            Select Case ctx.Request.Url.AbsolutePath
                Case "/api/aplikacia-windows"
                    Using sha = SHA256.Create()
                        Dim hash = sha.ComputeHash(File.ReadAllBytes(DataFile(verzia("subor").ToString())))
                        Reply(ctx, Json.Serialize(New Dictionary(Of String, Object) From {
                            {"verzia", verzia("verzia")}, {"adresa", verzia("adresa")},
                            {"sha256", BitConverter.ToString(hash).Replace("-", "").ToLowerInvariant()}}), "application/json")
                    End Using
                Case verzia("adresa").ToString()
                    Reply(ctx, If(Podstrcene, File.ReadAllBytes(DataFile(verzia("subor").ToString()))), "application/octet-stream")
                    Podstrcene = Nothing
                Case "/api/upozornenia"
                    ' Without a known session the portal sends the browser to its home page, as after a sign-out.
                    Dim c = ctx.Request.Cookies("relacia")
                    If c Is Nothing OrElse Not relacie.ContainsKey(c.Value) Then
                        ctx.Response.Redirect("https://app.portal.example/")
                        ctx.Response.Close()
                        Return True
                    End If
                    Dim zoznam = CType(CType(Store("upozornenia"), Dictionary(Of String, Object))(relacie(c.Value).ToString()), ArrayList)
                    If ctx.Request.HttpMethod = "POST" Then
                        zoznam.Add(Json.Deserialize(Of Dictionary(Of String, Object))(body))
                        Reply(ctx, "{}", "application/json", 201)
                    Else
                        Reply(ctx, Json.Serialize(New Dictionary(Of String, Object) From {{"upozornenia", zoznam}}), "application/json")
                    End If
                Case "/prihlasenie/google"
                    Dim kod = Guid.NewGuid().ToString("N")
                    Kody(kod) = Store("pouzivatel").ToString()
                    ctx.Response.Redirect("brirezo://prihlasenie?kod=" & kod)
                    ctx.Response.Close()
                Case "/prihlasenie/google/dokonci"
                    Dim kod = If(ctx.Request.QueryString("kod"), "")
                    If Not Kody.ContainsKey(kod) Then
                        Reply(ctx, "{}", "application/json", 403)
                        Return True
                    End If
                    Dim relacia = Guid.NewGuid().ToString("N")
                    relacie(relacia) = Kody(kod)
                    File.AppendAllText(DataFile("relacie.txt"), relacia & " " & Kody(kod) & vbLf)
                    Kody.Remove(kod)
                    Reply(ctx, Json.Serialize(New Dictionary(Of String, Object) From {
                        {"nazov", "relacia"}, {"cookie", relacia}, {"max_age", 86400}}), "application/json")
                Case Else
                    Return False
            End Select
            Return True
        End Function
    End Class
End Namespace
