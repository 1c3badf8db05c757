Namespace Brirezo
''' <summary>
''' The settings of the Rozaneh connector: its address (ending in "/"), the kiosk's user info and the clinic code
''' put before every receipt code.
''' </summary>
Partial Public Class RozanehModule
    Private Shared ReadOnly Url As String = SettingReader.Read("RozanehModule.Url", "http://127.0.0.1:8765/rozaneh/")
    Private Shared ReadOnly UserInfo As String = SettingReader.Read("RozanehModule.UserInfo", "")

    Shared Sub New()
        DefaultClinicCode = SettingReader.Read(Of String)("RozanehModule.DefaultClinicCode", Nothing)
    End Sub
End Class
End Namespace
