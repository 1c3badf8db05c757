' Stand-in for the bill-payment service of TeleKishModule (SOAP RPC, /telekish). Seeded from
' data/telekish.xml: a lookup answers the open bill of a mobile number, a confirm pays it (by mobile,
' amount and period, or by bill and payment id) so it is no longer open.
Namespace StandIn
    Public Class TeleKish
        Implements IBackend

        Private Shared ReadOnly Ns As XNamespace = "https://my.telekish.ir/paymentService?wsdl"
        Private ReadOnly Data As XElement = Seed("telekish.xml")

        Public Function Handle(ctx As HttpListenerContext, body As String) As Boolean Implements IBackend.Handle
            If ctx.Request.Url.AbsolutePath <> "/telekish" Then Return False
            Dim op = SoapOperation(body)
            Dim arg = Function(n As String) op.Elements().First(Function(e) e.Name.LocalName = n).Value
            Dim b As XElement
            Select Case op.Name.LocalName
                Case "bill"
                    b = Data.Elements("bill").FirstOrDefault(Function(x) x.@subscriber = arg("subscriber") AndAlso x.@paid Is Nothing)
                Case "confirm"
                    b = Data.Elements("bill").FirstOrDefault(Function(x) x.@subscriber = arg("subscriber") AndAlso x.@amount = arg("amount") AndAlso x.@period = arg("period") AndAlso x.@paid Is Nothing)
                Case "billConfirm"
                    b = Data.Elements("bill").FirstOrDefault(Function(x) x.@billId = arg("billId") AndAlso x.@paymentId = arg("paymentId") AndAlso x.@paid Is Nothing)
                Case Else
                    Return False
            End Select
            Dim found = b IsNot Nothing
            If found AndAlso op.Name.LocalName <> "bill" Then b.@paid = arg("reference")
            Dim r = <return><access>true</access><status><%= found.ToString().ToLower() %></status>
                        <subscriber><%= If(b Is Nothing, "0", b.@subscriber) %></subscriber><amount><%= If(b Is Nothing, "0", b.@amount) %></amount></return>
            If op.Name.LocalName = "bill" Then r.Add(<billId><%= If(b?.@billId, "0") %></billId>, <paymentId><%= If(b?.@paymentId, "0") %></paymentId>, <period><%= If(b?.@period, "0") %></period>)
            ' Mono's client reads the reply as literal XML, with the result and its fields in the wrapper's namespace.
            For Each e In r.DescendantsAndSelf() : e.Name = Ns + e.Name.LocalName : Next
            Reply(ctx, Soap(New XElement(Ns + (op.Name.LocalName & "Response"), r).ToString()))
            Return True
        End Function
    End Class
End Namespace
