Namespace Brirezo
''' <summary>
''' Settings owner A: this kiosk's clinic and terminal ids (the message log's line head) and whether the mobile
''' number is asked before the price.
''' </summary>
Partial Public Class A
    Public Shared CurrentClinicId As Integer = SettingReader.Read("A.CurrentClinicId", 0)
    Public Shared MyTerminalId As Integer = SettingReader.Read("A.MyTerminalId", 0)

    Public Class Setting
        Public Shared isMobileErsal As Boolean = SettingReader.Read("A.Setting.isMobileErsal", False)
    End Class
End Class
End Namespace
