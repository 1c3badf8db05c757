' Handles what follows a ticket request in the main window: it prints a receipt, moves results
' from background events onto the UI thread, switches pages and state, and runs the hint and
' custom animations. TicketDataRecieved and TravelReserved can be called from any thread and pass
' their Travel to private handlers through a synchronous MainDispatcher.Invoke. The handlers set
' the shared RunningComponent, CurProccess and theTravel, then show the next page through
' Transitioner. Hint_DA and Custom_DA are event-bound fields that are replaced on each animation
' call, so their Completed handlers respond to the most recent animation only.
Imports System.Threading
Imports System.Data.OleDb
Imports System.Security.Cryptography
Imports System.IO
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media.Animation
Imports Brirezo.TravelModule
Imports WpfPageTransitions
Imports KICCCPCPOSDLLTotal.KiccPcPos
Imports Newtonsoft.Json
Imports ThoughtWorks.QRCode.Codec
Imports OnBarcode.Barcode
Imports System.Drawing.Imaging


Namespace Brirezo
Partial Public Class MainWindow
    Inherits System.Windows.Window

    Dim pageHolder As PageTransition


    ''' <summary>
    ''' Fills the HTML template and loads it into a new off-screen WinForms WebBrowser, then shows
    ''' the receipt page; the printing itself happens later in PrintDocument, when DocumentCompleted
    ''' fires.
    ''' </summary>
    Private Sub printTicket(TrackingCode As String)
        Try
            ' The browser instance is replaced below, so the handler comes off the old one first (if
            ' there is one yet); otherwise a finished old document could still raise DocumentCompleted.
            If webBrowserForPrinting IsNot Nothing Then RemoveHandler webBrowserForPrinting.DocumentCompleted, AddressOf PrintDocument

            ' Encoding.Default decodes the template with the system ANSI code page, so the file
            ' has to be saved in that encoding.
            Dim html As String = File.ReadAllText(AppDomain.CurrentDomain.BaseDirectory + "\Resources\Print.txt", System.Text.Encoding.Default)

            webBrowserForPrinting = New System.Windows.Forms.WebBrowser
            AddHandler webBrowserForPrinting.DocumentCompleted, AddressOf PrintDocument
            webBrowserForPrinting.ScriptErrorsSuppressed = False


            Dim base64 As String
            ' Image.FromFile keeps logo.jpg locked until the image is disposed, so Using releases
            ' the file once the Base64 text has been made.
            Using img As System.Drawing.Image = System.Drawing.Image.FromFile(AppDomain.CurrentDomain.BaseDirectory + "\Resources\logo.jpg")
                base64 = ImageHelper.ImageToBase64String(img, ImageFormat.Jpeg)
            End Using
            ' Replace substitutes every occurrence of the token, and a template without the token
            ' is left unchanged.
            html = html.Replace("[logo]", base64)
            html = html.Replace("[trackingCode]", TrackingCode)

            ' Setting DocumentText loads the page asynchronously, and DocumentCompleted is raised
            ' later from the message loop.
            webBrowserForPrinting.DocumentText = html

            ' Invoking an empty delegate at Background priority blocks until the dispatcher has
            ' worked through its higher-priority queued work, such as rendering; the returned
            ' value is not used.
            Dim temp As Object = System.Windows.Application.Current.Dispatcher.Invoke(Windows.Threading.DispatcherPriority.Background,
                New ThreadStart(Sub()
                                End Sub))
            RunningComponent = ComponentName.theRecipePage : CurProccess = CurentProccess.HintSelectPassengerTicket

            theRecipePage = New RecipePage
            theRecipePage.TrackingCode.Text = TrackingCode

            InfoGrid.Visibility = Visibility.Hidden

            Transitioner.ShowPage(theRecipePage)
        Catch ex As Exception
            MsgShow("Problem in printing ticket: " & ex.Message, True, MsgBoxStyle.Exclamation, "", ErrorLogger.GetErrorLine(ex, 0, ""))
        End Try
    End Sub

    ''' <summary>
    ''' Invoke is synchronous, so the raising thread waits until _TicketDataRecieved has finished on
    ''' the UI thread.
    ''' </summary>
    Public Sub TicketDataRecieved(_Travel As TravelModule.Travel)
        MainDispatcher.Invoke(Windows.Threading.DispatcherPriority.Background, New TravelDataDelegate(AddressOf _TicketDataRecieved), _Travel)
    End Sub
    ''' <summary>
    ''' Both event subscriptions are removed first, so a second result for the same request is not
    ''' handled again; the flags are reset before branching.
    ''' </summary>
    Sub _TicketDataRecieved(Travel As TravelModule.Travel)
        NullCount = 0
        RemoveHandler ValnelorModule.SMSTicketDataRecieve, AddressOf TicketDataRecieved
        RemoveHandler ValnelorModule.TicketPrintDataRecieve, AddressOf TicketDataRecieved
        HintGrid.Visibility = Visibility.Hidden
        ThreadActive = False
        da_Finished = True
        ' VB string equality treats Nothing as "", so a Travel whose Error is Nothing also counts
        ' as a success.
        If Travel.Error = "" Then
            theTravel = Travel

            '''*********************اگه خریدار از طریق کارت بانکی بود
            If theTravel.ReserveType = ReserveType.Internet Then
                RunningComponent = ComponentName.theRecipePage : CurProccess = CurentProccess.HintSelectPassengerTicket
                ' A ticket paid by card is printed at once, with no price confirmation step.
                PrintTravelTicket(Travel)
                '''*********************اگه خریدار از طریق شارژ خطوط سیار بود
            ElseIf theTravel.ReserveType = ReserveType.SMS Then

                ' A ticket paid by mobile credit first goes to the price acceptance page, and the
                ' info grid shows the trip summary beside it.
                RunningComponent = ComponentName.thePrepayScreenPage : CurProccess = CurentProccess.WaitForPrice
                theAcceptPricePage = New AcceptPricePage
                theAcceptPricePage.Travel = Travel
                theAcceptPricePage.TravelCondition = theTravelCondition
                theAcceptPricePage.LastClick = False

                Transitioner.ShowPage(theAcceptPricePage)

                InfoGrid.Visibility = Visibility.Visible
                Dim SeatNoStr As String = ""
                ' Seat numbers are joined with the Persian "و" separator, so seats 3 and 7 give
                ' "3و7".
                For i As Integer = 0 To theTravel.SelectedSeats.Length - 1
                    If i > 0 Then SeatNoStr += "و"
                    SeatNoStr += theTravel.SelectedSeats(i).SeatNo
                Next
                ' Fills five visible lines: origin, destination (theTravel.DestinName when the
                ' condition has none), date and time, ticket count with title and name, and seats.
                ' The month field of MoveDate is turned into a zero-based index, so "5" selects
                ' entry 4 of ArraySadeySmall. The title comes from the first selected seat, so at
                ' least one seat is expected.
                InfoFill(New Visibility() {Visibility.Visible, Visibility.Visible, Visibility.Visible, Visibility.Visible,
                                       Visibility.Visible},
                        {"مبدا: " & theTravelCondition.OriginName,
                        "مقصد: " & If(theTravelCondition.DestinName Is Nothing, theTravel.DestinName, theTravelCondition.DestinName),
                        theTravel.MoveDate.Split("/")(0) & " " &
                        DateModule.ArraySadeySmall(theTravel.MoveDate.Split("/")(1) - 1) &
                        " ساعت  " & theTravel.MoveTime.Hour.ToString("00") & ":" & theTravel.MoveTime.Minute.ToString("00"),
                        theTravel.SelectedSeats.Length & " بلیط (" & If(theTravel.SelectedSeats(0).Gender = TravelModule.Gender.Male, "آقای ", "خانم ") _
                         & theTravel.FullName, "شماره صندلی ها: " & SeatNoStr})
            End If

            '''*********************اگه خطا دریافت شده بود
        Else
            '''*********************اگه خطا در پرداخت اینترنتی رخ داده بود
            If theTravel.ReserveType = ReserveType.Internet Then
                ' theTravel is not replaced on error, so the reserve type tested here is the one
                ' of the request that the ticket-number page made. That request came from the phone
                ' page only when the number is asked again.
                If gSettings.AskMobile = True Then
                    ' The flow returns to the step that asked the passenger, and LastClick is
                    ' cleared so that page accepts input again.
                    RunningComponent = ComponentName.theSelectPhonePage : CurProccess = CurentProccess.PassengerPhone
                    thePhonePage.LastClick = False
                Else
                    RunningComponent = ComponentName.theSelectTicketNoPage : CurProccess = CurentProccess.PassengerTicket
                    theTicketNoPage.LastClick = False
                End If
                '''*********************اگه خطا در پرداخت با سیمکارت سیار رخ داده بود
            ElseIf theTravel.ReserveType = TravelModule.ReserveType.SMS Then
                RunningComponent = ComponentName.theSelectTicketNoPage : CurProccess = CurentProccess.PassengerTicket
                theTicketNoPage.LastClick = False
            End If
            ' The message is shown after the state has been rolled back, so it appears over the
            ' page that was restored.
            MsgShow(Travel.Error, True, MsgBoxStyle.Exclamation, "", 0)
        End If
    End Sub
    ''' <summary>
    ''' Uses the same synchronous hand-off to the UI thread as TicketDataRecieved, here for a
    ''' completed reservation.
    ''' </summary>
    Public Sub TravelReserved(_Travel As TravelModule.Travel)
        MainDispatcher.Invoke(Windows.Threading.DispatcherPriority.Background, New TravelDataDelegate(AddressOf _TravelReserved), _Travel)
    End Sub

    ''' <summary>
    ''' _AnimObj is typed Object, so Visibility, Margin and BeginAnimation are resolved by late
    ''' binding at run time. A value of -1 for _ZIndex or _InitialOpacity means that step is
    ''' skipped.
    ''' </summary>
    Public Sub CustomAnimation(_AnimObj As Object, _X As Integer, _Y As Integer, _RepeatationNumber As Integer, _From As Integer, _To As Integer, _Duration As Double, _Property As DependencyProperty,
                                _AutoReverse As Boolean, Optional _ease As BackEase = Nothing, Optional _BeginTime As Decimal = 0, Optional _ZIndex As Integer = -1,
                                Optional _InitialOpacity As Double = -1, Optional SetTarget As Boolean = True)

        ' Replacing the event-bound field moves the Completed subscription to this new animation,
        ' so earlier animations no longer raise Custom_DA_Completed.
        Custom_DA = New DoubleAnimation
        _AnimObj.Visibility = Visibility.Visible

        _AnimObj.Margin = New Thickness(_X, _Y, 0, 0)

        Dim Opacity_DA As DoubleAnimation
        If _ZIndex <> -1 Then
            Panel.SetZIndex(_AnimObj, _ZIndex)
        End If
        If _InitialOpacity <> -1 Then
            ' Removing any running opacity clock lets the local Opacity assignment take effect.
            _AnimObj.ApplyAnimationClock(OpacityProperty, Nothing)
            _AnimObj.Opacity = _InitialOpacity
            ' A 0.01 s jump to full opacity at the same BeginTime keeps the element at
            ' _InitialOpacity during the delay; with 0 and a _BeginTime of 2 it stays invisible
            ' for 2 s.
            Opacity_DA = New DoubleAnimation
            Opacity_DA.From = _InitialOpacity
            Opacity_DA.To = 1
            Opacity_DA.Duration = New Duration(TimeSpan.FromSeconds(0.01))
            Opacity_DA.RepeatBehavior = New RepeatBehavior(1)
            Opacity_DA.BeginTime = TimeSpan.FromSeconds(Convert.ToDouble(_BeginTime))
            _AnimObj.BeginAnimation(UIElement.OpacityProperty, Opacity_DA)
        End If
        If SetTarget Then
            ' The target is needed only so Custom_DA_Completed can find the element through
            ' Storyboard.GetTarget.
            Storyboard.SetTarget(Custom_DA, _AnimObj)
        End If
        If Not _ease Is Nothing Then
            Custom_DA.EasingFunction = _ease
        End If
        Custom_DA.From = _From
        Custom_DA.To = _To
        Custom_DA.Duration = TimeSpan.FromSeconds(_Duration)
        ' Each repeat includes the reverse pass when AutoReverse is set, so a Duration of 0.5 s, 2
        ' repeats and AutoReverse run for 2 s in total.
        Custom_DA.RepeatBehavior = New RepeatBehavior(_RepeatationNumber)
        Custom_DA.AutoReverse = _AutoReverse
        Custom_DA.BeginTime = TimeSpan.FromSeconds(Convert.ToDouble(_BeginTime))
        _AnimObj.BeginAnimation(_Property, Custom_DA)
    End Sub

    ''' <summary>
    ''' GetTarget returns Nothing when CustomAnimation was called with SetTarget False.
    ''' </summary>
    Private Sub Custom_DA_Completed(sender As Object, e As EventArgs) Handles Custom_DA.Completed
        Dim oAnimObj As DependencyObject
        oAnimObj = Storyboard.GetTarget(TryCast(sender, AnimationClock).Timeline)

        If Not oAnimObj Is Nothing Then
            Dim sName As String = CStr(oAnimObj.GetValue(FrameworkElement.NameProperty))

        End If
    End Sub

#Region "Hint"

    ''' <summary>
    ''' Makes the hint canvas visible, puts the image at z-index 10, and animates _Property while a
    ''' 0.1 s fade-in starts at the same BeginTime.
    ''' </summary>
    Public Sub HintPlay(_AnimObj As System.Windows.Controls.Image, _X As Integer, _Y As Integer, _RepeatationNumber As Integer, _From As Integer,
                          _To As Integer, _Duration As Double, _Property As DependencyProperty,
                          _AutoReverse As Boolean, Optional _ease As BackEase = Nothing, Optional _BeginTime As Integer = 0)

        HintCan_.Visibility = Visibility.Visible
        Hint_DA = New DoubleAnimation
        _AnimObj.ApplyAnimationClock(OpacityProperty, Nothing)
        _AnimObj.Visibility = Visibility.Visible

        _AnimObj.Margin = New Thickness(_X, _Y, 0, 0)
        Panel.SetZIndex(_AnimObj, 10)
        ' Opacity 0 keeps the image hidden until the fade begins at _BeginTime.
        _AnimObj.Opacity = 0
        _AnimObj.ApplyAnimationClock(OpacityProperty, Nothing)

        Hint_DA.From = _From
        Hint_DA.To = _To
        Hint_DA.Duration = TimeSpan.FromSeconds(_Duration)
        Hint_DA.RepeatBehavior = New RepeatBehavior(_RepeatationNumber)
        Hint_DA.AutoReverse = _AutoReverse
        Hint_DA.BeginTime = TimeSpan.FromSeconds(_BeginTime)
        _AnimObj.BeginAnimation(_Property, Hint_DA)


        ' Hint_Opacity_DA is a reused field rather than a new object, so each call overwrites its
        ' settings before starting it again.
        Hint_Opacity_DA.From = 0
        Hint_Opacity_DA.To = 1
        Hint_Opacity_DA.AutoReverse = False
        Hint_Opacity_DA.Duration = New Duration(TimeSpan.FromSeconds(0.1))
        Hint_Opacity_DA.BeginTime = TimeSpan.FromSeconds(_BeginTime)
        _AnimObj.BeginAnimation(OpacityProperty, Hint_Opacity_DA)
    End Sub

    ''' <summary>
    ''' Fires after the last repeat of the newest Hint_DA, so only the most recent hint hides the
    ''' canvas.
    ''' </summary>
    Private Sub Hint_DA_Completed(sender As Object, e As EventArgs) Handles Hint_DA.Completed
        HintCan_.Visibility = Visibility.Hidden
    End Sub


#End Region

End Class

End Namespace
