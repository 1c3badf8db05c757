' Builds a full-screen confirmation page that shows either a patient's billing details or a flight
' booking summary, then reports the user's approval through an event. When the control loads, the
' handler resets the patient's selection list and lays out absolutely positioned text and image
' rows. Which rows appear depends on MainWindow.MDPCCheck, and in some modes on MainWindow.NetOp
' and the number of visits. It then wires the approve image and any per-visit buttons to
' Page_AppDown, which toggles visit indices in Patient.SelectedItems or raises ApproveDown_Patient
' or ApproveDown once, guarded by LastClick. The caller fills Travel, TravelCondition and Patient
' before Loaded fires, because the layout reads all three.
Imports Microsoft.VisualBasic
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Media.Imaging

Namespace Brirezo
Public Class AcceptPricePage
    Inherits UserControl
    ''' <summary>
    ''' Read in the travel layout, where its Day, Month and Year fields may be filled from
    ''' Travel.MoveDate during load. It is also dereferenced at the top of the load handler in every
    ''' mode, so it must not be Nothing.
    ''' </summary>
    Public TravelCondition As TravelModule.TravelCondition
    ''' <summary>
    ''' Source of the flight summary. It is also read in every mode (OriginName, MoveDate), so it
    ''' must be set even when a patient layout is shown. Its TPrice is written during load so the
    ''' ApproveDown subscriber receives the computed total.
    ''' </summary>
    Public Travel As TravelModule.Travel
    ''' <summary>
    ''' Holds the billing figures and per-visit arrays shown in the patient modes. Its SelectedItems
    ''' list is rebuilt on each load and filled by Page_AppDown with visit indices as strings.
    ''' </summary>
    Public Patient As MelriLioModule.Patient
    ''' <summary>
    ''' Raised only from the travel layout, carrying Travel with TPrice already set by the load
    ''' handler.
    ''' </summary>
    Event ApproveDown(ByVal Travel As TravelModule.Travel)
    ''' <summary>
    ''' Raised for all seven patient modes, carrying Patient whose SelectedItems holds the chosen
    ''' visit indices, if any.
    ''' </summary>
    Event ApproveDown_Patient(ByVal Patient As MelriLioModule.Patient)
    Event DenyDown()
    Private Delegate Sub ApproveDownDelegate(ByVal _Travel As TravelModule.Travel)

    ''' <summary>
    ''' Both are created in the load handler. BackIma is hidden when a visit list is drawn, and
    ''' ApproveIma is hidden in the modes where a visit is chosen with its own button instead.
    ''' </summary>
    Public BackIma As Image, ApproveIma As Image
    Dim Thread1 As System.Threading.Thread
    ''' <summary>
    ''' One-shot guard: the first approval sets it and later taps raise no further event. Nothing in
    ''' this class clears it, so another approval needs the owner to reset it.
    ''' </summary>
    Public LastClick As Boolean
    Public Load As Boolean
    ''' <summary>
    ''' Builds the whole page in one pass. SY is a running vertical offset in layout units that each
    ''' branch advances so the approve image lands below the last row. The body is in one Try, so an
    ''' exception (for example a Nothing array or a short per-visit array) reports through MsgShow
    ''' and leaves the page partly built.
    ''' </summary>
    Private Sub AcceptDataPage_Loaded(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles MyBase.Loaded
        Try
            ' A fresh list on each load, so indices chosen on an earlier showing do not carry into
            ' this approval.
            Patient.SelectedItems = New List(Of String)
            ' Dispatcher.Invoke is synchronous, so the grid update in the Accept state finishes
            ' before any layout below runs.
            MainDispatcher.Invoke(System.Windows.Threading.DispatcherPriority.Background, New Brirezo.MainWindow.DBGridDelegate(AddressOf Brirezo.MainWindow.DBGrid), Brirezo.MainWindow.DBGridState.Accept)


            Me.Width = ScreenWidth
            Me.Height = ScreenHeight

            ' The background is read from the images folder under the application's base
            ' directory.
            Dim bg As New ImageBrush(New BitmapImage(New Uri(AppDomain.CurrentDomain.BaseDirectory + "\images\AcceptTemplate.png")))
            Me.Background = bg
            MainGrid.Margin = New Thickness(0, 0, 0, 0)


            Dim SY As Integer = 200
            ' The title sits at (200 + 220) = 420 layout units scaled by ScreenRatio.ResolutionY.
            Title.Margin = New Thickness(0, (SY + 220) * ScreenRatio.ResolutionY, 0, 0)

            ' Added at Z-index -1 so the rows added later draw over it. No click handler is
            ' attached to it here.
            BackIma = NewImage(0, SY + 186, 0, 0, "arrow.png", "arrow.png", True)
            MainGrid.Children.Add(BackIma)
            Panel.SetZIndex(BackIma, -1)

            MainGrid.Width = ScreenWidth
            MainGrid.Height = ScreenHeight
            ' This is 60% of the screen width divided by ScreenRatio.ResolutionX, and it is the common width
            ' for all text rows.
            Dim TextW As Integer = ScreenWidth * 0.6 / ScreenRatio.ResolutionX


            ' Fill gaps in Travel and TravelCondition from each other, but only fields still empty
            ' (Nothing or 0), so values the caller already set win.
            If Travel.OriginName Is Nothing AndAlso TravelCondition.OriginName IsNot Nothing Then
                Travel.OriginName = TravelCondition.OriginName
            End If
            ' MoveDate must split on "/" into exactly three parts, read in the order day, month,
            ' year; any other shape leaves TravelCondition untouched. Each part is converted
            ' implicitly to a number, so a non-numeric part throws and lands in the Catch.
            If Travel.MoveDate IsNot Nothing AndAlso Travel.MoveDate.Split("/").Count = 3 Then
                If TravelCondition.Day = 0 Then
                    TravelCondition.Day = Travel.MoveDate.Split("/")(0)
                End If
                If TravelCondition.Month = 0 Then
                    TravelCondition.Month = Travel.MoveDate.Split("/")(1)
                End If
                If TravelCondition.Year = 0 Then
                    TravelCondition.Year = Travel.MoveDate.Split("/")(2)
                End If
            End If
            ' TPO, TP, TCO and TC share one fixed layout. SY becomes 430, so rows run from 550
            ' (name) to 890 (amount), and the approve image later goes to 430 + 616 = 1046.
            If MainWindow.MDPCCheck = MainWindow.VIPCCheck.TPO Or MainWindow.MDPCCheck = MainWindow.VIPCCheck.TP Or MainWindow.MDPCCheck = MainWindow.VIPCCheck.TCO Or MainWindow.MDPCCheck = MainWindow.VIPCCheck.TC Then
                SY += 230
                Dim ThisSearch As System.Windows.Controls.TextBox =
                    NewTextBox(0, SY + 120, TextW, 70, "نام: " + Patient.FirstName + " " + Patient.LastName,
                                "B Roya Bold", "", 32, TextAlignment.Center, Brushes.Green, True, FlowDirection.RightToLeft, 0, TextWrapping.NoWrap, TextBoxStyle.Normal, False)
                MainGrid.Children.Add(ThisSearch)
                MainGrid.Children.Add(NewTextBox(0, SY + 270, TextW, 70, "شماره پذیرش: " + Patient.ReceptionCode, "B Roya Bold", "", 24, TextAlignment.Left, Brushes.Black, True, FlowDirection.RightToLeft, 0, TextWrapping.NoWrap, TextBoxStyle.Normal, False))
                MainGrid.Children.Add(NewTextBox(0, SY + 310, TextW, 70, "تعرفه آزاد: " + Patient.FreeRate.ToString("#,0"), "B Roya Bold", "", 24, TextAlignment.Left, Brushes.Black, True, FlowDirection.RightToLeft, 0, TextWrapping.NoWrap, TextBoxStyle.Normal, False))
                MainGrid.Children.Add(NewTextBox(0, SY + 350, TextW, 70, "تعرفه سهم بیمار: " + Patient.PatientRate.ToString("#,0"), "B Roya Bold", "", 24, TextAlignment.Left, Brushes.Black, True, FlowDirection.RightToLeft, 0, TextWrapping.NoWrap, TextBoxStyle.Normal, False))
                MainGrid.Children.Add(NewTextBox(0, SY + 390, TextW, 70, "بیمه: " + Patient.InsuranceName + "  سهم بیمه: " + Patient.InsuranceRate.ToString("#,0"), "B Roya Bold", "", 24, TextAlignment.Left, Brushes.Black, True, FlowDirection.RightToLeft, 0, TextWrapping.NoWrap, TextBoxStyle.Normal, False))
                MainGrid.Children.Add(NewTextBox(0, SY + 460, TextW, 70, "مبلغ قابل پرداخت: " + Patient.Amount.ToString("#,0"), "B Roya Bold", "", 32, TextAlignment.Left, Brushes.Gray, True, FlowDirection.RightToLeft, 0, TextWrapping.NoWrap, TextBoxStyle.Normal, False))
            ElseIf MainWindow.MDPCCheck = MainWindow.VIPCCheck.MPO Then
                SY += 230
                Dim ThisSearch As System.Windows.Controls.TextBox =
                    NewTextBox(0, SY + 120, TextW, 70, "نام: " + Patient.FirstName + " " + Patient.LastName,
                                "B Roya Bold", "", 32, TextAlignment.Center, Brushes.Green, True, FlowDirection.RightToLeft, 0, TextWrapping.NoWrap, TextBoxStyle.Normal, False)
                MainGrid.Children.Add(ThisSearch)
                MainGrid.Children.Add(NewTextBox(0, SY + 290, TextW, 70, "شماره پذیرش: " + Patient.ReceptionCode + "  بخش:" + Patient.ParaclinicName, "B Roya Bold", "", 24, TextAlignment.Left, Brushes.Black, True, FlowDirection.RightToLeft, 0, TextWrapping.NoWrap, TextBoxStyle.Normal, False))
                MainGrid.Children.Add(NewTextBox(0, SY + 330, TextW, 70, "تعرفه سهم بیمار: " + Patient.PatientRate.ToString("#,0"), "B Roya Bold", "", 24, TextAlignment.Left, Brushes.Black, True, FlowDirection.RightToLeft, 0, TextWrapping.NoWrap, TextBoxStyle.Normal, False))
                MainGrid.Children.Add(NewTextBox(0, SY + 370, TextW, 70, "سهم بیمه: " + Patient.InsuranceRate.ToString("#,0"), "B Roya Bold", "", 24, TextAlignment.Left, Brushes.Black, True, FlowDirection.RightToLeft, 0, TextWrapping.NoWrap, TextBoxStyle.Normal, False))
                MainGrid.Children.Add(NewTextBox(0, SY + 410, TextW, 70, "مکمل: " + Patient.InsuranceSupplementaryName + "  سهم بیمه: " + Patient.InsuranceSupplementaryRate.ToString("#,0"), "B Roya Bold", "", 24, TextAlignment.Left, Brushes.Black, True, FlowDirection.RightToLeft, 0, TextWrapping.NoWrap, TextBoxStyle.Normal, False))
                MainGrid.Children.Add(NewTextBox(0, SY + 460, TextW, 70, "مبلغ قابل پرداخت: " + Patient.Amount.ToString("#,0"), "B Roya Bold", "", 32, TextAlignment.Left, Brushes.Gray, True, FlowDirection.RightToLeft, 0, TextWrapping.NoWrap, TextBoxStyle.Normal, False))
            ElseIf MainWindow.MDPCCheck = MainWindow.VIPCCheck.MP Then
                SY += 230
                Dim ThisSearch As System.Windows.Controls.TextBox =
                    NewTextBox(0, SY + 120, TextW, 70, "نام: " + Patient.FirstName + " " + Patient.LastName,
                                "B Roya Bold", "", 32, TextAlignment.Center, Brushes.Green, True, FlowDirection.RightToLeft, 0, TextWrapping.NoWrap, TextBoxStyle.Normal, False)
                MainGrid.Children.Add(ThisSearch)
                ' With exactly one visit, ReceptionDates(0) must exist. A count of zero takes the
                ' list branch, whose loop runs no times and shows only the amount row.
                If Patient.PatientRates.Count = 1 Then
                    MainGrid.Children.Add(NewTextBox(0, SY + 290, TextW, 70, "تاریخ: " + Patient.ReceptionDates(0), "B Roya Bold", "", 24, TextAlignment.Left, Brushes.Black, True, FlowDirection.RightToLeft, 0, TextWrapping.NoWrap, TextBoxStyle.Normal, False))
                    MainGrid.Children.Add(NewTextBox(0, SY + 330, TextW, 70, "شماره پذیرش: " + Patient.ReceptionCode + "  بخش:" + Patient.ParaclinicName, "B Roya Bold", "", 24, TextAlignment.Left, Brushes.Black, True, FlowDirection.RightToLeft, 0, TextWrapping.NoWrap, TextBoxStyle.Normal, False))
                    MainGrid.Children.Add(NewTextBox(0, SY + 370, TextW, 70, "پزشك: " + Patient.Doctor, "B Roya Bold", "", 24, TextAlignment.Left, Brushes.Black, True, FlowDirection.RightToLeft, 0, TextWrapping.NoWrap, TextBoxStyle.Normal, False))
                    MainGrid.Children.Add(NewTextBox(0, SY + 460, TextW, 70, "مبلغ قابل پرداخت: " + Patient.Amount.ToString("#,0"), "B Roya Bold", "", 32, TextAlignment.Left, Brushes.Gray, True, FlowDirection.RightToLeft, 0, TextWrapping.NoWrap, TextBoxStyle.Normal, False))
                Else
                    ' Wi is both the x offset of each visit's detail rows and the gap used below
                    ' to place the approve image after the list.
                    Dim Wi As Integer = 200

                    ' The back arrow is hidden whenever the visit list is drawn, because the list
                    ' fills the space it would cover.
                    BackIma.Visibility = Visibility.Hidden
                    SY += 130
                    ' Each visit takes 100 units: with SY starting at 560 and three visits, rows
                    ' sit at 560, 660 and 760 and SY ends at 860. Every per-visit array read here
                    ' (ENDRates always, the others when not Nothing) needs at least
                    ' PatientRates.Count entries.
                    For J As Integer = 0 To Patient.PatientRates.Count - 1
                        MainGrid.Children.Add(NewImage(0, SY + 50, Convert.ToInt32(ScreenWidth / ScreenRatio.ResolutionX), 100, "بیمار شماره " & J, "B Roya Bold", True))
                        Dim SubButton As Image
                        ' The page names a colour per mode (blue for toggle, multi-select; green
                        ' for pick-and-go) that the image factory doesn't draw: both show "-.png".
                        If MainWindow.MultiSelect Then
                            SubButton = NewImage(Convert.ToInt32(-ScreenWidth / ScreenRatio.ResolutionX + 180), SY + 65, 160, 70, "-" & J, "-.png", True)
                        Else
                            SubButton = NewImage(Convert.ToInt32(-ScreenWidth / ScreenRatio.ResolutionX + 180), SY + 65, 160, 70, "-" & J, "-.png", True)
                        End If
                        ' The index stored in Tag is what Page_AppDown records in SelectedItems
                        ' and what tells it this sender is a visit button.
                        SubButton.Tag = J
                        ' Exactly one input event is wired per element, chosen by isTouch, so a
                        ' tap never raises the handler twice.
                        If isTouch Then
                            AddHandler SubButton.TouchUp, AddressOf Page_AppDown
                        Else
                            AddHandler SubButton.MouseUp, AddressOf Page_AppDown
                        End If
                        MainGrid.Children.Add(SubButton)
                        ' Joins ward name and doctor with " - " only when both are present: ward
                        ' "X" with doctor "Y" gives "X - Y", an empty ward with doctor "Y" gives
                        ' "Y", and an empty doctor gives just the ward.
                        MainGrid.Children.Add(NewTextBox(Wi, SY + 60, TextW + 100, 70, (If(Patient.ParaclinicNames Is Nothing, "", Patient.ParaclinicNames(J))) + If(Patient.Doctors Is Nothing OrElse Patient.Doctors(J) = "", "", If(Patient.ParaclinicNames Is Nothing OrElse Patient.ParaclinicNames(J) = "", "", " - ") + Patient.Doctors(J)), "B Roya Bold", "", 24, TextAlignment.Left, Brushes.Gray, True, FlowDirection.RightToLeft, 0, TextWrapping.NoWrap, TextBoxStyle.Normal, False))
                        MainGrid.Children.Add(NewTextBox(Wi, SY + 90, TextW + 100, 90, If(Patient.ReceptionCodes Is Nothing OrElse Patient.ReceptionCodes(J) = "", "", "شماره پذیرش: " + Patient.ReceptionCodes(J)), "B Roya Bold", "", 22, TextAlignment.Left, Brushes.Green, True, FlowDirection.RightToLeft, 0, TextWrapping.NoWrap, TextBoxStyle.Normal, False))
                        MainGrid.Children.Add(NewTextBox(Wi, SY + 115, TextW + 100, 90, If(Patient.ReceptionDates Is Nothing OrElse Patient.ReceptionDates(J) = "", "", "تاریخ: " + Patient.ReceptionDates(J)), "B Roya Bold", "", 22, TextAlignment.Left, Brushes.Blue, True, FlowDirection.RightToLeft, 0, TextWrapping.NoWrap, TextBoxStyle.Normal, False))
                        ' Paid amount for this visit, placed 100 units left of centre and
                        ' thousands-grouped by the "#,0" format.
                        MainGrid.Children.Add(NewTextBox(-100, SY + 95, TextW, 100, "پرداخت شده: " + Patient.ENDRates(J).ToString("#,0"), "B Roya Bold", "", 30, TextAlignment.Center, Brushes.Black, True, FlowDirection.RightToLeft, 0, TextWrapping.NoWrap, TextBoxStyle.Normal, False))
                        SY += 100
                    Next
                    MainGrid.Children.Add(NewTextBox(0, SY + 100, TextW, 70, "مبلغ قابل پرداخت: " + Patient.Amount.ToString("#,0"), "B Roya Bold", "", 32, TextAlignment.Center, Brushes.Black, True, FlowDirection.RightToLeft, 0, TextWrapping.NoWrap, TextBoxStyle.Normal, False))
                    ' Cancels the +996 - 380 added when the approve image is placed, so it lands
                    ' Wi below the list end. With SY ending at 860: SY = 200 + 860 - 616 = 444,
                    ' and the approve image goes to 444 + 616 = 1060, 100 units under the amount
                    ' row at 960.
                    SY = Wi + SY - 996 + 380
                End If
            ElseIf MainWindow.MDPCCheck = MainWindow.VIPCCheck.Arrived Then
                SY += 230
                Dim ThisSearch As System.Windows.Controls.TextBox =
                    NewTextBox(0, SY + 107, TextW, 70, "نام: " + Patient.FirstName + " " + Patient.LastName,
                                "B Roya Bold", "", 44, TextAlignment.Center, Brushes.LimeGreen, True, FlowDirection.RightToLeft, 0, TextWrapping.NoWrap, TextBoxStyle.Normal, False)
                MainGrid.Children.Add(ThisSearch)
                ' Zero or one visit uses the fixed rows. SY is lifted by 15 here and restored
                ' after the rows, so the approve image still lands at 1046 as in the other fixed
                ' layouts.
                If (Patient.PatientRates.Count < 2) Then
                    SY -= 15
                    ' Bimeh_Mostaghim labels FreeRate as the patient share and reads
                    ' InsuranceNames(0), so that array needs at least one entry.
                    If MainWindow.NetOp = MainWindow.NetOper.Bimeh_Mostaghim Then
                        MainGrid.Children.Add(NewTextBox(0, SY + 210, TextW, 70, "پزشك: " + Patient.Doctor + "   " + "تخصص: " + Patient.DoctorSpecify + "", "B Roya Bold", "", 32, TextAlignment.Center, Brushes.Blue, True, FlowDirection.RightToLeft, 0, TextWrapping.NoWrap, TextBoxStyle.Normal, False))
                        MainGrid.Children.Add(NewTextBox(0, SY + 290, TextW, 70, "شماره نوبت: " + Patient.ScheduleCode, "B Roya Bold", "", 32, TextAlignment.Left, Brushes.Gray, True, FlowDirection.RightToLeft, 0, TextWrapping.NoWrap, TextBoxStyle.Normal, False))
                        MainGrid.Children.Add(NewTextBox(0, SY + 330, TextW, 70, "تعرفه سهم بیمار: " + Patient.FreeRate.ToString("#,0"), "B Roya Bold", "", 32, TextAlignment.Left, Brushes.Gray, True, FlowDirection.RightToLeft, 0, TextWrapping.NoWrap, TextBoxStyle.Normal, False))
                        MainGrid.Children.Add(NewTextBox(0, SY + 370, TextW, 70, "سهم بیمه: " + Patient.InsuranceRate.ToString("#,0"), "B Roya Bold", "", 32, TextAlignment.Left, Brushes.Gray, True, FlowDirection.RightToLeft, 0, TextWrapping.NoWrap, TextBoxStyle.Normal, False))
                        MainGrid.Children.Add(NewTextBox(0, SY + 410, TextW, 70, "مکمل: " + Patient.InsuranceNames(0), "B Roya Bold", "", 32, TextAlignment.Left, Brushes.Gray, True, FlowDirection.RightToLeft, 0, TextWrapping.NoWrap, TextBoxStyle.Normal, False))
                        MainGrid.Children.Add(NewTextBox(0, SY + 460, TextW, 70, "مبلغ قابل پرداخت: " + Patient.Amount.ToString("#,0"), "B Roya Bold", "", 52, TextAlignment.Left, Brushes.Gray, True, FlowDirection.RightToLeft, 0, TextWrapping.NoWrap, TextBoxStyle.Normal, False))
                    ElseIf MainWindow.NetOp = MainWindow.NetOper.Bimeh_Type Then
                        MainGrid.Children.Add(NewTextBox(0, SY + 210, TextW, 70, "بخش: " + Patient.ParaclinicName, "B Roya Bold", "", 32, TextAlignment.Center, Brushes.Blue, True, FlowDirection.RightToLeft, 0, TextWrapping.NoWrap, TextBoxStyle.Normal, False))
                        MainGrid.Children.Add(NewTextBox(0, SY + 330, TextW, 70, "تعرفه سهم بیمار: " + Patient.FreeRate.ToString("#,0"), "B Roya Bold", "", 32, TextAlignment.Left, Brushes.Gray, True, FlowDirection.RightToLeft, 0, TextWrapping.NoWrap, TextBoxStyle.Normal, False))
                        MainGrid.Children.Add(NewTextBox(0, SY + 460, TextW, 70, "مبلغ قابل پرداخت: " + Patient.Amount.ToString("#,0"), "B Roya Bold", "", 52, TextAlignment.Left, Brushes.Gray, True, FlowDirection.RightToLeft, 0, TextWrapping.NoWrap, TextBoxStyle.Normal, False))
                    Else
                        MainGrid.Children.Add(NewTextBox(0, SY + 210, TextW, 70, Patient.ParaclinicName, "B Roya Bold", "", 32, TextAlignment.Center, Brushes.Blue, True, FlowDirection.RightToLeft, 0, TextWrapping.NoWrap, TextBoxStyle.Normal, False))
                        MainGrid.Children.Add(NewTextBox(0, SY + 290, TextW, 70, "شماره پذیرش: " + Patient.ReceptionCode, "B Roya Bold", "", 32, TextAlignment.Left, Brushes.Gray, True, FlowDirection.RightToLeft, 0, TextWrapping.NoWrap, TextBoxStyle.Normal, False))
                        MainGrid.Children.Add(NewTextBox(0, SY + 330, TextW, 70, "تعرفه سهم بیمار: " + Patient.PatientRate.ToString("#,0"), "B Roya Bold", "", 32, TextAlignment.Left, Brushes.Gray, True, FlowDirection.RightToLeft, 0, TextWrapping.NoWrap, TextBoxStyle.Normal, False))
                        MainGrid.Children.Add(NewTextBox(0, SY + 370, TextW, 70, "بیمه: " + Patient.InsuranceName + "  سهم بیمه: " + Patient.InsuranceRate.ToString("#,0"), "B Roya Bold", "", 32, TextAlignment.Left, Brushes.Gray, True, FlowDirection.RightToLeft, 0, TextWrapping.NoWrap, TextBoxStyle.Normal, False))
                        MainGrid.Children.Add(NewTextBox(0, SY + 410, TextW, 70, "بیمه مکمل: " + Patient.InsuranceSupplementaryName + "  سهم بیمه: " + Patient.InsuranceSupplementaryRate.ToString("#,0"), "B Roya Bold", "", 32, TextAlignment.Left, Brushes.Gray, True, FlowDirection.RightToLeft, 0, TextWrapping.NoWrap, TextBoxStyle.Normal, False))
                        MainGrid.Children.Add(NewTextBox(0, SY + 460, TextW, 70, "مبلغ قابل پرداخت: " + Patient.Amount.ToString("#,0"), "B Roya Bold", "", 52, TextAlignment.Left, Brushes.Black, True, FlowDirection.RightToLeft, 0, TextWrapping.NoWrap, TextBoxStyle.Normal, False))
                    End If
                    SY += 15
                Else
                    ' Same list geometry and approve placement as the MP list: 100 units per
                    ' visit, then SY = Wi + SY - 616.
                    Dim Wi As Integer = 200

                    BackIma.Visibility = Visibility.Hidden
                    SY += 130
                    For J As Integer = 0 To Patient.PatientRates.Count - 1
                        MainGrid.Children.Add(NewImage(0, SY + 50, Convert.ToInt32(ScreenWidth / ScreenRatio.ResolutionX), 100, "بیمار شماره " & J, "B Roya Bold", True))
                        ' Unlike the MP list, Arrived always uses the same button image whatever
                        ' MultiSelect is.
                        Dim SubButton As Image = NewImage(Convert.ToInt32(-ScreenWidth / ScreenRatio.ResolutionX + 180), SY + 65, 160, 70, "-" & J, "-.png", True)
                        SubButton.Tag = J
                        If isTouch Then
                            AddHandler SubButton.TouchUp, AddressOf Page_AppDown
                        Else
                            AddHandler SubButton.MouseUp, AddressOf Page_AppDown
                        End If
                        MainGrid.Children.Add(SubButton)
                        ' Which per-visit rows appear depends on NetOp. Bimeh_Mostaghim reads
                        ' FreeRates, InsuranceNames and InsuranceRates at index J, and Bimeh_Type
                        ' reads only FreeRates.
                        If MainWindow.NetOp = MainWindow.NetOper.Bimeh_Mostaghim Then
                            MainGrid.Children.Add(NewTextBox(Wi, SY + 60, TextW + 100, 70, "تعرفه آزاد: " & Patient.FreeRates(J), "B Roya Bold", "", 24, TextAlignment.Left, Brushes.Gray, True, FlowDirection.RightToLeft, 0, TextWrapping.NoWrap, TextBoxStyle.Normal, False))
                            MainGrid.Children.Add(NewTextBox(Wi, SY + 90, TextW + 100, 90, "مکمل: " + Patient.InsuranceNames(J), "B Roya Bold", "", 22, TextAlignment.Left, Brushes.Green, True, FlowDirection.RightToLeft, 0, TextWrapping.NoWrap, TextBoxStyle.Normal, False))
                            MainGrid.Children.Add(NewTextBox(Wi, SY + 115, TextW + 100, 90, "سهم بیمه: " & Patient.InsuranceRates(J), "B Roya Bold", "", 22, TextAlignment.Left, Brushes.Blue, True, FlowDirection.RightToLeft, 0, TextWrapping.NoWrap, TextBoxStyle.Normal, False))
                        ElseIf MainWindow.NetOp = MainWindow.NetOper.Bimeh_Type Then
                            MainGrid.Children.Add(NewTextBox(Wi, SY + 60, TextW + 100, 70, "تعرفه آزاد: " & Patient.FreeRates(J), "B Roya Bold", "", 24, TextAlignment.Left, Brushes.Gray, True, FlowDirection.RightToLeft, 0, TextWrapping.NoWrap, TextBoxStyle.Normal, False))
                        Else
                            MainGrid.Children.Add(NewTextBox(Wi, SY + 60, TextW + 100, 70, (If(Patient.ParaclinicNames Is Nothing, "", Patient.ParaclinicNames(J))) + If(Patient.Doctors Is Nothing OrElse Patient.Doctors(J) = "", "", If(Patient.ParaclinicNames Is Nothing OrElse Patient.ParaclinicNames(J) = "", "", " - ") + Patient.Doctors(J)), "B Roya Bold", "", 24, TextAlignment.Left, Brushes.Gray, True, FlowDirection.RightToLeft, 0, TextWrapping.NoWrap, TextBoxStyle.Normal, False))
                            MainGrid.Children.Add(NewTextBox(Wi, SY + 90, TextW + 100, 90, If(Patient.ReceptionCodes Is Nothing OrElse Patient.ReceptionCodes(J) = "", "", "شماره پذیرش: " + Patient.ReceptionCodes(J)), "B Roya Bold", "", 22, TextAlignment.Left, Brushes.Green, True, FlowDirection.RightToLeft, 0, TextWrapping.NoWrap, TextBoxStyle.Normal, False))
                            MainGrid.Children.Add(NewTextBox(Wi, SY + 115, TextW + 100, 90, If(Patient.ReceptionDates Is Nothing OrElse Patient.ReceptionDates(J) = "", "", "تاریخ: " + Patient.ReceptionDates(J)), "B Roya Bold", "", 22, TextAlignment.Left, Brushes.Blue, True, FlowDirection.RightToLeft, 0, TextWrapping.NoWrap, TextBoxStyle.Normal, False))
                        End If
                        MainGrid.Children.Add(NewTextBox(-100, SY + 95, TextW, 100, "پرداخت شده: " + Patient.ENDRates(J).ToString("#,0"), "B Roya Bold", "", 30, TextAlignment.Center, Brushes.Black, True, FlowDirection.RightToLeft, 0, TextWrapping.NoWrap, TextBoxStyle.Normal, False))
                        SY += 100
                    Next
                    MainGrid.Children.Add(NewTextBox(0, SY + 100, TextW, 70, "مبلغ قابل پرداخت: " + Patient.Amount.ToString("#,0"), "B Roya Bold", "", 32, TextAlignment.Center, Brushes.Black, True, FlowDirection.RightToLeft, 0, TextWrapping.NoWrap, TextBoxStyle.Normal, False))
                    SY = Wi + SY - 996 + 380

                End If

            Else
                ' Any mode not listed above shows a flight booking. The origin and departure time
                ' (hours and minutes, two digits each) share one row with the flight label and
                ' destination drawn at the same height.
                Dim OriginText As System.Windows.Controls.TextBox = NewTextBox(0, SY + 290, TextW, 70, Travel.OriginName & " به " & Travel.MoveTime.Hour.ToString("00") & ":" & Travel.MoveTime.Minute.ToString("00") & "", "B Roya Bold", "", 24, TextAlignment.Left, Brushes.Black, True, FlowDirection.RightToLeft, 0, TextWrapping.NoWrap, TextBoxStyle.Normal, False)
                Dim TextSize As Size = MeasureText(OriginText.Text, OriginText.FontFamily, OriginText.FontStyle, OriginText.FontWeight, OriginText.FontStretch, OriginText.FontSize)
                Dim TextWidth As Integer = TextSize.Width
                ' Shrinks the origin text one point at a time until it measures no wider than
                ' TextW / 2.2. For TextW = 1000 that limit is about 454, which keeps it clear of
                ' the centred flight label and the right-aligned destination.
                While TextWidth > TextW / 2.2
                    OriginText.FontSize -= 1
                    TextSize = MeasureText(OriginText.Text, OriginText.FontFamily, OriginText.FontStyle, OriginText.FontWeight, OriginText.FontStretch, OriginText.FontSize)
                    TextWidth = TextSize.Width
                End While
                MainGrid.Children.Add(OriginText)
                MainGrid.Children.Add(NewTextBox(0, SY + 280, TextW, 70, "ـ پرواز", "B Roya Bold", "", 36, TextAlignment.Center, Brushes.Black, True, FlowDirection.RightToLeft, 0, TextWrapping.NoWrap, TextBoxStyle.Normal, False))
                MainGrid.Children.Add(NewTextBox(0, SY + 290, TextW, 70, Travel.DestinName, "B Roya Bold", "", 24, TextAlignment.Right, Brushes.Black, True, FlowDirection.RightToLeft, 0, TextWrapping.NoWrap, TextBoxStyle.Normal, False))
                ' Month is 1-based here and indexes ArraySadeySmall at Month - 1, so 0 means "no date"
                ' and skips the line. Month_En follows the same rule below.
                If TravelCondition.Month > 0 Then
                    MainGrid.Children.Add(NewTextBox(0, SY + 350, TextW, 70, TravelCondition.Day & " " & ArraySadeySmall(TravelCondition.Month - 1) & " " & TravelCondition.Year, "B Roya Bold", "", 32, TextAlignment.Left, Brushes.LimeGreen, True, FlowDirection.RightToLeft, 0, TextWrapping.NoWrap, TextBoxStyle.Normal, False))
                End If
                If TravelCondition.Month_En > 0 Then
                    ' The Gregorian date line is laid out left-to-right and only 4 units below the
                    ' local date, so the two overlap unless only one of Month and Month_En is set.
                    MainGrid.Children.Add(NewTextBox(0, SY + 354, TextW, 70, TravelCondition.Day_En & " " & Month_En_Names(TravelCondition.Month_En - 1) & " " & TravelCondition.Year_En, "B Roya Bold", "", 32, TextAlignment.Left, Brushes.LimeGreen, True, FlowDirection.LeftToRight, 0, TextWrapping.NoWrap, TextBoxStyle.Normal, False))
                End If
                ' Total price is the unit Price times the seat count: a Price of 500,000 with 3
                ' seats gives 1,500,000. SelectedSeats must not be Nothing.
                Dim TP As Integer = Travel.Price * Travel.SelectedSeats.Length
                Dim FY As Integer = SY + 450
                Dim HY As Integer = 55
                ' Label and value boxes share one Y and width and differ only in flow direction or
                ' alignment, so they sit at opposite ends of the same row. The name and type rows
                ' are skipped when empty, leaving their slots blank.
                If Not (Travel.FullName Is Nothing) AndAlso Travel.FullName <> "" Then
                    MainGrid.Children.Add(NewTextBox(0, FY + HY * 1.5, TextW, HY, "نام و نام خانوادگی:", "B Roya Bold", "", 26, TextAlignment.Left, Brushes.Blue, True, FlowDirection.RightToLeft, 0, TextWrapping.NoWrap, TextBoxStyle.Normal, False))
                    MainGrid.Children.Add(NewTextBox(0, FY + HY * 1.5, TextW, HY, Travel.FullName, "B Roya Bold", "", 26, TextAlignment.Left, Brushes.Blue, True, FlowDirection.LeftToRight, 0, TextWrapping.NoWrap, TextBoxStyle.Normal, False))
                End If
                If Not (Travel.Type Is Nothing) AndAlso Travel.Type <> "" Then
                    MainGrid.Children.Add(NewTextBox(0, FY + HY * 2.5, TextW, HY, "نوع پرواز:", "B Roya Bold", "", 26, TextAlignment.Left, Brushes.Blue, True, FlowDirection.RightToLeft, 0, TextWrapping.NoWrap, TextBoxStyle.Normal, False))
                    MainGrid.Children.Add(NewTextBox(0, FY + HY * 2.5, TextW, HY, Travel.Type, "B Roya Bold", "", 26, TextAlignment.Right, Brushes.Blue, True, FlowDirection.RightToLeft, 0, TextWrapping.NoWrap, TextBoxStyle.Normal, False))
                End If
                ' The seat row packs three boxes on one line: label, centred seat count, and total
                ' divided by MainWindow.ScreenXScale followed by MainWindow.PriceType.
                MainGrid.Children.Add(NewTextBox(0, FY + HY * 4.5, TextW, HY, "صندلي انتخاب شده", "B Roya Bold", "", 32, TextAlignment.Left, Brushes.Black, True, FlowDirection.RightToLeft, 0, TextWrapping.NoWrap, TextBoxStyle.Normal, False))
                MainGrid.Children.Add(NewTextBox(0, FY + HY * 4.5, TextW, HY, Travel.SelectedSeats.Length & " صندلي", "B Roya Bold", "", 32, TextAlignment.Center, Brushes.Black, True, FlowDirection.RightToLeft, 0, TextWrapping.NoWrap, TextBoxStyle.Normal, False))
                MainGrid.Children.Add(NewTextBox(0, FY + HY * 4.5, TextW, HY, (TP / MainWindow.ScreenXScale).ToString("#,0") & " " & MainWindow.PriceType, "B Roya Bold", "", 32, TextAlignment.Left, Brushes.Black, True, FlowDirection.LeftToRight, 0, TextWrapping.NoWrap, TextBoxStyle.Normal, False))
                ' Stored on Travel so the ApproveDown subscriber gets the total without
                ' recomputing it.
                Travel.TPrice = TP
                ' Brings SY to 430, matching the fixed patient layouts, so the approve image lands
                ' at the same 1046.
                SY += 230
            End If

            ' Every branch leaves SY so that SY + 616 is just below its last row.
            ApproveIma = NewImage(0, SY + 996 - 380, 0, 0, "Button_Approve.png", "Button_Approve.png", True)
            MainGrid.Children.Add(ApproveIma)
            ' For Arrived with two or more visits under Bimeh_Mostaghim, the approve image is
            ' hidden. Its handler is still attached below, but a hidden element gets no input.
            If MainWindow.MDPCCheck = MainWindow.VIPCCheck.Arrived AndAlso Patient.PatientRates.Count >= 2 Then
                If MainWindow.NetOp = MainWindow.NetOper.Bimeh_Mostaghim Then
                    Me.ApproveIma.Visibility = Visibility.Hidden
                End If
            End If
            If isTouch Then
                AddHandler ApproveIma.TouchUp, AddressOf Page_AppDown
            Else
                AddHandler ApproveIma.MouseUp, AddressOf Page_AppDown
            End If
            ' In MP single-select with several visits, tapping a visit's button approves directly,
            ' so the shared approve image is hidden.
            If MainWindow.MDPCCheck = MainWindow.VIPCCheck.MP AndAlso Not MainWindow.MultiSelect AndAlso Patient.PatientRates.Count > 1 Then ApproveIma.Visibility = Visibility.Hidden
            Brirezo.MainWindow.HintGrid.Margin = New Thickness(0, 0, 0, 0)

        Catch ex As Exception
            Brirezo.MainWindow.MsgShow(ex.ToString, True, MsgBoxStyle.Exclamation, "", 0)
        End Try
    End Sub

    ''' <summary>
    ''' Shared by the approve image and every per-visit button, for both TouchUp and MouseUp. The
    ''' sender is typed as Image so its Tag and Source can be used directly.
    ''' </summary>
    Private Sub Page_AppDown(sender As Image, e As RoutedEventArgs)

        Try
            ' All seven patient modes take the patient path. Any other mode is the flight booking
            ' and raises ApproveDown instead.
            If MainWindow.MDPCCheck = MainWindow.VIPCCheck.TPO Or MainWindow.MDPCCheck = MainWindow.VIPCCheck.TP Or MainWindow.MDPCCheck = MainWindow.VIPCCheck.TCO Or MainWindow.MDPCCheck = MainWindow.VIPCCheck.MPO Or MainWindow.MDPCCheck = MainWindow.VIPCCheck.MP Or MainWindow.MDPCCheck = MainWindow.VIPCCheck.Arrived Or MainWindow.MDPCCheck = MainWindow.VIPCCheck.TC Then
                ' Per-visit buttons carry their visit index J in Tag; the approve image has no Tag.
                ' This test is what separates the two kinds of sender.
                If TypeOf sender.Tag Is Integer Then
                    ' Multi-select toggles: the first tap on visit 2 adds "2" and shows "+.png",
                    ' and a second tap removes it and restores "-.png". No event is raised until
                    ' the approve image is tapped.
                    If MainWindow.MultiSelect Then
                        Dim RemoveIndex As Integer = Patient.SelectedItems.FindIndex(Function(p) p = sender.Tag)
                        Dim bi As New BitmapImage
                        If RemoveIndex = -1 Then
                            Patient.SelectedItems.Add(CStr(sender.Tag))
                            bi = LoadBitmap("+.png", True)
                        Else
                            Patient.SelectedItems.RemoveAt(RemoveIndex)
                            bi = LoadBitmap("-.png", True)
                        End If
                        sender.Source = bi
                    Else
                        ' Single-select adds the index and approves at once. Once LastClick is
                        ' set, later taps still append indices but raise nothing.
                        Patient.SelectedItems.Add(CStr(sender.Tag))
                        If Not LastClick Then
                            LastClick = True
                            RaiseEvent ApproveDown_Patient(Patient)
                        End If
                    End If
                Else
                    ' The approve image sends whatever SelectedItems holds, which is empty when no
                    ' visit buttons were shown.
                    If Not LastClick Then
                        LastClick = True
                        RaiseEvent ApproveDown_Patient(Patient)
                    End If
                End If
            Else
                ' The hint grid is made visible on every tap in the flight path, even after the
                ' first approval has already been sent.
                Brirezo.MainWindow.HintGrid.Visibility = Visibility.Visible
                If Not LastClick Then
                    LastClick = True
                    RaiseEvent ApproveDown(Travel)
                End If
            End If
        Catch ex As Exception
            Brirezo.MainWindow.MsgShow(ex.ToString, True, MsgBoxStyle.Exclamation, "", 0)
        End Try
    End Sub
End Class
End Namespace
