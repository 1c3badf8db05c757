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
    ''' <summary>The terminal page's names of the two Ixmemex (ship) businesses that the travel page calls Ixmemex and ChapAli.</summary>
    MagicalTech = Ixmemex
    Fadak = ChapAli
End Enum
End Namespace
