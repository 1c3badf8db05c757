Imports System.Runtime.Serialization

Namespace Brirezo.EvveroPatient

    ''' <summary>
    ''' Data contract for one triage record exchanged with the service. The contract Name
    ''' "TriageObject" and the Namespace string together identify this type on the wire, so both
    ''' must match what the service declares. If either differs, the data contract serializer no
    ''' longer matches incoming elements to this type. Serializable and OptionalField apply to
    ''' field-based formatters, which read and write the private fields. DataContract and DataMember
    ''' apply to the data contract serializer, which reads and writes the public properties instead.
    ''' Every setter follows one rule: store the value and raise PropertyChanged only when it
    ''' differs from the stored one. "Differs" is decided by Equals for value types and by reference
    ''' identity for strings and ResultObject.
    ''' </summary>
    <Serializable(), _
    System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     DataContractAttribute(Namespace:="http://schemas.datacontract.org/2004/07/Business", Name:="TriageObject")> _
    Public Class TriageObject
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' NonSerialized keeps the extension data out of field-based serialization. The data
        ''' contract serializer reaches it only through the ExtensionData property, never through
        ''' this field directly.
        ''' </summary>
        <System.NonSerializedAttribute()> _
        Private ExtensionDataField As System.Runtime.Serialization.ExtensionDataObject

        ''' <summary>
        ''' OptionalField, repeated on every field, lets a field-based formatter read a stream that
        ''' lacks the field without throwing; the field then keeps its default value. It has no
        ''' effect on the data contract serializer. There, DataMember is left at IsRequired False,
        ''' so an absent member simply leaves its field at the default.
        ''' </summary>
        <OptionalField()> _
        Private AcuteAbdomenField As System.Nullable(Of Boolean)

        ''' <summary>
        ''' Only the two serializers and the Allergy setter write this field. A new instance starts
        ''' with Nothing, because no constructor or initializer sets it.
        ''' </summary>
        <OptionalField()> _
        Private AllergyField As String

        ''' <summary>
        ''' This field is nullable, unlike the plain Boolean fields. A new instance therefore holds
        ''' Nothing (HasValue False), not False, until a value is assigned or deserialized.
        ''' </summary>
        <OptionalField()> _
        Private AmnioticSacRuptureField As System.Nullable(Of Boolean)

        <OptionalField()> _
        Private AnyHistoryOfTraumaSymptomsField As System.Nullable(Of Boolean)

        ''' <summary>
        ''' Decimal, not Double, so a reading such as 36.6 is held exactly and keeps the digits it
        ''' was given. No unit or range is attached to the field here.
        ''' </summary>
        <OptionalField()> _
        Private BPField As System.Nullable(Of Decimal)

        ''' <summary>
        ''' BP2Field is a separate slot from BPField. No code in this class copies, compares or
        ''' derives one from the other.
        ''' </summary>
        <OptionalField()> _
        Private BP2Field As System.Nullable(Of Decimal)

        ''' <summary>
        ''' Like the other Decimal fields, BSField has no range check anywhere in this class. Any
        ''' Decimal, including negative numbers, can be stored.
        ''' </summary>
        <OptionalField()> _
        Private BSField As System.Nullable(Of Decimal)

        <OptionalField()> _
        Private BleedingAndRednessOfTheEyeField As System.Nullable(Of Boolean)

        <OptionalField()> _
        Private BloodTransfusionField As System.Nullable(Of Boolean)

        <OptionalField()> _
        Private BluntTraumaField As System.Nullable(Of Boolean)

        ''' <summary>
        ''' This field and the other plain Boolean fields cannot hold Nothing. The others are
        ''' DangerousRespire, Encounter24HoursAgo, Encounter3MonthsAgo, HighDanger, HighDistress,
        ''' Lethargy, Pregnant, RespireDistress, Shock and Sianosis. When the member is absent from
        ''' incoming data the field stays False, so False cannot tell "not recorded" apart from
        ''' "recorded as no".
        ''' </summary>
        <OptionalField()> _
        Private CarAccidentField As Boolean

        ''' <summary>
        ''' The field and its property keep this exact spelling. The property name becomes the
        ''' element name on the wire, so the spelling has to stay as it is.
        ''' </summary>
        <OptionalField()> _
        Private CataractIntomisnetField As System.Nullable(Of Boolean)

        ''' <summary>
        ''' Because the field is nullable, a stored 0 is a real value and differs from Nothing.
        ''' Setting 0 on a new instance therefore raises the event.
        ''' </summary>
        <OptionalField()> _
        Private CauseOfAbortionIXField As System.Nullable(Of Byte)

        <OptionalField()> _
        Private CauseOfCesareanIXField As System.Nullable(Of Byte)

        <OptionalField()> _
        Private ChemicalBurnsofTheEyeField As System.Nullable(Of Boolean)

        <OptionalField()> _
        Private ChildbirthComplicationsIXField As System.Nullable(Of Byte)

        <OptionalField()> _
        Private CommentsGynecologistField As String

        <OptionalField()> _
        Private CongenitalMalformationsField As System.Nullable(Of Boolean)

        ''' <summary>
        ''' A stored Date keeps its Kind (Local, Utc or Unspecified) alongside its ticks. That Kind
        ''' goes out with the value when the record is serialized.
        ''' </summary>
        <OptionalField()> _
        Private ConsultRequestTimeField As System.Nullable(Of Date)

        <OptionalField()> _
        Private ConsultResponseTimeField As System.Nullable(Of Date)

        <OptionalField()> _
        Private ConvulsionField As System.Nullable(Of Boolean)

        <OptionalField()> _
        Private CornealAbrasionField As System.Nullable(Of Boolean)

        ''' <summary>
        ''' Nullable Integer, so negative numbers and values up to 2147483647 are all accepted. No
        ''' check in this class limits a count to zero or above.
        ''' </summary>
        <OptionalField()> _
        Private CountOfAbortionField As System.Nullable(Of Integer)

        <OptionalField()> _
        Private CountOfPreviousChildBirthField As System.Nullable(Of Integer)

        <OptionalField()> _
        Private CountOfPreviousPregnancyField As System.Nullable(Of Integer)

        <OptionalField()> _
        Private DangerousRespireField As Boolean

        <OptionalField()> _
        Private DoubleVisionAndDroopingEyelidsField As System.Nullable(Of Boolean)

        ''' <summary>
        ''' A String with no length limit here. Whatever length the caller assigns is stored and
        ''' later serialized unchanged.
        ''' </summary>
        <OptionalField()> _
        Private DrugHistoryField As String

        ''' <summary>
        ''' An Integer with no unit defined in this class. A value of 40 is stored and sent as 40,
        ''' whatever it is meant to count.
        ''' </summary>
        <OptionalField()> _
        Private DurationOfPregnancyField As System.Nullable(Of Integer)

        <OptionalField()> _
        Private ECGRequestTimeField As System.Nullable(Of Date)

        <OptionalField()> _
        Private ECGResponseTimeField As System.Nullable(Of Date)

        <OptionalField()> _
        Private Encounter24HoursAgoField As Boolean

        <OptionalField()> _
        Private Encounter3MonthsAgoField As Boolean

        ''' <summary>
        ''' A plain Integer, so an absent member leaves 0, and that cannot be told apart from a real
        ''' value of 0.
        ''' </summary>
        <OptionalField()> _
        Private EncounterIDField As Integer

        ''' <summary>
        ''' EntranceTimeField and ExitTimeField are independent. Nothing stops an exit time earlier
        ''' than the entrance time, or an exit time with no entrance time.
        ''' </summary>
        <OptionalField()> _
        Private EntranceTimeField As System.Nullable(Of Date)

        <OptionalField()> _
        Private ExitTimeField As System.Nullable(Of Date)

        <OptionalField()> _
        Private EyePainField As System.Nullable(Of Boolean)

        <OptionalField()> _
        Private FetalHeartRateField As System.Nullable(Of Boolean)

        <OptionalField()> _
        Private FirstContactGynecologistTimeField As System.Nullable(Of Date)

        <OptionalField()> _
        Private FirstVisitByMidwifeTimeField As System.Nullable(Of Date)

        <OptionalField()> _
        Private FirstVisitGynecologistTimeField As System.Nullable(Of Date)

        <OptionalField()> _
        Private FirstVisitTimeField As System.Nullable(Of Date)

        ''' <summary>
        ''' The name is kept as spelled. Its property exposes the same spelling as the element name
        ''' on the wire.
        ''' </summary>
        <OptionalField()> _
        Private FistNursingServiceTimeField As System.Nullable(Of Date)

        <OptionalField()> _
        Private ForeignBodySensationInEyesField As System.Nullable(Of Boolean)

        <OptionalField()> _
        Private GradualVisionLossAndChronicField As System.Nullable(Of Boolean)

        ''' <summary>
        ''' Request and response pairs, such as this field and GraphyResponseTimeField, are plain
        ''' separate fields. No field in this class records the time between them.
        ''' </summary>
        <OptionalField()> _
        Private GraphyRequestTimeField As System.Nullable(Of Date)

        <OptionalField()> _
        Private GraphyResponseTimeField As System.Nullable(Of Date)

        <OptionalField()> _
        Private HeartbeatFetusField As System.Nullable(Of Boolean)

        <OptionalField()> _
        Private HighBloodPressureField As System.Nullable(Of Boolean)

        <OptionalField()> _
        Private HighDangerField As Boolean

        <OptionalField()> _
        Private HighDistressField As Boolean

        <OptionalField()> _
        Private HighFeverField As System.Nullable(Of Boolean)

        ''' <summary>
        ''' Same as EncounterIDField: an absent member leaves 0.
        ''' </summary>
        <OptionalField()> _
        Private IDField As Integer

        <OptionalField()> _
        Private InflationAndTroughsEyeField As System.Nullable(Of Boolean)

        <OptionalField()> _
        Private ItchingAndBurningEyesField As System.Nullable(Of Boolean)

        <OptionalField()> _
        Private LabRequestTimeField As System.Nullable(Of Date)

        <OptionalField()> _
        Private LabResponseTimeField As System.Nullable(Of Date)

        <OptionalField()> _
        Private LethargyField As Boolean

        <OptionalField()> _
        Private MainDiseaseField As String

        <OptionalField()> _
        Private MaternalDiseaseField As System.Nullable(Of Boolean)

        <OptionalField()> _
        Private MaternityEmergencyExitTimeField As System.Nullable(Of Date)

        <OptionalField()> _
        Private MedicalHistoryField As String

        <OptionalField()> _
        Private MethodOfChildBirthIXField As System.Nullable(Of Byte)

        <OptionalField()> _
        Private MildEclampsiaField As System.Nullable(Of Boolean)

        <OptionalField()> _
        Private MildVaginalBleedingField As System.Nullable(Of Boolean)

        <OptionalField()> _
        Private NauseaVomitingField As System.Nullable(Of Boolean)

        <OptionalField()> _
        Private NearChildBirthField As System.Nullable(Of Boolean)

        <OptionalField()> _
        Private OcularDischargeAndRedEyesField As System.Nullable(Of Boolean)

        ''' <summary>
        ''' A Nullable Decimal. Nothing means no value was given, which is different from a stored
        ''' 0.
        ''' </summary>
        <OptionalField()> _
        Private PRField As System.Nullable(Of Decimal)

        <OptionalField()> _
        Private PhysiologicalChildBirthCertificatesIXField As System.Nullable(Of Byte)

        <OptionalField()> _
        Private PractitionerCommentField As String

        <OptionalField()> _
        Private PregnantField As Boolean

        <OptionalField()> _
        Private PreviousCauseOfCesareanIXField As System.Nullable(Of Byte)

        <OptionalField()> _
        Private RRField As System.Nullable(Of Decimal)

        <OptionalField()> _
        Private ReferDateField As System.Nullable(Of Date)

        ''' <summary>
        ''' Byte holds only 0 to 255, while the neighbouring ReferTypeISField is an Integer. A value
        ''' of 300 fits ReferTypeIS but cannot be stored here.
        ''' </summary>
        <OptionalField()> _
        Private ReferToIXField As System.Nullable(Of Byte)

        <OptionalField()> _
        Private ReferTypeISField As System.Nullable(Of Integer)

        ''' <summary>
        ''' The setter stores the instance it is given, so this object and whoever passed the
        ''' ResultObject share the same instance afterwards.
        ''' </summary>
        <OptionalField()> _
        Private ResObjectField As ResultObject

        <OptionalField()> _
        Private RespireDistressField As Boolean

        <OptionalField()> _
        Private ResultTimeField As System.Nullable(Of Date)

        <OptionalField()> _
        Private RuptureOfTheEyelidField As System.Nullable(Of Boolean)

        ''' <summary>
        ''' Byte, so this field tops out at 255. A value of 256 has to fail in the caller's
        ''' conversion, because it cannot reach the field.
        ''' </summary>
        <OptionalField()> _
        Private ServiceCountISField As System.Nullable(Of Byte)

        <OptionalField()> _
        Private SevereEclampsiaField As System.Nullable(Of Boolean)

        <OptionalField()> _
        Private SevereLossOfVisionField As System.Nullable(Of Boolean)

        <OptionalField()> _
        Private SeverePainField As System.Nullable(Of Boolean)

        <OptionalField()> _
        Private ShockField As Boolean

        <OptionalField()> _
        Private SianosisField As Boolean

        ''' <summary>
        ''' Decimal with no bounds. A reading of 101 or -3 is stored exactly as given.
        ''' </summary>
        <OptionalField()> _
        Private Spo2Field As System.Nullable(Of Decimal)

        <OptionalField()> _
        Private StateOfAlertISField As System.Nullable(Of Byte)

        <OptionalField()> _
        Private SwollenEyelidsField As System.Nullable(Of Boolean)

        <OptionalField()> _
        Private TField As System.Nullable(Of Decimal)

        <OptionalField()> _
        Private TearingEyesField As System.Nullable(Of Boolean)

        <OptionalField()> _
        Private TetanicContractionField As System.Nullable(Of Boolean)

        <OptionalField()> _
        Private Time_Of_Specialist_DoctorField As System.Nullable(Of Date)

        <OptionalField()> _
        Private TraumaField As System.Nullable(Of Boolean)

        <OptionalField()> _
        Private TraumaPenetratingEyeField As System.Nullable(Of Boolean)

        ''' <summary>
        ''' A Nullable Byte. Nothing means no level was given, and 0 is a stored value distinct from
        ''' Nothing.
        ''' </summary>
        <OptionalField()> _
        Private TriageLevelISField As System.Nullable(Of Byte)

        ''' <summary>
        ''' Plain String, compared by reference in its setter like the other String members. Text
        ''' equality plays no part in that check.
        ''' </summary>
        <OptionalField()> _
        Private TriageSystemCodeField As String

        <OptionalField()> _
        Private TriageTimeByNurseField As System.Nullable(Of Date)

        <OptionalField()> _
        Private TypeOfChildBirthISField As System.Nullable(Of Byte)

        <OptionalField()> _
        Private TypeOfDatePregnancyISField As System.Nullable(Of Byte)

        <OptionalField()> _
        Private TypeOfPreviousChildBirthISField As System.Nullable(Of Byte)

        <OptionalField()> _
        Private UmbilicalCordProlapseField As System.Nullable(Of Boolean)

        <OptionalField()> _
        Private UnderlyingAbnormalityField As System.Nullable(Of Boolean)

        <OptionalField()> _
        Private UterineContractionsField As System.Nullable(Of Boolean)

        <OptionalField()> _
        Private UterineContractions2Field As System.Nullable(Of Boolean)

        <OptionalField()> _
        Private VaginalBleedingField As System.Nullable(Of Boolean)

        <OptionalField()> _
        Private WeldingHistoryField As System.Nullable(Of Boolean)

        <OptionalField()> _
        Private ZEclampsiaField As System.Nullable(Of Boolean)

        ''' <summary>
        ''' Stored, compared and notified independently of LethargyField. One may be Nothing while
        ''' the other is True, and setting one never changes the other.
        ''' </summary>
        <OptionalField()> _
        Private ZLethargyField As System.Nullable(Of Boolean)

        ''' <summary>
        ''' Z_BP1Field is its own field. Writing BP or BP2 never changes it, and writing it never
        ''' changes them.
        ''' </summary>
        <OptionalField()> _
        Private Z_BP1Field As System.Nullable(Of Decimal)

        <OptionalField()> _
        Private Z_BP2Field As System.Nullable(Of Decimal)

        ''' <summary>
        ''' This field is a Decimal, while FetalHeartRateField and HeartbeatFetusField are Nullable
        ''' Booleans. Setting any one of the three leaves the other two untouched.
        ''' </summary>
        <OptionalField()> _
        Private Z_FHRField As System.Nullable(Of Decimal)

        <OptionalField()> _
        Private Z_PRField As System.Nullable(Of Decimal)

        <OptionalField()> _
        Private Z_RRField As System.Nullable(Of Decimal)

        ''' <summary>
        ''' Z_TField and TField are separate Decimal slots. A value assigned to one does not appear
        ''' in the other.
        ''' </summary>
        <OptionalField()> _
        Private Z_TField As System.Nullable(Of Decimal)

        ''' <summary>
        ''' On deserialization the serializer fills this with any members the incoming data carried
        ''' that this class does not declare. It writes them back out on serialization, so a record
        ''' read from the service and sent back keeps those members. Setting it to Nothing drops
        ''' them from the next send. It is not itself a DataMember and raises no PropertyChanged.
        ''' </summary>
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                ' Returns the stored reference itself, not a copy. Two records given the same
                ' ExtensionDataObject both hold that same instance.
                Return Me.ExtensionDataField
            End Get
            Set(value As System.Runtime.Serialization.ExtensionDataObject)
                ' Assigned without an equality check and without raising PropertyChanged. Setting
                ' the same instance twice, or replacing it, produces no notification.
                Me.ExtensionDataField = value
            End Set
        End Property

        ''' <summary>
        ''' Nullable(Of Boolean) members have three states: Nothing, False and True. Nothing is also
        ''' what a member holds when it was absent from the incoming data. During deserialization
        ''' the serializer assigns present members through these setters. A freshly created instance
        ''' has no handlers attached, so any notification raised then reaches nobody.
        ''' </summary>
        <DataMemberAttribute()> _
        Public Property AcuteAbdomen() As System.Nullable(Of Boolean)
            Get
                ' The getter hands back a copy of the Nullable structure. Reading .Value on a
                ' result of Nothing throws InvalidOperationException, while GetValueOrDefault
                ' returns False instead.
                Return Me.AcuteAbdomenField
            End Get
            Set(value As System.Nullable(Of Boolean))
                ' Nullable Equals compares presence first, then the value. Worked cases: stored
                ' Nothing and incoming Nothing are equal, so no event. Stored Nothing and incoming
                ' False differ, so the value is stored and the event fires. Stored True and
                ' incoming True are equal, so no event. Writing back the value just read therefore
                ' never raises PropertyChanged.
                If (Me.AcuteAbdomenField.Equals(value) <> True) Then
                    Me.AcuteAbdomenField = value
                    ' The field is assigned before the event is raised, so a handler that reads
                    ' the property sees the new value. The event runs synchronously on the thread
                    ' that called the setter. If a handler throws, the new value is already stored
                    ' and the exception propagates to the caller of the setter.
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(63889))
                End If
            End Set
        End Property

        ''' <summary>
        ''' Strings hold Nothing when the member is absent. Nothing and an empty string are
        ''' different stored values.
        ''' </summary>
        <DataMemberAttribute()> _
        Public Property Allergy() As String
            Get
                ' Returns the exact instance stored. Passing it straight back to the setter
                ' therefore passes the ReferenceEquals test, and no event is raised.
                Return Me.AllergyField
            End Get
            Set(value As String)
                ' ReferenceEquals compares identity, not text. If the stored string is read and
                ' assigned back, it is the same instance, so there is no event. A string with
                ' equal text built separately at run time, for example by concatenation, is a
                ' different instance. It is stored and the event fires although the text did not
                ' change. Nothing to Nothing counts as equal; Nothing to an empty string counts as
                ' a change.
                If (Object.ReferenceEquals(Me.AllergyField, value) <> True) Then
                    Me.AllergyField = value
                    ' The value handed to RaisePropertyChanged is what listeners receive as
                    ' PropertyName. It is evaluated only inside the If, so only when the stored
                    ' reference actually changed.
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(63914))
                End If
            End Set
        End Property

        ''' <summary>
        ''' DataMember has no Name here, so the element name on the wire is the property name,
        ''' AmnioticSacRupture. Renaming the property changes the contract.
        ''' </summary>
        <DataMemberAttribute()> _
        Public Property AmnioticSacRupture() As System.Nullable(Of Boolean)
            Get
                Return Me.AmnioticSacRuptureField
            End Get
            Set(value As System.Nullable(Of Boolean))
                ' Worked sequence: stored True, set False gives Equals False, so the value is
                ' stored and the event fires. Setting Nothing next fires again. Setting Nothing
                ' once more fires nothing. That is three assignments and two events.
                If (Me.AmnioticSacRuptureField.Equals(value) <> True) Then
                    Me.AmnioticSacRuptureField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(63929))
                End If
            End Set
        End Property

        <DataMemberAttribute()> _
        Public Property AnyHistoryOfTraumaSymptoms() As System.Nullable(Of Boolean)
            Get
                Return Me.AnyHistoryOfTraumaSymptomsField
            End Get
            Set(value As System.Nullable(Of Boolean))
                ' Equals is called on the stored structure, not on a reference. It works even when
                ' the stored value is Nothing: with HasValue False it returns True only when value
                ' is also Nothing, and it never throws.
                If (Me.AnyHistoryOfTraumaSymptomsField.Equals(value) <> True) Then
                    Me.AnyHistoryOfTraumaSymptomsField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(63966))
                End If
            End Set
        End Property

        ''' <summary>
        ''' Decimal members keep the scale they were given, so 120.5 and 120.50 format differently
        ''' although they are numerically equal. Nothing and 0 are distinct: 0 is a stored zero, and
        ''' changing it to Nothing raises the event. BP, BP2, Z_BP1 and Z_BP2 are stored
        ''' independently; setting one never touches another.
        ''' </summary>
        <DataMemberAttribute()> _
        Public Property BP() As System.Nullable(Of Decimal)
            Get
                ' Nullable(Of Decimal) is a value type, so the getter returns a copy. Changing the
                ' copy in a caller does not alter BPField; only the setter does.
                Return Me.BPField
            End Get
            Set(value As System.Nullable(Of Decimal))
                ' Decimal equality is numeric and ignores scale. With 120.5 stored, setting 120.50
                ' counts as no change: the field keeps 120.5 and no event fires. Anything that
                ' depends on the digit count of the stored value sees the first scale written, not
                ' the latest.
                If (Me.BPField.Equals(value) <> True) Then
                    Me.BPField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(64019))
                End If
            End Set
        End Property

        ''' <summary>
        ''' BP2 is written as its own element. A record can carry BP2 with BP set to Nothing, or the
        ''' other way round, because nothing here pairs them.
        ''' </summary>
        <DataMemberAttribute()> _
        Public Property BP2() As System.Nullable(Of Decimal)
            Get
                Return Me.BP2Field
            End Get
            Set(value As System.Nullable(Of Decimal))
                ' Worked case: stored Nothing, set 80 gives an event, and 80 is stored. Setting
                ' 80.0 next compares numerically equal, so there is no event and the field keeps
                ' 80 with its original scale.
                If (Me.BP2Field.Equals(value) <> True) Then
                    Me.BP2Field = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(64024))
                End If
            End Set
        End Property

        ''' <summary>
        ''' Element name BS, taken from the property name because no Name is given on the
        ''' DataMember.
        ''' </summary>
        <DataMemberAttribute()> _
        Public Property BS() As System.Nullable(Of Decimal)
            Get
                Return Me.BSField
            End Get
            Set(value As System.Nullable(Of Decimal))
                ' No range check. Setting -5 or 9999 passes the same Equals test as any other
                ' value and is stored and announced.
                If (Me.BSField.Equals(value) <> True) Then
                    Me.BSField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(64031))
                End If
            End Set
        End Property

        <DataMemberAttribute()> _
        Public Property BleedingAndRednessOfTheEye() As System.Nullable(Of Boolean)
            Get
                Return Me.BleedingAndRednessOfTheEyeField
            End Get
            Set(value As System.Nullable(Of Boolean))
                ' Three-state trace: Nothing to True fires, True to True does not, True to Nothing
                ' fires. Clearing a member back to Nothing counts as a change like any other.
                If (Me.BleedingAndRednessOfTheEyeField.Equals(value) <> True) Then
                    Me.BleedingAndRednessOfTheEyeField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(64036))
                End If
            End Set
        End Property

        <DataMemberAttribute()> _
        Public Property BloodTransfusion() As System.Nullable(Of Boolean)
            Get
                Return Me.BloodTransfusionField
            End Get
            Set(value As System.Nullable(Of Boolean))
                ' A caller can assign a plain Boolean such as True, because it widens implicitly
                ' to Nullable(Of Boolean) at the call site before Equals runs.
                If (Me.BloodTransfusionField.Equals(value) <> True) Then
                    Me.BloodTransfusionField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(64089))
                End If
            End Set
        End Property

        ''' <summary>
        ''' EmitDefaultValue is left at its default of True. A Nothing value is therefore still
        ''' written out as an element marked nil, not left out of the output.
        ''' </summary>
        <DataMemberAttribute()> _
        Public Property BluntTrauma() As System.Nullable(Of Boolean)
            Get
                Return Me.BluntTraumaField
            End Get
            Set(value As System.Nullable(Of Boolean))
                ' Equals is boxed here: value becomes Nothing when HasValue is False, or a boxed
                ' Boolean otherwise. The stored structure then compares against that.
                If (Me.BluntTraumaField.Equals(value) <> True) Then
                    Me.BluntTraumaField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(64122))
                End If
            End Set
        End Property

        ''' <summary>
        ''' A plain Boolean has only two states, so the event fires only when the value flips
        ''' between False and True. Assigning False to a fresh instance raises nothing, because the
        ''' field already defaults to False.
        ''' </summary>
        <DataMemberAttribute()> _
        Public Property CarAccident() As Boolean
            Get
                Return Me.CarAccidentField
            End Get
            Set(value As Boolean)
                ' Boolean.Equals on two plain Booleans gives one of only two outcomes. The event
                ' fires on a flip False to True or True to False, and on nothing else.
                If (Me.CarAccidentField.Equals(value) <> True) Then
                    Me.CarAccidentField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(64145))
                End If
            End Set
        End Property

        ''' <summary>
        ''' The wire name is CataractIntomisnet exactly as spelled here. A differently spelled
        ''' element from the service would not bind to this property.
        ''' </summary>
        <DataMemberAttribute()> _
        Public Property CataractIntomisnet() As System.Nullable(Of Boolean)
            Get
                Return Me.CataractIntomisnetField
            End Get
            Set(value As System.Nullable(Of Boolean))
                ' Same three-state rule as the other nullable Booleans. With False stored,
                ' assigning False again raises nothing, while assigning Nothing raises the event.
                If (Me.CataractIntomisnetField.Equals(value) <> True) Then
                    Me.CataractIntomisnetField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(64168))
                End If
            End Set
        End Property

        ''' <summary>
        ''' Byte members accept only 0 to 255. A wider value fails in the caller's conversion before
        ''' the setter runs; for example, CByte(256) throws OverflowException. This class does not
        ''' define what the individual numbers mean.
        ''' </summary>
        <DataMemberAttribute()> _
        Public Property CauseOfAbortionIX() As System.Nullable(Of Byte)
            Get
                Return Me.CauseOfAbortionIXField
            End Get
            Set(value As System.Nullable(Of Byte))
                ' Worked case: stored 3, setting CByte(3) compares equal, so there is no event.
                ' Setting 0 differs from 3, so 0 is stored and the event fires, because 0 is a
                ' value and not absence.
                If (Me.CauseOfAbortionIXField.Equals(value) <> True) Then
                    Me.CauseOfAbortionIXField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(64205))
                End If
            End Set
        End Property

        ''' <summary>
        ''' CauseOfCesareanIX and PreviousCauseOfCesareanIX are separate members. Setting one leaves
        ''' the other as it was.
        ''' </summary>
        <DataMemberAttribute()> _
        Public Property CauseOfCesareanIX() As System.Nullable(Of Byte)
            Get
                Return Me.CauseOfCesareanIXField
            End Get
            Set(value As System.Nullable(Of Byte))
                ' A Nullable Byte compared by Equals. Nothing to 5 fires, 5 to 5 does not, and 5
                ' to Nothing fires.
                If (Me.CauseOfCesareanIXField.Equals(value) <> True) Then
                    Me.CauseOfCesareanIXField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(64240))
                End If
            End Set
        End Property

        ''' <summary>
        ''' The element name keeps the lower-case "of" in ChemicalBurnsofTheEye. XML names are
        ''' matched case-sensitively, so an element spelled with "Of" would not bind to this
        ''' property.
        ''' </summary>
        <DataMemberAttribute()> _
        Public Property ChemicalBurnsofTheEye() As System.Nullable(Of Boolean)
            Get
                Return Me.ChemicalBurnsofTheEyeField
            End Get
            Set(value As System.Nullable(Of Boolean))
                ' Like every nullable Boolean setter here, this one stores first and then
                ' notifies. A listener reading ChemicalBurnsofTheEye during the event sees the new
                ' value.
                If (Me.ChemicalBurnsofTheEyeField.Equals(value) <> True) Then
                    Me.ChemicalBurnsofTheEyeField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(64275))
                End If
            End Set
        End Property

        ''' <summary>
        ''' The name uses "Childbirth", while other members use "ChildBirth". Each element matches
        ''' only its own exact casing on the wire.
        ''' </summary>
        <DataMemberAttribute()> _
        Public Property ChildbirthComplicationsIX() As System.Nullable(Of Byte)
            Get
                Return Me.ChildbirthComplicationsIXField
            End Get
            Set(value As System.Nullable(Of Byte))
                ' A Byte code with no meaning defined in this class. Any value from 0 to 255 is
                ' accepted and announced on change.
                If (Me.ChildbirthComplicationsIXField.Equals(value) <> True) Then
                    Me.ChildbirthComplicationsIXField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(64318))
                End If
            End Set
        End Property

        <DataMemberAttribute()> _
        Public Property CommentsGynecologist() As String
            Get
                Return Me.CommentsGynecologistField
            End Get
            Set(value As String)
                ' Assigning the same string literal twice passes the same interned instance, so
                ' the second assignment raises nothing. Text built fresh each time, for example by
                ' concatenation, is usually a new instance and raises the event on every
                ' assignment.
                If (Object.ReferenceEquals(Me.CommentsGynecologistField, value) <> True) Then
                    Me.CommentsGynecologistField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(64369))
                End If
            End Set
        End Property

        <DataMemberAttribute()> _
        Public Property CongenitalMalformations() As System.Nullable(Of Boolean)
            Get
                Return Me.CongenitalMalformationsField
            End Get
            Set(value As System.Nullable(Of Boolean))
                ' Follows the nullable Boolean pattern. The event fires once for each transition
                ' among Nothing, False and True.
                If (Me.CongenitalMalformationsField.Equals(value) <> True) Then
                    Me.CongenitalMalformationsField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(64410))
                End If
            End Set
        End Property

        ''' <summary>
        ''' Nothing means no time was recorded. Request and response times are stored independently,
        ''' and nothing here requires a response time to be later than its request time.
        ''' </summary>
        <DataMemberAttribute()> _
        Public Property ConsultRequestTime() As System.Nullable(Of Date)
            Get
                ' Returns a copy of the Nullable(Of Date). Date is a value type, so a caller
                ' cannot alter the stored time through the returned value.
                Return Me.ConsultRequestTimeField
            End Get
            Set(value As System.Nullable(Of Date))
                ' DateTime equality compares ticks and ignores Kind. A value with the same ticks
                ' but a different Kind, Local versus Utc, counts as no change. The stored Kind is
                ' then kept and no event fires. Two values for the same instant with different
                ' Kind usually have different ticks, so they compare unequal and the new one is
                ' stored.
                If (Me.ConsultRequestTimeField.Equals(value) <> True) Then
                    Me.ConsultRequestTimeField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(64457))
                End If
            End Set
        End Property

        <DataMemberAttribute()> _
        Public Property ConsultResponseTime() As System.Nullable(Of Date)
            Get
                Return Me.ConsultResponseTimeField
            End Get
            Set(value As System.Nullable(Of Date))
                ' When serialized, a Utc value is written with a Z suffix and a Local value with
                ' its offset. The Kind stored here therefore affects the text sent to the service.
                If (Me.ConsultResponseTimeField.Equals(value) <> True) Then
                    Me.ConsultResponseTimeField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(64494))
                End If
            End Set
        End Property

        <DataMemberAttribute()> _
        Public Property Convulsion() As System.Nullable(Of Boolean)
            Get
                Return Me.ConvulsionField
            End Get
            Set(value As System.Nullable(Of Boolean))
                ' Worked case: stored Nothing, set False gives Equals False, so the event fires.
                ' False is a recorded answer here, distinct from Nothing.
                If (Me.ConvulsionField.Equals(value) <> True) Then
                    Me.ConvulsionField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(64533))
                End If
            End Set
        End Property

        <DataMemberAttribute()> _
        Public Property CornealAbrasion() As System.Nullable(Of Boolean)
            Get
                Return Me.CornealAbrasionField
            End Get
            Set(value As System.Nullable(Of Boolean))
                ' Nothing here relates this flag to the other eye-related members. Each one is set
                ' and announced on its own.
                If (Me.CornealAbrasionField.Equals(value) <> True) Then
                    Me.CornealAbrasionField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(64554))
                End If
            End Set
        End Property

        ''' <summary>
        ''' Nothing means the count was not given; 0 is a recorded count of zero. The three count
        ''' members are not checked against each other here.
        ''' </summary>
        <DataMemberAttribute()> _
        Public Property CountOfAbortion() As System.Nullable(Of Integer)
            Get
                Return Me.CountOfAbortionField
            End Get
            Set(value As System.Nullable(Of Integer))
                ' No lower bound. Setting -1 passes Equals like any other change, so it is stored
                ' and announced.
                If (Me.CountOfAbortionField.Equals(value) <> True) Then
                    Me.CountOfAbortionField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(64585))
                End If
            End Set
        End Property

        <DataMemberAttribute()> _
        Public Property CountOfPreviousChildBirth() As System.Nullable(Of Integer)
            Get
                Return Me.CountOfPreviousChildBirthField
            End Get
            Set(value As System.Nullable(Of Integer))
                ' Worked case: stored 0, set Nothing gives Equals False, so the event fires.
                ' Nothing and 0 are different values for this member.
                If (Me.CountOfPreviousChildBirthField.Equals(value) <> True) Then
                    Me.CountOfPreviousChildBirthField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(64616))
                End If
            End Set
        End Property

        <DataMemberAttribute()> _
        Public Property CountOfPreviousPregnancy() As System.Nullable(Of Integer)
            Get
                Return Me.CountOfPreviousPregnancyField
            End Get
            Set(value As System.Nullable(Of Integer))
                ' An Integer count. A caller converting a larger value, such as CInt(3000000000L),
                ' gets OverflowException before the setter runs.
                If (Me.CountOfPreviousPregnancyField.Equals(value) <> True) Then
                    Me.CountOfPreviousPregnancyField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(64667))
                End If
            End Set
        End Property

        <DataMemberAttribute()> _
        Public Property DangerousRespire() As Boolean
            Get
                Return Me.DangerousRespireField
            End Get
            Set(value As Boolean)
                ' A plain Boolean. Setting False on a new instance compares equal to the default
                ' False, so no event is raised.
                If (Me.DangerousRespireField.Equals(value) <> True) Then
                    Me.DangerousRespireField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(64716))
                End If
            End Set
        End Property

        <DataMemberAttribute()> _
        Public Property DoubleVisionAndDroopingEyelids() As System.Nullable(Of Boolean)
            Get
                Return Me.DoubleVisionAndDroopingEyelidsField
            End Get
            Set(value As System.Nullable(Of Boolean))
                ' Stores first and then raises. A handler that throws leaves the new value in
                ' place and sends the exception back to the code that assigned it.
                If (Me.DoubleVisionAndDroopingEyelidsField.Equals(value) <> True) Then
                    Me.DoubleVisionAndDroopingEyelidsField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(64749))
                End If
            End Set
        End Property

        <DataMemberAttribute()> _
        Public Property DrugHistory() As String
            Get
                Return Me.DrugHistoryField
            End Get
            Set(value As String)
                ' Strings are immutable, so the stored text cannot change through some other
                ' reference to the same instance. Only a new assignment replaces it.
                If (Object.ReferenceEquals(Me.DrugHistoryField, value) <> True) Then
                    Me.DrugHistoryField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(64810))
                End If
            End Set
        End Property

        <DataMemberAttribute()> _
        Public Property DurationOfPregnancy() As System.Nullable(Of Integer)
            Get
                Return Me.DurationOfPregnancyField
            End Get
            Set(value As System.Nullable(Of Integer))
                ' No unit is defined here. Worked case: 38 to 39 fires, 39 to 39 does not, and 39
                ' to Nothing fires.
                If (Me.DurationOfPregnancyField.Equals(value) <> True) Then
                    Me.DurationOfPregnancyField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(64833))
                End If
            End Set
        End Property

        <DataMemberAttribute()> _
        Public Property ECGRequestTime() As System.Nullable(Of Date)
            Get
                Return Me.ECGRequestTimeField
            End Get
            Set(value As System.Nullable(Of Date))
                ' Date.MinValue is a real stored value, distinct from Nothing. Assigning it on a
                ' new instance raises the event.
                If (Me.ECGRequestTimeField.Equals(value) <> True) Then
                    Me.ECGRequestTimeField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(64872))
                End If
            End Set
        End Property

        <DataMemberAttribute()> _
        Public Property ECGResponseTime() As System.Nullable(Of Date)
            Get
                Return Me.ECGResponseTimeField
            End Get
            Set(value As System.Nullable(Of Date))
                ' Compared by ticks only. Values a few milliseconds apart differ and fire the
                ' event, even if a display shows them as the same minute.
                If (Me.ECGResponseTimeField.Equals(value) <> True) Then
                    Me.ECGResponseTimeField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(64901))
                End If
            End Set
        End Property

        <DataMemberAttribute()> _
        Public Property Encounter24HoursAgo() As Boolean
            Get
                Return Me.Encounter24HoursAgoField
            End Get
            Set(value As Boolean)
                ' Encounter24HoursAgo and Encounter3MonthsAgo are separate plain Booleans. Both
                ' can be True at once, and nothing here makes one imply the other.
                If (Me.Encounter24HoursAgoField.Equals(value) <> True) Then
                    Me.Encounter24HoursAgoField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(64932))
                End If
            End Set
        End Property

        <DataMemberAttribute()> _
        Public Property Encounter3MonthsAgo() As Boolean
            Get
                Return Me.Encounter3MonthsAgoField
            End Get
            Set(value As Boolean)
                ' Plain Boolean. An absent element on deserialization leaves False, and this
                ' setter is not called for it.
                If (Me.Encounter3MonthsAgoField.Equals(value) <> True) Then
                    Me.Encounter3MonthsAgoField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(64971))
                End If
            End Set
        End Property

        ''' <summary>
        ''' Setting the same EncounterID again raises nothing. Moving from 0 to any other value
        ''' always raises the event.
        ''' </summary>
        <DataMemberAttribute()> _
        Public Property EncounterID() As Integer
            Get
                Return Me.EncounterIDField
            End Get
            Set(value As Integer)
                ' Worked case: a new instance holds 0. Setting 42 fires, setting 42 again does
                ' not, and setting 0 fires again.
                If (Me.EncounterIDField.Equals(value) <> True) Then
                    Me.EncounterIDField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(62280))
                End If
            End Set
        End Property

        <DataMemberAttribute()> _
        Public Property EntranceTime() As System.Nullable(Of Date)
            Get
                Return Me.EntranceTimeField
            End Get
            Set(value As System.Nullable(Of Date))
                ' No ordering against ExitTime is enforced. Any Date or Nothing is accepted and
                ' announced on change.
                If (Me.EntranceTimeField.Equals(value) <> True) Then
                    Me.EntranceTimeField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(65010))
                End If
            End Set
        End Property

        <DataMemberAttribute()> _
        Public Property ExitTime() As System.Nullable(Of Date)
            Get
                Return Me.ExitTimeField
            End Get
            Set(value As System.Nullable(Of Date))
                ' With ExitTime stored, assigning Nothing clears it and raises the event like any
                ' other change.
                If (Me.ExitTimeField.Equals(value) <> True) Then
                    Me.ExitTimeField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(65035))
                End If
            End Set
        End Property

        <DataMemberAttribute()> _
        Public Property EyePain() As System.Nullable(Of Boolean)
            Get
                Return Me.EyePainField
            End Get
            Set(value As System.Nullable(Of Boolean))
                ' Nullable Boolean following the shared rule. Only a change among Nothing, False
                ' and True is announced.
                If (Me.EyePainField.Equals(value) <> True) Then
                    Me.EyePainField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(65052))
                End If
            End Set
        End Property

        <DataMemberAttribute()> _
        Public Property FetalHeartRate() As System.Nullable(Of Boolean)
            Get
                Return Me.FetalHeartRateField
            End Get
            Set(value As System.Nullable(Of Boolean))
                ' This member is a Boolean, not a number. A numeric reading would have to go in
                ' Z_FHR, which is a separate Decimal member.
                If (Me.FetalHeartRateField.Equals(value) <> True) Then
                    Me.FetalHeartRateField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(65067))
                End If
            End Set
        End Property

        <DataMemberAttribute()> _
        Public Property FirstContactGynecologistTime() As System.Nullable(Of Date)
            Get
                Return Me.FirstContactGynecologistTimeField
            End Get
            Set(value As System.Nullable(Of Date))
                ' Compared through Nullable Equals, which defers to DateTime equality once both
                ' values are present.
                If (Me.FirstContactGynecologistTimeField.Equals(value) <> True) Then
                    Me.FirstContactGynecologistTimeField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(65096))
                End If
            End Set
        End Property

        <DataMemberAttribute()> _
        Public Property FirstVisitByMidwifeTime() As System.Nullable(Of Date)
            Get
                Return Me.FirstVisitByMidwifeTimeField
            End Get
            Set(value As System.Nullable(Of Date))
                ' A Date that includes the time of day. Two values on the same date but a second
                ' apart compare unequal, so the event fires.
                If (Me.FirstVisitByMidwifeTimeField.Equals(value) <> True) Then
                    Me.FirstVisitByMidwifeTimeField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(65153))
                End If
            End Set
        End Property

        <DataMemberAttribute()> _
        Public Property FirstVisitGynecologistTime() As System.Nullable(Of Date)
            Get
                Return Me.FirstVisitGynecologistTimeField
            End Get
            Set(value As System.Nullable(Of Date))
                ' Stored and announced independently of FirstContactGynecologistTime and
                ' FirstVisitTime. Setting one leaves the others unchanged.
                If (Me.FirstVisitGynecologistTimeField.Equals(value) <> True) Then
                    Me.FirstVisitGynecologistTimeField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(65200))
                End If
            End Set
        End Property

        <DataMemberAttribute()> _
        Public Property FirstVisitTime() As System.Nullable(Of Date)
            Get
                Return Me.FirstVisitTimeField
            End Get
            Set(value As System.Nullable(Of Date))
                ' Same Date rule as the other time members. Nothing to a value fires, and an equal
                ' value does not.
                If (Me.FirstVisitTimeField.Equals(value) <> True) Then
                    Me.FirstVisitTimeField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(65253))
                End If
            End Set
        End Property

        ''' <summary>
        ''' The element name keeps the spelling "Fist" as written. The service must use the same
        ''' spelling for the value to bind.
        ''' </summary>
        <DataMemberAttribute()> _
        Public Property FistNursingServiceTime() As System.Nullable(Of Date)
            Get
                Return Me.FistNursingServiceTimeField
            End Get
            Set(value As System.Nullable(Of Date))
                ' Follows the shared Date pattern. The Kind of the stored value is kept when a
                ' same-tick value arrives with a different Kind.
                If (Me.FistNursingServiceTimeField.Equals(value) <> True) Then
                    Me.FistNursingServiceTimeField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(65282))
                End If
            End Set
        End Property

        <DataMemberAttribute()> _
        Public Property ForeignBodySensationInEyes() As System.Nullable(Of Boolean)
            Get
                Return Me.ForeignBodySensationInEyesField
            End Get
            Set(value As System.Nullable(Of Boolean))
                ' Nullable Boolean. Worked case: True to False fires, and False to False does not.
                If (Me.ForeignBodySensationInEyesField.Equals(value) <> True) Then
                    Me.ForeignBodySensationInEyesField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(65327))
                End If
            End Set
        End Property

        <DataMemberAttribute()> _
        Public Property GradualVisionLossAndChronic() As System.Nullable(Of Boolean)
            Get
                Return Me.GradualVisionLossAndChronicField
            End Get
            Set(value As System.Nullable(Of Boolean))
                ' Independent of SevereLossOfVision. Both can be True or both Nothing.
                If (Me.GradualVisionLossAndChronicField.Equals(value) <> True) Then
                    Me.GradualVisionLossAndChronicField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(65380))
                End If
            End Set
        End Property

        <DataMemberAttribute()> _
        Public Property GraphyRequestTime() As System.Nullable(Of Date)
            Get
                Return Me.GraphyRequestTimeField
            End Get
            Set(value As System.Nullable(Of Date))
                ' Request time only. Its response counterpart is a separate member, and neither
                ' checks the other.
                If (Me.GraphyRequestTimeField.Equals(value) <> True) Then
                    Me.GraphyRequestTimeField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(65435))
                End If
            End Set
        End Property

        <DataMemberAttribute()> _
        Public Property GraphyResponseTime() As System.Nullable(Of Date)
            Get
                Return Me.GraphyResponseTimeField
            End Get
            Set(value As System.Nullable(Of Date))
                ' Setting this to a time earlier than GraphyRequestTime is accepted, since no
                ' comparison is made here.
                If (Me.GraphyResponseTimeField.Equals(value) <> True) Then
                    Me.GraphyResponseTimeField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(65470))
                End If
            End Set
        End Property

        <DataMemberAttribute()> _
        Public Property HeartbeatFetus() As System.Nullable(Of Boolean)
            Get
                Return Me.HeartbeatFetusField
            End Get
            Set(value As System.Nullable(Of Boolean))
                ' A Boolean flag, separate from FetalHeartRate and from the Decimal Z_FHR. Setting
                ' one updates nothing else.
                If (Me.HeartbeatFetusField.Equals(value) <> True) Then
                    Me.HeartbeatFetusField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(65507))
                End If
            End Set
        End Property

        <DataMemberAttribute()> _
        Public Property HighBloodPressure() As System.Nullable(Of Boolean)
            Get
                Return Me.HighBloodPressureField
            End Get
            Set(value As System.Nullable(Of Boolean))
                ' Not derived from BP or BP2. Storing a high Decimal in BP leaves this member as
                ' it was.
                If (Me.HighBloodPressureField.Equals(value) <> True) Then
                    Me.HighBloodPressureField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(65536))
                End If
            End Set
        End Property

        <DataMemberAttribute()> _
        Public Property HighDanger() As Boolean
            Get
                Return Me.HighDangerField
            End Get
            Set(value As Boolean)
                ' Plain Boolean. Only a flip between False and True is announced.
                If (Me.HighDangerField.Equals(value) <> True) Then
                    Me.HighDangerField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(65571))
                End If
            End Set
        End Property

        <DataMemberAttribute()> _
        Public Property HighDistress() As Boolean
            Get
                Return Me.HighDistressField
            End Get
            Set(value As Boolean)
                ' Independent of HighDanger. Both are plain Booleans set separately.
                If (Me.HighDistressField.Equals(value) <> True) Then
                    Me.HighDistressField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(65592))
                End If
            End Set
        End Property

        <DataMemberAttribute()> _
        Public Property HighFever() As System.Nullable(Of Boolean)
            Get
                Return Me.HighFeverField
            End Get
            Set(value As System.Nullable(Of Boolean))
                ' Not derived from T or Z_T. A temperature-like Decimal stored there does not
                ' change this flag.
                If (Me.HighFeverField.Equals(value) <> True) Then
                    Me.HighFeverField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(65617))
                End If
            End Set
        End Property

        ''' <summary>
        ''' Ordinal sorting puts "ID" after "HighFever" and before "InflationAndTroughsEye", because
        ''' 'D' is below 'n'.
        ''' </summary>
        <DataMemberAttribute()> _
        Public Property ID() As Integer
            Get
                Return Me.IDField
            End Get
            Set(value As Integer)
                ' Worked case: a new instance holds 0. Setting 7 fires, 7 again does not, and -7
                ' fires because any different Integer counts as a change.
                If (Me.IDField.Equals(value) <> True) Then
                    Me.IDField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(16913))
                End If
            End Set
        End Property

        <DataMemberAttribute()> _
        Public Property InflationAndTroughsEye() As System.Nullable(Of Boolean)
            Get
                Return Me.InflationAndTroughsEyeField
            End Get
            Set(value As System.Nullable(Of Boolean))
                ' Nullable Boolean following the shared rule. The event fires once per transition.
                If (Me.InflationAndTroughsEyeField.Equals(value) <> True) Then
                    Me.InflationAndTroughsEyeField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(65636))
                End If
            End Set
        End Property

        <DataMemberAttribute()> _
        Public Property ItchingAndBurningEyes() As System.Nullable(Of Boolean)
            Get
                Return Me.ItchingAndBurningEyesField
            End Get
            Set(value As System.Nullable(Of Boolean))
                ' Worked case: stored Nothing, set True gives Equals False, so True is stored and
                ' the event fires.
                If (Me.ItchingAndBurningEyesField.Equals(value) <> True) Then
                    Me.ItchingAndBurningEyesField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(65681))
                End If
            End Set
        End Property

        <DataMemberAttribute()> _
        Public Property LabRequestTime() As System.Nullable(Of Date)
            Get
                Return Me.LabRequestTimeField
            End Get
            Set(value As System.Nullable(Of Date))
                ' A request time with no status member beside it here. Whether a lab request
                ' exists can only be read from whether this is Nothing.
                If (Me.LabRequestTimeField.Equals(value) <> True) Then
                    Me.LabRequestTimeField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(65724))
                End If
            End Set
        End Property

        <DataMemberAttribute()> _
        Public Property LabResponseTime() As System.Nullable(Of Date)
            Get
                Return Me.LabResponseTimeField
            End Get
            Set(value As System.Nullable(Of Date))
                ' Accepts any Date or Nothing, independent of LabRequestTime.
                If (Me.LabResponseTimeField.Equals(value) <> True) Then
                    Me.LabResponseTimeField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(65753))
                End If
            End Set
        End Property

        <DataMemberAttribute()> _
        Public Property Lethargy() As Boolean
            Get
                Return Me.LethargyField
            End Get
            Set(value As Boolean)
                ' A plain Boolean beside the nullable ZLethargy. Setting Lethargy to True leaves
                ' ZLethargy as it was, Nothing included.
                If (Me.LethargyField.Equals(value) <> True) Then
                    Me.LethargyField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(65784))
                End If
            End Set
        End Property

        <DataMemberAttribute()> _
        Public Property MainDisease() As String
            Get
                Return Me.MainDiseaseField
            End Get
            Set(value As String)
                ' Reference comparison. A new string instance with the same text as the stored one
                ' still counts as a change and fires the event.
                If (Object.ReferenceEquals(Me.MainDiseaseField, value) <> True) Then
                    Me.MainDiseaseField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(65801))
                End If
            End Set
        End Property

        <DataMemberAttribute()> _
        Public Property MaternalDisease() As System.Nullable(Of Boolean)
            Get
                Return Me.MaternalDiseaseField
            End Get
            Set(value As System.Nullable(Of Boolean))
                ' Nullable Boolean. Clearing it back to Nothing is announced like any other
                ' change.
                If (Me.MaternalDiseaseField.Equals(value) <> True) Then
                    Me.MaternalDiseaseField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(65824))
                End If
            End Set
        End Property

        <DataMemberAttribute()> _
        Public Property MaternityEmergencyExitTime() As System.Nullable(Of Date)
            Get
                Return Me.MaternityEmergencyExitTimeField
            End Get
            Set(value As System.Nullable(Of Date))
                ' Separate from ExitTime. The two times are stored and announced independently.
                If (Me.MaternityEmergencyExitTimeField.Equals(value) <> True) Then
                    Me.MaternityEmergencyExitTimeField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(65855))
                End If
            End Set
        End Property

        <DataMemberAttribute()> _
        Public Property MedicalHistory() As String
            Get
                Return Me.MedicalHistoryField
            End Get
            Set(value As String)
                ' Free text compared by reference, not by content. A different instance always
                ' replaces the stored one and raises the event.
                If (Object.ReferenceEquals(Me.MedicalHistoryField, value) <> True) Then
                    Me.MedicalHistoryField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(65908))
                End If
            End Set
        End Property

        <DataMemberAttribute()> _
        Public Property MethodOfChildBirthIX() As System.Nullable(Of Byte)
            Get
                Return Me.MethodOfChildBirthIXField
            End Get
            Set(value As System.Nullable(Of Byte))
                ' Byte code. Worked case: 1 to 2 fires, 2 to 2 does not, and 2 to Nothing fires.
                If (Me.MethodOfChildBirthIXField.Equals(value) <> True) Then
                    Me.MethodOfChildBirthIXField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(65937))
                End If
            End Set
        End Property

        <DataMemberAttribute()> _
        Public Property MildEclampsia() As System.Nullable(Of Boolean)
            Get
                Return Me.MildEclampsiaField
            End Get
            Set(value As System.Nullable(Of Boolean))
                ' MildEclampsia, SevereEclampsia and ZEclampsia are three independent flags. All
                ' three can be True together, because nothing here excludes the others.
                If (Me.MildEclampsiaField.Equals(value) <> True) Then
                    Me.MildEclampsiaField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(65978))
                End If
            End Set
        End Property

        <DataMemberAttribute()> _
        Public Property MildVaginalBleeding() As System.Nullable(Of Boolean)
            Get
                Return Me.MildVaginalBleedingField
            End Get
            Set(value As System.Nullable(Of Boolean))
                ' Independent of VaginalBleeding. Setting this flag does not set or clear that
                ' one.
                If (Me.MildVaginalBleedingField.Equals(value) <> True) Then
                    Me.MildVaginalBleedingField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(66005))
                End If
            End Set
        End Property

        <DataMemberAttribute()> _
        Public Property NauseaVomiting() As System.Nullable(Of Boolean)
            Get
                Return Me.NauseaVomitingField
            End Get
            Set(value As System.Nullable(Of Boolean))
                ' Nullable Boolean following the shared rule, with one event for each change of
                ' state.
                If (Me.NauseaVomitingField.Equals(value) <> True) Then
                    Me.NauseaVomitingField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(66044))
                End If
            End Set
        End Property

        <DataMemberAttribute()> _
        Public Property NearChildBirth() As System.Nullable(Of Boolean)
            Get
                Return Me.NearChildBirthField
            End Get
            Set(value As System.Nullable(Of Boolean))
                ' Stored without reference to Pregnant or DurationOfPregnancy. No combination is
                ' rejected.
                If (Me.NearChildBirthField.Equals(value) <> True) Then
                    Me.NearChildBirthField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(66073))
                End If
            End Set
        End Property

        <DataMemberAttribute()> _
        Public Property OcularDischargeAndRedEyes() As System.Nullable(Of Boolean)
            Get
                Return Me.OcularDischargeAndRedEyesField
            End Get
            Set(value As System.Nullable(Of Boolean))
                ' Worked case: False to True fires, and True to True does not.
                If (Me.OcularDischargeAndRedEyesField.Equals(value) <> True) Then
                    Me.OcularDischargeAndRedEyesField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(66102))
                End If
            End Set
        End Property

        ''' <summary>
        ''' No DataMember sets Order, so the data contract serializer writes members in ordinal
        ''' order of their names. Upper-case letters sort before lower-case ones. "PR" therefore
        ''' comes before "PhysiologicalChildBirthCertificatesIX", because 'R' (0x52) is below 'h'
        ''' (0x68). Renaming a property changes both its element name and its position in the
        ''' serialized output.
        ''' </summary>
        <DataMemberAttribute()> _
        Public Property PR() As System.Nullable(Of Decimal)
            Get
                Return Me.PRField
            End Get
            Set(value As System.Nullable(Of Decimal))
                ' Worked case: stored 72, set 72.0 compares numerically equal, so there is no
                ' event and 72 is kept. Setting 73 fires the event.
                If (Me.PRField.Equals(value) <> True) Then
                    Me.PRField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(42871))
                End If
            End Set
        End Property

        <DataMemberAttribute()> _
        Public Property PhysiologicalChildBirthCertificatesIX() As System.Nullable(Of Byte)
            Get
                Return Me.PhysiologicalChildBirthCertificatesIXField
            End Get
            Set(value As System.Nullable(Of Byte))
                ' A Byte code, despite the plural in its name. It holds one value from 0 to 255,
                ' or Nothing.
                If (Me.PhysiologicalChildBirthCertificatesIXField.Equals(value) <> True) Then
                    Me.PhysiologicalChildBirthCertificatesIXField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(66153))
                End If
            End Set
        End Property

        <DataMemberAttribute()> _
        Public Property PractitionerComment() As String
            Get
                Return Me.PractitionerCommentField
            End Get
            Set(value As String)
                ' Reference comparison. Assigning Nothing over stored text fires the event, and
                ' assigning Nothing over Nothing does not.
                If (Object.ReferenceEquals(Me.PractitionerCommentField, value) <> True) Then
                    Me.PractitionerCommentField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(66228))
                End If
            End Set
        End Property

        ''' <summary>
        ''' Pregnant is a plain Boolean, while the pregnancy detail members are nullable, and
        ''' nothing here ties them together. Setting Pregnant to False leaves DurationOfPregnancy,
        ''' the counts and the childbirth fields exactly as they were.
        ''' </summary>
        <DataMemberAttribute()> _
        Public Property Pregnant() As Boolean
            Get
                Return Me.PregnantField
            End Get
            Set(value As Boolean)
                ' Worked case: on a new instance, setting True fires, and setting False after that
                ' fires again. Setting False a second time fires nothing.
                If (Me.PregnantField.Equals(value) <> True) Then
                    Me.PregnantField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(66267))
                End If
            End Set
        End Property

        <DataMemberAttribute()> _
        Public Property PreviousCauseOfCesareanIX() As System.Nullable(Of Byte)
            Get
                Return Me.PreviousCauseOfCesareanIXField
            End Get
            Set(value As System.Nullable(Of Byte))
                ' Separate from CauseOfCesareanIX. Each Byte code is stored on its own.
                If (Me.PreviousCauseOfCesareanIXField.Equals(value) <> True) Then
                    Me.PreviousCauseOfCesareanIXField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(66284))
                End If
            End Set
        End Property

        <DataMemberAttribute()> _
        Public Property RR() As System.Nullable(Of Decimal)
            Get
                Return Me.RRField
            End Get
            Set(value As System.Nullable(Of Decimal))
                ' Decimal compared numerically. 18 and 18.00 count as equal, and the first scale
                ' written stays stored.
                If (Me.RRField.Equals(value) <> True) Then
                    Me.RRField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(66335))
                End If
            End Set
        End Property

        <DataMemberAttribute()> _
        Public Property ReferDate() As System.Nullable(Of Date)
            Get
                Return Me.ReferDateField
            End Get
            Set(value As System.Nullable(Of Date))
                ' A Date value includes the time. 00:00:00 and 00:00:01 on the same day differ, so
                ' the event fires.
                If (Me.ReferDateField.Equals(value) <> True) Then
                    Me.ReferDateField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(66340))
                End If
            End Set
        End Property

        <DataMemberAttribute()> _
        Public Property ReferToIX() As System.Nullable(Of Byte)
            Get
                Return Me.ReferToIXField
            End Get
            Set(value As System.Nullable(Of Byte))
                ' Byte only. A code above 255 cannot be held here, unlike ReferTypeIS.
                If (Me.ReferToIXField.Equals(value) <> True) Then
                    Me.ReferToIXField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(66359))
                End If
            End Set
        End Property

        <DataMemberAttribute()> _
        Public Property ReferTypeIS() As System.Nullable(Of Integer)
            Get
                Return Me.ReferTypeISField
            End Get
            Set(value As System.Nullable(Of Integer))
                ' Nullable Integer. Worked case: Nothing to 0 fires, 0 to 0 does not, and 0 to 300
                ' fires.
                If (Me.ReferTypeISField.Equals(value) <> True) Then
                    Me.ReferTypeISField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(66378))
                End If
            End Set
        End Property

        ''' <summary>
        ''' The whole ResultObject is exchanged as this one member. Which of its contents travel is
        ''' decided by its own contract, not by this class.
        ''' </summary>
        <DataMemberAttribute()> _
        Public Property ResObject() As ResultObject
            Get
                ' Returns the shared instance. Changes a caller makes to its members are visible
                ' through this property and are serialized with the record.
                Return Me.ResObjectField
            End Get
            Set(value As ResultObject)
                ' Compared by reference: assigning a different instance raises the event even when
                ' its contents match. Changing members on the instance already stored raises
                ' nothing from this object.
                If (Object.ReferenceEquals(Me.ResObjectField, value) <> True) Then
                    Me.ResObjectField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(61177))
                End If
            End Set
        End Property

        <DataMemberAttribute()> _
        Public Property RespireDistress() As Boolean
            Get
                Return Me.RespireDistressField
            End Get
            Set(value As Boolean)
                ' Plain Boolean. An absent element leaves False on deserialization, and the setter
                ' is not invoked for it.
                If (Me.RespireDistressField.Equals(value) <> True) Then
                    Me.RespireDistressField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(66401))
                End If
            End Set
        End Property

        <DataMemberAttribute()> _
        Public Property ResultTime() As System.Nullable(Of Date)
            Get
                Return Me.ResultTimeField
            End Get
            Set(value As System.Nullable(Of Date))
                ' Any Date or Nothing is accepted. No comparison is made against the request and
                ' response times.
                If (Me.ResultTimeField.Equals(value) <> True) Then
                    Me.ResultTimeField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(66432))
                End If
            End Set
        End Property

        <DataMemberAttribute()> _
        Public Property RuptureOfTheEyelid() As System.Nullable(Of Boolean)
            Get
                Return Me.RuptureOfTheEyelidField
            End Get
            Set(value As System.Nullable(Of Boolean))
                ' Nullable Boolean. Worked case: Nothing to False fires, because False is a
                ' recorded value.
                If (Me.RuptureOfTheEyelidField.Equals(value) <> True) Then
                    Me.RuptureOfTheEyelidField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(66453))
                End If
            End Set
        End Property

        <DataMemberAttribute()> _
        Public Property ServiceCountIS() As System.Nullable(Of Byte)
            Get
                Return Me.ServiceCountISField
            End Get
            Set(value As System.Nullable(Of Byte))
                ' A count held in a Byte, so 255 is the highest value it can store. A conversion
                ' to Byte of a larger count fails before this setter runs.
                If (Me.ServiceCountISField.Equals(value) <> True) Then
                    Me.ServiceCountISField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(66490))
                End If
            End Set
        End Property

        <DataMemberAttribute()> _
        Public Property SevereEclampsia() As System.Nullable(Of Boolean)
            Get
                Return Me.SevereEclampsiaField
            End Get
            Set(value As System.Nullable(Of Boolean))
                ' Independent of MildEclampsia. Setting this flag leaves the other as it was.
                If (Me.SevereEclampsiaField.Equals(value) <> True) Then
                    Me.SevereEclampsiaField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(66519))
                End If
            End Set
        End Property

        <DataMemberAttribute()> _
        Public Property SevereLossOfVision() As System.Nullable(Of Boolean)
            Get
                Return Me.SevereLossOfVisionField
            End Get
            Set(value As System.Nullable(Of Boolean))
                ' Follows the shared nullable Boolean rule, with one event per change of state.
                If (Me.SevereLossOfVisionField.Equals(value) <> True) Then
                    Me.SevereLossOfVisionField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(66550))
                End If
            End Set
        End Property

        <DataMemberAttribute()> _
        Public Property SeverePain() As System.Nullable(Of Boolean)
            Get
                Return Me.SeverePainField
            End Get
            Set(value As System.Nullable(Of Boolean))
                ' Worked case: True to Nothing fires, and Nothing to Nothing does not.
                If (Me.SeverePainField.Equals(value) <> True) Then
                    Me.SeverePainField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(66587))
                End If
            End Set
        End Property

        <DataMemberAttribute()> _
        Public Property Shock() As Boolean
            Get
                Return Me.ShockField
            End Get
            Set(value As Boolean)
                ' Plain Boolean. Setting True twice raises the event only the first time.
                If (Me.ShockField.Equals(value) <> True) Then
                    Me.ShockField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(66608))
                End If
            End Set
        End Property

        <DataMemberAttribute()> _
        Public Property Sianosis() As Boolean
            Get
                Return Me.SianosisField
            End Get
            Set(value As Boolean)
                ' The name is kept as spelled, and the element name on the wire matches it
                ' exactly.
                If (Me.SianosisField.Equals(value) <> True) Then
                    Me.SianosisField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(66619))
                End If
            End Set
        End Property

        <DataMemberAttribute()> _
        Public Property Spo2() As System.Nullable(Of Decimal)
            Get
                Return Me.Spo2Field
            End Get
            Set(value As System.Nullable(Of Decimal))
                ' No bounds. A value such as 150 is stored and announced like any other change.
                If (Me.Spo2Field.Equals(value) <> True) Then
                    Me.Spo2Field = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(66636))
                End If
            End Set
        End Property

        <DataMemberAttribute()> _
        Public Property StateOfAlertIS() As System.Nullable(Of Byte)
            Get
                Return Me.StateOfAlertISField
            End Get
            Set(value As System.Nullable(Of Byte))
                ' Byte code. Worked case: Nothing to 0 fires, because 0 is a stored value.
                If (Me.StateOfAlertISField.Equals(value) <> True) Then
                    Me.StateOfAlertISField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(66645))
                End If
            End Set
        End Property

        <DataMemberAttribute()> _
        Public Property SwollenEyelids() As System.Nullable(Of Boolean)
            Get
                Return Me.SwollenEyelidsField
            End Get
            Set(value As System.Nullable(Of Boolean))
                ' Nullable Boolean. The event fires for each transition among Nothing, False and
                ' True.
                If (Me.SwollenEyelidsField.Equals(value) <> True) Then
                    Me.SwollenEyelidsField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(66674))
                End If
            End Set
        End Property

        ''' <summary>
        ''' Ordinal sorting places a name before any longer name it is a prefix of, so "T" is
        ''' written before "TearingEyes". The property name is also the element name on the wire, so
        ''' renaming it changes the contract.
        ''' </summary>
        <DataMemberAttribute()> _
        Public Property T() As System.Nullable(Of Decimal)
            Get
                Return Me.TField
            End Get
            Set(value As System.Nullable(Of Decimal))
                ' Decimal compared numerically. Worked case: 37.0 stored, set 37 gives no event,
                ' and 37.0 is kept.
                If (Me.TField.Equals(value) <> True) Then
                    Me.TField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(16835))
                End If
            End Set
        End Property

        <DataMemberAttribute()> _
        Public Property TearingEyes() As System.Nullable(Of Boolean)
            Get
                Return Me.TearingEyesField
            End Get
            Set(value As System.Nullable(Of Boolean))
                ' Follows the shared nullable Boolean rule.
                If (Me.TearingEyesField.Equals(value) <> True) Then
                    Me.TearingEyesField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(66703))
                End If
            End Set
        End Property

        <DataMemberAttribute()> _
        Public Property TetanicContraction() As System.Nullable(Of Boolean)
            Get
                Return Me.TetanicContractionField
            End Get
            Set(value As System.Nullable(Of Boolean))
                ' Independent of UterineContractions and UterineContractions2. Each flag is set on
                ' its own.
                If (Me.TetanicContractionField.Equals(value) <> True) Then
                    Me.TetanicContractionField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(66726))
                End If
            End Set
        End Property

        ''' <summary>
        ''' The underscores are kept in the element name, so the service's element must be
        ''' Time_Of_Specialist_Doctor exactly.
        ''' </summary>
        <DataMemberAttribute()> _
        Public Property Time_Of_Specialist_Doctor() As System.Nullable(Of Date)
            Get
                Return Me.Time_Of_Specialist_DoctorField
            End Get
            Set(value As System.Nullable(Of Date))
                ' Any Date or Nothing. Same-tick values with a different Kind count as unchanged,
                ' and the stored Kind is kept.
                If (Me.Time_Of_Specialist_DoctorField.Equals(value) <> True) Then
                    Me.Time_Of_Specialist_DoctorField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(66763))
                End If
            End Set
        End Property

        <DataMemberAttribute()> _
        Public Property Trauma() As System.Nullable(Of Boolean)
            Get
                Return Me.TraumaField
            End Get
            Set(value As System.Nullable(Of Boolean))
                ' Trauma, BluntTrauma, TraumaPenetratingEye and AnyHistoryOfTraumaSymptoms are
                ' separate flags. No one of them is derived from another.
                If (Me.TraumaField.Equals(value) <> True) Then
                    Me.TraumaField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(66814))
                End If
            End Set
        End Property

        <DataMemberAttribute()> _
        Public Property TraumaPenetratingEye() As System.Nullable(Of Boolean)
            Get
                Return Me.TraumaPenetratingEyeField
            End Get
            Set(value As System.Nullable(Of Boolean))
                ' Worked case: Nothing to True fires, and True to True does not.
                If (Me.TraumaPenetratingEyeField.Equals(value) <> True) Then
                    Me.TraumaPenetratingEyeField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(66827))
                End If
            End Set
        End Property

        <DataMemberAttribute()> _
        Public Property TriageLevelIS() As System.Nullable(Of Byte)
            Get
                Return Me.TriageLevelISField
            End Get
            Set(value As System.Nullable(Of Byte))
                ' A Nullable Byte. The stored value is the raw code as given, with no mapping or
                ' validation in this class.
                If (Me.TriageLevelISField.Equals(value) <> True) Then
                    Me.TriageLevelISField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(66868))
                End If
            End Set
        End Property

        <DataMemberAttribute()> _
        Public Property TriageSystemCode() As String
            Get
                Return Me.TriageSystemCodeField
            End Get
            Set(value As String)
                ' Reference comparison. The same string instance assigned again raises nothing,
                ' while a new instance with equal text raises the event.
                If (Object.ReferenceEquals(Me.TriageSystemCodeField, value) <> True) Then
                    Me.TriageSystemCodeField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(66895))
                End If
            End Set
        End Property

        <DataMemberAttribute()> _
        Public Property TriageTimeByNurse() As System.Nullable(Of Date)
            Get
                Return Me.TriageTimeByNurseField
            End Get
            Set(value As System.Nullable(Of Date))
                ' Follows the Date rule used by every time member here.
                If (Me.TriageTimeByNurseField.Equals(value) <> True) Then
                    Me.TriageTimeByNurseField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(66928))
                End If
            End Set
        End Property

        <DataMemberAttribute()> _
        Public Property TypeOfChildBirthIS() As System.Nullable(Of Byte)
            Get
                Return Me.TypeOfChildBirthISField
            End Get
            Set(value As System.Nullable(Of Byte))
                ' Byte code. Worked case: 2 to 3 fires, and 3 to 3 does not.
                If (Me.TypeOfChildBirthISField.Equals(value) <> True) Then
                    Me.TypeOfChildBirthISField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(66963))
                End If
            End Set
        End Property

        <DataMemberAttribute()> _
        Public Property TypeOfDatePregnancyIS() As System.Nullable(Of Byte)
            Get
                Return Me.TypeOfDatePregnancyISField
            End Get
            Set(value As System.Nullable(Of Byte))
                ' Nullable Byte stored as given. Nothing and 0 are distinct values.
                If (Me.TypeOfDatePregnancyISField.Equals(value) <> True) Then
                    Me.TypeOfDatePregnancyISField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(67000))
                End If
            End Set
        End Property

        <DataMemberAttribute()> _
        Public Property TypeOfPreviousChildBirthIS() As System.Nullable(Of Byte)
            Get
                Return Me.TypeOfPreviousChildBirthISField
            End Get
            Set(value As System.Nullable(Of Byte))
                ' Separate from TypeOfChildBirthIS. Neither is kept in step with the other.
                If (Me.TypeOfPreviousChildBirthISField.Equals(value) <> True) Then
                    Me.TypeOfPreviousChildBirthISField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(67043))
                End If
            End Set
        End Property

        <DataMemberAttribute()> _
        Public Property UmbilicalCordProlapse() As System.Nullable(Of Boolean)
            Get
                Return Me.UmbilicalCordProlapseField
            End Get
            Set(value As System.Nullable(Of Boolean))
                ' Nullable Boolean, with one event per change of state.
                If (Me.UmbilicalCordProlapseField.Equals(value) <> True) Then
                    Me.UmbilicalCordProlapseField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(67096))
                End If
            End Set
        End Property

        <DataMemberAttribute()> _
        Public Property UnderlyingAbnormality() As System.Nullable(Of Boolean)
            Get
                Return Me.UnderlyingAbnormalityField
            End Get
            Set(value As System.Nullable(Of Boolean))
                ' Worked case: False to Nothing fires, because Nothing is a distinct state.
                If (Me.UnderlyingAbnormalityField.Equals(value) <> True) Then
                    Me.UnderlyingAbnormalityField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(67139))
                End If
            End Set
        End Property

        <DataMemberAttribute()> _
        Public Property UterineContractions() As System.Nullable(Of Boolean)
            Get
                Return Me.UterineContractionsField
            End Get
            Set(value As System.Nullable(Of Boolean))
                ' UterineContractions and UterineContractions2 are separate members. Setting one
                ' leaves the other as it was.
                If (Me.UterineContractionsField.Equals(value) <> True) Then
                    Me.UterineContractionsField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(67182))
                End If
            End Set
        End Property

        <DataMemberAttribute()> _
        Public Property UterineContractions2() As System.Nullable(Of Boolean)
            Get
                Return Me.UterineContractions2Field
            End Get
            Set(value As System.Nullable(Of Boolean))
                ' Follows the shared nullable Boolean rule.
                If (Me.UterineContractions2Field.Equals(value) <> True) Then
                    Me.UterineContractions2Field = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(67221))
                End If
            End Set
        End Property

        <DataMemberAttribute()> _
        Public Property VaginalBleeding() As System.Nullable(Of Boolean)
            Get
                Return Me.VaginalBleedingField
            End Get
            Set(value As System.Nullable(Of Boolean))
                ' Independent of MildVaginalBleeding. Both flags can hold any of the three states
                ' at once.
                If (Me.VaginalBleedingField.Equals(value) <> True) Then
                    Me.VaginalBleedingField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(67262))
                End If
            End Set
        End Property

        <DataMemberAttribute()> _
        Public Property WeldingHistory() As System.Nullable(Of Boolean)
            Get
                Return Me.WeldingHistoryField
            End Get
            Set(value As System.Nullable(Of Boolean))
                ' Worked case: Nothing to False fires, and False to False does not.
                If (Me.WeldingHistoryField.Equals(value) <> True) Then
                    Me.WeldingHistoryField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(67293))
                End If
            End Set
        End Property

        ''' <summary>
        ''' Under the same ordinal rule, "ZEclampsia" and "ZLethargy" sort before "Z_BP1", because
        ''' 'E' (0x45) and 'L' (0x4C) are below '_' (0x5F).
        ''' </summary>
        <DataMemberAttribute()> _
        Public Property ZEclampsia() As System.Nullable(Of Boolean)
            Get
                Return Me.ZEclampsiaField
            End Get
            Set(value As System.Nullable(Of Boolean))
                ' Separate from MildEclampsia and SevereEclampsia, and set and announced on its
                ' own.
                If (Me.ZEclampsiaField.Equals(value) <> True) Then
                    Me.ZEclampsiaField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(67322))
                End If
            End Set
        End Property

        <DataMemberAttribute()> _
        Public Property ZLethargy() As System.Nullable(Of Boolean)
            Get
                Return Me.ZLethargyField
            End Get
            Set(value As System.Nullable(Of Boolean))
                ' Nullable, unlike the plain Boolean Lethargy. This member can record Nothing,
                ' where Lethargy cannot.
                If (Me.ZLethargyField.Equals(value) <> True) Then
                    Me.ZLethargyField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(67343))
                End If
            End Set
        End Property

        <DataMemberAttribute()> _
        Public Property Z_BP1() As System.Nullable(Of Decimal)
            Get
                Return Me.Z_BP1Field
            End Get
            Set(value As System.Nullable(Of Decimal))
                ' Separate from BP. Worked case: stored 120, set 120.0 gives no event, and set 121
                ' fires.
                If (Me.Z_BP1Field.Equals(value) <> True) Then
                    Me.Z_BP1Field = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(67362))
                End If
            End Set
        End Property

        <DataMemberAttribute()> _
        Public Property Z_BP2() As System.Nullable(Of Decimal)
            Get
                Return Me.Z_BP2Field
            End Get
            Set(value As System.Nullable(Of Decimal))
                ' Independent of BP2 and Z_BP1. No code here keeps them in step.
                If (Me.Z_BP2Field.Equals(value) <> True) Then
                    Me.Z_BP2Field = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(67373))
                End If
            End Set
        End Property

        <DataMemberAttribute()> _
        Public Property Z_FHR() As System.Nullable(Of Decimal)
            Get
                Return Me.Z_FHRField
            End Get
            Set(value As System.Nullable(Of Decimal))
                ' A Decimal, unlike the Boolean FetalHeartRate and HeartbeatFetus members. Any
                ' Decimal value or Nothing is accepted.
                If (Me.Z_FHRField.Equals(value) <> True) Then
                    Me.Z_FHRField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(67384))
                End If
            End Set
        End Property

        <DataMemberAttribute()> _
        Public Property Z_PR() As System.Nullable(Of Decimal)
            Get
                Return Me.Z_PRField
            End Get
            Set(value As System.Nullable(Of Decimal))
                ' Separate from PR. A value written here does not appear in PR.
                If (Me.Z_PRField.Equals(value) <> True) Then
                    Me.Z_PRField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(67395))
                End If
            End Set
        End Property

        <DataMemberAttribute()> _
        Public Property Z_RR() As System.Nullable(Of Decimal)
            Get
                Return Me.Z_RRField
            End Get
            Set(value As System.Nullable(Of Decimal))
                ' Separate from RR. Numeric comparison means 20 and 20.0 count as the same value.
                If (Me.Z_RRField.Equals(value) <> True) Then
                    Me.Z_RRField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(67404))
                End If
            End Set
        End Property

        <DataMemberAttribute()> _
        Public Property Z_T() As System.Nullable(Of Decimal)
            Get
                Return Me.Z_TField
            End Get
            Set(value As System.Nullable(Of Decimal))
                ' Separate from T. Worked case: Nothing to 36.5 fires, and 36.5 to 36.50 does not,
                ' so 36.5 is kept.
                If (Me.Z_TField.Equals(value) <> True) Then
                    Me.Z_TField = value
                    Me.RaisePropertyChanged(A.ced4c1d0a5fefefbf80235bee6ece06ab.cefad5e8fcf61bf13bb916ea6c4235b07(67413))
                End If
            End Set
        End Property

        ''' <summary>
        ''' Handlers attached here are invoked in the order they were added. They run on whichever
        ''' thread performs the assignment.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Protected, so a derived class can announce its own members through the same event.
        ''' RaiseEvent does nothing when no handler is attached, so setting properties on an
        ''' unobserved instance, such as one being deserialized, is harmless.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' The property name travels as PropertyName in the event arguments. That is the only
            ' way a listener can tell which member changed, because the same event serves every
            ' property.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

End Namespace
