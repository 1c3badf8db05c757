Namespace Brirezo
''' <summary>
''' Settings owner GlobalVariables (keys "GlobalVariables.Member"): the Evvero hospital service.
''' </summary>
Public Class GlobalVariables
    ''' <summary>Separates the fields of the paraclinic list files.</summary>
    Public Shared SplitChar As Char = SettingReader.Read("GlobalVariables.SplitChar", ChrW(9))
    ''' <summary>Base address of the Evvero services, ending in "/".</summary>
    Public Shared ServiceAddress As String = SettingReader.Read("GlobalVariables.ServiceAddress", "http://127.0.0.1:8765/")
    Public Shared ServiceUserName As String = SettingReader.Read("GlobalVariables.ServiceUserName", "")
    Public Shared ServicePassword As String = SettingReader.Read("GlobalVariables.ServicePassword", "")

    ''' <summary>The patient search over a longer range: from Date_SmartNumber (yyyymmdd) to the day asked.</summary>
    Public Class SmartSearch
        Public Shared IsSmart As Boolean = SettingReader.Read("GlobalVariables.SmartSearch.IsSmart", False)
        Public Shared Date_SmartNumber As Integer = SettingReader.Read("GlobalVariables.SmartSearch.Date_SmartNumber", 0)
    End Class
End Class
End Namespace
