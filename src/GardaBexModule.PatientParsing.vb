' Turns a JSON fragment into one MelriLioModule.Patient by reading a single delimited text blob
' from it. The blob is split into records, then into "Key:Value" fields. Each field goes into a
' patient member by matching its key. Most scalar members keep the last value seen. The rate
' members are combined with +=, and some keys append to lists. One key kind also writes terminal
' and merchant codes into GlobalParameters, which is state shared outside the returned patient.
Imports System.Xml
Imports Newtonsoft.Json

Namespace Brirezo
Partial Public Class GardaBexModule
    ''' <summary>
    ''' The function has no declared return type, so callers receive the patient as Object.
    ''' </summary>
    Public Shared Function Test_GetData(ByVal jsonString As String)
        Dim aA As MelriLioModule.Patient
        aA = Nothing
        ' These lists start empty. The loop below fills only ENDRates, PurchaseIDs and
        ' PosAccountNos among them.
        aA.ReceptionCodes = New List(Of String)
        aA.ParaclinicReceptionCodes = New List(Of String)
        aA.Doctors = New List(Of String)
        aA.ReceptionDates = New List(Of String)
        aA.ParaclinicNames = New List(Of String)
        aA.PatientRates = New List(Of Long)
        aA.ENDRates = New List(Of Long)
        aA.PurchaseIDs = New List(Of String)
        aA.PosAccountNos = New List(Of String)
        ' Wrapping the fragment in a NewDataSet object gives DeserializeXmlNode the single root
        ' element it requires.
        Dim jsonStringDeserializer = "{""NewDataSet"":{" & jsonString & "}}"
        Dim xdoc As XmlDocument = JsonConvert.DeserializeXmlNode(jsonStringDeserializer)
        ' Takes the text under the first child of the root, so only the first property of the
        ' fragment is parsed.
        Dim data = xdoc.ChildNodes(0).ChildNodes(0).ChildNodes(0).InnerText
        Dim datas = data.Split(New String() {"@@@@@@@@@@@"}, StringSplitOptions.RemoveEmptyEntries)
        aA.InsuranceNames = New List(Of String)
        aA.InsuranceCodes = New List(Of String)
        ' Records are processed in order, so a scalar key repeated in a later record overwrites
        ' the earlier value.
        For i = 0 To datas.Length - 1
            Dim ac = datas(i).Split(New String() {"############"}, StringSplitOptions.RemoveEmptyEntries)
            For j = 0 To ac.Length - 1
                ac(j) = ac(j).Replace("¡", "")
                ' Keys match by substring and the first matching branch wins, so the branch order
                ' decides where a field lands.
                If ac(j).Split(":")(0).Contains("ReceptionCodes") Then
                    aA.ReceptionCode = ac(j).Split(":")(1).Replace("¦", "").Replace(";", "")
                ElseIf ac(j).Split(":")(0).Contains("PatientCode") Then
                    aA.PatientCode = ac(j).Split(":")(1)
                ElseIf ac(j).Split(":")(0).Contains("GuiltCode") Then
                ElseIf ac(j).Split(":")(0).Contains("FirstName") Then
                    aA.FirstName = ac(j).Split(":")(1)
                ElseIf ac(j).Split(":")(0).Contains("LastName") Then
                    aA.LastName = ac(j).Split(":")(1)
                ElseIf ac(j).Split(":")(0).Contains("PaymentableServiceDescription") Then
                    aA.ServiceDescription = ac(j).Split(":")(1)
                ElseIf ac(j).Split(":")(0).Contains("ReceptionDate") Then
                    ' The value is cut at the first colon and then at the first space, which drops
                    ' any time part that follows a date.
                    aA.ReceptionDate = ac(j).Split(":")(1).Split(" ")(0)
                ElseIf ac(j).Split(":")(0).Contains("InsuranceName") Then
                    ' A three-part field has the form "Key:code:name", and the name is taken from
                    ' the third part.
                    If ac(j).Split(":").Length = 3 Then
                        aA.InsuranceSupplementaryName = ac(j).Split(":")(2)
                    Else
                        aA.InsuranceSupplementaryName = ac(j).Split(":")(1)
                    End If
                ElseIf ac(j).Split(":")(0).Contains("InsuranceSupplementaryCode") Then
                    ' The code is both stored as the current value and appended to the list.
                    aA.InsuranceCode = ac(j).Split(":")(1)
                    aA.InsuranceCodes.Add(ac(j).Split(":")(1))
                ElseIf ac(j).Split(":")(0).Contains("InsuranceSupplementaryName") Then
                    ' Here the code and the name are each stored as the current value and appended
                    ' to their lists.
                    If ac(j).Split(":").Length = 3 Then
                        aA.InsuranceName = ac(j).Split(":")(2)
                        aA.InsuranceCode = ac(j).Split(":")(1)
                        aA.InsuranceNames.Add(ac(j).Split(":")(2))
                        aA.InsuranceCodes.Add(ac(j).Split(":")(1))
                    Else
                        aA.InsuranceName = ac(j).Split(":")(1)
                        aA.InsuranceNames.Add(ac(j).Split(":")(1))
                    End If
                ElseIf ac(j).Split(":")(0).Contains("ParaclinicName") Then
                    aA.ParaclinicName = ac(j).Split(":")(1)
                ElseIf ac(j).Split(":")(0).Contains("FreeRate") Then
                    ' Uses += rather than assignment, so every occurrence of the key is combined
                    ' with the value already held.
                    aA.FreeRate += ac(j).Split(":")(1)
                ElseIf ac(j).Split(":")(0).Contains("InsuranceRate") Then
                    aA.InsuranceRate += ac(j).Split(":")(1)
                ElseIf ac(j).Split(":")(0).Contains("PatientRate") Then
                    aA.PatientRate += ac(j).Split(":")(1)
                ElseIf ac(j).Split(":")(0).Contains("DiscountRate") Then
                    aA.DiscountRate += ac(j).Split(":")(1)
                ElseIf ac(j).Split(":")(0).Contains("ENDRates") Then
                    aA.ENDRate += ac(j).Split(":")(1)
                ElseIf ac(j).Split(":")(0).Contains("ScheduleCode") AndAlso Not ac(j).Split(":")(0).Contains("ScheduleCodes") Then
                    aA.ScheduleCode = ac(j).Split(":")(1)
                    aA.ParaclinicReceptionCode = ac(j).Split(":")(1)
                ElseIf ac(j).Split(":")(0).Contains("Doctor") Then
                    aA.Doctor = ac(j).Split(":")(1)
                ElseIf ac(j).Split(":")(0).Contains("ScheduleCodes") Then
                    ' Fields containing any of these three markers hold a list of entries instead
                    ' of a fixed-width code.
                    If ac(j).Contains("321|8717") Or ac(j).Contains("321|8724") Or ac(j).Contains("321|7954") Then
                        ac(j) = ac(j).Replace("EndRate", "EndRates").Replace("¦", "")
                        Dim abc = ac(j).Replace("#", "").Replace("¥", "")
                        ' Keeps the second piece after splitting on the delimiter, and throws if
                        ' that piece does not exist.
                        Dim ads As String = abc.Split(New String() {"EndRates"}, StringSplitOptions.RemoveEmptyEntries)(1)
                        ' Entries are separated by ';' and each has the form
                        ' "purchaseId:rate:posAccount".
                        Dim acv = ads.Split(";")
                        For h = 0 To acv.Length - 1
                            ' Empty pieces, such as the one after a trailing ';', are skipped.
                            If acv(h) = "" Then
                                Continue For
                            End If
                            ' For an entry "P1:5000:A7", the lists receive 5000, "P1" and "A7",
                            ' and stay index-aligned. Fewer than three parts throws, and so does a
                            ' non-numeric rate.
                            aA.ENDRates.Add(CLng(acv(h).Split(":")(1).Replace("¡", "").Replace("¦", "").Replace(";", "")))
                            aA.PurchaseIDs.Add(acv(h).Split(":")(0).Replace("¡", "").Replace("¦", "").Replace(";", ""))
                            aA.PosAccountNos.Add(acv(h).Split(":")(2).Replace("¡", "").Replace("¦", "").Replace(";", ""))
                        Next
                    Else
                        ' The value needs at least 30 characters, split into two 15-character
                        ' purchase IDs. Substring throws if it is shorter, and CULng throws on
                        ' non-digits. These go to the shared terminal codes, not to the patient.
                        GlobalParameters.PosTerminalCode = CULng(ac(j).Split(":")(1).Replace("¡", "").Replace("¦", "").Replace(";", "").Substring(0, 15))
                        ' Characters 15 to 29 become the merchant code. A later matching field
                        ' overwrites both global codes.
                        GlobalParameters.PosMerchantCode = CULng(ac(j).Split(":")(1).Replace("¡", "").Replace("¦", "").Replace(";", "").Substring(15, 15))
                    End If
                End If
            Next
        Next
        ' Members whose keys never appeared keep their default values.
        Return aA
    End Function
End Class
End Namespace
