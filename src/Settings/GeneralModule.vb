Namespace Brirezo
''' <summary>Copies of the receipt (printReceiptByBrowser), from appSettings "GeneralModule.AppSettings.ReceiptCopies".</summary>
Public Class GeneralModule
    Public Class AppSettings
        Public Shared ReceiptCopies As Integer = SettingReader.Read("GeneralModule.AppSettings.ReceiptCopies", 3)
    End Class
End Class
End Namespace
