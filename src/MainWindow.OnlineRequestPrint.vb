' Fills an HTML receipt template with one patient's reception, payment and line-item data, prints
' it through WinForms WebBrowser controls, then switches the WPF window to a receipt page showing
' a tracking code. The template is read from the application folder, and header placeholders are
' replaced in a working copy. A row block between #TABLE and #END_TABLE, taken from the untouched
' template text, is repeated once per drug or once per itemized service. Each printed copy comes
' from the same filled text with its own status label. Each copy relies on the shared
' webBrowserForPrinting field and the PrintDocument handler to print once loading completes, and a
' running counter records how far filling got so the error message can point at the failing step.
Imports System.Data.SqlClient
Imports System.IO
Imports System.Math
Imports System.Net.Mail
Imports System.Text
Imports System.Windows
Imports System.Windows.Forms
Imports System.Windows.Forms.WebBrowser
Imports System.Windows.Media

Imports Newtonsoft.Json
Imports pec.pcpos
Imports PcPosClassLibrary
Imports KICCCPCPOSDLLTotal
Imports System.Drawing.Imaging
Imports ThoughtWorks.QRCode.Codec


Namespace Brirezo
Partial Public Class MainWindow
    Inherits System.Windows.Window


    ''' <summary>
    ''' Expects theResultModel and its PaymentData to be non-null; any exception, including a
    ''' missing Recipe.html or bar.png or absent table markers, is caught below and shown as a
    ''' message instead of the receipt page.
    ''' </summary>
    Private Sub PrintReqeustOnline(theResultModel As MelriLioModule.Patient)
        ' Progress counter for the error message: each header placeholder adds 1 and each row
        ' placeholder adds 100, so a failure on the third field of the second drug row reports 47
        ' + 500 + 200 = 747, while 47 means every header field was filled.
        Dim LOGICAL_PRESET_LOG As Integer = 0
        Try
            ' FileText is kept unmodified because the row block is cut from it later, and that
            ' block must match the text still present in FileTextTemp.
            Dim FileText As String = File.ReadAllText(AppDomain.CurrentDomain.BaseDirectory + "\Recipe.html", System.Text.Encoding.Default)
            Dim FileTextTemp As String = FileText
            ' Must run before #RECEPTION_CODE below, because that shorter placeholder is a prefix
            ' of this one and would otherwise consume it and leave "_FOR_USER" in the output.
            FileTextTemp = FileTextTemp.Replace("#RECEPTION_CODE_FOR_USER", theResultModel.ReceptionCode)
            LOGICAL_PRESET_LOG += 1
            FileTextTemp = FileTextTemp.Replace("#PARA_CLINIC_NAME", theResultModel.ParaclinicName)
            LOGICAL_PRESET_LOG += 1
            FileTextTemp = FileTextTemp.Replace("#PARA_CLINIC_CODE", theResultModel.ParaclinicCode)
            LOGICAL_PRESET_LOG += 1
            FileTextTemp = FileTextTemp.Replace("#HOSPITAL_NAME", theResultModel.HospitalName)
            LOGICAL_PRESET_LOG += 1


            ' The address placeholder is always blanked rather than filled from the model.
            FileTextTemp = FileTextTemp.Replace("#ADRESS", "")
            LOGICAL_PRESET_LOG += 1
            ' Replaced before #AGE for the same prefix reason: doing #AGE first would turn
            ' "#AGE_TYPE" into the age followed by "_TYPE".
            FileTextTemp = FileTextTemp.Replace("#AGE_TYPE", theResultModel.AgeType)
            LOGICAL_PRESET_LOG += 1
            FileTextTemp = FileTextTemp.Replace("#AGE", theResultModel.Age)
            LOGICAL_PRESET_LOG += 1
            FileTextTemp = FileTextTemp.Replace("#SEX", theResultModel.Sex)
            LOGICAL_PRESET_LOG += 1
            FileTextTemp = FileTextTemp.Replace("#RECEPTION_DATE", theResultModel.ReceptionDate)
            LOGICAL_PRESET_LOG += 1
            FileTextTemp = FileTextTemp.Replace("#RECEPTION_TIME", theResultModel.ReceptionTime)
            LOGICAL_PRESET_LOG += 1


            ' PaymentData is dereferenced without a check, so a model without payment data fails
            ' here and the counter reads 10.
            FileTextTemp = FileTextTemp.Replace("#TERMINAL_NUMBER", theResultModel.PaymentData.TerminalID)
            LOGICAL_PRESET_LOG += 1
            FileTextTemp = FileTextTemp.Replace("#RRN", theResultModel.PaymentData.RRN)
            LOGICAL_PRESET_LOG += 1
            FileTextTemp = FileTextTemp.Replace("#CARD_NUMBER", theResultModel.PaymentData.CardNumber)
            LOGICAL_PRESET_LOG += 1


            FileTextTemp = FileTextTemp.Replace("#PATIENT_NAME", theResultModel.FirstName & " " & theResultModel.LastName)
            LOGICAL_PRESET_LOG += 1

            FileTextTemp = FileTextTemp.Replace("#RECEPTION_CODE", theResultModel.ReceptionCode)
            LOGICAL_PRESET_LOG += 1

            FileTextTemp = FileTextTemp.Replace("#PARA_CLINIC_RECEPTION_CODE", theResultModel.ParaclinicReceptionCode)
            LOGICAL_PRESET_LOG += 1


            FileTextTemp = FileTextTemp.Replace("#DOC_TYPE", theResultModel.ReceptionName)
            LOGICAL_PRESET_LOG += 1
            FileTextTemp = FileTextTemp.Replace("#INSURANCE_NAME", theResultModel.InsuranceName)
            LOGICAL_PRESET_LOG += 1
            FileTextTemp = FileTextTemp.Replace("#Insurance_CODE", theResultModel.InsuranceCode)
            LOGICAL_PRESET_LOG += 1
            FileTextTemp = FileTextTemp.Replace("#INSURANCE_RATE", theResultModel.InsuranceRate)
            LOGICAL_PRESET_LOG += 1
            FileTextTemp = FileTextTemp.Replace("#INSURANCE_SUPLEMENTARY_RATE", theResultModel.InsuranceSupplementaryRate)
            LOGICAL_PRESET_LOG += 1
            ' N0 formats with group separators and no decimals in the current culture, e.g.
            ' 1250000.4 becomes "1,250,000" under comma grouping.
            FileTextTemp = FileTextTemp.Replace("#PATIENT_RATE", theResultModel.PatientRate.ToString("N0"))
            LOGICAL_PRESET_LOG += 1

            FileTextTemp = FileTextTemp.Replace("#PAYMENT_RATE", theResultModel.PaymentRate.ToString("N0"))
            LOGICAL_PRESET_LOG += 1

            FileTextTemp = FileTextTemp.Replace("#FREE_RATE", theResultModel.FreeRate.ToString("N0"))
            LOGICAL_PRESET_LOG += 1

            FileTextTemp = FileTextTemp.Replace("#DISCOUNT_RATE", theResultModel.DiscountRate.ToString("N0"))
            LOGICAL_PRESET_LOG += 1

            FileTextTemp = FileTextTemp.Replace("#REMAINING_RATE", theResultModel.RemainingRate.ToString("N0"))
            LOGICAL_PRESET_LOG += 1
            FileTextTemp = FileTextTemp.Replace("#SUBSIDY_RATE", theResultModel.SubsidyRate.ToString("N0"))
            LOGICAL_PRESET_LOG += 1

            ' The total is computed here rather than read from the model, e.g. 120000 + 300000 +
            ' 50000 prints as "470,000".
            FileTextTemp = FileTextTemp.Replace("#TOTAL_PAYMENT", (theResultModel.PatientRate + theResultModel.InsuranceRate + theResultModel.InsuranceSupplementaryRate).ToString("N0"))
            LOGICAL_PRESET_LOG += 1
            FileTextTemp = FileTextTemp.Replace("#END_RATE", theResultModel.ENDRate.ToString("N0"))
            LOGICAL_PRESET_LOG += 1
            FileTextTemp = FileTextTemp.Replace("#CASH_NAME", theResultModel.CashName)
            LOGICAL_PRESET_LOG += 1
            FileTextTemp = FileTextTemp.Replace("#BASTARI", theResultModel.Bastari)
            LOGICAL_PRESET_LOG += 1
            FileTextTemp = FileTextTemp.Replace("#SERVICE_TYPE", theResultModel.ServiceType)
            LOGICAL_PRESET_LOG += 1
            FileTextTemp = FileTextTemp.Replace("#PATIENT_CODE", theResultModel.PatientCode)
            LOGICAL_PRESET_LOG += 1
            FileTextTemp = FileTextTemp.Replace("#PAS_CODE", theResultModel.PasCode)
            LOGICAL_PRESET_LOG += 1
            FileTextTemp = FileTextTemp.Replace("#PAY_BILL_TYPE", theResultModel.PayBillType)
            LOGICAL_PRESET_LOG += 1
            FileTextTemp = FileTextTemp.Replace("#FILE_NO", theResultModel.FileNo)
            LOGICAL_PRESET_LOG += 1
            FileTextTemp = FileTextTemp.Replace("#SERVICE_NO", theResultModel.ServiceNo)
            LOGICAL_PRESET_LOG += 1
            FileTextTemp = FileTextTemp.Replace("#CASH_ACTIVITY_TYPE", theResultModel.CashActivityType)
            LOGICAL_PRESET_LOG += 1

            FileTextTemp = FileTextTemp.Replace("#SERVICE_DESCRIPTION", theResultModel.ServiceDescription)
            LOGICAL_PRESET_LOG += 1

            FileTextTemp = FileTextTemp.Replace("#MELLI_CODE", theResultModel.MelliCode)
            LOGICAL_PRESET_LOG += 1
            FileTextTemp = FileTextTemp.Replace("#SCHEDULE_CODE", theResultModel.ScheduleCode)
            LOGICAL_PRESET_LOG += 1
            FileTextTemp = FileTextTemp.Replace("#BENEFICIARY_NAMES", theResultModel.BeneficiaryName)
            LOGICAL_PRESET_LOG += 1
            FileTextTemp = FileTextTemp.Replace("#INSURANCE_SUPPLEMENTARY_NAME", theResultModel.InsuranceSupplementaryName)
            LOGICAL_PRESET_LOG += 1
            ' These four fields are null-guarded and fall back to an empty string, so a missing
            ' mobile, doctor, expert or specialty leaves a blank instead of the placeholder.
            FileTextTemp = FileTextTemp.Replace("#MOBILE_NO", If(theResultModel.Mobile IsNot Nothing, theResultModel.Mobile, ""))
            LOGICAL_PRESET_LOG += 1
            FileTextTemp = FileTextTemp.Replace("#DOCTOR_NAME", If(theResultModel.Doctor IsNot Nothing, theResultModel.Doctor, ""))
            LOGICAL_PRESET_LOG += 1
            FileTextTemp = FileTextTemp.Replace("#EXPERT_NAME", If(theResultModel.ExpertName IsNot Nothing, theResultModel.ExpertName, ""))
            LOGICAL_PRESET_LOG += 1
            FileTextTemp = FileTextTemp.Replace("#DOCTOR_SPECIALTY", If(theResultModel.DoctorSpecify IsNot Nothing, theResultModel.DoctorSpecify, ""))
            LOGICAL_PRESET_LOG += 1

            ' Insert Drugs Information
            Dim RecipeDataHtml As String = ""
            ' Takes the text between the first #TABLE and the following #END_TABLE and re-wraps it
            ' with both markers; if either marker is missing, index 1 does not exist and the
            ' resulting exception goes to the Catch.
            RecipeDataHtml = "#TABLE" & FileText.Split(New String() {"#TABLE", "#END_TABLE"}, StringSplitOptions.None)(1) & "#END_TABLE"
            Dim NewDataHtmll As String = ""


            ' Drug rows take precedence: when Drugs has entries, the per-service lists are ignored
            ' even if they are filled.
            If (theResultModel.Drugs IsNot Nothing AndAlso theResultModel.Drugs.Count > 0) Then
                For ii As Integer = 0 To theResultModel.Drugs.Count - 1
                    ' Each row starts from a fresh copy of the block so placeholders replaced for
                    ' one drug are still present for the next.
                    Dim SHITTT As String = RecipeDataHtml

                    SHITTT = SHITTT.Replace("#topic", theResultModel.Drugs(ii).Topic)
                    LOGICAL_PRESET_LOG += 100

                    SHITTT = SHITTT.Replace("#number", theResultModel.Drugs(ii).Number)
                    LOGICAL_PRESET_LOG += 100

                    SHITTT = SHITTT.Replace("#price", theResultModel.Drugs(ii).price)
                    LOGICAL_PRESET_LOG += 100

                    SHITTT = SHITTT.Replace("#patient_share", theResultModel.Drugs(ii).PatientShare)
                    LOGICAL_PRESET_LOG += 100

                    SHITTT = SHITTT.Replace("#insurance_share", theResultModel.Drugs(ii).InsuranceShare)
                    LOGICAL_PRESET_LOG += 100


                    NewDataHtmll = NewDataHtmll + SHITTT
                Next
            ElseIf (theResultModel.ENDRates IsNot Nothing AndAlso theResultModel.ENDRates.Count > 0) Then
                ' The row count comes from ENDRates alone; each parallel list is indexed by the
                ' same position and padded with blanks when shorter.
                For ii As Integer = 0 To theResultModel.ENDRates.Count - 1
                    Dim temp As String = RecipeDataHtml

                    ' ExpertNames, Doctors, ParaclinicNames, BeneficiaryNames, ReceptionCodes,
                    ' PasCodes, CashActivityTypes and PatientRates must not be Nothing; only their
                    ' length is checked, e.g. three ENDRates with two Doctors leaves the third
                    ' row's doctor blank.
                    temp = temp.Replace("#expert_name", If(theResultModel.ExpertNames.Count > ii, theResultModel.ExpertNames(ii), ""))
                    LOGICAL_PRESET_LOG += 100

                    temp = temp.Replace("#doctor", If(theResultModel.Doctors.Count > ii, theResultModel.Doctors(ii), ""))
                    LOGICAL_PRESET_LOG += 100


                    temp = temp.Replace("#paraclinic_name", If(theResultModel.ParaclinicNames.Count > ii, theResultModel.ParaclinicNames(ii), ""))
                    LOGICAL_PRESET_LOG += 100

                    temp = temp.Replace("#beneficiary_name", If(theResultModel.BeneficiaryNames.Count > ii, theResultModel.BeneficiaryNames(ii), ""))
                    LOGICAL_PRESET_LOG += 100

                    temp = temp.Replace("#reception_code", If(theResultModel.ReceptionCodes.Count > ii, theResultModel.ReceptionCodes(ii), ""))
                    LOGICAL_PRESET_LOG += 100


                    temp = temp.Replace("#pas_code", If(theResultModel.PasCodes.Count > ii, theResultModel.PasCodes(ii), ""))
                    LOGICAL_PRESET_LOG += 100
                    temp = temp.Replace("#cash_activity_type", If(theResultModel.CashActivityTypes.Count > ii, theResultModel.CashActivityTypes(ii), ""))
                    LOGICAL_PRESET_LOG += 100

                    ' "#,##0" groups thousands and drops decimals, e.g. 85000 prints as "85,000"
                    ' and 0 prints as "0".
                    temp = temp.Replace("#end_rate", If(theResultModel.ENDRates.Count > ii, theResultModel.ENDRates(ii).ToString("#,##0"), ""))
                    LOGICAL_PRESET_LOG += 100

                    temp = temp.Replace("#patient_rate", If(theResultModel.PatientRates.Count > ii, theResultModel.PatientRates(ii).ToString("#,##0"), ""))
                    LOGICAL_PRESET_LOG += 100

                    ' Unlike the earlier lists, the discount, remaining and subsidy lists may be
                    ' Nothing and then give blank cells.
                    temp = temp.Replace("#discount_rate", If(theResultModel.DiscountRates IsNot Nothing AndAlso theResultModel.DiscountRates.Count > ii, theResultModel.DiscountRates(ii).ToString("#,##0"), ""))
                    LOGICAL_PRESET_LOG += 100

                    temp = temp.Replace("#remaining_rate", If(theResultModel.RemainingRates IsNot Nothing AndAlso theResultModel.RemainingRates.Count > ii, theResultModel.RemainingRates(ii).ToString("#,##0"), ""))
                    LOGICAL_PRESET_LOG += 100


                    temp = temp.Replace("#subsidy_rate", If(theResultModel.SubsidyRates IsNot Nothing AndAlso theResultModel.SubsidyRates.Count > ii, theResultModel.SubsidyRates(ii).ToString("#,##0"), ""))
                    LOGICAL_PRESET_LOG += 100


                    ' Every service row shows the single reception date of the whole reception.
                    temp = temp.Replace("#reception_date", theResultModel.ReceptionDate)
                    LOGICAL_PRESET_LOG += 100


                    NewDataHtmll = NewDataHtmll + temp

                Next


            Else
                ' With no drugs and no service rates, one row is emitted with every known row
                ' placeholder blanked, so the table shows an empty line instead of raw placeholder
                ' text.
                Dim temp As String = RecipeDataHtml
                temp = temp.Replace("#topic", "")
                temp = temp.Replace("#number", "")
                temp = temp.Replace("#price", "")
                temp = temp.Replace("#patient_share", "")
                temp = temp.Replace("#insurance_share", "")

                temp = temp.Replace("#expert_name", "")
                temp = temp.Replace("#doctor", "")
                temp = temp.Replace("#paraclinic_name", "")
                temp = temp.Replace("#beneficiary_name", "")
                temp = temp.Replace("#reception_code", "")

                temp = temp.Replace("#pas_code", "")
                temp = temp.Replace("#cash_activity_type", "")
                temp = temp.Replace("#end_rate", "")
                temp = temp.Replace("#patient_rate", "")
                temp = temp.Replace("#discount_rate", "")
                temp = temp.Replace("#remaining_rate", "")
                temp = temp.Replace("#subsidy_rate", "")

                temp = temp.Replace("#reception_date", "")

                NewDataHtmll = NewDataHtmll + temp
            End If

            ' Works only while the block text in FileTextTemp still equals the original block; row
            ' placeholders are lower-case and String.Replace is case-sensitive, so the upper-case
            ' header replacements leave it intact. Each emitted row keeps its own #TABLE and
            ' #END_TABLE markers.
            FileTextTemp = FileTextTemp.Replace(RecipeDataHtml, NewDataHtmll)

            ' Image.FromFile keeps bar.png open until the image is disposed, so it is disposed as
            ' soon as the Base64 JPEG string has been produced.
            Dim _imagPrint As System.Drawing.Image = System.Drawing.Image.FromFile(AppDomain.CurrentDomain.BaseDirectory + "\bar.png")
            Dim barcodeStr As String = ImageHelper.ImageToBase64String(_imagPrint, System.Drawing.Imaging.ImageFormat.Jpeg)
            _imagPrint.Dispose()

            FileTextTemp = FileTextTemp.Replace("#Barcode#", barcodeStr)


            ' With CopyPrint at 0 the number of copies equals AppConfig.PrintNumber; a value of 0
            ' or less prints nothing but still moves on to the receipt page.
            Dim CopyPrint As UShort = 0
            ' OrgFP holds the fully filled text with #STATUS_NUM_REC still present, so each copy
            ' gets its own label from a clean starting point.
            Dim OrgFP = FileTextTemp
            ' Print Message


            For ii As Integer = 0 To AppConfig.PrintNumber + CopyPrint - 1

                ' Only the first three copies get distinct labels; from the fourth copy on
                ' FileTextTemp is not reassigned and repeats the third copy's text.
                If (ii = 0) Then
                    FileTextTemp = OrgFP.Replace("#STATUS_NUM_REC", "مراجع")
                ElseIf (ii = 1) Then
                    FileTextTemp = OrgFP.Replace("#STATUS_NUM_REC", " پذیرش ")
                ElseIf (ii = 2) Then
                    FileTextTemp = OrgFP.Replace("#STATUS_NUM_REC", " پرداختی ")
                End If


                ' A new browser is made for each copy. It prints from PrintDocument once the
                ' document finishes loading.
                webBrowserForPrinting = New System.Windows.Forms.WebBrowser()
                ' Removing before adding keeps exactly one DocumentCompleted subscription, so
                ' PrintDocument runs once per load.
                RemoveHandler webBrowserForPrinting.DocumentCompleted, AddressOf PrintDocument
                AddHandler webBrowserForPrinting.DocumentCompleted, AddressOf PrintDocument


                webBrowserForPrinting.ScriptErrorsSuppressed = False
                ' Assigning DocumentText starts an asynchronous load; printing happens later, when
                ' DocumentCompleted fires.
                webBrowserForPrinting.DocumentText = FileTextTemp


                ' Invoking an empty delegate at Background priority blocks until higher-priority
                ' queued dispatcher work has run, letting the browser make progress on this thread
                ' before the next copy replaces webBrowserForPrinting.
                Dim _aux As Object = System.Windows.Application.Current.Dispatcher.Invoke(System.Windows.Threading.DispatcherPriority.Background, New System.Threading.ThreadStart(Sub()
                                                                                                                                                                       End Sub))

                ' Blocks the UI thread for one second per copy, giving each load and print time
                ' before the shared field points to a new browser.
                System.Threading.Thread.Sleep(1000)

            Next


            ' Runs after all copies have been started, so the recorded print status and the
            ' receipt page follow the printing loop.
            PrintStatus = CopyPrintStatus.CashPayment

            theRecipePage = New RecipePage()


            ' Shows Res as the tracking code when it is set, otherwise falls back to the reception
            ' code.
            theRecipePage.TrackingCode.Text = If(theResultModel.Res Is Nothing, theResultModel.ReceptionCode, theResultModel.Res)

            ' Hides the information grid before the receipt page is shown so the two do not appear
            ' together.
            InfoGrid.Visibility = Visibility.Hidden
            Transitioner.ShowPage(theRecipePage)

        Catch ex As Exception
            Dim st As New StackTrace(ex, True)

            Dim sf As New StackFrame()
            Dim line As Integer
            Dim fileName As String = ""

            ' Picks the first frame with a real line number; if none has one, line keeps the last
            ' frame's value, normally 0.
            For i As Integer = 0 To st.FrameCount - 1

                line = st.GetFrame(i).GetFileLineNumber()
                fileName = st.GetFrame(i).GetFileName()

                If (line > 0) Then
                    sf = st.GetFrame(i)
                    Exit For
                End If
            Next

            ' The message combines source line, progress counter and exception text, e.g. "LOG : 0
            ' - C : 47 Error : ..." means no line information was found and every header field had
            ' been filled before the failure.
            MsgShow("LOG : " + line.ToString + " - C : " + LOGICAL_PRESET_LOG.ToString + " Error : " + ex.Message, True, MsgBoxStyle.Exclamation, "", ErrorLogger.GetErrorLine(ex, 0, ""))
            Exit Sub
        End Try

    End Sub
End Class

End Namespace
