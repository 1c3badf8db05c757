Namespace Brirezo
''' <summary>
''' Settings owner: the card POS terminal. Preset is "f0,f1,address,port|extra,…" with the bank and the link kind
''' named in it; Amount and Bill go to the terminal as its payment info (both 0: the account number goes instead).
''' </summary>
Public Class Device
    Public Shared Preset As String = SettingReader.Read("Device.Preset", "")
    Public Shared WaitForAck As Boolean = SettingReader.Read("Device.WaitForAck", False)
    Public Shared TestMode As Boolean = SettingReader.Read("Device.TestMode", False)
    Public Shared Id As Integer = SettingReader.Read("Device.Id", 0)
    Public Shared Amount As Decimal = SettingReader.Read("Device.Amount", 0D)
    Public Shared Bill As Decimal = SettingReader.Read("Device.Bill", 0D)
End Class
End Namespace
