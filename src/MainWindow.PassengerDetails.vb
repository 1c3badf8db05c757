' Handles the approve events of the national-code, phone and passenger-data pages in the kiosk's
' booking flow. Each handler checks the input, stores it on the shared theTravel or Patient, and
' moves the Transitioner to the next page. A valid national code, or a Demo kiosk's passenger
' data, leads to a newly built phone InputPage. A valid phone leads to AcceptPricePage, or, for
' Internet reservations, to a background ticket lookup; other passenger data starts
' PerformReservation on its own thread. Handlers that show a new page set RunningComponent and
' CurProccess together, most forward steps refill InfoGrid with a trip summary, and rejected input
' plays a hand hint just below the active text box.
Imports System.Threading
Imports System.Windows
Imports System.Windows.Controls
Imports WpfPageTransitions

Namespace Brirezo
Partial Public Class MainWindow
    Inherits Window

    Dim CurrentStep As EnumSteps
    Dim CurrentTravel As Travel
    Dim CurrentPatient As Patient
    Dim CurrentTravelCondition As TravelCondition

    Private Enum EnumSteps
        AddPhone
    End Enum

    ''' <summary>
    ''' Accepts the code only at exactly the page's MaxLength, so a shorter or longer entry falls
    ''' through to the hint instead of advancing.
    ''' </summary>
    Private Sub theMelliCodePage_ApproveDown(ByVal MelliCode As String) Handles theMelliCodePage.ApproveDown
        ' A code of Nothing (no national code asked for) goes straight to the next step; OrElse
        ' short-circuits, so the length is only checked for a typed code.
        If MelliCode Is Nothing OrElse MelliCode.Length = theMelliCodePage.MaxLength Then
            theTravel.MelliCode = MelliCode
            RunningComponent = ComponentName.theSelectPhonePage : CurProccess = CurentProccess.PassengerPhone
            ' A new phone page is built on every pass. Its MaxLength of 11 is the exact length
            ' that thePhonePage_ApproveDown requires, so only 11-character numbers get past that
            ' handler.
            thePhonePage = New InputPage(False)
            thePhonePage.theInputType = InputPage.InputType.Phone
            thePhonePage.LastClick = False
            thePhonePage.MaxLength = 11
            thePhonePage.MinLength = 2
            thePhonePage.InitialValue = "021"
            thePhonePage.Title.Text = "اکنون شماره تلفی همراه خود را وارد نمایید:"
            Transitioner.ShowPage(thePhonePage)
            InfoGrid.Visibility = Visibility.Visible
            ' Joins the seat numbers with dashes and no trailing separator: seats 3, 4 and 7 give
            ' "3-4-7", and an empty seat array gives "".
            Dim SeatNos As String = ""
            For i As Integer = 0 To theTravel.SelectedSeats.Length - 1
                If i > 0 Then
                    SeatNos += "-"
                End If
                SeatNos += theTravel.SelectedSeats(i).SeatNo
            Next

            ' Five summary lines: origin, destination, weekday, day, month name and departure
            ' time, seat count with a title, and seat numbers. DayofWeek and Month are 1-based and
            ' are shifted down for the lookup arrays. A 7:05 departure shows as "07:05". The title
            ' comes from the first seat's gender alone, so SelectedSeats needs at least one entry
            ' here.
            InfoFill(New Visibility() {Visibility.Visible, Visibility.Visible, Visibility.Visible, Visibility.Visible, Visibility.Visible}, _
                                 {"مبدا: " & theTravelCondition.OriginName, _
                                  "مقصد :" & theTravelCondition.DestinName, _
                                  WeekDays(theTravelCondition.DayofWeek - 1) & " - " & theTravelCondition.Day & " - " & DateModule.ArraySadeySmall(theTravelCondition.Month - 1) & "   " & theTravel.MoveTime.Hour.ToString("00") & ":" & theTravel.MoveTime.Minute.ToString("00"), _
                                  theTravel.SelectedSeats.Length.ToString & " صندلی " & If(theTravel.SelectedSeats(0).Gender = Gender.Male, "آقای ", "خانم ") & theTravel.FullName, _
                                  "شماره صندلی :" & SeatNos})
        Else
            ' Centers the hand horizontally and puts its top just under the input box, from the
            ' box's top margin plus the grid's top margin plus the box height.
            HintPlay(HintIma_Hand, CInt((ScreenWidth / 2) - (HintIma_Hand.Width / 2)), CInt(theMelliCodePage.TxtInput.Margin.Top + theMelliCodePage.MainGrid.Margin.Top + theMelliCodePage.TxtInput.Height), 3, 0, -25, 0.25, Canvas.TopProperty, True, Nothing, 1)
        End If

    End Sub
    Private Sub thePhonePage_ApproveDown(ByVal Phone As String) Handles thePhonePage.ApproveDown
        ' Only the exact MaxLength passes, so the page's MinLength of 2 does not make shorter
        ' numbers acceptable here.
        If Phone.Length = thePhonePage.MaxLength Then
            ' Clinic kiosks put the number on Patient and go straight to the price page with
            ' Patient instead of Travel. The return and reset buttons are also shown.
            If KioskConfig.KioskKind = KioskKinds.Clinic Then
                Patient.Mobile = Phone
                ReturnIma.Visibility = Visibility.Visible
                ResetIma.Visibility = Visibility.Visible
                RunningComponent = ComponentName.thePrepayScreenPage : CurProccess = CurentProccess.WaitForPrice
                theAcceptPricePage = New AcceptPricePage
                theAcceptPricePage.Patient = Patient
                theAcceptPricePage.TravelCondition = theTravelCondition
                theAcceptPricePage.LastClick = False
                Transitioner.ShowPage(theAcceptPricePage)
            Else
                theTravel.Mobile = Phone
                ' Internet reservations do not show a page here. The hint grid starts, and the
                ' ticket details are fetched on a worker thread.
                If theTravel.ReserveType = ReserveType.Internet Then
                    HintGrid.Visibility = Visibility.Visible
                    ThreadActive = True
                    da_Finished = False
                    ' da1_Completed is called directly with empty arguments, the same way as in
                    ' the reservation branch below.
                    da1_Completed(Nothing, Nothing)
                    ' The handler is attached before the thread starts, so a
                    ' TicketPrintDataRecieve raised by the worker is not missed.
                    AddHandler ValnelorModule.TicketPrintDataRecieve, AddressOf TicketDataRecieved
                    Dim TheTh As New Thread(AddressOf ValnelorModule.GetTicketInfo)
                    ' The worker gets theTravel as its argument. Exceptions on that thread are
                    ' not caught by any Try in this class.
                    TheTh.Start(theTravel)
                Else
                    ' Other reservation types go on to the price page for theTravel and show the
                    ' same five-line summary as the national-code step.
                    RunningComponent = ComponentName.thePrepayScreenPage : CurProccess = CurentProccess.WaitForPrice
                    theAcceptPricePage = New AcceptPricePage
                    theAcceptPricePage.Travel = theTravel
                    theAcceptPricePage.TravelCondition = theTravelCondition
                    theAcceptPricePage.LastClick = False
                    Transitioner.ShowPage(theAcceptPricePage)
                    InfoGrid.Visibility = Visibility.Visible
                    Dim SeatNos As String = ""
                    For i As Integer = 0 To theTravel.SelectedSeats.Length - 1
                        If i > 0 Then
                            SeatNos += "-"
                        End If
                        SeatNos += theTravel.SelectedSeats(i).SeatNo
                    Next

                    InfoFill(New Visibility() {Visibility.Visible, Visibility.Visible, Visibility.Visible, Visibility.Visible, Visibility.Visible}, _
                                         {"مبدا: " & theTravelCondition.OriginName, _
                                          "مقصد :" & theTravelCondition.DestinName, _
                                          WeekDays(theTravelCondition.DayofWeek - 1) & " - " & theTravelCondition.Day & " - " & DateModule.ArraySadeySmall(theTravelCondition.Month - 1) & "   " & theTravel.MoveTime.Hour.ToString("00") & ":" & theTravel.MoveTime.Minute.ToString("00"), _
                                      theTravel.SelectedSeats.Length.ToString & " صندلی " & If(theTravel.SelectedSeats(0).Gender = Gender.Male, "آقای ", "خانم ") & theTravel.FullName, _
                                          "شماره صندلی :" & SeatNos})
                End If

            End If

        Else
            HintPlay(HintIma_Hand, CInt((ScreenWidth / 2) - (HintIma_Hand.Width / 2)), CInt(thePhonePage.TxtInput.Margin.Top + thePhonePage.MainGrid.Margin.Top + thePhonePage.TxtInput.Height), 3, 0, -25, 0.25, Canvas.TopProperty, True, Nothing, 1)
        End If
    End Sub
    Private Sub theEnterPassengerDataPage_ApproveDown(ByVal Travel As Travel) Handles theEnterPassengerDataPage.ApproveDown
        Try

            ' Demo kiosks skip reservation. Only MelliCode is taken from the page's Travel, and
            ' the summary still uses theTravel.
            If KioskConfig.KioskKind = KioskKinds.Demo Then
                theTravel.MelliCode = Travel.MelliCode
                RunningComponent = ComponentName.theSelectPhonePage : CurProccess = CurentProccess.PassengerPhone
                thePhonePage = New InputPage(False)
                thePhonePage.theInputType = InputPage.InputType.Phone
                thePhonePage.LastClick = False
                thePhonePage.MaxLength = 11
                thePhonePage.MinLength = 2
                thePhonePage.InitialValue = "021"
                thePhonePage.Title.Text = "اکنون شماره تلفی همراه خود را وارد نمایید:"
                Transitioner.ShowPage(thePhonePage)
                InfoGrid.Visibility = Visibility.Visible
                Dim SeatNos As String = ""
                For i As Integer = 0 To theTravel.SelectedSeats.Length - 1
                    If i > 0 Then
                        SeatNos += "-"
                    End If
                    SeatNos += theTravel.SelectedSeats(i).SeatNo
                Next

                InfoFill(New Visibility() {Visibility.Visible, Visibility.Visible, Visibility.Visible, Visibility.Visible, Visibility.Visible}, _
                                     {"مبدا: " & theTravelCondition.OriginName, _
                                      "مقصد :" & theTravelCondition.DestinName, _
                                      WeekDays(theTravelCondition.DayofWeek - 1) & " - " & theTravelCondition.Day & " - " & DateModule.ArraySadeySmall(theTravelCondition.Month - 1) & "   " & theTravel.MoveTime.Hour.ToString("00") & ":" & theTravel.MoveTime.Minute.ToString("00"), _
                                      theTravel.SelectedSeats.Length.ToString & " صندلی " & If(theTravel.SelectedSeats(0).Gender = Gender.Male, "آقای ", "خانم ") & theTravel.FullName, _
                                      "شماره صندلی :" & SeatNos})

            ElseIf Travel.MoveCode = 0 Then
                ' A MoveCode of 0 is rejected. The hint points below the page's active text box,
                ' and LastClick is set back to False on the page that stays shown.
                HintPlay(HintIma_Hand, CInt((ScreenWidth / 2) - (HintIma_Hand.Width / 2)), CInt(theEnterPassengerDataPage.ActiveTxt.Margin.Top + theEnterPassengerDataPage.MainGrid.Margin.Top + theEnterPassengerDataPage.ActiveTxt.Height), 3, 0, -25, 0.25, Canvas.TopProperty, True, Nothing, 1)
                theEnterPassengerDataPage.LastClick = False
            Else

                ' This starts the same hint sequence as the Internet phone branch.
                HintGrid.Visibility = Visibility.Visible
                ThreadActive = True
                da_Finished = False
                da1_Completed(Nothing, Nothing)
                ' theTravel is replaced before the summary below reads Description, so it
                ' shows the new travel's company.
                theTravel = Travel
                ' The reserved handler is registered before PerformReservation starts, so
                ' completion from that thread can reach it. The summary below is built while that
                ' thread may still be running.
                AddReservedHandler(Travel)
                Dim TheTh As New Thread(AddressOf PerformReservation)
                TheTh.Start(Travel)

                InfoGrid.Visibility = Visibility.Visible
                Dim SeatNos As String = ""

                ' Counts passengers by age band for the summary instead of listing seat numbers.
                Dim PassAmount As Integer = 0
                Dim ChildrenAmount As Integer = 0
                Dim InfantAmount As Integer = 0
                For i As Integer = 0 To Travel.SelectedSeats.Length - 1

                    ' Age 1 or below counts as an infant, 2 to 4 as a child, and above 4 as an
                    ' adult. Ages 30, 3 and 1 give one of each.
                    If Travel.SelectedSeats(i).Age <= 1 Then
                        InfantAmount += 1

                    ElseIf Travel.SelectedSeats(i).Age <= 4 Then
                        ChildrenAmount += 1
                    Else

                        PassAmount += 1

                    End If

                Next
                ' SeatNos is still empty, so the text starts with a space. The child and infant
                ' parts appear only when their counts are non-zero, but the adult count always
                ' appears, even when it is 0.
                SeatNos = SeatNos & " (بزرگسال " & PassAmount & If(ChildrenAmount > 0, " + کودک " & ChildrenAmount, "") & If(InfantAmount > 0, " + نوزاد " & InfantAmount, "") & ")"


                ' Four lines this time, with the company in place of the date and seat lines.
                InfoFill(New Visibility() {Visibility.Visible, Visibility.Visible, Visibility.Visible, Visibility.Visible}, _
                      {"مبدا: " & theTravelCondition.OriginName, _
                       "مقصد :" & theTravelCondition.DestinName, _
                       "شرکت " & theTravel.Description, _
                       SeatNos})
            End If
        Catch ex As Exception
            ' Shows the message with the error's line. This covers only failures raised on
            ' this thread, not inside the reservation thread.
            MsgShow("خطائی رخ داده است" & vbCrLf & ex.Message, True, MsgBoxStyle.Exclamation, "", ErrorLogger.GetErrorLine(ex, 0, ""))

        End Try

    End Sub

End Class
End Namespace
