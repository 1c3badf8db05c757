' Stand-in for the branch queue-turn service (SOAP document/literal, /talletra) whose client the kiosk
' holds (TALLETRA): a turn request hands out the branch's next number, the status tells how many turns
' were given. No screen of the kiosk calls it.
Namespace StandIn
    Public Class Talletra
        Implements IBackend

        Private Shared ReadOnly Ns As XNamespace = "http://tempuri.org/"
        Private ReadOnly Turns As New Dictionary(Of String, Integer)

        Public Function Handle(ctx As HttpListenerContext, body As String) As Boolean Implements IBackend.Handle
            If ctx.Request.Url.AbsolutePath <> "/talletra" Then Return False
            Dim op = SoapOperation(body)
            Dim branch = op.Element(Ns + "BranchCode").Value
            Dim given = If(Turns.ContainsKey(branch), Turns(branch), 0)
            If op.Name.LocalName <> "BranchStatus" Then Turns(branch) = given + 1 : given += 1
            Reply(ctx, Soap(New XElement(Ns + (op.Name.LocalName & "Response"), New XElement(Ns + (op.Name.LocalName & "Result"), given)).ToString()))
            Return True
        End Function
    End Class
End Namespace
