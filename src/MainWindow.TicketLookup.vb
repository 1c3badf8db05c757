' Handles confirmation on the ticket-number entry page and starts the matching lookup. An entry
' that is long enough is stored on the travel chosen in the menu. An SMS reservation query or an
' internet ticket query then runs on a new thread, with TicketDataRecieved subscribed to receive
' the result. For internet tickets, the settings can route to a mobile-number page instead. A
' too-short entry replays the hand hint.
#Region "Imports"

Imports System
Imports System.Windows
Imports System.Windows.Threading
Imports System.Windows.Controls
Imports System.Threading
Imports System.Windows.Controls.Image
Imports System.Windows.Interop
Imports System.IO.Ports
Imports System.Windows.Media.Animation
Imports Brirezo.Classes
Imports System.Security.Permissions
Imports System.Security
Imports System.Drawing.Printing
Imports PcPosClassLibrary

#End Region

Namespace Brirezo
Partial Public Class MainWindow : Inherits Window

#Region "Variables"
    Private theSelectedTab As MainWindow.TabNames
    Private myPageTransition As WpfPageTransitions.PageTransition
    Dim _theTravel As TravelModule.Travel

    Enum TabNames
        Mobile
    End Enum
#End Region

    Private Sub theTicketNoPage_ApproveDown(ByVal InputValue As String) Handles theTicketNoPage.ApproveDown

        Dim Intlength As Integer = InputValue.Length
        ' The travel looked up is what the menu chose: the company's token and the kind of number
        ' (SMS reservation or internet ticket) it asked for.
        theTravel = ReservationCondition

        ' The threshold is MinMaxLength when it is set and MaxLength otherwise; with MinMaxLength
        ' unset and MaxLength 10, a 9-character entry goes to the hint branch below.
        If Intlength >= If(theTicketNoPage.MinMaxLength <> Nothing, theTicketNoPage.MinMaxLength, theTicketNoPage.MaxLength) Then
            ReturnIma.Visibility = Windows.Visibility.Visible
            If theTravel.ReserveType = TravelModule.ReserveType.SMS Then
                theTravel.ReserveNo = InputValue
                ' Visibility value 0 is Visible in WPF.
                HintGrid.Visibility = 0
                ThreadActive = True
                da_Finished = False
                da1_Completed(Nothing, Nothing)
                ' The handler is attached before the thread starts, so a quick reply from the
                ' worker is not missed.
                AddHandler ValnelorModule.SMSTicketDataRecieve, AddressOf TicketDataRecieved
                Dim th1 As New Thread(AddressOf ValnelorModule.GetSMSReserveInfo)
                ' The worker gets the whole travel object, which carries the reservation number
                ' just stored.
                th1.Start(theTravel)
            ElseIf theTravel.ReserveType = TravelModule.ReserveType.Internet Then

                theTravel.TicketNo = InputValue

                If gSettings.AskMobile Then
                    theSelectedTab = MainWindow.TabNames.Mobile
                    ' The phone page accepts 2 to 11 characters and is shown in place of the
                    ' lookup, so no query thread starts in this branch.
                    thePhonePage = New InputPage(0)
                    thePhonePage.theInputType = InputPage.InputType.Phone
                    thePhonePage.LastClick = False
                    thePhonePage.InitialValue = If(theTravel.Mobile Is Nothing, "", theTravel.Mobile)
                    thePhonePage.MaxLength = 11
                    thePhonePage.MinLength = 2

                    thePhonePage.InitialValue = ""
                    thePhonePage.Title.Text = "شماره همراه خود را مجددا وارد نمائید:"
                    Transitioner.ShowPage(thePhonePage)
                Else
                    ' When no mobile is asked for, the mobile is cleared before the ticket query
                    ' is sent.
                    theTravel.Mobile = ""
                    HintGrid.Visibility = 0
                    ThreadActive = True
                    da_Finished = False
                    da1_Completed(Nothing, Nothing)
                    AddHandler ValnelorModule.TicketPrintDataRecieve, AddressOf TicketDataRecieved
                    Dim th2 As New Thread(AddressOf ValnelorModule.GetTicketInfo)
                    th2.Start(theTravel)
                End If
            End If

        Else
            theTicketNoPage.LastClick = False
            ' Places the hand hint centred horizontally and just under the input box vertically,
            ' by adding the box's and grid's top margins to the box height.
            HintPlay(HintIma_Hand, CInt(ScreenWidth / 2 - HintIma_Hand.Width / 2), CInt(theTicketNoPage.TxtInput.Margin.Top + theTicketNoPage.MainGrid.Margin.Top + theTicketNoPage.TxtInput.Height), 3, 0, -25, 0.25, System.Windows.Controls.Canvas.TopProperty, True, Nothing, 1)

        End If


    End Sub

End Class
End Namespace
