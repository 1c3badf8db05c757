' Fills an HTML receipt template with a patient's reception, payment and price data and prints it
' through a hidden WinForms WebBrowser. Each routine reads docs.html from the application folder
' and swaps each {Name} placeholder for a patient value. Each then handles the template's first
' row marked class "star1": PrintRecipePc deletes it, and PrintRecipePcFromPc repeats it once per
' doctor. The logo is embedded as base64, and one browser per configured copy is loaded with a
' different barcode tag. After printing, the window shows a new RecipePage with a tracking code,
' and any exception shows a message instead.
Imports System.IO
Imports System.Text
Imports System.Threading
Imports System.Windows
Imports System.Windows.Controls.Primitives
Imports System.Windows.Media.Animation
Imports System.Windows.Threading
Imports System.Windows.Interop
Imports WpfPageTransitions
Imports System.Drawing.Imaging
Imports System.Drawing

Namespace Brirezo
Partial Public Class MainWindow
    Inherits System.Windows.Window

    Private State As AppState
    Private thePageTransitions As PageTransition

    Private Sub PrintRecipePc(P As MelriLioModule.Patient)
        Try
            Dim str As String
            ' The template is read from the application base directory with the system default
            ' encoding, so it must be saved in that encoding for the non-ASCII text to survive.
            str = File.ReadAllText(
                    AppDomain.CurrentDomain.BaseDirectory & "docs.html", Encoding.Default)
            Dim str1 = str
            str1 = str1.Replace("{ReceptionCode2}", P.ReceptionCode2)
            str1 = str1.Replace("{ReceptionCode3}", P.ReceptionCode3)
            str1 = str1.Replace("{ReceptionCode}", P.ReceptionCode)
            str1 = str1.Replace("{ParaclinicName}", P.ParaclinicName)
            str1 = str1.Replace("{ParaclinicCode}", P.ParaclinicCode)
            str1 = str1.Replace("{HospitalName}", P.HospitalName)
            ' Cleared to an empty string so the raw placeholder never shows on the printed page.
            str1 = str1.Replace("{ReceptDate}", "")
            str1 = str1.Replace("{PatientType}", P.AgeType)
            str1 = str1.Replace("{ادرس}", P.Age)
            str1 = str1.Replace("{PatientSex}", P.Sex)
            str1 = str1.Replace("{ReceptionDate}", P.ReceptionDate)
            str1 = str1.Replace("{ReceptionTime}", P.ReceptionTime)
            str1 = str1.Replace("{TerminalID}", P.PaymentData.TerminalID)
            str1 = str1.Replace("{RRN}", P.PaymentData.RRN)
            str1 = str1.Replace("{Date}", P.PaymentData.Date)
            str1 = str1.Replace("{Date_Fa}", P.PaymentData.Date_Fa)
            str1 = str1.Replace("{DateAndTime}", P.PaymentData.DateAndTime)
            str1 = str1.Replace("{CardNumber}", P.PaymentData.CardNumber)
            str1 = str1.Replace("{PatientFullName}",
                                    P.FirstName + " " + P.LastName)
            str1 = str1.Replace("{PerscriberName}", P.Doctor)
            str1 = str1.Replace("{Tarikh}", P.ReceptionCode)
            str1 = str1.Replace("{Age}", P.ParaclinicReceptionCode)
            str1 = str1.Replace("{ReceptionName}", P.ReceptionName)
            str1 = str1.Replace("{InsuranceName}", P.InsuranceName)
            str1 = str1.Replace("{ClassCode}", P.InsuranceCode)
            str1 = str1.Replace("{insuranceRate}", P.InsuranceRate)
            str1 = str1.Replace("{insuranceSupplementaryRate}", P.InsuranceSupplementaryRate)
            ' "N0" gives grouped digits with no decimals in the current culture, e.g. 1234567.4
            ' becomes "1,234,567" under an English culture.
            str1 = str1.Replace("{PatientRate}", P.PatientRate.ToString("N0"))
            str1 = str1.Replace("{PaymentRate}", P.PaymentRate.ToString("N0"))
            str1 = str1.Replace("{FreeRate}", P.FreeRate.ToString("N0"))
            str1 = str1.Replace("{DiscountRate}", P.DiscountRate.ToString("N0"))
            str1 = str1.Replace("{SubsidyRate}", P.SubsidyRate.ToString("N0"))
            ' The total here is the sum of the three price parts, e.g. 10,000 + 25,000 + 5,000
            ' prints "40,000".
            str1 = str1.Replace("{TotalPrice}", (P.MatPrice + P.DrugPrice + P.MedicalPrice).ToString("N0"))
            str1 = str1.Replace("{ENDRate}", P.ENDRate.ToString("N0"))
            str1 = str1.Replace("{BankName}", P.CashName)
            str1 = str1.Replace("{BastariCode}", P.Bastari)
            ' The value is cast to Int32, so the number rather than a name is written into the
            ' page.
            str1 = str1.Replace("{ServiceType}", CType(P.ServiceType, Int32))
            str1 = str1.Replace("{PatientCode}", P.PatientCode)
            str1 = str1.Replace("{PayBillType}", P.PayBillType)
            str1 = str1.Replace("{FileNo}", P.FileNo)
            str1 = str1.Replace("{ServiceNo}", P.ServiceNo)
            str1 = str1.Replace("{CashActivityType}", P.CashActivityType)
            str1 = str1.Replace("{ServiceDescription}", P.ServiceDescription)
            str1 = str1.Replace("{MelliCode}", P.MelliCode)
            str1 = str1.Replace("{CashDescription}", P.CashDescription)
            str1 = str1.Replace("{ScheduleCode}", P.ScheduleCode)

            str1 = str1.Replace("{BeneficiaryName}", P.BeneficiaryName)
            str1 = str1.Replace("{InsuranceSupplementaryName}", P.InsuranceSupplementaryName)
            ' The three price parts are inserted unformatted, unlike the totals above.
            str1 = str1.Replace("{DrugPrice}", P.DrugPrice)
            str1 = str1.Replace("{MedicalPrice}", P.MedicalPrice)
            str1 = str1.Replace("{MatPrice}", P.MatPrice)
            ' The split is done on the unfilled template; index 1 is the text between the first
            ' star1 opening tag and the next "</tr>". For "<tr class="star1"><td>x</td></tr>" the
            ' pieces rebuild that whole row, which is then deleted from the filled page. A
            ' template with neither marker has no index 1, and the error ends in the Catch.
            Dim cut As String = "<tr class=""star1"">" & str.Split(New String() {"<tr class=""star1"">", "</tr>"}, StringSplitOptions.None)(1) & "</tr>"
            str1 = str1.Replace(cut, "")
            Dim imgbase64 As String
            ' The logo is re-encoded as JPEG base64 text for the {LogoImage} placeholder, and
            ' Using disposes the image once it is converted.
            Using image = Drawing.Image.FromFile(
                AppDomain.CurrentDomain.BaseDirectory & "sylerio_logo_blue.png")
                imgbase64 = ImageHelper.ImageToBase64String(image, ImageFormat.Jpeg)
            End Using
            str1 = str1.Replace("{LogoImage}", imgbase64)
            ' str2 keeps the {BarcodeImage} placeholder, so each copy starts from the same text
            ' and receives only its own tag.
            Dim str2 As String = str1
            ' Copies 1 to 3 get BARCODE_1 to BARCODE_3; a fourth or later copy keeps the previous
            ' str1, so it repeats BARCODE_3. With PrintCopies at zero nothing prints, but the
            ' receipt page is still shown.
            For i = 0 To Tools.Config.PrintCopies - 1
                If i = 0 Then
                    str1 = str2.Replace("{BarcodeImage}", "BARCODE_1")
                ElseIf i = 1 Then
                    str1 = str2.Replace("{BarcodeImage}", "BARCODE_2")
                ElseIf i = 2 Then
                    str1 = str2.Replace("{BarcodeImage}", "BARCODE_3")
                End If


                ' Each copy gets a fresh browser, and printing happens in PrintDocument when that
                ' browser raises DocumentCompleted after loading the text set below.
                webBrowserForPrinting = New Windows.Forms.WebBrowser
                RemoveHandler webBrowserForPrinting.DocumentCompleted, AddressOf PrintDocument
                AddHandler webBrowserForPrinting.DocumentCompleted, AddressOf PrintDocument
                webBrowserForPrinting.ScriptErrorsSuppressed = False
                webBrowserForPrinting.DocumentText = str1
                ' Pending higher-priority dispatcher work runs first; printing waits for
                ' DocumentCompleted.
                Application.Current.Dispatcher.Invoke( _
                    DispatcherPriority.Background, New ThreadStart(AddressOf DoEvents))
                ' Blocks the calling thread for one second per copy, so three copies hold it about
                ' three seconds.
                Thread.Sleep(1000)
            Next
            RunningComponent = ComponentName.theRecipePage : CurProccess = CurentProccess.HintSelectPassengerTicket
            theRecipePage = New RecipePage
            ' The tracking code is P.Res when present, otherwise the reception code.
            theRecipePage.TrackingCode.Text = If(P.Res Is Nothing, P.ReceptionCode, P.Res)
            InfoGrid.Visibility = Windows.Visibility.Hidden
            Transitioner.ShowPage(theRecipePage)
        Catch ex As Exception
            ' A failure anywhere above, such as a missing template or logo file, skips the page
            ' change and shows the exception text with the line found by ErrorLogger.
            MsgShow("خطا در چاپ " & ex.Message, True, MsgBoxStyle.Exclamation, "", CInt(ErrorLogger.GetErrorLine(ex, 0, "")))
        End Try
    End Sub

    ''' <summary>
    ''' Builds the same kind of receipt from a smaller set of fields, listing doctors and services
    ''' in repeated table rows.
    ''' </summary>
    Private Sub PrintRecipePcFromPc(P As MelriLioModule.Patient)
        Try
            Dim str As String
            str = File.ReadAllText(
                    AppDomain.CurrentDomain.BaseDirectory & "docs.html", Encoding.Default)
            Dim str1 = str
            ' In this routine {ReceptionCode} is filled from PasCode.
            str1 = str1.Replace("{ReceptionCode}", P.PasCode)
            str1 = str1.Replace("{ReceptionDate}", P.ReceptionDate)
            str1 = str1.Replace("{ReceptionTime}", P.ReceptionTime)
            str1 = str1.Replace("{PatientFullName}",
                                P.FirstName & " " & P.LastName)
            ' A missing insurance name is written as empty text.
            str1 = str1.Replace("{InsuranceName}", If(P.InsuranceName Is Nothing, "", P.InsuranceName))
            str1 = str1.Replace("{PatientRate}", P.PatientRate.ToString("N0"))
            str1 = str1.Replace("{PaymentRate}", P.PaymentRate.ToString("N0"))
            str1 = str1.Replace("{FreeRate}", P.FreeRate.ToString("N0"))
            ' The total here is the sum of the three shares, e.g. 50,000 + 120,000 + 30,000 prints
            ' "200,000".
            str1 = str1.Replace("{TotalPrice}", (P.PatientRate + P.InsuranceRate + P.InsuranceSupplementaryRate).ToString("N0"))
            str1 = str1.Replace("{ENDRate}", P.ENDRate.ToString("N0"))
            str1 = str1.Replace("{insuranceRate}", P.InsuranceRate.ToString("N0"))
            str1 = str1.Replace("{PatientCode}", P.PatientCode)
            Dim cut As String = "<tr class=""star1"">" & str.Split(New String() {"<tr class=""star1"">", "</tr>"}, StringSplitOptions.None)(1) & "</tr>"
            Dim TrRows As String = ""
            ' The template row is cloned once per doctor, and its comment markers are filled by
            ' index. With two doctors and one service, row 1 gets doctor 0 and service 0, and row
            ' 2 gets doctor 1 and an empty service. With no doctors, TrRows stays empty and the
            ' row disappears.
            For i = 0 To P.Doctors.Count - 1
                Dim TrRow As String = cut
                TrRow = TrRow.Replace("<!-- Doctor -->", If(P.Doctors IsNot Nothing AndAlso P.Doctors.Count > i, P.Doctors(i), ""))
                TrRow = TrRow.Replace("<!-- Service -->", If(P.Services IsNot Nothing AndAlso P.Services.Count > i, P.Services(i), ""))
                TrRows &= TrRow
            Next
            ' The row is taken from the unfilled template but replaced in the filled text, so it
            ' must hold no placeholder that was replaced above.
            str1 = str1.Replace(cut, TrRows)
            Dim imgbase64 As String
            Using image = Drawing.Image.FromFile(
                AppDomain.CurrentDomain.BaseDirectory & "sylerio_logo_blue.png")
                imgbase64 = ImageHelper.ImageToBase64String(image, ImageFormat.Jpeg)
            End Using
            str1 = str1.Replace("{LogoImage}", imgbase64)
            Dim str2 As String = str1
            ' As in PrintRecipePc, copies after the third reuse BARCODE_3 and each copy waits one
            ' second.
            For i = 0 To Tools.Config.PrintCopies - 1
                If i = 0 Then
                    str1 = str2.Replace("{BarcodeImage}", "BARCODE_1")
                ElseIf i = 1 Then
                    str1 = str2.Replace("{BarcodeImage}", "BARCODE_2")
                ElseIf i = 2 Then
                    str1 = str2.Replace("{BarcodeImage}", "BARCODE_3")
                End If


                webBrowserForPrinting = New Windows.Forms.WebBrowser
                RemoveHandler webBrowserForPrinting.DocumentCompleted, AddressOf PrintDocument
                AddHandler webBrowserForPrinting.DocumentCompleted, AddressOf PrintDocument
                webBrowserForPrinting.ScriptErrorsSuppressed = False
                webBrowserForPrinting.DocumentText = str1
                Application.Current.Dispatcher.Invoke( _
                    DispatcherPriority.Background, New ThreadStart(AddressOf DoEvents))
                Thread.Sleep(1000)
            Next
            RunningComponent = ComponentName.theRecipePage : CurProccess = CurentProccess.HintSelectPassengerTicket
            theRecipePage = New RecipePage
            ' The receipt page shows P.Res, or the reception code when Res is Nothing, although
            ' this routine printed PasCode as the reception code.
            theRecipePage.TrackingCode.Text = If(P.Res Is Nothing, P.ReceptionCode, P.Res)
            InfoGrid.Visibility = Windows.Visibility.Hidden
            Transitioner.ShowPage(theRecipePage)
        Catch ex As Exception
            ' Any error ends here, and the receipt page is not shown.
            MsgShow("خطا در چاپ " & ex.Message, True, MsgBoxStyle.Exclamation, "", CInt(ErrorLogger.GetErrorLine(ex, 0, "")))
        End Try
    End Sub
End Class
End Namespace
