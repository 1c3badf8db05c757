' Defines four data-contract classes that carry practitioner and service data through
' DataContractSerializer under one shared contract namespace. Each class keeps its values in
' private backing fields and exposes them through DataMember properties that the serializer reads
' and writes. Each setter raises PropertyChanged only when the stored value differs, so bound
' views see the change. ServiceListObject and ServiceAmountListObject wrap an array of item
' objects next to a ResultObject, while PractitionerObject and ServiceObject hold scalar values.
' Every class also keeps unrecognised XML in ExtensionData, so members from a newer contract
' survive a read-then-write round trip.
Imports System.ServiceModel
Imports Newtonsoft.Json

Namespace Brirezo.EvveroGeneral

    ''' <summary>
    ''' The wire identity comes from the DataContract Name and Namespace, not from the VB class
    ''' name. Renaming the class leaves messages compatible, but changing either attribute value
    ''' stops this type from matching incoming XML. DebuggerStepThrough makes the debugger step over
    ''' these accessors.
    ''' </summary>
    <System.SerializableAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"), _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://schemas.datacontract.org/2004/07/Business", Name:="PractitionerObject"), _
     System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Class PractitionerObject
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' NonSerialized keeps this field out of the binary serialization that the Serializable
        ''' attribute enables. A binary copy of the object therefore loses any unknown members,
        ''' while DataContractSerializer still round-trips them through the ExtensionData property.
        ''' </summary>
        <System.NonSerializedAttribute()> _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject

        ''' <summary>
        ''' OptionalField lets binary deserialization accept a stream that lacks this field without
        ''' throwing. The field then keeps its default, which is Nothing for strings and 0 for
        ''' integers.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()> _
        Private FirstNameField As String

        ''' <summary>
        ''' When ID is missing from a message it stays 0, which cannot be told apart from a genuine
        ''' ID of 0.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()> _
        Private IDField As Integer

        <System.Runtime.Serialization.OptionalFieldAttribute()> _
        Private LastNameField As String

        <System.Runtime.Serialization.OptionalFieldAttribute()> _
        Private PractitionerNameField As String

        <System.Runtime.Serialization.OptionalFieldAttribute()> _
        Private RegisterationNoField As String

        <System.Runtime.Serialization.OptionalFieldAttribute()> _
        Private ResObjectField As ResultObject

        ''' <summary>
        ''' DataContractSerializer fills this on read with any elements it has no member for and
        ''' writes them back out on serialization. It raises no PropertyChanged because it is not
        ''' part of the visible data.
        ''' </summary>
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set(ByVal value As System.Runtime.Serialization.ExtensionDataObject)
                Me.extensionDataField = value
            End Set
        End Property

        ''' <summary>
        ''' Because DataMember sits on the property, deserialization goes through this setter, and
        ''' the element name is the property name, so renaming the property changes the wire format.
        ''' With no Order given, members are written alphabetically: FirstName, ID, LastName,
        ''' PractitionerName, RegisterationNo, ResObject.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()> _
        Public Property FirstName() As String
            Get
                Return Me.FirstNameField
            End Get
            Set(ByVal value As String)
                ' Strings are compared by reference, not by content. Assigning the same instance
                ' twice raises nothing. Assigning an equal string built separately, such as New
                ' String("Ann") after "Ann", does raise the event.
                If (Object.ReferenceEquals(Me.FirstNameField, value) <> True) Then
                    Me.FirstNameField = value
                    ' The literal must match the property name exactly; if the property is renamed
                    ' without updating this string, listeners bound by name stop updating.
                    Me.RaisePropertyChanged("FirstName")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()> _
        Public Property ID() As Integer
            Get
                Return Me.IDField
            End Get
            Set(ByVal value As Integer)
                ' Integers compare by value: setting ID to 5 twice raises the event once. Setting
                ' 0 on a fresh object raises nothing, because 0 is already the default.
                If (Me.IDField.Equals(value) <> True) Then
                    Me.IDField = value
                    Me.RaisePropertyChanged("ID")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()> _
        Public Property LastName() As String
            Get
                Return Me.LastNameField
            End Get
            Set(ByVal value As String)
                If (Object.ReferenceEquals(Me.LastNameField, value) <> True) Then
                    Me.LastNameField = value
                    Me.RaisePropertyChanged("LastName")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()> _
        Public Property PractitionerName() As String
            Get
                Return Me.PractitionerNameField
            End Get
            Set(ByVal value As String)
                If (Object.ReferenceEquals(Me.PractitionerNameField, value) <> True) Then
                    Me.PractitionerNameField = value
                    Me.RaisePropertyChanged("PractitionerName")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()> _
        Public Property RegisterationNo() As String
            Get
                Return Me.RegisterationNoField
            End Get
            Set(ByVal value As String)
                If (Object.ReferenceEquals(Me.RegisterationNoField, value) <> True) Then
                    Me.RegisterationNoField = value
                    Me.RaisePropertyChanged("RegisterationNo")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()> _
        Public Property ResObject() As ResultObject
            Get
                Return Me.ResObjectField
            End Get
            Set(ByVal value As ResultObject)
                ' Only replacing the ResultObject instance raises the event. Changing members
                ' inside the instance already held here goes unnoticed by this class.
                If (Object.ReferenceEquals(Me.ResObjectField, value) <> True) Then
                    Me.ResObjectField = value
                    Me.RaisePropertyChanged("ResObject")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Listeners subscribe here. Nothing is raised from the ExtensionData setter or from
        ''' changes inside held objects or arrays.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' RaiseEvent does nothing when no handler is attached, so setters are safe to call before
        ''' anyone subscribes. Me is passed as the sender. It is Protected so a derived class can
        ''' signal its own property names.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

    ''' <summary>
    ''' Pairs an array of ServiceObject items with a ResultObject under the contract name
    ''' ServiceListObject. Its members serialize in the order ListService, then ResObject.
    ''' </summary>
    <System.SerializableAttribute(), _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://schemas.datacontract.org/2004/07/Business", Name:="ServiceListObject"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")> _
    Public Class ServiceListObject
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged

        <System.NonSerializedAttribute()> _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject

        ''' <summary>
        ''' This stays Nothing when the element is absent from the message, which is distinct from
        ''' an empty array. Code that reads ListService must handle both cases.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()> _
        Private ListServiceField() As ServiceObject

        <System.Runtime.Serialization.OptionalFieldAttribute()> _
        Private ResObjectField As ResultObject

        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set(ByVal value As System.Runtime.Serialization.ExtensionDataObject)
                Me.extensionDataField = value
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()> _
        Public Property ListService() As ServiceObject()
            Get
                Return Me.ListServiceField
            End Get
            Set(ByVal value As ServiceObject())
                ' Only assigning a different array raises the event. Replacing or editing elements
                ' of the current array in place raises nothing, so a caller that needs
                ' notification must assign a new array.
                If (Object.ReferenceEquals(Me.ListServiceField, value) <> True) Then
                    Me.ListServiceField = value
                    Me.RaisePropertyChanged("ListService")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()> _
        Public Property ResObject() As ResultObject
            Get
                Return Me.ResObjectField
            End Get
            Set(ByVal value As ResultObject)
                If (Object.ReferenceEquals(Me.ResObjectField, value) <> True) Then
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
    ''' Describes one service entry that travels as an element of ServiceListObject.ListService. Its
    ''' five members serialize alphabetically: CategoryName, GroupName, MasterServiceID, OTName,
    ''' ServiceName.
    ''' </summary>
    <System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"), _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://schemas.datacontract.org/2004/07/Business", Name:="ServiceObject")> _
    Public Class ServiceObject
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged

        <System.NonSerializedAttribute()> _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject

        <System.Runtime.Serialization.OptionalFieldAttribute()> _
        Private CategoryNameField As String

        <System.Runtime.Serialization.OptionalFieldAttribute()> _
        Private GroupNameField As String

        ''' <summary>
        ''' An absent MasterServiceID leaves 0 here, the same value an explicit 0 would give.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()> _
        Private MasterServiceIDField As Integer

        <System.Runtime.Serialization.OptionalFieldAttribute()> _
        Private OTNameField As String

        <System.Runtime.Serialization.OptionalFieldAttribute()> _
        Private ServiceNameField As String

        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set(ByVal value As System.Runtime.Serialization.ExtensionDataObject)
                Me.extensionDataField = value
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()> _
        Public Property CategoryName() As String
            Get
                Return Me.CategoryNameField
            End Get
            Set(ByVal value As String)
                ' As with the other string setters, this reference comparison treats a separately
                ' built but equal string as a change and raises the event.
                If (Object.ReferenceEquals(Me.CategoryNameField, value) <> True) Then
                    Me.CategoryNameField = value
                    Me.RaisePropertyChanged("CategoryName")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()> _
        Public Property GroupName() As String
            Get
                Return Me.GroupNameField
            End Get
            Set(ByVal value As String)
                If (Object.ReferenceEquals(Me.GroupNameField, value) <> True) Then
                    Me.GroupNameField = value
                    Me.RaisePropertyChanged("GroupName")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()> _
        Public Property MasterServiceID() As Integer
            Get
                Return Me.MasterServiceIDField
            End Get
            Set(ByVal value As Integer)
                ' The value comparison means repeating the current ID raises nothing, for example
                ' setting 12 when 12 is already stored.
                If (Me.MasterServiceIDField.Equals(value) <> True) Then
                    Me.MasterServiceIDField = value
                    Me.RaisePropertyChanged("MasterServiceID")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()> _
        Public Property OTName() As String
            Get
                Return Me.OTNameField
            End Get
            Set(ByVal value As String)
                If (Object.ReferenceEquals(Me.OTNameField, value) <> True) Then
                    Me.OTNameField = value
                    Me.RaisePropertyChanged("OTName")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()> _
        Public Property ServiceName() As String
            Get
                Return Me.ServiceNameField
            End Get
            Set(ByVal value As String)
                If (Object.ReferenceEquals(Me.ServiceNameField, value) <> True) Then
                    Me.ServiceNameField = value
                    Me.RaisePropertyChanged("ServiceName")
                End If
            End Set
        End Property

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

    ''' <summary>
    ''' Pairs an array of ServiceAmountObject items with a ResultObject under the contract name
    ''' ServiceAmountListObject. It follows the same notification and extension-data rules as
    ''' ServiceListObject.
    ''' </summary>
    <System.SerializableAttribute(), _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://schemas.datacontract.org/2004/07/Business", Name:="ServiceAmountListObject"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")> _
    Public Class ServiceAmountListObject
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged

        <System.NonSerializedAttribute()> _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject

        ''' <summary>
        ''' This may be Nothing after deserialization when the message omits the list. An empty
        ''' array is written as an empty element, while Nothing is written as a nil element.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()> _
        Private ListServiceAmountField() As ServiceAmountObject

        <System.Runtime.Serialization.OptionalFieldAttribute()> _
        Private ResObjectField As ResultObject

        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set(ByVal value As System.Runtime.Serialization.ExtensionDataObject)
                Me.extensionDataField = value
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()> _
        Public Property ListServiceAmount() As ServiceAmountObject()
            Get
                Return Me.ListServiceAmountField
            End Get
            Set(ByVal value As ServiceAmountObject())
                ' The reference comparison ignores changes made inside the current array; only
                ' assigning a new array notifies listeners.
                If (Object.ReferenceEquals(Me.ListServiceAmountField, value) <> True) Then
                    Me.ListServiceAmountField = value
                    Me.RaisePropertyChanged("ListServiceAmount")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()> _
        Public Property ResObject() As ResultObject
            Get
                Return Me.ResObjectField
            End Get
            Set(ByVal value As ResultObject)
                ' Assigning the ResultObject already held here is a no-op with no event; any other
                ' instance, including Nothing after a value, raises ResObject.
                If (Object.ReferenceEquals(Me.ResObjectField, value) <> True) Then
                    Me.ResObjectField = value
                    Me.RaisePropertyChanged("ResObject")
                End If
            End Set
        End Property

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' This sender and name pattern matches the other three classes, so a single handler can
        ''' serve any of them by switching on PropertyName.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

End Namespace
