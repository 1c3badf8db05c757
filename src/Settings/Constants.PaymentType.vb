Namespace Brirezo
''' <summary>
''' The payment systems the main menu routes by (Constants.LocalSetting.PaymentSystem) and how the bill is
''' identified (Constants.LocalSetting.PaymentMethod).
''' </summary>
Partial Public Class Constants
    Public Enum PaymentType
        ValnelorPayment
        BeldetoiPayment
        PardazeshPayment
        PatientCodePayment
        EvveroPayment
        GalnoroPayment
        RaPayment
        GardaBexPayment
        TicketCodePayment
    End Enum

    Public Enum PaymentMethodType
        Barcode
        ReadBarcode
        SelectList
    End Enum
End Class
End Namespace
