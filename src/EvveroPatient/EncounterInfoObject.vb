' Carries one encounter's data across a DataContractSerializer boundary under a fixed contract
' name and namespace. Each data-member property returns its private backing field. Each setter
' writes the field and raises PropertyChanged only when the new value differs from the stored one,
' so bound listeners get one notification per real change. Value-typed members compare with
' Equals, while the String and ResultObject members compare by reference. ExtensionData keeps any
' unrecognised incoming elements so they can be written back out. The fields are the only shared
' state, and no call order is required.
Option Strict On
Option Explicit On


Namespace Brirezo.EvveroPatient
    
    ''' <summary>
    ''' The serializer matches the DataContract Name and Namespace against the other side of the
    ''' exchange, so changing either breaks wire compatibility. Serializable also allows
    ''' formatter-based serialization of the fields. DebuggerStepThrough makes the debugger step
    ''' over these accessors instead of into them.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="EncounterInfoObject", [Namespace]:="http://schemas.datacontract.org/2004/07/Business"),  _
     System.SerializableAttribute()>  _
    Public Class EncounterInfoObject
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' NonSerialized keeps extension data out of the Serializable field-based path. Only the
        ''' data-contract serializer fills this field, through the IExtensibleDataObject interface.
        ''' </summary>
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' OptionalField lets a field-based stream that lacks this member still deserialize. The
        ''' member then keeps its default, so a Double stays 0. Every field below uses the same
        ''' attribute for the same reason.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private BillingAccountIDField As Double
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private EncounterIDField As Double
        
        ''' <summary>
        ''' EndDate is nullable, so it can be Nothing to mean no value. StartDate is a plain Date,
        ''' which defaults to Date.MinValue when it is not set.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private EndDateField As Global.System.Nullable(Of Date)
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private FirstNameField As Double
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private GheireBimehField As Double
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private InsurerAmountField As Double
        
        ''' <summary>
        ''' InsurerID is an Integer and InsurerID1 is a Double. They are separate data members with
        ''' separate element names on the wire.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private InsurerIDField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private InsurerID1Field As Double
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private InsurerNameField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private InsurerName1Field As Double
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private LastNameField As Double
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private LocationIDField As Double
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private MandehField As Double
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private NameField As Double
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private PatientAmountField As Double
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private PractitionerFirstNameField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private PractitionerLastNameField As String
        
        ''' <summary>
        ''' ResObject holds a ResultObject reference that the class neither copies nor validates. It
        ''' travels as a nested data contract.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ResObjectField As ResultObject
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ShamsiStartDateField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private StartDateField As Date
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private TotalAmountField As Double
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private WardIDField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private WardNameField As String
        
        ''' <summary>
        ''' Browsable(False) hides ExtensionData from property grids and designers. The serializer
        ''' reads and writes this property through the interface.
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
        ''' A DataMember with no Name uses the property name as the element name, so renaming the
        ''' property changes the wire format. With no Order given, members are serialized
        ''' alphabetically.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property BillingAccountID() As Double
            Get
                Return Me.BillingAccountIDField
            End Get
            Set
                ' Double.Equals treats NaN as equal to NaN, which the = operator does not.
                ' Assigning NaN twice therefore raises only one event. For example, if the field
                ' holds 5.0, setting 5.0 does nothing, while setting 7.5 stores 7.5 and raises
                ' "BillingAccountID".
                If (Me.BillingAccountIDField.Equals(value) <> true) Then
                    Me.BillingAccountIDField = value
                    ' The event is raised after the field is written, so a handler that reads the
                    ' property sees the new value.
                    Me.RaisePropertyChanged("BillingAccountID")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property EncounterID() As Double
            Get
                Return Me.EncounterIDField
            End Get
            Set
                If (Me.EncounterIDField.Equals(value) <> true) Then
                    Me.EncounterIDField = value
                    ' The string literal passed here must match the property name exactly, or
                    ' bound listeners will not refresh this property.
                    Me.RaisePropertyChanged("EncounterID")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property EndDate() As Global.System.Nullable(Of Date)
            Get
                Return Me.EndDateField
            End Get
            Set
                ' Nullable Equals treats Nothing as equal to Nothing and Nothing as unequal to any
                ' date. Clearing a set EndDate therefore raises the event, but clearing an already
                ' empty one does not.
                If (Me.EndDateField.Equals(value) <> true) Then
                    Me.EndDateField = value
                    Me.RaisePropertyChanged("EndDate")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property FirstName() As Double
            Get
                Return Me.FirstNameField
            End Get
            Set
                If (Me.FirstNameField.Equals(value) <> true) Then
                    Me.FirstNameField = value
                    Me.RaisePropertyChanged("FirstName")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property GheireBimeh() As Double
            Get
                Return Me.GheireBimehField
            End Get
            Set
                If (Me.GheireBimehField.Equals(value) <> true) Then
                    Me.GheireBimehField = value
                    Me.RaisePropertyChanged("GheireBimeh")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property InsurerAmount() As Double
            Get
                Return Me.InsurerAmountField
            End Get
            Set
                If (Me.InsurerAmountField.Equals(value) <> true) Then
                    Me.InsurerAmountField = value
                    Me.RaisePropertyChanged("InsurerAmount")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property InsurerID() As Integer
            Get
                Return Me.InsurerIDField
            End Get
            Set
                If (Me.InsurerIDField.Equals(value) <> true) Then
                    ' Integer equality here is exact, and an unset InsurerID reads as 0.
                    Me.InsurerIDField = value
                    Me.RaisePropertyChanged("InsurerID")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property InsurerID1() As Double
            Get
                Return Me.InsurerID1Field
            End Get
            Set
                If (Me.InsurerID1Field.Equals(value) <> true) Then
                    Me.InsurerID1Field = value
                    Me.RaisePropertyChanged("InsurerID1")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property InsurerName() As String
            Get
                Return Me.InsurerNameField
            End Get
            Set
                ' The check is by reference, not by text. Assigning a different String instance
                ' with the same characters still stores it and raises the event. Assigning the
                ' same instance, or Nothing over Nothing, does not.
                If (Object.ReferenceEquals(Me.InsurerNameField, value) <> true) Then
                    Me.InsurerNameField = value
                    Me.RaisePropertyChanged("InsurerName")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property InsurerName1() As Double
            Get
                Return Me.InsurerName1Field
            End Get
            Set
                If (Me.InsurerName1Field.Equals(value) <> true) Then
                    Me.InsurerName1Field = value
                    Me.RaisePropertyChanged("InsurerName1")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property LastName() As Double
            Get
                Return Me.LastNameField
            End Get
            Set
                If (Me.LastNameField.Equals(value) <> true) Then
                    Me.LastNameField = value
                    Me.RaisePropertyChanged("LastName")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property LocationID() As Double
            Get
                Return Me.LocationIDField
            End Get
            Set
                If (Me.LocationIDField.Equals(value) <> true) Then
                    Me.LocationIDField = value
                    Me.RaisePropertyChanged("LocationID")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Mandeh() As Double
            Get
                Return Me.MandehField
            End Get
            Set
                If (Me.MandehField.Equals(value) <> true) Then
                    Me.MandehField = value
                    Me.RaisePropertyChanged("Mandeh")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Name() As Double
            Get
                Return Me.NameField
            End Get
            Set
                If (Me.NameField.Equals(value) <> true) Then
                    Me.NameField = value
                    ' The raised name is "Name", the property's own name, so a handler must tell
                    ' it apart from FirstName and LastName by this string alone.
                    Me.RaisePropertyChanged("Name")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property PatientAmount() As Double
            Get
                Return Me.PatientAmountField
            End Get
            Set
                If (Me.PatientAmountField.Equals(value) <> true) Then
                    Me.PatientAmountField = value
                    Me.RaisePropertyChanged("PatientAmount")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property PractitionerFirstName() As String
            Get
                Return Me.PractitionerFirstNameField
            End Get
            Set
                ' This follows the same reference rule as InsurerName. An equal but separately
                ' built string counts as a change.
                If (Object.ReferenceEquals(Me.PractitionerFirstNameField, value) <> true) Then
                    Me.PractitionerFirstNameField = value
                    Me.RaisePropertyChanged("PractitionerFirstName")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property PractitionerLastName() As String
            Get
                Return Me.PractitionerLastNameField
            End Get
            Set
                If (Object.ReferenceEquals(Me.PractitionerLastNameField, value) <> true) Then
                    Me.PractitionerLastNameField = value
                    Me.RaisePropertyChanged("PractitionerLastName")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property ResObject() As ResultObject
            Get
                Return Me.ResObjectField
            End Get
            Set
                ' Only replacing the reference raises the event here. Changing members inside the
                ' current ResultObject does not notify through this class.
                If (Object.ReferenceEquals(Me.ResObjectField, value) <> true) Then
                    Me.ResObjectField = value
                    Me.RaisePropertyChanged("ResObject")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property ShamsiStartDate() As String
            Get
                Return Me.ShamsiStartDateField
            End Get
            Set
                ' ShamsiStartDate is stored as given, with no link to StartDate. Setting one never
                ' updates or notifies the other.
                If (Object.ReferenceEquals(Me.ShamsiStartDateField, value) <> true) Then
                    Me.ShamsiStartDateField = value
                    Me.RaisePropertyChanged("ShamsiStartDate")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property StartDate() As Date
            Get
                Return Me.StartDateField
            End Get
            Set
                ' Date.Equals compares ticks only and ignores Kind. A value with the same ticks
                ' but a different Kind is treated as unchanged, so neither the stored Kind nor the
                ' event is updated.
                If (Me.StartDateField.Equals(value) <> true) Then
                    Me.StartDateField = value
                    Me.RaisePropertyChanged("StartDate")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property TotalAmount() As Double
            Get
                Return Me.TotalAmountField
            End Get
            Set
                ' TotalAmount is held independently of InsurerAmount and PatientAmount. Nothing
                ' here computes it from them or checks that they agree.
                If (Me.TotalAmountField.Equals(value) <> true) Then
                    Me.TotalAmountField = value
                    Me.RaisePropertyChanged("TotalAmount")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property WardID() As Integer
            Get
                Return Me.WardIDField
            End Get
            Set
                ' Integer equality is exact, so any different WardID, including a change back to
                ' 0, stores the value and raises "WardID".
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
                ' This uses the same reference comparison as the other String members. Setting
                ' Nothing over a non-empty name counts as a change and notifies.
                If (Object.ReferenceEquals(Me.WardNameField, value) <> true) Then
                    Me.WardNameField = value
                    Me.RaisePropertyChanged("WardName")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Listeners subscribe here to hear about every setter that actually changed a value. The
        ''' event fires on the thread that ran the setter, including during deserialization only if
        ''' the serializer goes through the setters.
        ''' </summary>
        Public Event PropertyChanged As Global.System.ComponentModel.PropertyChangedEventHandler Implements Global.System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Protected so derived classes can announce their own property names. RaiseEvent does
        ''' nothing when no handler is attached, so setters work without any listener. Each call
        ''' sends Me as the sender and a fresh argument object carrying the given name.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New Global.System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
End Namespace
