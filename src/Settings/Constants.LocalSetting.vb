Namespace Brirezo
''' <summary>
''' The kiosk's site settings that the main menu reads (Constants.LocalSetting), filled from appSettings
''' "Constants.LocalSetting.Member". IsRunning and ApplicationState are the re-initialisation state that the
''' menu checks after InitialView and CheckConnection.
''' </summary>
Partial Public Class Constants
    Public Class LocalSetting
        Public Shared ReceptionCode As String = SettingReader.Read("Constants.LocalSetting.ReceptionCode", "")
        Public Shared IsRunning As Boolean
        Public Shared ApplicationState As Integer
        Public Shared PaymentSystem As PaymentType = SettingReader.Read("Constants.LocalSetting.PaymentSystem", PaymentType.ValnelorPayment)
        Public Shared PaymentMethod As PaymentMethodType = SettingReader.Read("Constants.LocalSetting.PaymentMethod", PaymentMethodType.Barcode)
        Public Shared UseParametrTBS As Boolean = SettingReader.Read("Constants.LocalSetting.UseParametrTBS", False)
        Public Shared TodayDate As Integer = SettingReader.Read("Constants.LocalSetting.TodayDate", 0)
        Public Shared ServiceMode As Integer = SettingReader.Read("Constants.LocalSetting.ServiceMode", 0)
        Public Shared UseParameterLB2 As Boolean = SettingReader.Read("Constants.LocalSetting.UseParameterLB2", False)
        Public Shared InputTitle As String = SettingReader.Read(Of String)("Constants.LocalSetting.InputTitle", Nothing)
        Public Shared AccountNumber1 As String = SettingReader.Read("Constants.LocalSetting.AccountNumber1", "")
        Public Shared AccountNumber2 As String = SettingReader.Read("Constants.LocalSetting.AccountNumber2", "")
        ''' <summary>Paraclinic ids (comma-separated) whose tile opens a doctor list.</summary>
        Public Shared DoctorListParaclinics As List(Of Integer) = SettingReader.Read("Constants.LocalSetting.DoctorListParaclinics", "").Split({","c}, StringSplitOptions.RemoveEmptyEntries).Select(Function(x) CInt(x)).ToList()

        ''' <summary>The service sold without a reception: one fixed price, two 15-character accounts in one 30-character string.</summary>
        Public Class FreeService
            Public Shared Price As Long = SettingReader.Read("Constants.LocalSetting.FreeService.Price", 0L)
            Public Shared AccountNumbers As String = SettingReader.Read(Of String)("Constants.LocalSetting.FreeService.AccountNumbers", Nothing)
            Public Shared Name As String = SettingReader.Read("Constants.LocalSetting.FreeService.Name", "")
        End Class
    End Class
End Class
End Namespace
