Imports System.Threading
Imports System.Windows.Threading

Namespace Brirezo
Partial Public Class MainWindow
    Inherits System.Windows.Window

    Private currentScreen As MainWindow.ScreenMode



#Region "Printing Receipt"
    Private Sub printReceiptByBrowser(cPatient As MelriLioModule.Patient)
        Try
            ' The template is read in the machine's ANSI code page, so a file without a byte-order
            ' mark must be saved in that encoding.
            Dim retStr As String = System.IO.File.ReadAllText(System.AppDomain.CurrentDomain.BaseDirectory & "\ReceiptHtml.html", System.Text.Encoding.Default)
            Dim tt = retStr
            tt = tt.Replace("$$trackingCode$$", cPatient.ReceptionCode)
            tt = tt.Replace("$$ParaclinicName$$", cPatient.ParaclinicName)
            tt = tt.Replace("$$ParaclinicCode$$", cPatient.ParaclinicCode)
            tt = tt.Replace("$$HospitalName$$", cPatient.HospitalName)
            ' The doctor placeholder is always blanked, whatever the patient holds.
            tt = tt.Replace("$$DrName$$", "")
            tt = tt.Replace("$$AgeType$$", cPatient.AgeType)
            tt = tt.Replace("$$Age$$", cPatient.Age)
            tt = tt.Replace("$$Sex$$", cPatient.Sex)
            tt = tt.Replace("$$ReceiptDateTime$$", cPatient.ReceptionDate)
            tt = tt.Replace("$$ReceiptTime$$", cPatient.ReceptionTime)
            tt = tt.Replace("$$Terminal$$", cPatient.PaymentData.TerminalID)
            tt = tt.Replace("$$ReferenceNum$$", cPatient.PaymentData.RRN)
            tt = tt.Replace("$$CardNumber$$", cPatient.PaymentData.CardNumber)
            tt = tt.Replace("$$Family$$", cPatient.FirstName & " " & cPatient.LastName)
            tt = tt.Replace("$$ReferenceCode$$", cPatient.ReceptionCode)
            tt = tt.Replace("$$ReceiptCodeParaclinic$$", cPatient.ParaclinicReceptionCode)
            tt = tt.Replace("$$ReceptionName$$", cPatient.ReceptionName)
            tt = tt.Replace("$$InsuranceName$$", cPatient.InsuranceName)
            tt = tt.Replace("$$InsuranceCode$$", cPatient.InsuranceCode)
            ' Insurance rates are inserted with CStr, without the "#,##0" grouping used for the
            ' amounts below.
            tt = tt.Replace("$$InsuranceRate$$", CStr(cPatient.InsuranceRate))
            tt = tt.Replace("$$InsuranceSupplementaryRate$$", CStr(cPatient.InsuranceSupplementaryRate))
            tt = tt.Replace("$$PatientRate$$", cPatient.PatientRate.ToString("#,##0"))
            tt = tt.Replace("$$PaymentRate$$", cPatient.PaymentRate.ToString("#,##0"))
            tt = tt.Replace("$$FreeRate$$", cPatient.FreeRate.ToString("#,##0"))
            tt = tt.Replace("$$DiscoundRate$$", cPatient.DiscountRate.ToString("#,##0"))
            ' The received total is the patient, insurance and supplementary shares added
            ' together. For example, 50000 + 120000 + 30000 gives "200,000".
            tt = tt.Replace("$$HasRecived$$", (cPatient.PatientRate + cPatient.InsuranceRate + cPatient.InsuranceSupplementaryRate).ToString("#,##0"))
            tt = tt.Replace("$$DebtorRate$$", cPatient.ENDRate.ToString("#,##0"))
            tt = tt.Replace("$$User$$", cPatient.CashName)
            tt = tt.Replace("$$NessRel$$", cPatient.Bastari)
            tt = tt.Replace("$$Hazine$$", CStr(cPatient.ServiceType))
            tt = tt.Replace("$$PatientCode$$", cPatient.PatientCode)
            tt = tt.Replace("$$PayType$$", cPatient.PayBillType)
            tt = tt.Replace("$$MainCode$$", cPatient.FileNo)
            tt = tt.Replace("$$OpServiceCode$$", cPatient.ServiceNo)
            tt = tt.Replace("$$ActivityType$$", cPatient.CashActivityType)
            tt = tt.Replace("$$ServiceDec$$", cPatient.ServiceDescription)
            tt = tt.Replace("$$NationalCode$$", cPatient.MelliCode)
            tt = tt.Replace("$$ScheduleCode$$", cPatient.ScheduleCode)
            tt = tt.Replace("$$InsuranceDec1$$", cPatient.BeneficiaryName)
            tt = tt.Replace("$$InsuranceDec2$$", cPatient.InsuranceSupplementaryName)
            ' The barcode div is cut from the raw template, from the first opening tag to the next
            ' closing div, and then removed from the filled text. It is found in tt only if its
            ' content held no placeholders. A template without that div leaves a single Split
            ' element, so index 1 throws and the Catch below runs.
            Dim txtBarcodeMain0 = "<div class=""BarcodeText"">" & retStr.Split(New String() {"<div class=""BarcodeText"">", "</div>"}, StringSplitOptions.None)(1) & "</div>"
            Dim txtBarcode = ""
            tt = tt.Replace(txtBarcodeMain0, txtBarcode)
            ' Using disposes the logo image once it has been turned into Base64 text.
            Using image1 As System.Drawing.Image = System.Drawing.Image.FromFile(System.AppDomain.CurrentDomain.BaseDirectory & "Logo\logojpg.jpg")
                Dim m_strBase64 As String = ImageHelper.ImageToBase64String(image1, System.Drawing.Imaging.ImageFormat.Jpeg)
                tt = tt.Replace("$$MainImage$$", m_strBase64)
            End Using
            ' This keeps the filled text with $$OP$$ still in place, so each copy is built from it
            ' rather than from the previous copy.
            Dim baseXaml = tt
            ' ReceiptCopies sets the number of copies, and zero prints nothing. Copies past the
            ' third get no new text and reprint the third copy's text.
            For j As Integer = 0 To GeneralModule.AppSettings.ReceiptCopies - 1
                If j = 0 Then
                    tt = baseXaml.Replace("$$OP$$", "")
                ElseIf j = 1 Then
                    tt = baseXaml.Replace("$$OP$$", "(درمانگاه)")
                ElseIf j = 2 Then
                    tt = baseXaml.Replace("$$OP$$", "(مالی)")
                End If
                ' A new browser is created for each copy, and PrintDocument receives that copy's
                ' document when loading completes.
                webBrowserForPrinting = New System.Windows.Forms.WebBrowser()
                RemoveHandler webBrowserForPrinting.DocumentCompleted, AddressOf PrintDocument
                AddHandler webBrowserForPrinting.DocumentCompleted, AddressOf PrintDocument
                webBrowserForPrinting.ScriptErrorsSuppressed = False
                webBrowserForPrinting.DocumentText = tt
                ' Invoking an empty action at Background priority lets the queued higher-priority
                ' dispatcher work run before the loop continues.
                System.Windows.Application.Current.Dispatcher.Invoke(DispatcherPriority.Background, New ThreadStart(Sub()
                                                                                                                   End Sub))
                ' This blocks the calling thread for one second per copy.
                Thread.Sleep(1000)
            Next
            RunningComponent = ComponentName.theRecipePage : CurProccess = CurentProccess.HintSelectPassengerTicket
            theRecipePage = New RecipePage()
            ' The tracking code shown is Res when present, otherwise ReceptionCode.
            theRecipePage.TrackingCode.Text = If(cPatient.Res Is Nothing, cPatient.ReceptionCode, cPatient.Res)
            InfoGrid.Visibility = System.Windows.Visibility.Hidden
            transitioner.ShowPage(theRecipePage)
        Catch ex As Exception
            ' Any failure skips the recipe page steps above and only reports the message, with the
            ' line taken from ErrorLogger.
            MsgShow(" error in printing is " & ex.Message, True, MsgBoxStyle.Exclamation, "", CInt(ErrorLogger.GetErrorLine(ex, 0, "")))
        End Try
    End Sub
#End Region
End Class
End Namespace
