Namespace Brirezo
''' <summary>
''' The terminal's lookup options: whether the phone number is asked (Security2), which provider a
''' reservation goes to, and the end-rate check. Filled from appSettings "theTerminalConfiguration.Member".
''' </summary>
Public Class theTerminalConfiguration
    Public Shared CheckEndRate As Boolean = SettingReader.Read("theTerminalConfiguration.CheckEndRate", False)
    Public Shared AutoLanguage As Boolean = SettingReader.Read("theTerminalConfiguration.AutoLanguage", False)
    Public Shared ProviderType As Providers = SettingReader.Read("theTerminalConfiguration.ProviderType", Providers.Provider1)
    Public Shared ProviderSubType As Integer = SettingReader.Read("theTerminalConfiguration.ProviderSubType", 0)
    Public Shared Security2 As Boolean = SettingReader.Read("theTerminalConfiguration.Security2", False)
End Class

Public Enum Providers
    Provider1
    Provider2
    Provider3
    Provider4
    Provider5
    Provider6
    Provider7
End Enum
End Namespace
