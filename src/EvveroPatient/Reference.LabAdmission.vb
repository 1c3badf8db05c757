' Declares three WCF data contracts in the "Business" contract namespace: a laboratory result
' line, an admission with its ward, room, bed and practitioner IDs, and a patient encounter.
' AdmissionObject holds an EncounterPatient by reference, and both of those classes hold a
' ResultObject, so an admission travels as one object graph. Every class pairs a private backing
' field with a public DataMember property whose setter raises PropertyChanged only when the new
' value differs. Each class also keeps unknown incoming members in ExtensionData, so a
' serialization round trip does not drop them. No property validates its input; empty, Nothing and
' zero values are stored as given.
Option Strict On
Option Explicit On


Namespace Brirezo.EvveroPatient
    
    ''' <summary>
    ''' The DataContract Name and Namespace fix the wire name, so renaming the class leaves the
    ''' contract intact, while changing Name or Namespace breaks peers that expect
    ''' "LaboratoryObject". DebuggerStepThrough makes the debugger step over these accessors.
    ''' Serializable additionally lets formatters that work on fields rather than properties handle
    ''' the type.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="LaboratoryObject", [Namespace]:="http://schemas.datacontract.org/2004/07/Business"),  _
     System.SerializableAttribute()>  _
    Public Class LaboratoryObject
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Holds members the DataContractSerializer read but could not map to a DataMember, so they
        ''' are written back out when the object is serialized again. NonSerialized keeps formatters
        ''' driven by the Serializable attribute from persisting this field.
        ''' </summary>
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' OptionalField lets field-based deserialization accept a stream that lacks this field,
        ''' leaving it at its default. For DateOf that default is Date.MinValue, which a caller
        ''' cannot tell apart from a real value.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private DateOfField As Date
        
        ''' <summary>
        ''' Held as text here, unlike the Long EncounterID of EncounterPatient, so matching a lab
        ''' line to an encounter needs a conversion by the caller.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private EncounterIDField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private FirstNameField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private LabratoryNameField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private LabratoryResultField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private LastNameField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private NormalRangeField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private OrderParentField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private UnitField As String
        
        ''' <summary>
        ''' The setter stores whatever the serializer supplies and raises no PropertyChanged, unlike
        ''' the data members below.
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
        ''' DataMember without an explicit Name uses the property name on the wire, so renaming this
        ''' property, or LabratoryName and LabratoryResult below, changes the contract seen by
        ''' peers.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property DateOf() As Date
            Get
                Return Me.DateOfField
            End Get
            Set
                ' Value types compare with Equals, so assigning the same date again raises no
                ' event. Setting 10:00 over 10:00 is silent; setting 10:01 over 10:00 notifies.
                If (Me.DateOfField.Equals(value) <> true) Then
                    Me.DateOfField = value
                    Me.RaisePropertyChanged("DateOf")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property EncounterID() As String
            Get
                Return Me.EncounterIDField
            End Get
            Set
                ' Strings compare by reference, not by text. Assigning a second String instance
                ' that holds the same characters still stores it and raises PropertyChanged, while
                ' assigning Nothing over Nothing does not. The same rule holds for every String
                ' and object property in this file.
                If (Object.ReferenceEquals(Me.EncounterIDField, value) <> true) Then
                    Me.EncounterIDField = value
                    ' The literal must match the property name exactly, since listeners such as
                    ' data bindings look the property up by this string.
                    Me.RaisePropertyChanged("EncounterID")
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
        Public Property LabratoryName() As String
            Get
                Return Me.LabratoryNameField
            End Get
            Set
                If (Object.ReferenceEquals(Me.LabratoryNameField, value) <> true) Then
                    Me.LabratoryNameField = value
                    Me.RaisePropertyChanged("LabratoryName")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property LabratoryResult() As String
            Get
                Return Me.LabratoryResultField
            End Get
            Set
                If (Object.ReferenceEquals(Me.LabratoryResultField, value) <> true) Then
                    Me.LabratoryResultField = value
                    Me.RaisePropertyChanged("LabratoryResult")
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
        
        ''' <summary>
        ''' NormalRange, LabratoryResult and Unit are free text. Nothing here parses a result or
        ''' checks it against its range.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property NormalRange() As String
            Get
                Return Me.NormalRangeField
            End Get
            Set
                If (Object.ReferenceEquals(Me.NormalRangeField, value) <> true) Then
                    Me.NormalRangeField = value
                    Me.RaisePropertyChanged("NormalRange")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property OrderParent() As String
            Get
                Return Me.OrderParentField
            End Get
            Set
                If (Object.ReferenceEquals(Me.OrderParentField, value) <> true) Then
                    Me.OrderParentField = value
                    Me.RaisePropertyChanged("OrderParent")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Unit() As String
            Get
                Return Me.UnitField
            End Get
            Set
                If (Object.ReferenceEquals(Me.UnitField, value) <> true) Then
                    Me.UnitField = value
                    Me.RaisePropertyChanged("Unit")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Has no subscribers until a listener attaches. DataContract deserialization assigns data
        ''' members through these setters, so it raises this event on a fresh instance, before any
        ''' listener is attached.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Wraps RaiseEvent so each setter passes only the property name. RaiseEvent does nothing
        ''' when no handler is attached, so no null check is needed. Protected lets a derived class
        ''' announce changes to its own properties.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Uses the same contract namespace as the other two classes. Its data members are the
    ''' practitioner, room, ward and bed IDs plus nested encounter, insurance, patient and result
    ''' objects.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="AdmissionObject", [Namespace]:="http://schemas.datacontract.org/2004/07/Business"),  _
     System.SerializableAttribute()>  _
    Public Class AdmissionObject
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Same role as in LaboratoryObject: it round-trips unmapped incoming members and is
        ''' excluded from field-based serialization.
        ''' </summary>
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' The Integer IDs in this class default to 0 when absent from the stream. So 0 is the
        ''' value a consumer sees for an unassigned practitioner, bed, room or ward.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private AdmissionPractitionerIDField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private BedIDField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private BedNameField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private CurePractitionerIDField As Integer
        
        ''' <summary>
        ''' The setter stores the EncounterPatient instance it is given. If two admissions are
        ''' assigned the same instance, they share it, and edits to it raise PropertyChanged on the
        ''' EncounterPatient, not on either admission.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private EncounterInfoField As EncounterPatient
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private InsuranceInfoField As InsuranceObject
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private PatientInfoField As PatientObject
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ResObjectField As ResultObject
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private RoomIDField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private RoomNameField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private SurgeonPractitionerIDField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private WardIDField As Integer
        
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property AdmissionPractitionerID() As Integer
            Get
                Return Me.AdmissionPractitionerIDField
            End Get
            Set
                ' Integer IDs use Equals, so reassigning the same number, for example 42 over 42,
                ' is silent; only a different number raises the event.
                If (Me.AdmissionPractitionerIDField.Equals(value) <> true) Then
                    Me.AdmissionPractitionerIDField = value
                    Me.RaisePropertyChanged("AdmissionPractitionerID")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property BedID() As Integer
            Get
                Return Me.BedIDField
            End Get
            Set
                If (Me.BedIDField.Equals(value) <> true) Then
                    Me.BedIDField = value
                    Me.RaisePropertyChanged("BedID")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property BedName() As String
            Get
                Return Me.BedNameField
            End Get
            Set
                If (Object.ReferenceEquals(Me.BedNameField, value) <> true) Then
                    Me.BedNameField = value
                    Me.RaisePropertyChanged("BedName")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property CurePractitionerID() As Integer
            Get
                Return Me.CurePractitionerIDField
            End Get
            Set
                If (Me.CurePractitionerIDField.Equals(value) <> true) Then
                    Me.CurePractitionerIDField = value
                    Me.RaisePropertyChanged("CurePractitionerID")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property EncounterInfo() As EncounterPatient
            Get
                Return Me.EncounterInfoField
            End Get
            Set
                ' Replacing the nested encounter notifies only when a different instance is
                ' assigned. Editing a field inside the existing EncounterPatient raises no event
                ' on this admission.
                If (Object.ReferenceEquals(Me.EncounterInfoField, value) <> true) Then
                    Me.EncounterInfoField = value
                    Me.RaisePropertyChanged("EncounterInfo")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property InsuranceInfo() As InsuranceObject
            Get
                Return Me.InsuranceInfoField
            End Get
            Set
                If (Object.ReferenceEquals(Me.InsuranceInfoField, value) <> true) Then
                    Me.InsuranceInfoField = value
                    Me.RaisePropertyChanged("InsuranceInfo")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property PatientInfo() As PatientObject
            Get
                Return Me.PatientInfoField
            End Get
            Set
                If (Object.ReferenceEquals(Me.PatientInfoField, value) <> true) Then
                    Me.PatientInfoField = value
                    Me.RaisePropertyChanged("PatientInfo")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Has the same property name and wire name as ResObject on EncounterPatient. An admission
        ''' can therefore carry one result object directly and another inside EncounterInfo, and
        ''' this setter does not keep the two in step.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property ResObject() As ResultObject
            Get
                Return Me.ResObjectField
            End Get
            Set
                If (Object.ReferenceEquals(Me.ResObjectField, value) <> true) Then
                    Me.ResObjectField = value
                    Me.RaisePropertyChanged("ResObject")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property RoomID() As Integer
            Get
                Return Me.RoomIDField
            End Get
            Set
                If (Me.RoomIDField.Equals(value) <> true) Then
                    Me.RoomIDField = value
                    Me.RaisePropertyChanged("RoomID")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property RoomName() As String
            Get
                Return Me.RoomNameField
            End Get
            Set
                If (Object.ReferenceEquals(Me.RoomNameField, value) <> true) Then
                    Me.RoomNameField = value
                    Me.RaisePropertyChanged("RoomName")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property SurgeonPractitionerID() As Integer
            Get
                Return Me.SurgeonPractitionerIDField
            End Get
            Set
                If (Me.SurgeonPractitionerIDField.Equals(value) <> true) Then
                    Me.SurgeonPractitionerIDField = value
                    Me.RaisePropertyChanged("SurgeonPractitionerID")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property WardID() As Integer
            Get
                Return Me.WardIDField
            End Get
            Set
                If (Me.WardIDField.Equals(value) <> true) Then
                    Me.WardIDField = value
                    Me.RaisePropertyChanged("WardID")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Reports only assignments to the admission's own top-level properties.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Raised only after the backing field is updated, so a handler that reads the property
        ''' sees the new value.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Serves as the encounter contract nested in AdmissionObject.EncounterInfo. Its identifiers
    ''' are Long, wider than the Integer IDs of AdmissionObject, and its start and end dates are
    ''' nullable.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="EncounterPatient", [Namespace]:="http://schemas.datacontract.org/2004/07/Business"),  _
     System.SerializableAttribute()>  _
    Public Class EncounterPatient
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' Long holds IDs beyond the Integer range. Copying a value above 2147483647 into an
        ''' Integer needs an explicit conversion under Option Strict, and CInt then throws
        ''' OverflowException.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private EncounterIDField As Long
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private EncounterLocationIDField As Integer
        
        ''' <summary>
        ''' A nullable date separates an absent date from Date.MinValue, so a missing end date is
        ''' Nothing rather than a sentinel value.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private EndDateField As System.Nullable(Of Date)
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private EstimatedDaysField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private LocationIDField As Long
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private PatientIDField As Long
        
        ''' <summary>
        ''' PriorityIX, StatusIX and TypeIX hold only 0 to 255, and nothing here attaches meaning to
        ''' their values. Assigning a larger Integer requires an explicit conversion that throws
        ''' OverflowException.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private PriorityIXField As Byte
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ResObjectField As ResultObject
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private StartDateField As System.Nullable(Of Date)
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private StatusIXField As Byte
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private TypeIXField As Byte
        
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property EncounterID() As Long
            Get
                Return Me.EncounterIDField
            End Get
            Set
                If (Me.EncounterIDField.Equals(value) <> true) Then
                    Me.EncounterIDField = value
                    Me.RaisePropertyChanged("EncounterID")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property EncounterLocationID() As Integer
            Get
                Return Me.EncounterLocationIDField
            End Get
            Set
                If (Me.EncounterLocationIDField.Equals(value) <> true) Then
                    Me.EncounterLocationIDField = value
                    Me.RaisePropertyChanged("EncounterLocationID")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property EndDate() As System.Nullable(Of Date)
            Get
                Return Me.EndDateField
            End Get
            Set
                ' Nullable Equals treats two Nothing values as equal, and Nothing against a date
                ' as unequal. So clearing an EndDate that is already empty is silent, while
                ' clearing one that is set raises the event.
                If (Me.EndDateField.Equals(value) <> true) Then
                    Me.EndDateField = value
                    Me.RaisePropertyChanged("EndDate")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property EstimatedDays() As Integer
            Get
                Return Me.EstimatedDaysField
            End Get
            Set
                ' EstimatedDays compares like the other Integers; negative or zero values are
                ' accepted unchanged.
                If (Me.EstimatedDaysField.Equals(value) <> true) Then
                    Me.EstimatedDaysField = value
                    Me.RaisePropertyChanged("EstimatedDays")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property LocationID() As Long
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
        Public Property PatientID() As Long
            Get
                Return Me.PatientIDField
            End Get
            Set
                If (Me.PatientIDField.Equals(value) <> true) Then
                    Me.PatientIDField = value
                    Me.RaisePropertyChanged("PatientID")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property PriorityIX() As Byte
            Get
                Return Me.PriorityIXField
            End Get
            Set
                If (Me.PriorityIXField.Equals(value) <> true) Then
                    Me.PriorityIXField = value
                    Me.RaisePropertyChanged("PriorityIX")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' This ResObject is separate from AdmissionObject.ResObject; setting one does not touch
        ''' the other.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property ResObject() As ResultObject
            Get
                Return Me.ResObjectField
            End Get
            Set
                If (Object.ReferenceEquals(Me.ResObjectField, value) <> true) Then
                    Me.ResObjectField = value
                    Me.RaisePropertyChanged("ResObject")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property StartDate() As System.Nullable(Of Date)
            Get
                Return Me.StartDateField
            End Get
            Set
                ' Uses the same Nullable comparison as EndDate. StartDate and EndDate are not
                ' checked against each other, so any pair of dates is stored as given.
                If (Me.StartDateField.Equals(value) <> true) Then
                    Me.StartDateField = value
                    Me.RaisePropertyChanged("StartDate")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property StatusIX() As Byte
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
        Public Property TypeIX() As Byte
            Get
                Return Me.TypeIXField
            End Get
            Set
                If (Me.TypeIXField.Equals(value) <> true) Then
                    Me.TypeIXField = value
                    Me.RaisePropertyChanged("TypeIX")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Reports changes to this encounter's own properties. A listener on the parent
        ''' AdmissionObject does not receive them.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Each setter calls this after assigning its field, so a handler that reads the property
        ''' during the event gets the new value.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
End Namespace
