Namespace Brirezo
''' <summary>
''' Settings owner: which ticket service the ticket-code screen asks (V1 Nira, V2 Valnelor), and the origin code it sends.
''' </summary>
Public Class GeneralClass
    Public Class Setting
        Public Shared Type As AppType = SettingReader.Read("GeneralClass.Setting.Type", AppType.V1)
    End Class

    Public Shared KeyPressed As String = SettingReader.Read("GeneralClass.KeyPressed", "")
End Class

Public Enum AppType
    V1
    V2
End Enum
End Namespace
