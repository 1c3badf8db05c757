' Declares four data contracts, JSPSeaPath, JSPShipType, PersonCheck and JSPResult, which the data
' contract serializer maps to and from XML elements under the namespace given in each DataContract
' attribute. Each class follows one pattern: private backing fields, public properties marked as
' data members, an ExtensionData slot for unread elements, and a PropertyChanged event raised by a
' shared helper. Each setter stores and notifies only when the new value differs, by value for
' numbers and flags and by reference for strings. Every Integer and Boolean member is required on
' the wire, and every String member is left out while it is Nothing.
Namespace Brirezo.Ixmemex
    
    ''' <summary>
    ''' Carries one path record: pathID and pathName, the IDs and names of its from and to ports,
    ''' and the pathAvb flag. Incoming XML is matched against the contract Name in this attribute,
    ''' not the class name. DebuggerStepThrough makes the debugger step over these members.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="JSPSeaPath", [Namespace]:="http://ixmemex.ir/"),  _
     System.SerializableAttribute()>  _
    Public Class JSPSeaPath
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Receives elements the serializer reads but cannot map to a member, so they are written
        ''' back unchanged when the object is serialized again. NonSerialized keeps this slot out of
        ''' the formatter-based serialization that the Serializable attribute enables.
        ''' </summary>
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        Private pathIDField As Integer
        
        ''' <summary>
        ''' OptionalField lets formatter-based deserialization accept a stream that lacks this field
        ''' instead of failing. It does not change how the data contract serializer treats the
        ''' pathName element.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private pathNameField As String
        
        Private fromPortIDField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private fromPortNameField As String
        
        Private toPortIDField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private toPornNameField As String
        
        Private pathAvbField As Boolean
        
        ''' <summary>
        ''' Plain pass-through with no change notification, unlike the data-member properties below.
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
        ''' Members without an Order come first, sorted alphabetically, so the element sequence is
        ''' pathID, pathName, then fromPortID (2) through pathAvb (6). IsRequired makes
        ''' deserialization throw when this element is absent, and because EmitDefaultValue stays
        ''' true, a value of 0 is still written.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true)>  _
        Public Property pathID() As Integer
            Get
                Return Me.pathIDField
            End Get
            Set
                ' Integer Equals compares by value. Setting pathID from 5 to 5 does nothing, while
                ' setting it from 5 to 6 stores the new value and raises PropertyChanged.
                If (Me.pathIDField.Equals(value) <> true) Then
                    Me.pathIDField = value
                    Me.RaisePropertyChanged("pathID")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' With EmitDefaultValue false, a Nothing pathName is omitted rather than written as nil,
        ''' and a missing element leaves the field Nothing. An empty string is not the default, so
        ''' it is still written.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false)>  _
        Public Property pathName() As String
            Get
                Return Me.pathNameField
            End Get
            Set
                ' ReferenceEquals compares string instances, not text. Assigning a different
                ' instance with the same characters still stores it and raises the event, while
                ' reassigning the same instance, or Nothing over Nothing, does nothing.
                If (Object.ReferenceEquals(Me.pathNameField, value) <> true) Then
                    Me.pathNameField = value
                    Me.RaisePropertyChanged("pathName")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Order 2 places fromPortID right after the unordered pathID and pathName. Elements that
        ''' arrive out of this sequence are not read into their members, so a required one then
        ''' fails as missing.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true, Order:=2)>  _
        Public Property fromPortID() As Integer
            Get
                Return Me.fromPortIDField
            End Get
            Set
                If (Me.fromPortIDField.Equals(value) <> true) Then
                    Me.fromPortIDField = value
                    Me.RaisePropertyChanged("fromPortID")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=3)>  _
        Public Property fromPortName() As String
            Get
                Return Me.fromPortNameField
            End Get
            Set
                If (Object.ReferenceEquals(Me.fromPortNameField, value) <> true) Then
                    Me.fromPortNameField = value
                    Me.RaisePropertyChanged("fromPortName")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true, Order:=4)>  _
        Public Property toPortID() As Integer
            Get
                Return Me.toPortIDField
            End Get
            Set
                If (Me.toPortIDField.Equals(value) <> true) Then
                    Me.toPortIDField = value
                    Me.RaisePropertyChanged("toPortID")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' The element name is taken from the property name exactly as spelled here, so the other
        ''' side of the exchange must use toPornName.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=5)>  _
        Public Property toPornName() As String
            Get
                Return Me.toPornNameField
            End Get
            Set
                If (Object.ReferenceEquals(Me.toPornNameField, value) <> true) Then
                    Me.toPornNameField = value
                    Me.RaisePropertyChanged("toPornName")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Highest Order in this contract, so pathAvb is the last element. Being required, a false
        ''' value is still written and must be present on input.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true, Order:=6)>  _
        Public Property pathAvb() As Boolean
            Get
                Return Me.pathAvbField
            End Get
            Set
                If (Me.pathAvbField.Equals(value) <> true) Then
                    Me.pathAvbField = value
                    Me.RaisePropertyChanged("pathAvb")
                End If
            End Set
        End Property
        
        <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ComponentModel", "4.0.0.0")>  _
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Copies the event delegate into a local before testing it, so a handler removed on
        ''' another thread between the test and the call cannot cause a null reference. The name
        ''' passed by each setter must match its property, or bound listeners will not refresh that
        ''' property.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    ''' <summary>
    ''' Carries a ship type: shipTypeID, an optional shipTypeName and the shipTypeAvb flag. The
    ''' element order is shipTypeID and shipTypeName (alphabetical, no Order), then shipTypeAvb at
    ''' Order 2.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="JSPShipType", [Namespace]:="http://ixmemex.ir/"),  _
     System.SerializableAttribute()>  _
    Public Class JSPShipType
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        Private shipTypeIDField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private shipTypeNameField As String
        
        Private shipTypeAvbField As Boolean
        
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Required and always emitted, so an unset ID goes out as 0 rather than being omitted.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true)>  _
        Public Property shipTypeID() As Integer
            Get
                Return Me.shipTypeIDField
            End Get
            Set
                If (Me.shipTypeIDField.Equals(value) <> true) Then
                    Me.shipTypeIDField = value
                    Me.RaisePropertyChanged("shipTypeID")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false)>  _
        Public Property shipTypeName() As String
            Get
                Return Me.shipTypeNameField
            End Get
            Set
                ' Same reference comparison as the other string setters: equal text held in a new
                ' instance still raises PropertyChanged.
                If (Object.ReferenceEquals(Me.shipTypeNameField, value) <> true) Then
                    Me.shipTypeNameField = value
                    Me.RaisePropertyChanged("shipTypeName")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' A missing shipTypeAvb element makes deserialization throw, because Boolean members here
        ''' cannot fall back to a default.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true, Order:=2)>  _
        Public Property shipTypeAvb() As Boolean
            Get
                Return Me.shipTypeAvbField
            End Get
            Set
                If (Me.shipTypeAvbField.Equals(value) <> true) Then
                    Me.shipTypeAvbField = value
                    Me.RaisePropertyChanged("shipTypeAvb")
                End If
            End Set
        End Property
        
        <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ComponentModel", "4.0.0.0")>  _
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' Same snapshot-then-invoke pattern as in JSPSeaPath, so one class's handlers never
            ' see another class's events.
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    ''' <summary>
    ''' Holds a person's details and an errorCode and errorDes pair in one record. Element order is
    ''' firstName, lastName and passengerTypeID (no Order, alphabetical), then nationalCode 3,
    ''' birthYear 4, sex 5, errorCode 6 and errorDes 7.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="PersonCheck", [Namespace]:="http://ixmemex.ir/"),  _
     System.SerializableAttribute()>  _
    Public Class PersonCheck
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private firstNameField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private lastNameField As String
        
        Private passengerTypeIDField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private nationalCodeField As String
        
        Private birthYearField As Integer
        
        Private sexField As Boolean
        
        ''' <summary>
        ''' Paired with errorDesField. The error number is required on the wire, but its text may be
        ''' absent.
        ''' </summary>
        Private errorCodeField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private errorDesField As String
        
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false)>  _
        Public Property firstName() As String
            Get
                Return Me.firstNameField
            End Get
            Set
                If (Object.ReferenceEquals(Me.firstNameField, value) <> true) Then
                    Me.firstNameField = value
                    Me.RaisePropertyChanged("firstName")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false)>  _
        Public Property lastName() As String
            Get
                Return Me.lastNameField
            End Get
            Set
                If (Object.ReferenceEquals(Me.lastNameField, value) <> true) Then
                    Me.lastNameField = value
                    Me.RaisePropertyChanged("lastName")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Has no Order, so it sorts alphabetically after firstName and lastName. It is still
        ''' required, so a record without it fails to deserialize.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true)>  _
        Public Property passengerTypeID() As Integer
            Get
                Return Me.passengerTypeIDField
            End Get
            Set
                If (Me.passengerTypeIDField.Equals(value) <> true) Then
                    Me.passengerTypeIDField = value
                    Me.RaisePropertyChanged("passengerTypeID")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Kept as a String, so the serializer applies no numeric check and leading zeros survive.
        ''' It is omitted from output while Nothing.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=3)>  _
        Public Property nationalCode() As String
            Get
                Return Me.nationalCodeField
            End Get
            Set
                If (Object.ReferenceEquals(Me.nationalCodeField, value) <> true) Then
                    Me.nationalCodeField = value
                    Me.RaisePropertyChanged("nationalCode")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' A plain Integer with no range check in the setter. Any value, including 0 for an unset
        ''' year, is stored and sent.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true, Order:=4)>  _
        Public Property birthYear() As Integer
            Get
                Return Me.birthYearField
            End Get
            Set
                If (Me.birthYearField.Equals(value) <> true) Then
                    Me.birthYearField = value
                    Me.RaisePropertyChanged("birthYear")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Required Boolean. Both values are always written, and a missing element makes
        ''' deserialization throw.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true, Order:=5)>  _
        Public Property sex() As Boolean
            Get
                Return Me.sexField
            End Get
            Set
                If (Me.sexField.Equals(value) <> true) Then
                    Me.sexField = value
                    Me.RaisePropertyChanged("sex")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Required even when there is no error. A record read without an errorCode element throws
        ''' instead of defaulting to 0.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true, Order:=6)>  _
        Public Property errorCode() As Integer
            Get
                Return Me.errorCodeField
            End Get
            Set
                If (Me.errorCodeField.Equals(value) <> true) Then
                    Me.errorCodeField = value
                    Me.RaisePropertyChanged("errorCode")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Highest Order in PersonCheck, so errorDes is last and is dropped from output whenever it
        ''' is Nothing.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=7)>  _
        Public Property errorDes() As String
            Get
                Return Me.errorDesField
            End Get
            Set
                If (Object.ReferenceEquals(Me.errorDesField, value) <> true) Then
                    Me.errorDesField = value
                    Me.RaisePropertyChanged("errorDes")
                End If
            End Set
        End Property
        
        <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ComponentModel", "4.0.0.0")>  _
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Setters call this only after storing the new value, so a handler reading the property
        ''' inside the event sees the updated value.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    ''' <summary>
    ''' Reports an outcome as the ResultValue and ResultDes strings plus HasError and ErrorCode. The
    ''' two error members are set independently, so nothing here forces a nonzero ErrorCode when
    ''' HasError is True. Element order is ResultValue, then ResultDes 1, HasError 2 and ErrorCode
    ''' 3.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="JSPResult", [Namespace]:="http://ixmemex.ir/"),  _
     System.SerializableAttribute()>  _
    Public Class JSPResult
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ResultValueField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ResultDesField As String
        
        Private HasErrorField As Boolean
        
        ''' <summary>
        ''' Its element is ErrorCode with a capital E. XML names are case-sensitive, so this does
        ''' not match PersonCheck's errorCode element.
        ''' </summary>
        Private ErrorCodeField As Integer
        
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        ''' <summary>
        ''' ResultValue has no Order, so it sorts before every ordered member and is the first
        ''' element. Like ResultDes, it is omitted while Nothing.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false)>  _
        Public Property ResultValue() As String
            Get
                Return Me.ResultValueField
            End Get
            Set
                If (Object.ReferenceEquals(Me.ResultValueField, value) <> true) Then
                    Me.ResultValueField = value
                    Me.RaisePropertyChanged("ResultValue")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public Property ResultDes() As String
            Get
                Return Me.ResultDesField
            End Get
            Set
                If (Object.ReferenceEquals(Me.ResultDesField, value) <> true) Then
                    Me.ResultDesField = value
                    Me.RaisePropertyChanged("ResultDes")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true, Order:=2)>  _
        Public Property HasError() As Boolean
            Get
                Return Me.HasErrorField
            End Get
            Set
                ' Boolean Equals by value: setting HasError to True twice raises PropertyChanged
                ' once.
                If (Me.HasErrorField.Equals(value) <> true) Then
                    Me.HasErrorField = value
                    Me.RaisePropertyChanged("HasError")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Required and always written, so a success result with no error still carries 0 here.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true, Order:=3)>  _
        Public Property ErrorCode() As Integer
            Get
                Return Me.ErrorCodeField
            End Get
            Set
                If (Me.ErrorCodeField.Equals(value) <> true) Then
                    Me.ErrorCodeField = value
                    Me.RaisePropertyChanged("ErrorCode")
                End If
            End Set
        End Property
        
        <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ComponentModel", "4.0.0.0")>  _
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Deserialization sets members through the properties before any handler can be attached,
        ''' so no PropertyChanged events fire while a JSPResult is being read.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
End Namespace
