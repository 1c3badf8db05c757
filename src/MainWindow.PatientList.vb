' Receives patient lookups, patient lists and payment results from several data-source objects'
' events and moves each one onto the UI thread through MainDispatcher.Invoke. A single reception
' result becomes a bill page whose header layout depends on CurrentOptions.RoundingResult. A
' patient list becomes a grid of photo tiles and name boxes on MainCanvas, paged 60 at a time. The
' handlers share listPatientData and Countercz. A new list response resets both before
' PatientsDataFinished runs, which clears the old tiles and then stores the new list. Every
' completion handler first resets NullCount, HintGrid, ThreadActive and da_Finished, so the busy
' state ends even when an error message follows.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Media.Imaging
Imports System.Windows.Threading
Imports MelriLioModule

Namespace Brirezo
Partial Public Class MainWindow
    Inherits Window

#Region "Public Arguments"

#End Region

#Region "Division Thread Method"
    Dim HeadPageInstance As HeadPage
    Dim NextPageSlider As WpfPageTransitions.PageTransition
    ''' <summary>
    ''' Zero-based number of the tile page being shown; the first patient on page n is n*60.
    ''' </summary>
    Dim Countercz As Integer

    ''' <summary>
    ''' Must be set before ReceptionOnExecuted runs, because that method assigns its SelectedItems.
    ''' </summary>
    Dim pData As Patient ' Patient class object
    ''' <summary>
    ''' Last list response; Nothing is the signal for PatientsDataFinished to remove the previous
    ''' tiles.
    ''' </summary>
    Dim listPatientData() As Patient ' all Patients data list
#End Region


    ''' <summary>
    ''' UI-thread completion of a single reception lookup; it either reports the lookup's error or
    ''' builds and shows the pay bill page.
    ''' </summary>
    Private Sub ReceptionOnExecuted(thePatientData As Patient)
        Try
            NullCount = 0
            HintGrid.Visibility = Windows.Visibility.Hidden

            ThreadActive = False
            da_Finished = True

            ' VB string comparison treats a Nothing Error like "", so only a non-empty Error
            ' counts as a failure, and then no bill page is made.
            If thePatientData.Error <> "" Then
                MsgShow("اطلاعات طرف قرارداد در خواندن اطلاعات با مشکل مواجه شده است : " + thePatientData.Error, True, MsgBoxStyle.Exclamation, "خطا", 0)
            Else
                thePayBillPage = New PayBillPage

                ' The test amount replaces the patient's amount.
                thePayBillPage.TAmount = If(CurrentOptions.CalcPayTotal, 2000, thePatientData.Amount)

                ' The three Paraclinic styles fill identical three-item titles and values.
                ' NationalCodeStyle sets FullName and puts PatientCode first. DoctorStyle may
                ' append the doctor. Any other option uses two-item arrays.
                If CurrentOptions.RoundingResult = RoundOption.ParaclinicStyle1 Then
                    thePayBillPage.TitleInvoiceNum = {"شماره پذیرش", "شماره بیمه :", thePatientData.ParaclinicName}
                    thePayBillPage.InvoiceNum = {thePatientData.ReceptionCode, thePatientData.FirstName + " " + thePatientData.LastName, thePatientData.ParaclinicCode}

                ElseIf CurrentOptions.RoundingResult = RoundOption.ParaclinicStyle2 Then
                    thePayBillPage.TitleInvoiceNum = {"شماره پذیرش", "شماره بیمه :", thePatientData.ParaclinicName}
                    thePayBillPage.InvoiceNum = {thePatientData.ReceptionCode, thePatientData.FirstName + " " + thePatientData.LastName, thePatientData.ParaclinicCode}

                ElseIf CurrentOptions.RoundingResult = RoundOption.ParaclinicStyle3 Then
                    thePayBillPage.TitleInvoiceNum = {"شماره پذیرش", "شماره بیمه :", thePatientData.ParaclinicName}
                    thePayBillPage.InvoiceNum = {thePatientData.ReceptionCode, thePatientData.FirstName + " " + thePatientData.LastName, thePatientData.ParaclinicCode}

                ElseIf CurrentOptions.RoundingResult = RoundOption.NationalCodeStyle Then
                    thePayBillPage.FullName = thePatientData.FirstName + " " + thePatientData.LastName
                    thePayBillPage.TitleInvoiceNum = {"کد ملی :", "شماره بیمه :"}
                    thePayBillPage.InvoiceNum = {thePatientData.PatientCode, thePatientData.FirstName + " " + thePatientData.LastName, thePatientData.ParaclinicCode}

                ElseIf CurrentOptions.RoundingResult = RoundOption.DoctorStyle Then
                    thePayBillPage.FullName = thePatientData.FirstName + " " + thePatientData.LastName
                    ' Doctor is appended only if it has a non-space character; a Doctor of "  "
                    ' becomes "" after Replace, so FullName stays "First Last".
                    If thePatientData.Doctor IsNot Nothing AndAlso Not thePatientData.Doctor.Replace(" ", "") = "" Then thePayBillPage.FullName &= " - " + thePatientData.Doctor
                    thePayBillPage.TitleInvoiceNum = {"شماره پذیرش", "شماره بیمه :"}
                    thePayBillPage.InvoiceNum = {thePatientData.ReceptionCode, thePatientData.FirstName + " " + thePatientData.LastName}

                Else
                    thePayBillPage.TitleInvoiceNum = {"شماره پذیرش", "شماره بیمه :"}
                    thePayBillPage.InvoiceNum = {thePatientData.ReceptionCode, thePatientData.FirstName + " " + thePatientData.LastName}
                End If

                pData.SelectedItems = thePatientData.SelectedItems
                ' The POS result is paid for this patient.
                PaidPatient = thePatientData

                ' HeadPage is reset and ResetIma hidden before the bill page slides in; the idle timer then runs the bill page's timeout.
                HeadPageInstance = HeadPage.MainPage
                RunningComponent = ComponentName.thePayBillPage
                ResetIma.Visibility = Windows.Visibility.Hidden
                Transitioner.ShowPage(thePayBillPage)

            End If
        Catch ex As Exception
            ' The last MsgShow argument is the error line that ErrorLogger.GetErrorLine reads from
            ' the exception.
            MsgShow("در برنامه خطایی رخ داده است : " + ex.Message, True, MsgBoxStyle.Exclamation, "", CInt(ErrorLogger.GetErrorLine(ex, 0, "")))
        End Try
    End Sub

    Private Sub OnPatientReceiptDataReceived(thePatientRespData As Patient) Handles MS.PatientRecieptDataRecieved
        ' Dispatcher.Invoke runs the handler on MainDispatcher's thread at Background priority and
        ' blocks the raising thread until it returns.
        MainDispatcher.Invoke(DispatcherPriority.Background, New PatientDelegate(AddressOf PatientReceiptDataFinished), thePatientRespData)
    End Sub

    ''' <summary>
    ''' Reached when a reception number was not found: it shows the patient's code, then falls back
    ''' to GetParaclinicsPatientsData with the same patient.
    ''' </summary>
    Private Sub PatientReceiptDataFinished(thePatientRespData As Patient)
        NullCount = 0
        HintGrid.Visibility = Windows.Visibility.Hidden

        ThreadActive = False
        da_Finished = True

        MsgShow("شماره پذیرش یافت نشد ! : " + thePatientRespData.PatientCode, False, MsgBoxStyle.Exclamation, "خطا", 0)

        GetParaclinicsPatientsData(thePatientRespData)
    End Sub

    Private Sub OnPatientsDataReceived(thePatientsDataResp() As Patient) Handles TP.PatientsDataRecieved, Ra.PatientsDataRecieved, MS.PatientsDataRecieved
        ' Clearing these before dispatching makes PatientsDataFinished remove the old tiles and
        ' start from page 1.
        listPatientData = Nothing
        Countercz = 0
        MainDispatcher.Invoke(DispatcherPriority.Background, New PatientsDelegate(AddressOf PatientsDataFinished), thePatientsDataResp)
    End Sub

    Private Sub PatientsDataFinished(thePatientsDataResp() As Patient) ' Finished
        NullCount = 0
        HintGrid.Visibility = Windows.Visibility.Hidden

        ThreadActive = False
        da_Finished = True

        ' Only a one-item response whose item carries an Error is a failure; longer lists are
        ' drawn even if items have errors.
        If thePatientsDataResp IsNot Nothing AndAlso thePatientsDataResp.Count = 1 AndAlso thePatientsDataResp(0).Error <> "" Then
            MsgShow("اطلاعات طرف قرارداد در خواندن اطلاعات با مشکل مواجه شده است : " + thePatientsDataResp(0).Error, True, MsgBoxStyle.Exclamation, "خطا", 0)
        Else
            ' OnPatientsDataReceived and TravelNexPre_Down clear listPatientData before calling, so
            ' every new response and every page turn removes the previous page's tiles and names first.
            If listPatientData Is Nothing Then

                ' Matching children are gathered into lists first, because removing from Children
                ' inside For Each over it would break the enumeration.
                Dim patientImage = New List(Of Image)
                For Each item In MainCanvas.Children.OfType(Of Image)()
                    If item.Name.Contains("photo") Then ' find images with "photo" name
                        patientImage.Add(item)
                    End If
                Next
                For i As Integer = 0 To patientImage.Count - 1
                    MainCanvas.Children.Remove(patientImage(i))
                Next
                Dim patientTxt = New List(Of TextBox)
                For Each t In MainCanvas.Children.OfType(Of TextBox)()
                    If t.Name.Contains("titel") Then ' find textboxes with "titel" name
                        patientTxt.Add(t)
                    End If
                Next
                For i As Integer = 0 To patientTxt.Count - 1
                    MainCanvas.Children.Remove(patientTxt(i))
                Next

            End If

            ' 20 rows by 3 columns gives 60 tiles per page; a response of 60 or fewer shrinks
            ' ImagEnd to its length and leaves the paging controls as they were.
            Dim PageNum As Integer = 20 ' each column will contain 20 persons
            Dim ImagEnd As Integer = PageNum * 3 ' each page will contain 3 columns
            Dim NextEnabled = True
            If thePatientsDataResp.Length <= ImagEnd Then
                ImagEnd = thePatientsDataResp.Length
                NextEnabled = False
            End If

            ' With 150 patients on page Countercz=2, Min(60, 150-120)=30 tiles are drawn, for
            ' indices 120 to 149.
            For i As Integer = 0 To Math.Min(ImagEnd, thePatientsDataResp.Length - Countercz * ImagEnd) - 1
                ' Tile i of page Countercz maps to patient Countercz*60 + i; the last page draws only
                ' the patients left.
                Dim index As Integer = Countercz * PageNum * 3 + i

                Dim bitPatient As BitmapImage = LoadBitmap("/Images/nouser.png", True) ' declare BitmapImage variable and set it to nouser.png image
                Dim ss As Decimal = 1.5D
                ' Column i\20 is offset by (-column + columns/2 - 0.5) tile widths from the screen
                ' centre. With 60 tiles, columns 0, 1 and 2 get +1, 0 and -1, so column 0 is
                ' rightmost. Rows step down by the scaled height plus 5 from a tenth of the screen
                ' height.
                Dim imgPatient As Image = NewImage(((ScreenWidth / 2) + (0 - i \ PageNum + (ImagEnd \ PageNum) / 2 - 0.5) * Convert.ToDouble(bitPatient.PixelWidth / ss + 5)), ((ScreenHeight / 10) + (i Mod PageNum) * (bitPatient.PixelHeight / ss + 5)), Convert.ToInt32(bitPatient.PixelWidth / ss), Convert.ToInt32(bitPatient.PixelHeight / ss), "photo" & index, "/Images/nouser.png", False)
                ' The Patient rides on the image's Tag, so the touch or mouse handler can read
                ' which patient was chosen.
                imgPatient.Tag = thePatientsDataResp(index)
                MainCanvas.Children.Add(imgPatient) ' add imgPatient to the canvas
                Panel.SetZIndex(imgPatient, 10)
                ' Only one input handler is attached, chosen by isTouch.
                If isTouch Then
                    AddHandler imgPatient.TouchDown, AddressOf ImageDown
                Else
                    AddHandler imgPatient.MouseDown, AddressOf ImageMouseDown
                End If

                ' The name box starts at the tile's top-left with the tile's width; its "titel" &
                ' index name lets the cleanup above find it later.
                Dim t = NewTextBox(imgPatient.Margin.Left, imgPatient.Margin.Top, imgPatient.Width, 250 * ScreenRatio.ResolutionY, thePatientsDataResp(index).FirstName + " " + thePatientsDataResp(index).LastName, "titel" & index, "Family", 36 * ScreenRatio.ResolutionX, TextAlignment.Center, Brushes.Black, False, FlowDirection.RightToLeft, 10, TextWrapping.NoWrap, TextBoxStyle.Label, False) ' settings of the textbox which will contain the person's full name
                Dim txtSize As Integer = MeasureText(t.Text, t.FontFamily, t.FontStyle, t.FontWeight, t.FontStretch, CInt(t.FontSize)).Width ' measure string for name textbox

                ' Font size drops by one per pass until the measured name fits the tile width, and
                ' the box moves down one unit per step.
                While txtSize > imgPatient.Width
                    t.FontSize -= 1 ' decrement Font Size
                    txtSize = MeasureText(t.Text, t.FontFamily, t.FontStyle, t.FontWeight, t.FontStretch, CInt(t.FontSize)).Width ' measure again
                    t.Margin = New Thickness(t.Margin.Left, t.Margin.Top + 1, t.Margin.Right, t.Margin.Bottom)
                End While

                MainCanvas.Children.Add(t)
                Panel.SetZIndex(imgPatient, 10)
            Next

            ' Arrows and the page label are only updated when the list spans more than one page.
            If NextEnabled = True Then
                ' With 150 patients, (150 - 1)\60 = 2, so Next shows on pages 1 and 2 and not on page 3.
                ' Each arrow is hidden where there is no page in its direction.
                If Countercz < (thePatientsDataResp.Length - 1) \ ImagEnd Then
                    ImaNex.Visibility = Windows.Visibility.Visible
                Else
                    ImaNex.Visibility = Windows.Visibility.Hidden
                End If
                If Countercz > 0 Then ImaPre.Visibility = Windows.Visibility.Visible Else ImaPre.Visibility = Windows.Visibility.Hidden

                PageTxt.Visibility = Windows.Visibility.Visible
                ' With 150 patients on the first page, the label reads 1, the separator, then
                ' (149\60)+1 = 3.
                PageTxt.Text = Countercz + 1 & "از" & (thePatientsDataResp.Length - 1) \ ImagEnd + 1
            End If

        End If

        ' The list is kept even on the error path; TravelNexPre_Down draws its pages from it.
        listPatientData = thePatientsDataResp ' send thePatientsDataResp data to listPatientData
    End Sub

    Private Sub OnPatientPaymentDataSend(thePatientRespData As Patient) Handles TP.PatientPaymentDataSend, Ra.PatientPaymentDataSend, TH.PatientPaymentDataSend, MS.PatientPaymentDataSend, Rz.PatientPaymentDataSend, PD.PatientPaymentDataSend, MA.PatientPaymentDataSend
        ' Only results with Raise set reach ShowPatientPayment; the others are dropped here.
        If thePatientRespData.Raise Then MainDispatcher.Invoke(DispatcherPriority.Background, New PatientDelegate(AddressOf ShowPatientPayment), thePatientRespData)
    End Sub
End Class
End Namespace
