' Defines the data contracts exchanged with a service through DataContractSerializer. ResultObject
' carries a numeric result and a message, and LocationListObject and WardObject each pair a
' ResultObject with an array of entries. InsurerObject and LocationObject carry single records.
' Every class keeps unknown incoming members in ExtensionData so that they are written back
' unchanged, and raises PropertyChanged from its setters only when the new value differs from the
' stored one. The explicit contract names and namespaces, not the VB class names, decide how each
' type appears on the wire.
Imports System.Runtime.Serialization

Namespace Brirezo.EvveroGeneral
''' <summary>
''' Status record, also nested as ResObject in LocationListObject and WardObject. Because Name and
''' Namespace are set explicitly, renaming this class leaves the XML element name unchanged, but
''' editing either string breaks matching with the other side.
''' </summary>
<System.SerializableAttribute(),  _
 System.Runtime.Serialization.DataContractAttribute(Namespace:="http://schemas.datacontract.org/2004/07/Business", Name:="ResultObject"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")>  _
Public Class ResultObject
    Inherits Object
    Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
    
    ''' <summary>
    ''' Marked NonSerialized so that [Serializable]-style formatters skip it. DataContractSerializer
    ''' reaches this data through the IExtensibleDataObject property instead.
    ''' </summary>
    <System.NonSerializedAttribute()>  _
    Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
    
    ''' <summary>
    ''' OptionalField lets a formatter that honours [Serializable] read a stream without this field
    ''' and leave it at its default, here 0, instead of failing.
    ''' </summary>
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private ResultIDField As Integer
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private ResultMessageField As String
    
    ''' <summary>
    ''' On read, DataContractSerializer stores elements it does not recognise here and writes them
    ''' out again on the next serialization. Setting this to Nothing or to another object drops or
    ''' replaces that carried data.
    ''' </summary>
    Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
        Get
            Return Me.extensionDataField
        End Get
        Set
            Me.extensionDataField = value
        End Set
    End Property
    
    ''' <summary>
    ''' The serializer reads and writes through this property rather than the field, so the setter
    ''' runs during deserialization. A missing element leaves the value at 0.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property ResultID() As Integer
        Get
            Return Me.ResultIDField
        End Get
        Set
            ' Equals on the integer compares values. Setting 5 when the field already holds 5
            ' raises nothing, while a change from 5 to 7 raises one event named "ResultID".
            If (Me.ResultIDField.Equals(value) <> true) Then
                Me.ResultIDField = value
                Me.RaisePropertyChanged("ResultID")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property ResultMessage() As String
        Get
            Return Me.ResultMessageField
        End Get
        Set
            ' ReferenceEquals compares string instances, not text. A different string object with
            ' the same characters still counts as a change and raises the event. Assigning Nothing
            ' when the field is already Nothing does not.
            If (Object.ReferenceEquals(Me.ResultMessageField, value) <> true) Then
                Me.ResultMessageField = value
                Me.RaisePropertyChanged("ResultMessage")
            End If
        End Set
    End Property
    
    ''' <summary>
    ''' Raised only from RaisePropertyChanged, after the backing field has been updated, so handlers
    ''' read the new value.
    ''' </summary>
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    ''' <summary>
    ''' Protected, so derived classes can raise notifications for their own members.
    ''' </summary>
    Protected Sub RaisePropertyChanged(ByVal propertyName As String)
        ' RaiseEvent does nothing when no handler is attached. Listeners match on the string
        ' passed in, so it must equal the property name exactly.
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
    End Sub
End Class

''' <summary>
''' Record with a numeric ID, an integer type code and a display name. It follows the same
''' notification and extension-data pattern as ResultObject.
''' </summary>
<System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
 System.Runtime.Serialization.DataContractAttribute(Namespace:="http://schemas.datacontract.org/2004/07/Business", Name:="InsurerObject")>  _
Public Class InsurerObject
    Inherits Object
    Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
    
    <System.NonSerializedAttribute()>  _
    Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private InsurerIDField As Integer
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private InsurerTypeIXField As Integer
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private NameField As String
    
    Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
        Get
            Return Me.extensionDataField
        End Get
        Set
            Me.extensionDataField = value
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property InsurerID() As Integer
        Get
            Return Me.InsurerIDField
        End Get
        Set
            ' A value comparison, so reassigning the same ID leaves any bound listeners
            ' undisturbed.
            If (Me.InsurerIDField.Equals(value) <> true) Then
                Me.InsurerIDField = value
                Me.RaisePropertyChanged("InsurerID")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property InsurerTypeIX() As Integer
        Get
            Return Me.InsurerTypeIXField
        End Get
        Set
            ' Raises "InsurerTypeIX" only when the integer code actually changes, for example 1 to
            ' 2 but not 2 to 2.
            If (Me.InsurerTypeIXField.Equals(value) <> true) Then
                Me.InsurerTypeIXField = value
                Me.RaisePropertyChanged("InsurerTypeIX")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property Name() As String
        Get
            Return Me.NameField
        End Get
        Set
            ' Reference comparison, as in ResultObject.ResultMessage: equal text held in a
            ' separate string instance still raises "Name".
            If (Object.ReferenceEquals(Me.NameField, value) <> true) Then
                Me.NameField = value
                Me.RaisePropertyChanged("Name")
            End If
        End Set
    End Property
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Sub RaisePropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
    End Sub
End Class

''' <summary>
''' Envelope that returns an array of LocationObject together with a ResultObject. The two members
''' are independent, and either is Nothing after deserialization when its element is absent.
''' </summary>
<System.SerializableAttribute(),  _
 System.Runtime.Serialization.DataContractAttribute(Namespace:="http://schemas.datacontract.org/2004/07/Business", Name:="LocationListObject"),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute()>  _
Public Class LocationListObject
    Inherits Object
    Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
    
    <System.NonSerializedAttribute()>  _
    Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
    
    ''' <summary>
    ''' Array field. The serializer fills it as a whole, and the class never creates a default empty
    ''' array.
    ''' </summary>
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private ListLocationObjectField() As LocationObject
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private ResObjectField As ResultObject
    
    Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
        Get
            Return Me.extensionDataField
        End Get
        Set
            Me.extensionDataField = value
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property ListLocationObject() As LocationObject()
        Get
            Return Me.ListLocationObjectField
        End Get
        Set
            ' Only a new array reference raises the event. Replacing an element inside the current
            ' array changes no reference, so no notification is sent.
            If (Object.ReferenceEquals(Me.ListLocationObjectField, value) <> true) Then
                Me.ListLocationObjectField = value
                Me.RaisePropertyChanged("ListLocationObject")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property ResObject() As ResultObject
        Get
            Return Me.ResObjectField
        End Get
        Set
            ' Notification covers only swapping the ResultObject instance. Changing ResultID on
            ' the nested object raises that object's own PropertyChanged, not this one.
            If (Object.ReferenceEquals(Me.ResObjectField, value) <> true) Then
                Me.ResObjectField = value
                Me.RaisePropertyChanged("ResObject")
            End If
        End Set
    End Property
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Sub RaisePropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
    End Sub
End Class

''' <summary>
''' Location record with text fields and three integer codes. It is the element type of
''' LocationListObject.ListLocationObject.
''' </summary>
<System.SerializableAttribute(),  _
 System.Runtime.Serialization.DataContractAttribute(Namespace:="http://schemas.datacontract.org/2004/07/Business", Name:="LocationObject"),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute()>  _
Public Class LocationObject
    Inherits Object
    Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
    
    <System.NonSerializedAttribute()>  _
    Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
    
    ''' <summary>
    ''' Fields are declared in alphabetical order, which matches the order DataContractSerializer
    ''' uses when no Order is given.
    ''' </summary>
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private DescriptionField As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private LocationIDField As Integer
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private NameField As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private PosAccountNoField As String
    
    ''' <summary>
    ''' Integer code with no range check. Any Integer is stored as received, and 0 also results when
    ''' the element is missing.
    ''' </summary>
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private StatusIXField As Integer
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private TypeIXField As Integer
    
    Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
        Get
            Return Me.extensionDataField
        End Get
        Set
            Me.extensionDataField = value
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property Description() As String
        Get
            Return Me.DescriptionField
        End Get
        Set
            If (Object.ReferenceEquals(Me.DescriptionField, value) <> true) Then
                Me.DescriptionField = value
                Me.RaisePropertyChanged("Description")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property LocationID() As Integer
        Get
            Return Me.LocationIDField
        End Get
        Set
            ' Value comparison. Setting the same ID twice raises "LocationID" once, on the first
            ' change.
            If (Me.LocationIDField.Equals(value) <> true) Then
                Me.LocationIDField = value
                Me.RaisePropertyChanged("LocationID")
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
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property PosAccountNo() As String
        Get
            Return Me.PosAccountNoField
        End Get
        Set
            ' Reference comparison on the string. An empty string replacing Nothing is a change,
            ' and so is a new copy of the same account text.
            If (Object.ReferenceEquals(Me.PosAccountNoField, value) <> true) Then
                Me.PosAccountNoField = value
                Me.RaisePropertyChanged("PosAccountNo")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property StatusIX() As Integer
        Get
            Return Me.StatusIXField
        End Get
        Set
            If (Me.StatusIXField.Equals(value) <> true) Then
                Me.StatusIXField = value
                Me.RaisePropertyChanged("StatusIX")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property TypeIX() As Integer
        Get
            Return Me.TypeIXField
        End Get
        Set
            ' Like StatusIX, stored without validation and announced only when the integer
            ' differs.
            If (Me.TypeIXField.Equals(value) <> true) Then
                Me.TypeIXField = value
                Me.RaisePropertyChanged("TypeIX")
            End If
        End Set
    End Property
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Sub RaisePropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
    End Sub
End Class

''' <summary>
''' Ward record holding an ID, a name and an array of rooms, plus a ResultObject under ResObject,
''' like the envelope in LocationListObject.
''' </summary>
<System.SerializableAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
 System.Runtime.Serialization.DataContractAttribute(Namespace:="http://schemas.datacontract.org/2004/07/Business", Name:="WardObject"),  _
 System.Diagnostics.DebuggerStepThroughAttribute()>  _
Public Class WardObject
    Inherits Object
    Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
    
    <System.NonSerializedAttribute()>  _
    Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private ResObjectField As ResultObject
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private RoomListField() As RoomObject
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private WardIDField As Integer
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private WardNameField As String
    
    Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
        Get
            Return Me.extensionDataField
        End Get
        Set
            Me.extensionDataField = value
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property ResObject() As ResultObject
        Get
            Return Me.ResObjectField
        End Get
        Set
            ' Swapping in a different ResultObject raises "ResObject". Editing the current one in
            ' place does not.
            If (Object.ReferenceEquals(Me.ResObjectField, value) <> true) Then
                Me.ResObjectField = value
                Me.RaisePropertyChanged("ResObject")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property RoomList() As RoomObject()
        Get
            Return Me.RoomListField
        End Get
        Set
            ' Assigning a new RoomObject array raises "RoomList". Editing entries inside the
            ' current array goes unannounced, so callers that rely on binding should assign a new
            ' array.
            If (Object.ReferenceEquals(Me.RoomListField, value) <> true) Then
                Me.RoomListField = value
                Me.RaisePropertyChanged("RoomList")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property WardID() As Integer
        Get
            Return Me.WardIDField
        End Get
        Set
            ' Value comparison on the ID. Assigning 0 when the field is already 0 raises nothing.
            If (Me.WardIDField.Equals(value) <> true) Then
                Me.WardIDField = value
                Me.RaisePropertyChanged("WardID")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property WardName() As String
        Get
            Return Me.WardNameField
        End Get
        Set
            ' Reference comparison on the string, so a distinct instance with identical text still
            ' raises "WardName".
            If (Object.ReferenceEquals(Me.WardNameField, value) <> true) Then
                Me.WardNameField = value
                Me.RaisePropertyChanged("WardName")
            End If
        End Set
    End Property
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Sub RaisePropertyChanged(ByVal propertyName As String)
        ' The name argument is passed through unchecked. A misspelt name here would raise an event
        ' that no binding for the real property responds to.
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
    End Sub
End Class

End Namespace
