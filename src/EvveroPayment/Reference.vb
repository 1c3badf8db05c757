' Defines the data contracts exchanged with the payment service: a list wrapper that holds patient
' payment entries plus a status object, and the entry type carrying an encounter id, names, an
' invoice amount, a patient id and its own status. Each class maps to a contract name in the
' Business schema namespace so the data contract serializer matches the service's XML. Members the
' service sends that these classes do not declare are kept in ExtensionData and written back on
' the next send. Every data member setter follows one pattern: compare the new value with the
' stored one, store it, then raise PropertyChanged with the property's name.
Option Strict On
Option Explicit On


Namespace Brirezo.EvveroPayment
    
    ''' <summary>
    ''' The contract Name and Namespace must match the service's exactly; changing either makes the
    ''' serializer skip the incoming element and leave the properties at their defaults.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="PaymentPatientListObject", [Namespace]:="http://schemas.datacontract.org/2004/07/Business"),  _
     System.SerializableAttribute()>  _
    Public Class PaymentPatientListObject
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' NonSerialized keeps extension data out of binary serialization under the Serializable
        ''' attribute; the data contract serializer reaches it through the IExtensibleDataObject
        ''' property instead.
        ''' </summary>
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' OptionalField lets a binary stream that lacks this field still deserialize, leaving the
        ''' field Nothing.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ListEncountersPatientField() As Brirezo.EvveroPayment.PaymentPatientObject
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ResObjectField As Brirezo.EvveroPayment.ResultObject
        
        ''' <summary>
        ''' Hidden from property grids and designers, since it holds raw unknown members and not
        ''' user data.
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
        ''' DataMember sits on the property, so deserialization assigns through this setter.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property ListEncountersPatient() As Brirezo.EvveroPayment.PaymentPatientObject()
            Get
                Return Me.ListEncountersPatientField
            End Get
            Set
                ' The comparison is by reference: assigning a different array with identical
                ' contents still raises the event, while changing elements inside the current
                ' array raises nothing.
                If (Object.ReferenceEquals(Me.ListEncountersPatientField, value) <> true) Then
                    Me.ListEncountersPatientField = value
                    Me.RaisePropertyChanged("ListEncountersPatient")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property ResObject() As Brirezo.EvveroPayment.ResultObject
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
        
        ''' <summary>
        ''' VB declares a hidden backing field named PropertyChangedEvent for this event, which
        ''' RaisePropertyChanged reads directly.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' The delegate is copied to a local first so that a handler removed on another thread
            ' between the null check and the call cannot leave a null delegate being invoked.
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    '''<summary>
    '''Result Object
    '''</summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="ResultObject", [Namespace]:="http://schemas.datacontract.org/2004/07/Business"),  _
     System.SerializableAttribute()>  _
    Public Class ResultObject
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Same extension-data arrangement as the list wrapper: excluded from binary serialization
        ''' and round-tripped by the data contract serializer through ExtensionData.
        ''' </summary>
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' An Integer cannot be Nothing, so when the message omits ResultID it reads as 0, and a
        ''' missing id cannot be told apart from a sent 0.
        ''' </summary>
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
                ' Value comparison: setting ResultID to 5 when it is already 5 raises nothing,
                ' while changing it from 5 to 6 stores the value and raises the event once.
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
                ' Strings are compared by reference, not by content, so assigning an equal text
                ' held in a different string instance still stores it and raises the event.
                If (Object.ReferenceEquals(Me.ResultMessageField, value) <> true) Then
                    Me.ResultMessageField = value
                    Me.RaisePropertyChanged("ResultMessage")
                End If
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    ''' <summary>
    ''' Same contract namespace as the other two classes; the Name must match the element type the
    ''' service uses inside ListEncountersPatient.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="PaymentPatientObject", [Namespace]:="http://schemas.datacontract.org/2004/07/Business"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class PaymentPatientObject
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' EncounterID is numeric while PatientID is a string, so code matching these entries
        ''' against patient-service results may need to convert ids.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private EncounterIDField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private FirstNameField As String
        
        ''' <summary>
        ''' The invoice amount is a binary floating-point Double, so amounts such as 0.1 are stored
        ''' approximately; round them when showing or comparing totals.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private InvoiceField As Double
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private LastNameField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private PatientIDField As String
        
        ''' <summary>
        ''' Each entry carries its own status object, separate from the ResObject on the list
        ''' wrapper, so a caller can check the outcome per entry as well as for the whole list.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ResObjectField As Brirezo.EvveroPayment.ResultObject
        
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
        Public Property EncounterID() As Integer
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
        Public Property Invoice() As Double
            Get
                Return Me.InvoiceField
            End Get
            Set
                ' Double.Equals treats NaN as equal to itself and 0.0 as equal to -0.0, so
                ' assigning NaN twice raises the event only the first time, and switching between
                ' 0.0 and -0.0 raises nothing and keeps the old sign.
                If (Me.InvoiceField.Equals(value) <> true) Then
                    Me.InvoiceField = value
                    Me.RaisePropertyChanged("Invoice")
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
        Public Property PatientID() As String
            Get
                Return Me.PatientIDField
            End Get
            Set
                ' Reference comparison as for the name fields: an equal id string held in a new
                ' instance still raises the event.
                If (Object.ReferenceEquals(Me.PatientIDField, value) <> true) Then
                    Me.PatientIDField = value
                    Me.RaisePropertyChanged("PatientID")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property ResObject() As Brirezo.EvveroPayment.ResultObject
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
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Protected, so a derived class can raise notifications for properties it adds, using the
        ''' same copy-then-invoke guard against a handler vanishing between the check and the call.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
End Namespace
