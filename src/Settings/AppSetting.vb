Namespace Brirezo
''' <summary>
''' Settings owner: the currency whose amount pad the input screen draws.
''' </summary>
Public Class AppSetting
    Public Shared Currency As CurrencyType = SettingReader.Read("AppSetting.Currency", CurrencyType.Iran)
End Class

Public Enum CurrencyType
    Iran
    Afghanistan
End Enum
End Namespace
