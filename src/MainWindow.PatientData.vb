' Takes the patient record returned by the payment and reservation modules and turns it into the
' kiosk's next step. ReservationCallBack and ShowPatientData both begin the same way: they clear
' the waiting state (NullCount, the hint grid, ThreadActive, da_Finished), so either path ends the
' pending request. ReservationCallBack then hands the record to the start routine of the
' configured provider. Events from the six module objects pass through OnPatientDataRecieved onto
' the UI dispatcher. ShowPatientData then stores the record in Patient and shows either the phone
' input page or the price acceptance page.
Imports Newtonsoft.Json
Imports WpfPageTransitions

Namespace Brirezo
Partial Public Class MainWindow
    Inherits System.Windows.Window

    ''' <summary>
    ''' Set to Normal, Online or CellPhone below, depending on the error path or on whether
    ''' Security2 requires a phone number.
    ''' </summary>
    Private KhadamatType As KhadamatTypes
    Private theFullTransitionPage As PageTransition

    Private Sub ReservationCallBack(ByVal p As MelriLioModule.Patient)
        NullCount = 0
        HintGrid.Visibility = System.Windows.Visibility.Hidden
        ThreadActive = False
        da_Finished = True
        ' A Nothing or empty Error counts as success, so only a non-empty message takes the error
        ' branch.
        If p.Error Is Nothing OrElse p.Error = "" Then
            ' A payment starts only if end-rate checking is off or ENDRate is 0. For example, with
            ' CheckEndRate True and ENDRate 5, no branch runs and the callback ends with only the
            ' waiting state cleared.
            If Not theTerminalConfiguration.CheckEndRate Or p.ENDRate = 0 Then
                ' AutoLanguage comes before every provider: it switches the UI culture and starts
                ' no payment.
                If theTerminalConfiguration.AutoLanguage Then
                    SelectTheFallBackLanguage()
                ElseIf theTerminalConfiguration.ProviderType = Providers.Provider1 Then
                    StartMelriLioPayment(p)
                ElseIf theTerminalConfiguration.ProviderType = Providers.Provider2 Then
                    StartEvveroPayment(p, True)
                ElseIf theTerminalConfiguration.ProviderType = Providers.Provider3 Then
                    ' Subtype 3 of provider 3 uses the da2_Start route. Every other subtype uses
                    ' the regular GardaBex start.
                    If theTerminalConfiguration.ProviderSubType = 3 Then
                        RequestProvider3Special(p)
                    Else
                        StartGardaBexPayment(p)
                    End If
                ElseIf theTerminalConfiguration.ProviderType = Providers.Provider4 Then
                    StartTalsarelPayment(p)
                ElseIf theTerminalConfiguration.ProviderType = Providers.Provider5 Then
                    StartPeyvandPayment(p)
                ElseIf theTerminalConfiguration.ProviderType = Providers.Provider6 Then
                    StartMicroAfzarPayment(p)
                ElseIf theTerminalConfiguration.ProviderType = Providers.Provider7 Then
                    StartRozanehPayment(p)
                End If
            End If
        Else
            ' Even on failure the service type is recorded: ENDRate 0 gives Normal, and any other
            ' value gives Online.
            If p.ENDRate = 0 Then
                KhadamatType = KhadamatTypes.Normal
            Else
                KhadamatType = KhadamatTypes.Online
            End If
            MsgShow(": " & ("خطای سیستمی") & " : " & p.Error, True, MsgBoxStyle.Exclamation, "", 0)
        End If
    End Sub

    ''' <summary>
    ''' Provider 3's other form: GardaBex's second payment report (da2_Start), asking for the print data.
    ''' </summary>
    Private Sub RequestProvider3Special(ByVal p As MelriLioModule.Patient)
        ' Both flags are set on the record before it goes to da2_Start, so the module receives
        ' them with the request.
        p.Raise = True
        p.GetPrintData = True
        StartPatientPayment(AddressOf MS.da2_Start, p)
    End Sub

    ''' <summary>
    ''' The screens fall back on the language that the system is installed in.
    ''' </summary>
    Private Sub SelectTheFallBackLanguage()
        ' Only the calling thread's UI culture changes. CultureInfo throws if GetOSLanguage
        ' returns a name it does not recognise.
        System.Threading.Thread.CurrentThread.CurrentUICulture = New Globalization.CultureInfo(GetOSLanguage())
    End Sub

    ''' <summary>
    ''' The modules may raise this event off the UI thread. Invoke blocks the raising thread until
    ''' ShowPatientData has run on MainDispatcher at Background priority.
    ''' </summary>
    Private Sub OnPatientDataRecieved(ByVal p As MelriLioModule.Patient) Handles Ra.PatientDataRecieved, TH.PatientDataRecieved, MS.PatientDataRecieved, Rz.PatientDataRecieved, PD.PatientDataRecieved, MA.PatientDataRecieved
        MainDispatcher.Invoke(System.Windows.Threading.DispatcherPriority.Background, New PatientDataDelegate(AddressOf ShowPatientData), p)
    End Sub

    Private Sub ShowPatientData(ByVal p As MelriLioModule.Patient)
        NullCount = 0
        ' The barcode pages may not have been created yet, so each one is checked for Nothing
        ' before its LastClick is cleared.
        If Not theReadBarcodePageInput Is Nothing Then theReadBarcodePageInput.LastClick = False
        If Not theReadBarcodePage Is Nothing Then theReadBarcodePage.LastClick = False
        HintGrid.Visibility = System.Windows.Visibility.Hidden
        ThreadActive = False
        da_Finished = True
        ' On error only Patient.Error is updated; the stored Patient object itself is kept.
        If Not (p.Error Is Nothing OrElse p.Error = "") Then
            Patient.Error = p.Error
            MsgShow("خطای سیستمی: " & p.Error, True, MsgBoxStyle.Exclamation, "", 0)
        Else
            ' This branch and the Else branch do the same work. Because Patient is set to p first,
            ' reading Mobile from Patient or from p gives the same value.
            If theTerminalConfiguration.ProviderType = Providers.Provider3 AndAlso theTerminalConfiguration.ProviderSubType = 2 Then
                ReturnIma.Visibility = System.Windows.Visibility.Visible
                ResetIma.Visibility = System.Windows.Visibility.Visible
                Patient = p
                If theTerminalConfiguration.Security2 Then
                    KhadamatType = KhadamatTypes.CellPhone
                    ' A new phone page is built on each arrival. The length limits allow between 2
                    ' and 11 characters.
                    thePhonePage = New InputPage(False)
                    thePhonePage.theInputType = InputPage.InputType.Phone
                    thePhonePage.LastClick = False
                    thePhonePage.InitialValue = If(Patient.Mobile Is Nothing = True, "", Patient.Mobile)
                    thePhonePage.MaxLength = 11
                    thePhonePage.MinLength = 2
                    thePhonePage.InitialValue = "*** *** ****"
                    thePhonePage.Title.Text = ""
                    Transitioner.ShowPage(thePhonePage)
                Else
                    KhadamatType = KhadamatTypes.Normal
                    ' A new price page is built with the received record and the current
                    ' theTravelCondition.
                    theAcceptPricePage = New AcceptPricePage()
                    theAcceptPricePage.Patient = p
                    theAcceptPricePage.TravelCondition = theTravelCondition
                    theAcceptPricePage.LastClick = False
                    Transitioner.ShowPage(theAcceptPricePage)
                End If
            Else
                ReturnIma.Visibility = System.Windows.Visibility.Visible
                ResetIma.Visibility = System.Windows.Visibility.Visible
                ' The phone page's approval reads the patient from Patient too.
                Patient = p
                If theTerminalConfiguration.Security2 Then
                    KhadamatType = KhadamatTypes.CellPhone
                    thePhonePage = New InputPage(False)
                    thePhonePage.theInputType = InputPage.InputType.Phone
                    thePhonePage.LastClick = False
                    thePhonePage.InitialValue = If(p.Mobile Is Nothing = True, "", p.Mobile)
                    thePhonePage.MaxLength = 11
                    thePhonePage.MinLength = 2
                    thePhonePage.InitialValue = "*** *** ****"
                    thePhonePage.Title.Text = ""
                    Transitioner.ShowPage(thePhonePage)
                Else
                    KhadamatType = KhadamatTypes.Normal
                    ' The page receives Patient, which was just set to p, so it gets the same
                    ' object as the branch above.
                    theAcceptPricePage = New AcceptPricePage()
                    theAcceptPricePage.Patient = Patient
                    theAcceptPricePage.TravelCondition = theTravelCondition
                    theAcceptPricePage.LastClick = False
                    Transitioner.ShowPage(theAcceptPricePage)
                End If
            End If
        End If
    End Sub

End Class
End Namespace
