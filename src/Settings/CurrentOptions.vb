Namespace Brirezo
''' <summary>
''' How a reception's bill is laid out on the payment page (RoundingResult) and whether the amount is the
''' test amount (CalcPayTotal). Filled from appSettings "CurrentOptions.Member".
''' </summary>
Public Class CurrentOptions
    Public Shared CalcPayTotal As Boolean = SettingReader.Read("CurrentOptions.CalcPayTotal", False)
    Public Shared RoundingResult As RoundOption = SettingReader.Read("CurrentOptions.RoundingResult", RoundOption.None)
End Class

Public Enum RoundOption
    None
    ParaclinicStyle1
    ParaclinicStyle2
    ParaclinicStyle3
    NationalCodeStyle
    DoctorStyle
End Enum
End Namespace
