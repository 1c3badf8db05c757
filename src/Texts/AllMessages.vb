Namespace Brirezo
''' <summary>
''' The main menu's messages and input titles.
''' </summary>
Public Class AllMessages
    ''' <summary>
    ''' These are Const, so their text is copied into each calling assembly at compile time. Editing
    ''' one means rebuilding every project that uses it, not just this one.
    ''' </summary>
    Public Const TakingReservationHelp As String = "در حال دریافت نوبت ها، لطفا کمی بعد دوباره تلاش کنید"
    Public Const Authenticating As String = "در حال ورود به سامانه، لطفا کمی صبر کنید"
    Public Const CanceleReservation As String = "در حال ابطال نوبت ها، لطفا کمی بعد دوباره تلاش کنید"
    Public Const AllReservationResults As String = "همه نتایج نوبت دهی دریافت شد"
    Public Const FailureOnInitial As String = "راه اندازی دستگاه انجام نشد"
    Public Const TrackingCodeTitle As String = "کد رهگیری را وارد کنید"
    Public Const PatientCodeLB As String = "کد بیمار را وارد کنید"
    Public Const FinancialParameterTitle As String = "شماره پرونده مالی را وارد کنید"
    Public Const Social_NumberTitle As String = "شماره تامین اجتماعی را وارد کنید"
    ''' <summary>
    ''' None of these texts holds a {0}-style placeholder, so each is shown exactly as written and
    ''' takes no String.Format arguments.
    ''' </summary>
    Public Const NoCompanies As String = "شرکتی برای فروش بلیط یافت نشد"
    Public Const TicketNumberTitle As String = "شماره بلیط را وارد کنید"
    Public Const ReserveNumberTitle As String = "شماره رزرو را وارد کنید"
    Public Const ReserveDateTitle As String = "شماره رزرو را وارد کنید"
    Public Const ReserveIsClosed As String = "نوبت دهی این پزشک بسته است"
    Public Const WithOutReceptName As String = "بدون پذیرش"
End Class
End Namespace
