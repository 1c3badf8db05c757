Namespace Brirezo
''' <summary>
''' What the pages read from MainWindow: the hospital's price-screen layout settings, the currency, and the
''' accept-price page's report that it is shown.
''' </summary>
Partial Public Class MainWindow
    ''' <summary>The price screen's layouts, one per kind of hospital data.</summary>
    Public Enum VIPCCheck
        TPO
        TP
        TCO
        TC
        MPO
        MP
        Arrived
        ''' <summary>The travel's price (a ticket kiosk): any value but the hospital layouts.</summary>
        Flight
    End Enum

    ''' <summary>How insurance shows on the Arrived layout: direct insurance, by insurance type, or neither.</summary>
    Public Enum NetOper
        None
        Bimeh_Mostaghim
        Bimeh_Type
    End Enum

    Public Enum DBGridState
        Accept
    End Enum

    Public Delegate Sub DBGridDelegate(state As DBGridState)

    Public Shared MDPCCheck As VIPCCheck = SettingReader.Read("MainWindow.MDPCCheck", VIPCCheck.TP)
    ''' <summary>Whether the visitor may pick several visits before approving.</summary>
    Public Shared MultiSelect As Boolean = SettingReader.Read("MainWindow.MultiSelect", False)
    Public Shared NetOp As NetOper = SettingReader.Read("MainWindow.NetOp", NetOper.None)
    ''' <summary>The currency that prices are shown in, and the divisor from Rial to it.</summary>
    Public Shared PriceType As String = SettingReader.Read("MainWindow.PriceType", "تومان")
    Public Shared ScreenXScale As Integer = SettingReader.Read("MainWindow.ScreenXScale", 10)
    ''' <summary>The flight passenger rows beside adults: 1 infants, 2 children, 3 both.</summary>
    Public Shared CIP As Integer = SettingReader.Read("MainWindow.CIP", 3)

    ''' <summary>A page reports that it is shown: the idle timer then runs that screen's timeouts and hints.</summary>
    Public Shared Sub DBGrid(state As DBGridState)
        Dim window = CType(System.Windows.Application.Current.MainWindow, MainWindow)
        window.RunningComponent = ComponentName.thePrepayScreenPage
        window.CurProccess = CurentProccess.WaitForPrice
    End Sub

    Public Shared Function GetLanguage(id As Integer) As String
        Return HiddenText.Token(id)
    End Function
End Class
End Namespace
