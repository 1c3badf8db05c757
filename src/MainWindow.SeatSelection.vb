' Partial MainWindow code that carries the booking flow on from seat selection: it stores the
' chosen seats on the current travel, then by application type opens a passenger-data page, starts
' an online reservation on a worker thread, opens a MelliCode input page, or opens a full-name
' page. The full-name handler resumes the same flow once a name comes back. Both handlers share
' theTravel, theTravelCondition and the page fields, and both finish by filling the info panel
' through InfoFill with route, date and ticket lines. The seat handler has to run first, since the
' name handler reads the SelectedSeats it stores.
Imports System.Threading
Imports System.Windows.Media.Animation
Imports PosPrinterClass
Imports System.Data.SqlClient
Imports WpfPageTransitions
Imports System.Drawing.Printing
Imports System.Windows
Imports System.Windows.Controls

Namespace Brirezo
Partial Public Class MainWindow
    Inherits Window

    ''' <summary>
    ''' The travel being booked. The seat handler sets its Count, SelectedSeats, Gender and
    ''' SeatClass, and later pages and the reservation thread read it.
    ''' </summary>
    Dim theTravel As TravelModule.Travel
    Dim thePage As PageNames
    Dim thePageTransition As PageTransition
    ''' <summary>
    ''' The weekday names from Saturday, the first day of the Persian week (TravelCondition.DayofWeek 1).
    ''' </summary>
    Private Shared ReadOnly WeekDays As String() = {"شنبه", "یکشنبه", "دوشنبه", "سه شنبه", "چهارشنبه", "پنجشنبه", "جمعه"}

    Private Enum PageNames
        EnterPassengerDataPage
    End Enum


    ''' <summary>
    ''' Raised by both seat pages with the new seat array. The first element drives gender and
    ''' class, so the array is expected to hold at least one seat.
    ''' </summary>
    Private Sub theSelectPassengerNumberPage_ApproveDown(ByVal theSeats() As TravelModule.Seat) Handles theSelectPassengerNumberPage.ApproveDown, theSelectPassengerNumberPageIxmemex.ApproveDown

        theTravel.Count = theSeats.Count


        ' Earlier selections win at matching indices. With 3 old seats and 2 new ones, the loop
        ' runs n = 0 to 1, so both new slots take the old seat objects.
        If theTravel.SelectedSeats Is Nothing = False Then
            For n = 0 To If(theTravel.SelectedSeats.Length > theSeats.Length, theSeats.Length, theTravel.SelectedSeats.Length) - 1
                theSeats(n) = theTravel.SelectedSeats(n)
            Next
        End If
        theTravel.SelectedSeats = theSeats
        ' Gender and class for the whole booking come from the first seat only, even when it is a
        ' carried-over old seat.
        theTravel.Gender = If(theSeats(0).Gender = TravelModule.Gender.Male, My.MyResources.Resources.SesxMale, My.MyResources.Resources.SexFemale)
        theTravel.SeatClass = theSeats(0).Class

        Dim SeatNums As String = ""
        If AppType = UserType.Paygah Or AppType = UserType.Nemayandegi Then

            Dim Adult = 0, Child = 0, Infant = 0
            RunningComponent = ComponentName.theEnterPassengerDataPagee : CurProccess = CurentProccess.EnterPassengerDate

            ' Buckets passengers by age: up to 1 is an infant and 2 to 4 is a child. Ages 1, 3 and
            ' 30 give Infant 1, Child 1 and Adult 1.
            For n = 0 To theTravel.SelectedSeats.Length - 1

                If theTravel.SelectedSeats(n).Age <= 1 Then
                    Infant += 1
                ElseIf theTravel.SelectedSeats(n).Age <= 4 Then
                    Child += 1
                Else
                    Adult += 1
                End If
            Next


            If theOnlineReserve Then
                HintGrid.Visibility = Windows.Visibility.Visible
                ' These flags are set before the worker starts, so they already hold when
                ' PerformReservation begins on its own thread with theTravel as its argument.
                ThreadActive = True
                da_Finished = False
                ' Invoked directly with no sender or event args, before the reserved handler is
                ' added and the thread is started.
                Call da1_Completed(Nothing, Nothing)
                AddReservedHandler(theTravel)
                Dim theThread As New Thread(AddressOf PerformReservation)
                theThread.Start(theTravel)
                InfoGrid.Visibility = Windows.Visibility.Visible
            Else
                ' Offline path: a fresh page gets the age counts and the travel, and it collects
                ' the passenger details.
                theEnterPassengerDataPage = New EnterPassengerDataPage
                theEnterPassengerDataPage.AdultNum = Adult
                theEnterPassengerDataPage.ChildNum = Child
                theEnterPassengerDataPage.InfantNum = Infant
                theEnterPassengerDataPage.Travel = theTravel
                Transitioner.ShowPage(theEnterPassengerDataPage)
            End If

            ' The adult count always appears, while child and infant parts are added only when
            ' nonzero. For example, 2 adults and 1 infant show adult 2, then infant 1, with no
            ' child part.
            SeatNums &= My.MyResources.Resources.Adult_ & Adult & If(Child > 0, My.MyResources.Resources.Child_ & Child, "") & If(Infant > 0, My.MyResources.Resources.Infant_ & Infant, "") & My.MyResources.Resources.Ticket_____

            Call InfoFill({Visibility.Visible, Visibility.Visible, Visibility.Visible, Visibility.Visible}, {My.MyResources.Resources.Origin & theTravelCondition.OriginName, My.MyResources.Resources.Destin & theTravelCondition.DestinName, My.MyResources.Resources.CCompany & theTravel.Description, SeatNums})
        Else
            ' Only Ixmemex without theResponseUrl skips the name page. FullName is cleared here,
            ' so no name from an earlier booking reaches the summary.
            If AppType = UserType.Ixmemex AndAlso theResponseUrl = False Then
                theTravel.FullName = ""
                If theAskMelliCode Then

                    RunningComponent = ComponentName.TheSelectMelliCodePage : CurProccess = CurentProccess.PassengerMelli
                    theMelliCodePage = New InputPage(False)
                    theMelliCodePage.theInputType = InputPage.InputType.MelliCode
                    theMelliCodePage.LastClick = False
                    ' Up to 10 characters, with MinLength 0, so the field may be left empty.
                    theMelliCodePage.MaxLength = 10
                    theMelliCodePage.MinLength = 0
                    theMelliCodePage.InitialValue = ""
                    theMelliCodePage.Title.Text = My.MyResources.Resources.InputMelliCodeTitle
                    Transitioner.ShowPage(theMelliCodePage)
                Else
                    ' When no MelliCode is asked for, the input page is bypassed and its approve
                    ' handler runs at once with Nothing.
                    Call theMelliCodePage_ApproveDown(Nothing)
                End If
                InfoGrid.Visibility = Windows.Visibility.Visible


                ' Joins seat numbers with the resource comma, so seats 4, 5 and 9 read as 4,
                ' comma, 5, comma, 9 with no trailing separator.
                For n = 0 To theTravel.SelectedSeats.Length - 1

                    If n > 0 Then SeatNums &= My.MyResources.Resources.Comma
                    SeatNums &= theTravel.SelectedSeats(n).SeatNo
                Next

                ' DayofWeek and Month are 1-based, hence the -1 for the name arrays: Month 1 reads
                ' the first month name. The time is zero-padded, so 7:05 shows as "07 : 05".
                Call InfoFill({Visibility.Visible, Visibility.Visible, Visibility.Visible, Visibility.Visible, Visibility.Visible}, {My.MyResources.Resources.Origin & theTravelCondition.OriginName, My.MyResources.Resources.Destin & theTravelCondition.DestinName, WeekDays(theTravelCondition.DayofWeek - 1) & " " & theTravelCondition.Day & " " & DateModule.ArraySadeySmall(theTravelCondition.Month - 1) & My.MyResources.Resources.SaatVorood & theTravel.MoveTime.Hour.ToString("00") & " : " & theTravel.MoveTime.Minute.ToString("00"), theTravel.SelectedSeats.Length & My.MyResources.Resources._____Ticket & If(theTravel.SelectedSeats(0).Gender = TravelModule.Gender.Male, My.MyResources.Resources.MaleFemale(0), My.MyResources.Resources.MaleFemale(1)) & theTravel.FullName, My.MyResources.Resources.CSeats & SeatNums})


            Else
                ' Every other type and response-url case asks for a full name first. The summary
                ' below leaves the name off because none is known yet.
                CurProccess = CurentProccess.PassengerNum
                theFullNamePage = New FullNamePage
                theFullNamePage.Travel = theTravel
                Transitioner.ShowPage(theFullNamePage)
                For n = 0 To theTravel.SelectedSeats.Length - 1

                    If n > 0 Then SeatNums &= My.MyResources.Resources.Comma
                    SeatNums &= theTravel.SelectedSeats(n).SeatNo
                Next

                Call InfoFill({Visibility.Visible, Visibility.Visible, Visibility.Visible, Visibility.Visible, Visibility.Visible}, {My.MyResources.Resources.Origin & theTravelCondition.OriginName, My.MyResources.Resources.Destin & theTravelCondition.DestinName, WeekDays(theTravelCondition.DayofWeek - 1) & " " & theTravelCondition.Day & " " & DateModule.ArraySadeySmall(theTravelCondition.Month - 1) & My.MyResources.Resources.SaatVorood & theTravel.MoveTime.Hour.ToString("00") & " : " & theTravel.MoveTime.Minute.ToString("00"), theTravel.SelectedSeats.Length & My.MyResources.Resources._____Ticket & If(theTravel.SelectedSeats(0).Gender = TravelModule.Gender.Male, My.MyResources.Resources.MaleFemale(0), My.MyResources.Resources.MaleFemale(1)), My.MyResources.Resources.CSeats & SeatNums})

            End If

        End If
        ' Reached by every branch, so the info panel is shown whichever page was opened.
        InfoGrid.Visibility = Windows.Visibility.Visible

    End Sub


    ''' <summary>
    ''' Continues the flow from the full-name page. A Nothing name keeps the process at PassengerNum
    ''' and shows a caution message without changing the travel.
    ''' </summary>
    Private Sub theFullNamePage_ApproveDown(ByVal FullName As String) Handles theFullNamePage.ApproveDown
        If FullName Is Nothing = True Then
            CurProccess = CurentProccess.PassengerNum
            Call MsgShow(My.MyResources.Resources.LName_is_Null, True, MsgBoxStyle.Exclamation, My.MyResources.Resources.MsgCaution, 0)
            Exit Sub
        End If

        theTravel.FullName = FullName

        If theAskMelliCode Then
            ' Online apps collect the MelliCode through the passenger-data page in MelliCodeOnly
            ' mode. Every seat counts as an adult there, since no ages are split out in this path.
            If AppType = UserType.Online Then
                RunningComponent = ComponentName.theEnterPassengerDataPagee : CurProccess = CurentProccess.EnterPassengerDate
                theEnterPassengerDataPage = New EnterPassengerDataPage
                theEnterPassengerDataPage.AdultNum = theTravel.SelectedSeats.Length
                theEnterPassengerDataPage.ChildNum = 0
                theEnterPassengerDataPage.InfantNum = 0
                theEnterPassengerDataPage.Travel = theTravel
                theEnterPassengerDataPage.MelliCodeOnly = True
                Transitioner.ShowPage(theEnterPassengerDataPage)
            Else
                RunningComponent = ComponentName.TheSelectMelliCodePage : CurProccess = CurentProccess.PassengerMelli

                theMelliCodePage = New InputPage(False)
                theMelliCodePage.theInputType = InputPage.InputType.MelliCode
                theMelliCodePage.LastClick = False
                theMelliCodePage.MaxLength = 10
                theMelliCodePage.MinLength = 0
                theMelliCodePage.InitialValue = ""
                theMelliCodePage.Title.Text = My.MyResources.Resources.InputMelliCodeTitle
                Transitioner.ShowPage(theMelliCodePage)
            End If
        Else
            ' Same bypass as in the seat handler: with no MelliCode asked for, the MelliCode
            ' handler runs directly with Nothing.
            Call theMelliCodePage_ApproveDown(Nothing)
        End If
        InfoGrid.Visibility = Windows.Visibility.Visible

        Dim SeatNums As String = ""

        For n = 0 To theTravel.SelectedSeats.Length - 1

            If n > 0 Then SeatNums &= My.MyResources.Resources.Comma
            SeatNums &= theTravel.SelectedSeats(n).SeatNo
        Next

        ' Rebuilds the five-line summary, now appending the approved FullName after the ticket
        ' count and gender text.
        Call InfoFill({Visibility.Visible, Visibility.Visible, Visibility.Visible, Visibility.Visible, Visibility.Visible}, {My.MyResources.Resources.Origin & theTravelCondition.OriginName, My.MyResources.Resources.Destin & theTravelCondition.DestinName, WeekDays(theTravelCondition.DayofWeek - 1) & " " & theTravelCondition.Day & " " & DateModule.ArraySadeySmall(theTravelCondition.Month - 1) & My.MyResources.Resources.SaatVorood & theTravel.MoveTime.Hour.ToString("00") & " : " & theTravel.MoveTime.Minute.ToString("00"), theTravel.SelectedSeats.Length & My.MyResources.Resources._____Ticket & If(theTravel.SelectedSeats(0).Gender = TravelModule.Gender.Male, My.MyResources.Resources.MaleFemale(0), My.MyResources.Resources.MaleFemale(1)) & FullName, My.MyResources.Resources.CSeats & SeatNums})
    End Sub
End Class
End Namespace
