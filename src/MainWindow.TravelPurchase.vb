Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Threading
Imports WpfPageTransitions

Namespace Brirezo
Partial Public Class MainWindow
    Inherits System.Windows.Window

    Private Type_Page As Pages
    Dim T_Travel As TravelModule.Travel
    ''' <summary>
    ''' The title of the purchase's messages.
    ''' </summary>
    Private Const Message As String = "پیام"
    Private secondender As New System.Timers.Timer
    Private FunResult As New System.Timers.Timer

    Private Enum Pages
        PayBillPage
        SelectPassengerNumberIxmemex
        EnterFullInfo
        EnterTicket
        EnterPhone
    End Enum

    ''' <summary>
    ''' The passenger accepted the travel's price: the provider reserves it, and TravelReserved then
    ''' opens the payment page.
    ''' </summary>
    Private Sub theAcceptPricePage_ApproveDown(ByVal Travel As TravelModule.Travel) Handles theAcceptPricePage.ApproveDown
        ShowWaitHint()
        theTravel = Travel
        AddReservedHandler(Travel)
        Dim TheTh As New System.Threading.Thread(AddressOf PerformReservation)
        TheTh.Start(Travel)
    End Sub

    ''' <summary>
    ''' Attaches TravelReserved to the reservation event of the kiosk's provider, the one that
    ''' _TravelReserved detaches; Valnelor reports the sale of an SMS reservation on SMSTicketReserved.
    ''' </summary>
    Private Sub AddReservedHandler(ByVal Travel As TravelModule.Travel)
        Select Case Travel_Vahed
            Case VahedType.Valnelor
                If Travel.ReserveType = TravelModule.ReserveType.SMS Then
                    AddHandler ValnelorModule.SMSTicketReserved, AddressOf TravelReserved
                Else
                    AddHandler ValnelorModule.Reserved, AddressOf TravelReserved
                End If
            Case VahedType.Nira
                AddHandler NiraModule.Reserved, AddressOf TravelReserved
            Case VahedType.Ixmemex, VahedType.IxmemexSMS
                AddHandler IxmemexModule.Reserved, AddressOf TravelReserved
        End Select
    End Sub

    ''' <summary>
    ''' The worker thread of a reservation: the provider's Reserve (for an SMS reservation Valnelor's
    ''' SaleSMSReserve), which raises the event that AddReservedHandler attached.
    ''' </summary>
    Private Sub PerformReservation(ByVal Travel As Object)
        Select Case Travel_Vahed
            Case VahedType.Valnelor
                If Travel.ReserveType = TravelModule.ReserveType.SMS Then
                    ValnelorModule.SaleSMSReserve(Travel)
                Else
                    ValnelorModule.Reserve(Travel)
                End If
            Case VahedType.Nira
                NiraModule.Reserve(Travel)
            Case VahedType.Ixmemex, VahedType.IxmemexSMS
                IxmemexModule.Reserve(Travel)
        End Select
    End Sub

    Public Sub _TravelReserved(ByVal Travel As TravelModule.Travel)

        ' Unsubscribes from the carrier module so a later Reserved event from it does not call
        ' this handler again.
        Try
            Select Case Travel_Vahed
                Case VahedType.Valnelor

                    ' Valnelor raises SMS and internet reservations on different events, so the
                    ' handler removed must match the reserve type.
                    If Travel.ReserveType = TravelModule.ReserveType.SMS Then
                        RemoveHandler ValnelorModule.SMSTicketReserved, AddressOf TravelReserved
                    Else
                        RemoveHandler ValnelorModule.Reserved, AddressOf TravelReserved
                    End If
                Case VahedType.Nira
                    RemoveHandler NiraModule.Reserved, AddressOf TravelReserved
                Case VahedType.Ixmemex, VahedType.IxmemexSMS
                    RemoveHandler IxmemexModule.Reserved, AddressOf TravelReserved
            End Select


        ' Clears LastClick on the page that sent the request, using the same carrier and
        ' reserve-type choice as the error branch below.
        If Travel_Vahed = VahedType.IxmemexSMS Or Travel_Vahed = VahedType.Ixmemex Then
            If Travel_Local Then
                theSelectPassengerNumberPageIxmemex.LastClick = False
            Else
                theEnterPassengerDataPage.LastClick = False
            End If
        Else
            If Travel.ReserveType = TravelModule.ReserveType.SMS Or Travel.ReserveType = TravelModule.ReserveType.Internet Then
                ' An SMS reservation from the ticket-code page comes without the ticket-number page.
                If theTicketNoPage IsNot Nothing Then theTicketNoPage.LastClick = False
            Else
                ' A reservation from the passenger data page (Nira) may come before any phone page.
                If thePhonePage IsNot Nothing Then thePhonePage.LastClick = False
            End If
        End If


        ' Ends the waiting state and stops both timers before the result is handled, on success
        ' and on error alike.
        NullCount = 0
        HintGrid.Visibility = Visibility.Collapsed
        ThreadActive = False
        da_Finished = True
        secondender.Stop()
        FunResult.Stop()
        T_Travel = Travel

            If Travel.Error = "" Then
                ' The travel that the card payment buys (thePayBillPage_App).
                PaidTravel = Travel
                thePayBillPage = New PayBillPage

                ' In test mode the amount is fixed at 2000 instead of the ticket price.
                If CanTest Then
                    thePayBillPage.TAmount = 2000
                Else
                    thePayBillPage.TAmount = Travel.TPrice
                End If

                Select Case Travel_Vahed
                    Case VahedType.Valnelor
                        thePayBillPage.TitleInvoiceNum = New String() {"شماره بلیط:"}
                        ' Shows the reservation number while the ticket number is still Nothing.
                        thePayBillPage.InvoiceNum = New String() {If(Travel.TicketNo Is Nothing, Travel.ReserveNo, Travel.TicketNo)}

                    Case VahedType.Nira
                        thePayBillPage.TitleInvoiceNum = New String() {"شماره بلیط:"}
                        thePayBillPage.InvoiceNum = New String() {Travel.PNR}


                    Case VahedType.IxmemexSMS
                        ' One name and one ticket ID per seat, so the titles and the numbers line
                        ' up by index.
                        Dim asr As New List(Of String)
                        Dim ID As New List(Of String)
                        For i = 0 To Travel.SelectedSeats.Length - 1
                            asr.Add(Travel.SelectedSeats(i).FirstName & " " & Travel.SelectedSeats(i).LastName)
                            ID.Add(Travel.SelectedSeats(i).TicketID)
                        Next
                        thePayBillPage.TitleInvoiceNum = asr.ToArray
                        thePayBillPage.InvoiceNum = ID.ToArray


                    Case VahedType.Ixmemex

                        Dim asr As New List(Of String)
                        Dim ID As New List(Of String)
                        ' With more than 8 seats only indexes 0 to 8 are listed, so 10 seats give
                        ' nine QR codes and an empty title array.
                        If Travel.SelectedSeats.Length > 8 Then

                            For i = 0 To 8 Step 1
                                asr.Add(Travel.SelectedSeats(i).QR)
                            Next


                        ElseIf Travel.SelectedSeats.Length > 4 Then
                            asr.Add("QR کد")
                            For i = 0 To Travel.SelectedSeats.Length - 1
                                asr.Add(Travel.SelectedSeats(i).QR)
                            Next


                        Else
                            For i = 0 To Travel.SelectedSeats.Length - 1
                                asr.Add(Travel.SelectedSeats(i).TicketID)
                                asr.Add(Travel.SelectedSeats(i).QR)
                                ID.Add(Travel.SelectedSeats(i).FirstName & " " & Travel.SelectedSeats(i).LastName)
                                ID.Add("")
                            Next


                        End If

                        ' In this branch the names sit in ID and the codes in asr, so the
                        ' assignment is the reverse of the IxmemexSMS case.
                        thePayBillPage.TitleInvoiceNum = ID.ToArray
                        thePayBillPage.InvoiceNum = asr.ToArray
                End Select


                RunningComponent = ComponentName.thePayBillPage
                ResetIma.Visibility = Visibility.Collapsed
                Transitioner.ShowPage(thePayBillPage)

            Else
                ' On error Type_Page goes back to the page the request came from.
                If Travel_Vahed = VahedType.IxmemexSMS Or Travel_Vahed = VahedType.Ixmemex Then
                    If Travel_Local Then
                        Type_Page = Pages.SelectPassengerNumberIxmemex
                    Else
                        Type_Page = Pages.EnterFullInfo
                    End If
                Else

                    If Travel.ReserveType = TravelModule.ReserveType.SMS Or Travel.ReserveType = TravelModule.ReserveType.Internet Then
                        Type_Page = Pages.EnterTicket
                    Else
                        Type_Page = Pages.EnterPhone
                    End If
                End If

                MsgShow("خطا در فرآیند خرید: " & Travel.Error, True, MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, Message, 0)


            End If

        Catch ex As Exception
            MsgShow("خطا در تابع دریافت بلیط: " & ex.Message, True, MsgBoxStyle.Exclamation, "", ErrorLogger.GetErrorLine(ex, 0, ""))
        End Try

    End Sub
    ''' <summary>
    ''' BeginInvoke queues _TravelBought on MainDispatcher at Background priority and returns before
    ''' it runs.
    ''' </summary>
    Public Sub TravelBought(ByVal _Travel As TravelModule.Travel)
        MainDispatcher.BeginInvoke(DispatcherPriority.Background, New BoughtDelegate(AddressOf _TravelBought), _Travel)
    End Sub
    Public Sub _TravelBought(ByVal Travel As TravelModule.Travel)
        Try

            NullCount = 0
            HintGrid.Visibility = Visibility.Collapsed
            ThreadActive = False
            da_Finished = True

            Select Case Travel_Vahed
                Case VahedType.Valnelor
                    RemoveHandler ValnelorModule.Bought, AddressOf TravelBought
                    RemoveHandler ValnelorModule.Canceled, AddressOf TravelCancel
                Case VahedType.Nira
                    RemoveHandler NiraModule.Bought, AddressOf TravelBought
                    RemoveHandler NiraModule.Canceled, AddressOf TravelCancel
                Case VahedType.Ixmemex, VahedType.IxmemexSMS
                    RemoveHandler IxmemexModule.Bought, AddressOf TravelBought
                    RemoveHandler IxmemexModule.Canceled, AddressOf TravelCancel
            End Select


            If Travel.Error = "" Then
                If Travel_Vahed = VahedType.IxmemexSMS Then
                    PrintTicketBus(Travel, False)
                ElseIf Travel_Vahed = VahedType.Ixmemex Then
                    PrintTicket(Travel)
                ElseIf Travel_Vahed = VahedType.Valnelor Then
                    PrintTravelTicket(Travel)
                Else
                    printTicket(Travel.PNR)

                End If
            Else
                RunningComponent = ComponentName.thePayBillPage
                MsgShow("خطا در فرآیند خرید بلیط" & Travel.Error, True, MsgBoxStyle.Exclamation, Message, 0)
            End If
        Catch ex As Exception
            MsgShow("خطا در تابع خرید: " & ex.Message, True, MsgBoxStyle.Exclamation, "", ErrorLogger.GetErrorLine(ex, 0, ""))
        End Try
    End Sub
    Public Sub TravelCancel(ByVal _Travel As TravelModule.Travel)
        MainDispatcher.BeginInvoke(DispatcherPriority.Background, New CancelDelegate(AddressOf _TravelCancel), _Travel)
    End Sub
    Public Sub _TravelCancel(ByVal _Travel As TravelModule.Travel)
        NullCount = 0
        HintGrid.Visibility = Visibility.Collapsed
        ThreadActive = False
        da_Finished = True

        Select Case Travel_Vahed
            Case VahedType.Valnelor
                RemoveHandler ValnelorModule.Canceled, AddressOf TravelCancel
                RemoveHandler ValnelorModule.Bought, AddressOf TravelBought
            Case VahedType.Nira
                RemoveHandler NiraModule.Canceled, AddressOf TravelCancel
                RemoveHandler NiraModule.Bought, AddressOf TravelBought
            Case VahedType.Ixmemex, VahedType.IxmemexSMS
                RemoveHandler IxmemexModule.Canceled, AddressOf TravelCancel
                RemoveHandler IxmemexModule.Bought, AddressOf TravelBought
        End Select


        ' Ixmemex cancellations pass the seats, and other non-SMS cancellations pass the national
        ' code.
        If Travel_Vahed = VahedType.Ixmemex Or Travel_Vahed = VahedType.IxmemexSMS Then
            E_CancelBought(_Travel.SelectedSeats)
        Else
            If _Travel.ReserveType = TravelModule.ReserveType.SMS Then
                ' SMS cancellations reuse Circle_Down by passing a new Image named "Close" as the
                ' sender, with Nothing for the event args.
                Dim imasr As New Image
                imasr.Name = "Close"
                Circle_Down(imasr, Nothing)
            Else
                CancelBought(_Travel.MelliCode)
            End If
        End If

    End Sub
    ''' <summary>
    ''' The purchase threads that thePayBillPage_App starts after the card payment: each confirms the
    ''' paid travel with its provider, whose Bought event comes back to TravelBought.
    ''' </summary>
    Private Sub frp1_Start(ByVal _Travel As Object)
        ValnelorModule.Buy(_Travel)
    End Sub

    Private Sub nr1_Start(ByVal _Travel As Object)
        NiraModule.Buy(_Travel)
    End Sub

    Private Sub at1_Start(ByVal _Travel As Object)
        IxmemexModule.Buy(_Travel)
    End Sub

    ''' <summary>
    ''' Production mode: the card payment (kept on PaidPatient) buys the paid travel at once, from
    ''' Valnelor (FRP) or from Ixmemex (NIRA, and ATO, which may show the busy hint first); Bought and Canceled
    ''' come back to TravelBought and TravelCancel, as in the threaded path of thePayBillPage_App.
    ''' </summary>
    Private Sub BuyFromValnelor(ByVal _Travel As TravelModule.Travel)
        AddHandler ValnelorModule.Bought, AddressOf TravelBought
        AddHandler ValnelorModule.Canceled, AddressOf TravelCancel
        StartBuying(AddressOf frp1_Start, _Travel)
    End Sub

    Private Sub BuyNiraFromIxmemex(ByVal _Travel As TravelModule.Travel)
        BuyFromIxmemex(_Travel, False)
    End Sub

    Private Sub BuyFromIxmemex(ByVal _Travel As TravelModule.Travel, ByVal ShowHint As Boolean)
        If ShowHint Then ShowWaitHint()
        AddHandler IxmemexModule.Bought, AddressOf TravelBought
        AddHandler IxmemexModule.Canceled, AddressOf TravelCancel
        StartBuying(AddressOf at1_Start, _Travel)
    End Sub

    Private Sub StartBuying(ByVal start As System.Threading.ParameterizedThreadStart, ByVal _Travel As TravelModule.Travel)
        _Travel.Status = TravelModule.TicketStatuse.Buy
        _Travel.PaymentData = PaidPatient.PaymentData
        Dim TheTh As New System.Threading.Thread(start)
        TheTh.Start(_Travel)
    End Sub

    ''' <summary>
    ''' After a provider cancelled the purchase: the Ixmemex tickets of these seats are taken back
    ''' (IxmemexModule.SaleCancel on a worker thread).
    ''' </summary>
    Private Sub E_CancelBought(ByVal Seats As TravelModule.Seat())
        Dim _Travel As TravelModule.Travel = PaidTravel
        _Travel.SelectedSeats = Seats
        Dim TheTh As New System.Threading.Thread(AddressOf IxmemexModule.SaleCancel)
        TheTh.Start(_Travel)
    End Sub

    ''' <summary>
    ''' After a provider cancelled the purchase: the paid travel of this national code is refunded
    ''' (NiraModule.Refund on a worker thread).
    ''' </summary>
    Private Sub CancelBought(ByVal MelliCode As String)
        Dim _Travel As TravelModule.Travel = PaidTravel
        _Travel.MelliCode = MelliCode
        Dim TheTh As New System.Threading.Thread(AddressOf NiraModule.Refund)
        TheTh.Start(_Travel)
    End Sub

    Private Sub MS_PatientReceptionSend(ByVal _Patient As MelriLioModule.Patient) Handles MS.PatientReceptionSend
        MainDispatcher.BeginInvoke(DispatcherPriority.Background, New PatientDelegate(AddressOf ReceptionOnExecuted), _Patient)
    End Sub
End Class

End Namespace
