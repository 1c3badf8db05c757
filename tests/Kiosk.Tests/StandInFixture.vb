Imports System.Reflection
Imports System.ServiceModel

''' <summary>
''' Starts the stand-in servers once for the tests of the "server" collection, on the port of the
''' addresses in the kiosk's settings file.
''' </summary>
Public Class StandInFixture
    Implements IDisposable
    Public Const Port As Integer = 8765
    Private ReadOnly Server As StandIn.Server = StandIn.Server.Start(Port)

    Public Sub New()
        RegisterContracts()
        EndAppBaseWithSeparator()
    End Sub

    ''' <summary>
    ''' The kiosk finds its files as BaseDirectory &amp; name, as on Windows, where the base directory ends
    ''' in a separator. Under Mono the test runner's domain has it without one; it is given one here.
    ''' </summary>
    Private Shared Sub EndAppBaseWithSeparator()
        Dim dir = AppDomain.CurrentDomain.BaseDirectory
        If dir.EndsWith(IO.Path.DirectorySeparatorChar) Then Return
        Dim setup = GetType(AppDomain).GetProperty("SetupInformationNoCopy", BindingFlags.NonPublic Or BindingFlags.Instance)?.GetValue(AppDomain.CurrentDomain)
        setup?.GetType().GetField("application_base", BindingFlags.NonPublic Or BindingFlags.Instance)?.SetValue(setup, dir & IO.Path.DirectorySeparatorChar)
    End Sub

    ''' <summary>
    ''' Mono's WCF finds the type of a configured contract name by loading every type of every assembly,
    ''' and the kiosk's WPF classes don't load under Mono. Its lookup cache is handed the kiosk's
    ''' contracts first, so the clients read their endpoints from the settings file as on Windows.
    ''' </summary>
    Private Shared Sub RegisterContracts()
        Dim util As Type = GetType(ChannelFactory).Assembly.GetType("System.ServiceModel.Configuration.ConfigUtil")
        Dim cacheField As FieldInfo = util?.GetField("cached_named_config_types", BindingFlags.NonPublic Or BindingFlags.Static)
        If cacheField Is Nothing Then Return
        Dim cache = CType(cacheField.GetValue(Nothing), IList)
        Dim entryType As Type = util.Assembly.GetType("System.ServiceModel.Configuration.NamedConfigType")
        Dim types As Type()
        Try
            types = GetType(TravelModule).Assembly.GetTypes()
        Catch ex As ReflectionTypeLoadException
            types = ex.Types
        End Try
        For Each t In types.Where(Function(x) x IsNot Nothing AndAlso x.IsInterface)
            Dim contract = t.GetCustomAttribute(Of ServiceContractAttribute)(False)
            If contract Is Nothing Then Continue For
            Dim entry = Activator.CreateInstance(entryType)
            entryType.GetProperty("Name").SetValue(entry, contract.ConfigurationName)
            entryType.GetProperty("Category").SetValue(entry, [Enum].ToObject(entryType.GetProperty("Category").PropertyType, 1))
            entryType.GetProperty("Type").SetValue(entry, t)
            cache.Add(entry)
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Server.Stop()
    End Sub
End Class

<CollectionDefinition("server")>
Public Class ServerCollection
    Implements ICollectionFixture(Of StandInFixture)
End Class
