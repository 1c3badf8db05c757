Namespace Brirezo
''' <summary>
''' Settings owner: the passenger-data screen's field order and the project the kiosk is set up for.
''' </summary>
Public Class AppConfig
    Public Shared isSampleLastName As Boolean = SettingReader.Read("AppConfig.isSampleLastName", False)
    Public Shared ProjectRefrence As Projects = SettingReader.Read("AppConfig.ProjectRefrence", Projects.Kiosk)
End Class

''' <summary>DraravoTour asks only the passengers' national codes.</summary>
Public Enum Projects
    Kiosk
    DraravoTour
End Enum
End Namespace
