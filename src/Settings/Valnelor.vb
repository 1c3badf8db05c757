Namespace Brirezo
Partial Public Class MainWindow
    ''' <summary>
    ''' Settings owner "Valnelor" (appSettings "Valnelor.Member"): how the payment result is taken on and which
    ''' provider it goes to. Nested in MainWindow, its one reader, beside the service namespace Brirezo.Valnelor.
    ''' </summary>
    Public Class Valnelor
        ''' <summary>The provider that a paid travel or bill goes to; FRP is ValnelorModule, NRA NiraModule, NIRA and ATO IxmemexModule.</summary>
        Public Shared TravelType As TravelTypeEnum = SettingReader.Read("Valnelor.TravelType", TravelTypeEnum.FRP)
        ''' <summary>True prints the bill without a provider code.</summary>
        Public Shared PrintWithoutCodeDKHL As Boolean = SettingReader.Read("Valnelor.PrintWithoutCodeDKHL", False)
        ''' <summary>True prints straight to the printer, False opens the print preview.</summary>
        Public Shared PrintBillDirect As Boolean = SettingReader.Read("Valnelor.PrintBillDirect", True)
        Public Shared JNMV2 As Boolean = SettingReader.Read("Valnelor.JNMV2", False)

        Public Enum TravelTypeEnum
            ATO
            NIRA
            FRP
            TP
            RAJA
            JNM
            KBS
            PVD
            NBZ
            KBSTRN
            NRA
        End Enum

        Public Class PaymentAPIInfo
            ''' <summary>True hands the payment result on at once; False shows the busy hint and runs it on a thread.</summary>
            Public Shared ProductionMode As Boolean = SettingReader.Read("Valnelor.PaymentAPIInfo.ProductionMode", False)
            ''' <summary>What happened to the payments, appended to as they go.</summary>
            Public Shared LogString As String = ""
        End Class
    End Class
End Class
End Namespace
