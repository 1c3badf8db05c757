' Runs a card-terminal payment as soon as the page loads and reports the outcome to the page's
' host through events. Loaded builds the images and text boxes in MainGrid, then calls Pay_Down
' directly. Pay_Down picks a POS constructor from the comma-separated Device.Preset and starts the
' payment with the amounts and invoice data the caller put in the public fields. While POSBusy is
' true it also plays a looping video. The POS object answers through OnDone and WaiteforAck: codes
' 0 and 108 raise App, and any other code stores its ResponseFa in ResFa and resets the screen so
' img2 can be pressed again. The public fields must be set before the control loads, because
' payment starts in Loaded.
Imports System.Threading
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Threading
Imports System.IO
Imports System.IO.Ports

Namespace Brirezo
''' <summary>
''' Interaction logic for PayBillPage.xaml
''' </summary>
Partial Public Class PayBillPage
    Inherits UserControl
    ''' <summary>
    ''' Raised from thePos_wait after the acknowledgement message is shown, passing the terminal's
    ''' pending response on unchanged.
    ''' </summary>
    Public Event WaitforAck(ByVal POSResponse As POS.POS.POSResponseData)
    ''' <summary>
    ''' Raised on the dispatcher thread from thePos_App when OnDone reports code 0 or 108.
    ''' </summary>
    Public Event App(ByVal POSResponse As POS.POS.POSResponseData)
    ''' <summary>
    ''' A new instance is assigned on every payment start in Pay_Down, and WithEvents moves the
    ''' OnDone and WaiteforAck handlers to each new instance.
    ''' </summary>
    Public WithEvents thePos As POS.POS
    ''' <summary>
    ''' When non-empty, these per-item amounts are sent; otherwise TAmount alone is sent as a
    ''' one-element array.
    ''' </summary>
    Public Amounts As Long()
    Public TAmount As Long
    Public IBANS As String()
    Public InvoiceNum As String()
    Public TitleInvoiceNum As String()
    Public PurchaseIDs As String()
    ''' <summary>
    ''' Set true when a payment starts and cleared at the end of thePos_OnDone. While it is true,
    ''' Pay_Down tries to close the port instead of starting again, and timeline_Completed restarts
    ''' the video.
    ''' </summary>
    Public POSBusy As Boolean
    ''' <summary>
    ''' Captured when the page is constructed, so the Invoke calls below post their UI work to the
    ''' thread that created the page.
    ''' </summary>
    Dim uiDispatcher As Object = System.Windows.Threading.Dispatcher.CurrentDispatcher

    Dim img As New System.Windows.Controls.Image
    Dim img2 As New System.Windows.Controls.Image
    Dim img3 As New System.Windows.Controls.Image
    Public MessageTxt As New System.Windows.Controls.TextBox
    Dim ResFa As String
    Dim WorkingInBack As Decimal = 1
    Public POSActive As Boolean
    Public CashActive As Boolean
    Public LastClick As Boolean
    ''' <summary>
    ''' اسم قسمتی از گزارش
    ''' </summary>
    ''' <remarks></remarks>
    Public FullName As String = ""
    Public AccountNo As String
    Public Inquirycode As String

    Public SelectedFilm As String = ML.Lang(57224)

    ''' <summary>
    ''' Built at field initialisation from SelectedFilm under the application base directory.
    ''' Pay_Down replaces it and its clock when the file exists.
    ''' </summary>
    Public WithEvents timeline As New System.Windows.Media.MediaTimeline(New Uri(System.AppDomain.CurrentDomain.BaseDirectory & SelectedFilm))
    Private WithEvents player As New System.Windows.Media.MediaPlayer
    Dim mplayerClock As Windows.Media.MediaClock = timeline.CreateClock()
    Dim drawing As New System.Windows.Media.VideoDrawing()
    Dim img4 As System.Windows.Controls.Image
    ''' <summary>
    ''' زمانی که ویدیوی گزارش تمام شود دوباره از اول اجرا شود
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub timeline_Completed(ByVal sender As Object, ByVal e As EventArgs) Handles timeline.Completed
        Try
            If (POSBusy) Then
                ' The clock is restarted only while a payment is pending, so the video stops
                ' looping once OnDone has cleared POSBusy.
                mplayerClock.Controller.Begin()
            Else

            End If

        Catch ex As Exception
            ex.Source = ML.Lang(3331)
            ErrorLogger.Log(ex, False)

        End Try
    End Sub
    Private Sub PayBillPage_Loaded(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        ' ucount counts completed setup stages, so the error text shows how far Loaded got before
        ' failing.
        Dim ucount As Integer = 0
        Try
            msg = CStr(LogPrefix) & CStr(DeviceInfo)
            Me.Width = ScreenWidth
            Me.Height = ScreenHeight
            Dim viewbox As New Media.ImageBrush(LoadBitmap(ML.Lang(24)))
            Me.Background = viewbox
            ucount += 1
            MainGrid.VerticalAlignment = VerticalAlignment.Top
            MainGrid.HorizontalAlignment = HorizontalAlignment.Center
            ' Centres a layout 1024 units high. For example, ScreenHeight 1080 gives a top margin
            ' of 28; a 768-high screen gives -128, which shifts the grid up.
            MainGrid.Margin = New Thickness(0, (ScreenHeight - 1024) / 2, 0, 0)
            ucount += 1
            img = NewImage(0, 189, 0, 0, ML.Lang(56257), ML.Lang(56266), True)
            MainGrid.Children.Add(img)
            ucount += 1
            img2 = NewImage(0, 550, 260, 304, ML.Lang(56297), ML.Lang(56316), True)
            MainGrid.Children.Add(img2)
            ucount += 1
            MessageTxt = New System.Windows.Controls.TextBox
            MessageTxt.Name = ML.Lang(56341)
            MessageTxt.Text = ML.Lang(56362)
            ' The base width of 700 is scaled by the horizontal ratio; for example, ResolutionX
            ' 1.5 gives 1050.
            MessageTxt.Width = (500 + 200) * ScreenRatio.ResolutionX
            MessageTxt.Height = (40 + 30) * ScreenRatio.ResolutionY
            MessageTxt.FontWeight = System.Windows.FontWeights.Normal
            MessageTxt.Margin = New Thickness(0, (500) * ScreenRatio.ResolutionY, 0, 0)
            MessageTxt.FlowDirection = System.Windows.FlowDirection.RightToLeft
            MessageTxt.FontSize = 28 * ScreenRatio.ResolutionX
            MessageTxt.FontFamily = New System.Windows.Media.FontFamily(ML.Lang(582))
            MessageTxt.Foreground = System.Windows.Media.Brushes.Red
            MessageTxt.Background = System.Windows.Media.Brushes.Transparent
            MessageTxt.VerticalAlignment = VerticalAlignment.Top
            MessageTxt.HorizontalAlignment = HorizontalAlignment.Center
            MessageTxt.IsHitTestVisible = False
            MessageTxt.TextAlignment = TextAlignment.Center
            ' Stays hidden until POS_ResetTimer shows a failure text in it.
            MessageTxt.Visibility = Visibility.Hidden
            MessageTxt.BorderThickness = New Thickness(1)
            MainGrid.Children.Add(MessageTxt)
            ucount += 1
            Dim txt As New System.Windows.Controls.TextBox

            txt.Name = ML.Lang(56377)
            txt.Text = FullName
            txt.Width = (500 + 200) * ScreenRatio.ResolutionX
            ' When FullName contains this marker, the name box is 160 scaled units high instead of
            ' 90.
            If FullName.Contains(ML.Lang(56392)) Then
                txt.Height = (40 + 80 + 40) * ScreenRatio.ResolutionY
            Else
                txt.Height = (40 + 30 + 20) * ScreenRatio.ResolutionY
            End If
            txt.FontWeight = System.Windows.FontWeights.Normal
            txt.Margin = New Thickness(0, (50) * ScreenRatio.ResolutionY, 0, 0)
            txt.FlowDirection = System.Windows.FlowDirection.RightToLeft
            txt.FontSize = 42 * ScreenRatio.ResolutionX
            txt.FontFamily = New System.Windows.Media.FontFamily(ML.Lang(582))
            txt.Foreground = System.Windows.Media.Brushes.LimeGreen
            txt.Background = System.Windows.Media.Brushes.White
            txt.VerticalAlignment = VerticalAlignment.Top
            txt.HorizontalAlignment = HorizontalAlignment.Center
            txt.IsHitTestVisible = False
            txt.TextAlignment = TextAlignment.Center
            txt.BorderBrush = System.Windows.Media.Brushes.LimeGreen
            txt.Visibility = Visibility.Visible
            txt.BorderThickness = New Thickness(3)
            Dim i As Integer = MainGrid.Children.Add(txt)
            ucount += 1

            Dim image As New System.Windows.Media.Imaging.BitmapImage ' creating an instance of image source
            image = LoadBitmap(ML.Lang(56395), True)
            img3.Source = image   ' setting the source of the image to the image source variable
            ' The left margin is taken from img's width, so img must already have been created and
            ' sized by NewImage above.
            img3.Margin = New Thickness(img.Width - (250D * ScreenRatio.ResolutionX), 580 * ScreenRatio.ResolutionY, 0, 0)
            img3.Width = 406 * ScreenRatio.ResolutionX
            img3.Height = 266 * ScreenRatio.ResolutionY
            img3.Visibility = Visibility.Visible
            Try
                MainGrid.Children.Add(img3)
                ' In test mode img3 becomes a button that feeds a simulated successful response
                ' through Pay_Test instead of using the terminal.
                If Device.TestMode Then
                    If isTouch Then
                        AddHandler img3.TouchDown, AddressOf Pay_Test
                    Else
                        AddHandler img3.MouseDown, AddressOf Pay_Test
                    End If
                End If
            Catch ex As Exception
                ex.Source = ML.Lang(56442)
                ' This inner catch reports the error but lets setup continue, so the pay handler
                ' below is still attached.
                Dim str As String() = {Device.WaitForAck.ToString(), ML.Lang(56479), CStr(ucount), ML.Lang(56534), CStr(Device.Id), ML.Lang(56553), ex.Message}
                MainWindow.MsgShow(String.Concat(str), True, MsgBoxStyle.Exclamation, "", 0)

            End Try
            ucount += 1
            If isTouch Then
                AddHandler img2.TouchDown, AddressOf Pay_Down
            Else
                AddHandler img2.MouseDown, AddressOf Pay_Down
            End If
            ' Starts the payment at once without a click. Passing img2 as sender satisfies the
            ' name check in Pay_Down, and e is never read.
            Pay_Down(img2, Nothing)

            ucount += 1

        Catch ex As Exception
            ex.Source = ML.Lang(56442)
            Dim str As String() = {Device.WaitForAck.ToString(), ML.Lang(56562), CStr(ucount), ML.Lang(56534), CStr(Device.Id), ML.Lang(56553), ex.Message}
            MainWindow.MsgShow(String.Concat(str), True, MsgBoxStyle.Exclamation, "", 0)
        End Try

    End Sub
    ''' <summary>
    ''' Has two roles chosen by POSBusy: when idle it builds a POS object and starts a payment, and
    ''' when busy it closes the terminal port.
    ''' </summary>
    Private Sub Pay_Down(ByVal sender As System.Windows.Controls.Image, ByVal e As EventArgs)
        Try
            If (POSBusy) Then
                ' For the preset types tested here, the port is disposed and closed only when the
                ' matching terminal object's WaitVal flag is false.
                If Device.Preset.Contains(ML.Lang(6101)) AndAlso (Device.Preset.Contains(ML.Lang(6112)) AndAlso Not (thePos.theSamanPOS.WaitVal)) Or
                Device.Preset.Contains(ML.Lang(6119)) AndAlso Not (thePos.theMellatPOS.WaitVal) Or
                Device.Preset.Contains(ML.Lang(6164)) AndAlso Not (thePos.theMellatPOS.WaitVal) Or
                Device.Preset.Contains(ML.Lang(6181)) AndAlso Not (thePos.theNovinPOS.WaitVal) Then

                    thePos.Port_Dispose()
                    thePos.Raised = False
                    thePos.PortClose(ML.Lang(6192))
                ElseIf Device.Preset.Contains(ML.Lang(6101)) AndAlso thePos.Count > 6 Then
                    Try
                        Dim fs As FileStream
                        Dim sw As StreamWriter
                        If Not File.Exists(System.AppDomain.CurrentDomain.BaseDirectory & ML.Lang(9451)) Then
                            fs = New FileStream(System.AppDomain.CurrentDomain.BaseDirectory & ML.Lang(9451), FileMode.Create)
                            sw = New StreamWriter(fs)
                        Else
                            fs = New FileStream(System.AppDomain.CurrentDomain.BaseDirectory & ML.Lang(9451), FileMode.Append)
                            sw = New StreamWriter(fs)
                        End If
                        sw.WriteLine(ML.Lang(56613) & msg)
                        sw.Flush()
                        sw.Close()
                        fs.Close()
                    Catch ex As Exception
                        ErrorLogger.Log(ex, False)
                    End Try

                    thePos.PortClose(ML.Lang(6192))
                End If
            Else

                ' Only img2 starts a payment, so presses on other images pass through this branch
                ' without effect.
                If sender.Name = img2.Name Then
                    ' Set before the terminal object is built, so any press or call that arrives
                    ' meanwhile goes to the close branch instead of starting a second payment.
                    POSBusy = True
                    ' The video is shown only when the file exists; otherwise img3 stays visible
                    ' instead.
                    If File.Exists(System.AppDomain.CurrentDomain.BaseDirectory & SelectedFilm) Then
                        timeline = New System.Windows.Media.MediaTimeline(New Uri(System.AppDomain.CurrentDomain.BaseDirectory & SelectedFilm))
                        mplayerClock = timeline.CreateClock()
                        Try
                            timeline.RepeatBehavior = System.Windows.Media.Animation.RepeatBehavior.Forever
                            ' The player is driven by the new clock and painted through a
                            ' DrawingBrush as the page background, replacing img.
                            player.Clock = mplayerClock
                            drawing.Rect = New Windows.Rect(0, 0, 300, 200)
                            drawing.Player = player
                            img.Visibility = Visibility.Hidden
                            Dim videoBrush As New Media.DrawingBrush(drawing)
                            Me.Background = videoBrush
                        Catch ex As Exception
                            ex.Source = ML.Lang(3310)
                            ErrorLogger.Log(ex, False)

                        End Try
                        img3.Visibility = Visibility.Hidden
                    Else
                        img3.Visibility = Visibility.Visible
                    End If
                    ' Clearing ResFa re-arms thePos_OnDone for this payment, since a non-null
                    ' ResFa makes it ignore responses.
                    ResFa = Nothing
                    ' Switches the shared UI to its busy state through RefreshUI on the
                    ' dispatcher.
                    uiDispatcher.Invoke(DispatcherPriority.Background, New UpdateUIDelegate(AddressOf RefreshUI), UiState.Busy)
                    Dim image As New System.Windows.Media.Imaging.BitmapImage ' creating an instance of image source
                    image = New System.Windows.Media.Imaging.BitmapImage
                    image = LoadBitmap(ML.Lang(56636), True) ' here you could retrieve the bmp from disk media or even use a web service to deliverer the bmp
                    img.Source = image   ' setting the source of the image to the image source variable
                    MessageTxt.Visibility = Visibility.Hidden
                    img2.Visibility = Visibility.Hidden

                    ' When Amount and Bill are both zero, AccountNo is sent as q. Otherwise q is
                    ' the two values formatted with the same format string and joined.
                    Dim q As String = If((Device.Amount = 0D And Device.Bill = 0D), AccountNo, Device.Amount.ToString(ML.Lang(27829)) + Device.Bill.ToString(ML.Lang(27829)))
                    ' The preset is split on commas, and field 2 is always passed on. When the
                    ' preset contains the 42080 marker, field 3 takes the place of the fixed
                    ' 115200. The optional extra field (4 or 3) is passed only when the preset is
                    ' long enough.
                    If Device.Preset.Contains(ML.Lang(6101)) Then
                        If Device.Preset.Contains(ML.Lang(42080)) Then
                            thePos = New POS.POS(ML.Lang(42080), Device.Preset.Split(",")(2), Device.Preset.Split(",")(3), ML.Lang(6101), If(Device.Preset.Split(",").Length >= 5, Device.Preset.Split(",")(4), Nothing), Device.WaitForAck, False, q, Inquirycode)
                        Else
                            thePos = New POS.POS(ML.Lang(16518), Device.Preset.Split(",")(2), 115200, ML.Lang(6101), If(Device.Preset.Split(",").Length >= 4, Device.Preset.Split(",")(3), Nothing), Device.WaitForAck, False, q, Inquirycode)
                        End If
                    ElseIf Device.Preset.Contains(ML.Lang(6119)) Then
                        If Device.Preset.Contains(ML.Lang(42080)) Then
                            thePos = New POS.POS(ML.Lang(42080), Device.Preset.Split(",")(2), Device.Preset.Split(",")(3), ML.Lang(6119), Nothing, Device.WaitForAck, False, Nothing, Inquirycode)
                        Else
                            thePos = New POS.POS(ML.Lang(16518), Device.Preset.Split(",")(2), 115200, ML.Lang(6119), Nothing, Device.WaitForAck, False, Nothing, Inquirycode)
                        End If
                    ElseIf Device.Preset.Contains(ML.Lang(6149)) Then
                        If Device.Preset.Contains(ML.Lang(42080)) Then
                            thePos = New POS.POS(ML.Lang(42080), Device.Preset.Split(",")(2), Device.Preset.Split(",")(3), ML.Lang(6149), Nothing, Device.WaitForAck, False, Nothing, Inquirycode)
                        Else
                            thePos = New POS.POS(ML.Lang(16518), Device.Preset.Split(",")(2), 115200, ML.Lang(6149), Nothing, Device.WaitForAck, False, Nothing, Inquirycode)
                        End If
                    ElseIf Device.Preset.Contains(ML.Lang(6132)) Then
                        If Device.Preset.Contains(ML.Lang(42080)) Then
                            thePos = New POS.POS(ML.Lang(42080), Device.Preset.Split(",")(2), Device.Preset.Split(",")(3), ML.Lang(6132), Nothing, Device.WaitForAck, False, Nothing, Inquirycode)
                        Else
                            thePos = New POS.POS(ML.Lang(16518), Device.Preset.Split(",")(2), 115200, ML.Lang(6132), Nothing, Device.WaitForAck, False, Nothing, Inquirycode)
                        End If
                    ElseIf Device.Preset.Contains(ML.Lang(6164)) Then
                        If Device.Preset.Contains(ML.Lang(42080)) Then
                            ' For this type, fields 4 to 6 are each passed only if present, and
                            ' Nothing is passed for each field that is missing.
                            thePos = New POS.POS(ML.Lang(42080), Device.Preset.Split(",")(2), Device.Preset.Split(",")(3), ML.Lang(6164), Nothing, Device.WaitForAck, False, Nothing, Inquirycode, If(Device.Preset.Split(",").Length >= 5, Device.Preset.Split(",")(4), Nothing), If(Device.Preset.Split(",").Length >= 6, Device.Preset.Split(",")(5), Nothing), If(Device.Preset.Split(",").Length >= 7, Device.Preset.Split(",")(6), Nothing))
                        Else
                            thePos = New POS.POS(ML.Lang(16518), Device.Preset.Split(",")(2), 115200, ML.Lang(6164), Nothing, Device.WaitForAck, False, Nothing, Inquirycode, If(Device.Preset.Split(",").Length >= 5, Device.Preset.Split(",")(4), Nothing), If(Device.Preset.Split(",").Length >= 6, Device.Preset.Split(",")(5), Nothing), If(Device.Preset.Split(",").Length >= 7, Device.Preset.Split(",")(6), Nothing))
                        End If
                    ElseIf Device.Preset.Contains(ML.Lang(6181)) Then
                        If Device.Preset.Contains(ML.Lang(42080)) Then
                            thePos = New POS.POS(ML.Lang(42080), Device.Preset.Split(",")(2), Device.Preset.Split(",")(3), ML.Lang(6181), If(Device.Preset.Split(",").Length >= 5, Device.Preset.Split(",")(4), Nothing), Device.WaitForAck, False, q, Inquirycode)
                        Else
                            thePos = New POS.POS(ML.Lang(16518), Device.Preset.Split(",")(2), 115200, ML.Lang(6181), If(Device.Preset.Split(",").Length >= 4, Device.Preset.Split(",")(3), Nothing), Device.WaitForAck, False, q, Inquirycode)
                        End If
                    ElseIf Device.Preset.Contains(ML.Lang(51123)) Then
                        ' When no known type matches, the whole Preset string is passed with
                        ' 17000, and the first argument depends only on the 51123 marker.
                        thePos = New POS.POS(ML.Lang(42080), Device.Preset, 17000, ML.Lang(56677), Nothing, Device.WaitForAck, False, q, Inquirycode)
                    Else
                        thePos = New POS.POS(ML.Lang(16518), Device.Preset, 17000, ML.Lang(56677), Nothing, Device.WaitForAck, False, q, Inquirycode)
                    End If
                    ' Amounts take priority; for example, Amounts Nothing and TAmount 50000 sends
                    ' {50000}.
                    If Amounts IsNot Nothing AndAlso Amounts.Length > 0 Then
                        thePos.btbDoSyncPayment_Click(Amounts, InvoiceNum, TitleInvoiceNum, "", IBANS, PurchaseIDs)
                    Else
                        thePos.btbDoSyncPayment_Click({TAmount}, InvoiceNum, TitleInvoiceNum, "", IBANS, PurchaseIDs)
                    End If


                    ' The text is set here but the box stays hidden, and POS_ResetTimer later
                    ' overwrites it with ResFa.
                    MessageTxt.Text = ML.Lang(56686)
                    MessageTxt.Foreground = System.Windows.Media.Brushes.Yellow
                End If

            End If
        Catch ex As Exception
            MainWindow.MsgShow(ML.Lang(56723) + ex.Message, True, MsgBoxStyle.Exclamation, "", 0)
        End Try
    End Sub
    ''' <summary>
    ''' Each null field in the diagnostic message is replaced by the 9137 text before the response
    ''' is dispatched.
    ''' </summary>
    Private Sub thePos_OnDone(ByVal POSResponse As POS.POS.POSResponseData) Handles thePos.OnDone
        Try
            MainWindow.MsgShow(If(POSResponse.DateAndTime, ML.Lang(9137)) + ML.Lang(56744) + If(ResFa, ML.Lang(9137)) + ML.Lang(9119) + CStr(POSResponse.ResponseCode) + ML.Lang(9119) + If(POSResponse.RRN, ML.Lang(9137)) + ML.Lang(9119) + If(POSResponse.ResponseFa, ML.Lang(9137)), False, MsgBoxStyle.Exclamation, "", 0)
            ' A failure that has already been recorded since the last start makes later responses
            ' return here.
            If ResFa IsNot Nothing Then
                Exit Sub
            End If
            ' Codes 0 and 108 count as success and go to thePos_App. Any other code, such as 51,
            ' stores ResponseFa and resets the screen. If ResponseFa is Nothing, ResFa stays
            ' Nothing and a later response is still handled.
            If POSResponse.ResponseCode = 0 Or POSResponse.ResponseCode = 108 Then
                uiDispatcher.Invoke(DispatcherPriority.Background, New ResponseDelegate(AddressOf thePos_App), POSResponse)
            Else
                ResFa = POSResponse.ResponseFa
                uiDispatcher.Invoke(DispatcherPriority.Background, New ResetDelegate(AddressOf POS_ResetTimer))
            End If


        Catch ex As Exception

            MainWindow.MsgShow(ML.Lang(56767) & ex.ToString, True, MsgBoxStyle.Exclamation, "", 0)

        End Try
        ' The early Exit Sub above returns before this line, leaving POSBusy unchanged in that
        ' case.
        POSBusy = False
    End Sub

    ''' <summary>
    ''' Builds a fixed successful response of 2000 with code 0. With WaitForAck set, it runs the
    ''' acknowledgement path and sleeps 5 seconds on the calling thread before completing through
    ''' thePos_OnDone.
    ''' </summary>
    Private Sub Pay_Test(ByVal sender As System.Windows.Controls.Image, ByVal e As EventArgs)
        Try
            Dim d As New POS.POS.POSResponseData
            d.AffectedAmount = 2000
            d.Amount = 2000
            d.CardNumber = ML.Lang(56798)
            d.CardNumberFull = CStr(2000)
            d.Date = CStr(0)
            d.Date_Fa = ML.Lang(56833)
            d.DateAndTime = ML.Lang(56854)
            d.ResponseCode = 0
            d.ResponseEn = ""
            d.ResponseFa = ""
            d.RRN = ML.Lang(56887)
            d.SNumber = ML.Lang(56912)
            d.Successful = True
            d.TerminalID = ML.Lang(56925)
            d.Time = ML.Lang(56942)
            d.TraceNumber = ML.Lang(56953)
            If Device.WaitForAck Then
                thePos_wait(d)
                Thread.Sleep(5000)
            End If
            thePos_OnDone(d)

        Catch ex As Exception
            Dim msg = MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Reached through the dispatcher from thePos_OnDone, so App handlers run on the page's thread.
    ''' </summary>
    Private Sub thePos_App(ByVal POSResponse As POS.POS.POSResponseData)
        Try

            RaiseEvent App(POSResponse)
        Catch ex As Exception
            MainWindow.MsgShow(ML.Lang(56966) & ex.ToString, True, MsgBoxStyle.Exclamation, "", 0)
        End Try
    End Sub
    ''' <summary>
    ''' Restores the idle page after a failed payment. It puts back the background image, resizes
    ''' and moves img2 so it can be pressed again, and shows ResFa in red.
    ''' </summary>
    Private Sub POS_ResetTimer()
        Try

            ' Only the timeline is rebuilt here; Pay_Down creates a fresh clock from it on the
            ' next start.
            timeline = New System.Windows.Media.MediaTimeline(New Uri(System.AppDomain.CurrentDomain.BaseDirectory & SelectedFilm))
            Dim viewbox3 As New Media.ImageBrush(LoadBitmap(ML.Lang(24)))
            Me.Background = viewbox3

            Dim image As New System.Windows.Media.Imaging.BitmapImage ' creating an instance of image source

            image = LoadBitmap(ML.Lang(56989), True) ' here you could retrieve the bmp from disk media or even use a web service to deliverer the bmp
            img2.Source = image   ' setting the source of the image to the image source variable
            ' The pixel height set here is overwritten below with 132 scaled units, so only the
            ' width keeps the bitmap's size.
            img2.Width = image.PixelWidth
            img2.Height = image.PixelHeight
            Dim image2 As New System.Windows.Media.Imaging.BitmapImage ' creating an instance of image source
            image2 = New System.Windows.Media.Imaging.BitmapImage
            image2 = LoadBitmap(ML.Lang(57042), True) ' here you could retrieve the bmp from disk media or even use a web service to deliverer the bmp
            img.Source = image2
            img2.Margin = New Thickness(img2.Margin.Left, 620 * ScreenRatio.ResolutionY, 0, 0)
            img2.Height = 132 * ScreenRatio.ResolutionY
            ' Returns the shared UI to its ready state before the images and message become
            ' visible.
            uiDispatcher.Invoke(DispatcherPriority.Background, New UpdateUIDelegate(AddressOf RefreshUI), UiState.Ready)

            img3.Visibility = Visibility.Hidden
            img.Visibility = Visibility.Visible
            img2.Visibility = Visibility.Visible
            MessageTxt.Visibility = Visibility.Visible
            MessageTxt.Foreground = System.Windows.Media.Brushes.Red
            MessageTxt.Text = ResFa
        Catch ex As Exception

            MainWindow.MsgShow(ML.Lang(57095) & ex.ToString, True, MsgBoxStyle.Exclamation, "", 0)
        End Try
    End Sub
    ''' <summary>
    ''' Shows the pending amount and RRN, replacing a null DateAndTime or RRN with the 9137 text,
    ''' then passes the response to the host through WaitforAck.
    ''' </summary>
    Private Sub thePos_wait(ByVal POSResponse As POS.POS.POSResponseData) Handles thePos.WaiteforAck
        MainWindow.MsgShow(If(POSResponse.DateAndTime, ML.Lang(9137)) + ML.Lang(57114) + CStr(POSResponse.Amount) + ML.Lang(9119) + If(POSResponse.RRN, ML.Lang(9137)), False, MsgBoxStyle.Exclamation, "", 0)
        RaiseEvent WaitforAck(POSResponse)
    End Sub

    ''' <summary>
    ''' Delegate types used with uiDispatcher.Invoke to run the reset and success paths on the
    ''' page's thread.
    ''' </summary>
    Private Delegate Sub ResetDelegate()
    Private Delegate Sub ResponseDelegate(ByVal POSResponse As POS.POS.POSResponseData)
End Class
End Namespace
