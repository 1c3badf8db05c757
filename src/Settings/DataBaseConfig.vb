Namespace Brirezo
''' <summary>The MicroAfzar hospital database (SQL Server) that MicroAfzarModule reads and writes.</summary>
Public Class DataBaseConfig
    Public Shared SourceServer As String = SettingReader.Read("DataBaseConfig.SourceServer", "127.0.0.1")
    Public Shared DbName As String = SettingReader.Read("DataBaseConfig.DbName", "")
    Public Shared DbUserName As String = SettingReader.Read("DataBaseConfig.DbUserName", "")
    Public Shared DbPassword As String = SettingReader.Read("DataBaseConfig.DbPassword", "")
End Class
End Namespace
