Namespace Brirezo
''' <summary>
''' Settings owner: the passenger-data screen's field order, the project the kiosk is set up for, and the copies
''' of the receipt (PrintReqeustOnline; three labelled parts unless set).
''' </summary>
Public Class AppConfig
    Public Shared isSampleLastName As Boolean = SettingReader.Read("AppConfig.isSampleLastName", False)
    Public Shared ProjectRefrence As Projects = SettingReader.Read("AppConfig.ProjectRefrence", Projects.Kiosk)
    Public Shared PrintNumber As Integer = SettingReader.Read("AppConfig.PrintNumber", 3)
End Class

''' <summary>DraravoTour asks only the passengers' national codes.</summary>
Public Enum Projects
    Kiosk
    DraravoTour
End Enum
End Namespace
