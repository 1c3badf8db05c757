Namespace Brirezo
''' <summary>
''' The one reader behind every settings owner: appSettings key "Owner.Member", else the default the code implies.
''' </summary>
Public Module SettingReader
    Public Function Read(Of T)(key As String, defaultValue As T) As T
        Dim text = System.Configuration.ConfigurationManager.AppSettings(key)
        If text Is Nothing Then Return defaultValue
        If GetType(T).IsEnum Then Return CType([Enum].Parse(GetType(T), text, True), T)
        Return CType(Convert.ChangeType(text, GetType(T), Globalization.CultureInfo.InvariantCulture), T)
    End Function
End Module
End Namespace
