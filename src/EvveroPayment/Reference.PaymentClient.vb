' Describes a payment record exchanged with a remote payment service, and a client that sends it.
' PaymentObject is a data contract: each value sits in a private field marked optional and is
' exposed through a DataMember property whose setter raises PropertyChanged only when the value
' actually changes. ExtensionData holds any elements the contract does not declare.
' PaymentServiceClient builds its channel from configuration or from a binding and address passed
' in. Each of its two operations hands its arguments to that channel and returns whatever the
' service replies; the types meet in RecordPayment, which takes a PaymentObject and returns a
' ResultObject.
Option Strict On
Option Explicit On

Imports System.Runtime.Serialization

Namespace Brirezo.EvveroPayment
    
    ''' <summary>
    ''' The serializer writes and expects the contract name and namespace given in
    ''' DataContractAttribute, not the class name. Renaming the class leaves the XML unchanged, but
    ''' editing these attribute values breaks matching with the service.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="PaymentObject", [Namespace]:="http://schemas.datacontract.org/2004/07/Business"),  _
     System.SerializableAttribute()>  _
    Public Class PaymentObject
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' The data contract serializer fills this with incoming members that have no matching
        ''' property and writes them back when the object is sent again, so unknown data survives a
        ''' round trip. NonSerialized keeps it out of formatters that honour SerializableAttribute.
        ''' </summary>
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' OptionalField lets a binary stream that lacks this field deserialize without error,
        ''' leaving the default. For the data contract serializer, a missing ActualPrice element
        ''' likewise leaves 0, since the DataMember is not marked IsRequired.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ActualPriceField As Decimal
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private CashPasswordField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private CashUserField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private DrugCostField As Decimal
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private KioskCodeField As Integer
        
        ''' <summary>
        ''' PatientCode, ReceptionCode and UnitCode are Double, so whole-number codes above 2^53
        ''' (9,007,199,254,740,992) cannot all be held exactly; for example, 2^53 + 1 is stored as
        ''' 2^53.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private PatientCodeField As Double
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private PaymentDataField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private PriceField As Decimal
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ReceptionCodeField As Double
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ReferenceCodeField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private TreatmentCostField As Decimal
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private UnitCodeField As Double
        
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
        Public Property ActualPrice() As Decimal
            Get
                Return Me.ActualPriceField
            End Get
            Set
                ' Decimal.Equals compares numeric value, not scale. If the field holds 1.0 and
                ' 1.00 is assigned, the test is true, nothing is stored and no event fires, so the
                ' field keeps 1.0.
                If (Me.ActualPriceField.Equals(value) <> true) Then
                    Me.ActualPriceField = value
                    Me.RaisePropertyChanged("ActualPrice")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property CashPassword() As String
            Get
                Return Me.CashPasswordField
            End Get
            Set
                ' Strings are compared by reference here, not by text. Assigning a different
                ' String instance with the same characters still stores it and raises
                ' PropertyChanged, while assigning Nothing over Nothing, or the very same
                ' instance, does neither.
                If (Object.ReferenceEquals(Me.CashPasswordField, value) <> true) Then
                    Me.CashPasswordField = value
                    Me.RaisePropertyChanged("CashPassword")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property CashUser() As String
            Get
                Return Me.CashUserField
            End Get
            Set
                If (Object.ReferenceEquals(Me.CashUserField, value) <> true) Then
                    Me.CashUserField = value
                    Me.RaisePropertyChanged("CashUser")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property DrugCost() As Decimal
            Get
                Return Me.DrugCostField
            End Get
            Set
                If (Me.DrugCostField.Equals(value) <> true) Then
                    Me.DrugCostField = value
                    Me.RaisePropertyChanged("DrugCost")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property KioskCode() As Integer
            Get
                Return Me.KioskCodeField
            End Get
            Set
                ' A new object starts with 0 in this field, so assigning 0 to it raises no event;
                ' the same holds for the other numeric fields.
                If (Me.KioskCodeField.Equals(value) <> true) Then
                    Me.KioskCodeField = value
                    Me.RaisePropertyChanged("KioskCode")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property PatientCode() As Double
            Get
                Return Me.PatientCodeField
            End Get
            Set
                ' Double.Equals treats NaN as equal to NaN, so assigning NaN twice raises the
                ' event once. It also counts 0.0 and -0.0 as equal, so switching between them is
                ' ignored.
                If (Me.PatientCodeField.Equals(value) <> true) Then
                    Me.PatientCodeField = value
                    Me.RaisePropertyChanged("PatientCode")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property PaymentData() As String
            Get
                Return Me.PaymentDataField
            End Get
            Set
                If (Object.ReferenceEquals(Me.PaymentDataField, value) <> true) Then
                    Me.PaymentDataField = value
                    Me.RaisePropertyChanged("PaymentData")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Price() As Decimal
            Get
                Return Me.PriceField
            End Get
            Set
                If (Me.PriceField.Equals(value) <> true) Then
                    Me.PriceField = value
                    Me.RaisePropertyChanged("Price")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property ReceptionCode() As Double
            Get
                Return Me.ReceptionCodeField
            End Get
            Set
                If (Me.ReceptionCodeField.Equals(value) <> true) Then
                    Me.ReceptionCodeField = value
                    Me.RaisePropertyChanged("ReceptionCode")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property ReferenceCode() As String
            Get
                Return Me.ReferenceCodeField
            End Get
            Set
                If (Object.ReferenceEquals(Me.ReferenceCodeField, value) <> true) Then
                    Me.ReferenceCodeField = value
                    Me.RaisePropertyChanged("ReferenceCode")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property TreatmentCost() As Decimal
            Get
                Return Me.TreatmentCostField
            End Get
            Set
                If (Me.TreatmentCostField.Equals(value) <> true) Then
                    Me.TreatmentCostField = value
                    Me.RaisePropertyChanged("TreatmentCost")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property UnitCode() As Double
            Get
                Return Me.UnitCodeField
            End Get
            Set
                If (Me.UnitCodeField.Equals(value) <> true) Then
                    Me.UnitCodeField = value
                    Me.RaisePropertyChanged("UnitCode")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Each setter names its own property as a string literal, so renaming a property without
        ''' renaming that string leaves listeners watching the old name.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' RaiseEvent does nothing when no handler is attached, so setters work on an
            ' unobserved object. Handlers run synchronously on the caller's thread before the
            ' setter returns.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' ClientBase owns the channel and its open, close and fault state; this class adds only
    ''' constructors and pass-through operations.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class PaymentServiceClient
        Inherits System.ServiceModel.ClientBase(Of Brirezo.EvveroPayment.IPaymentService)
        Implements Brirezo.EvveroPayment.IPaymentService
        
        ''' <summary>
        ''' Takes the IPaymentService endpoint from the application configuration; ClientBase throws
        ''' if that configuration does not settle on a single endpoint.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub
        
        ''' <summary>
        ''' Uses the named configuration endpoint but replaces its address with remoteAddress, which
        ''' must parse as an absolute URI.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Needs no configuration at all, because the binding and address come entirely from the
        ''' caller.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub
        
        Public Function GetPatientListForPayment(ByVal locationID As String, ByVal StartDate As String, ByVal EndDate As String) As Brirezo.EvveroPayment.PaymentPatientListObject Implements Brirezo.EvveroPayment.IPaymentService.GetPatientListForPayment
            ' The dates travel as plain strings with no parsing or checks here, so their format is
            ' whatever the service accepts. Faults and communication errors from the channel reach
            ' the caller unchanged.
            Return MyBase.Channel.GetPatientListForPayment(locationID, StartDate, EndDate)
        End Function
        
        Public Function RecordPayment(ByVal PaymentObject As Brirezo.EvveroPayment.PaymentObject) As Brirezo.EvveroPayment.ResultObject Implements Brirezo.EvveroPayment.IPaymentService.RecordPayment
            ' The parameter shares the class's name, so inside this method PaymentObject means the
            ' argument. It is serialized through its DataMember properties, which means the values
            ' sent are those held at call time.
            Return MyBase.Channel.RecordPayment(PaymentObject)
        End Function
    End Class
End Namespace
