' Client-side data contracts for a patient service: a patient record, and a result holding a
' numeric ID and a message that the record embeds through ResObject. Each wire member is a private
' field behind a property whose setter compares the old and new values and only on a difference
' stores the new one and raises PropertyChanged, so bound views refresh once per real change.
' Strings, arrays and the nested result are compared by reference, while Integer, Date and
' nullable values compare by value. ExtensionData on both classes keeps elements the service sends
' that these classes do not declare, so a record read, edited and sent back still carries them.
Option Strict On
Option Explicit On


Namespace Brirezo.EvveroPatient
    
    ''' <summary>
    ''' No DataMember sets a Name or Order, so each property name is its wire element name and
    ''' members travel in alphabetical order; renaming a property changes the element the service
    ''' expects.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="PatientInfoObject", [Namespace]:="http://schemas.datacontract.org/2004/07/Business"),  _
     System.SerializableAttribute()>  _
    Public Class PatientInfoObject
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Holds received members that match no property here; NonSerialized keeps it out of
        ''' formatter output, so only the data contract path round-trips it.
        ''' </summary>
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private AddressField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private AddressGeoIDField As String
        
        ''' <summary>
        ''' For value-type fields like this one, OptionalField means a stream without the field
        ''' leaves 0, so an Age of 0 cannot be told apart from a missing one.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private AgeField As Integer
        
        ''' <summary>
        ''' Holds the array instance given to the setter or deserializer, and the getter returns
        ''' that same instance, so edits made through it are seen by every holder.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private AllEncounterInfoObjectField() As Brirezo.EvveroPatient.PatientEncounterInfoObject
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private BirthCertNoField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private BirthCertPlaceField As String
        
        ''' <summary>
        ''' When absent from the stream this stays Date.MinValue rather than an empty value, since
        ''' Date cannot be Nothing.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private BirthDateField As Date
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private BirthPlaceField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private EncounterInfoObjectField() As Brirezo.EvveroPatient.EncounterInfoObject
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private FatherNameField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private FirstNameField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private GenderIXField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private InPatientRecordNoField As String
        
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
        
        ''' <summary>
        ''' Being nullable, this can tell an absent religion (Nothing) from 0, which GenderIXField
        ''' cannot.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ReligionIXField As System.Nullable(Of Integer)
        
        ''' <summary>
        ''' Stays Nothing when the service omits the result, so callers must check before reading
        ''' ResultID or ResultMessage.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ResObjectField As Brirezo.EvveroPatient.ResultObject
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ShamsiBirthDateField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private TelNo1Field As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private TelNo2Field As String
        
        ''' <summary>
        ''' Set and read by the data contract serializer through IExtensibleDataObject; clearing it
        ''' drops any unknown members before the next send.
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
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Address() As String
            Get
                Return Me.AddressField
            End Get
            Set
                ' An equal but separately built String still counts as a change: replacing "A"
                ' with another "A" instance raises "Address" again.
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
                ' Integer.Equals compares values: 30 to 30 is ignored, 30 to 31 stores and raises
                ' "Age".
                If (Me.AgeField.Equals(value) <> true) Then
                    Me.AgeField = value
                    Me.RaisePropertyChanged("Age")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property AllEncounterInfoObject() As Brirezo.EvveroPatient.PatientEncounterInfoObject()
            Get
                Return Me.AllEncounterInfoObjectField
            End Get
            Set
                ' Arrays compare by reference, so changing an element inside the current array
                ' never reaches this setter and raises nothing; only assigning a different array
                ' or Nothing notifies.
                If (Object.ReferenceEquals(Me.AllEncounterInfoObjectField, value) <> true) Then
                    Me.AllEncounterInfoObjectField = value
                    Me.RaisePropertyChanged("AllEncounterInfoObject")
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
                ' Date.Equals compares by value, so assigning an equal date built elsewhere
                ' neither stores nor notifies.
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
        Public Property EncounterInfoObject() As Brirezo.EvveroPatient.EncounterInfoObject()
            Get
                Return Me.EncounterInfoObjectField
            End Get
            Set
                ' Independent of AllEncounterInfoObject: assigning one array never alters or
                ' notifies for the other.
                If (Object.ReferenceEquals(Me.EncounterInfoObjectField, value) <> true) Then
                    Me.EncounterInfoObjectField = value
                    Me.RaisePropertyChanged("EncounterInfoObject")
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
                ' Plain Integer with no range check; any value is stored and sent as given.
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
                ' Kept and compared as text; no length or format check happens here.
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
                ' A record never given an ID, or received without one, reads 0 here.
                If (Me.PatientIDField.Equals(value) <> true) Then
                    Me.PatientIDField = value
                    Me.RaisePropertyChanged("PatientID")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property ReligionIX() As System.Nullable(Of Integer)
            Get
                Return Me.ReligionIXField
            End Get
            Set
                ' Nullable.Equals treats Nothing as equal only to Nothing: Nothing to Nothing and
                ' 3 to 3 raise nothing, while Nothing to 0 or 0 to Nothing stores and raises
                ' "ReligionIX".
                If (Me.ReligionIXField.Equals(value) <> true) Then
                    Me.ReligionIXField = value
                    Me.RaisePropertyChanged("ReligionIX")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property ResObject() As Brirezo.EvveroPatient.ResultObject
            Get
                Return Me.ResObjectField
            End Get
            Set
                ' Only assigning a different ResultObject raises "ResObject"; changing
                ' ResultMessage on the current one raises that object's own event, which listeners
                ' on this record do not receive.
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
                ' Separate from BirthDate: setting one never updates the other, so the two can
                ' disagree unless callers keep them in step.
                If (Object.ReferenceEquals(Me.ShamsiBirthDateField, value) <> true) Then
                    Me.ShamsiBirthDateField = value
                    Me.RaisePropertyChanged("ShamsiBirthDate")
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
                ' Like every String setter here, assigning Nothing over a stored number clears it
                ' and raises "TelNo2".
                If (Object.ReferenceEquals(Me.TelNo2Field, value) <> true) Then
                    Me.TelNo2Field = value
                    Me.RaisePropertyChanged("TelNo2")
                End If
            End Set
        End Property
        
        Public Event PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' The local copy guards against a handler being removed on another thread between the
        ''' Nothing check and the call; the name given must match the property exactly, because
        ''' bindings match listeners by that string.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    ''' <summary>
    ''' Status carrier with an ID and a message; it shares the contract namespace with
    ''' PatientInfoObject, so the two must stay in step with the service's definitions.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="ResultObject", [Namespace]:="http://schemas.datacontract.org/2004/07/Business"),  _
     System.SerializableAttribute()>  _
    Public Class ResultObject
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Keeps unknown members of the result across a read-and-resend, just as the patient record
        ''' does.
        ''' </summary>
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ResultIDField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ResultMessageField As String
        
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
        Public Property ResultID() As Integer
            Get
                Return Me.ResultIDField
            End Get
            Set
                ' Value comparison: reassigning the same ID raises nothing, so a listener cannot
                ' use this event to detect a repeated status.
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
                ' A message with the same text but a new String instance still raises
                ' "ResultMessage".
                If (Object.ReferenceEquals(Me.ResultMessageField, value) <> true) Then
                    Me.ResultMessageField = value
                    Me.RaisePropertyChanged("ResultMessage")
                End If
            End Set
        End Property
        
        Public Event PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' Without subscribers the handler is Nothing and the call is skipped, so setters cost
            ' only the comparison and assignment.
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
End Namespace
