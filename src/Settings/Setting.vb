Namespace Brirezo
''' <summary>
''' Settings owner: the ticket provider that the kiosk sells for.
''' </summary>
Public Class Setting
    Public Shared Business As eBusiness = SettingReader.Read("Setting.Business", eBusiness.Valnelor)
End Class

Public Enum eBusiness
    Valnelor
    Nira
    Brirezo724
    Ixmemex
    ChapAli
    MagicalTech
    Fadak
End Enum
End Namespace
