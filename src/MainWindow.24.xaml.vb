Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Threading
Imports WpfPageTransitions

Namespace Brirezo
Partial Public Class MainWindow
    Inherits System.Windows.Window

    Private Type_Page As Pages
    Dim T_Travel As TravelModule.Travel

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
                theTicketNoPage.LastClick = False
            Else
                thePhonePage.LastClick = False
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


                Type_Page = Pages.PayBillPage
                ResetIma.Visibility = Visibility.Collapsed
                pageTransitionControl.ShowPage(thePayBillPage)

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
            MsgShow("خطا در تابع دریافت بلیط: " & ex.Message, True, MsgBoxStyle.Exclamation, "", CInt(GetErrorLine(ex, 0, "")))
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
                Case VahedType.Nira
                    RemoveHandler NiraModule.Bought, AddressOf TravelBought
                Case VahedType.Ixmemex, VahedType.IxmemexSMS
                    RemoveHandler IxmemexModule.Bought, AddressOf TravelBought
            End Select


            If Travel.Error = "" Then
                If Travel_Vahed = VahedType.IxmemexSMS Then
                    E_PrintTicketLocal(Travel, False)
                ElseIf Travel_Vahed = VahedType.Ixmemex Then
                    B_PrintTicket(Travel)
                ElseIf Travel_Vahed = VahedType.Valnelor Then
                    H_PrintTicket(Travel)
                Else
                    N_PrintTicket(Travel)

                End If
            Else
                Type_Page = Pages.PayBillPage
                MsgShow("خطا در فرآیند خرید بلیط" & T_Travel.Error, True, MsgBoxStyle.Exclamation, Message, 0)
            End If
        Catch ex As Exception
            MsgShow("خطا در تابع خرید: " & ex.Message, True, MsgBoxStyle.Exclamation, "", CInt(GetErrorLine(ex, 0, "")))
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
            Case VahedType.Nira
                RemoveHandler NiraModule.Canceled, AddressOf TravelCancel
            Case VahedType.Ixmemex, VahedType.IxmemexSMS
                RemoveHandler IxmemexModule.Canceled, AddressOf TravelCancel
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
    Private Sub MS_PatientReceptionSend(ByVal _Patient As MelriLioModule.Patient) Handles MS.PatientReceptionSend
        MainDispatcher.BeginInvoke(DispatcherPriority.Background, New PatientDelegate(AddressOf _PatientReceptionSend), _Patient)
    End Sub
End Class

End Namespace
