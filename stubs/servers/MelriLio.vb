' STAND-IN for the MelriLio hospital web service (SOAP 1.1, namespace tempuri.org) that MelriLioModule
' calls: the paraclinic, inventory and insurer lists, the four lists of receptions awaiting payment and
' their AddPayment operations. It answers from an in-memory store seeded from data/melrilio.xml; a
' payment marks the reception paid. It is not the real service.
Imports System.Data
Imports System.Xml

Namespace StandIn
    Public Class MelriLio
        Implements IBackend
        Private Const Ns As String = "http://tempuri.org/"
        Private ReadOnly Store As XElement = Http.Seed("melrilio.xml")
        Private Paid As Integer

        ' The reception columns every list has; the rows' other attributes add theirs (null where a row lacks one).
        Private Shared ReadOnly ReceptionColumns As String() = {"Receptions.ID", "Person_Info.FirstName", "Person_Info.LastName",
            "Person_Info.Age", "Person_Info.Gender", "Receptions.Reception_Date", "Receptions.Time", "PayBills.PayAmount",
            "NonSubCost", "PureCost", "FreeCost"}

        Public Function Handle(ctx As HttpListenerContext, body As String) As Boolean Implements IBackend.Handle
            Dim op = Http.SoapOperation(body)
            If op Is Nothing OrElse op.Name.NamespaceName <> Ns Then Return False
            Dim arg = Function(n As String) CStr(op.Element(XName.Get(n, Ns)))
            Dim name = op.Name.LocalName
            Select Case name
                Case "CashLessListFullParaclinic"
                    ReplyTable(ctx, name, Table(Store.Elements("Paraclinic"), "ID", "Topic"))
                Case "CashLessListFullInventory"
                    ReplyTable(ctx, name, Table(Store.Elements("Inventory"), "Inventory.ID", "Set_Inventory.Topic"))
                Case "CashLessListFullInsurace"
                    ReplyTable(ctx, name, Table(Store.Elements("Insurer"), "InsComp.ID", "Person_Info.Topic"))
                Case "CashLessReleaseListFull", "CashLessAdvanceListFull", "CashLessPatientManagementListFull", "CashLessDrugInventoryListFull"
                    Dim kind = name.Substring(8, name.Length - 16)
                    Dim place = If(arg("ParaclinicChildID"), arg("InventoryID"))
                    Dim rows = Store.Elements("Reception").Where(Function(r) r.@Kind = kind AndAlso CLng(r.Attribute("PayBills.PayAmount")) > 0 AndAlso
                        (place Is Nothing OrElse r.@Place = place) AndAlso InRange(r.Attribute("Receptions.Reception_Date"), arg("FromDate"), arg("ToDate")))
                    Dim columns = ReceptionColumns.Union(rows.SelectMany(Function(r) r.Attributes().Select(Function(a) a.Name.LocalName))).Except({"Kind", "Place"})
                    ReplyTable(ctx, name, Table(rows, columns.ToArray()))
                Case "CashLessReleaseAddPayment", "CashLessAdvanceAddPayment", "CashLessPatientManagementAddPayment", "CashLessDrugInventoryAddPayment"
                    Dim kind = name.Substring(8, name.Length - 18)
                    Dim r = Store.Elements("Reception").FirstOrDefault(Function(x) x.@Kind = kind AndAlso x.Attribute("Receptions.ID").Value = arg("ReceptionCode"))
                    If r Is Nothing OrElse CLng(r.Attribute("PayBills.PayAmount")) = 0 Then
                        Http.Reply(ctx, Http.Soap("<s:Fault><faultcode>s:Client</faultcode><faultstring>no unpaid reception " & arg("ReceptionCode") & "</faultstring></s:Fault>"), status:=500)
                    ElseIf CLng(r.Attribute("PayBills.PayAmount")) <> CLng(arg("PaymentRate")) Then
                        Http.Reply(ctx, Http.Soap("<s:Fault><faultcode>s:Client</faultcode><faultstring>amount is " & r.Attribute("PayBills.PayAmount").Value & "</faultstring></s:Fault>"), status:=500)
                    Else
                        Paid += 1
                        r.SetAttributeValue("PayBills.PayAmount", 0)
                        r.Add(New XElement("Payment", New XAttribute("No", Paid), New XAttribute("Card", If(arg("CardNumber"), "")), New XAttribute("User", If(arg("UserCode"), "")), New XAttribute("Inquiry", If(arg("InquiryCode"), ""))))
                        Http.Reply(ctx, Http.Soap(New XElement(XName.Get(name & "Response", Ns), New XElement(XName.Get(name & "Result", Ns), Paid)).ToString()))
                    End If
                Case Else
                    Return False
            End Select
            Return True
        End Function

        Private Shared Function InRange(value As XAttribute, fromDate As String, toDate As String) As Boolean
            Dim d = CLng(value)
            Return d >= CLng(fromDate) AndAlso d <= CLng(toDate)
        End Function

        ''' <summary>A table of string columns, each row from the attributes of one element.</summary>
        Private Shared Function Table(rows As IEnumerable(Of XElement), ParamArray columns As String()) As DataTable
            Dim dt As New DataTable("Table")
            For Each c In columns
                dt.Columns.Add(c)
            Next
            For Each r In rows
                dt.Rows.Add(columns.Select(Function(c) CObj(If(CStr(r.Attribute(c)), DBNull.Value))).ToArray())
            Next
            Return dt
        End Function

        ''' <summary>The DataTable as an ASMX service writes it: schema, then diffgram (whose DocumentElement has no namespace).</summary>
        Private Shared Sub ReplyTable(ctx As HttpListenerContext, op As String, dt As DataTable)
            Dim sb As New Text.StringBuilder
            Using w = XmlWriter.Create(sb, New XmlWriterSettings With {.OmitXmlDeclaration = True})
                w.WriteStartElement(op & "Response", Ns)
                w.WriteStartElement(op & "Result", Ns)
                CType(dt, Serialization.IXmlSerializable).WriteXml(w)
                w.WriteEndElement()
                w.WriteEndElement()
            End Using
            Http.Reply(ctx, Http.Soap(sb.ToString()))
        End Sub
    End Class
End Namespace
