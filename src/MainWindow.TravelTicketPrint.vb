' Builds printable tickets by reading an HTML template from the application folder, replacing
' brace-delimited placeholders with values from a travel or patient record, and embedding images
' as base64 text. Each print method hands the finished HTML to a new Windows Forms WebBrowser
' whose DocumentCompleted event is wired to PrintDocument, then pumps the WPF dispatcher and waits
' before moving on. Both methods end by switching the window state to the receipt page and showing
' it through CurrentTransitioner with a tracking code. Any exception during the sequence is caught
' and reported through MsgShow instead of propagating to the caller.
Imports System.IO
Imports System.Threading
Imports System.Windows.Threading

Imports System.Drawing.Imaging
Imports System.ServiceModel
Imports System.Net.Mime
Imports System.Text

Imports OnBarcode.Barcode.ASPNET

Namespace Brirezo
Partial Public Class MainWindow
    Inherits System.Windows.Window

    Private c052b6893014565e9822c9ab08a42c011 As c3d034f4c5dc1b259ddc47cdf51e9d4e1

    ''' <summary>
    ''' Fills the general print template from one Travel record and loads it for a single print.
    ''' Placeholders are replaced one after another on a copy of the template text. When a value is
    ''' Nothing, String.Replace removes the placeholder, so missing fields print as blanks rather
    ''' than as brace tokens.
    ''' </summary>
    Private Sub PrintTravelTicket(TravelInfo As TravelModule.Travel)
        Try

            ' Encoding.Default is the machine's ANSI code page on .NET Framework, so the template
            ' file must be saved in that code page for non-Latin text to survive.
            Dim html As String = (File.ReadAllText(AppDomain.CurrentDomain.BaseDirectory & Paths.currentPrintTemplate, System.Text.Encoding.Default))

            Dim OriginPlace As String
            Dim DestinationPlace As String


            ' Origin precedence: an explicit OriginName wins, then a lookup of OriginCode in
            ' Terminals, otherwise nothing. If both are Nothing, OriginPlace stays Nothing, and
            ' the & concatenation below treats it as empty, producing text such as " - X".
            If TravelInfo.OriginName IsNot Nothing Then
                OriginPlace = TravelInfo.OriginName
            ElseIf TravelInfo.OriginCode IsNot Nothing Then
                ' CityCode is compared as a string. The index found in the ToList copy is used
                ' back on Terminals, which works because ToList keeps enumeration order. An
                ' unknown code gives -1 and leaves the name as "".
                Dim indexOrigin = Terminals.ToList().FindIndex(Function(x) CStr(x.CityCode) = TravelInfo.OriginCode)

                OriginPlace = ""
                If indexOrigin > -1 Then
                    OriginPlace = Terminals(indexOrigin).CityName_Fa
                End If
            End If

            If TravelInfo.DestinName IsNot Nothing Then
                DestinationPlace = TravelInfo.DestinName
            ElseIf Not TravelInfo.DestinCode Is Nothing Then
                ' Same lookup as the origin. An unmatched destination code prints as an empty name
                ' after the separator.
                Dim indexDestin = Terminals.ToList().FindIndex(Function(x) CStr(x.CityCode) = TravelInfo.DestinCode)

                DestinationPlace = ""
                If indexDestin > -1 Then
                    DestinationPlace = Terminals(indexDestin).CityName_Fa
                End If
            End If

            Dim SeatNoSTR = ""
            ' Joins seat numbers with " - ". For example, seats 3, 4 and 7 give "3 - 4 - 7", and
            ' an empty seat array gives "".
            For i = 0 To TravelInfo.SelectedSeats.Length - 1
                SeatNoSTR += If(i > 0, " - ", "") + TravelInfo.SelectedSeats(i).SeatNo
            Next
            Dim ticketHTML As String = html

            Dim MoveTimeSTR As String
            MoveTimeSTR = TravelInfo.MoveTime.ToString("HH:mm")
            ' A new browser is created for every ticket. The RemoveHandler/AddHandler pair leaves
            ' exactly one PrintDocument subscription on this instance, so the handler fires once
            ' when the loaded document completes.
            webBrowserForPrinting = New System.Windows.Forms.WebBrowser()
            RemoveHandler webBrowserForPrinting.DocumentCompleted, AddressOf PrintDocument
            AddHandler webBrowserForPrinting.DocumentCompleted, AddressOf PrintDocument
            webBrowserForPrinting.ScriptErrorsSuppressed = False

            ' Issue date and time are filled from the window's IssueDate and IssueTime only when
            ' the record lacks them, so values already on the record are printed as-is. Both are
            ' then used twice, in {ISSUEDATE}/{ISSUETIME} and in {TICKETDATE}.
            If TravelInfo.IssueDate Is Nothing Then
                TravelInfo.IssueDate = IssueDate.ToString("yyyy/MM/dd")
            End If

            If TravelInfo.IssueTime Is Nothing Then
                TravelInfo.IssueTime = IssueTime.ToString("HH:mm")
            End If


            ' Passenger name falls back to MelliCode, then to "" when both are Nothing.
            ticketHTML = ticketHTML.Replace("{PASSENGERNAME}", If(TravelInfo.FullName Is Nothing, If(TravelInfo.MelliCode Is Nothing, "", TravelInfo.MelliCode), TravelInfo.FullName))
            ticketHTML = ticketHTML.Replace("{COMPANYNAME}", If(TravelCurrentInfo Is Nothing, "", TravelInfo.LineCoName))
            ticketHTML = ticketHTML.Replace("{ISSUEDATE}", TravelInfo.IssueDate)
            ticketHTML = ticketHTML.Replace("{ISSUETIME}", TravelInfo.IssueTime)
            ticketHTML = ticketHTML.Replace("{ORIGANDDESTIN}", OriginPlace & " - " & DestinationPlace)
            ' "#,#" adds group separators, for example 1250000 becomes "1,250,000". A zero price
            ' yields an empty string, not "0".
            ticketHTML = ticketHTML.Replace("{PRICE}", TravelInfo.Price.ToString("#,#"))
            ticketHTML = ticketHTML.Replace("{MORETICKETS}", TravelInfo.SelectedSeats.Length)
            ' Total is unit price times seat count, for example 250000 × 3 seats gives "750,000".
            ticketHTML = ticketHTML.Replace("{MORETICKETSPRICE}", (TravelInfo.Price * TravelInfo.SelectedSeats.Length).ToString("#,#"))
            ' {EXTRAPRICE} is always cleared, so the template never shows it.
            ticketHTML = ticketHTML.Replace("{EXTRAPRICE}", "")
            ticketHTML = ticketHTML.Replace("{FULLDATETIME}", TravelInfo.MoveDate)
            ' MoveTime is a Date: "HH:mm" gives e.g. "09:30" or "14:30".
            ticketHTML = ticketHTML.Replace("{SCHEDULETIME}", TravelInfo.MoveTime.ToString("HH:mm"))
            ticketHTML = ticketHTML.Replace("{SEATNOSTR}", SeatNoSTR)
            ticketHTML = ticketHTML.Replace("{TICKETNO}", TravelInfo.TicketNo)
            ticketHTML = ticketHTML.Replace("{TICKETDATE}", TravelInfo.IssueDate & " " & TravelInfo.IssueTime)
            ticketHTML = ticketHTML.Replace("{PNR}", TravelInfo.PNR)
            ' Unlike {SCHEDULETIME}, this uses the default Date-to-String conversion, so its text
            ' follows the current culture's date and time format.
            ticketHTML = ticketHTML.Replace("{MOVETIME}", TravelInfo.MoveTime)
            ticketHTML = ticketHTML.Replace("{DAY}", TravelInfo.DayofWeek)
            ticketHTML = ticketHTML.Replace("{GETOFFPLACE}", If(TravelInfo.GetoffPlace Is Nothing, "", TravelInfo.GetoffPlace))
            ticketHTML = ticketHTML.Replace("{RIDINGPLACE}", If(TravelInfo.RidingPlace Is Nothing, "", TravelInfo.RidingPlace))

            ' Image.FromFile keeps the file open until Dispose, so each image is disposed as soon
            ' as it has been converted to base64.
            Dim image As System.Drawing.Image = System.Drawing.Image.FromFile(AppDomain.CurrentDomain.BaseDirectory & Paths.relativeVeryimportant)
            Dim imageInBase64 As String = ImageHelper.ImageToBase64String(image, ImageFormat.Jpeg)
            image.Dispose()

            ticketHTML = ticketHTML.Replace("{IMPORTANTCODE}", imageInBase64)

            ' Line company codes "0004" and "0043" select their own logo files. Any other code
            ' uses relativeIran.
            If TravelInfo.LineCoCode = "0004" Then
                image = System.Drawing.Image.FromFile(AppDomain.CurrentDomain.BaseDirectory & Paths.relativeRahify)
            ElseIf TravelInfo.LineCoCode = "0043" Then
                image = System.Drawing.Image.FromFile(AppDomain.CurrentDomain.BaseDirectory & Paths.relativeSepehran)
            Else
                image = System.Drawing.Image.FromFile(AppDomain.CurrentDomain.BaseDirectory & Paths.relativeIran)
            End If
            imageInBase64 = ImageHelper.ImageToBase64String(image, ImageFormat.Png)
            image.Dispose()
            ticketHTML = ticketHTML.Replace("{LINECOMLOGO}", imageInBase64)

            Dim barcode As System.Drawing.Image
            ' The ticket number is rendered by GenerateBarCode39 and embedded as JPEG base64 under
            ' {TICKETNOBARCODE}.
            barcode = GenerateBarCode39(TravelInfo.TicketNo, 300, 60, False)

            imageInBase64 = ImageHelper.ImageToBase64String(barcode, ImageFormat.Jpeg)
            barcode.Dispose()
            ticketHTML = ticketHTML.Replace("{TICKETNOBARCODE}", imageInBase64)

            image = System.Drawing.Image.FromFile(AppDomain.CurrentDomain.BaseDirectory & Paths.relativeLogo)
            imageInBase64 = ImageHelper.ImageToBase64String(image, ImageFormat.Png)
            image.Dispose()
            ticketHTML = ticketHTML.Replace("{LOGOAJA}", imageInBase64)

            image = System.Drawing.Image.FromFile(AppDomain.CurrentDomain.BaseDirectory & Paths.relativeBusinessman)
            imageInBase64 = ImageHelper.ImageToBase64String(image, ImageFormat.Png)
            image.Dispose()
            ticketHTML = ticketHTML.Replace("{BUSINESSMAN}", imageInBase64)
            ' Assigning DocumentText starts the load. PrintDocument runs only after
            ' DocumentCompleted, which is why the dispatcher pump and sleep follow.
            webBrowserForPrinting.DocumentText = ticketHTML
            ' Invoke is synchronous: it returns only after DoEvents has run on the
            ' dispatcher. Background priority lets pending higher-priority work run first. Setting
            ' DocumentText starts an asynchronous load, and DocumentCompleted is raised later. The
            ' one-second sleep blocks the calling thread after the print call before the receipt
            ' page is shown.
            Dim dispatcherOperation = System.Windows.Application.Current.Dispatcher.Invoke(DispatcherPriority.Background, New ThreadStart(AddressOf DoEvents))
            Thread.Sleep(1000)

            ' The state change comes before the page is built. A new RecipePage is created on each
            ' call and shows the PNR as its tracking code.
            RunningComponent = ComponentName.theRecipePage : CurProccess = CurentProccess.HintSelectPassengerTicket
            theRecipePage = New RecipePage()
            theRecipePage.TrackingCode.Text = TravelInfo.PNR

            InfoGrid.Visibility = System.Windows.Visibility.Hidden

            CurrentTransitioner.ShowPage(theRecipePage)

        Catch ex As Exception
            ' Errors from file reads, image loads or replacements end up here. The page switch
            ' above is then skipped, and the message carries the line reported by ErrorLogger.
            MsgShow("خطا در چاپ: " & ex.Message, True, MsgBoxStyle.Exclamation, "", CInt(ErrorLogger.GetErrorLine(ex, 0, "")))
        End Try
    End Sub

    ''' <summary>
    ''' Fills a patient receipt template from a Patient record and prints it
    ''' MelriLioSettings.PrintCount times. Payment details are taken from the PaidPatient field.
    ''' </summary>
    Private Sub PrintTebTicket(SelectedPatient As MelriLioModule.Patient)
        Try
            Dim htmlTemp As String
            ' Drugstore services use their own template when that file exists and fall back to the
            ' general template otherwise. All other service types always use the general template.
            If SelectedPatient.ServiceType = MelriLioModule.ServiceType.Drugstore Then
                If File.Exists(AppDomain.CurrentDomain.BaseDirectory & Paths.currentPrintTemplateDrugStore) Then
                    htmlTemp = (File.ReadAllText(AppDomain.CurrentDomain.BaseDirectory & Paths.currentPrintTemplateDrugStore, System.Text.Encoding.Default))
                Else
                    htmlTemp = (File.ReadAllText(AppDomain.CurrentDomain.BaseDirectory & Paths.currentPrintTemplate, System.Text.Encoding.Default))
                End If
            Else
                htmlTemp = (File.ReadAllText(AppDomain.CurrentDomain.BaseDirectory & Paths.currentPrintTemplate, System.Text.Encoding.Default))
            End If


            Dim ticketHTML As String = htmlTemp

            ticketHTML = ticketHTML.Replace("{NOBAT}", SelectedPatient.Nobat)
            ticketHTML = ticketHTML.Replace("{RECEPTIONCODE}", SelectedPatient.ReceptionCode)
            ticketHTML = ticketHTML.Replace("{PARACLINICRECEPTIONCODE}", SelectedPatient.ParaclinicReceptionCode)
            ticketHTML = ticketHTML.Replace("{PASCODE}", SelectedPatient.PasCode)
            ticketHTML = ticketHTML.Replace("{PARACLINICNAME}", SelectedPatient.ParaclinicName)
            ticketHTML = ticketHTML.Replace("{AGE}", SelectedPatient.Age)
            ticketHTML = ticketHTML.Replace("{SEX}", SelectedPatient.Sex)
            ' {BLOODGROUP} is always blanked.
            ticketHTML = ticketHTML.Replace("{BLOODGROUP}", "")
            ticketHTML = ticketHTML.Replace("{RECEPTIONDATE}", SelectedPatient.ReceptionDate)
            ticketHTML = ticketHTML.Replace("{RECEPTIONTIME}", SelectedPatient.ReceptionTime)
            ' Terminal, RRN and card number come from the PaidPatient field,
            ' not from SelectedPatient.
            ticketHTML = ticketHTML.Replace("{TERMINALNO}", PaidPatient.PaymentData.TerminalID)
            ticketHTML = ticketHTML.Replace("{RRN}", PaidPatient.PaymentData.RRN)
            ticketHTML = ticketHTML.Replace("{CARDNO}", PaidPatient.PaymentData.CardNumber)
            ticketHTML = ticketHTML.Replace("{AMOUNT}", SelectedPatient.Amount.ToString("#,#"))
            ticketHTML = ticketHTML.Replace("{PATIENTNAME}", SelectedPatient.FirstName & " " & SelectedPatient.LastName)
            ticketHTML = ticketHTML.Replace("{INSURANCENAME}", SelectedPatient.InsuranceName)
            ticketHTML = ticketHTML.Replace("{INSURANCERATE}", SelectedPatient.InsuranceRate.ToString("#,#"))
            ticketHTML = ticketHTML.Replace("{PATIENTRATE}", SelectedPatient.PatientRate.ToString("#,#"))
            ticketHTML = ticketHTML.Replace("{PAYMENTRATE}", SelectedPatient.PaymentRate.ToString("#,#"))
            ticketHTML = ticketHTML.Replace("{FREERATE}", SelectedPatient.FreeRate.ToString("#,#"))
            ticketHTML = ticketHTML.Replace("{DISCOUNTRATE}", SelectedPatient.DiscountRate.ToString("#,#"))
            ' {ALLRATE} sums patient, insurance and supplementary insurance shares, for example
            ' 40000 + 150000 + 10000 gives "200,000". As with every "#,#" field, a zero total
            ' prints as an empty string.
            ticketHTML = ticketHTML.Replace("{ALLRATE}", (SelectedPatient.PatientRate + SelectedPatient.InsuranceRate + SelectedPatient.InsuranceSupplementaryRate).ToString("#,#"))
            ticketHTML = ticketHTML.Replace("{DIFFERENTRATE}", SelectedPatient.ENDRate.ToString("#,#"))
            ticketHTML = ticketHTML.Replace("{DESCRIPTION}", SelectedPatient.ServiceDescription)
            ticketHTML = ticketHTML.Replace("{PATIENTNOTE}", SelectedPatient.Comment)
            ticketHTML = ticketHTML.Replace("{MELLICODE}", SelectedPatient.MelliCode)
            ticketHTML = ticketHTML.Replace("{BENIFICATION}", SelectedPatient.BeneficiaryName)
            ' The {DOCTORNAME} placeholder is filled with ScheduleCode.
            ticketHTML = ticketHTML.Replace("{DOCTORNAME}", SelectedPatient.ScheduleCode)
            ticketHTML = ticketHTML.Replace("{INSURANCESUPPLEMENTARYNAME}", SelectedPatient.InsuranceSupplementaryName)
            ticketHTML = ticketHTML.Replace("{INSURANCESUPPLEMETARRATE}", SelectedPatient.InsuranceSupplementaryRate.ToString("#,#"))

            ' The MelriLio logo fills {LINECOMLOGO}, the same placeholder the travel ticket uses
            ' for the line company logo.
            Dim image As System.Drawing.Image = System.Drawing.Image.FromFile(AppDomain.CurrentDomain.BaseDirectory & Paths.relativeMelriLioLogo)
            Dim imageInBase64 As String = ImageHelper.ImageToBase64String(image, ImageFormat.Jpeg)
            image.Dispose()

            ticketHTML = ticketHTML.Replace("{LINECOMLOGO}", imageInBase64)


            ' Each copy gets its own browser, handler and one-second wait, so N copies take at
            ' least N seconds. A PrintCount of zero or less loads nothing but still moves on to
            ' the receipt page.
            For i As Integer = 0 To MelriLioSettings.PrintCount - 1
                ' Reassigning webBrowserForPrinting replaces the field's reference on every pass,
                ' so only the most recently created browser is held by it.
                webBrowserForPrinting = New System.Windows.Forms.WebBrowser()
                RemoveHandler webBrowserForPrinting.DocumentCompleted, AddressOf PrintDocument
                AddHandler webBrowserForPrinting.DocumentCompleted, AddressOf PrintDocument
                webBrowserForPrinting.ScriptErrorsSuppressed = False

                webBrowserForPrinting.DocumentText = ticketHTML
                Dim dispatcherOperation = System.Windows.Application.Current.Dispatcher.Invoke(DispatcherPriority.Background, New ThreadStart(AddressOf DoEvents))
                Thread.Sleep(1000)
            Next

            RunningComponent = ComponentName.theRecipePage : CurProccess = CurentProccess.HintSelectPassengerTicket
            theRecipePage = New RecipePage()
            ' The tracking code prefers Res and falls back to ReceptionCode when Res is Nothing.
            theRecipePage.TrackingCode.Text = If(SelectedPatient.Res Is Nothing, SelectedPatient.ReceptionCode, SelectedPatient.Res)

            InfoGrid.Visibility = System.Windows.Visibility.Hidden

            CurrentTransitioner.ShowPage(theRecipePage)
        Catch ex As Exception
            ' Same reporting path as the travel ticket. Any failure, including a missing template
            ' file, stops the print loop and the page switch.
            MsgShow("خطا در چاپ: " & ex.Message, True, MsgBoxStyle.Exclamation, "", CInt(ErrorLogger.GetErrorLine(ex, 0, "")))
        End Try
    End Sub

End Class
End Namespace
