' Handles taps on the canvas tiles and buttons wired to Circle_Down, including the tiles this
' handler builds and wires back to itself. A tap first re-checks the application state when a
' reception code is set, and under Valnelor fetches the company list if it is not cached. It then
' clears the previous list tiles, refreshes the shared date and time fields, and replaces the page
' transitioner. Next it branches on the sender's name (CancelIma, ResetIma, DoneIma, calendar or
' photo tiles, WayIma, DoctorIma, ParaclinicIma) and, inside each, on the configured payment
' system and payment method. Each branch either shows an input or price page through the new
' transitioner, lays out a fresh column of tiles, or starts a background lookup thread, and
' records the resulting page in RunningComponent and CurProccess. Several list builders skip the
' choice for a one-entry list by calling the handler again with that tile as sender.
Imports System.Threading
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Media.Imaging

Namespace Brirezo
Partial Public Class MainWindow
    Inherits Window

    ''' <summary>
    ''' sender is typed Image, so every control wired here must be an Image. e is never read, which
    ''' lets the handler call itself with Nothing. The sender keeps its Name and Tag after it is
    ''' removed from the canvas below, so a tapped list tile can still be read once the list has
    ''' been cleared.
    ''' </summary>
    Private Sub Circle_Down(ByVal sender As System.Windows.Controls.Image, ByVal e As System.EventArgs)
        ' When a reception code is set, the state flags are reset and the start-up view is run
        ' again before anything else. A failure or a busy state ends the tap here with a message.
        If (Constants.LocalSetting.ReceptionCode <> "") Then
            Constants.LocalSetting.IsRunning = False
            Constants.LocalSetting.ApplicationState = 0
            ' A False result from InitialView shows FailureOnInitial and returns. Otherwise
            ' IsRunning and ApplicationState are read after a one-second pause. CheckConnection is
            ' called only while IsRunning is True and the state is still 0, and it is followed by
            ' a second pause when it returns True.
            If (InitialView()) Then
                Thread.Sleep(1000)
                If ((Constants.LocalSetting.IsRunning AndAlso Constants.LocalSetting.ApplicationState = 0) AndAlso CheckConnection()) Then
                    Thread.Sleep(1000)
                End If
                ' States 5, 1 and 4 each show their own message and end the tap. State 2 shows its
                ' message but falls through, so the tap still runs. Any other non-zero state
                ' passes with no message. With IsRunning True and state 0 nothing is shown and the
                ' tap continues.
                If (Constants.LocalSetting.IsRunning AndAlso Constants.LocalSetting.ApplicationState <> 0) Then
                    If (Constants.LocalSetting.ApplicationState = 5) Then
                        MsgShow(AllMessages.TakingReservationHelp, True, MsgBoxStyle.Information, "", 0)
                        Return
                    ElseIf (Constants.LocalSetting.ApplicationState = 1) Then
                        MsgShow(AllMessages.Authenticating, True, MsgBoxStyle.Information, "", 0)
                        Return
                    ElseIf (Constants.LocalSetting.ApplicationState = 4) Then
                        MsgShow(AllMessages.CanceleReservation, True, MsgBoxStyle.Information, "", 0)
                        Return
                    ElseIf (Constants.LocalSetting.ApplicationState = 2) Then
                        MsgShow(AllMessages.AllReservationResults, True, MsgBoxStyle.Information, "", 0)
                    End If
                ElseIf (Not Constants.LocalSetting.IsRunning) Then
                    MsgShow(AllMessages.FailureOnInitial, True, MsgBoxStyle.Information, "", 0)
                    Return
                End If
            Else
                MsgShow(AllMessages.FailureOnInitial, True, MsgBoxStyle.Information, "", 0)
                Return
            End If
        End If
        ' TerminalsList acts as a cache: it is fetched only while it is Nothing, so after one good
        ' fetch later taps reuse it. The exception thrown below leaves the handler before the home
        ' tiles are hidden or any list is cleared.
        If (Constants.LocalSetting.PaymentSystem = Constants.PaymentType.ValnelorPayment) Then
            If (TerminalsList Is Nothing) Then
                TerminalsList = ValnelorModule.GetCompanies()
                ' A one-element list whose entry has a non-empty Error is the failure signal. It
                ' is thrown and not kept, so, as when GetCompanies returns Nothing, the fetch is
                ' repeated on the next tap.
                If Not TerminalsList Is Nothing AndAlso TerminalsList.Length = 1 AndAlso Not TerminalsList(0).Error Is Nothing AndAlso Not TerminalsList(0).Error = "" Then
                    Dim CompaniesError = TerminalsList(0).Error
                    TerminalsList = Nothing
                    Throw New Exception(CompaniesError)
                Else
                    ' After a good fetch, GetDestinationTerminal is called once with an empty
                    ' string. It is not called again while the list stays cached.
                    ValnelorModule.GetDestinationTerminal("")
                End If
            End If
        End If

        ' The home tiles are shown on the home screen only (BackToHome shows them again).
        HomeMenu.Visibility = Visibility.Hidden
        ' CurrentIma records the name of the control that started this tap. It is set before the
        ' sender may be removed from the canvas.
        CurrentIma = sender.Name

        ' Children are collected first and removed afterwards, because removing from
        ' MainCanvas.Children while enumerating it would break the enumeration. List tiles
        ' ("WayIma…", "ParaclinicIma…", "DoctorIma…") and their text boxes ("WayTextIma…",
        ' "ParaclinicTextIma…", "DoctorTextIma…") are matched.
        Dim BL = New List(Of Image)
        For Each item In Me.MainCanvas.Children.OfType(Of Image)()
            If item.Name.Contains("WayIma") OrElse item.Name.Contains("ParaclinicIma") OrElse item.Name.Contains("DoctorIma") Then
                BL.Add(item)
            End If
        Next
        ' Calendar, photo and button controls do not match these names, so they stay on the canvas
        ' across taps. Only the list tiles and their text are rebuilt.
        For i As Integer = 0 To BL.Count - 1
            MainCanvas.Children.Remove(BL.Item(i))
        Next
        Dim BLB = New List(Of TextBox)
        For Each item In Me.MainCanvas.Children.OfType(Of TextBox)()
            If item.Name.Contains("WayIma") OrElse item.Name.Contains("WayTextIma") OrElse item.Name.Contains("ParaclinicTextIma") OrElse item.Name.Contains("DoctorTextIma") Then
                BLB.Add(item)
            End If
        Next
        For i As Integer = 0 To BLB.Count - 1
            MainCanvas.Children.Remove(BLB.Item(i))
        Next

        ' The date and time fields shared with the lookups are refreshed on every tap.
        ' GregorianDate is the year followed by a two-digit month and day, so month 3 and day 7
        ' add "0307" after the year. TodayDate is the Shamsi date with its slashes dropped.
        DateToCompare = Brirezo_Date.Now(0)
        Dim yearCH = DateToCompare.Gregorian.Year
        Dim monthCH = DateToCompare.Gregorian.Month.ToString("00")
        Dim dayCH = DateToCompare.Gregorian.Day.ToString("00")
        GregorianDate = yearCH & monthCH & dayCH
        TodayDate = DateToCompare.Shamsi.Replace("/", "")
        ' With UseParametrTBS set and a positive configured TodayDate, both date strings take that
        ' one configured value, so the Gregorian and Shamsi searches use the same number.
        If (Constants.LocalSetting.UseParametrTBS AndAlso Constants.LocalSetting.TodayDate > 0) Then
            TodayDate = Constants.LocalSetting.TodayDate
            GregorianDate = Constants.LocalSetting.TodayDate
        End If
        ' Each part of the time string is padded to two digits by adding 100 and dropping the
        ' first character. Hour "9" gives 109 and then "09", and minute "5" gives "05", so 9:05
        ' becomes SearchTime "0905". The "+" relies on VB converting the string part to a number.
        Dim A = ((DateToCompare.Time.Split(":"))(0) + 100).ToString().Substring(1)
        Dim B = ((DateToCompare.Time.Split(":"))(1) + 100).ToString().Substring(1)
        SearchTime = A & B
        ' The old timer is stopped and disposed, and a new 500 ms timer is created and started in
        ' its place. Its interval is therefore counted from this tap.
        tim.Stop()
        tim.Dispose()
        tim = New System.Timers.Timer(500)

        tim.Enabled = True
        tim.Start()

        ' BeginInvoke returns at once. FixPrintScreen, queued at Background priority with
        ' PrintState.Ready, runs only after this handler and any work of higher priority have
        ' finished.
        PrintModule.PrintTimer.Stop()
        MainDispatcher.BeginInvoke(System.Windows.Threading.DispatcherPriority.Background, New PrintModule.PrintDelegate(AddressOf FixPrintScreen), PrintModule.PrintState.Ready)
        ' Each tap replaces the page transitioner instead of reusing it. The old one is removed
        ' from MyGrid, and the new one gets z-index 10, is added, and is also held by
        ' CurrentTransitioner. Every ShowPage call in this handler goes to this fresh instance,
        ' which uses a Fade transition.
        MyGrid.Children.Remove(Transitioner)
        Transitioner = New WpfPageTransitions.PageTransition
        CurrentTransitioner = Transitioner
        Panel.SetZIndex(Transitioner, 10)
        MyGrid.Children.Add(Transitioner)

        Transitioner.TransitionType = WpfPageTransitions.PageTransitionType.Fade
        ' CancelIma starts a new Internet reservation. LastCalendarName and LastItemName are
        ' cleared and LastButtonName records the button, as in the other button branches. What
        ' follows depends on the payment system, then on the payment method.
        If (sender.Name = "CancelIma") Then
            LastCalendarName = Nothing
            LastItemName = Nothing
            LastButtonName = sender.Name
            ReturnIma.Visibility = Visibility.Hidden
            ReservationCondition.ReserveType = TravelModule.ReserveType.Internet
            ' Beldetoi authenticates through TH only when UseParametrTBS is off. The Barcode
            ' method then opens a keypad of up to 15 characters, and ReadBarcode opens the scanner
            ' page. Any other method shows no new page.
            If (Constants.LocalSetting.PaymentSystem = Constants.PaymentType.BeldetoiPayment) Then
                If (Not Constants.LocalSetting.UseParametrTBS) Then
                    TH.Authentication()
                End If
                If (Constants.LocalSetting.PaymentMethod = Constants.PaymentMethodType.Barcode) Then
                    theReadBarcodePageInput = New InputPage(True)
                    theReadBarcodePageInput.LastClick = False
                    theReadBarcodePageInput.MaxLength = 15
                    theReadBarcodePageInput.MinMaxLength = 5
                    theReadBarcodePageInput.MinLength = 0
                    theReadBarcodePageInput.InitialValue = ""
                    theReadBarcodePageInput.Title.Text = AllMessages.TrackingCodeTitle
                    Transitioner.ShowPage(theReadBarcodePageInput)
                    RunningComponent = ComponentName.theSelectBarcodePage : CurProccess = CurentProccess.NewTicBarcode
                ElseIf (Constants.LocalSetting.PaymentMethod = Constants.PaymentMethodType.ReadBarcode) Then
                    theReadBarcodePage = New ReadBarcodePage()
                    Transitioner.ShowPage(theReadBarcodePage)
                    RunningComponent = ComponentName.ReadBarCodePage : CurProccess = CurentProccess.SelectPassengerData
                End If
            ElseIf (Constants.LocalSetting.PaymentSystem = Constants.PaymentType.PardazeshPayment) Then
                ' Pardazesh always calls PD.Authentication, then makes the same two page choices
                ' as Beldetoi.
                PD.Authentication()
                If (Constants.LocalSetting.PaymentMethod = Constants.PaymentMethodType.Barcode) Then
                    theReadBarcodePageInput = New InputPage(True)
                    theReadBarcodePageInput.LastClick = False
                    theReadBarcodePageInput.MaxLength = 15
                    theReadBarcodePageInput.MinMaxLength = 5
                    theReadBarcodePageInput.MinLength = 0
                    theReadBarcodePageInput.InitialValue = ""
                    theReadBarcodePageInput.Title.Text = AllMessages.TrackingCodeTitle
                    Transitioner.ShowPage(theReadBarcodePageInput)
                    RunningComponent = ComponentName.theSelectBarcodePage : CurProccess = CurentProccess.NewTicBarcode
                ElseIf (Constants.LocalSetting.PaymentMethod = Constants.PaymentMethodType.ReadBarcode) Then
                    theReadBarcodePage = New ReadBarcodePage()
                    Transitioner.ShowPage(theReadBarcodePage)
                    RunningComponent = ComponentName.ReadBarCodePage : CurProccess = CurentProccess.SelectPassengerData
                End If
            ElseIf (Constants.LocalSetting.PaymentSystem = Constants.PaymentType.PatientCodePayment) Then
                ' PatientCode payment makes no authentication call. Its keypad takes at most 10
                ' characters and is titled with the patient-code label.
                If (Constants.LocalSetting.PaymentMethod = Constants.PaymentMethodType.Barcode) Then
                    theReadBarcodePageInput = New InputPage(True)
                    theReadBarcodePageInput.LastClick = False
                    theReadBarcodePageInput.MaxLength = 10
                    theReadBarcodePageInput.MinMaxLength = 5
                    theReadBarcodePageInput.MinLength = 0
                    theReadBarcodePageInput.InitialValue = ""
                    theReadBarcodePageInput.Title.Text = AllMessages.PatientCodeLB
                    Transitioner.ShowPage(theReadBarcodePageInput)
                    RunningComponent = ComponentName.theSelectBarcodePage : CurProccess = CurentProccess.NewTicBarcode
                ElseIf (Constants.LocalSetting.PaymentMethod = Constants.PaymentMethodType.ReadBarcode) Then
                    theReadBarcodePage = New ReadBarcodePage()
                    Transitioner.ShowPage(theReadBarcodePage)
                    RunningComponent = ComponentName.ReadBarCodePage : CurProccess = CurentProccess.SelectPassengerData
                End If
            ElseIf (Constants.LocalSetting.PaymentSystem = Constants.PaymentType.EvveroPayment) Then
                Dim BBB = Rz.Authentication()
                ' The keypad length depends on the clinic code. A five-character DefaultClinicCode
                ' allows 6 characters, and any other length, or Nothing, allows 11.
                If (Constants.LocalSetting.PaymentMethod = Constants.PaymentMethodType.Barcode) Then
                    theReadBarcodePageInput = New InputPage(True)
                    theReadBarcodePageInput.LastClick = False
                    If (RozanehModule.DefaultClinicCode IsNot Nothing AndAlso RozanehModule.DefaultClinicCode.Length = 5) Then
                        theReadBarcodePageInput.MaxLength = 6
                    Else
                        theReadBarcodePageInput.MaxLength = 11
                    End If
                    theReadBarcodePageInput.MinLength = 0
                    theReadBarcodePageInput.InitialValue = ""
                    theReadBarcodePageInput.Title.Text = AllMessages.TrackingCodeTitle
                    Transitioner.ShowPage(theReadBarcodePageInput)
                    RunningComponent = ComponentName.theSelectBarcodePage : CurProccess = CurentProccess.NewTicBarcode
                ElseIf (Constants.LocalSetting.PaymentMethod = Constants.PaymentMethodType.ReadBarcode) Then
                    theReadBarcodePage = New ReadBarcodePage()
                    Transitioner.ShowPage(theReadBarcodePage)
                    RunningComponent = ComponentName.ReadBarCodePage : CurProccess = CurentProccess.SelectPassengerData
                End If
            ElseIf (Constants.LocalSetting.PaymentSystem = Constants.PaymentType.GalnoroPayment) Then
                ' Galnoro lists the paraclinics as WayIma tiles, each with the entry's ID in Tag
                ' and its Topic in a text box. Each tile is wired back to this handler through
                ' TouchDown on touch screens and through MouseDown otherwise.
                ParaclinicList = TP.CashLessListFullParaclini()
                Dim n = ParaclinicList.Length
                Dim m = 10
                ' BNL moves tiles 50 units down from the first entry with a positive ID onward,
                ' and earlier entries keep 0. With IDs -1, -2 and 7, tiles 0 and 1 sit at their
                ' base row positions, while tile 2 and every later tile sit 50 units lower.
                Dim BNL = 0
                For i As Integer = 0 To n - 1
                    If (ParaclinicList(i).ID > 0 AndAlso BNL = 0) Then
                        BNL = 50
                    End If
                    Dim BN = LoadBitmap(ButtonImage, True)
                    Dim CalculatedSize As Decimal = 1.5D
                    ' Columns hold m = 10 tiles and fill leftward from the centre. With n = 15, n
                    ' \ m = 1, so i = 0 gives offset 0 (x = ScreenWidth / 2) and i = 10 gives offset
                    ' -1 (one tile width plus 5 to the left). Rows step by bitmap height + 15.
                    Dim ImaN = NewImage((ScreenWidth / 2) + ((-(i \ m) + (n \ m) / 2) - 0.5) * (Convert.ToDouble((BN.PixelWidth / CalculatedSize) + 5)), BNL + ScreenHeight / 10 + (i Mod m) * (BN.PixelHeight + 15), (BN.PixelWidth / CalculatedSize), BN.PixelHeight, "WayIma" & i, ButtonImage, False)
                    ImaN.Tag = ParaclinicList(i).ID

                    Dim C = MainCanvas.Children.Add(ImaN)
                    Panel.SetZIndex(ImaN, 10)
                    If (isTouch) Then
                        AddHandler ImaN.TouchDown, AddressOf Circle_Down
                    Else
                        AddHandler ImaN.MouseDown, AddressOf Circle_Down
                    End If
                    ' The Topic text box starts at the tile's left edge, 10 units (scaled by
                    ' ResolutionY) below its top. It has the tile's width and is BNL plus 250
                    ' scaled units tall.
                    Me.MainCanvas.Children.Add(NewTextBox(ImaN.Margin.Left, ImaN.Margin.Top + (10 * ScreenRatio.ResolutionY), ImaN.Width, BNL + (250 * ScreenRatio.ResolutionY), ParaclinicList(i).Topic, "WayTextIma" & i, "Black", 36 * ScreenRatio.ResolutionX, TextAlignment.Center, Brushes.Black, False, FlowDirection.RightToLeft, 10, TextWrapping.Wrap, FontSetting.MainFont, False))

                    Panel.SetZIndex(ImaN, 10)
                    ' With a one-entry list the handler calls itself with the new tile as sender.
                    ' That nested tap repeats the checks above, removes this list again and takes
                    ' the WayIma branch, so the single item opens without a choice. Control then
                    ' returns here and the loop ends.
                    If (ParaclinicList.Length = 1) Then
                        Circle_Down(ImaN, Nothing)
                    End If
                Next
                ' ResetIma is shown only when more than one EnabledWays entry is True, and is
                ' hidden with one or none. The SelectList check at the end of the handler can
                ' still make it visible.
                Dim NumList As Integer = 0
                For i As Integer = 0 To EnabledWays.Length - 1
                    If (EnabledWays(i)) Then
                        NumList = NumList + 1
                    End If
                Next
                If (NumList > 1) Then
                    ResetIma.Visibility = Visibility.Visible
                Else
                    ResetIma.Visibility = Visibility.Hidden
                End If
                RunningComponent = ComponentName.SelectItemPage : CurProccess = CurentProccess.SelectItem
            ElseIf (Constants.LocalSetting.PaymentSystem = Constants.PaymentType.RaPayment) Then
                ' Ra's keypad takes up to 10 characters. Its title is FinancialParameterTitle or
                ' Social_NumberTitle depending on UseParameterLB2, and a configured InputTitle
                ' replaces either one. The title is then made bold and 2 larger.
                If (Constants.LocalSetting.PaymentMethod = Constants.PaymentMethodType.Barcode) Then
                    theReadBarcodePageInput = New InputPage(True)
                    theReadBarcodePageInput.LastClick = False
                    theReadBarcodePageInput.MaxLength = 10
                    theReadBarcodePageInput.MinLength = 0
                    theReadBarcodePageInput.MinMaxLength = 4
                    theReadBarcodePageInput.InitialValue = ""
                    If (Constants.LocalSetting.UseParameterLB2) Then
                        theReadBarcodePageInput.Title.Text = AllMessages.FinancialParameterTitle
                    Else
                        theReadBarcodePageInput.Title.Text = AllMessages.Social_NumberTitle
                    End If
                    If (Constants.LocalSetting.InputTitle IsNot Nothing) Then
                        theReadBarcodePageInput.Title.Text = Constants.LocalSetting.InputTitle
                    End If
                    theReadBarcodePageInput.Title.FontWeight = FontWeights.Bold
                    theReadBarcodePageInput.Title.FontSize = theReadBarcodePageInput.Title.FontSize + 2
                    Transitioner.ShowPage(theReadBarcodePageInput)
                    RunningComponent = ComponentName.theSelectBarcodePage : CurProccess = CurentProccess.NewTicBarcode
                ElseIf (Constants.LocalSetting.PaymentMethod = Constants.PaymentMethodType.SelectList) Then
                    ' The SelectList method lays out Ra's list in the same way as Galnoro's. Its
                    ' text boxes get True as the last NewTextBox argument, where Galnoro passes
                    ' False.
                    ParaclinicList = Ra.CashLessListFullParaclinic()
                    Dim n = ParaclinicList.Length
                    Dim m = 10
                    Dim BNL = 0
                    For i As Integer = 0 To n - 1
                        If (ParaclinicList(i).ID > 0 AndAlso BNL = 0) Then
                            BNL = 50
                        End If
                        Dim BN = LoadBitmap(ButtonImage, True)
                        Dim CalculatedSize As Decimal = 1.5D
                        Dim ImaN = NewImage((ScreenWidth / 2) + ((-(i \ m) + (n \ m) / 2) - 0.5) * (Convert.ToDouble((BN.PixelWidth / CalculatedSize) + 5)), BNL + ScreenHeight / 10 + (i Mod m) * (BN.PixelHeight + 15), (BN.PixelWidth / CalculatedSize), BN.PixelHeight, "WayIma" & i, ButtonImage, False)
                        ImaN.Tag = ParaclinicList(i).ID

                        MainCanvas.Children.Add(ImaN)
                        Panel.SetZIndex(ImaN, 10)
                        If (isTouch) Then
                            AddHandler ImaN.TouchDown, AddressOf Circle_Down
                        Else
                            AddHandler ImaN.MouseDown, AddressOf Circle_Down
                        End If
                        Me.MainCanvas.Children.Add(NewTextBox(ImaN.Margin.Left, ImaN.Margin.Top + (10 * ScreenRatio.ResolutionY), ImaN.Width, BNL + (250 * ScreenRatio.ResolutionY), ParaclinicList(i).Topic, "WayTextIma" & i, "Black", 36 * ScreenRatio.ResolutionX, TextAlignment.Center, Brushes.Black, False, FlowDirection.RightToLeft, 10, TextWrapping.Wrap, FontSetting.MainFont, True))
                        Panel.SetZIndex(ImaN, 10)
                        If (ParaclinicList.Length = 1) Then
                            Circle_Down(ImaN, Nothing)
                        End If
                    Next
                    RunningComponent = ComponentName.SelectItemPage : CurProccess = CurentProccess.SelectItem
                ElseIf (Constants.LocalSetting.PaymentMethod = Constants.PaymentMethodType.ReadBarcode) Then
                    theReadBarcodePage = New ReadBarcodePage()
                    Transitioner.ShowPage(theReadBarcodePage)
                    RunningComponent = ComponentName.ReadBarCodePage : CurProccess = CurentProccess.SelectPassengerData
                End If
            ElseIf (Constants.LocalSetting.PaymentSystem = Constants.PaymentType.GardaBexPayment) Then
                ' GardaBex sets ServiceMode 1, authenticates and fetches the list before looking
                ' at the payment method, so the fetch happens for every method. Its tiles are
                ' shorter (bitmap height / 1.5), and rows step by bitmap height + 25.
                Constants.LocalSetting.ServiceMode = 1
                Dim BB = Me.MS.Authentication()
                ParaclinicList = Me.MS.CashLessListFullParaclini()
                If (Constants.LocalSetting.PaymentMethod = Constants.PaymentMethodType.SelectList) Then
                    Dim n = ParaclinicList.Length
                    Dim m = 10
                    Dim BNL = 0
                    For i As Integer = 0 To n - 1
                        If (ParaclinicList(i).ID > 0 AndAlso BNL = 0) Then
                            BNL = 50
                        End If
                        Dim BN = LoadBitmap(ButtonImage, True)
                        Dim CalculatedSize As Decimal = 1.5D
                        Dim ImaN = NewImage((ScreenWidth / 2) + ((-(i \ m) + (n \ m) / 2) - 0.5) * (Convert.ToDouble((BN.PixelWidth / CalculatedSize) + 5)), BNL + ScreenHeight / 10 + (i Mod m) * (BN.PixelHeight + 25), (BN.PixelWidth / CalculatedSize), (BN.PixelHeight / CalculatedSize), "WayIma" & i, ButtonImage, False)
                        ImaN.Tag = ParaclinicList(i).ID

                        Dim C = MainCanvas.Children.Add(ImaN)
                        Panel.SetZIndex(ImaN, 10)
                        If (isTouch) Then
                            AddHandler ImaN.TouchDown, AddressOf Circle_Down
                        Else
                            AddHandler ImaN.MouseDown, AddressOf Circle_Down
                        End If
                        Me.MainCanvas.Children.Add(NewTextBox(ImaN.Margin.Left, ImaN.Margin.Top + (10 * ScreenRatio.ResolutionY), ImaN.Width, BNL + (250 * ScreenRatio.ResolutionY), ParaclinicList(i).Topic, "WayTextIma" & i, "Black", 36 * ScreenRatio.ResolutionX, TextAlignment.Center, Brushes.Black, False, FlowDirection.RightToLeft, 10, TextWrapping.Wrap, FontSetting.MainFont, True))
                        Panel.SetZIndex(ImaN, 10)
                        If (ParaclinicList.Length = 1) Then
                            Circle_Down(ImaN, Nothing)

                        End If
                    Next
                ElseIf (Constants.LocalSetting.PaymentMethod = Constants.PaymentMethodType.ReadBarcode) Then
                    theReadBarcodePage = New ReadBarcodePage()
                    Transitioner.ShowPage(theReadBarcodePage)
                    RunningComponent = ComponentName.ReadBarCodePage : CurProccess = CurentProccess.SelectPassengerData
                ElseIf (Constants.LocalSetting.PaymentMethod = Constants.PaymentMethodType.Barcode) Then
                    theReadBarcodePageInput = New InputPage(True)
                    theReadBarcodePageInput.LastClick = False
                    theReadBarcodePageInput.MaxLength = 10
                    theReadBarcodePageInput.MinLength = 0
                    theReadBarcodePageInput.InitialValue = ""
                    theReadBarcodePageInput.Title.Text = AllMessages.PatientCodeLB
                    theReadBarcodePageInput.Title.FontWeight = FontWeights.Bold
                    theReadBarcodePageInput.Title.FontSize = theReadBarcodePageInput.Title.FontSize + 2
                    Transitioner.ShowPage(theReadBarcodePageInput)
                    RunningComponent = ComponentName.theSelectBarcodePage : CurProccess = CurentProccess.NewTicBarcode

                End If
            ElseIf (Constants.LocalSetting.PaymentSystem = Constants.PaymentType.TicketCodePayment) Then
                ' TicketCode payment fetches no list and authenticates nothing here. It opens
                ' TicketCodePage directly.
                theTicketCodePage = New TicketCodePage()
                Transitioner.ShowPage(theTicketCodePage)
                RunningComponent = ComponentName.theTicketCodePage : CurProccess = CurentProccess.TicketCode
            ElseIf (Constants.LocalSetting.PaymentSystem = Constants.PaymentType.ValnelorPayment) Then
                ' With no companies, NoCompanies is shown and no page opens, with the home tiles
                ' already hidden. With one company, it is chosen automatically, its token goes to
                ' CoToken, and the ticket-number keypad opens with up to 9 characters, prefilled
                ' with any earlier TicketNo.
                If (TerminalsList Is Nothing OrElse TerminalsList.Length = 0) Then
                    MsgShow(AllMessages.NoCompanies, True, MsgBoxStyle.Exclamation, "", 0)
                Else
                    If (TerminalsList.Length = 1) Then
                        ReservationCondition.CoToken = TerminalsList(0).Token
                        theTicketNoPage = New InputPage(False)
                        theTicketNoPage.LastClick = False
                        theTicketNoPage.MaxLength = 9
                        theTicketNoPage.MinMaxLength = 1
                        theTicketNoPage.MinLength = 0
                        theTicketNoPage.InitialValue = If(ReservationCondition.TicketNo Is Nothing, "", ReservationCondition.TicketNo)
                        theTicketNoPage.Title.Text = AllMessages.TicketNumberTitle
                        Transitioner.ShowPage(theTicketNoPage)
                        RunningComponent = ComponentName.theSelectTicketNoPage : CurProccess = CurentProccess.PassengerTicket
                    Else
                        ' With several companies, tiles form columns of 10 that fill rightward,
                        ' because the column term is (i \ m) - (n \ m) / 2 - 0.5. With n = 25, n \
                        ' m = 2, so i = 0, 10 and 20 get offsets of -1.5, -0.5 and 0.5 tile
                        ' widths, where each width is bitmap width / 1.5 + 5.
                        Dim n = TerminalsList.Length
                        Dim m = 10
                        For i As Integer = 0 To n - 1
                            Dim BN = LoadBitmap(ButtonImage, True)
                            Dim CalculatedSize As Decimal = 1.5D
                            Dim ImaN = NewImage((ScreenWidth / 2) + (((i \ m) - (n \ m) / 2) - 0.5) * (Convert.ToDouble((BN.PixelWidth / CalculatedSize) + 5)), ScreenHeight / 10 + (i Mod m) * (BN.PixelHeight + 15), (BN.PixelWidth / CalculatedSize), BN.PixelHeight, "WayIma" & i, ButtonImage, False)
                            ImaN.Tag = TerminalsList(i).Token

                            Dim C = MainCanvas.Children.Add(ImaN)
                            Panel.SetZIndex(ImaN, 10)
                            If (isTouch) Then
                                AddHandler ImaN.TouchDown, AddressOf Circle_Down
                            Else
                                AddHandler ImaN.MouseDown, AddressOf Circle_Down
                            End If
                            ' The name box starts one tile height to the right of the tile's left
                            ' edge and is that much narrower, plus 10. This leaves a square at the
                            ' left for the group icon.
                            Me.MainCanvas.Children.Add(NewTextBox(ImaN.Margin.Left + ImaN.Height, ImaN.Margin.Top, ImaN.Width - ImaN.Height - 10, (250 * ScreenRatio.ResolutionY), TerminalsList(i).Name, "WayTextIma" & i, "Black", 20 * ScreenRatio.ResolutionX, TextAlignment.Left, Brushes.Black, False, FlowDirection.RightToLeft, 10, TextWrapping.Wrap, FontSetting.MainFont, False))
                            ' The group icon bitmap is looked up by GroupImagePrefix plus GroupID.
                            ' When one is found, a square inset by 5 on each side is added over
                            ' the tile, also named WayIma plus the index, so the clearing loop
                            ' removes it with the list. From then on ImaN refers to the icon.
                            BN = LoadBitmap(GroupImagePrefix & TerminalsList(i).GroupID, True)
                            If (BN IsNot Nothing) Then
                                ImaN = NewImage(ImaN.Margin.Left + 5, ImaN.Margin.Top + 5, ImaN.Height - 10, ImaN.Height - 10, "WayIma" & i, GroupImagePrefix & TerminalsList(i).GroupID, False)
                                Dim G = MainCanvas.Children.Add(ImaN)
                            End If
                            Panel.SetZIndex(ImaN, 10)
                        Next
                    End If
                End If
            End If
        ElseIf (sender.Name = "ResetIma") Then
            LastCalendarName = Nothing
            LastItemName = Nothing
            LastButtonName = sender.Name
            ' Galnoro and Ra both rebuild the inventory list as ParaclinicIma tiles with the ID in
            ' Tag. A one-entry list opens at once through a nested call, as with the CancelIma
            ' lists.
            If (Constants.LocalSetting.PaymentSystem = Constants.PaymentType.GalnoroPayment Or Constants.LocalSetting.PaymentSystem = Constants.PaymentType.RaPayment) Then
                ' The ways are the inventories, whose tiles open their lists through TP (ParaclinicIma below).
                WayList = TP.CashLessListFullInventory()
                Dim n = WayList.Length
                Dim m = 10
                For i As Integer = 0 To n - 1
                    Dim BN = LoadBitmap(ButtonImage, True)
                    Dim CalculatedSize As Decimal = 1.5D
                    Dim ImaN = NewImage((ScreenWidth / 2) + ((-(i \ m) + (n \ m) / 2) - 0.5) * (Convert.ToDouble((BN.PixelWidth / CalculatedSize) + 5)), ScreenHeight / 10 + (i Mod m) * (BN.PixelHeight + 15), (BN.PixelWidth / CalculatedSize), BN.PixelHeight, "ParaclinicIma" & i, ButtonImage, False)
                    ImaN.Tag = WayList(i).ID

                    Dim C = MainCanvas.Children.Add(ImaN)
                    Panel.SetZIndex(ImaN, 10)
                    If (isTouch) Then
                        AddHandler ImaN.TouchDown, AddressOf Circle_Down
                    Else
                        AddHandler ImaN.MouseDown, AddressOf Circle_Down
                    End If
                    Me.MainCanvas.Children.Add(NewTextBox(ImaN.Margin.Left, ImaN.Margin.Top + (10 * ScreenRatio.ResolutionY), ImaN.Width, (250 * ScreenRatio.ResolutionY), WayList(i).Topic, "ParaclinicTextIma" & i, "Black", 36 * ScreenRatio.ResolutionX, TextAlignment.Center, Brushes.Black, False, FlowDirection.RightToLeft, 10, TextWrapping.Wrap, FontSetting.MainFont, False))

                    Panel.SetZIndex(ImaN, 10)
                    If (WayList.Length = 1) Then
                        Circle_Down(ImaN, Nothing)
                    End If
                Next
            ElseIf (Constants.LocalSetting.PaymentSystem = Constants.PaymentType.GardaBexPayment) Then
                ' GardaBex sets ServiceMode 2 and loads the specialities. An Error on the first
                ' entry is shown, and the tap returns home. An empty list passes this check and
                ' draws no tiles.
                Constants.LocalSetting.ServiceMode = 2
                Dim BVV = Me.MS.Authentication()
                ParaclinicList = Me.MS.GetSpecialities()
                If (ParaclinicList IsNot Nothing AndAlso ParaclinicList.Length > 0 AndAlso ParaclinicList(0).Error <> "") Then
                    MsgShow(ParaclinicList(0).Error, True, MsgBoxStyle.Exclamation, "", 0)
                    Dim DXZ = BackToHome()
                    Return
                End If
                Dim n = ParaclinicList.Length
                ' Specialities are laid out 12 per column. Entries with ScheduleCount 0 use
                ' ClosedButtonImage but are wired to this handler like the others.
                Dim m = 12
                Dim BBV As String
                For i As Integer = 0 To n - 1
                    Dim BN As BitmapImage
                    If (ParaclinicList(i).ScheduleCount = 0) Then
                        BBV = ClosedButtonImage
                        BN = LoadBitmap(ClosedButtonImage, True)
                    Else
                        BBV = ButtonImage
                        BN = LoadBitmap(ButtonImage, True)
                    End If
                    Dim CalculatedSize As Decimal = 1.5D
                    Dim ImaN = NewImage((ScreenWidth / 2) + ((-(i \ m) + (n \ m) / 2) - 0.5) * (Convert.ToDouble((BN.PixelWidth / CalculatedSize) + 5)), ScreenHeight / 10 + (i Mod m) * (BN.PixelHeight + 25), (BN.PixelWidth / CalculatedSize), (BN.PixelHeight), "ParaclinicIma" & i, BBV, False)
                    ImaN.Tag = ParaclinicList(i).ID

                    Dim C = MainCanvas.Children.Add(ImaN)
                    Panel.SetZIndex(ImaN, 10)
                    If (isTouch) Then
                        AddHandler ImaN.TouchDown, AddressOf Circle_Down
                    Else
                        AddHandler ImaN.MouseDown, AddressOf Circle_Down
                    End If
                    ' The name is drawn on one line (NoWrap) and shrunk to fit. The text is
                    ' measured, and while the measured width, rounded to an Integer, exceeds the
                    ' tile width, the font size drops by 1 and the box moves 1 unit down. A name
                    ' that fits at size 36 times ResolutionX is left unchanged.
                    Dim TB = NewTextBox(ImaN.Margin.Left, ImaN.Margin.Top + (10 * ScreenRatio.ResolutionY), ImaN.Width, (250 * ScreenRatio.ResolutionY), ParaclinicList(i).Topic, "ParaclinicTextIma" & i, "Black", 36 * ScreenRatio.ResolutionX, TextAlignment.Center, Brushes.Black, False, FlowDirection.RightToLeft, 10, TextWrapping.NoWrap, FontSetting.MainFont, False)
                    Dim CalcSize = MeasureText(TB.Text, TB.FontFamily, TB.FontStyle, TB.FontWeight, TB.FontStretch, TB.FontSize)
                    Dim CalcInt As Integer = CalcSize.Width
                    While CalcInt > ImaN.Width
                        TB.FontSize -= 1
                        CalcSize = MeasureText(TB.Text, TB.FontFamily, TB.FontStyle, TB.FontWeight, TB.FontStretch, TB.FontSize)
                        CalcInt = CalcSize.Width
                        TB.Margin = New Thickness(TB.Margin.Left, TB.Margin.Top + 1, TB.Margin.Right, TB.Margin.Bottom)
                    End While
                    Dim Q = MainCanvas.Children.Add(TB)
                    Panel.SetZIndex(ImaN, 10)
                Next
                ReturnIma.Visibility = Visibility.Hidden
            Else
                ' Other payment systems open SelectTerminalPage. When a Ticket is already held,
                ' the approve handler is called with it directly, so the page is created but not
                ' shown. Otherwise the page is shown with ReturnIma hidden. RunningComponent is
                ' set to the terminal page either way.
                theSelectTerminalPage = New SelectTerminalPage
                If (Ticket <> "") Then
                    theSelectTerminalPage_ApproveDown(Ticket, False)
                Else
                    ReturnIma.Visibility = Visibility.Hidden
                    Transitioner.ShowPage(theSelectTerminalPage)
                End If
                RunningComponent = ComponentName.theSelectTerminalPage : CurProccess = CurentProccess.HintSelectPassengerTicket
            End If
        ElseIf (sender.Name = "DoneIma") Then
            LastCalendarName = Nothing
            LastItemName = Nothing
            LastButtonName = sender.Name
            ' GardaBex DoneIma sets ServiceMode 3 and builds a patient record for the configured
            ' free service, with no reception code and every rate set to FreeService.Price. It
            ' opens the price page with that record, which PatientParray also holds.
            If (Constants.LocalSetting.PaymentSystem = Constants.PaymentType.GardaBexPayment) Then
                Constants.LocalSetting.ServiceMode = 3
                ResetIma.Visibility = Visibility.Visible
                Dim BVX As New MelriLioModule.Patient
                BVX.ReceptTypes = New List(Of String)
                BVX.FreeRates = New List(Of Long)
                BVX.PatientRates = New List(Of Long)
                BVX.ENDRates = New List(Of Long)
                ' Date and time are read again with the same formulas as at the top of the
                ' handler, but without the UseParametrTBS override.
                DateToCompare = Brirezo_Date.Now(0)
                TodayDate = DateToCompare.Shamsi.Replace("/", "")
                Dim HH = ((DateToCompare.Time.Split(":"))(0) + 100).ToString().Substring(1)
                Dim MM = ((DateToCompare.Time.Split(":"))(1) + 100).ToString().Substring(1)
                SearchTime = HH & MM
                BVX.Admit_Date = TodayDate
                BVX.FirstName = ""
                BVX.LastName = ""
                BVX.ReceptionCode = ""
                BVX.ParaclinicCode = ""
                BVX.PatientRate = Constants.LocalSetting.FreeService.Price
                BVX.PatientRates.Add(Constants.LocalSetting.FreeService.Price)
                BVX.PaymentRate = Constants.LocalSetting.FreeService.Price
                BVX.FreeRate = Constants.LocalSetting.FreeService.Price 'Raygani
                BVX.FreeRates.Add(Constants.LocalSetting.FreeService.Price)
                BVX.ENDRate = Constants.LocalSetting.FreeService.Price
                BVX.ENDRates.Add(Constants.LocalSetting.FreeService.Price)
                BVX.Amount = Constants.LocalSetting.FreeService.Price
                ' AccountNumbers is used only when it is exactly 30 characters long. Characters 0
                ' to 14 become AccountNumber1 and characters 15 to 29 become AccountNumber2. Any
                ' other length leaves both unchanged.
                If (Constants.LocalSetting.FreeService.AccountNumbers IsNot Nothing AndAlso Constants.LocalSetting.FreeService.AccountNumbers.Length = 30) Then
                    Constants.LocalSetting.AccountNumber1 = Constants.LocalSetting.FreeService.AccountNumbers.Substring(0, 15)
                    Constants.LocalSetting.AccountNumber2 = Constants.LocalSetting.FreeService.AccountNumbers.Substring(15, 15)
                End If
                BVX.ParaclinicName = Constants.LocalSetting.FreeService.Name
                BVX.ReceptTypes.Add(AllMessages.WithOutReceptName)
                BVX.InsuranceName = ""
                RunningComponent = ComponentName.thePrepayScreenPage : CurProccess = CurentProccess.WaitForPrice
                theAcceptPricePage = New AcceptPricePage
                theAcceptPricePage.Patient = BVX
                PatientParray = BVX
                theAcceptPricePage.TravelCondition = theTravelCondition
                theAcceptPricePage.LastClick = False
                Transitioner.ShowPage(theAcceptPricePage)
            Else
                ' Other systems take an SMS reservation number. When a Ticket is held, the origin
                ' city name is found by matching each terminal's CityCode, converted to an
                ' integer, against OrginSelectId. With no match the name is left empty.
                ReturnIma.Visibility = Visibility.Hidden
                ReservationCondition.ReserveType = TravelModule.ReserveType.SMS

                If (Not Ticket = "") Then
                    Dim l = Terminals.ToList.FindIndex(Function(xx As TravelModule.Terminal) As Boolean
                                                           Return Convert.ToInt32(xx.CityCode) = OrginSelectId
                                                       End Function)
                    theTravelCondition.OriginName = If(l > -1, Terminals(l).CityName_Fa, "")
                End If
                ' The reserve-number keypad accepts up to 9 characters and is prefilled with any
                ' earlier ReserveNo. InfoGrid is hidden while it shows.
                theTicketNoPage = New InputPage(False)
                theTicketNoPage.LastClick = False
                theTicketNoPage.MaxLength = 9
                theTicketNoPage.MinMaxLength = 1
                theTicketNoPage.MinLength = 0
                theTicketNoPage.InitialValue = If(ReservationCondition.ReserveNo Is Nothing, "", ReservationCondition.ReserveNo)
                theTicketNoPage.Title.Text = AllMessages.ReserveNumberTitle
                Transitioner.ShowPage(theTicketNoPage)
                InfoGrid.Visibility = Visibility.Hidden
                RunningComponent = ComponentName.theSelectTicketNoPage : CurProccess = CurentProccess.PassengerTicket
            End If
        ElseIf (sender.Name = "GoIma") Then
        ElseIf (sender.Name.Contains("CalIma") OrElse sender.Name.Contains("photo")) Then
            ' Taps are ignored while a patient lookup is still running, so only one lookup thread
            ' exists at a time.
            If (PatientThread Is Nothing OrElse Not PatientThread.IsAlive) Then
                ' A calendar or photo tile records itself in LastCalendarName and shows ReturnIma.
                ' Its Tag, when not Nothing, becomes the current patient record PatientParray.
                LastCalendarName = sender.Name
                ReturnIma.Visibility = Visibility.Visible
                Dim EmptyPatient As MelriLioModule.Patient
                PatientParray = If(sender.Tag, EmptyPatient)
                If (Constants.LocalSetting.PaymentSystem = Constants.PaymentType.GardaBexPayment) Then
                    HintGrid.Visibility = Visibility.Visible
                    ' ThreadActive, da_Finished and the da1_Completed call are set up in the same
                    ' way before every background lookup in this handler. The lookup runs on
                    ' PatientThread, which the check above tests on the next tap.
                    ThreadActive = True
                    da_Finished = False
                    da1_Completed(Nothing, Nothing)
                    ' Soltavan looks the patient up by reception code and Ra by patient code. Both
                    ' lookups run off the UI thread with the hint grid shown.
                    Me.PatientThread = New Thread(New ParameterizedThreadStart(AddressOf MS.GetPatient))
                    PatientThread.Start(PatientParray.ReceptionCode)
                ElseIf (Constants.LocalSetting.PaymentSystem = Constants.PaymentType.RaPayment) Then
                    HintGrid.Visibility = Visibility.Visible
                    ThreadActive = True
                    da_Finished = False
                    da1_Completed(Nothing, Nothing)
                    Me.PatientThread = New Thread(New ParameterizedThreadStart(AddressOf Ra.GetPatient))
                    PatientThread.Start(PatientParray.PatientCode)
                Else
                    ' Other systems make no lookup, and the price page opens at once with the
                    ' tile's patient.
                    RunningComponent = ComponentName.thePrepayScreenPage : CurProccess = CurentProccess.WaitForPrice

                    theAcceptPricePage = New AcceptPricePage
                    theAcceptPricePage.Patient = PatientParray
                    theAcceptPricePage.TravelCondition = theTravelCondition
                    theAcceptPricePage.LastClick = False
                    Transitioner.ShowPage(theAcceptPricePage)
                End If
            End If
        ElseIf (sender.Name.Contains("WayIma")) Then
            ' A list tile records itself in LastItemName. For Galnoro, Ra and GardaBex it starts a
            ' one-day stream search on a background thread, with the hint grid shown at zero
            ' margin and ReturnIma hidden.
            LastCalendarName = Nothing
            LastItemName = sender.Name
            If (Constants.LocalSetting.PaymentSystem = Constants.PaymentType.GalnoroPayment Or Constants.LocalSetting.PaymentSystem = Constants.PaymentType.RaPayment Or Constants.LocalSetting.PaymentSystem = Constants.PaymentType.GardaBexPayment) Then
                RunningComponent = ComponentName.SelectItemPage : CurProccess = CurentProccess.SelectItem
                HintGrid.Margin = New Thickness(0, 0, 0, 0)
                HintGrid.Visibility = Visibility.Visible
                ReturnIma.Visibility = Visibility.Hidden
                ThreadActive = True
                da_Finished = False
                da1_Completed(Nothing, Nothing)
                ' Ra searches by GregorianDate and the others by TodayDate. The digit string is
                ' converted to Integer and used as both ends of the range, so a single day is
                ' searched. Tag, which holds the list entry's ID, becomes Paraclinic_InventoryID.
                Dim ClickDate As Integer
                If (Constants.LocalSetting.PaymentSystem = Constants.PaymentType.RaPayment) Then
                    ClickDate = GregorianDate
                Else
                    ClickDate = TodayDate
                End If
                WayCondition.FromDate = ClickDate
                WayCondition.ToDate = ClickDate
                WayCondition.Paraclinic_InventoryID = sender.Tag
                If (Constants.LocalSetting.PaymentSystem = Constants.PaymentType.RaPayment) Then
                    If (Ra.New_Method) Then

                        Dim WayThread = New Thread(New ParameterizedThreadStart(AddressOf Ra.svc_GetParaclinic_SearchStreamsFromFile))
                        WayThread.Start(WayCondition)
                    Else
                        Dim WayThread = New Thread(New ParameterizedThreadStart(AddressOf Ra.svc_GetParaclinic_SearchStreams))
                        WayThread.Start(WayCondition)
                    End If
                ElseIf (Constants.LocalSetting.PaymentSystem = Constants.PaymentType.GardaBexPayment) Then
                    Dim WayThread = New Thread(New ParameterizedThreadStart(AddressOf MS.GetStreamForDoctor))
                    WayThread.Start(WayCondition)
                Else
                    ' For Galnoro the tile ID selects the source: -1 means doctors, -2 means
                    ' radiology, and any other value is treated as a paraclinic ID.
                    If (WayCondition.Paraclinic_InventoryID = -1) Then
                        Dim WayThread = New Thread(New ParameterizedThreadStart(AddressOf TP.svc_GetDoctor_SearchStreamsFromFile))
                        WayThread.Start(WayCondition)
                    ElseIf (WayCondition.Paraclinic_InventoryID = -2) Then
                        Dim WayThread = New Thread(New ParameterizedThreadStart(AddressOf TP.svc_GetRadiology_SearchStreamsFromFile))
                        WayThread.Start(WayCondition)
                    Else
                        Dim WayThread = New Thread(New ParameterizedThreadStart(AddressOf TP.svc_GetParaclinic_SearchStreamsFromFile))
                        WayThread.Start(WayCondition)
                    End If
                End If
                ' ResetIma appears when the most recently fetched ParaclinicList has more than one
                ' entry. A one-entry list leaves its visibility as it was, apart from the
                ' SelectList check at the end.
                If (ParaclinicList.Length > 1) Then
                    ResetIma.Visibility = Visibility.Visible
                End If
            Else
                ' Valnelor company tiles carry the company token in Tag, set when the list was
                ' built.
                ReservationCondition.CoToken = sender.Tag
                ' This ticket-number keypad matches the one opened in the single-company case: up
                ' to 9 characters, prefilled from TicketNo.
                theTicketNoPage = New InputPage(False)
                theTicketNoPage.LastClick = False
                theTicketNoPage.MaxLength = 9
                theTicketNoPage.MinMaxLength = 1
                theTicketNoPage.MinLength = 0
                theTicketNoPage.InitialValue = If(ReservationCondition.TicketNo Is Nothing, "", ReservationCondition.TicketNo)
                theTicketNoPage.Title.Text = AllMessages.TicketNumberTitle
                Transitioner.ShowPage(theTicketNoPage)
                RunningComponent = ComponentName.theSelectTicketNoPage : CurProccess = CurentProccess.PassengerTicket
            End If
        ElseIf (sender.Name.Contains("DoctorIma")) Then
            ' Doctor tiles act only under GardaBex. A String Tag replaces DoctorCode, and the code
            ' is then looked up in DoctorList, which the ParaclinicIma branch fills.
            If Constants.LocalSetting.PaymentSystem = Constants.PaymentType.GardaBexPayment Then
                If (TypeOf (sender.Tag) Is String) Then
                    PatientParray.DoctorCode = sender.Tag
                End If
                Dim li = DoctorList.ToList.FindIndex(Function(xx As MelriLioModule.Doctor) As Boolean
                                                         Return xx.Code = PatientParray.DoctorCode
                                                     End Function)
                ' A found doctor with ScheduleCount 0 shows ReserveIsClosed and returns home.
                ' Otherwise the specialty is kept unless it is blank or only spaces, in which case
                ' it becomes an empty string, and the doctor name is the first and last names
                ' joined by a space. A code not in the list skips all this and still opens the
                ' keypad.
                If (li > -1) Then
                    If (DoctorList(li).ScheduleCount = 0) Then
                        MsgShow(AllMessages.ReserveIsClosed, True, MsgBoxStyle.Exclamation, "", 0)
                        Dim DM = BackToHome()
                        Return
                    End If
                    PatientParray.DoctorSpecify = If(DoctorList(li).SpecifyName Is Nothing OrElse DoctorList(li).SpecifyName.Replace(" ", "") = "", "", DoctorList(li).SpecifyName)
                    PatientParray.Doctor = DoctorList(li).FirstName & " " & DoctorList(li).LastName
                End If
                ' The patient-code keypad takes up to 10 characters, with a bold title 2 larger
                ' than its default.
                theReadBarcodePageInput = New InputPage(True)
                theReadBarcodePageInput.LastClick = False
                theReadBarcodePageInput.MaxLength = 10
                theReadBarcodePageInput.MinLength = 0
                theReadBarcodePageInput.InitialValue = ""
                theReadBarcodePageInput.Title.Text = AllMessages.PatientCodeLB
                theReadBarcodePageInput.Title.FontWeight = FontWeights.Bold
                theReadBarcodePageInput.Title.FontSize = theReadBarcodePageInput.Title.FontSize + 2
                Transitioner.ShowPage(theReadBarcodePageInput)

                RunningComponent = ComponentName.theSelectBarcodePage : CurProccess = CurentProccess.NewTicBarcode
            End If
        ElseIf (sender.Name.Contains("ParaclinicIma")) Then
            LastCalendarName = Nothing
            LastItemName = sender.Name
            ' A Soltavan paraclinic found in DoctorListParaclinics opens a doctor list. Any other
            ' Soltavan paraclinic falls to the stream search below, which is why GardaBexPayment
            ' appears again in that ElseIf.
            If (Constants.LocalSetting.PaymentSystem = Constants.PaymentType.GardaBexPayment AndAlso Constants.LocalSetting.DoctorListParaclinics.FindIndex(AddressOf IsCurrentParaclinicId) > -1) Then
                ' An Integer Tag becomes ParaclinicCode, and the list entry found by
                ' IsCurrentParaclinic, if any, supplies ParaclinicName. The doctors for that code
                ' are then fetched into DoctorList, which the DoctorIma branch reads.
                If (sender.Tag IsNot Nothing AndAlso TypeOf sender.Tag Is Integer) Then
                    PatientParray.ParaclinicCode = sender.Tag
                End If
                Dim pi = ParaclinicList.ToList.FindIndex(AddressOf IsCurrentParaclinic)
                If (pi > -1) Then
                    PatientParray.ParaclinicName = ParaclinicList(pi).Topic
                End If
                DoctorList = Me.MS.GetDoctorList(PatientParray.ParaclinicCode)
                Dim n = DoctorList.Length
                ' Doctors are laid out 12 per column on tiles 1.5 times the bitmap height, with
                ' rows stepping by that height plus 25. Doctors with ScheduleCount 0 get
                ' ClosedButtonImage. Each tile's Tag holds the doctor's Code, and names shrink to
                ' fit in the same way as the speciality names.
                Dim m = 12
                Dim BBV As String
                For i As Integer = 0 To n - 1
                    Dim BN As BitmapImage
                    If (DoctorList(i).ScheduleCount = 0) Then
                        BBV = ClosedButtonImage
                        BN = LoadBitmap(ClosedButtonImage, True)
                    Else
                        BBV = ButtonImage
                        BN = LoadBitmap(ButtonImage, True)
                    End If
                    Dim CalculatedSize As Decimal = 1.5D
                    Dim HeightSize As Decimal = 1.5D
                    Dim ImaN = NewImage((ScreenWidth / 2) + ((-(i \ m) + (n \ m) / 2) - 0.5) * (Convert.ToDouble((BN.PixelWidth / CalculatedSize) + 5)), ScreenHeight / 10 + (i Mod m) * (BN.PixelHeight * HeightSize + 25), (BN.PixelWidth / CalculatedSize), (BN.PixelHeight * HeightSize), "DoctorIma" & i, BBV, False)
                    ImaN.Tag = DoctorList(i).Code

                    Dim C = MainCanvas.Children.Add(ImaN)
                    Panel.SetZIndex(ImaN, 10)
                    If (isTouch) Then
                        AddHandler ImaN.TouchDown, AddressOf Circle_Down
                    Else
                        AddHandler ImaN.MouseDown, AddressOf Circle_Down
                    End If
                    Dim TB = NewTextBox(ImaN.Margin.Left, ImaN.Margin.Top + (10 * ScreenRatio.ResolutionY), ImaN.Width, (250 * ScreenRatio.ResolutionY), DoctorList(i).FirstName & " " & DoctorList(i).LastName, "DoctorTextIma" & i, "Black", 36 * ScreenRatio.ResolutionX, TextAlignment.Center, Brushes.Black, False, FlowDirection.RightToLeft, 10, TextWrapping.NoWrap, FontSetting.MainFont, False)
                    Dim CalcSize = MeasureText(TB.Text, TB.FontFamily, TB.FontStyle, TB.FontWeight, TB.FontStretch, TB.FontSize)
                    Dim CalcInt As Integer = CalcSize.Width
                    While CalcInt > ImaN.Width
                        TB.FontSize -= 1
                        CalcSize = MeasureText(TB.Text, TB.FontFamily, TB.FontStyle, TB.FontWeight, TB.FontStretch, TB.FontSize)
                        CalcInt = CalcSize.Width
                        TB.Margin = New Thickness(TB.Margin.Left, TB.Margin.Top + 1, TB.Margin.Right, TB.Margin.Bottom)
                    End While
                    Dim Q = MainCanvas.Children.Add(TB)
                    Panel.SetZIndex(ImaN, 10)
                Next
            ElseIf (Constants.LocalSetting.PaymentSystem = Constants.PaymentType.GalnoroPayment Or Constants.LocalSetting.PaymentSystem = Constants.PaymentType.RaPayment Or Constants.LocalSetting.PaymentSystem = Constants.PaymentType.GardaBexPayment) Then
                ' The other Galnoro, Ra and GardaBex paraclinic taps start a filtered stream
                ' search through TP on a background thread. The one-day condition is built as for
                ' WayIma, but in a new local SearchCondition rather than in WayCondition.
                RunningComponent = ComponentName.SelectItemPage : CurProccess = CurentProccess.SelectItem
                HintGrid.Margin = New Thickness(0, 0, 0, 0)
                HintGrid.Visibility = Visibility.Visible
                ThreadActive = True
                da_Finished = False
                da1_Completed(Nothing, Nothing)
                Dim ClickDate As Integer
                If (Constants.LocalSetting.PaymentSystem = Constants.PaymentType.RaPayment) Then
                    ClickDate = GregorianDate
                Else
                    ClickDate = TodayDate
                End If
                Dim sCondition As New MelriLioModule.SearchCondition()
                sCondition.FromDate = ClickDate
                sCondition.ToDate = ClickDate
                sCondition.Paraclinic_InventoryID = sender.Tag

                Dim NewThread = New Thread(New ParameterizedThreadStart(AddressOf TP.NewThread_Paraclinic_Streams_Filter))
                NewThread.Start(sCondition)
            End If
        End If
        ' Each path that does not return early ends by clearing Title. Under the SelectList method
        ' it also shows ResetIma, overriding any hiding done above.
        Title.Text = ""

        If (Constants.LocalSetting.PaymentMethod = Constants.PaymentMethodType.SelectList) Then
            ResetIma.Visibility = Visibility.Visible
        End If
    End Sub

End Class
End Namespace
