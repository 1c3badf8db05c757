' Defines a data-contract object that carries one flat record of strings, Doubles, Integers, dates
' and one nested ResultObject between this program and any peer that shares the contract name and
' namespace declared below. Each public property is a pass-through over one private backing field.
' None of them computes, validates or cross-checks another, so totals and their parts stay
' whatever the sender or caller put in. Each setter compares the incoming value with the stored
' one and, only when they differ, stores it and then calls RaisePropertyChanged, which fires
' PropertyChanged with the property's name. Elements the contract does not know survive a round
' trip through ExtensionData.
Imports System.Runtime.Serialization

Namespace Brirezo.EvveroPatient
    
    ''' <summary>
    ''' The Name and Namespace here, not the VB class name, are what appear on the wire, and a peer
    ''' matches elements by this pair. Renaming the class changes nothing outside, but editing
    ''' either string breaks exchange with anything built against the old contract.
    ''' SerializableAttribute separately opts the type into field-based runtime serialization, where
    ''' the OptionalField and NonSerialized markers below apply. DebuggerStepThrough makes the
    ''' debugger step over these accessors.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="PatientEncounterInfoObject", [Namespace]:="http://schemas.datacontract.org/2004/07/Business"),  _
     System.SerializableAttribute()>  _
    Public Class PatientEncounterInfoObject
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Holds received elements that have no matching DataMember, so they can be written back
        ''' out unchanged. NonSerialized keeps it out of field-based runtime serialization, so after
        ''' such a round trip it reads as Nothing and the kept elements are gone.
        ''' </summary>
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' OptionalField applies to field-based runtime serialization: a stream lacking this field
        ''' still deserializes and leaves the type's default (Nothing for String, 0 for numbers,
        ''' Date.MinValue for Date). DataContractSerializer goes through the DataMember properties
        ''' instead.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private AdmitNameField As String
        
        ''' <summary>
        ''' Integer fields start at 0. No DataMember sets IsRequired, so an incoming message that
        ''' omits the element leaves 0 in place, and a reader can't tell an absent value from a real
        ''' zero.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private AgeField As Integer
        
        ''' <summary>
        ''' IDs and numbers in this class are Doubles. Whole numbers up to 2^53
        ''' (9,007,199,254,740,992) are held exactly, and the setter's Equals test compares numeric
        ''' values, so 12345 and 12345.0 count as the same.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private BillingAccountIDField As Double
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private CompanyField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private DiscountAmountField As Double
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private EncounterIDField As Double
        
        ''' <summary>
        ''' The only nullable field in the class. Nothing here means no value, which lets a record
        ''' without an end be told apart from one that has a date.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private EndDateField As System.Nullable(Of Date)
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private GenderNameField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private HemayatiField As Double
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private HospitalNameField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private InsuranceNoField As Double
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private Insurer2AmountField As Double
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private InsurerAmountField As Double
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private InsurerIDField As Double
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private InsurerNameField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private LastPayAmountField As Double
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private LocationIDField As Double
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private LocationNameField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private MandehField As Double
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private MasterServiceName2Field As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private MasterServiceName22Field As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private PatientAmountField As Double
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private PatientIDField As Double
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private Patient_NameField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private PaybackAmountField As Double
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private PaymentAmountField As Double
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private Paziresh_NOField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private Person_NoField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private Prac_Name2Field As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private Prac_Name_AnjamField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private PractitionerFirstNameField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private PractitionerLastNameField As String
        
        ''' <summary>
        ''' Holds a ResultObject by reference. This class neither copies nor inspects it, and it
        ''' travels as a nested contract alongside the flat values.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ResObjectField As ResultObject
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private SahmeBimarField As Double
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private SahmeBimeMokamelField As Double
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private SahmeYaraneField As Double
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private SequenceNumberField As Integer
        
        ''' <summary>
        ''' A String kept apart from StartDate. Nothing here converts between the two, so updating
        ''' one leaves the other as it was.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ShamsiStartDateField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private SlipNoField As String
        
        ''' <summary>
        ''' Unlike SlipNo, which is a String, this is an Integer, so their setters compare
        ''' differently: SlipNo by reference, SlipNo2 by value.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private SlipNo2Field As Integer
        
        ''' <summary>
        ''' Non-nullable, so an unset or omitted StartDate reads as Date.MinValue, never Nothing.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private StartDateField As Date
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private StatusIXField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private TotalAmountField As Double
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private TotalChargeField As Double
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private WardIDField As Double
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private WardNameField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private YaranehAmountField As Double
        
        ''' <summary>
        ''' Lowercase names sort after every uppercase one in ordinal order, which is why discount
        ''' and discountk close the list. No DataMember gives an Order, so DataContractSerializer
        ''' writes members in that ordinal-alphabetical order.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private discountField As Double
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private discountkField As Double
        
        ''' <summary>
        ''' Browsable(False) hides this from design-time property grids. Unlike every other setter,
        ''' this one stores without comparing and raises no PropertyChanged, because it holds
        ''' serializer bookkeeping rather than a record value.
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
        ''' No DataMember in the class sets Name, Order, IsRequired or EmitDefaultValue. Each wire
        ''' element is therefore named exactly after its property, may be absent on input, and is
        ''' written out even when it holds a default.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property AdmitName() As String
            Get
                Return Me.AdmitNameField
            End Get
            Set
                ' Strings are compared by reference, not by content. Assigning a different String
                ' instance with the same characters, such as one built by concatenation, still
                ' stores it and raises PropertyChanged. Assigning Nothing over Nothing, or the
                ' very same instance, does neither. Every String setter below follows this rule.
                If (Object.ReferenceEquals(Me.AdmitNameField, value) <> true) Then
                    Me.AdmitNameField = value
                    ' The event is raised after the field is assigned, so a handler that reads
                    ' AdmitName back sees the new value. The literal must match the property name
                    ' exactly, or listeners keyed on the name won't react.
                    Me.RaisePropertyChanged("AdmitName")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Age() As Integer
            Get
                Return Me.AgeField
            End Get
            Set
                ' Integer.Equals compares values, so setting Age to 30 when it already holds 30
                ' stores nothing and raises no event. Any other value, negatives included, is
                ' accepted as given.
                If (Me.AgeField.Equals(value) <> true) Then
                    Me.AgeField = value
                    Me.RaisePropertyChanged("Age")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property BillingAccountID() As Double
            Get
                Return Me.BillingAccountIDField
            End Get
            Set
                ' Double.Equals differs from = in two cases. NaN equals NaN, so assigning NaN
                ' twice raises the event once. And 0.0 equals -0.0, so switching between them is
                ' ignored and the stored sign stays. Every Double setter below behaves the same
                ' way.
                If (Me.BillingAccountIDField.Equals(value) <> true) Then
                    Me.BillingAccountIDField = value
                    Me.RaisePropertyChanged("BillingAccountID")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Company() As String
            Get
                Return Me.CompanyField
            End Get
            Set
                If (Object.ReferenceEquals(Me.CompanyField, value) <> true) Then
                    Me.CompanyField = value
                    Me.RaisePropertyChanged("Company")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property DiscountAmount() As Double
            Get
                Return Me.DiscountAmountField
            End Get
            Set
                If (Me.DiscountAmountField.Equals(value) <> true) Then
                    Me.DiscountAmountField = value
                    Me.RaisePropertyChanged("DiscountAmount")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property EncounterID() As Double
            Get
                Return Me.EncounterIDField
            End Get
            Set
                ' Compared and stored like any other Double. Nothing in the class treats it as a
                ' key, and equal values across instances are not checked.
                If (Me.EncounterIDField.Equals(value) <> true) Then
                    Me.EncounterIDField = value
                    Me.RaisePropertyChanged("EncounterID")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property EndDate() As System.Nullable(Of Date)
            Get
                Return Me.EndDateField
            End Get
            Set
                ' Nullable(Of Date).Equals is True when both are Nothing, False when only one has
                ' a value, and otherwise compares the dates. Moving from Nothing to a date, or
                ' clearing a date back to Nothing, therefore each raises PropertyChanged.
                If (Me.EndDateField.Equals(value) <> true) Then
                    Me.EndDateField = value
                    Me.RaisePropertyChanged("EndDate")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property GenderName() As String
            Get
                Return Me.GenderNameField
            End Get
            Set
                If (Object.ReferenceEquals(Me.GenderNameField, value) <> true) Then
                    Me.GenderNameField = value
                    Me.RaisePropertyChanged("GenderName")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Hemayati() As Double
            Get
                Return Me.HemayatiField
            End Get
            Set
                If (Me.HemayatiField.Equals(value) <> true) Then
                    Me.HemayatiField = value
                    Me.RaisePropertyChanged("Hemayati")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property HospitalName() As String
            Get
                Return Me.HospitalNameField
            End Get
            Set
                If (Object.ReferenceEquals(Me.HospitalNameField, value) <> true) Then
                    Me.HospitalNameField = value
                    Me.RaisePropertyChanged("HospitalName")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property InsuranceNo() As Double
            Get
                Return Me.InsuranceNoField
            End Get
            Set
                If (Me.InsuranceNoField.Equals(value) <> true) Then
                    Me.InsuranceNoField = value
                    Me.RaisePropertyChanged("InsuranceNo")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Insurer2Amount() As Double
            Get
                Return Me.Insurer2AmountField
            End Get
            Set
                ' Insurer2Amount and InsurerAmount are separate fields with separate
                ' notifications. Setting one never raises a change for the other.
                If (Me.Insurer2AmountField.Equals(value) <> true) Then
                    Me.Insurer2AmountField = value
                    Me.RaisePropertyChanged("Insurer2Amount")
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
        Public Property InsurerID() As Double
            Get
                Return Me.InsurerIDField
            End Get
            Set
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
        Public Property LastPayAmount() As Double
            Get
                Return Me.LastPayAmountField
            End Get
            Set
                If (Me.LastPayAmountField.Equals(value) <> true) Then
                    Me.LastPayAmountField = value
                    Me.RaisePropertyChanged("LastPayAmount")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property LocationID() As Double
            Get
                Return Me.LocationIDField
            End Get
            Set
                ' LocationID and WardID are independent Doubles. Setting one neither updates nor
                ' notifies the other, and neither is checked against its matching name property.
                If (Me.LocationIDField.Equals(value) <> true) Then
                    Me.LocationIDField = value
                    Me.RaisePropertyChanged("LocationID")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property LocationName() As String
            Get
                Return Me.LocationNameField
            End Get
            Set
                If (Object.ReferenceEquals(Me.LocationNameField, value) <> true) Then
                    Me.LocationNameField = value
                    Me.RaisePropertyChanged("LocationName")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Mandeh() As Double
            Get
                Return Me.MandehField
            End Get
            Set
                ' Stored as given. Nothing here derives it from the other amounts, so a caller
                ' that changes those must set this too if it should follow them.
                If (Me.MandehField.Equals(value) <> true) Then
                    Me.MandehField = value
                    Me.RaisePropertyChanged("Mandeh")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property MasterServiceName2() As String
            Get
                Return Me.MasterServiceName2Field
            End Get
            Set
                If (Object.ReferenceEquals(Me.MasterServiceName2Field, value) <> true) Then
                    Me.MasterServiceName2Field = value
                    Me.RaisePropertyChanged("MasterServiceName2")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property MasterServiceName22() As String
            Get
                Return Me.MasterServiceName22Field
            End Get
            Set
                ' MasterServiceName2 and MasterServiceName22 are distinct members with distinct
                ' wire elements, and their setters and notifications are independent.
                If (Object.ReferenceEquals(Me.MasterServiceName22Field, value) <> true) Then
                    Me.MasterServiceName22Field = value
                    Me.RaisePropertyChanged("MasterServiceName22")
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
        Public Property PatientID() As Double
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
        Public Property Patient_Name() As String
            Get
                Return Me.Patient_NameField
            End Get
            Set
                ' Underscored names such as Patient_Name go onto the wire unchanged, so the
                ' element name includes the underscore.
                If (Object.ReferenceEquals(Me.Patient_NameField, value) <> true) Then
                    Me.Patient_NameField = value
                    Me.RaisePropertyChanged("Patient_Name")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property PaybackAmount() As Double
            Get
                Return Me.PaybackAmountField
            End Get
            Set
                If (Me.PaybackAmountField.Equals(value) <> true) Then
                    Me.PaybackAmountField = value
                    Me.RaisePropertyChanged("PaybackAmount")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property PaymentAmount() As Double
            Get
                Return Me.PaymentAmountField
            End Get
            Set
                If (Me.PaymentAmountField.Equals(value) <> true) Then
                    Me.PaymentAmountField = value
                    Me.RaisePropertyChanged("PaymentAmount")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Paziresh_NO() As String
            Get
                Return Me.Paziresh_NOField
            End Get
            Set
                ' Kept as a String, so leading zeros and non-digit characters survive: "00123"
                ' stays "00123", whereas a Double-typed field in this class would hold 123.
                If (Object.ReferenceEquals(Me.Paziresh_NOField, value) <> true) Then
                    Me.Paziresh_NOField = value
                    Me.RaisePropertyChanged("Paziresh_NO")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Person_No() As String
            Get
                Return Me.Person_NoField
            End Get
            Set
                ' Also a String, compared by reference like the rest. An equal-looking number
                ' stored in a Double field elsewhere in the record is not linked to this one.
                If (Object.ReferenceEquals(Me.Person_NoField, value) <> true) Then
                    Me.Person_NoField = value
                    Me.RaisePropertyChanged("Person_No")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Prac_Name2() As String
            Get
                Return Me.Prac_Name2Field
            End Get
            Set
                If (Object.ReferenceEquals(Me.Prac_Name2Field, value) <> true) Then
                    Me.Prac_Name2Field = value
                    Me.RaisePropertyChanged("Prac_Name2")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Prac_Name_Anjam() As String
            Get
                Return Me.Prac_Name_AnjamField
            End Get
            Set
                If (Object.ReferenceEquals(Me.Prac_Name_AnjamField, value) <> true) Then
                    Me.Prac_Name_AnjamField = value
                    Me.RaisePropertyChanged("Prac_Name_Anjam")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property PractitionerFirstName() As String
            Get
                Return Me.PractitionerFirstNameField
            End Get
            Set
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
                ' Replacing ResObject with another instance raises PropertyChanged even if its
                ' contents match. Changing fields inside the current instance raises nothing here,
                ' since the reference is unchanged.
                If (Object.ReferenceEquals(Me.ResObjectField, value) <> true) Then
                    Me.ResObjectField = value
                    Me.RaisePropertyChanged("ResObject")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property SahmeBimar() As Double
            Get
                Return Me.SahmeBimarField
            End Get
            Set
                ' SahmeBimar, SahmeBimeMokamel and SahmeYarane are stored independently. Nothing
                ' here checks that they add up to any other amount.
                If (Me.SahmeBimarField.Equals(value) <> true) Then
                    Me.SahmeBimarField = value
                    Me.RaisePropertyChanged("SahmeBimar")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property SahmeBimeMokamel() As Double
            Get
                Return Me.SahmeBimeMokamelField
            End Get
            Set
                If (Me.SahmeBimeMokamelField.Equals(value) <> true) Then
                    Me.SahmeBimeMokamelField = value
                    Me.RaisePropertyChanged("SahmeBimeMokamel")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property SahmeYarane() As Double
            Get
                Return Me.SahmeYaraneField
            End Get
            Set
                If (Me.SahmeYaraneField.Equals(value) <> true) Then
                    Me.SahmeYaraneField = value
                    Me.RaisePropertyChanged("SahmeYarane")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property SequenceNumber() As Integer
            Get
                Return Me.SequenceNumberField
            End Get
            Set
                ' Not assigned automatically. It stays 0 until a caller or an incoming message
                ' sets it, and duplicates across instances are not checked.
                If (Me.SequenceNumberField.Equals(value) <> true) Then
                    Me.SequenceNumberField = value
                    Me.RaisePropertyChanged("SequenceNumber")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property ShamsiStartDate() As String
            Get
                Return Me.ShamsiStartDateField
            End Get
            Set
                If (Object.ReferenceEquals(Me.ShamsiStartDateField, value) <> true) Then
                    Me.ShamsiStartDateField = value
                    Me.RaisePropertyChanged("ShamsiStartDate")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property SlipNo() As String
            Get
                Return Me.SlipNoField
            End Get
            Set
                ' As with the other String numbers, the text is kept exactly as given, including
                ' any leading zeros or separators.
                If (Object.ReferenceEquals(Me.SlipNoField, value) <> true) Then
                    Me.SlipNoField = value
                    Me.RaisePropertyChanged("SlipNo")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property SlipNo2() As Integer
            Get
                Return Me.SlipNo2Field
            End Get
            Set
                If (Me.SlipNo2Field.Equals(value) <> true) Then
                    Me.SlipNo2Field = value
                    Me.RaisePropertyChanged("SlipNo2")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property StartDate() As Date
            Get
                Return Me.StartDateField
            End Get
            Set
                ' DateTime.Equals compares ticks and ignores Kind. A value with the same ticks but
                ' a different Kind (Local versus Utc) is treated as unchanged, so the stored value
                ' keeps its previous Kind and no event fires.
                If (Me.StartDateField.Equals(value) <> true) Then
                    Me.StartDateField = value
                    Me.RaisePropertyChanged("StartDate")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property StatusIX() As Integer
            Get
                Return Me.StatusIXField
            End Get
            Set
                ' An Integer with no range check. Any value is stored and notified, including ones
                ' no consumer expects.
                If (Me.StatusIXField.Equals(value) <> true) Then
                    Me.StatusIXField = value
                    Me.RaisePropertyChanged("StatusIX")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property TotalAmount() As Double
            Get
                Return Me.TotalAmountField
            End Get
            Set
                ' TotalAmount and TotalCharge are plain stored values. No setter recalculates them
                ' when another amount changes, and no change event is raised for them in that
                ' case.
                If (Me.TotalAmountField.Equals(value) <> true) Then
                    Me.TotalAmountField = value
                    Me.RaisePropertyChanged("TotalAmount")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property TotalCharge() As Double
            Get
                Return Me.TotalChargeField
            End Get
            Set
                If (Me.TotalChargeField.Equals(value) <> true) Then
                    Me.TotalChargeField = value
                    Me.RaisePropertyChanged("TotalCharge")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property WardID() As Double
            Get
                Return Me.WardIDField
            End Get
            Set
                ' Compared as a Double like LocationID, so 7 and 7.0 are the same value and
                ' setting one over the other raises nothing.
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
                If (Object.ReferenceEquals(Me.WardNameField, value) <> true) Then
                    Me.WardNameField = value
                    Me.RaisePropertyChanged("WardName")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property YaranehAmount() As Double
            Get
                Return Me.YaranehAmountField
            End Get
            Set
                If (Me.YaranehAmountField.Equals(value) <> true) Then
                    Me.YaranehAmountField = value
                    Me.RaisePropertyChanged("YaranehAmount")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property discount() As Double
            Get
                Return Me.discountField
            End Get
            Set
                ' A separate member from DiscountAmount, carried on the wire as lowercase
                ' discount. Data-contract names are case-sensitive, so an element named Discount
                ' from a peer would not fill it.
                If (Me.discountField.Equals(value) <> true) Then
                    Me.discountField = value
                    Me.RaisePropertyChanged("discount")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property discountk() As Double
            Get
                Return Me.discountkField
            End Get
            Set
                ' Independent of discount and DiscountAmount. None of the three is derived from
                ' another.
                If (Me.discountkField.Equals(value) <> true) Then
                    Me.discountkField = value
                    Me.RaisePropertyChanged("discountk")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Declared as a VB event, so RaiseEvent below does nothing when no handler is attached.
        ''' Handlers run synchronously on the thread that calls the setter, before the setter
        ''' returns.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Protected, so a subclass can raise notifications for values it adds or derives. The name
        ''' passed in must be the exact property name, since listeners match on it.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' Allocates a new PropertyChangedEventArgs on each call, with Me as sender. When
            ' DataContractSerializer fills a fresh instance through the setters, no handlers are
            ' attached yet, so nothing is notified during deserialization.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
End Namespace
