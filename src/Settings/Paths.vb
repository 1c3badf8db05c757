Namespace Brirezo
''' <summary>Travel ticket and medical receipt templates and logos (relative to the program folder), from appSettings "Paths.Member".</summary>
Public Class Paths
    ''' <summary>
    ''' Each path is read once, when the class first sets up its shared fields, so a changed config
    ''' value takes effect only after a restart. A key that is present but empty gives "" rather
    ''' than the default, because SettingReader falls back only when the key is missing.
    ''' </summary>
    Public Shared currentPrintTemplate As String = SettingReader.Read("Paths.currentPrintTemplate", "PrintTemplate.html")
    Public Shared currentPrintTemplateDrugStore As String = SettingReader.Read("Paths.currentPrintTemplateDrugStore", "PrintTemplateDrugStore.html")
    ''' <summary>
    ''' Relative picture paths: LoadBitmap joins an unrooted path to the program folder, so
    ''' Images\Veryimportant.png resolves beside the executable.
    ''' </summary>
    Public Shared relativeVeryimportant As String = SettingReader.Read("Paths.relativeVeryimportant", "Images\Veryimportant.png")
    Public Shared relativeRahify As String = SettingReader.Read("Paths.relativeRahify", "Images\Rahify.png")
    Public Shared relativeSepehran As String = SettingReader.Read("Paths.relativeSepehran", "Images\Sepehran.png")
    Public Shared relativeIran As String = SettingReader.Read("Paths.relativeIran", "Images\Iran.png")
    Public Shared relativeLogo As String = SettingReader.Read("Paths.relativeLogo", "Images\Logo.png")
    Public Shared relativeBusinessman As String = SettingReader.Read("Paths.relativeBusinessman", "Images\Businessman.png")
    Public Shared relativeMelriLioLogo As String = SettingReader.Read("Paths.relativeMelriLioLogo", "Images\MelriLioLogo.png")
End Class
End Namespace
