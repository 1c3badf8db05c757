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

    Private ca66a584564cc94ed8fd8dc2ffee7d005 As WpfPageTransitions.PageTransition
    Private c537334750ccc15bbf2104c4aea0b78ee As TravelModule.Travel
    Private c202edd1fde82ba225f60806dbebde796 As MelriLioModule.Patient

    Private Sub theTicketCodePage_ApproveDown(SelectedTravel As TravelModule.Travel) Handles theTicketCodePage.ApproveDown
        Try
            ' Codes shorter than 5 characters never reach seat selection. The hint image is
            ' animated just below the input box instead, so its top is the box's top plus the
            ' grid's top margin plus the box's height.
            If theTicketCodePage.InputVal.Length < 5 Then
                HintPlay(HintIma, CInt((ScreenWidth / 2) - (HintIma.Width / 2)), CInt(theTicketCodePage.TxtInput.Margin.Top + theTicketCodePage.MainGrid.Margin.Top + theTicketCodePage.TxtInput.Height), 3, 0, -25, 0.25, System.Windows.Controls.Canvas.TopProperty, True, Nothing, 1)
            Else
                Try
                    ' NullCount is reset before every seat selection, so a count left by an
                    ' earlier selection does not carry over.
                    NullCount = 0
                    ChairClicked(SelectedTravel)
                Catch ex As Exception
                    ' Failures in seat selection are shown with MsgShow here. Only failures
                    ' outside this block reach the plain MsgBox below.
                    MsgShow("اشکال در انتخاب صندلی" & vbNewLine & ex.Message, True, 48, "", CInt(ErrorLogger.GetErrorLine(ex, 0, "")))
                End Try
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' In production mode the result goes to a provider method for the current TravelType.
    ''' Otherwise the hint grid is shown and the provider runs on a new background thread.
    ''' </summary>
    Private Sub thePayBillPage_App(PosResponse As POS.POS.POSResponseData) Handles thePayBillPage.App
        MsgShow(c202edd1fde82ba225f60806dbebde796.PatientCode &
                    " کد تراکنش " &
                   PosResponse.RRN, False, MsgBoxStyle.Exclamation, "", 0)
        If Valnelor.PaymentAPIInfo.ProductionMode Then
            ' Response code 108 cancels the purchase: the time is appended to LogString and
            ' nothing is sent to a provider.
            If PosResponse.ResponseCode = 108 Then
                Valnelor.PaymentAPIInfo.LogString = Valnelor.PaymentAPIInfo.LogString & " " & "ابطال خرید " & Now.TimeOfDay.ToString
                ValnelorChoosen("ابطال خرید")
            Else
                c202edd1fde82ba225f60806dbebde796.PaymentData = PosResponse 'PosResponse.Amount01
                ' PrintWithoutCodeDKHL is tested before TravelType, so when it is set no provider
                ' is called, whatever the travel type.
                If Valnelor.PrintWithoutCodeDKHL Then
                    c9ccaca50fae755e6681f6e92c297e507()
                ElseIf Valnelor.TravelType = Valnelor.TravelTypeEnum.ATO Then
                    c0b3248f7b6993040977c5f7d078785a1(c537334750ccc15bbf2104c4aea0b78ee, False)
                ElseIf Valnelor.TravelType = Valnelor.TravelTypeEnum.NIRA Then
                    c7f0b61d5311bf3ebe501322c4042e042(c537334750ccc15bbf2104c4aea0b78ee)
                ElseIf Valnelor.TravelType = Valnelor.TravelTypeEnum.NRA Then
                    ' Nira buys at once as well, with the threaded path's handlers and purchase thread.
                    AddHandler NiraModule.Bought, AddressOf TravelBought
                    AddHandler NiraModule.Canceled, AddressOf TravelCancel
                    StartBuying(AddressOf cd9d58ce3086bd314830e894e3afce50a, c537334750ccc15bbf2104c4aea0b78ee)
                ElseIf Valnelor.TravelType = Valnelor.TravelTypeEnum.FRP Then
                    ca03d82e8add4af57d3321c764042fac0(c537334750ccc15bbf2104c4aea0b78ee)
                ElseIf Valnelor.TravelType = Valnelor.TravelTypeEnum.TP Then
                    c9a559abfd364a15aa91951aca72d3fda(c202edd1fde82ba225f60806dbebde796)
                ElseIf Valnelor.TravelType = Valnelor.TravelTypeEnum.RAJA Then
                    c202edd1fde82ba225f60806dbebde796.PaymentData = PosResponse 'PosResponse.Amount01
                    ca89fd9f76d7c71de1ff8c1fcf4975e77(c202edd1fde82ba225f60806dbebde796, True)
                ElseIf Valnelor.TravelType = Valnelor.TravelTypeEnum.JNM Then
                    ' When JNMV2 is False, JNM runs through the same threaded path as in
                    ' non-production mode.
                    If Valnelor.JNMV2 Then
                        ca4d5e2fa0f880615b6df0c8c0092e3e1(c202edd1fde82ba225f60806dbebde796)
                    Else
                        c202edd1fde82ba225f60806dbebde796.PaymentData = PosResponse
                        c202edd1fde82ba225f60806dbebde796.Raise = True
                        c202edd1fde82ba225f60806dbebde796.GetPrintData = True
                        HintGrid.Visibility = Windows.Visibility.Visible
                        ' The shared flags are set before the worker thread starts, so the worker
                        ' never sees values left by an earlier payment.
                        ThreadActive = True
                        da_Finished = False

                        ' da1_Completed is called directly with Nothing for sender and args, so it
                        ' must not use either.
                        da1_Completed(Nothing, Nothing)

                        Dim da2_thread As New System.Threading.Thread(AddressOf MS.da2_Start)
                        ' Start passes the patient object as the thread parameter, so the worker
                        ' method must take a single Object.
                        da2_thread.Start(c202edd1fde82ba225f60806dbebde796)
                        MsgShow(c202edd1fde82ba225f60806dbebde796.PatientCode & " کد تراکنش " &
                                   PosResponse.RRN, False, MsgBoxStyle.Exclamation, "", 0)
                    End If
                ElseIf Valnelor.TravelType = Valnelor.TravelTypeEnum.KBS Then
                    c202edd1fde82ba225f60806dbebde796.PaymentData = PosResponse
                    c5f273ea7f9b2bf855a30cdd221bba105(c202edd1fde82ba225f60806dbebde796)
                ElseIf Valnelor.TravelType = Valnelor.TravelTypeEnum.PVD Then
                    c202edd1fde82ba225f60806dbebde796.PaymentData = PosResponse
                    c93eb5a12784ec9f43fd753ead70692dd(c202edd1fde82ba225f60806dbebde796)
                ElseIf Valnelor.TravelType = Valnelor.TravelTypeEnum.NBZ Then
                    c202edd1fde82ba225f60806dbebde796.PaymentData = PosResponse
                    c01edf85d0661c6be1d7d8961b94272c0(c202edd1fde82ba225f60806dbebde796)
                ElseIf Valnelor.TravelType = Valnelor.TravelTypeEnum.KBSTRN Then
                    c202edd1fde82ba225f60806dbebde796.PaymentData = PosResponse
                    ce9646a4a2315bc857626baad7cfce8e1(c202edd1fde82ba225f60806dbebde796)
                Else
                    ChairClicked(c537334750ccc15bbf2104c4aea0b78ee)
                End If
            End If
        Else
            ' The margin is zeroed so the hint grid covers the window from its top-left corner.
            HintGrid.Margin = New Thickness(0, 0, 0, 0)
            HintGrid.Visibility = Windows.Visibility.Visible
            ThreadActive = True
            da_Finished = False

            ' The hint setup and da1_Completed run before any branch. Even the
            ' PrintWithoutCodeDKHL path shows the hint grid.
            da1_Completed(Nothing, Nothing)
            If Valnelor.PrintWithoutCodeDKHL Then
                c9ccaca50fae755e6681f6e92c297e507()
            ElseIf Valnelor.TravelType = Valnelor.TravelTypeEnum.KBS Then
                c202edd1fde82ba225f60806dbebde796.PaymentData = PosResponse 'PosResponse.Amount01
                ' Raise and PaymentData are assigned before Start, because the worker reads them
                ' from the object it is given.
                c202edd1fde82ba225f60806dbebde796.Raise = True
                Dim th1_thread As New System.Threading.Thread(AddressOf TH.th1_Start)
                th1_thread.Start(c202edd1fde82ba225f60806dbebde796)
            ElseIf Valnelor.TravelType = Valnelor.TravelTypeEnum.PVD Then
                c202edd1fde82ba225f60806dbebde796.PaymentData = PosResponse 'PosResponse.Amount01
                c202edd1fde82ba225f60806dbebde796.Raise = True
                Dim pd1_thread As New System.Threading.Thread(AddressOf PD.pd1_Start)
                pd1_thread.Start(c202edd1fde82ba225f60806dbebde796)
            ElseIf Valnelor.TravelType = Valnelor.TravelTypeEnum.NBZ Then
                c202edd1fde82ba225f60806dbebde796.PaymentData = PosResponse 'PosResponse.Amount01
                c202edd1fde82ba225f60806dbebde796.Raise = True
                Dim ma1_thread As New System.Threading.Thread(AddressOf MA.ma1_Start)
                ma1_thread.Start(c202edd1fde82ba225f60806dbebde796)
            ElseIf Valnelor.TravelType = Valnelor.TravelTypeEnum.KBSTRN Then
                c202edd1fde82ba225f60806dbebde796.PaymentData = PosResponse 'PosResponse.Amount01
                c202edd1fde82ba225f60806dbebde796.Raise = True
                Dim rz1_thread As New System.Threading.Thread(AddressOf Rz.rz1_Start)
                rz1_thread.Start(c202edd1fde82ba225f60806dbebde796)
            ElseIf Valnelor.TravelType = Valnelor.TravelTypeEnum.TP Then
                c202edd1fde82ba225f60806dbebde796.PaymentData = PosResponse      'PosResponse.Amount01
                c202edd1fde82ba225f60806dbebde796.Raise = True
                Dim tp1_thread As New System.Threading.Thread(AddressOf TP.tp1_Start)
                tp1_thread.Start(c202edd1fde82ba225f60806dbebde796)
            ElseIf Valnelor.TravelType = Valnelor.TravelTypeEnum.RAJA Then
                c202edd1fde82ba225f60806dbebde796.PaymentData = PosResponse 'PosResponse.Amount01
                c202edd1fde82ba225f60806dbebde796.Raise = True
                Dim ra1_thread As New System.Threading.Thread(AddressOf Ra.ra1_Start)
                ra1_thread.Start(c202edd1fde82ba225f60806dbebde796)
            ElseIf Valnelor.TravelType = Valnelor.TravelTypeEnum.JNM Then
                c202edd1fde82ba225f60806dbebde796.PaymentData = PosResponse ' PosResponse.Amount01
                c202edd1fde82ba225f60806dbebde796.Raise = True
                c202edd1fde82ba225f60806dbebde796.GetPrintData = True
                Dim da1_thread As New System.Threading.Thread(AddressOf MS.da1_Start)
                da1_thread.Start(c202edd1fde82ba225f60806dbebde796)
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
                ' Status and PaymentData are set before the thread starts, because the thread
                ' receives this same Travel object.
                c537334750ccc15bbf2104c4aea0b78ee.Status = TravelModule.TicketStatuse.Buy
                c537334750ccc15bbf2104c4aea0b78ee.PaymentData = PosResponse  'PosResponse.Amount01
                If Valnelor.TravelType = Valnelor.TravelTypeEnum.FRP Then
                    Dim frp1_thread As New System.Threading.Thread(AddressOf cb78d92f54333fdf769c4ef9d97cb2af3)
                    frp1_thread.Start(c537334750ccc15bbf2104c4aea0b78ee)
                ElseIf Valnelor.TravelType = Valnelor.TravelTypeEnum.NRA Then
                    Dim nr1_thread As New System.Threading.Thread(AddressOf cd9d58ce3086bd314830e894e3afce50a)
                    nr1_thread.Start(c537334750ccc15bbf2104c4aea0b78ee)
                ElseIf Valnelor.TravelType = Valnelor.TravelTypeEnum.NIRA Or Valnelor.TravelType = Valnelor.TravelTypeEnum.ATO Then
                    Dim at1_thread As New System.Threading.Thread(AddressOf at1_Start)
                    at1_thread.Start(c537334750ccc15bbf2104c4aea0b78ee)
                End If
            End If
        End If

    End Sub

    Private Sub theRecipePage_Close() Handles theRecipePage.Close
        Try
            ' The page transition is removed from MyGrid before cc5dda82c549304338228be8671b916ef
            ' runs.
            MyGrid.Children.Remove(ca66a584564cc94ed8fd8dc2ffee7d005)
            cc5dda82c549304338228be8671b916ef()
        Catch ex As Exception
            MsgShow("" & ex.Message, True, 48, "", CInt(ErrorLogger.GetErrorLine(ex, 0, "")))
        End Try
    End Sub

    Private Sub PrintDocument(ByVal sender As System.Windows.Forms.WebBrowser, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs)

        'Shows the WebBrowser control's printing dialog.

        Try
            ' Removing the handler before adding it keeps Window_Error attached only once, even
            ' when DocumentCompleted fires more than once.
            RemoveHandler webBrowserForPrinting.Document.Window.Error, AddressOf Window_Error
            AddHandler webBrowserForPrinting.Document.Window.Error, AddressOf Window_Error
            Dim fs As FileStream
            Dim sw As StreamWriter
            ' A failure while writing err.txt is swallowed so that printing still goes ahead.
            Try
                If File.Exists(AppDomain.CurrentDomain.BaseDirectory & "err.txt") = False Then
                    fs = New FileStream(AppDomain.CurrentDomain.BaseDirectory & "err.txt", FileMode.Create)
                    sw = New StreamWriter(fs)
                Else
                    fs = New FileStream(AppDomain.CurrentDomain.BaseDirectory & "err.txt", FileMode.Append)
                    sw = New StreamWriter(fs)
                End If
                ' A null Tag writes a fixed line instead of a code.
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
            ' PrintBillDirect prints with no dialog. Otherwise the print preview opens and waits
            ' for the user.
            If Valnelor.PrintBillDirect Then
                sender.Print()
            Else
                sender.ShowPrintPreviewDialog()
            End If
            ' The browser is disposed once printing is started, so it cannot be used again after
            ' this handler.
            sender.Dispose()

        Catch ex As Exception
            MsgShow("اشکال در چاپ" & vbNewLine & ex.Message, True, 48, "", CInt(ErrorLogger.GetErrorLine(ex, 0, "")))
        End Try

    End Sub

    Private Sub Window_Error(ByVal sender As Object, ByVal e As System.Windows.Forms.HtmlElementErrorEventArgs)
        ' Marking script errors as handled stops them from opening error dialogs while the page
        ' loads and prints.
        e.Handled = True
    End Sub
End Class
End Namespace
