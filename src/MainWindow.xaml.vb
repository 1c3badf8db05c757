' Declares the state of a kiosk's main WPF window: the current kiosk state, a timer, a page
' transition, shared hint, message, question and info visuals, the page objects, one instance of
' each service module, and a media timeline, player and clock for video. Every field initializer
' runs in declaration order before the constructor body, so the modules, images and media clock
' all exist before InitializeComponent loads the XAML. The constructor does nothing else.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Drawing.Imaging
Imports System.Windows.Media.Animation
Imports System.Windows.Threading
Imports System.ServiceModel
Imports Newtonsoft.Json
Imports System.Data.SqlClient
Imports OnBarcode.Barcode
Imports System.Threading

Namespace Brirezo
Partial Public Class MainWindow
    Inherits Window
    ''' <summary>
    ''' Every new window starts in the Idle state.
    ''' </summary>
    Private KioskState As KioskStates = KioskStates.Idle
    ''' <summary>
    ''' System.Timers.Timer raises Elapsed on a thread-pool thread unless a SynchronizingObject is
    ''' set, so a handler that touches WPF controls must go through the Dispatcher.
    ''' </summary>
    Dim WithEvents tim As New Timers.Timer
    Private Transitioner As New WpfPageTransitions.PageTransition

    ''' <summary>
    ''' These are Shared, so all MainWindow instances use the same Image objects. A WPF element can
    ''' have only one parent, so each one can sit in only one visual tree at a time.
    ''' </summary>
    Private Shared HintIma As Image = New Image()
    Private Shared HintBackImage As Image = New Image()
    Private Shared MsgIma As Image = New Image()
    Private Shared MsgBackImage As Image = New Image()
    Private Shared QuesBackImage As Image = New Image()
    Private Shared YesIma As Image = New Image()
    Private Shared NoIma As Image = New Image()
    ''' <summary>
    ''' InfoIma(4) declares five slots, indexes 0 to 4, and each slot holds Nothing until it is
    ''' assigned.
    ''' </summary>
    Public Shared InfoIma(4) As Image
    ''' <summary>
    ''' None of these text boxes is created here, so they stay Nothing until something assigns them.
    ''' </summary>
    Public Shared MsgTxt As TextBox
    Public Shared MsgTitle As TextBox
    Public Shared QuesTxt As TextBox
    Public Shared QuesTitle As TextBox
    Public Shared InfoTxt(4) As TextBox
    ''' <summary>
    ''' The Handles clauses of WithEvents fields attach when a page is assigned to the field.
    ''' Assigning a new page detaches the handlers from the old one.
    ''' </summary>
    Private WithEvents thePhonePage As InputPage
    Private WithEvents theFullNamePage As FullNamePage
    Private WithEvents theMelliCodePage As InputPage
    Private WithEvents theTicketNoPage As InputPage
    Private WithEvents theRecipePage As RecipePage
    Private WithEvents thePayBillPage As PayBillPage
    Private WithEvents theSelectDatePage As SelectDatePage
    Private WithEvents theTicketCodePage As TicketCodePage
    Private WithEvents theAcceptPricePage As AcceptPricePage
    Private WithEvents theSelectTravelPage As SelectTravelPage
    Private WithEvents theSelectTerminalPage As SelectTerminalPage
    Private WithEvents theEnterPassengerDataPage As EnterPassengerDataPage
    Private WithEvents theSelectPassengerNumberPage As SelectPassengerNumberPage
    Private WithEvents theSelectPassengerNumberPageIxmemex As SelectPassengerNumberPageIxmemex
    Private WithEvents theReadBarcodePage As ReadBarcodePage
    Private WithEvents theReadBarcodePageInput As InputPage

    Public Shared da_Finished As Boolean
    Private Shared HintBorder As Border = New Border
    Private Shared WithEvents da1 As DoubleAnimation = New DoubleAnimation
    Private Shared WithEvents da As DoubleAnimation = New DoubleAnimation
    Public Shared HintGrid As Grid = New Grid
    Public Shared QuesGrid As Grid = New Grid
    Public Shared InfoGrid As Grid = New Grid
    Public Shared MsgGrid As Grid = New Grid
    Public Shared HintIma_Hand As Image = New Image
    Public ImaPre As Image = New Image
    Public ImaNex As Image = New Image

    Public PageTxt As TextBox
    Public Shared GetVal As Boolean = False
    Private cb As ComboBox = New ComboBox
    Private m As Integer
    Public Shared NullCount As Integer
    Private tempCouner As Integer = 30
    ''' <summary>
    ''' Holds four flags; the first three start True and the last starts False.
    ''' </summary>
    Private CoppiedStepState As Boolean() = {True, True, True, False}


    ''' <summary>
    ''' Each module is constructed together with the window and before InitializeComponent.
    ''' </summary>
    Private WithEvents TP As New MelriLioModule
    Private WithEvents Ra As New EvveroModule
    Private WithEvents TH As New TalsarelModule
    Private WithEvents MS As New GardaBexModule
    Private WithEvents Rz As New RozanehModule
    Private WithEvents PD As New PeyvandModule
    Private WithEvents MA As New MicroAfzarModule

    Private restao1 As MelriLioModule.Paraclinic()
    Private restao2 As MelriLioModule.Paraclinic()
    Private DoctorResult1 As MelriLioModule.Doctor()
    Private LifeInsurance As List(Of String)
    Private ReservationCodeGlobal As String
    Private ExtraServiceCodeGlobal As String
    Private TypeGlobal As String
    Private AppAdditionalGlobal As String
    Public Shared ThreadActive As Boolean
    Private _SearchCondition As MelriLioModule.SearchCondition
    Private myThread As System.Threading.Thread
    Public Load As Boolean = True
    Private Finish As Integer
    Public SelectedFilm As String = My.Resources.Resources.d15005
    Public SelectedFilm1 As String = My.Resources.Resources.d15022

    ''' <summary>
    ''' The path is the application base directory joined to SelectedFilm. If the field were
    ''' declared below this line, it would still be Nothing here, and the Uri would be built from
    ''' the base directory alone.
    ''' </summary>
    Public WithEvents timeline As New MediaTimeline(New Uri(AppDomain.CurrentDomain.BaseDirectory() & SelectedFilm))
    Private WithEvents player As New MediaPlayer()
    ''' <summary>
    ''' The clock is created once from the timeline above. Changing SelectedFilm later does not
    ''' change the source of this timeline.
    ''' </summary>
    Private c As MediaClock = timeline.CreateClock()
    Private v As New VideoDrawing
    Private im As Image

    Dim fileList As List(Of String) = New List(Of String)
    Dim fileList1 As List(Of String) = New List(Of String)
    Private tra As TravelModule.Travel
    Private patienT As MelriLioModule.Patient
    Private condi As TravelModule.TravelCondition
    Private PatientBarcode As String
    Private ReadBarcodeHasBeenNeeded As Boolean
    Private WithEvents Custom_DA As New DoubleAnimation
    Private WithEvents Hint_DA As New DoubleAnimation
    Private WithEvents Hint_Opacity_DA As New DoubleAnimation
    Private PatientS As MelriLioModule.Patient()

    Private Shared WaitforAck_Raised As Boolean


    Private IsAmbanger777 As Boolean

    Public Sub New()
        InitializeComponent()
    End Sub
End Class
End Namespace
