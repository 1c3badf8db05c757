Namespace Brirezo
''' <summary>
''' Settings owner: the vehicle whose seat map the seat screen draws.
''' </summary>
Partial Public Class Settings
    Public Shared Bus As CarMode = SettingReader.Read("Settings.Bus", CarMode.Bus)
End Class

Public Enum CarMode
    Bus
    Car
    Train
End Enum
End Namespace
