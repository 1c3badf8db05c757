' Client-side wire types and a proxy for a general lookup service. ServiceAmountObject is a data
' contract that carries a named amount with category, field and master-service identifiers. Its
' setters raise PropertyChanged only when the incoming value differs from the stored one.
' GeneralServiceClient builds on WCF's ClientBase, and each method passes its arguments unchanged
' to the channel and returns the reply as received, so filtering, validation and errors all come
' from the remote side.
Option Strict On
Option Explicit On


Namespace Brirezo.EvveroGeneral
    
    ''' <summary>
    ''' The contract attribute's Name and Namespace, not the class name, decide how this type is
    ''' matched on the wire, so they must stay equal to the service's contract; Serializable also
    ''' lets formatter-based serialization store the private fields directly.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="ServiceAmountObject", [Namespace]:="http://schemas.datacontract.org/2004/07/Business"),  _
     System.SerializableAttribute()>  _
    Public Class ServiceAmountObject
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' NonSerialized keeps this out of formatter output; the data contract serializer reaches
        ''' it only through ExtensionData, where it holds received members this class has no
        ''' property for, so they are written back when the object is sent again.
        ''' </summary>
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' OptionalField lets formatter deserialization accept a stream lacking this field, leaving
        ''' Nothing here, or zero for the Integer fields below, instead of failing.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private AmountField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private CategoryIXField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private FieldIDField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private MasterServiceIDField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private NameField As String
        
        ''' <summary>
        ''' Browsable(False) hides this from property grids; its setter has no change check or event
        ''' because only the serializer uses it.
        ''' </summary>
        <Global.System.ComponentModel.BrowsableAttribute(false)>  _
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Amount() As String
            Get
                Return Me.AmountField
            End Get
            Set
                ' Strings compare by reference, not text: a new String with the same characters
                ' still replaces the old one and raises "Amount", while the same instance, or
                ' Nothing over Nothing, raises nothing.
                If (Object.ReferenceEquals(Me.AmountField, value) <> true) Then
                    Me.AmountField = value
                    Me.RaisePropertyChanged("Amount")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property CategoryIX() As Integer
            Get
                Return Me.CategoryIXField
            End Get
            Set
                ' Integer.Equals compares by value, so setting CategoryIX from 5 to 5 neither
                ' stores nor notifies.
                If (Me.CategoryIXField.Equals(value) <> true) Then
                    Me.CategoryIXField = value
                    Me.RaisePropertyChanged("CategoryIX")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property FieldID() As Integer
            Get
                Return Me.FieldIDField
            End Get
            Set
                If (Me.FieldIDField.Equals(value) <> true) Then
                    Me.FieldIDField = value
                    Me.RaisePropertyChanged("FieldID")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property MasterServiceID() As Integer
            Get
                Return Me.MasterServiceIDField
            End Get
            Set
                If (Me.MasterServiceIDField.Equals(value) <> true) Then
                    Me.MasterServiceIDField = value
                    Me.RaisePropertyChanged("MasterServiceID")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Name() As String
            Get
                Return Me.NameField
            End Get
            Set
                If (Object.ReferenceEquals(Me.NameField, value) <> true) Then
                    Me.NameField = value
                    Me.RaisePropertyChanged("Name")
                End If
            End Set
        End Property
        
        Public Event PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Copies the event's hidden backing delegate to a local so a handler removed on another
        ''' thread between the check and the call cannot leave Nothing to invoke; with no
        ''' subscribers nothing happens.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    ''' <summary>
    ''' The owner must close or abort this client, since ClientBase holds the channel it opens on
    ''' first use.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class GeneralServiceClient
        Inherits System.ServiceModel.ClientBase(Of Brirezo.EvveroGeneral.IGeneralService)
        Implements Brirezo.EvveroGeneral.IGeneralService
        
        ''' <summary>
        ''' Without arguments, the single client endpoint configured for this contract is used; the
        ''' other forms choose an endpoint by name, optionally override its address, or take a
        ''' Binding with no configuration at all.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub
        
        Public Function GetInsurerList() As Brirezo.EvveroGeneral.InsurerListObject Implements Brirezo.EvveroGeneral.IGeneralService.GetInsurerList
            ' Each call blocks until the reply arrives; a service fault or transport failure
            ' surfaces as an exception, not as a Nothing result.
            Return MyBase.Channel.GetInsurerList
        End Function
        
        Public Function GetLocationList() As Brirezo.EvveroGeneral.LocationListObject Implements Brirezo.EvveroGeneral.IGeneralService.GetLocationList
            Return MyBase.Channel.GetLocationList
        End Function
        
        Public Function GetRoomsAndBeds(ByVal WardID As Integer) As Brirezo.EvveroGeneral.WardObject Implements Brirezo.EvveroGeneral.IGeneralService.GetRoomsAndBeds
            Return MyBase.Channel.GetRoomsAndBeds(WardID)
        End Function
        
        ''' <summary>
        ''' WardID is a String here but an Integer in GetRoomsAndBeds, so callers holding one form
        ''' must convert it before calling the other.
        ''' </summary>
        Public Function GetEmptyEmergencyRooms(ByVal WardID As String) As Brirezo.EvveroGeneral.BedListObject Implements Brirezo.EvveroGeneral.IGeneralService.GetEmptyEmergencyRooms
            Return MyBase.Channel.GetEmptyEmergencyRooms(WardID)
        End Function
        
        Public Function SearchPractitionerList() As Brirezo.EvveroGeneral.PractitionerListObject Implements Brirezo.EvveroGeneral.IGeneralService.SearchPractitionerList
            Return MyBase.Channel.SearchPractitionerList
        End Function
        
        Public Function GetServiceList() As Brirezo.EvveroGeneral.ServiceListObject Implements Brirezo.EvveroGeneral.IGeneralService.GetServiceList
            Return MyBase.Channel.GetServiceList
        End Function
        
        Public Function GetLabratoryList(ByVal Name As String, ByVal Code As String) As Brirezo.EvveroGeneral.ServiceAmountListObject Implements Brirezo.EvveroGeneral.IGeneralService.GetLabratoryList
            Return MyBase.Channel.GetLabratoryList(Name, Code)
        End Function
    End Class
End Namespace
