Namespace Brirezo
''' <summary>
''' The bill lookup's settings (E.Config: which hospital system, how the code is typed, test mode) and the
''' agency the barcode reader works for. Filled from appSettings "E.Member".
''' </summary>
Public Class E
    Public Enum HisTypes
        Talsarel
        Peyvand
        MicroAfzar
        Rozaneh
        Evvero
        GardaBex
    End Enum

    Public Class Config
        Public Shared HisType As HisTypes = SettingReader.Read("E.Config.HisType", HisTypes.Talsarel)
        Public Shared InputType As Integer = SettingReader.Read("E.Config.InputType", 0)
        Public Shared TestMode As Boolean = SettingReader.Read("E.Config.TestMode", False)
    End Class

    ''' <summary>An agency: teller code (a text marker and a number) and its closing time "h:mm".</summary>
    Public Structure AgencyInfo
        Public HDTELLR1 As String
        Public HDCNPDH1 As String
    End Structure

    Public Shared Agency As AgencyInfo
    Public Shared TellerNo As Integer
    Public Shared AgencyTime As Integer
End Class
End Namespace
