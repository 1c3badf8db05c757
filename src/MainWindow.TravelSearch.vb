' Runs a kiosk window's travel search from origin to destination, then date, then trip, then the
' seat or passenger-count step. Two read-only properties choose the origin and destination
' terminal lists by the provider that Setting.Business names. The terminal-page handler uses them
' to turn a chosen terminal id into a city name. The search moves between pages in
' theTravelCondition, which each handler fills and hands to the next page before showing it
' through Transitioner. Each step also creates fresh page instances and refreshes the info grid
' with the choices made so far.
#Region "Imports"

Imports System.Security.Cryptography
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Threading
Imports Newtonsoft.Json
Imports pec.pcpos
Imports ThoughtWorks.QRCode.Codec
Imports ThoughtWorks.QRCode.Codec.Data
Imports System.Drawing.Imaging
Imports OnBarcode.Barcode.BarcodeScanner
Imports System.Data.OleDb
Imports System.ServiceModel

#End Region

Namespace Brirezo
Partial Public Class MainWindow
    Inherits Window

    Private PageIndex As PageIndexEnum
    Private theTransitionPresenter As WpfPageTransitions.PageTransition
    ''' <summary>
    ''' Holds the search as it moves across pages: origin and destination ids and names from the
    ''' terminal handler, then the date fields that the date page returns.
    ''' </summary>
    Private theTravelCondition As TravelModule.TravelCondition

    ''' <summary>
    ''' The origins that the terminal page's provider (Setting.Business) last read; each module keeps them
    ''' under its own name.
    ''' </summary>
    Private ReadOnly Property terminals As TravelModule.Terminal()
        Get
            ' Any business not listed falls to the Valnelor globals; Brirezo724 uses its city list
            ' as origins.
            Select Case Setting.Business
                Case eBusiness.Nira : Return MySetting.OriginList
                Case eBusiness.MagicalTech, eBusiness.Fadak : Return Config.appconfig.TERMINALS
                Case eBusiness.Brirezo724 : Return TravelModule.Cities
                Case Else : Return ValnelorGlobals.Terminals
            End Select
        End Get
    End Property

    ''' <summary>
    ''' The destinations of the chosen origin, as the terminal page's provider last read them.
    ''' </summary>
    Private ReadOnly Property destinationTerminals As TravelModule.Terminal()
        Get
            ' For Brirezo724, ValnelorGlobals.Terminals serves as the destinations, while the same
            ' list serves as the origins for every business that reaches the Else of terminals.
            Select Case Setting.Business
                Case eBusiness.Nira : Return MySetting.DestinationList
                Case eBusiness.MagicalTech, eBusiness.Fadak : Return Config.appconfig.DESTINATIONTERMINALS
                Case eBusiness.Brirezo724 : Return ValnelorGlobals.Terminals
                Case Else : Return ValnelorGlobals.DestinTerminals
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Has a single member, so PageIndex can hold no other page.
    ''' </summary>
    Private Enum PageIndexEnum
        SelectTerminalPage
    End Enum

    ''' <summary>
    ''' Ori_Des False means the terminal page has just returned an origin and True means a
    ''' destination; in both cases mainData is the chosen terminal id.
    ''' </summary>
    Private Sub theSelectTerminalPage_ApproveDown(mainData As String,
                                                  Ori_Des As Boolean) Handles theSelectTerminalPage.ApproveDown


        ' Shown by default; each origin branch that succeeds hides it again just before it opens
        ' the destination page.
        ReturnIma.Visibility = Visibility.Visible

        ' All four travel types repeat the same origin steps; only Flight does more when its list
        ' is empty.
        If Ori_Des = False Then
            If KioskConfig.TravelType = TravelEnum.Flight Then
                If terminals Is Nothing OrElse terminals.Length = 0 Then
                    ' A single company that carries a non-empty Error is read as a service failure
                    ' and its message is shown; any other result gets the generic no-terminals
                    ' message.
                    Companies = ValnelorModule.GetCompanies()
                    If Companies IsNot Nothing AndAlso Companies.Length = 1 AndAlso Companies(0).Error IsNot Nothing AndAlso Companies(0).Error <> "" Then
                        Me.MsgShow(Companies(0).Error, True, MsgBoxStyle.Exclamation, "خطا", 0)
                    Else
                        Me.MsgShow("اطلاعات پایانه ها موجود نمیباشد ، لطفا دقایقی دیگر مجددا امتحان نمائید", True, MsgBoxStyle.Exclamation, "خطا", 0)

                    End If
                    ' Asks for destinations with an empty origin id; the result is not read here.
                    ValnelorModule.GetDestinationTerminal("")
                Else
                    Me.theTravelCondition.Origin = mainData
                    ' FindIndex gives -1 when no terminal has the id, so the name falls back to
                    ' empty instead of indexing out of range; with ids {A, B} and mainData B, i is
                    ' 1 and the Persian city name of B is taken.
                    Dim i = terminals.ToList.FindIndex(Function(t) t.TerminalId = Me.theTravelCondition.Origin)
                    Me.theTravelCondition.OriginName = If(i > -1, terminals(i).CityName_Fa, "")

                    ' The pages are created fresh. The new terminal page is then put into
                    ' destination mode and given the shared condition, so its next ApproveDown
                    ' arrives in the Else branch below.
                    Me.theRecipePage = New RecipePage()
                    Me.theSelectDatePage = New SelectDatePage()
                    Me.theSelectTerminalPage = New SelectTerminalPage()
                    RunningComponent = ComponentName.theSelectTerminalPage : CurProccess = CurentProccess.HintSelectPassengerTicket
                    Me.theSelectTerminalPage.Ori_Des = True
                    Me.theSelectTerminalPage._TravelCondition = Me.theTravelCondition
                    ReturnIma.Visibility = Visibility.Hidden
                    Me.Transitioner.ShowPage(Me.theSelectTerminalPage)
                End If

            ElseIf KioskConfig.TravelType = TravelEnum.Train Then
                If terminals Is Nothing OrElse terminals.Length = 0 Then
                    Me.MsgShow("اطلاعات پایانه ها موجود نمیباشد ، لطفا دقایقی دیگر مجددا امتحان نمائید", True, MsgBoxStyle.Exclamation, "خطا", 0)
                Else
                    Me.theTravelCondition.Origin = mainData
                    Dim i = terminals.ToList.FindIndex(Function(t) t.TerminalId = Me.theTravelCondition.Origin)
                    Me.theTravelCondition.OriginName = If(i > -1, terminals(i).CityName_Fa, "")

                    Me.theRecipePage = New RecipePage()
                    Me.theSelectDatePage = New SelectDatePage()
                    Me.theSelectTerminalPage = New SelectTerminalPage()
                    RunningComponent = ComponentName.theSelectTerminalPage : CurProccess = CurentProccess.HintSelectPassengerTicket
                    Me.theSelectTerminalPage.Ori_Des = True
                    Me.theSelectTerminalPage._TravelCondition = Me.theTravelCondition
                    ReturnIma.Visibility = Visibility.Hidden
                    Me.Transitioner.ShowPage(Me.theSelectTerminalPage)
                End If

            ElseIf KioskConfig.TravelType = TravelEnum.Bus Then
                If terminals Is Nothing OrElse terminals.Length = 0 Then
                    Me.MsgShow("اطلاعات پایانه ها موجود نمیباشد ، لطفا دقایقی دیگر مجددا امتحان نمائید", True, MsgBoxStyle.Exclamation, "خطا", 0)
                Else
                    Me.theTravelCondition.Origin = mainData
                    Dim i = terminals.ToList.FindIndex(Function(t) t.TerminalId = Me.theTravelCondition.Origin)
                    Me.theTravelCondition.OriginName = If(i > -1, terminals(i).CityName_Fa, "")

                    Me.theRecipePage = New RecipePage()
                    Me.theSelectDatePage = New SelectDatePage()
                    Me.theSelectTerminalPage = New SelectTerminalPage()
                    RunningComponent = ComponentName.theSelectTerminalPage : CurProccess = CurentProccess.HintSelectPassengerTicket
                    Me.theSelectTerminalPage.Ori_Des = True
                    Me.theSelectTerminalPage._TravelCondition = Me.theTravelCondition
                    ReturnIma.Visibility = Visibility.Hidden
                    Me.Transitioner.ShowPage(Me.theSelectTerminalPage)
                End If

            ElseIf KioskConfig.TravelType = TravelEnum.SHIP Or KioskConfig.TravelType = TravelEnum.BOAT Then
                If terminals Is Nothing OrElse terminals.Length = 0 Then
                    Me.MsgShow("اطلاعات پایانه ها موجود نمیباشد ، لطفا دقایقی دیگر مجددا امتحان نمائید", True, MsgBoxStyle.Exclamation, "خطا", 0)
                Else
                    Me.theTravelCondition.Origin = mainData
                    Dim i = terminals.ToList.FindIndex(Function(t) t.TerminalId = Me.theTravelCondition.Origin)
                    Me.theTravelCondition.OriginName = If(i > -1, terminals(i).CityName_Fa, "")
                    Me.theRecipePage = New RecipePage()
                    Me.theSelectDatePage = New SelectDatePage()
                    Me.theSelectTerminalPage = New SelectTerminalPage()
                    RunningComponent = ComponentName.theSelectTerminalPage : CurProccess = CurentProccess.HintSelectPassengerTicket
                    Me.theSelectTerminalPage.Ori_Des = True
                    Me.theSelectTerminalPage._TravelCondition = Me.theTravelCondition
                    ReturnIma.Visibility = Visibility.Hidden
                    Me.Transitioner.ShowPage(Me.theSelectTerminalPage)
                End If

            End If

            ' Runs after any branch, including the empty-list error paths, and then shows whatever
            ' OriginName the condition already holds.
            Me.InfoFill({Visibility.Visible}, {"شهر مبدا : " & Me.theTravelCondition.OriginName})
            InfoGrid.Visibility = Visibility.Visible

        Else

            Me.theRecipePage = New RecipePage()
            Me.theSelectTerminalPage = New SelectTerminalPage()
            ' If the destination list is Nothing, ToList throws. The catch shows the exception
            ' text, and flow still goes on to the next page with DestinName left as it was.
            Try
                Me.theTravelCondition.Destin = mainData

                Dim i As Integer
                If KioskConfig.TravelType = TravelEnum.Train Then
                    i = destinationTerminals.ToList().FindIndex(Function(t) t.TerminalId = Me.theTravelCondition.Destin)
                Else
                    i = destinationTerminals.ToList().FindIndex(Function(t) t.TerminalId = Me.theTravelCondition.Destin)
                End If
                Me.theTravelCondition.DestinName = If(i > -1, destinationTerminals(i).CityName_Fa, "")

            Catch ex As Exception
                MsgShow("خطا" & ex.ToString, True, MsgBoxStyle.Exclamation, "", ErrorLogger.GetErrorLine(ex, 0, ""))
            End Try

            ' Sea trips go straight to the trip list with the condition; every other type picks a
            ' date first.
            If KioskConfig.TravelType = TravelEnum.SHIP Or KioskConfig.TravelType = TravelEnum.BOAT Then
                RunningComponent = ComponentName.theSelectTravelPage : CurProccess = CurentProccess.HintSelectPassengerTicket
                Me.theSelectTravelPage = New SelectTravelPage()
                Me.theSelectTravelPage.TravelCondition = Me.theTravelCondition
                Me.Transitioner.ShowPage(Me.theSelectTravelPage)
            Else
                RunningComponent = ComponentName.SelectDatePage : CurProccess = CurentProccess.HintSelectPassengerTicket
                Me.theSelectDatePage = New SelectDatePage()
                ' The date page receives the shared condition, and it comes back filled through
                ' theApproveDatePage_ApproveTo.
                Me.theSelectDatePage.theTravelCondithion = Me.theTravelCondition
                Me.Transitioner.ShowPage(Me.theSelectDatePage)

            End If

            InfoGrid.Visibility = Visibility.Visible
            ' Fills the five info slots: origin and destination shown, the other three hidden and
            ' blanked.
            Me.InfoFill({Visibility.Visible, Visibility.Visible, Visibility.Hidden, Visibility.Hidden, Visibility.Hidden}, {"شهر مبدا : " & Me.theTravelCondition.OriginName, "شهر مقصد : " & Me.theTravelCondition.DestinName, "", "", ""})


        End If
    End Sub
    ''' <summary>
    ''' The date page hands back the condition with its date set. It replaces the field so the info
    ''' line and the trip page both read the chosen date.
    ''' </summary>
    Private Sub theApproveDatePage_ApproveTo(theTravelCondition As TravelModule.TravelCondition) Handles theSelectDatePage.ApproveDown
        Me.theTravelCondition = theTravelCondition
        Me.theRecipePage = New RecipePage()
        Me.theSelectDatePage = New SelectDatePage()
        Me.theSelectTravelPage = New SelectTravelPage
        Me.theSelectTerminalPage = New SelectTerminalPage()

        ' Only the trip page is shown next; the other pages are recreated so that going back finds
        ' them empty.
        RunningComponent = ComponentName.theSelectTravelPage : CurProccess = CurentProccess.HintSelectPassengerTicket
        Me.theSelectTravelPage.TravelCondition = theTravelCondition
        Me.Transitioner.ShowPage(Me.theSelectTravelPage)
        InfoGrid.Visibility = Visibility.Visible
        ' DayofWeek and Month are used 1-based. DayofWeek 1 reads WeekDays(0) and Month 1 reads
        ' ArraySadeySmall(0), so a zero in either would index -1 and throw. The third slot joins
        ' day name, day number and month name.
        Me.InfoFill({Visibility.Visible, Visibility.Visible, Visibility.Visible, Visibility.Hidden, Visibility.Hidden}, {"شهر مبدا : " & Me.theTravelCondition.OriginName, "شهر مقصد : " & Me.theTravelCondition.DestinName, WeekDays(Me.theTravelCondition.DayofWeek - 1) & Me.theTravelCondition.Day & DateModule.ArraySadeySmall(Me.theTravelCondition.Month - 1), "", ""})


    End Sub

    ''' <summary>
    ''' The chosen trip goes on to its seat step.
    ''' </summary>
    Private Sub theSelectTravelPage_ApproveDown(Travel As TravelModule.Travel) Handles theSelectTravelPage.ApproveDown
        ChairClicked(Travel)
    End Sub

    ''' <summary>
    ''' Opens the seat step for a trip: the seat map, or for Ixmemex, whose trips have no seat map, the
    ''' passenger counts. Both pages approve into theSelectPassengerNumberPage_ApproveDown. A travel that
    ''' already holds its ticket number (the ticket-code page hands back an issued ticket) is printed as a
    ''' bought one instead.
    ''' </summary>
    Private Sub ChairClicked(Travel As TravelModule.Travel)
        If Travel.TicketNo IsNot Nothing Then
            _TravelBought(Travel)
            Return
        End If
        ' Stored on the window before either page opens, so that it outlives the page instance.
        theTravel = Travel
        RunningComponent = ComponentName.PassengerNumberPage : CurProccess = CurentProccess.PassengerType
        ' Or evaluates both comparisons; either Ixmemex value selects the count page, and any
        ' other value selects the seat map.
        If Travel_Vahed = VahedType.Ixmemex Or Travel_Vahed = VahedType.IxmemexSMS Then
            theSelectPassengerNumberPageIxmemex = New SelectPassengerNumberPageIxmemex
            theSelectPassengerNumberPageIxmemex.Travel = Travel
            Me.Transitioner.ShowPage(theSelectPassengerNumberPageIxmemex)
        Else
            theSelectPassengerNumberPage = New SelectPassengerNumberPage
            ' The page gets the trip before ShowPage, so the trip is already set when the page is
            ' displayed.
            theSelectPassengerNumberPage.Travel = Travel
            Me.Transitioner.ShowPage(theSelectPassengerNumberPage)
        End If
    End Sub

End Class
End Namespace
