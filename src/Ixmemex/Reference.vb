' Defines two serializable data contracts for a service exchange. ClientInfo carries a client's
' two required GUIDs, an optional IP and name, and an error flag with a description. JSPDATA
' carries optional arrays of JSPSeaPath and JSPShipType with the same error flag and description
' pattern. Both keep unrecognised incoming members in ExtensionData so they are written back out
' when the object is serialized again. Each setter stores the value and raises PropertyChanged
' only when the new value differs from the stored one.
Option Strict On
Option Explicit On


Namespace Brirezo.Ixmemex
    
    ''' <summary>
    ''' DataContractSerializer writes members that have no Order first, in alphabetical order. Here
    ''' that is clientGUID, then clientToken. It then writes clientIP (2), HasError (3), ErrorDes
    ''' (4) and ClientName (5) in ascending Order.
    ''' </summary>
    <System.Serializable(),  _
     System.Runtime.Serialization.DataContractAttribute(Namespace:="http://seatickets.example/", Name:="ClientInfo"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class ClientInfo
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' NonSerialized keeps the extension data out of the binary formatter's output. It still
        ''' holds unknown data-contract members captured during deserialization.
        ''' </summary>
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' Backs a DataMember with IsRequired set, so deserialization fails when the incoming
        ''' message lacks this element.
        ''' </summary>
        Private clientGUIDField As System.Guid
        
        Private clientTokenField As System.Guid
        
        ''' <summary>
        ''' OptionalField lets binary deserialization of a stream without this field succeed,
        ''' leaving it Nothing.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private clientIPField As String
        
        ''' <summary>
        ''' Has no OptionalField, unlike the string fields, so binary streams are expected to
        ''' contain it.
        ''' </summary>
        Private HasErrorField As Boolean
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ErrorDesField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ClientNameField As String
        
        <Global.System.ComponentModel.BrowsableAttribute(false)>  _
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true)>  _
        Public Property clientGUID() As System.Guid
            Get
                Return Me.clientGUIDField
            End Get
            Set
                ' Guid comparison is by value, so assigning the GUID already stored raises no
                ' event.
                If (Me.clientGUIDField.Equals(value) <> true) Then
                    Me.clientGUIDField = value
                    ' The property name sent with the event comes from StringDecoder.Decode with a
                    ' numeric key. Each setter passes its own key.
                    Me.RaisePropertyChanged(StringDecoding.StringDecoder.Decode(60400))
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true)>  _
        Public Property clientToken() As System.Guid
            Get
                Return Me.clientTokenField
            End Get
            Set
                If (Me.clientTokenField.Equals(value) <> true) Then
                    Me.clientTokenField = value
                    Me.RaisePropertyChanged(StringDecoding.StringDecoder.Decode(60421))
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' EmitDefaultValue false omits the element when clientIP is Nothing. A non-null string,
        ''' even an empty one, is written.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
        Public Property clientIP() As String
            Get
                Return Me.clientIPField
            End Get
            Set
                ' This is a reference comparison. A different string instance with the same text
                ' counts as a change and raises the event. Assigning Nothing when the field is
                ' already Nothing does not.
                If (Object.ReferenceEquals(Me.clientIPField, value) <> true) Then
                    Me.clientIPField = value
                    Me.RaisePropertyChanged(StringDecoding.StringDecoder.Decode(60444))
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' EmitDefaultValue is left at its default, so False is still written. The element must be
        ''' present on input.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=3, IsRequired:=true)>  _
        Public Property HasError() As Boolean
            Get
                Return Me.HasErrorField
            End Get
            Set
                If (Me.HasErrorField.Equals(value) <> true) Then
                    Me.HasErrorField = value
                    Me.RaisePropertyChanged(StringDecoding.StringDecoder.Decode(60461))
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Like clientIP, a Nothing description is left out of the output, so receivers see it
        ''' missing rather than empty.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=4)>  _
        Public Property ErrorDes() As String
            Get
                Return Me.ErrorDesField
            End Get
            Set
                If (Object.ReferenceEquals(Me.ErrorDesField, value) <> true) Then
                    Me.ErrorDesField = value
                    Me.RaisePropertyChanged(StringDecoding.StringDecoder.Decode(60478))
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=5)>  _
        Public Property ClientName() As String
            Get
                Return Me.ClientNameField
            End Get
            Set
                If (Object.ReferenceEquals(Me.ClientNameField, value) <> true) Then
                    Me.ClientNameField = value
                    Me.RaisePropertyChanged(StringDecoding.StringDecoder.Decode(60495))
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Raised by RaisePropertyChanged after a setter has already stored the new value, so
        ''' handlers read the updated property.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' RaiseEvent does nothing when no handler is attached, so setters work without listeners.
        ''' Being Protected, derived classes can also raise the event.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' The two list members have no Order, so they are written first, alphabetically:
    ''' JSPSeaPathList, then JSPShipTypeList. HasError (2) and ErrorDes (3) follow.
    ''' </summary>
    <System.Serializable(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Namespace:="http://seatickets.example/", Name:="JSPDATA"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class JSPDATA
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private JSPSeaPathListField() As JSPSeaPath
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private JSPShipTypeListField() As JSPShipType
        
        Private HasErrorField As Boolean
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ErrorDesField As String
        
        <Global.System.ComponentModel.BrowsableAttribute(false)>  _
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        ''' <summary>
        ''' A Nothing array is omitted from the output. An empty array is not a default value, so it
        ''' is written as an empty element.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false)>  _
        Public Property JSPSeaPathList() As JSPSeaPath()
            Get
                Return Me.JSPSeaPathListField
            End Get
            Set
                ' Arrays are compared by reference. Changing elements inside the same array raises
                ' no event; only assigning a different array instance does.
                If (Object.ReferenceEquals(Me.JSPSeaPathListField, value) <> true) Then
                    Me.JSPSeaPathListField = value
                    Me.RaisePropertyChanged(StringDecoding.StringDecoder.Decode(60516))
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false)>  _
        Public Property JSPShipTypeList() As JSPShipType()
            Get
                Return Me.JSPShipTypeListField
            End Get
            Set
                ' The same reference rule applies to the ship-type array. Reassigning the
                ' identical array instance is ignored.
                If (Object.ReferenceEquals(Me.JSPShipTypeListField, value) <> true) Then
                    Me.JSPShipTypeListField = value
                    Me.RaisePropertyChanged(StringDecoding.StringDecoder.Decode(60545))
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=2, IsRequired:=true)>  _
        Public Property HasError() As Boolean
            Get
                Return Me.HasErrorField
            End Get
            Set
                ' Boolean comparison by value: setting the current flag again raises no event.
                If (Me.HasErrorField.Equals(value) <> true) Then
                    Me.HasErrorField = value
                    ' Uses the same decode key as ClientInfo.HasError, so both contracts report an
                    ' identical property name for this flag.
                    Me.RaisePropertyChanged(StringDecoding.StringDecoder.Decode(60461))
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=3)>  _
        Public Property ErrorDes() As String
            Get
                Return Me.ErrorDesField
            End Get
            Set
                If (Object.ReferenceEquals(Me.ErrorDesField, value) <> true) Then
                    Me.ErrorDesField = value
                    ' Shares its decode key with ClientInfo.ErrorDes, matching the
                    ' error-description member of both contracts.
                    Me.RaisePropertyChanged(StringDecoding.StringDecoder.Decode(60478))
                End If
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' Sender is this instance, and the arguments carry only the property name, not the old
            ' or new value.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
End Namespace
