Namespace Brirezo
''' <summary>
''' The ticket flow's settings that MainWindow reads under bare names (settings "MainWindow.Member").
''' </summary>
Partial Public Class MainWindow
    ''' <summary>
    ''' Who sells: a station (Paygah) or an agency (Nemayandegi) counts passengers by age, Ixmemex asks for
    ''' the national code, Online asks for the full name first.
    ''' </summary>
    Private Shared AppType As UserType = SettingReader.Read("MainWindow.AppType", UserType.Online)
    Private Shared theOnlineReserve As Boolean = SettingReader.Read("MainWindow.theOnlineReserve", False)
    Private Shared theResponseUrl As Boolean = SettingReader.Read("MainWindow.theResponseUrl", False)
    Private Shared theAskMelliCode As Boolean = SettingReader.Read("MainWindow.theAskMelliCode", False)
    ''' <summary>
    ''' The ticket provider ("vahed") that reserves, sells and cancels.
    ''' </summary>
    Private Shared Travel_Vahed As VahedType = SettingReader.Read("MainWindow.Travel_Vahed", VahedType.Valnelor)
    ''' <summary>
    ''' True when an Ixmemex reservation is made from the passenger-count page instead of the passenger data page.
    ''' </summary>
    Private Shared Travel_Local As Boolean = SettingReader.Read("MainWindow.Travel_Local", False)
    ''' <summary>
    ''' Test mode: the card is charged 2000 instead of the ticket price.
    ''' </summary>
    Private Shared CanTest As Boolean = SettingReader.Read("MainWindow.CanTest", False)

    Enum UserType
        Paygah
        Nemayandegi
        Ixmemex
        Online
    End Enum

    Enum VahedType
        Valnelor
        Nira
        Ixmemex
        IxmemexSMS
    End Enum
End Class
End Namespace
