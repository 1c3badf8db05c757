Namespace Brirezo
''' <summary>The kiosk's sales package: PrintNo is the most prints of one internet ticket (0: no limit).</summary>
Public Class thePackage
    Public Shared PrintNo As Integer = SettingReader.Read("thePackage.PrintNo", 0)
End Class
End Namespace
