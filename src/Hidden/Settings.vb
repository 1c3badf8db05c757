Namespace Brirezo
''' <summary>The texts of the REST bus provider's settings are not in the source: each id gives its token.</summary>
Public Class Settings
    Public Shared Function Read(index As TravelModule.SettingIndex) As String
        Return HiddenText.Token(CInt(index))
    End Function
End Class
End Namespace
