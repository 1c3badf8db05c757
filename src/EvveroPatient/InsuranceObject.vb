' Holds one insurance record tied to a patient, insurer, contract and billing account, in a form
' that data contract serialization can send and binding code can watch. Every property setter
' compares the incoming value with its backing field. Only on a change does it store the value and
' then call RaisePropertyChanged, so listeners get one notification for each real change.
' ExtensionData keeps members the contract does not know about, so they are not lost when an
' instance is read and then written again.
Option Strict Off
Option Explicit On

Imports System.Runtime.Serialization
Imports System

Namespace Brirezo.EvveroPatient
    
    ''' <summary>
    ''' The contract namespace and name set the XML identity that DataContractSerializer matches on.
    ''' Changing either stops this type from pairing with payloads that use the current identity.
    ''' </summary>
    <System.Runtime.Serialization.DataContractAttribute(Namespace:="http://schemas.datacontract.org/2004/07/Business", Name:="InsuranceObject"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")>  _
    Public Class InsuranceObject
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' NonSerialized keeps extension data out of formatter serialization under
        ''' SerializableAttribute. Data contract serialization reaches it through
        ''' IExtensibleDataObject instead.
        ''' </summary>
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' OptionalField lets formatter deserialization accept a stream that lacks this field,
        ''' which then stays at its default of 0.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private BillingAccIDField As Long
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private DueDateField As Date
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ExpiredDateField As Date
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private InsuranceContractIDField As Long
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private InsuranceNoField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private InsuranceSNField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private InsurerIDField As Long
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private InsurerNameField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private PatientIDField As Long
        
        ''' <summary>
        ''' Stored as a Byte, so only values 0 through 255 fit. Assigning a wider value under Option
        ''' Strict Off converts it at run time and throws OverflowException if it is out of range.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private StatusIXField As Byte
        
        ''' <summary>
        ''' When there are no subscribers, RaiseEvent does nothing, so setters are harmless on an
        ''' instance nobody is watching.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' On read, the serializer places unrecognized elements here and writes them back out on
        ''' the next write. Clearing it drops them.
        ''' </summary>
        Public Property ExtensionData() As Global.System.Runtime.Serialization.ExtensionDataObject Implements Global.System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        <Global.System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property BillingAccID() As Long
            Get
                Return Me.BillingAccIDField
            End Get
            Set
                ' Long.Equals compares values, so assigning 5 over an existing 5 stores nothing
                ' and raises no event.
                If (Me.BillingAccIDField.Equals(value) <> true) Then
                    Me.BillingAccIDField = value
                    ' The field is assigned before the event is raised, so a handler that reads
                    ' BillingAccID already sees the new value.
                    Me.RaisePropertyChanged("BillingAccID")
                End If
            End Set
        End Property
        
        <Global.System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property DueDate() As Date
            Get
                Return Me.DueDateField
            End Get
            Set
                ' DateTime.Equals compares only ticks and ignores Kind. Setting the same instant
                ' with a different Kind therefore neither stores the new value nor notifies.
                If (Me.DueDateField.Equals(value) <> true) Then
                    Me.DueDateField = value
                    Me.RaisePropertyChanged("DueDate")
                End If
            End Set
        End Property
        
        <Global.System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property ExpiredDate() As Date
            Get
                Return Me.ExpiredDateField
            End Get
            Set
                If (Me.ExpiredDateField.Equals(value) <> true) Then
                    Me.ExpiredDateField = value
                    Me.RaisePropertyChanged("ExpiredDate")
                End If
            End Set
        End Property
        
        <Global.System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property InsuranceContractID() As Long
            Get
                Return Me.InsuranceContractIDField
            End Get
            Set
                If (Me.InsuranceContractIDField.Equals(value) <> true) Then
                    Me.InsuranceContractIDField = value
                    Me.RaisePropertyChanged("InsuranceContractID")
                End If
            End Set
        End Property
        
        <Global.System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property InsuranceNo() As String
            Get
                Return Me.InsuranceNoField
            End Get
            Set
                ' ReferenceEquals compares instances, not text. Two separately built strings that
                ' both read "A12" count as different, so the value is stored and the event fires
                ' even though the text is unchanged. Nothing over Nothing fires nothing.
                If (Object.ReferenceEquals(Me.InsuranceNoField, value) <> true) Then
                    Me.InsuranceNoField = value
                    Me.RaisePropertyChanged("InsuranceNo")
                End If
            End Set
        End Property
        
        <Global.System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property InsuranceSN() As String
            Get
                Return Me.InsuranceSNField
            End Get
            Set
                If (Object.ReferenceEquals(Me.InsuranceSNField, value) <> true) Then
                    Me.InsuranceSNField = value
                    Me.RaisePropertyChanged("InsuranceSN")
                End If
            End Set
        End Property
        
        <Global.System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property InsurerID() As Long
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
        
        <Global.System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property InsurerName() As String
            Get
                Return Me.InsurerNameField
            End Get
            Set
                ' Same instance check as InsuranceNo: assigning the identical string object is
                ' ignored, while equal text from another object is not.
                If (Object.ReferenceEquals(Me.InsurerNameField, value) <> true) Then
                    Me.InsurerNameField = value
                    Me.RaisePropertyChanged("InsurerName")
                End If
            End Set
        End Property
        
        <Global.System.Runtime.Serialization.DataMemberAttribute()>  _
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
        
        <Global.System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property StatusIX() As Byte
            Get
                Return Me.StatusIXField
            End Get
            Set
                ' Byte.Equals compares values, so re-assigning the current status is silent.
                If (Me.StatusIXField.Equals(value) <> true) Then
                    Me.StatusIXField = value
                    Me.RaisePropertyChanged("StatusIX")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Protected so derived types can notify for their own members. The name passed must match
        ''' a property name exactly, or bindings listening for that property will not refresh.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
End Namespace
