' Handles a patient's price approval by turning the patient's chosen items into a total, a
' per-account amount split and a summary message, then either hands the patient to a background
' thread or fills in and shows the bill payment page. When nothing is selected, only the first
' item is used, except in the French and German branch. Window-level state shared with the rest of
' the partial class steers the work: PriceAutoPOS decides whether rates are pooled per configured
' POS account or listed per patient account, and LCID picks the branch. PaidPatient,
' RunningComponent and LastPatient record what is being paid. The summary message is shown before
' the final branch is chosen.
Imports System.Threading

Namespace Brirezo
Partial Public Class MainWindow
    Inherits System.Windows.Window


#Region "CBfunc"
    ''' <summary>
    ''' A new PayBillPage is built on every call, so IBANS, Amounts and PurchaseIDs from an earlier
    ''' payment cannot carry over. CardPlusErrorPayZero is cleared before any work starts.
    ''' </summary>
    Private Sub theAcceptPricePage_ApproveDown_Patient(ByVal curPatient As MelriLioModule.Patient) Handles theAcceptPricePage.ApproveDown_Patient
        Try
            CardPlusErrorPayZero = False
            thePayBillPage = New PayBillPage()

            ' TotalAmount sums the ENDRates of the items taken. Despite its name, posIBANS holds
            ' amounts, one per entry of PosIBANList and in the same order.
            Dim TotalAmount As Int64 = 0
            Dim posIBANS As New List(Of Int64)
            Dim ENDAmounts() As Long
            ' ENDAmounts gets one slot per PriceAutoPOS entry so item rates can be pooled by
            ' matching account. For example, with PriceAutoPOS = {A, B} and two items on A at 500
            ' and 300, it ends as {800, 0}. When PriceAutoPOS is empty, the array stays Nothing
            ' and the per-account lists become the source of Amounts.
            If PriceAutoPOS IsNot Nothing AndAlso PriceAutoPOS.Count > 0 Then
                ReDim ENDAmounts(PriceAutoPOS.Count - 1)
                For i As Integer = 0 To PriceAutoPOS.Count - 1 Step 1
                    ENDAmounts(i) = 0
                Next
            Else
                thePayBillPage.Amounts = Nothing
            End If
            Dim tmpm02 As Integer = 0
            tmpm02 += 10

            Dim PosIBANList As New List(Of String)
            Dim lDoctorName As New List(Of String)

            ' The string gains a parenthesised part per item and is used only for the message
            ' shown after the totals are known.
            Dim titleInvoice As String = sellanexLang.General_InvoiceNumber

            ' With no selection, only index 0 (Indx2) of the patient's parallel lists is examined,
            ' except in the French and German branch below, which walks every account.
            If curPatient.SelectedItems Is Nothing OrElse curPatient.SelectedItems.Count = 0 Then

                thePayBillPage.IBANS = Nothing
                thePayBillPage.Amounts = Nothing

                thePayBillPage.PurchaseIDs = Nothing
                tmpm02 += 1
                ' Without any account numbers, the summary notes the gap and the total falls back
                ' to curPatient.Amount instead of a sum of rates.
                If curPatient.PosAccountNos IsNot Nothing AndAlso curPatient.PosAccountNos.Count > 0 Then
                    Dim Indx2 As Integer = 0

                    If curPatient.ParaclinicNames IsNot Nothing AndAlso curPatient.ParaclinicNames.Count > 0 Then
                        titleInvoice &= "(" & curPatient.ParaclinicNames(Indx2) & ")"
                    End If
                    If curPatient.ParaclinicCodes IsNot Nothing AndAlso curPatient.ParaclinicCodes.Count > 0 Then
                        titleInvoice &= "(" & curPatient.ParaclinicCodes(Indx2) & ")"
                    End If

                    ' The first item's rate is counted before its account is checked, so it is in
                    ' the total even when the account is blank.
                    TotalAmount += curPatient.ENDRates(Indx2)

                    tmpm02 += 1
                    ' An account counts only when it is non-blank after removing spaces.
                    If curPatient.PosAccountNos IsNot Nothing AndAlso curPatient.PosAccountNos.Count > Indx2 AndAlso curPatient.PosAccountNos(Indx2) IsNot Nothing AndAlso curPatient.PosAccountNos(Indx2).Replace(" ", "") <> "" Then
                        ' Direct-account path: no PriceAutoPOS is configured and the account is
                        ' longer than 16 characters. Anything else goes to the pooled path below.
                        If (PriceAutoPOS Is Nothing OrElse PriceAutoPOS.Count = 0) AndAlso curPatient.PosAccountNos(Indx2).Length > 16 Then

                            ' Resetting TotalAmount undoes the rate already added for index 0, so
                            ' it is not counted twice. For rates {100, 200}, the total is 100
                            ' before the reset and 300 after the loop.
                            If LCID = FRA_CID Or LCID = Aleman_CID Then
                                TotalAmount = 0
                                For i As Integer = 0 To curPatient.PosAccountNos.Count - 1 Step 1
                                    ' The prefix is added only when missing, so running this again
                                    ' does not double it. The account is zero-padded to 23 digits. The
                                    ' change is written back into the patient's own list.
                                    If Not curPatient.PosAccountNos(i).Contains("IR") Then
                                        curPatient.PosAccountNos(i) = "IR" & curPatient.PosAccountNos(i).PadLeft(23, "0"c)
                                    End If

                                    ' Purchase IDs are collected only when their list is as long
                                    ' as the account list, so lDoctorName stays aligned by index
                                    ' with PosIBANList.
                                    If curPatient.PurchaseIDs IsNot Nothing AndAlso curPatient.PurchaseIDs.Count = curPatient.PosAccountNos.Count Then
                                        lDoctorName.Add(curPatient.PurchaseIDs(i))
                                    End If

                                    PosIBANList.Add(curPatient.PosAccountNos(i))
                                    posIBANS.Add(curPatient.ENDRates(i))
                                    TotalAmount += curPatient.ENDRates(i)
                                Next
                            Else
                                ' In other locales, only the first account and its rate are
                                ' listed.
                                If curPatient.PurchaseIDs IsNot Nothing AndAlso curPatient.PurchaseIDs.Count = curPatient.PosAccountNos.Count Then
                                    lDoctorName.Add(curPatient.PurchaseIDs(Indx2))
                                End If

                                PosIBANList.Add(curPatient.PosAccountNos(Indx2))
                                posIBANS.Add(curPatient.ENDRates(Indx2))
                            End If

                        Else

                            ' Pooled path: every PriceAutoPOS entry equal to the account adds the
                            ' rate to its slot and appends "+". Matching is exact string equality,
                            ' so a non-matching account adds to no slot while TotalAmount still
                            ' includes the rate.
                            titleInvoice &= If(curPatient.PosAccountNos(Indx2) Is Nothing, "", curPatient.PosAccountNos(Indx2)) & ")"
                            For i As Integer = 0 To PriceAutoPOS.Count - 1 Step 1
                                If curPatient.PosAccountNos(Indx2) = PriceAutoPOS(i) Then
                                    titleInvoice &= "+"
                                    ENDAmounts(i) += curPatient.ENDRates(Indx2)
                                End If

                            Next

                        End If
                    End If
                Else
                    titleInvoice &= "IBAN is empty)"
                    TotalAmount = curPatient.Amount
                End If

                tmpm02 += 1
            Else
                tmpm02 += 1
                ' SelectedItems hold indexes into the patient's parallel lists (PosAccountNos,
                ' ENDRates, ParaclinicNames, PurchaseIDs). Each selected rate is added to the
                ' total whether or not its account is valid.
                For iCnt As Integer = 0 To curPatient.SelectedItems.Count - 1 Step 1
                    Dim ParacinicIndex As Integer = CInt(curPatient.SelectedItems(iCnt))
                    titleInvoice &= If(curPatient.PosAccountNos IsNot Nothing AndAlso curPatient.PosAccountNos.Count > ParacinicIndex AndAlso curPatient.PosAccountNos(ParacinicIndex) IsNot Nothing AndAlso curPatient.PosAccountNos(ParacinicIndex).Replace(" ", "") <> "", curPatient.PosAccountNos(ParacinicIndex), "") & ")"
                    TotalAmount += curPatient.ENDRates(ParacinicIndex)
                    If curPatient.PosAccountNos IsNot Nothing AndAlso curPatient.PosAccountNos.Count > ParacinicIndex AndAlso curPatient.PosAccountNos(ParacinicIndex) IsNot Nothing AndAlso curPatient.PosAccountNos(ParacinicIndex).Replace(" ", "") <> "" Then
                        ' Same direct-versus-pooled test as in the unselected case, but here the
                        ' prefixing applies in every locale and gives one entry per selected item.
                        If (PriceAutoPOS Is Nothing OrElse PriceAutoPOS.Count = 0) AndAlso curPatient.PosAccountNos(ParacinicIndex).Length > 16 Then

                            If Not curPatient.PosAccountNos(ParacinicIndex).Contains("IR") Then
                                curPatient.PosAccountNos(ParacinicIndex) = "IR" & curPatient.PosAccountNos(ParacinicIndex).PadLeft(23, "0"c)
                            End If
                            PosIBANList.Add(curPatient.PosAccountNos(ParacinicIndex))
                            posIBANS.Add(curPatient.ENDRates(ParacinicIndex))
                            ' The same length check as above keeps purchase IDs aligned with the
                            ' account list.
                            If curPatient.PurchaseIDs IsNot Nothing AndAlso curPatient.PurchaseIDs.Count = curPatient.PosAccountNos.Count Then
                                lDoctorName.Add(curPatient.PurchaseIDs(ParacinicIndex))
                            End If
                        Else

                            ' In the pooled path, the item's name joins the summary before its
                            ' rate is matched against PriceAutoPOS.
                            titleInvoice &= "&nbsp;" & curPatient.ParaclinicNames(ParacinicIndex) & ")"
                            For iCnt2 As Integer = 0 To PriceAutoPOS.Count - 1 Step 1
                                If curPatient.PosAccountNos(ParacinicIndex) = PriceAutoPOS(iCnt2) Then

                                    titleInvoice &= "+"
                                    ENDAmounts(iCnt2) += curPatient.ENDRates(ParacinicIndex)
                                End If

                            Next


                        End If
                    End If

                Next
            End If

            tmpm02 += 10
            titleInvoice &= sellanexLang.General_InvoiceAmount & TotalAmount & "$"

            thePayBillPage.TAmount = TotalAmount
            ' Amounts come from the pooled ENDAmounts whenever that array exists, even if every
            ' slot is 0. Otherwise they come from the per-account list, and otherwise nothing is
            ' passed.
            If ENDAmounts IsNot Nothing AndAlso ENDAmounts.Length > 0 Then
                titleInvoice &= sellanexLang.General_ENDAmountDivision & String.Join("-", ENDAmounts) & "$"
                thePayBillPage.Amounts = ENDAmounts
            ElseIf posIBANS IsNot Nothing AndAlso posIBANS.Count > 0 Then
                titleInvoice &= sellanexLang.General_ENDAmountDivision & String.Join("-", posIBANS) & "$"
                titleInvoice &= sellanexLang.converter_to_iban & String.Join("-", PosIBANList) & "$"
                If lDoctorName IsNot Nothing AndAlso lDoctorName.Count > 0 Then
                    titleInvoice &= sellanexLang.General_ReceiptNum & String.Join("-", lDoctorName) & "$"
                End If

                thePayBillPage.Amounts = posIBANS.ToArray
                If PosIBANList.Count = 0 Then
                    thePayBillPage.IBANS = Nothing
                Else
                    thePayBillPage.IBANS = PosIBANList.ToArray
                End If

                ' An empty purchase-ID list is passed as Nothing rather than as an empty array.
                If lDoctorName IsNot Nothing AndAlso lDoctorName.Count = 0 Then
                    thePayBillPage.PurchaseIDs = Nothing
                Else
                    thePayBillPage.PurchaseIDs = lDoctorName.ToArray
                End If
            Else
                thePayBillPage.IBANS = Nothing
                thePayBillPage.Amounts = Nothing
                thePayBillPage.PurchaseIDs = Nothing
            End If
            tmpm02 += 10
            ' The summary appears before any payment branch, so the cashier sees the computed
            ' total and split first.
            MsgShow(sellanexLang.General_InvoiceNumber & titleInvoice, False, MsgBoxStyle.Exclamation, "", 0)

            ' Branch order matters. A zero total in the Hindi locale always takes this first
            ' branch, even when BMO_USESHETAB_PCPOS is 2. Only a non-zero total reaches the second
            ' branch.
            If thePayBillPage.TAmount = 0 AndAlso LCID = Hindi_CID Then
                curPatient.Raise = True
                curPatient.GetPrintData = True
                HintGrid.Visibility = Windows.Visibility.Visible
                ' ThreadActive is set and da_Finished cleared before da1_Completed is called
                ' directly and before the worker thread starts.
                ThreadActive = True
                da_Finished = False
                da1_Completed(Nothing, Nothing)
                ' The patient is passed as the thread's start argument, with Raise and
                ' GetPrintData already set.
                Dim payThread As Thread = New Thread(AddressOf MS.updateThPayFactor)
                payThread.Start(curPatient)
            ElseIf LCID = Hindi_CID AndAlso BMO_USESHETAB_PCPOS = 2 AndAlso BMO_TIMEDELAY = 0D Then
                HintGrid.Visibility = Windows.Visibility.Visible
                ThreadActive = True
                da_Finished = False
                da1_Completed(Nothing, Nothing)
                curPatient.Raise = True
                Dim payThread As Thread = New Thread(AddressOf MS.updateShetabTalsarel)
                payThread.Start(curPatient)
            ElseIf thePayBillPage.TAmount = 0 AndAlso LCID = ENU_CID Then
                curPatient.Raise = True
                curPatient.GetPrintData = True
                HintGrid.Visibility = Windows.Visibility.Visible
                ThreadActive = True
                da_Finished = False
                da1_Completed(Nothing, Nothing)

                Dim payThread As Thread = New Thread(AddressOf TH.RunGardaBexModule)
                payThread.Start(curPatient)
            Else
                ' In the remaining cases, a zero total only shows the no-invoice message, and the
                ' bill page is not opened.
                If thePayBillPage.TAmount = 0 Then
                    MsgShow(sellanexLang.General_NoInvoice, True, MsgBoxStyle.Exclamation, "", 0)
                Else
                    ' LastPatient receives the selection being paid.
                    LastPatient.SelectedItems = curPatient.SelectedItems
                    ' TestMode overrides the amount after the summary and the branch choice. The
                    ' message therefore shows the real total while the page is given 2000.
                    If TestMode Then
                        thePayBillPage.TAmount = 2000
                    End If
                    ' ReceptionCode is the default inquiry code. The exe_CID case, the Hindi case
                    ' with BMO_USESHETAB_PCPOS = 2 and the france_cid case replace it below.
                    thePayBillPage.Inquirycode = curPatient.ReceptionCode

                    ' Each locale sets titles and values for the page's invoice lines. The
                    ' english, FRA and Aleman cases are identical. In france_cid and Case Else,
                    ' FullName is not assigned and keeps whatever the new PayBillPage holds.
                    Select Case LCID
                        Case ENU_CID
                            thePayBillPage.FullName = curPatient.FirstName & " " & curPatient.LastName
                            thePayBillPage.TitleInvoiceNum = {sellanexLang.General_InvoiceNumber, sellanexLang.General_InvoiceNumbercashier, curPatient.ParaclinicName}
                            thePayBillPage.InvoiceNum = {curPatient.ReceptionCode, curPatient.FirstName & " " & curPatient.LastName, curPatient.ParaclinicCode}
                        Case FRA_CID
                            thePayBillPage.FullName = curPatient.FirstName & " " & curPatient.LastName
                            thePayBillPage.TitleInvoiceNum = {sellanexLang.General_InvoiceNumber, sellanexLang.General_InvoiceNumbercashier, curPatient.ParaclinicName}
                            thePayBillPage.InvoiceNum = {curPatient.ReceptionCode, curPatient.FirstName & " " & curPatient.LastName, curPatient.ParaclinicCode}
                        Case Aleman_CID
                            thePayBillPage.FullName = curPatient.FirstName & " " & curPatient.LastName
                            thePayBillPage.TitleInvoiceNum = {sellanexLang.General_InvoiceNumber, sellanexLang.General_InvoiceNumbercashier, curPatient.ParaclinicName}
                            thePayBillPage.InvoiceNum = {curPatient.ReceptionCode, curPatient.FirstName & " " & curPatient.LastName, curPatient.ParaclinicCode}
                        Case exe_CID
                            thePayBillPage.Inquirycode = curPatient.PatientCode
                            thePayBillPage.FullName = curPatient.FirstName & " " & curPatient.LastName
                            thePayBillPage.TitleInvoiceNum = {sellanexLang.General_InvoiceNumber, sellanexLang.General_InvoiceNumbercashier}
                            thePayBillPage.InvoiceNum = {curPatient.PatientCode, curPatient.FirstName & " " & curPatient.LastName, curPatient.ParaclinicCode}
                        Case Hindi_CID
                            ' In the Hindi locale, ReturnIma is made visible. BMO_USESHETAB_PCPOS
                            ' then picks the lines: with 2, the schedule code serves as both
                            ' inquiry code and first invoice value. With 3, a single line shows
                            ' the paraclinic name.
                            ReturnIma.Visibility = Windows.Visibility.Visible
                            thePayBillPage.FullName = curPatient.FirstName & " " & curPatient.LastName
                            thePayBillPage.TitleInvoiceNum = {sellanexLang.General_InvoiceNumber, sellanexLang.General_InvoiceNumbercashier}
                            If BMO_USESHETAB_PCPOS = 2 Then
                                thePayBillPage.Inquirycode = curPatient.ScheduleCode
                                thePayBillPage.InvoiceNum = {curPatient.ScheduleCode, curPatient.FirstName & " " & curPatient.LastName}
                            Else
                                If BMO_USESHETAB_PCPOS = 3 Then
                                    thePayBillPage.TitleInvoiceNum = {sellanexLang.whencashout}
                                    thePayBillPage.InvoiceNum = {curPatient.ParaclinicName}
                                Else
                                    thePayBillPage.InvoiceNum = {curPatient.ReceptionCode, curPatient.FirstName & " " & curPatient.LastName}
                                End If
                            End If
                        Case france_cid
                            thePayBillPage.Inquirycode = curPatient.Inquirycode
                            thePayBillPage.TitleInvoiceNum = {sellanexLang.General_InvoiceNumber, sellanexLang.General_InvoiceNumbercashier, sellanexLang.InquiryCodeTitle}
                            thePayBillPage.InvoiceNum = {curPatient.ReceptionCode, curPatient.FirstName & " " & curPatient.LastName, curPatient.Inquirycode}
                        Case Else
                            thePayBillPage.TitleInvoiceNum = {sellanexLang.General_InvoiceNumber, sellanexLang.General_InvoiceNumbercashier}
                            thePayBillPage.InvoiceNum = {curPatient.ReceptionCode, curPatient.FirstName & " " & curPatient.LastName}
                    End Select


                    ' The bill page is recorded as the last page before the transition starts, and
                    ' the patient as the one the POS result is paid for.
                    PaidPatient = curPatient
                    RunningComponent = ComponentName.thePayBillPage
                    ' ResetIma is hidden while the bill page is the running component.
                    ResetIma.Visibility = Windows.Visibility.Hidden

                    Transitioner.ShowPage(thePayBillPage)
                End If
            End If
        Catch ex As Exception
            ' Any failure above lands here with the line reported by ErrorLogger.GetErrorLine. If it
            ' happens before ShowPage, the bill page is not shown.
            MsgShow(sellanexLang.General_InvoiceNumber & ex.Message, True, MsgBoxStyle.Exclamation, "", CInt(ErrorLogger.GetErrorLine(ex, 0, "")))
        End Try

    End Sub
#End Region

End Class
End Namespace
