Namespace Brirezo
''' <summary>
''' Settings owner: the vehicle whose seat map the seat screen draws, and the REST bus provider's
''' settings (Brirezo724Module), each read by its name: appSettings "Settings.AuthenticateUrl" and so on.
''' </summary>
Partial Public Class Settings
    Public Shared Bus As CarMode = SettingReader.Read("Settings.Bus", CarMode.Bus)

    Public Shared Function Read(index As TravelModule.SettingIndex) As String
        Return SettingReader.Read("Settings." & index.ToString(), "")
    End Function
End Class

Public Enum CarMode
    Bus
    Car
    Train
End Enum
End Namespace
