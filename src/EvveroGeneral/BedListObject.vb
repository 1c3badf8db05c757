' Carries an array of BedsObject values together with a ResultObject as one data contract, so both
' cross a service boundary in a single message. Each property wraps a private field, and the
' setters go through RaisePropertyChanged so bound listeners learn when a value is replaced.
' ExtensionData keeps members the contract does not define, so a DataContractSerializer round trip
' returns them unchanged.
Imports System.Runtime.Serialization
Imports System.CodeDom.Compiler

Imports Brirezo.EvveroGeneral

Namespace Brirezo.EvveroGeneral
    '''<summary>
    '''<para>DTO Class to handle Bed list objects.</para>
    '''</summary>
    <System.Serializable()> _
    <GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")> _
    <DataContractAttribute([Namespace]:="http://schemas.datacontract.org/2004/07/Business", Name:="BedListObject")> _
    <DebuggerStepThrough()> _
    Public Class BedListObject
        Inherits Object
        Implements IExtensibleDataObject, ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' The data contract serializer fills this with unrecognised members. NonSerialized keeps
        ''' it out of binary formatter output.
        ''' </summary>
        <NonSerialized()> _
        Private extensionDataField As ExtensionDataObject

        ''' <summary>
        ''' OptionalField lets a binary stream that lacks this field still deserialize, leaving the
        ''' field Nothing.
        ''' </summary>
        <OptionalField()> _
        Private ListBedObjectField() As EvveroGeneral.BedsObject

        <OptionalField()> _
        Private ResObjectField As EvveroGeneral.ResultObject

#Region "Properties"

        Public Property ExtensionData() As ExtensionDataObject Implements IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set(ByVal value As ExtensionDataObject)
                Me.extensionDataField = value
            End Set
        End Property

#Region "List Property"

        <DataMember()> _
        Public Property ListBedObject() As EvveroGeneral.BedsObject()
            Get
                Return Me.ListBedObjectField
            End Get
            Set(ByVal value As EvveroGeneral.BedsObject())
                ' This compares references, not contents. Editing elements inside the current
                ' array raises no event, and assigning the same array again is ignored. A new
                ' array holding identical beds still notifies.
                If (Object.ReferenceEquals(Me.ListBedObjectField, value) <> True) Then
                    Me.ListBedObjectField = value
                    Me.RaisePropertyChanged("ListBedObject")
                End If
            End Set
        End Property

#End Region

#Region "ResObject Property"

        <DataMember()> _
        Public Property ResObject() As EvveroGeneral.ResultObject
            Get
                Return Me.ResObjectField
            End Get
            Set(ByVal value As EvveroGeneral.ResultObject)
                If (Object.ReferenceEquals(Me.ResObjectField, value) <> True) Then
                    Me.ResObjectField = value
                    Me.RaisePropertyChanged("ResObject")
                End If
            End Set
        End Property

#End Region

#End Region

        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")> _
        Public Event PropertyChanged As Global.System.ComponentModel.PropertyChangedEventHandler Implements Global.System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' RaiseEvent does nothing when no handler is attached. The name passed must match the
        ''' property name for bindings to refresh.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New Global.System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub

    End Class

End Namespace
