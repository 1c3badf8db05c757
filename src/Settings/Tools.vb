Namespace Brirezo
''' <summary>Copies of the receipt (PrintRecipePc), from appSettings "Tools.Config.PrintCopies".</summary>
Public Class Tools
    Public Class Config
        Public Shared PrintCopies As Integer = SettingReader.Read("Tools.Config.PrintCopies", 3)
    End Class
End Class
End Namespace
