' Builds an on-screen keyboard, collects a five-character code into TxtInput, and on approval
' starts a worker-thread lookup whose result is shown as passenger and trip details. A second
' approval asks for print data, or for a status change when Cancel was pressed, and a successful
' result raises ApproveDown with the returned travel. Key Down handlers swap bitmaps and play
' sounds, while Up handlers edit InputVal, pad TxtInput and set Complete. TicketCodePage_AppDown
' picks its stage from the padding in TxtInput, from whether NameText is empty, and from
' PrintData. Worker results arrive through NiraModule events and are passed to MainDispatcher
' before any control is touched.
Imports System.Threading
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Threading
Imports System.Windows.Media.Animation

Namespace Brirezo
Public Class TicketCodePage
    ''' <summary>
    ''' Typed characters without padding. Key presses only append while its length is below five,
    ''' and the delete key removes its last character.
    ''' </summary>
    Public InputVal As String = ""
    Public Approve As New Image
    Public Cancel As New Image
    Public BackIma As New Image
    ''' <summary>
    ''' Key image that last took the pressed bitmap. Every handler gives it back its normal bitmap
    ''' before another key is highlighted, and the delete key is told apart by the name it was
    ''' created with.
    ''' </summary>
    Public SelectedKey As New Image

    Public TxtInput As New TextBox
    Public Event ApproveDown(ByVal _Travel As TravelModule.Travel)
    ''' <summary>
    ''' True only when TxtInput holds no padding string, so all five places are filled.
    ''' </summary>
    Public Complete As Boolean
    Public Shared FullData As String
    Private Ima_TicketCode_Nine As New Image
    Private Ima_TicketCode_Eight As New Image
    Private Ima_TicketCode_Seven As New Image
    Private Ima_TicketCode_Six As New Image
    Private Ima_TicketCode_Five As New Image
    Private Ima_TicketCode_Four As New Image
    Private Ima_TicketCode_Three As New Image
    Private Ima_TicketCode_Two As New Image
    Private Ima_TicketCode_One As New Image
    Private Ima_TicketCode_Zero As New Image
    Private Ima_TicketCode_Del As New Image
    Private Ima_TicketCode_M As New Image
    Private Ima_TicketCode_V As New Image
    Private Ima_TicketCode_Q As New Image
    Private Ima_TicketCode_E As New Image
    Private Ima_TicketCode_Enter As New Image
    Private Ima_TicketCode_R As New Image
    Private Ima_TicketCode_Dan As New Image
    Private Ima_TicketCode_P As New Image
    Private Ima_TicketCode_U As New Image
    Private Ima_TicketCode_C As New Image
    Private Ima_TicketCode_F As New Image
    Private Ima_TicketCode_K As New Image
    Private Ima_TicketCode_G As New Image
    Private Ima_TicketCode_Y As New Image
    Private Ima_TicketCode_J As New Image
    Private Ima_TicketCode_T As New Image
    Private Ima_TicketCode_I As New Image
    Private Ima_TicketCode_Space As New Image
    Private Ima_TicketCode_L As New Image
    Private Ima_TicketCode_A As New Image
    Private Ima_TicketCode_S As New Image
    Private Ima_TicketCode_W As New Image
    Private Ima_TicketCode_B As New Image
    Private Ima_TicketCode_N As New Image
    Private Ima_TicketCode_O As New Image
    Private Ima_TicketCode_H As New Image
    Private Sub TicketCodePage_Loaded(sender As Object, e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        PrintData = False
        Me.Width = ScreenWidth
        Me.Height = ScreenHeight

        Dim BackImg As New System.Windows.Media.ImageBrush(LoadBitmap(StringInput(24), True))
        Me.Background = BackImg
        MainGrid.VerticalAlignment = Windows.VerticalAlignment.Top
        MainGrid.HorizontalAlignment = Windows.HorizontalAlignment.Center
        MainGrid.Margin = New Thickness(0, 0, 0, 0)
        ' Must run before any handler walks KeyGrid, because the key images and their labels are
        ' created there.
        GenerateKeyboard(920)
        BackIma = NewImage(0, 310, 668, 598, StringInput(67765), StringInput(67776), True)
        BackIma.Visibility = Visibility.Hidden
        MainGrid.Children.Add(BackIma)
        Approve = NewImage(0, 520, 0, 0, StringInput(67819), StringInput(493), True)
        Cancel = NewImage(2 * Approve.Width, 520, 0, 0, StringInput(67834), StringInput(67847), True)
        MainGrid.Children.Add(Approve)
        MainGrid.Children.Add(Cancel)
        TxtInput = NewTextBox(0, 440, 295, 64, "", StringInput(67874), StringInput(699), 56, TextAlignment.Center, Media.Brushes.Black, True, FlowDirection.LeftToRight, 3, TextWrapping.NoWrap, TextBoxStyle.Normal, False)
        TxtInput.BorderThickness = New Thickness(1)
        MainGrid.Children.Add(TxtInput)
        ' A new box is given the placeholder text and Complete is cleared, so an empty code never
        ' counts as filled.
        If TxtInput.Text = "" Then
            TxtInput.Text = StringInput(67891)
            Complete = False
        End If
        ' The text box margin is divided back by ResolutionY and 10 is taken off, so the delete
        ' key sits just above the box. For example, a margin top of 660 with ResolutionY 1.5 gives
        ' 660 / 1.5 − 10 = 430.
        Ima_TicketCode_Del = NewImage(411, TxtInput.Margin.Top / Convert.ToDouble(ScreenRatio.ResolutionY) - 10, 80, 80, StringInput(1304), StringInput(1317), True)
        MainGrid.Children.Add(Ima_TicketCode_Del)
        BackIma.Visibility = Visibility.Hidden
        PriceText.Visibility = Visibility.Hidden
        NameText.Width = 600 * ScreenRatio.ResolutionX
        PriceText.Width = 600 * ScreenRatio.ResolutionX
        NameText.Height = 200 * ScreenRatio.ResolutionY
        NameText.Margin = New Thickness(0, 330 * ScreenRatio.ResolutionY, 0, 0)
        PriceText.Margin = New Thickness(0, 570 * ScreenRatio.ResolutionY, 0, 0)
        NameText.FontSize = 40 * ScreenRatio.ResolutionX
        PriceText.FontSize = 32 * ScreenRatio.ResolutionX
        ' Touch or mouse events are wired according to isTouch, so only one kind of input drives
        ' each key.
        If isTouch Then
            AddHandler Ima_TicketCode_Del.TouchDown, AddressOf Ima_TicketCode_Del_Down
            AddHandler Ima_TicketCode_Del.TouchUp, AddressOf Ima_TicketCode_Del_Up
        Else
            AddHandler Ima_TicketCode_Del.MouseDown, AddressOf Ima_TicketCode_Del_Down
            AddHandler Ima_TicketCode_Del.MouseUp, AddressOf Ima_TicketCode_Del_Up
        End If
        ' Keeps the title and detail texts above BackIma, which is shown behind them once a lookup
        ' succeeds.
        Panel.SetZIndex(Title, 2)
        Panel.SetZIndex(NameText, 2)
        Panel.SetZIndex(PriceText, 2)
        If isTouch Then
            ' Approve and Cancel share one handler. Cancel is only told apart by Sender.Name in
            ' the final stage of TicketCodePage_AppDown.
            AddHandler Cancel.TouchUp, AddressOf TicketCodePage_AppDown
            AddHandler Approve.TouchUp, AddressOf TicketCodePage_AppDown
        Else
            AddHandler Cancel.MouseUp, AddressOf TicketCodePage_AppDown
            AddHandler Approve.MouseUp, AddressOf TicketCodePage_AppDown
        End If

        ' NiraModule results are only subscribed for V1. Canceled goes to PrintTicket, so a
        ' finished status change takes the same success or error path as print data. For V2 the
        ' handler is attached when a lookup starts.
        If AppType.V1 = GeneralClass.Setting.Type Then
            AddHandler NiraModule.TicketDataRecieve, AddressOf ShowTicketInfo
            AddHandler NiraModule.TicketPrintDataRecieve, AddressOf PrintTicket
            AddHandler NiraModule.Canceled, AddressOf PrintTicket
        ElseIf AppType.V2 = GeneralClass.Setting.Type Then
        End If

        KeyImaName = StringInput(2048)
        KeyDelImaName = StringInput(1317)
    End Sub
    ''' <summary>
    ''' Detaches the NiraModule handlers so results that arrive after the page is gone do not update
    ''' it. Removing a handler that was never attached, as happens for V2, does nothing.
    ''' </summary>
    Private Sub TicketCodePage_Unloaded(sender As Object, e As System.Windows.RoutedEventArgs) Handles Me.Unloaded
        RemoveHandler NiraModule.TicketDataRecieve, AddressOf ShowTicketInfo
        RemoveHandler NiraModule.TicketPrintDataRecieve, AddressOf PrintTicket
        RemoveHandler NiraModule.Canceled, AddressOf PrintTicket
    End Sub

    ''' <summary>
    ''' Acts only if Ima_TicketCode_Del_Down set ClickDown, so a release without a matching press on
    ''' this key is ignored.
    ''' </summary>
    Private Sub Ima_TicketCode_Del_Up(ByVal sender As Image, ByVal e As System.EventArgs)
        If Not ClickDown Then
        Else
            ClickDown = False
            Dim Source As New Windows.Media.Imaging.BitmapImage

            If SelectedKey IsNot Nothing Then
                If SelectedKey.Name = StringInput(1304) Then
                    Source = LoadBitmap(StringInput(67902), True)
                Else
                    Source = LoadBitmap(StringInput(2491), True)
                End If
                SelectedKey.Source = Source
            End If
            Source = New Windows.Media.Imaging.BitmapImage
            Source = LoadBitmap(StringInput(67963), True)
            Ima_TicketCode_Del.Source = Source
            SelectedKey = sender
            ' Deleting from an empty InputVal leaves it empty rather than failing on Substring.
            If InputVal.Length > 0 Then InputVal = InputVal.Substring(0, InputVal.Length - 1)
            TxtInput.Text = InputVal
            ' VB evaluates the loop bounds once, so 5 − length padding strings are appended. Three
            ' typed characters give two paddings.
            For j = TxtInput.Text.Length To 4
                TxtInput.Text += StringInput(1600)
            Next
            If TxtInput.Text.Contains(StringInput(1600)) Then Complete = False
            ' Deleting a character also undoes a shown lookup. Details are hidden, the keys and
            ' labels are shown again and the buttons go back to 520, so this is how the user
            ' returns from the detail view to typing.
            NameText.Text = ""
            FullData = ""
            BackIma.Visibility = Visibility.Hidden
            PriceText.Visibility = Visibility.Hidden
            NameText.Margin = New Thickness(0, 330 * ScreenRatio.ResolutionY, 0, 0)
            For Each Ima In KeyGrid.Children.OfType(Of Image)()
                If Ima.Name.Contains(StringInput(2083)) Then
                    Ima.Visibility = Visibility.Visible
                End If
            Next
            For Each Txt In KeyGrid.Children.OfType(Of TextBox)()
                If Txt.Name.Contains(StringInput(2224)) Then
                    Txt.Visibility = Visibility.Visible
                End If
            Next
            Approve.Margin = New Thickness(0, 520 * ScreenRatio.ResolutionY, 0, 0)
            Cancel.Margin = New Thickness(2 * Approve.Width, 520 * ScreenRatio.ResolutionY, 0, 0)
            Title.Text = StringInput(68030)
            Title.Foreground = New SolidColorBrush(Color.FromArgb(255, 3, 3, 3))
        End If
    End Sub
    ''' <summary>
    ''' Sets ClickDown for Ima_TicketCode_Del_Up, cuts off any playing sound and requests the delete
    ''' sound through MainDispatcher at Background priority.
    ''' </summary>
    Private Sub Ima_TicketCode_Del_Down(ByVal sender As Image, ByVal e As System.EventArgs)
        ClickDown = True
        ClickPlayer.Stop()
        VoicePlayer.Stop()
        CallByName(MainDispatcher, StringInput(1), CallType.Method, DispatcherPriority.Background, New CalltheClick(AddressOf SetSound), Sounds.DeleteKey)
        Dim Source As New Windows.Media.Imaging.BitmapImage
        If SelectedKey IsNot Nothing Then
            If SelectedKey.Name = StringInput(1304) Then
                Source = LoadBitmap(StringInput(67902), True)
            Else
                Source = LoadBitmap(StringInput(2491), True)
            End If
            SelectedKey.Source = Source
        End If
        Source = New Windows.Media.Imaging.BitmapImage
        Source = LoadBitmap(StringInput(67963), True)
        Ima_TicketCode_Del.Source = Source
    End Sub
    ''' <summary>
    ''' Press handler shared by all 36 letter and digit keys.
    ''' </summary>
    Private Sub Ima_TicketCode_Down(ByVal sender As Image, ByVal e As System.EventArgs)
        ClickDown = True
        ClickPlayer.Stop()
        VoicePlayer.Stop()
        ' While trip details are shown, a press changes nothing visible. ClickDown is still set,
        ' and the Up handler then clears it and exits.
        If PriceText.Visibility = Visibility.Visible Then
        Else
            BackIma.Visibility = Visibility.Hidden
            PriceText.Visibility = Visibility.Hidden
            NameText.Margin = New Thickness(0, 330 * ScreenRatio.ResolutionY, 0, 0)
            NameText.Text = ""
            Dim Source As New Windows.Media.Imaging.BitmapImage
            If SelectedKey IsNot Nothing Then
                If SelectedKey.Name = StringInput(1304) Then
                    Source = LoadBitmap(StringInput(67902), True)
                Else
                    Source = LoadBitmap(StringInput(2491), True)
                End If
                SelectedKey.Source = Source
            End If
            CallByName(MainDispatcher, StringInput(1), CallType.Method, DispatcherPriority.Background, New CalltheClick(AddressOf SetSound), Sounds.KeyPress)
            Source = New Windows.Media.Imaging.BitmapImage
            Source = LoadBitmap(StringInput(68099), True)
            sender.Source = Source
        End If
    End Sub
    ''' <summary>
    ''' Release handler for all keys. Only a release that follows a press on this page does
    ''' anything.
    ''' </summary>
    Private Sub Ima_TicketCode_Up(ByVal sender As Image, ByVal e As System.EventArgs)
        If Not ClickDown Then
        Else
            ClickDown = False
            If PriceText.Visibility = Visibility.Visible Then Exit Sub
            Dim Source As New Windows.Media.Imaging.BitmapImage
            If SelectedKey IsNot Nothing Then
                If SelectedKey.Name = StringInput(1304) Then
                    Source = LoadBitmap(StringInput(67902), True)
                Else
                    Source = LoadBitmap(StringInput(2491), True)
                End If
                SelectedKey.Source = Source
            End If
            Source = New Windows.Media.Imaging.BitmapImage
            Source = LoadBitmap(StringInput(68099), True)
            sender.Source = Source
            ' The released key keeps the pressed bitmap as the current selection until another key
            ' or the delete key resets it.
            SelectedKey = sender

            ' Appends the key's name with the StringInput(2083) prefix removed, so the same prefix
            ' must stay on every key name built in GenerateKeyboard. Pressing a sixth key changes
            ' nothing.
            If InputVal.Length < 5 Then
                InputVal += sender.Name.Replace(StringInput(2083), "")
                TxtInput.Text = InputVal
                For j = TxtInput.Text.Length To 4
                    TxtInput.Text += StringInput(1600)
                Next
            End If
            ' When the fifth character fills the last padding, Complete becomes true and the
            ' Complete sound plays. Further presses on a full code play it again.
            If Not TxtInput.Text.Contains(StringInput(1600)) Then
                CallByName(MainDispatcher, StringInput(1), CallType.Method, DispatcherPriority.Background, New CalltheClick(AddressOf SetSound), Sounds.Complete)
                Complete = True
            Else
                Complete = False
            End If
        End If
    End Sub


    ''' <summary>
    ''' Set once a print or status request is sent, so repeated approvals cannot start a second
    ''' thread. A failed lookup, a failed request or a fresh page clears it.
    ''' </summary>
    Public PrintData As Boolean
    Private ClickDown As Boolean
    Public KeyImaName As String
    Public KeyDelImaName As String
    Public LastClick As Boolean
    ''' <summary>
    ''' Cleared while a worker request runs and set again when its result is handled.
    ''' </summary>
    Public Load As Boolean = True
    Private Complete2 As Boolean
    Private Delegate Sub TicketCodeEventHandler(ByVal _TicketCode As String)
    ''' <summary>
    ''' Three stages. If the code is incomplete, the Invalid sound plays and ApproveDown(Nothing) is
    ''' raised. If no details are shown yet, a lookup starts. If details are shown, print data or a
    ''' status change is requested.
    ''' </summary>
    Private Sub TicketCodePage_AppDown(ByVal Sender As Image, ByVal e As System.EventArgs)
        Try
            ClickPlayer.Stop()
            VoicePlayer.Stop()
            CallByName(MainDispatcher, StringInput(1), CallType.Method, DispatcherPriority.Background, New CalltheClick(AddressOf SetSound), Sounds.Approve)
            ' InputVal is rebuilt from the box without padding before the checks, so it matches
            ' what the user sees.
            InputVal = TxtInput.Text.Replace(StringInput(1600), "")
            ' The Approve sound is requested first, so the Invalid sound follows it for an
            ' incomplete code.
            If TxtInput.Text.Length < 5 Or TxtInput.Text.Contains(StringInput(1600)) Then
                CallByName(MainDispatcher, StringInput(1), CallType.Method, DispatcherPriority.Background, New CalltheClick(AddressOf SetSound), Sounds.Invalid)
                PrintData = False
                RaiseEvent ApproveDown(Nothing)
                Exit Sub
            ElseIf NameText.Text = "" Then
                ' Hides the keyboard and its labels and moves the buttons down to 800, leaving
                ' room for the details that _ShowTicketInfo shows.
                Load = False
                FullData = ""
                BackIma.Visibility = Visibility.Hidden
                PriceText.Visibility = Visibility.Hidden
                NameText.Margin = New Thickness(0, 330 * ScreenRatio.ResolutionY, 0, 0)
                For Each Ima In KeyGrid.Children.OfType(Of Image)()
                    If Ima.Name.Contains(StringInput(2083)) Then
                        Ima.Visibility = Visibility.Hidden
                    End If
                Next
                For Each Txt In KeyGrid.Children.OfType(Of TextBox)()
                    If Txt.Name.Contains(StringInput(2224)) Then
                        Txt.Visibility = Visibility.Hidden
                    End If
                Next
                Approve.Margin = New Thickness(0, 800 * ScreenRatio.ResolutionY, 0, 0)
                Cancel.Margin = New Thickness(2 * Approve.Width, 800 * ScreenRatio.ResolutionY, 0, 0)
                FullData = ""
                Dim _Travel As New TravelModule.Travel
                ' The text box holds no padding at this point, so the five typed characters become
                ' the PNR.
                _Travel.PNR = TxtInput.Text
                _Travel.OriginCode = GeneralClass.KeyPressed

                If AppType.V1 = GeneralClass.Setting.Type Then
                    ' The lookup runs on its own thread with the travel as its argument. Its
                    ' result comes back through NiraModule.TicketDataRecieve to ShowTicketInfo.
                    Dim _Thread As New Thread(AddressOf NiraModule.GetTicketInfo)
                    _Thread.Start(_Travel)
                ElseIf AppType.V2 = GeneralClass.Setting.Type Then
                    ' Valnelor's code is an SMS reservation number, handed on as the menu's SMS reservation
                    ' (DoneIma) hands it: the window's ticket data step takes the details to the price page.
                    _Travel.ReserveType = TravelModule.ReserveType.SMS
                    _Travel.ReserveNo = _Travel.PNR
                    ' For V2 the SMS reservation result goes to the main window rather than to
                    ' this page, so _ShowTicketInfo does not run on this path.
                    AddHandler ValnelorModule.SMSTicketDataRecieve, AddressOf CType(System.Windows.Application.Current.MainWindow, MainWindow).TicketDataRecieved
                    Dim _Thread As New Thread(AddressOf ValnelorModule.GetSMSReserveInfo)
                    _Thread.Start(_Travel)
                End If
                ' Shows the wait overlay and marks a thread as active. _ShowTicketInfo or
                ' _PrintTicket undo these same flags when the result arrives.
                MainWindow.HintGrid.Visibility = Visibility.Visible
                MainWindow.ThreadActive = True
                MainWindow.da_Finished = False
                MainWindow.da1_Completed(Nothing, Nothing)
            Else
                ' Guard against a second request while one is still outstanding.
                If PrintData = False Then
                    Load = False
                    ' The travel used here is the _Travel field stored by _ShowTicketInfo. The
                    ' local one declared in the lookup branch is out of scope in this branch.
                    If Sender.Name = Cancel.Name Then
                        Dim _Thread As New Thread(AddressOf NiraModule.Change_Status)
                        _Thread.Start(_Travel)
                    Else
                        Dim _Thread As New Thread(AddressOf NiraModule.GetTicketPrintData)
                        _Thread.Start(_Travel)
                    End If
                    MainWindow.HintGrid.Visibility = Visibility.Visible
                    MainWindow.ThreadActive = True
                    MainWindow.da_Finished = False
                    MainWindow.da1_Completed(Nothing, Nothing)
                    PrintData = True
                End If
            End If
        Catch Ex As Exception
            ' Any failure while starting a request is shown to the user with the full exception
            ' text instead of escaping the input handler.
            MainWindow.MsgShow(Ex.ToString, True, MsgBoxStyle.Exclamation, StringInput(1508), 0)
        End Try
    End Sub
    Private Delegate Sub TravelEventHandler(ByVal _Travel As TravelModule.Travel)
    Private Delegate Sub PrintTicketEventHandler(ByVal _Travel As TravelModule.Travel)
    Private Delegate Sub TicketInfoEventHandler(ByVal _Travels As TravelModule.Travel)

    ''' <summary>
    ''' Called on the worker thread. The travel is passed to _ShowTicketInfo through MainDispatcher
    ''' at Background priority, because page controls may only be touched on their own thread.
    ''' </summary>
    Public Sub ShowTicketInfo(ByVal Travel As TravelModule.Travel)
        CallByName(MainDispatcher, StringInput(1), CallType.Method, DispatcherPriority.Background, New TicketInfoEventHandler(AddressOf _ShowTicketInfo), Travel)
    End Sub
    ''' <summary>
    ''' Lookup result kept for the print or status request in the final stage of
    ''' TicketCodePage_AppDown.
    ''' </summary>
    Dim _Travel As TravelModule.Travel
    Public Sub _ShowTicketInfo(ByVal Travel As TravelModule.Travel)
        Try
            Load = True
            MainWindow.HintGrid.Visibility = Visibility.Hidden
            MainWindow.ThreadActive = False
            MainWindow.da_Finished = True
            _Travel = Travel
            ' An empty Error means success. Any other value resets the page to code entry and
            ' shows the error.
            Select Case Travel.Error
                Case ""
                    Ima_TicketCode_Del.Visibility = Visibility.Visible
                    TxtInput.Visibility = Visibility.Visible
                    ' FullName is split on '/'. With two or more parts the result is the prefix,
                    ' the second part, a separator and then the first part, so "X/Y" gives prefix
                    ' + "Y" + separator + "X". Without a slash the whole name follows the prefix.
                    NameText.Text = StringInput(720) & If(Travel.FullName.Split("/"c).Length > 1, Travel.FullName.Split("/"c)(1) & StringInput(146), "") & Travel.FullName.Split("/"c)(0)
                    PriceText.Text = StringInput(68150) & Travel.OriginName & StringInput(68159) & Travel.DestinName & StringInput(68172) & Travel.MoveDate & StringInput(68201) & Travel.MoveTime.ToString(StringInput(9607)) & StringInput(18859)
                    BackIma.Visibility = Visibility.Visible
                    PriceText.Visibility = Visibility.Visible
                    NameText.Margin = New Thickness(0, 520 * ScreenRatio.ResolutionY, 0, 0)
                    ' Passing Nothing removes any earlier opacity animation, so a new lookup
                    ' restarts the fade instead of running alongside the old one.
                    NameText.ApplyAnimationClock(UIElement.OpacityProperty, Nothing)
                    NameText.Opacity = 0
                    Dim doubleAnimation As New DoubleAnimation()
                    doubleAnimation.[From] = 0
                    doubleAnimation.[To] = 1
                    doubleAnimation.Duration = New Duration(TimeSpan.FromSeconds(2))
                    ' Ten repeats of a 2-second fade-in take 20 seconds. Afterwards the text keeps
                    ' the animation's final opacity of 1.
                    doubleAnimation.RepeatBehavior = New RepeatBehavior(10)
                    doubleAnimation.BeginTime = TimeSpan.FromSeconds(0)
                    NameText.BeginAnimation(UIElement.OpacityProperty, doubleAnimation)
                    Title.Text = StringInput(68228)
                    Title.Foreground = New SolidColorBrush(Color.FromArgb(255, 3, 3, 3))

                Case Else
                    PrintData = False
                    BackIma.Visibility = Visibility.Hidden
                    PriceText.Visibility = Visibility.Hidden
                    NameText.Margin = New Thickness(0, 330 * ScreenRatio.ResolutionY, 0, 0)
                    ' On failure the typed code is thrown away and the placeholder restored, so
                    ' the user starts again with an empty code and the keyboard shown again.
                    InputVal = ""
                    TxtInput.Text = StringInput(67891)
                    Complete = False
                    For Each Ima In KeyGrid.Children.OfType(Of Image)()
                        If Ima.Name.Contains(StringInput(2083)) Then
                            Ima.Visibility = Visibility.Visible
                        End If
                    Next
                    For Each Txt In KeyGrid.Children.OfType(Of TextBox)()
                        If Txt.Name.Contains(StringInput(2224)) Then
                            Txt.Visibility = Visibility.Visible
                        End If
                    Next
                    Approve.Margin = New Thickness(0, 520 * ScreenRatio.ResolutionY, 0, 0)
                    Cancel.Margin = New Thickness(2 * Approve.Width, 520 * ScreenRatio.ResolutionY, 0, 0)
                    ' One known error string is replaced by a fixed message. Any other error text
                    ' is shown as it came back. Both are shown in red.
                    If Travel.Error = StringInput(68291) Then
                        Title.Text = StringInput(68398)
                        Title.Foreground = Media.Brushes.Red
                    Else
                        Title.Text = Travel.Error
                        Title.Foreground = Media.Brushes.Red
                    End If
            End Select
        Catch Ex As Exception
            Dim Str As String
            Str = Ex.ToString
            MainWindow.MsgShow(Str, True, MsgBoxStyle.Exclamation, "", 0)
        End Try
    End Sub
    ''' <summary>
    ''' Receives both TicketPrintDataRecieve and Canceled on the worker thread and passes the travel
    ''' to _PrintTicket through MainDispatcher.
    ''' </summary>
    Public Sub PrintTicket(ByVal _Travel As TravelModule.Travel)
        CallByName(MainDispatcher, StringInput(1), CallType.Method, DispatcherPriority.Background, New PrintTicketEventHandler(AddressOf _PrintTicket), _Travel)
    End Sub
    Public Sub _PrintTicket(ByVal _Travel As TravelModule.Travel)
        Load = True
        MainWindow.HintGrid.Visibility = Visibility.Hidden
        MainWindow.ThreadActive = False
        MainWindow.da_Finished = True
        ' On success the NiraModule handlers are removed before ApproveDown is raised, so later
        ' module events no longer reach this page.
        If _Travel.Error = "" Then '========================Succeffuly
            RemoveHandler NiraModule.TicketDataRecieve, AddressOf ShowTicketInfo
            RemoveHandler NiraModule.TicketPrintDataRecieve, AddressOf PrintTicket
            RemoveHandler NiraModule.Canceled, AddressOf PrintTicket
            RaiseEvent ApproveDown(_Travel)
        Else
            ' Clearing PrintData lets the user press Approve or Cancel again after the error
            ' message.
            PrintData = False
            MainWindow.MsgShow(_Travel.Error, True, MsgBoxStyle.Exclamation, StringInput(1508), 0)
        End If
    End Sub
    ''' <summary>
    ''' Creates 36 key images, each with a read-only label box, in rows of 10, 10, 9 and 7. Underly
    ''' is the unscaled top of the first row.
    ''' </summary>
    Private Sub GenerateKeyboard(ByVal Underly As Integer)
        Dim Source As New Windows.Media.Imaging.BitmapImage
        Dim ID As Image = NewImage(0, Underly - 10, 0, 0, StringInput(2090), StringInput(2105), True)
        KeyGrid.Children.Add(ID)
        Dim TickLeft(19) As Integer
        Dim IconName As String()
        For i As Integer = 0 To 9
            ' The first two rows use left offsets −800 + 178·i, from −800 to 802. Offsets are
            ' scaled by ResolutionX and rounded to Integer.
            TickLeft(i) = (-800 + 178 * i) * ScreenRatio.ResolutionX
        Next
        For i As Integer = 0 To 8
            ' The third and fourth rows start 80 further right, from −720 to 704, giving a
            ' half-key indent.
            TickLeft(i + 10) = (-720 + 178 * i) * ScreenRatio.ResolutionX
        Next

        Dim IconLeft(4) As Integer
        For j As Integer = 0 To 4
            ' Row tops step by 138 from Underly before scaling. With 920 the rows start at 920,
            ' 1058, 1196 and 1334.
            IconLeft(j) = (Underly + (230 - 92) * j) * ScreenRatio.ResolutionY
        Next
        Dim IconObj As Image() = {Ima_TicketCode_Nine, Ima_TicketCode_Eight, Ima_TicketCode_Seven, Ima_TicketCode_Six, Ima_TicketCode_Five, Ima_TicketCode_Four, Ima_TicketCode_Three, Ima_TicketCode_Two, Ima_TicketCode_One, Ima_TicketCode_Zero}
        ' Each index must stay aligned across IconObj, IconName, TickLeftAr and TickYAr. The key
        ' at position i takes its name, column and row from the same i in each array.
        IconObj = {Ima_TicketCode_Nine, Ima_TicketCode_Eight, Ima_TicketCode_Seven, Ima_TicketCode_Six, Ima_TicketCode_Five, Ima_TicketCode_Four, Ima_TicketCode_Three, Ima_TicketCode_Two, Ima_TicketCode_One, Ima_TicketCode_Zero, Ima_TicketCode_I, Ima_TicketCode_B, Ima_TicketCode_Enter, Ima_TicketCode_Space, Ima_TicketCode_A, Ima_TicketCode_O, Ima_TicketCode_S, Ima_TicketCode_U, Ima_TicketCode_J, Ima_TicketCode_T, Ima_TicketCode_M, Ima_TicketCode_L, Ima_TicketCode_E, Ima_TicketCode_R, Ima_TicketCode_Dan, Ima_TicketCode_P, Ima_TicketCode_C, Ima_TicketCode_F, Ima_TicketCode_K, Ima_TicketCode_H, Ima_TicketCode_N, Ima_TicketCode_Q, Ima_TicketCode_W, Ima_TicketCode_V, Ima_TicketCode_Y, Ima_TicketCode_G}
        IconName = {StringInput(2215), StringInput(2134), StringInput(2143), StringInput(2152), StringInput(2161), StringInput(2170), StringInput(2179), StringInput(2188), StringInput(2197), StringInput(2206), StringInput(2248), StringInput(2257), StringInput(2266), StringInput(2275), StringInput(2284), StringInput(2293), StringInput(2302), StringInput(2311), StringInput(2320), StringInput(2329), StringInput(2338), StringInput(2347), StringInput(2356), StringInput(2365), StringInput(2374), StringInput(2383), StringInput(2392), StringInput(2401), StringInput(2410), StringInput(2419), StringInput(2428), StringInput(2437), StringInput(2446), StringInput(2455), StringInput(2464), StringInput(2473)}
        ' The fourth row takes columns 11 to 17 of the indented set, so its seven keys sit under
        ' the middle of the third row.
        Dim TickLeftAr() As Integer = {TickLeft(0), TickLeft(1), TickLeft(2), TickLeft(3), TickLeft(4), TickLeft(5), TickLeft(6), TickLeft(7), TickLeft(8), TickLeft(9), TickLeft(0), TickLeft(1), TickLeft(2), TickLeft(3), TickLeft(4), TickLeft(5), TickLeft(6), TickLeft(7), TickLeft(8), TickLeft(9), TickLeft(10), TickLeft(11), TickLeft(12), TickLeft(13), TickLeft(14), TickLeft(15), TickLeft(16), TickLeft(17), TickLeft(18), TickLeft(11), TickLeft(12), TickLeft(13), TickLeft(14), TickLeft(15), TickLeft(16), TickLeft(17)}
        Dim TickYAr() As Integer = {IconLeft(0), IconLeft(0), IconLeft(0), IconLeft(0), IconLeft(0), IconLeft(0), IconLeft(0), IconLeft(0), IconLeft(0), IconLeft(0), IconLeft(1), IconLeft(1), IconLeft(1), IconLeft(1), IconLeft(1), IconLeft(1), IconLeft(1), IconLeft(1), IconLeft(1), IconLeft(1), IconLeft(2), IconLeft(2), IconLeft(2), IconLeft(2), IconLeft(2), IconLeft(2), IconLeft(2), IconLeft(2), IconLeft(2), IconLeft(3), IconLeft(3), IconLeft(3), IconLeft(3), IconLeft(3), IconLeft(3), IconLeft(3)}
        For i As Integer = 0 To IconObj.Length - 1
            IconObj(i).Name = IconName(i)
            IconObj(i).VerticalAlignment = Windows.VerticalAlignment.Top
            IconObj(i).HorizontalAlignment = Windows.HorizontalAlignment.Center
            IconObj(i).Width = 75 * ScreenRatio.ResolutionX
            IconObj(i).Height = 150 * ScreenRatio.ResolutionY
            Source = New Windows.Media.Imaging.BitmapImage
            ' The same normal bitmap that the handlers put back on SelectedKey.
            Source = LoadBitmap(StringInput(2491), True)
            IconObj(i).Source = Source
            IconObj(i).Margin = New Thickness(TickLeftAr(i), TickYAr(i), 0, 0)
            KeyGrid.Children.Add(IconObj(i))
            If isTouch Then
                AddHandler IconObj(i).TouchDown, AddressOf Ima_TicketCode_Down
                AddHandler IconObj(i).TouchUp, AddressOf Ima_TicketCode_Up
            Else
                AddHandler IconObj(i).MouseDown, AddressOf Ima_TicketCode_Down
                AddHandler IconObj(i).MouseUp, AddressOf Ima_TicketCode_Up
            End If
            ' The label is placed over the key image. Turning off hit testing and focus lets
            ' presses reach the image underneath.
            Dim TxtIcon As New TextBox
            TxtIcon.Background = Media.Brushes.Transparent
            TxtIcon.Width = 75 * ScreenRatio.ResolutionX
            TxtIcon.Height = 150 * ScreenRatio.ResolutionY
            TxtIcon.TextAlignment = TextAlignment.Center
            ' Four key names show substituted label text. Every other label shows the key name
            ' with its prefix removed.
            If IconName(i).Replace(StringInput(2083), "") = StringInput(68479) Then
                TxtIcon.Text = StringInput(68484)
            ElseIf IconName(i).Replace(StringInput(2083), "") = StringInput(68487) Then
                TxtIcon.Text = StringInput(51123)
            ElseIf IconName(i).Replace(StringInput(2083), "") = StringInput(68494) Then
                TxtIcon.Text = StringInput(1600)
            ElseIf IconName(i).Replace(StringInput(2083), "") = StringInput(68503) Then
                TxtIcon.Text = StringInput(2073)
            Else
                TxtIcon.Text = IconName(i).Replace(StringInput(2083), "")
            End If
            ' The StringInput(2224) prefix on label names is what the delete and approve paths
            ' filter on when they show or hide the labels.
            TxtIcon.Name = StringInput(2224) & IconName(i).Replace(StringInput(2083), "")
            TxtIcon.VerticalAlignment = Windows.VerticalAlignment.Top
            TxtIcon.HorizontalAlignment = Windows.HorizontalAlignment.Center
            ' Each label sits 40 scaled units below the top of its key.
            TxtIcon.Margin = New Thickness(TickLeftAr(i), TickYAr(i) + 40 * ScreenRatio.ResolutionY, 0, 0)
            TxtIcon.IsHitTestVisible = False
            TxtIcon.Focusable = False
            TxtIcon.IsReadOnly = True
            TxtIcon.FontFamily = New FontFamily(StringInput(699))
            TxtIcon.FontSize = 42 * ScreenRatio.ResolutionX
            TxtIcon.BorderThickness = New Thickness(0)
            KeyGrid.Children.Add(TxtIcon)
        Next
    End Sub
End Class
End Namespace
