Namespace Brirezo
''' <summary>
''' The invoice captions of the bill payment (the summary logged on approval and the payment page's titles).
''' </summary>
Public Class sellanexLang
    Public Const General_InvoiceNumber As String = "شماره قبض: "
    Public Const General_InvoiceNumbercashier As String = "نام: "
    Public Const General_InvoiceAmount As String = " مبلغ: "
    Public Const General_ENDAmountDivision As String = " تقسیم مبلغ: "
    Public Const converter_to_iban As String = " شبا: "
    Public Const General_ReceiptNum As String = " شماره خرید: "
    Public Const General_NoInvoice As String = "صورتحسابی برای پرداخت وجود ندارد"
    Public Const whencashout As String = "پرداخت برای: "
    Public Const InquiryCodeTitle As String = "کد استعلام: "
End Class
End Namespace
