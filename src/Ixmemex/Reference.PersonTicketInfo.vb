' Defines the WCF data contracts and message contracts a client uses to exchange person, ticket
' and handshake data with a SOAP service. PersonInfo and TicketInfo are serialized by the data
' contract serializer. Their property setters store a value only when it differs from the current
' one, then raise PropertyChanged, so a bound view sees each real change once. Each operation is
' modelled as a pair of classes. An envelope class marked MessageContract(IsWrapped:=false) holds
' a single Body field, whose MessageBodyMember Name is the operation element in the SOAP body. The
' Body class exposes the operation's parameters or result as ordered data members. A caller builds
' the Body, wraps it in the request envelope, and reads the reply's Body field.
Option Strict On
Option Explicit On

Imports System.Xml.Serialization
Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports System.ServiceModel

Namespace Brirezo.Ixmemex
    
    ''' <summary>
    ''' PersonInfo carries the person fields exchanged with the service. The DataContract Name and
    ''' Namespace fix the XML element, so renaming the class leaves the wire format intact while
    ''' changing Name breaks it. DebuggerStepThrough makes the debugger step over these accessors
    ''' rather than into them.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="PersonInfo", [Namespace]:="http://ixmemex.ir/")>  _
    Public Class PersonInfo
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' NonSerialized keeps the unknown-element store out of binary or SOAP formatter
        ''' serialization; the data contract serializer reaches it only through the ExtensionData
        ''' property.
        ''' </summary>
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' OptionalField lets formatter-based deserialization accept an older stream that lacks
        ''' this field, leaving it Nothing; every string field in this class carries the same
        ''' marker.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private nationalCodeField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private firstNameField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private lastNameField As String
        
        ''' <summary>
        ''' The value-type fields carry no OptionalField, so formatter-based versioning expects them
        ''' in every stream. In XML their default values are still written because their data
        ''' members are IsRequired.
        ''' </summary>
        Private sexField As Boolean
        
        Private branchIDField As System.Guid
        
        Private pathIDField As Integer
        
        Private shipTypeIDField As Integer
        
        Private birthYearField As Integer
        
        ''' <summary>
        ''' Hidden from property grids. On read, the data contract serializer stores elements this
        ''' class does not declare here, and on write it emits them again, so a read-then-send round
        ''' trip keeps them.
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
        
        ''' <summary>
        ''' nationalCode has no Order, so it is written before every numbered member.
        ''' EmitDefaultValue false leaves a Nothing value out of the XML entirely, but an empty
        ''' string is still written.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false)>  _
        Public Property nationalCode() As String
            Get
                Return Me.nationalCodeField
            End Get
            Set
                ' Strings are compared by reference, not by content. Assigning the same instance,
                ' or Nothing over Nothing, changes nothing and raises no event, while a different
                ' instance with equal text is stored and still raises PropertyChanged.
                If (Object.ReferenceEquals(Me.nationalCodeField, value) <> true) Then
                    Me.nationalCodeField = value
                    ' The event is raised after the field is updated, so a handler that reads the
                    ' property sees the new value. The string must match the property name
                    ' exactly, or bindings listening for that name will not refresh.
                    Me.RaisePropertyChanged("nationalCode")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Orders 1 and 2 place firstName and then lastName after nationalCode; like it, each is
        ''' omitted when Nothing.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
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
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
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
        ''' IsRequired makes deserialization throw when the incoming XML lacks a sex element.
        ''' EmitDefaultValue keeps its default of true here, so False is always written rather than
        ''' dropped.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=3, IsRequired:=true)>  _
        Public Property sex() As Boolean
            Get
                Return Me.sexField
            End Get
            Set
                ' Value types are compared with Equals, so setting sex to the value it already
                ' holds, such as False over False, raises no event.
                If (Me.sexField.Equals(value) <> true) Then
                    Me.sexField = value
                    Me.RaisePropertyChanged("sex")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' branchID is required. An instance whose branchID was never set still sends the Guid
        ''' default, because nothing here checks for it.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=4, IsRequired:=true)>  _
        Public Property branchID() As System.Guid
            Get
                Return Me.branchIDField
            End Get
            Set
                If (Me.branchIDField.Equals(value) <> true) Then
                    Me.branchIDField = value
                    Me.RaisePropertyChanged("branchID")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' pathID, shipTypeID and birthYear follow the same required pattern at Orders 5 to 7. An
        ''' unset field and an explicit 0 produce identical XML.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=5, IsRequired:=true)>  _
        Public Property pathID() As Integer
            Get
                Return Me.pathIDField
            End Get
            Set
                If (Me.pathIDField.Equals(value) <> true) Then
                    Me.pathIDField = value
                    Me.RaisePropertyChanged("pathID")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=6, IsRequired:=true)>  _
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
        
        ''' <summary>
        ''' No range check is applied, so any Integer, including 0 or a negative number, is stored
        ''' and sent as given.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=7, IsRequired:=true)>  _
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
        ''' Each setter in this class raises this event only when its stored value actually changes,
        ''' and passes the property's own name.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Protected, so a derived class can raise notifications for its own members. RaiseEvent
        ''' does nothing when no handler is attached, so setters run without failing before anyone
        ''' subscribes.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' TicketInfo is the ticket record exchanged with the service. Unlike PersonInfo, most members
    ''' are optional strings, and sex is held as text rather than Boolean. cost, errorCode and
    ''' ticketID are its only required members.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="TicketInfo", [Namespace]:="http://ixmemex.ir/")>  _
    Public Class TicketInfo
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' Each string field here carries OptionalField, so a formatter stream missing any of them
        ''' still loads, with that field left Nothing.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private QRField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private numberField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private nationalCodeField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private firstNameField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private lastNameField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ageTypeNameField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private personTypeNameField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private sexField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private pathNameField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private shipTypeNameField As String
        
        ''' <summary>
        ''' cost, errorCode and ticketID are the value-type fields, so they never hold Nothing and
        ''' are always written to the XML.
        ''' </summary>
        Private costField As Integer
        
        ''' <summary>
        ''' errorCode and errorDes sit in the same object as the ticket data, so one reply can carry
        ''' both. Nothing in this class reads or acts on either value.
        ''' </summary>
        Private errorCodeField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private errorDesField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private exportGateField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private downDesField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private titleField As String
        
        Private ticketIDField As Long
        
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
        ''' QR and number have no Order, so they are written ahead of every numbered member, and the
        ''' numbering for the rest starts at 2. Both are omitted when Nothing.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false)>  _
        Public Property QR() As String
            Get
                Return Me.QRField
            End Get
            Set
                ' The same reference comparison as in PersonInfo applies to every string setter
                ' here: equal text in a new instance still counts as a change.
                If (Object.ReferenceEquals(Me.QRField, value) <> true) Then
                    Me.QRField = value
                    Me.RaisePropertyChanged("QR")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false)>  _
        Public Property number() As String
            Get
                Return Me.numberField
            End Get
            Set
                If (Object.ReferenceEquals(Me.numberField, value) <> true) Then
                    Me.numberField = value
                    Me.RaisePropertyChanged("number")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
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
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=3)>  _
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
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=4)>  _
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
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=5)>  _
        Public Property ageTypeName() As String
            Get
                Return Me.ageTypeNameField
            End Get
            Set
                If (Object.ReferenceEquals(Me.ageTypeNameField, value) <> true) Then
                    Me.ageTypeNameField = value
                    Me.RaisePropertyChanged("ageTypeName")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=6)>  _
        Public Property personTypeName() As String
            Get
                Return Me.personTypeNameField
            End Get
            Set
                If (Object.ReferenceEquals(Me.personTypeNameField, value) <> true) Then
                    Me.personTypeNameField = value
                    Me.RaisePropertyChanged("personTypeName")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' sex is a String in this contract but a Boolean in PersonInfo, so moving a value between
        ''' the two needs an explicit conversion.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=7)>  _
        Public Property sex() As String
            Get
                Return Me.sexField
            End Get
            Set
                If (Object.ReferenceEquals(Me.sexField, value) <> true) Then
                    Me.sexField = value
                    Me.RaisePropertyChanged("sex")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=8)>  _
        Public Property pathName() As String
            Get
                Return Me.pathNameField
            End Get
            Set
                If (Object.ReferenceEquals(Me.pathNameField, value) <> true) Then
                    Me.pathNameField = value
                    Me.RaisePropertyChanged("pathName")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=9)>  _
        Public Property shipTypeName() As String
            Get
                Return Me.shipTypeNameField
            End Get
            Set
                If (Object.ReferenceEquals(Me.shipTypeNameField, value) <> true) Then
                    Me.shipTypeNameField = value
                    Me.RaisePropertyChanged("shipTypeName")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' cost is a required Int32. It is always written, and an unset cost is indistinguishable
        ''' from 0 in the XML.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=10, IsRequired:=true)>  _
        Public Property cost() As Integer
            Get
                Return Me.costField
            End Get
            Set
                If (Me.costField.Equals(value) <> true) Then
                    Me.costField = value
                    Me.RaisePropertyChanged("cost")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Because errorCode is required, a reply that omits it fails deserialization even when the
        ''' rest of the ticket is present.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=11, IsRequired:=true)>  _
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
        ''' errorDes, exportGate, downDes and title are optional strings at Orders 12 to 15, each
        ''' left out of the XML when Nothing.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=12)>  _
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
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=13)>  _
        Public Property exportGate() As String
            Get
                Return Me.exportGateField
            End Get
            Set
                If (Object.ReferenceEquals(Me.exportGateField, value) <> true) Then
                    Me.exportGateField = value
                    Me.RaisePropertyChanged("exportGate")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=14)>  _
        Public Property downDes() As String
            Get
                Return Me.downDesField
            End Get
            Set
                If (Object.ReferenceEquals(Me.downDesField, value) <> true) Then
                    Me.downDesField = value
                    Me.RaisePropertyChanged("downDes")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=15)>  _
        Public Property title() As String
            Get
                Return Me.titleField
            End Get
            Set
                If (Object.ReferenceEquals(Me.titleField, value) <> true) Then
                    Me.titleField = value
                    Me.RaisePropertyChanged("title")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' ticketID is the only Long member in this file. It is required, and with Order 16 it is
        ''' the last element written for a ticket.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=16, IsRequired:=true)>  _
        Public Property ticketID() As Long
            Get
                Return Me.ticketIDField
            End Get
            Set
                ' Long.Equals compares values, so reassigning the same ticket number raises no
                ' event.
                If (Me.ticketIDField.Equals(value) <> true) Then
                    Me.ticketIDField = value
                    Me.RaisePropertyChanged("ticketID")
                End If
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Each contract class has its own event and raiser, so handlers subscribe per instance,
        ''' and a PersonInfo change never reaches a TicketInfo handler.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' getHandShakeRequestBody holds the getHandShake parameters as public fields that act as data
    ''' members: branchCode first, then ci. Either one is left out of the message when Nothing.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://ixmemex.ir/")>  _
    Public Class getHandShakeRequestBody
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public branchCode As String
        
        ''' <summary>
        ''' Typed as ClientInfo, the same type the handshake reply returns in getHandShakeResult and
        ''' that the getJSPData and getPersonInfo request bodies also take.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public ci As ClientInfo
        
        ''' <summary>
        ''' The parameterless constructor lets a caller create an empty body and fill fields one at
        ''' a time; the other overload sets both fields in one step.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Arguments are stored as given with no check, so passing Nothing makes that element
        ''' disappear from the request.
        ''' </summary>
        Public Sub New(ByVal branchCode As String, ByVal ci As ClientInfo)
            MyBase.New
            Me.branchCode = branchCode
            Me.ci = ci
        End Sub
    End Class
    
    ''' <summary>
    ''' Envelope for the getHandShake reply. IsWrapped false adds no extra wrapper element, so the
    ''' Body member's Name, getHandShakeResponse, is the element read directly from the SOAP body.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class getHandShakeResponse
        
        ''' <summary>
        ''' Name and Namespace must match the element the service sends for Body to be filled from
        ''' the reply.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://ixmemex.ir/", Name:="getHandShakeResponse", Order:=0)>  _
        Public Body As getHandShakeResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As getHandShakeResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' getHandShakeResponseBody exposes the single handshake result. The member is not required, so
    ''' a reply without a getHandShakeResult element deserializes with the field left Nothing.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://ixmemex.ir/")>  _
    Public Class getHandShakeResponseBody
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public getHandShakeResult As ClientInfo
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal getHandShakeResult As ClientInfo)
            MyBase.New
            Me.getHandShakeResult = getHandShakeResult
        End Sub
    End Class
    
    ''' <summary>
    ''' getJSPDataRequestBody carries the ci value as the sole parameter of getJSPData.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://ixmemex.ir/")>  _
    Public Class getJSPDataRequestBody
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public ci As ClientInfo
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal ci As ClientInfo)
            MyBase.New
            Me.ci = ci
        End Sub
    End Class
    
    ''' <summary>
    ''' Envelope for the getJSPData reply; its Body is read from the getJSPDataResponse element.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class getJSPDataResponse
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://ixmemex.ir/", Name:="getJSPDataResponse", Order:=0)>  _
        Public Body As getJSPDataResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As getJSPDataResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' getPersonInfoRequestBody sends ci at Order 0 and NationalCode at Order 1. Element names come
    ''' from the field names, so this one is NationalCode, capitalised unlike PersonInfo's
    ''' nationalCode, and renaming a field changes the wire name.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://ixmemex.ir/")>  _
    Public Class getPersonInfoRequestBody
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public ci As ClientInfo
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public NationalCode As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal ci As ClientInfo, ByVal NationalCode As String)
            MyBase.New
            Me.ci = ci
            Me.NationalCode = NationalCode
        End Sub
    End Class
    
    ''' <summary>
    ''' Envelope for a getGroupTicketStat request; the Body member's Name, getGroupTicketStat,
    ''' becomes the operation element in the SOAP body.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class getGroupTicketStatRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://ixmemex.ir/", Name:="getGroupTicketStat", Order:=0)>  _
        Public Body As getGroupTicketStatRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As getGroupTicketStatRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' To call the handshake, build a getHandShakeRequestBody and pass it to this envelope; the
    ''' Body Name getHandShake selects the operation element.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class getHandShakeRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://ixmemex.ir/", Name:="getHandShake", Order:=0)>  _
        Public Body As getHandShakeRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As getHandShakeRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Envelope for a getJSPData request; it wraps getJSPDataRequestBody under the getJSPData
    ''' element.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class getJSPDataRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://ixmemex.ir/", Name:="getJSPData", Order:=0)>  _
        Public Body As getJSPDataRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As getJSPDataRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' getJSPDataResponseBody exposes the getJSPData result as a JSPDATA value. It is left Nothing
    ''' when the reply omits that element.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://ixmemex.ir/")>  _
    Public Class getJSPDataResponseBody
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public getJSPDataResult As JSPDATA
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal getJSPDataResult As JSPDATA)
            MyBase.New
            Me.getJSPDataResult = getJSPDataResult
        End Sub
    End Class
    
    ''' <summary>
    ''' Envelope for a getPersonInfo request; it wraps getPersonInfoRequestBody under the
    ''' getPersonInfo element.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class getPersonInfoRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://ixmemex.ir/", Name:="getPersonInfo", Order:=0)>  _
        Public Body As getPersonInfoRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As getPersonInfoRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Envelope for the getPersonInfo reply, read from the getPersonInfoResponse element.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class getPersonInfoResponse
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://ixmemex.ir/", Name:="getPersonInfoResponse", Order:=0)>  _
        Public Body As getPersonInfoResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As getPersonInfoResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' The getPersonInfo result is typed PersonCheck rather than the PersonInfo contract above, so
    ''' code reading this reply must not assume PersonInfo's members.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://ixmemex.ir/")>  _
    Public Class getPersonInfoResponseBody
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public getPersonInfoResult As PersonCheck
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal getPersonInfoResult As PersonCheck)
            MyBase.New
            Me.getPersonInfoResult = getPersonInfoResult
        End Sub
    End Class
End Namespace
