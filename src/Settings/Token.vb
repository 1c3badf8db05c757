Namespace Brirezo
''' <summary>API tokens of the outside services, from appSettings "Token.Member".</summary>
Public Class Token
    Public Shared Telekish As String = SettingReader.Read("Token.Telekish", "")
End Class
End Namespace
