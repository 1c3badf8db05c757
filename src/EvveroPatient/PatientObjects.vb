' Defines two data-contract classes for the "Business" contract namespace: a patient record, and a
' laboratory list that wraps an array of LaboratoryObject. Both also carry a ResultObject. Each
' class keeps its values in private backing fields. The public properties marked as data members
' are what DataContractSerializer reads and writes. Every setter that changes a field raises
' PropertyChanged with the property's name, so bound views refresh. ExtensionData holds elements
' the contract does not know, so a read-then-write round trip keeps them. No call order is
' required; the only state is each instance's fields and its event subscribers.
Option Strict On
Imports System.Runtime.Serialization
Imports System.Xml.Serialization
Imports System.ComponentModel

Namespace Brirezo.EvveroPatient
''' <summary>
''' The contract Name and Namespace fix the wire identity, so renaming the VB class leaves the
''' exchanged XML unchanged. Serializable also lets the field-based formatters handle the type.
''' DebuggerStepThrough makes the debugger step over these accessors instead of into them.
''' </summary>
<System.SerializableAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.Runtime.Serialization.DataContractAttribute(Name:="PatientObject", [Namespace]:="http://schemas.datacontract.org/2004/07/Business")>  _
Public Class PatientObject
    Inherits Object
    Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
    
    ''' <summary>
    ''' NonSerialized keeps this field out of field-based serialization. Only DataContractSerializer
    ''' fills it, through the ExtensionData property, during deserialization.
    ''' </summary>
    <System.NonSerializedAttribute()>  _
    Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
    
    ''' <summary>
    ''' OptionalField lets a field-based stream that lacks this field still deserialize. The field
    ''' then keeps its type's default: Nothing for strings, 0 for numbers, Date.MinValue for dates.
    ''' </summary>
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private AddressField As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private AddressGeoIDField As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private AgeField As Integer
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private BirthCertNoField As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private BirthCertPlaceField As String
    
    ''' <summary>
    ''' A Date is a value type, so an absent birth date reads as Date.MinValue, not Nothing.
    ''' </summary>
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private BirthDateField As Date
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private BirthPlaceField As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private BodyEncounterField As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private FatherNameField As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private FirstNameField As String
    
    ''' <summary>
    ''' GenderIX is a plain Integer with no range check, so any value, including negatives, is
    ''' stored and sent.
    ''' </summary>
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private GenderIXField As Integer
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private InPatientRecordNoField As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private InsurerIDField As Integer
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private InsurerNameField As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private LastNameField As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private MobileField As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private NationalCodeField As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private OutPatientRecordNoField As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private PatientIDField As Integer
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private ReligionIXField As Integer
    
    ''' <summary>
    ''' RemainingAmount is a Double, so amounts are held in binary floating point and can carry
    ''' rounding differences.
    ''' </summary>
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private RemainingAmountField As Double
    
    ''' <summary>
    ''' The result is held by reference. Changing the properties of the same ResultObject instance
    ''' does not raise ResObject's PropertyChanged.
    ''' </summary>
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private ResObjectField As ResultObject
    
    ''' <summary>
    ''' ShamsiBirthDate is a separate string. Nothing here converts between it and BirthDate or
    ''' keeps the two in step.
    ''' </summary>
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private ShamsiBirthDateField As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private StartDateField As Date
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private TelNo1Field As String
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private TelNo2Field As String
    
    ''' <summary>
    ''' The serializer sets this property with any unknown members it meets while reading, and
    ''' writes them back out when serializing the same object. Its setter raises no PropertyChanged,
    ''' unlike the data members.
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
    ''' DataMember without a Name uses the property name as the element name. With no Order given,
    ''' members are written in alphabetical order, so adding a member can shift where it appears on
    ''' the wire.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property Address() As String
        Get
            Return Me.AddressField
        End Get
        Set
            ' For strings the change test is reference identity, not text equality. Assigning a
            ' different instance with the same text stores it and still raises the event.
            ' Assigning Nothing over Nothing raises nothing.
            If (Object.ReferenceEquals(Me.AddressField, value) <> true) Then
                Me.AddressField = value
                Me.RaisePropertyChanged("Address")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property AddressGeoID() As String
        Get
            Return Me.AddressGeoIDField
        End Get
        Set
            If (Object.ReferenceEquals(Me.AddressGeoIDField, value) <> true) Then
                Me.AddressGeoIDField = value
                Me.RaisePropertyChanged("AddressGeoID")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property Age() As Integer
        Get
            Return Me.AgeField
        End Get
        Set
            ' Value types compare by value: setting Age from 40 to 40 does nothing, while 40 to 41
            ' stores 41 and raises "Age".
            If (Me.AgeField.Equals(value) <> true) Then
                Me.AgeField = value
                Me.RaisePropertyChanged("Age")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property BirthCertNo() As String
        Get
            Return Me.BirthCertNoField
        End Get
        Set
            If (Object.ReferenceEquals(Me.BirthCertNoField, value) <> true) Then
                Me.BirthCertNoField = value
                Me.RaisePropertyChanged("BirthCertNo")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property BirthCertPlace() As String
        Get
            Return Me.BirthCertPlaceField
        End Get
        Set
            If (Object.ReferenceEquals(Me.BirthCertPlaceField, value) <> true) Then
                Me.BirthCertPlaceField = value
                Me.RaisePropertyChanged("BirthCertPlace")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property BirthDate() As Date
        Get
            Return Me.BirthDateField
        End Get
        Set
            ' Date.Equals compares only ticks and ignores Kind. A value that differs from the
            ' stored one only in Kind (Utc versus Local) is treated as unchanged and is not
            ' stored.
            If (Me.BirthDateField.Equals(value) <> true) Then
                Me.BirthDateField = value
                Me.RaisePropertyChanged("BirthDate")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property BirthPlace() As String
        Get
            Return Me.BirthPlaceField
        End Get
        Set
            If (Object.ReferenceEquals(Me.BirthPlaceField, value) <> true) Then
                Me.BirthPlaceField = value
                Me.RaisePropertyChanged("BirthPlace")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property BodyEncounter() As String
        Get
            Return Me.BodyEncounterField
        End Get
        Set
            If (Object.ReferenceEquals(Me.BodyEncounterField, value) <> true) Then
                Me.BodyEncounterField = value
                Me.RaisePropertyChanged("BodyEncounter")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property FatherName() As String
        Get
            Return Me.FatherNameField
        End Get
        Set
            If (Object.ReferenceEquals(Me.FatherNameField, value) <> true) Then
                Me.FatherNameField = value
                Me.RaisePropertyChanged("FatherName")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property FirstName() As String
        Get
            Return Me.FirstNameField
        End Get
        Set
            If (Object.ReferenceEquals(Me.FirstNameField, value) <> true) Then
                Me.FirstNameField = value
                Me.RaisePropertyChanged("FirstName")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property GenderIX() As Integer
        Get
            Return Me.GenderIXField
        End Get
        Set
            ' Same value-compare rule as Age: re-assigning the current code is a no-op, and any
            ' new integer is accepted.
            If (Me.GenderIXField.Equals(value) <> true) Then
                Me.GenderIXField = value
                Me.RaisePropertyChanged("GenderIX")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property InPatientRecordNo() As String
        Get
            Return Me.InPatientRecordNoField
        End Get
        Set
            If (Object.ReferenceEquals(Me.InPatientRecordNoField, value) <> true) Then
                Me.InPatientRecordNoField = value
                Me.RaisePropertyChanged("InPatientRecordNo")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property InsurerID() As Integer
        Get
            Return Me.InsurerIDField
        End Get
        Set
            ' A value of 0 here cannot be told apart from an insurer ID that was never sent,
            ' because 0 is also the field's default.
            If (Me.InsurerIDField.Equals(value) <> true) Then
                Me.InsurerIDField = value
                Me.RaisePropertyChanged("InsurerID")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property InsurerName() As String
        Get
            Return Me.InsurerNameField
        End Get
        Set
            If (Object.ReferenceEquals(Me.InsurerNameField, value) <> true) Then
                Me.InsurerNameField = value
                Me.RaisePropertyChanged("InsurerName")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property LastName() As String
        Get
            Return Me.LastNameField
        End Get
        Set
            If (Object.ReferenceEquals(Me.LastNameField, value) <> true) Then
                Me.LastNameField = value
                Me.RaisePropertyChanged("LastName")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property Mobile() As String
        Get
            Return Me.MobileField
        End Get
        Set
            If (Object.ReferenceEquals(Me.MobileField, value) <> true) Then
                Me.MobileField = value
                Me.RaisePropertyChanged("Mobile")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property NationalCode() As String
        Get
            Return Me.NationalCodeField
        End Get
        Set
            If (Object.ReferenceEquals(Me.NationalCodeField, value) <> true) Then
                Me.NationalCodeField = value
                Me.RaisePropertyChanged("NationalCode")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property OutPatientRecordNo() As String
        Get
            Return Me.OutPatientRecordNoField
        End Get
        Set
            If (Object.ReferenceEquals(Me.OutPatientRecordNoField, value) <> true) Then
                Me.OutPatientRecordNoField = value
                Me.RaisePropertyChanged("OutPatientRecordNo")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property PatientID() As Integer
        Get
            Return Me.PatientIDField
        End Get
        Set
            ' PatientID reads 0 both when the service sends 0 and when the element is missing.
            ' Callers that need to tell these apart cannot do so from this property.
            If (Me.PatientIDField.Equals(value) <> true) Then
                Me.PatientIDField = value
                Me.RaisePropertyChanged("PatientID")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property ReligionIX() As Integer
        Get
            Return Me.ReligionIXField
        End Get
        Set
            If (Me.ReligionIXField.Equals(value) <> true) Then
                Me.ReligionIXField = value
                Me.RaisePropertyChanged("ReligionIX")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property RemainingAmount() As Double
        Get
            Return Me.RemainingAmountField
        End Get
        Set
            ' Double.Equals treats NaN as equal to NaN. Assigning NaN when NaN is already stored
            ' raises no event, while 0.0 to NaN stores the NaN and raises "RemainingAmount".
            If (Me.RemainingAmountField.Equals(value) <> true) Then
                Me.RemainingAmountField = value
                Me.RaisePropertyChanged("RemainingAmount")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property ResObject() As ResultObject
        Get
            Return Me.ResObjectField
        End Get
        Set
            ' Replacing the ResultObject with another instance raises the event even if the two
            ' hold equal content, because only references are compared.
            If (Object.ReferenceEquals(Me.ResObjectField, value) <> true) Then
                Me.ResObjectField = value
                Me.RaisePropertyChanged("ResObject")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property ShamsiBirthDate() As String
        Get
            Return Me.ShamsiBirthDateField
        End Get
        Set
            If (Object.ReferenceEquals(Me.ShamsiBirthDateField, value) <> true) Then
                Me.ShamsiBirthDateField = value
                Me.RaisePropertyChanged("ShamsiBirthDate")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property StartDate() As Date
        Get
            Return Me.StartDateField
        End Get
        Set
            ' Same tick comparison as BirthDate: only a change in the actual instant stores the
            ' value and notifies.
            If (Me.StartDateField.Equals(value) <> true) Then
                Me.StartDateField = value
                Me.RaisePropertyChanged("StartDate")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property TelNo1() As String
        Get
            Return Me.TelNo1Field
        End Get
        Set
            If (Object.ReferenceEquals(Me.TelNo1Field, value) <> true) Then
                Me.TelNo1Field = value
                Me.RaisePropertyChanged("TelNo1")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property TelNo2() As String
        Get
            Return Me.TelNo2Field
        End Get
        Set
            If (Object.ReferenceEquals(Me.TelNo2Field, value) <> true) Then
                Me.TelNo2Field = value
                Me.RaisePropertyChanged("TelNo2")
            End If
        End Set
    End Property
    
    ''' <summary>
    ''' With no handlers attached, RaiseEvent does nothing, so setters work without any subscriber.
    ''' </summary>
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    ''' <summary>
    ''' Protected so derived classes can raise notifications for their own members. The name passed
    ''' must match the property name exactly, or bindings listening for that property will not
    ''' refresh.
    ''' </summary>
    Protected Sub RaisePropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
    End Sub
End Class

''' <summary>
''' Carries a list of laboratory entries together with a ResultObject, using the same backing-field,
''' data-member and change-notification pattern as the patient class.
''' </summary>
<System.SerializableAttribute(),  _
 System.Runtime.Serialization.DataContractAttribute(Name:="LaboratoryListObject", [Namespace]:="http://schemas.datacontract.org/2004/07/Business"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")>  _
Public Class LaboratoryListObject
    Inherits Object
    Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
    
    ''' <summary>
    ''' Same role as in the patient class: not written by field-based serializers, filled only
    ''' through ExtensionData.
    ''' </summary>
    <System.NonSerializedAttribute()>  _
    Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
    
    ''' <summary>
    ''' The array is held by reference and never copied. A caller that changes its elements changes
    ''' this object's data directly.
    ''' </summary>
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private ListLaboratoryField As LaboratoryObject()
    
    <System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private ResObjectField As ResultObject
    
    ''' <summary>
    ''' Receives unknown elements on read and returns them on write, so newer service fields survive
    ''' this older contract.
    ''' </summary>
    Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
        Get
            Return Me.extensionDataField
        End Get
        Set
            Me.extensionDataField = value
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property ListLaboratory() As LaboratoryObject()
        Get
            Return Me.ListLaboratoryField
        End Get
        Set
            ' Only assigning a different array raises "ListLaboratory". Replacing elements inside
            ' the current array, or resizing into the same reference, goes unnoticed by listeners,
            ' so assign a new array to notify.
            If (Object.ReferenceEquals(Me.ListLaboratoryField, value) <> true) Then
                Me.ListLaboratoryField = value
                Me.RaisePropertyChanged("ListLaboratory")
            End If
        End Set
    End Property
    
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Public Property ResObject() As ResultObject
        Get
            Return Me.ResObjectField
        End Get
        Set
            ' Reference comparison again: the event fires only when a different ResultObject
            ' instance, or Nothing, replaces the current one.
            If (Object.ReferenceEquals(Me.ResObjectField, value) <> true) Then
                Me.ResObjectField = value
                Me.RaisePropertyChanged("ResObject")
            End If
        End Set
    End Property
    
    ''' <summary>
    ''' This event belongs to the list object alone. Changes inside individual LaboratoryObject
    ''' items are not forwarded through it.
    ''' </summary>
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    ''' <summary>
    ''' Builds a fresh PropertyChangedEventArgs for each call and raises it synchronously on the
    ''' calling thread. Handlers run before the setter returns.
    ''' </summary>
    Protected Sub RaisePropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
    End Sub
End Class
End Namespace
