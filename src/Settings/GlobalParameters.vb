Namespace Brirezo
''' <summary>
''' The settings of the GardaBex hospital connector (every part of GardaBexModule reads them here), and the codes its
''' replies hand on.
''' </summary>
Public Class GlobalParameters
    Public Class Profile
        ''' <summary>Sample data instead of server calls.</summary>
        Public TotalTestMode As Boolean = SettingReader.Read("GlobalParameters.CurrentProfile.TotalTestMode", False)
        ''' <summary>2: visits are registered on the server (PatientReception).</summary>
        Public Url_Address As Integer = SettingReader.Read("GlobalParameters.CurrentProfile.Url_Address", 2)
        Public CoverageTypeCode As ULong
        Public SubCoverageTypeCode As ULong
    End Class

    Public Shared CurrentProfile As New Profile
    Public Shared PayamGostar As String = SettingReader.Read("GlobalParameters.PayamGostar", "http://127.0.0.1:8765/gardabex/")
    Public Shared WebserviceAddress As String = SettingReader.Read("GlobalParameters.WebserviceAddress", "http://127.0.0.1:8765/gardabex")
    Public Shared UrlSoltavan As String = SettingReader.Read("GlobalParameters.UrlSoltavan", "http://127.0.0.1:8765/gardabex")
    Public Shared RootUrl As String = SettingReader.Read("GlobalParameters.RootUrl", "http://127.0.0.1:8765/gardabex")
    Public Shared ServerUrl As String = SettingReader.Read("GlobalParameters.ServerUrl", "http://127.0.0.1:8765/gardabex/")
    Public Shared BaseURL As String = SettingReader.Read("GlobalParameters.BaseURL", "http://127.0.0.1:8765/gardabex")
    Public Shared PatientReceptionPath As String = SettingReader.Read("GlobalParameters.PatientReceptionPath", "/PatientReception/")
    Public Shared ServiceUrl As String = SettingReader.Read("GlobalParameters.ServiceUrl", "http://127.0.0.1:8765/gardabex/")
    ''' <summary>The clinics whose day lists the kiosk shows, comma-separated in the setting.</summary>
    Public Shared DefaultClinicCode As String() = SettingReader.Read("GlobalParameters.DefaultClinicCode", "").Split(","c)
    Public Shared FacilityName As String = SettingReader.Read("GlobalParameters.FacilityName", "")
    ''' <summary>2: a payment without a reception code registers the visit first.</summary>
    Public Shared ReceptionMode As Integer = SettingReader.Read("GlobalParameters.ReceptionMode", 2)
    Public Shared SettlementId1, SettlementId2, PosTerminalCode, PosMerchantCode As ULong
End Class
End Namespace
