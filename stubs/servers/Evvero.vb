' STAND-IN for the Evvero hospital services that EvveroModule calls: the WCF services General
' (GetLocationList), Payment (GetPatientListForPayment, RecordPayment) and Patient (the patient lookups
' by patient ID, national code and encounter ID), all SOAP 1.1 in namespace tempuri.org with data
' contracts of namespace Business, and the hand-built GetParaclinicList request of namespace
' bimaservice. It answers from an in-memory store seeded from data/evvero.xml; a payment clears the
' encounter's remaining amount; the patient list's blanked request gets an empty envelope. It is not the real service.
Namespace StandIn
    ''' <summary>
    ''' Handle picks the reply by the SOAP body's operation, using its namespace and local name, and
    ''' returns False for anything it does not serve. RecordPayment is the only case that changes
    ''' Store: it accepts a payment only for an encounter of the named patient whose Mandeh is
    ''' nonzero and equals Price. It then zeroes Mandeh, adds a Payment element and answers with the
    ''' running count Paid as ResultID.
    ''' </summary>
    Public Class Evvero
        Implements IBackend
        Private Shared ReadOnly T As XNamespace = "http://tempuri.org/"
        Private Shared ReadOnly B As XNamespace = "http://schemas.datacontract.org/2004/07/Business"
        Private Shared ReadOnly I As XNamespace = "http://www.w3.org/2001/XMLSchema-instance"
        Private ReadOnly Store As XElement = Http.Seed("evvero.xml")
        Private Paid As Integer

        Public Function Handle(ctx As HttpListenerContext, body As String) As Boolean Implements IBackend.Handle
            Dim op = Http.SoapOperation(body)
            ' The patient list's hand-built request (URL suffix, body and SOAPAction blanked in the source) names no
            ' operation: at the service address it gets an empty envelope, so the list goes on to GetPatientListForPayment.
            If op Is Nothing AndAlso ctx.Request.Url.AbsolutePath = "/" AndAlso body.Contains("Envelope") Then
                Http.Reply(ctx, Http.Soap(""))
                Return True
            End If
            If op Is Nothing Then Return False
            Dim arg = Function(n As String) CStr(op.Elements().FirstOrDefault(Function(e) e.Name.LocalName = n))
            Dim name = op.Name.LocalName
            Dim content As Object
            If op.Name.NamespaceName = "bimaservice" AndAlso name = "GetParaclinicList" Then
                content = Store.Elements("Location").Select(Function(l) New XElement(B + "ParaclinicObject",
                    New XElement(B + "Description", l.@Description), New XElement(B + "ID", l.@LocationID), New XElement(B + "Topic", l.@Name)))
                Http.Reply(ctx, Reply(name, "bimaservice", content))
                Return True
            End If
            If op.Name.Namespace <> T Then Return False
            Select Case name
                Case "GetLocationList"
                    content = New XElement(B + "ListLocationObject", Store.Elements("Location").Select(Function(l) New XElement(B + "LocationObject",
                        New XElement(B + "Description", l.@Description), New XElement(B + "LocationID", l.@LocationID),
                        New XElement(B + "Name", l.@Name), New XElement(B + "PosAccountNo", l.@PosAccountNo))))
                Case "GetPatientListForPayment"
                    content = New XElement(B + "ListEncountersPatient", Encounters().Where(Function(e) e.@LocationID = arg("locationID") AndAlso
                        CLng(e.@StartDate) >= CLng(arg("StartDate")) AndAlso CLng(e.@StartDate) <= CLng(arg("EndDate"))).Select(Function(e) New XElement(B + "PaymentPatientObject",
                        New XElement(B + "EncounterID", e.@EncounterID), New XElement(B + "FirstName", e.Parent.@FirstName), New XElement(B + "Invoice", e.@Mandeh),
                        New XElement(B + "LastName", e.Parent.@LastName), New XElement(B + "PatientID", e.Parent.@PatientID))))
                Case "GetPatientEncountersByPatientID"
                    content = PatientInfo(Store.Elements("Patient").FirstOrDefault(Function(p) p.@PatientID = arg("PatientID")))
                Case "GetPatientInfoByNationalCode"
                    content = PatientInfo(Store.Elements("Patient").FirstOrDefault(Function(p) p.@NationalCode = arg("NationalCode")))
                Case "GetPatientInfoByEncounterID"
                    content = PatientInfo(Encounters().FirstOrDefault(Function(e) e.@EncounterID = arg("EncounterID"))?.Parent)
                Case "RecordPayment"
                    Dim p = op.Elements().First()
                    Dim field = Function(n As String) CStr(p.Element(B + n))
                    Dim e = Encounters().FirstOrDefault(Function(x) x.@EncounterID = field("ReceptionCode") AndAlso x.Parent.@PatientID = field("PatientCode"))
                    If e Is Nothing OrElse CDec(e.@Mandeh) = 0 Then
                        content = Result(-1, "no unpaid encounter " & field("ReceptionCode"))
                    ElseIf CDec(e.@Mandeh) <> CDec(field("Price")) Then
                        content = Result(-1, "amount is " & e.@Mandeh)
                    Else
                        Paid += 1
                        e.SetAttributeValue("Mandeh", 0)
                        e.Add(New XElement("Payment", New XAttribute("No", Paid), New XAttribute("Reference", If(field("ReferenceCode"), "")), New XAttribute("Amount", field("ActualPrice"))))
                        content = Result(Paid, "OK")
                    End If
                Case Else
                    Return False
            End Select
            Http.Reply(ctx, Reply(name, T.NamespaceName, content))
            Return True
        End Function

        Private Function Encounters() As IEnumerable(Of XElement)
            Return Store.Elements("Patient").Elements("Encounter")
        End Function

        ''' <summary>A PatientInfoObject, members in the order of their names, or only ResObject when there is no patient.</summary>
        Private Shared Function PatientInfo(p As XElement) As Object
            If p Is Nothing Then Return New XElement(B + "ResObject", Result(-1, "patient not found"))
            Return {New XElement(B + "Age", p.@Age),
                New XElement(B + "EncounterInfoObject", p.Elements("Encounter").Select(Function(e) New XElement(B + "EncounterInfoObject",
                    New XElement(B + "EncounterID", e.@EncounterID), New XElement(B + "InsurerAmount", e.@InsurerAmount), New XElement(B + "InsurerName", e.@InsurerName),
                    New XElement(B + "LocationID", e.@LocationID), New XElement(B + "Mandeh", e.@Mandeh), New XElement(B + "PatientAmount", e.@PatientAmount),
                    New XElement(B + "ShamsiStartDate", e.@ShamsiStartDate), New XElement(B + "TotalAmount", e.@TotalAmount), New XElement(B + "WardName", e.@WardName)))),
                New XElement(B + "FirstName", p.@FirstName), New XElement(B + "LastName", p.@LastName), New XElement(B + "Mobile", p.@Mobile),
                New XElement(B + "NationalCode", p.@NationalCode), New XElement(B + "PatientID", p.@PatientID)}
        End Function

        Private Shared Function Result(id As Integer, message As String) As Object
            Return {New XElement(B + "ResultID", id), New XElement(B + "ResultMessage", message)}
        End Function

        Private Shared Function Reply(op As String, ns As XNamespace, content As Object) As String
            Return Http.Soap(New XElement(ns + (op & "Response"), New XElement(ns + (op & "Result"),
                New XAttribute(XNamespace.Xmlns + "a", B), New XAttribute(XNamespace.Xmlns + "i", I), content)).ToString(SaveOptions.DisableFormatting))
        End Function
    End Class
End Namespace
