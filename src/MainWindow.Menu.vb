Namespace Brirezo
''' <summary>
''' What the main menu and the hospital payment keep between taps (lists, the chosen patient, the search),
''' the site settings they read, and the steps between them that no other file holds.
''' </summary>
Partial Public Class MainWindow

#Region "Main menu state"
    Private TerminalsList As TravelModule.Company()
    Private ParaclinicList As MelriLioModule.Paraclinic()
    Private WayList As MelriLioModule.Paraclinic()
    Private DoctorList As MelriLioModule.Doctor()
    Private WayCondition As MelriLioModule.SearchCondition
    Private PatientParray As MelriLioModule.Patient
    Private PatientThread As Thread
    Private CurrentIma, LastCalendarName, LastItemName, LastButtonName As String
    Private ReservationCondition As TravelModule.Travel
    Private Ticket As String = ""
    Private OrginSelectId As Integer
    Private DateToCompare As Brirezo_Date
    Private GregorianDate, TodayDate, SearchTime As String
#End Region

#Region "Site settings of the payment (appSettings MainWindow.Member)"
    ''' <summary>The site; each *_CID names the site a branch of the invoice is for. No site matches by default.</summary>
    Private Shared ReadOnly LCID As Integer = SettingReader.Read("MainWindow.LCID", 0)
    Private Shared ReadOnly FRA_CID As Integer = SettingReader.Read("MainWindow.FRA_CID", 1036)
    Private Shared ReadOnly Aleman_CID As Integer = SettingReader.Read("MainWindow.Aleman_CID", 1031)
    Private Shared ReadOnly Hindi_CID As Integer = SettingReader.Read("MainWindow.Hindi_CID", 1081)
    Private Shared ReadOnly ENU_CID As Integer = SettingReader.Read("MainWindow.ENU_CID", 1033)
    Private Shared ReadOnly exe_CID As Integer = SettingReader.Read("MainWindow.exe_CID", 1065)
    Private Shared ReadOnly france_cid As Integer = SettingReader.Read("MainWindow.france_cid", 3084)
    ''' <summary>The POS accounts (comma-separated) the bill is split over; empty when the split goes by IBAN.</summary>
    Private Shared ReadOnly PriceAutoPOS As List(Of String) = SettingReader.Read("MainWindow.PriceAutoPOS", "").Split({","c}, StringSplitOptions.RemoveEmptyEntries).ToList()
    Private Shared ReadOnly BMO_USESHETAB_PCPOS As Integer = SettingReader.Read("MainWindow.BMO_USESHETAB_PCPOS", 0)
    Private Shared ReadOnly BMO_TIMEDELAY As Decimal = SettingReader.Read("MainWindow.BMO_TIMEDELAY", 0D)
    Private Shared ReadOnly TestMode As Boolean = E.Config.TestMode
    ''' <summary>The list tiles' pictures (a closed one for lists with no schedules; the company group's icon is the prefix and its id).</summary>
    Private Shared ReadOnly ButtonImage As String = SettingReader.Read("MainWindow.ButtonImage", "Images\Button.png")
    Private Shared ReadOnly ClosedButtonImage As String = SettingReader.Read("MainWindow.ClosedButtonImage", "Images\ClosedButton.png")
    Private Shared ReadOnly GroupImagePrefix As String = SettingReader.Read("MainWindow.GroupImagePrefix", "Images\Group")
    ''' <summary>Which ways of the list are offered (comma-separated True/False).</summary>
    Private Shared ReadOnly EnabledWays As Boolean() = SettingReader.Read("MainWindow.EnabledWays", "True").Split(","c).Select(Function(x) CBool(x)).ToArray()

    Private CardPlusErrorPayZero As Boolean
    Private LastPatient As MelriLioModule.Patient
#End Region

#Region "Receipt state"
    Private PrintStatus As CopyPrintStatus
    Private MyPath As Descendants

    Private Enum CopyPrintStatus
        None
        CashPayment
    End Enum
    Private Enum Descendants
        None
        Reception
    End Enum
    Private Enum c3d034f4c5dc1b259ddc47cdf51e9d4e1
        None
        c411fc62e74736d0910ff8aacc9905794
    End Enum
    Private Enum HeadPage
        None
        MainPage
    End Enum
    Public Enum ScreenMode
        None
    End Enum
    Private Enum AppState
        None
    End Enum
    Private Enum PageDisplayMode
        None
        OrgdInfo
    End Enum
    Private Enum PageKinds
        None
    End Enum
    Private Enum KhadamatTypes
        Normal
        Online
        CellPhone
    End Enum
#End Region

    ''' <summary>A Soltavan paraclinic tile: is the tapped tile (CurrentIma, still on the canvas) the one with this id?</summary>
    Private Function IsCurrentParaclinicId(id As Integer) As Boolean
        Return MainCanvas.Children.OfType(Of Image)().Any(Function(x) x.Name = CurrentIma AndAlso id.Equals(x.Tag))
    End Function

    ''' <summary>The paraclinic whose id the tapped tile set as PatientParray.ParaclinicCode.</summary>
    Private Function IsCurrentParaclinic(p As MelriLioModule.Paraclinic) As Boolean
        Return CStr(p.ID) = PatientParray.ParaclinicCode
    End Function

    Private Sub FixPrintScreen(state As PrintModule.PrintState)
        PrintModule.CurrentState = state
    End Sub

    ''' <summary>A patient tile of the list ("photo", Tag holds the patient) goes through Circle_Down's CalIma lookup of the picked patient.</summary>
    Private Sub ImageDown(sender As Object, e As EventArgs)
        Circle_Down(sender, e)
    End Sub

    Private Sub ImageMouseDown(sender As Object, e As EventArgs)
        ImageDown(sender, e)
    End Sub

    ''' <summary>After a reception code was not found, the day's patient list of that paraclinic is asked for.</summary>
    Private Sub GetParaclinicsPatientsData(p As MelriLioModule.Patient)
        ShowWaitHint()
        WayCondition.Paraclinic_InventoryID = CInt(Val(p.ParaclinicCode))
        Dim WayThread = New Thread(New ParameterizedThreadStart(AddressOf MS.GetStreamForDoctor))
        WayThread.Start(WayCondition)
    End Sub

    ''' <summary>
    ''' The hospital module reported the payment (PatientPaymentDataSend): an error is shown, otherwise the
    ''' receipt is printed and RecipePage shows the tracking code.
    ''' </summary>
    Private Sub ShowPatientPayment(p As MelriLioModule.Patient)
        NullCount = 0
        HintGrid.Visibility = Visibility.Hidden
        ThreadActive = False
        da_Finished = True
        If Not (p.Error Is Nothing OrElse p.Error = "") Then
            MsgShow("خطای سیستمی: " & p.Error, True, MsgBoxStyle.Exclamation, "", 0)
        Else
            printReceiptByBrowser(p)
        End If
    End Sub

    ''' <summary>
    ''' The terminal waits to acknowledge an approved payment: the wait is recorded, the busy state holds the idle
    ''' timer (tim_Elapsed keeps NullCount at 0 while ThreadActive) and the hint is shown, until the module's
    ''' payment report (ShowPatientPayment) clears them.
    ''' </summary>
    Private Sub thePayBillPage_WaitforAck(PosResponse As POS.POS.POSResponseData) Handles thePayBillPage.WaitforAck
        WaitforAck_Raised = True
        Dispatcher.Invoke(Sub()
                              NullCount = 0
                              ShowWaitHint()
                          End Sub)
    End Sub

#Region "After the POS: the hospital module's payment thread"
    ''' <summary>The busy hint over the screen, while a worker thread runs; the idle timer holds (ThreadActive).</summary>
    Private Sub ShowWaitHint()
        HintGrid.Visibility = Visibility.Visible
        ThreadActive = True
        da_Finished = False
        da1_Completed(Nothing, Nothing)
    End Sub

    ''' <summary>Shows the busy hint and starts the module's payment with the paid patient (Raise set: the module reports back).</summary>
    Private Sub StartPatientPayment(start As ParameterizedThreadStart, p As MelriLioModule.Patient)
        ShowWaitHint()
        Dim payThread As New Thread(start)
        payThread.Start(p)
    End Sub

    Private Sub StartMelriLioPayment(p As MelriLioModule.Patient)
        p.Raise = True
        StartPatientPayment(AddressOf TP.tp1_Start, p)
    End Sub

    Private Sub StartEvveroPayment(p As MelriLioModule.Patient, raise As Boolean)
        p.Raise = raise
        StartPatientPayment(AddressOf Ra.ra1_Start, p)
    End Sub

    Private Sub StartGardaBexPayment(p As MelriLioModule.Patient)
        p.Raise = True
        p.GetPrintData = True
        StartPatientPayment(AddressOf MS.da1_Start, p)
    End Sub

    Private Sub StartTalsarelPayment(p As MelriLioModule.Patient)
        p.Raise = True
        StartPatientPayment(AddressOf TH.th1_Start, p)
    End Sub

    Private Sub StartPeyvandPayment(p As MelriLioModule.Patient)
        p.Raise = True
        StartPatientPayment(AddressOf PD.pd1_Start, p)
    End Sub

    Private Sub StartMicroAfzarPayment(p As MelriLioModule.Patient)
        p.Raise = True
        StartPatientPayment(AddressOf MA.ma1_Start, p)
    End Sub

    Private Sub StartRozanehPayment(p As MelriLioModule.Patient)
        p.Raise = True
        StartPatientPayment(AddressOf Rz.rz1_Start, p)
    End Sub

    ''' <summary>The bill is printed without a provider code (Valnelor.PrintWithoutCodeDKHL): the paid patient's receipt, at once.</summary>
    Private Sub PrintPaidPatientReceipt()
        ShowPatientPayment(PaidPatient)
    End Sub

    ''' <summary>The terminal cancelled the purchase: the reason is shown and the kiosk goes home.</summary>
    Private Sub ValnelorChoosen(reason As String)
        MsgShow(reason, True, MsgBoxStyle.Exclamation, "", 0)
        BackToHome()
    End Sub

    ''' <summary>The receipt page was closed: back to the home screen.</summary>
    Private Sub RecipeClosed()
        BackToHome()
    End Sub
#End Region

#Region "Printing"
    ''' <summary>The travel ticket's issue date and time when the provider gave none: now.</summary>
    Private ReadOnly Property IssueDate As Date
        Get
            Return Date.Now
        End Get
    End Property

    Private ReadOnly Property IssueTime As Date
        Get
            Return Date.Now
        End Get
    End Property

    ''' <summary>The travel whose ticket is printed: the paid travel, kept as PaidTravel when it was reserved.</summary>
    Private ReadOnly Property TravelCurrentInfo As Object
        Get
            Return PaidTravel
        End Get
    End Property

    ''' <summary>Lets the loading browser run between copies (queued at Background priority, it does nothing itself).</summary>
    Private Sub DoEvents()
    End Sub

    ''' <summary>A Code 39 barcode of the text, drawn in the given size; vertical turns it a quarter.</summary>
    Private Function GenerateBarCode39(text As String, width As Integer, height As Integer, vertical As Boolean) As System.Drawing.Image
        Dim writer As New ZXing.BarcodeWriter With {
            .Format = ZXing.BarcodeFormat.CODE_39,
            .Options = New ZXing.Common.EncodingOptions With {.Width = If(vertical, height, width), .Height = If(vertical, width, height), .PureBarcode = True}}
        Dim image As System.Drawing.Bitmap = writer.Write(text)
        If vertical Then image.RotateFlip(System.Drawing.RotateFlipType.Rotate90FlipNone)
        Return image
    End Function

    Private Function GetOSLanguage() As String
        Return Globalization.CultureInfo.InstalledUICulture.Name
    End Function
#End Region

End Class
End Namespace
