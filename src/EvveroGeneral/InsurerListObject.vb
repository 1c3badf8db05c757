' A serializable data contract that carries an array of InsurerObject together with one
' ResultObject, and raises PropertyChanged when either reference is replaced. Elements of incoming
' data that match no member are kept in ExtensionData, so they are written back out if the object
' is serialized again. Both setters compare by reference: assigning the same array instance raises
' nothing, while a different array with equal contents does.
Option Strict On
Option Explicit On

Imports System.Runtime.Serialization

Namespace Brirezo.EvveroGeneral
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Serializable(),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://schemas.datacontract.org/2004/07/Business", Name:="InsurerListObject")>  _
    Public Class InsurerListObject
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' NonSerialized keeps extension data out of binary serialization; the data contract
        ''' serializer fills it through IExtensibleDataObject instead.
        ''' </summary>
        <System.NonSerialized()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' OptionalField lets binary payloads that lack this field still deserialize, leaving it
        ''' Nothing.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ListInsurerObjectField() As InsurerObject
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ResObjectField As ResultObject
        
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
        Public Property ListInsurerObject() As InsurerObject()
            Get
                Return Me.ListInsurerObjectField
            End Get
            Set
                ' Changing elements inside the current array in place never reaches this setter,
                ' so no event is raised for such edits.
                If (Object.ReferenceEquals(Me.ListInsurerObjectField, value) <> true) Then
                    Me.ListInsurerObjectField = value
                    Me.RaisePropertyChanged("ListInsurerObject")
                End If
            End Set
        End Property
        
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
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' The string must match the property name exactly; renaming a property without updating
        ''' its literal leaves bound listeners watching a name that never fires.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
End Namespace
