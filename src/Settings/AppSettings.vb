Namespace Brirezo
Partial Public Module GeneralModule
    ''' <summary>
    ''' Settings owner AppSettings (keys "AppSettings.Member"). It sits in GeneralModule, so both
    ''' AppSettings.X and GeneralModule.AppSettings.X reach it.
    ''' </summary>
    Public Class AppSettings
        ''' <summary>Hours the MelriLio patient search reaches back from now.</summary>
        Public Shared MelriLio_DeltaTime As Integer = SettingReader.Read("AppSettings.MelriLio_DeltaTime", 0)
        Public Shared MelriLio_IsCalendarEnable As Boolean = SettingReader.Read("AppSettings.MelriLio_IsCalendarEnable", False)
        ''' <summary>Persian yyyymmdd start date used when the calendar is enabled.</summary>
        Public Shared MelriLio_DefaultDate As Integer = SettingReader.Read("AppSettings.MelriLio_DefaultDate", 0)
        ''' <summary>Copies of the receipt printReceiptByBrowser prints (three labelled parts).</summary>
        Public Shared ReceiptCopies As Integer = SettingReader.Read("AppSettings.ReceiptCopies", 3)
    End Class
End Module
End Namespace
