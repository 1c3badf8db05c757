Namespace Brirezo
''' <summary>
''' The start of the kiosk window, and its way back to the home screen.
''' </summary>
Partial Public Class MainWindow
    ''' <summary>The print-type choice that Timer_Tick takes away when it times out.</summary>
    Private seaticonGrid As Grid

    ''' <summary>
    ''' Builds the overlays (busy hint, info lines, question, message) over the pages, the hand of the hints, the
    ''' questions, the page counter and paging arrows of the patient list and the one page host; then starts the
    ''' idle timer and the background video. BackToHome then lays out the home menu.
    ''' </summary>
    Private Sub MainWindow_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        For Each overlay As UIElement In {ShowHintGrid(0, 700, "Images\Hint.png", "Images\HintBack.png"), ShowMsgGrid1(300, "Images\InfoBack.png"),
                                          ShowQuesGrid(0, 700, "Images\Yes.png", "Images\No.png", "Images\QuestionBack.png"), ShowMsgGrid(0, 700, "Images\Ok.png", "Images\MessageBack.png")}
            Panel.SetZIndex(overlay, 40)
            MyGrid.Children.Add(overlay)
        Next
        InfoGrid.IsHitTestVisible = False ' the info rows only show the choices made: taps go to the page under them
        HintIma_Hand = NewImage(0, 0, 120, 120, "HintIma_Hand", "Images\Hand.png")
        HintCan_.Children.Add(HintIma_Hand)
        AddQuestion()
        AddAcceptPriceQuestion()

        PageTxt = NewTextBox(0, 1750, 200, 50, "", "PageTxt", "", 32, TextAlignment.Center, Media.Brushes.White)
        ImaPre = NewImage(-300, 1700, 120, 120, "ImaPre", "Images\Previous.png")
        ImaNex = NewImage(300, 1700, 120, 120, "ImaNext", "Images\Next.png")
        For Each item As FrameworkElement In {PageTxt, ImaPre, ImaNex}
            item.Visibility = Visibility.Hidden
            Panel.SetZIndex(item, 20)
            MyGrid.Children.Add(item)
        Next
        For Each arrow In {ImaPre, ImaNex}
            If isTouch Then AddHandler arrow.TouchUp, AddressOf TravelNexPre_Down Else AddHandler arrow.MouseUp, AddressOf TravelNexPre_Down
        Next
        If isTouch Then AddHandler PreviewTouchDown, AddressOf MainWindow_Down Else AddHandler PreviewMouseDown, AddressOf MainWindow_Down

        For Each menu In {CancelIma, DoneIma, GoIma, ReturnIma, ResetIma}
            menu.Source = LoadBitmap("Images\" & menu.Name & ".png")
        Next
        Panel.SetZIndex(Transitioner, 10)
        MyGrid.Children.Add(Transitioner)

        tim.Interval = 500
        tim.Start()
        StartTheAnimation()
        BackToHome()
    End Sub

    ''' <summary>The return button and every timeout: back to the home screen.</summary>
    Private Sub Return_Down(sender As Object, e As EventArgs)
        BackToHome()
    End Sub

    ''' <summary>
    ''' Takes the page, the tiles and the hints off the screen, shows the home tiles and resets the idle state; a message
    ''' being shown stays.
    ''' With SelectList the reset button stays on the home screen, as Circle_Down shows it after every menu tap: on a
    ''' ticket kiosk it starts the purchase (the terminal page).
    ''' </summary>
    Private Function BackToHome() As Boolean
        Transitioner.Content = Nothing
        MainCanvas.Children.Clear()
        For Each item As UIElement In {HintGrid, QuesGrid, InfoGrid, HintCan_, PageTxt, ImaPre, ImaNex, ReturnIma, ResetIma}
            item.Visibility = Visibility.Hidden
        Next
        HomeMenu.Visibility = Visibility.Visible
        If Constants.LocalSetting.PaymentMethod = Constants.PaymentMethodType.SelectList Then ResetIma.Visibility = Visibility.Visible
        ThreadActive = False
        NullCount = 0
        RunningComponent = ComponentName.MainPage
        Return True
    End Function

    ''' <summary>Starts over from the home screen and reports the kiosk ready.</summary>
    Private Function InitialView() As Boolean
        Constants.LocalSetting.IsRunning = BackToHome()
        Constants.LocalSetting.ApplicationState = 0
        Return Constants.LocalSetting.IsRunning
    End Function

    ''' <summary>Whether the network is up; without it the kiosk is not running.</summary>
    Private Function CheckConnection() As Boolean
        If Not System.Net.NetworkInformation.NetworkInterface.GetIsNetworkAvailable() Then Constants.LocalSetting.IsRunning = False
        Return Constants.LocalSetting.IsRunning
    End Function

    ''' <summary>The print-type choice timed out: the kiosk goes home.</summary>
    Private Sub PrintType()
        BackToHome()
    End Sub
End Class
End Namespace
