Namespace Brirezo
''' <summary>
''' The screen states that the idle timer (tim_Elapsed, Timer_Tick) and the question overlay read.
''' </summary>
Partial Public Class MainWindow
    Private Enum KioskStates
        Idle
    End Enum

    Private Enum KeyboardPageType
        KH_MOBILE_PAGE
        ACCEPT_PRICE_PAGE
    End Enum

    ''' <summary>The screen shown, for the idle timer; MainPage is the home screen, where the timer does nothing.</summary>
    Private Enum ComponentName
        MainPage
        ReadBarCodePage
        theSelectPhonePage
        TheSelectMelliCodePage
        theSelectTicketNoPage
        theSelectBarcodePage
        theEnterPassengerDataPagee
        theSelectTerminalPage
        theSelectTravelPage
        SelectDatePage
        PassengerNumberPage
        thePrepayScreenPage
        thePayBillPage
        theRecipePage
        theTicketCodePage
        SelectItemPage
    End Enum

    Private Enum CurentProccess
        HintSelectPassengerTicket
        SelectPassengerData
        PassengerName
        PassengerLastname
        PassengerFatherName
        PassengerNum
        EnterPassengerDate
        PassengerPhone
        PassengerMelli
        PassengerTicket
        NewTicBarcode
        WaitForPrice
        PassengerType
        ChoosePrintType
        TicketCode
        SelectItem
    End Enum

    Private RunningComponent As ComponentName
    Private CurProccess As CurentProccess
    Private CodeRunCheck, CodeRunCheckKill As Integer
End Class
End Namespace
