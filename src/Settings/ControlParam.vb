Namespace Brirezo
''' <summary>
''' Settings owner: what the barcode screen reads barcodes for; only these uses take one.
''' </summary>
Public Class ControlParam
    Public Shared PType As TToBeriletkaYol = SettingReader.Read("ControlParam.PType", TToBeriletkaYol.CheckIn)

    Public Enum TToBeriletkaYol
        CheckIn
        CheckOut
        CheckRezStol
        CheckBroneBaxis
        CheckRezSuf
    End Enum
End Class
End Namespace
