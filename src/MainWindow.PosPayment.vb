' Event handlers on the main window carry a sale from ticket-code entry, through card payment
' approval, to purchase, receipt closing and bill printing. When the POS reports approval,
' thePayBillPage_App picks the provider routine from Valnelor.TravelType. In production mode it
' calls that routine directly; otherwise it shows HintGrid, runs da1_Completed and starts a worker
' thread, handing it PaidPatient or PaidTravel. Both fields must already be set when the approval
' arrives, because the handler reads them but never assigns them. PrintDocument logs to err.txt in
' the application folder, prints or previews the loaded page, then disposes the browser.
Imports System.Threading
Imports System.Windows
Imports System.Windows.Media.Animation
Imports TravelModule
Imports System.Drawing
Imports PcPosClassLibrary
Imports System.Drawing.Imaging
Imports System.Drawing.Printing
Imports System.Security.Cryptography
Imports Newtonsoft.Json
Imports System.IO
Imports System.Math
Imports System.Windows.Controls
Imports System.IO.Ports

Imports KICCCPCPOSDLLTotal
Imports System.Data.SqlClient
Imports System.Drawing.Text

Namespace Brirezo
Partial Public Class MainWindow
    Inherits System.Windows.Window

    ''' <summary>
    ''' Page transition control that theRecipePage_Close removes from MyGrid when the receipt page
    ''' closes.
    ''' </summary>
    Private CurrentTransitioner As WpfPageTransitions.PageTransition
    ''' <summary>
    ''' Trip passed to the travel-provider purchase routines; the non-production path sets its
    ''' Status and PaymentData before starting a purchase thread.
    ''' </summary>
    Private PaidTravel As TravelModule.Travel
    ''' <summary>
    ''' Patient record that receives the POS response; its PatientCode is read at the start of every
    ''' approval, whatever the provider.
    ''' </summary>
    Private PaidPatient As MelriLioModule.Patient

    ''' <summary>
    ''' Input shorter than five characters only shows an animated hint. For example, "1234" has
    ''' length 4 and goes to the hint, while "12345" resets NullCount and goes on to seat selection.
    ''' </summary>
    Private Sub theTicketCodePage_ApproveDown(SelectedTravel As TravelModule.Travel) Handles theTicketCodePage.ApproveDown
        Try
            If theTicketCodePage.InputVal.Length < 5 Then
                ' The hint is centred horizontally at ScreenWidth/2 - HintIma.Width/2, so a
                ' 1080-wide screen and a 200-wide image give x = 440. Its y is the text box's top
                ' margin plus the grid's top margin plus the box's height, which puts it just
                ' below the input.
                HintPlay(HintIma, CInt((ScreenWidth / 2) - (HintIma.Width / 2)), CInt(theTicketCodePage.TxtInput.Margin.Top + theTicketCodePage.MainGrid.Margin.Top + theTicketCodePage.TxtInput.Height), 3, 0, -25, 0.25, System.Windows.Controls.Canvas.TopProperty, True, Nothing, 1)
            Else
                Try
                    NullCount = 0
                    ChairClicked(SelectedTravel)
                Catch ex As Exception
                    ' Seat-selection failures get the styled message with the error line; any
                    ' other failure reaches the outer plain MsgBox.
                    MsgShow("اشکال در انتخاب صندلی" & vbNewLine & ex.Message, True, 48, "", CInt(ErrorLogger.GetErrorLine(ex, 0, "")))
                End Try
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The patient code and the transaction RRN are shown first, on every path, before any provider
    ''' work starts.
    ''' </summary>
    Private Sub thePayBillPage_App(PosResponse As POS.POS.POSResponseData) Handles thePayBillPage.App
        MsgShow(PaidPatient.PatientCode &
                    " کد تراکنش " &
                   PosResponse.RRN, False, MsgBoxStyle.Exclamation, "", 0)
        If Valnelor.PaymentAPIInfo.ProductionMode Then
            ' In production, response code 108 does not purchase anything; it appends a
            ' cancellation note with the time of day to the log and hands off to ValnelorChoosen.
            If PosResponse.ResponseCode = 108 Then
                Valnelor.PaymentAPIInfo.LogString = Valnelor.PaymentAPIInfo.LogString & " " & "ابطال خرید " & Now.TimeOfDay.ToString
                ValnelorChoosen("ابطال خرید")
            Else
                ' The response is stored once before dispatch, so every provider branch below can
                ' read it from PaidPatient.
                PaidPatient.PaymentData = PosResponse 'PosResponse.Amount01
                ' PrintWithoutCodeDKHL takes precedence over every travel type and goes straight
                ' to the receipt print.
                If Valnelor.PrintWithoutCodeDKHL Then
                    PrintPaidPatientReceipt()
                ElseIf Valnelor.TravelType = Valnelor.TravelTypeEnum.ATO Then
                    ' In production ATO and NIRA use different Ixmemex routines, whereas the
                    ' non-production path runs both through at1_Start.
                    BuyFromIxmemex(PaidTravel, False)
                ElseIf Valnelor.TravelType = Valnelor.TravelTypeEnum.NIRA Then
                    BuyNiraFromIxmemex(PaidTravel)
                ElseIf Valnelor.TravelType = Valnelor.TravelTypeEnum.NRA Then
                    ' Nira buys at once as well, with the threaded path's handlers and purchase thread.
                    AddHandler NiraModule.Bought, AddressOf TravelBought
                    AddHandler NiraModule.Canceled, AddressOf TravelCancel
                    ' Both handlers are attached before StartBuying runs nr1_Start, the same order
                    ' the non-production NRA path uses.
                    StartBuying(AddressOf nr1_Start, PaidTravel)
                ElseIf Valnelor.TravelType = Valnelor.TravelTypeEnum.FRP Then
                    BuyFromValnelor(PaidTravel)
                ElseIf Valnelor.TravelType = Valnelor.TravelTypeEnum.TP Then
                    StartMelriLioPayment(PaidPatient)
                ElseIf Valnelor.TravelType = Valnelor.TravelTypeEnum.RAJA Then
                    PaidPatient.PaymentData = PosResponse 'PosResponse.Amount01
                    StartEvveroPayment(PaidPatient, True)
                ElseIf Valnelor.TravelType = Valnelor.TravelTypeEnum.JNM Then
                    ' JNMV2 selects the GardaBex routine. Otherwise this repeats the
                    ' non-production JNM setup but runs da2_Start, and it shows the RRN message a
                    ' second time.
                    If Valnelor.JNMV2 Then
                        StartGardaBexPayment(PaidPatient)
                    Else
                        PaidPatient.PaymentData = PosResponse
                        PaidPatient.Raise = True
                        PaidPatient.GetPrintData = True
                        HintGrid.Visibility = Windows.Visibility.Visible
                        ThreadActive = True
                        da_Finished = False

                        ' da1_Completed is called directly with no sender or arguments, after the
                        ' hint is visible and the flags are reset.
                        da1_Completed(Nothing, Nothing)

                        ' The worker receives PaidPatient as its thread start parameter.
                        Dim da2_thread As New System.Threading.Thread(AddressOf MS.da2_Start)
                        da2_thread.Start(PaidPatient)
                        MsgShow(PaidPatient.PatientCode & " کد تراکنش " &
                                   PosResponse.RRN, False, MsgBoxStyle.Exclamation, "", 0)
                    End If
                ElseIf Valnelor.TravelType = Valnelor.TravelTypeEnum.KBS Then
                    PaidPatient.PaymentData = PosResponse
                    StartTalsarelPayment(PaidPatient)
                ElseIf Valnelor.TravelType = Valnelor.TravelTypeEnum.PVD Then
                    PaidPatient.PaymentData = PosResponse
                    StartPeyvandPayment(PaidPatient)
                ElseIf Valnelor.TravelType = Valnelor.TravelTypeEnum.NBZ Then
                    PaidPatient.PaymentData = PosResponse
                    StartMicroAfzarPayment(PaidPatient)
                ElseIf Valnelor.TravelType = Valnelor.TravelTypeEnum.KBSTRN Then
                    PaidPatient.PaymentData = PosResponse
                    StartRozanehPayment(PaidPatient)
                Else
                    ' Any travel type not listed falls back to seat selection for PaidTravel.
                    ChairClicked(PaidTravel)
                End If
            End If
        Else
            ' The hint grid is stretched to zero margins and ThreadActive/da_Finished are reset
            ' before da1_Completed runs and any worker starts.
            HintGrid.Margin = New Thickness(0, 0, 0, 0)
            HintGrid.Visibility = Windows.Visibility.Visible
            ThreadActive = True
            da_Finished = False

            da1_Completed(Nothing, Nothing)
            If Valnelor.PrintWithoutCodeDKHL Then
                PrintPaidPatientReceipt()
            ElseIf Valnelor.TravelType = Valnelor.TravelTypeEnum.KBS Then
                PaidPatient.PaymentData = PosResponse 'PosResponse.Amount01
                PaidPatient.Raise = True
                ' Each patient-based provider sets Raise and then starts its own worker with
                ' PaidPatient as the parameter.
                Dim th1_thread As New System.Threading.Thread(AddressOf TH.th1_Start)
                th1_thread.Start(PaidPatient)
            ElseIf Valnelor.TravelType = Valnelor.TravelTypeEnum.PVD Then
                PaidPatient.PaymentData = PosResponse 'PosResponse.Amount01
                PaidPatient.Raise = True
                Dim pd1_thread As New System.Threading.Thread(AddressOf PD.pd1_Start)
                pd1_thread.Start(PaidPatient)
            ElseIf Valnelor.TravelType = Valnelor.TravelTypeEnum.NBZ Then
                PaidPatient.PaymentData = PosResponse 'PosResponse.Amount01
                PaidPatient.Raise = True
                Dim ma1_thread As New System.Threading.Thread(AddressOf MA.ma1_Start)
                ma1_thread.Start(PaidPatient)
            ElseIf Valnelor.TravelType = Valnelor.TravelTypeEnum.KBSTRN Then
                PaidPatient.PaymentData = PosResponse 'PosResponse.Amount01
                PaidPatient.Raise = True
                Dim rz1_thread As New System.Threading.Thread(AddressOf Rz.rz1_Start)
                rz1_thread.Start(PaidPatient)
            ElseIf Valnelor.TravelType = Valnelor.TravelTypeEnum.TP Then
                PaidPatient.PaymentData = PosResponse      'PosResponse.Amount01
                PaidPatient.Raise = True
                Dim tp1_thread As New System.Threading.Thread(AddressOf TP.tp1_Start)
                tp1_thread.Start(PaidPatient)
            ElseIf Valnelor.TravelType = Valnelor.TravelTypeEnum.RAJA Then
                PaidPatient.PaymentData = PosResponse 'PosResponse.Amount01
                PaidPatient.Raise = True
                Dim ra1_thread As New System.Threading.Thread(AddressOf Ra.ra1_Start)
                ra1_thread.Start(PaidPatient)
            ElseIf Valnelor.TravelType = Valnelor.TravelTypeEnum.JNM Then
                PaidPatient.PaymentData = PosResponse ' PosResponse.Amount01
                PaidPatient.Raise = True
                ' Only JNM also requests print data before its worker starts.
                PaidPatient.GetPrintData = True
                Dim da1_thread As New System.Threading.Thread(AddressOf MS.da1_Start)
                da1_thread.Start(PaidPatient)
            Else
                ' The Bought handler is attached before the thread starts, so a Bought event
                ' raised by the worker cannot be missed.
                ' A provider that cancels instead of selling reports on Canceled (TravelCancel).
                If Valnelor.TravelType = Valnelor.TravelTypeEnum.FRP Then
                    AddHandler ValnelorModule.Bought, AddressOf TravelBought
                    AddHandler ValnelorModule.Canceled, AddressOf TravelCancel
                ElseIf Valnelor.TravelType = Valnelor.TravelTypeEnum.NRA Then
                    AddHandler NiraModule.Bought, AddressOf TravelBought
                    AddHandler NiraModule.Canceled, AddressOf TravelCancel
                ElseIf Valnelor.TravelType = Valnelor.TravelTypeEnum.NIRA Or Valnelor.TravelType = Valnelor.TravelTypeEnum.ATO Then
                    AddHandler IxmemexModule.Bought, AddressOf TravelBought
                    AddHandler IxmemexModule.Canceled, AddressOf TravelCancel
                End If
                ' Status and PaymentData are set before the thread starts, so the worker sees a
                ' trip already marked for purchase and carrying its payment.
                PaidTravel.Status = TravelModule.TicketStatuse.Buy
                PaidTravel.PaymentData = PosResponse  'PosResponse.Amount01
                If Valnelor.TravelType = Valnelor.TravelTypeEnum.FRP Then
                    Dim frp1_thread As New System.Threading.Thread(AddressOf frp1_Start)
                    frp1_thread.Start(PaidTravel)
                ElseIf Valnelor.TravelType = Valnelor.TravelTypeEnum.NRA Then
                    Dim nr1_thread As New System.Threading.Thread(AddressOf nr1_Start)
                    nr1_thread.Start(PaidTravel)
                ElseIf Valnelor.TravelType = Valnelor.TravelTypeEnum.NIRA Or Valnelor.TravelType = Valnelor.TravelTypeEnum.ATO Then
                    Dim at1_thread As New System.Threading.Thread(AddressOf at1_Start)
                    at1_thread.Start(PaidTravel)
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Handles the receipt page's Close event; failures are reported through MsgShow with the error
    ''' line.
    ''' </summary>
    Private Sub theRecipePage_Close() Handles theRecipePage.Close
        Try
            ' The page transition is removed from MyGrid before RecipeClosed
            ' runs.
            MyGrid.Children.Remove(CurrentTransitioner)
            RecipeClosed()
        Catch ex As Exception
            ' The message carries only the exception text.
            MsgShow("" & ex.Message, True, 48, "", CInt(ErrorLogger.GetErrorLine(ex, 0, "")))
        End Try
    End Sub

    ''' <summary>
    ''' Runs once the WebBrowser has finished loading the bill. The sender is printed and then
    ''' disposed, so it cannot be used again afterwards.
    ''' </summary>
    Private Sub PrintDocument(ByVal sender As System.Windows.Forms.WebBrowser, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs)

        'Shows the WebBrowser control's printing dialog.

        Try
            ' Removing before adding leaves exactly one Window_Error subscription on
            ' webBrowserForPrinting's window, however many times this runs. This is subscribed on
            ' webBrowserForPrinting, not on sender.
            RemoveHandler webBrowserForPrinting.Document.Window.Error, AddressOf Window_Error
            AddHandler webBrowserForPrinting.Document.Window.Error, AddressOf Window_Error
            Dim fs As FileStream
            Dim sw As StreamWriter
            Try
                ' err.txt is created on first use and appended to after that. Any logging failure
                ' is swallowed, so printing still goes ahead.
                If File.Exists(AppDomain.CurrentDomain.BaseDirectory & "err.txt") = False Then
                    fs = New FileStream(AppDomain.CurrentDomain.BaseDirectory & "err.txt", FileMode.Create)
                    sw = New StreamWriter(fs)
                Else
                    fs = New FileStream(AppDomain.CurrentDomain.BaseDirectory & "err.txt", FileMode.Append)
                    sw = New StreamWriter(fs)
                End If
                ' The sender's Tag, when present, is written as the code; otherwise a fixed line
                ' is logged.
                If Not sender.Tag Is Nothing Then
                    sw.WriteLine("peyvand mosafer code:" & sender.Tag)
                Else
                    sw.WriteLine("error in brirezo code")
                End If
                sw.Flush()
                sw.Close()
                fs.Close()
            Catch ex1 As Exception
            End Try
            ' PrintBillDirect prints with no dialog; otherwise the user gets the print preview.
            If Valnelor.PrintBillDirect Then
                sender.Print()
            Else
                sender.ShowPrintPreviewDialog()
            End If
            sender.Dispose()

        Catch ex As Exception
            MsgShow("اشکال در چاپ" & vbNewLine & ex.Message, True, 48, "", CInt(ErrorLogger.GetErrorLine(ex, 0, "")))
        End Try

    End Sub

    ''' <summary>
    ''' Setting Handled stops the browser's default script-error handling, so errors in the bill
    ''' page do not interrupt printing.
    ''' </summary>
    Private Sub Window_Error(ByVal sender As Object, ByVal e As System.Windows.Forms.HtmlElementErrorEventArgs)
        e.Handled = True
    End Sub
End Class
End Namespace
