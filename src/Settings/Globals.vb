Namespace Brirezo
''' <summary>Copies of the receipt (PrintRecipe), from appSettings "Globals.MelliNoPrint".</summary>
Public Class Globals
    Public Shared MelliNoPrint As Integer = SettingReader.Read("Globals.MelliNoPrint", 3)
End Class
End Namespace
