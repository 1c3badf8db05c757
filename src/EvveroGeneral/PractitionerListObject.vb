' Bundles an array of PractitionerObject values with a ResultObject into one data contract, with
' the same shape as the bed list container. Setters store a new reference and then notify
' listeners through RaisePropertyChanged. Reading returns the stored array itself, so callers
' share it with this object. ExtensionData preserves members unknown to the contract for
' DataContractSerializer round trips.
Imports System.Runtime.Serialization
Imports System.CodeDom.Compiler

Imports Brirezo.EvveroGeneral

Namespace Brirezo.EvveroGeneral
    '''<summary>
    '''<para>DTO Class to handle Practitioner list objects.</para>
    '''</summary>
    <System.Serializable()> _
    <GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")> _
    <DataContractAttribute(Namespace:="http://schemas.datacontract.org/2004/07/Business", Name:="PractitionerListObject")> _
    <DebuggerStepThrough()> _
    Public Class PractitionerListObject
        Inherits Object
        Implements IExtensibleDataObject, ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' It is not a DataMember and is NonSerialized, so only the data contract serializer fills
        ''' and reads it. Changing it raises no PropertyChanged.
        ''' </summary>
        <NonSerialized()> _
        Private extensionDataField As ExtensionDataObject

        ''' <summary>
        ''' This is Nothing until assigned. OptionalField lets binary streams without it deserialize
        ''' and leaves it Nothing, so readers must allow for a missing list.
        ''' </summary>
        <OptionalField()> _
        Private ListPractitionerObjectField() As EvveroGeneral.PractitionerObject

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

#Region "LPO Property"

        <DataMember()> _
        Public Property ListPractitionerObject() As EvveroGeneral.PractitionerObject()
            Get
                Return Me.ListPractitionerObjectField
            End Get
            Set(ByVal value As EvveroGeneral.PractitionerObject())
                ' This is a reference check. Editing entries in place sends no notification, so
                ' replace the whole array to make listeners refresh.
                If (Object.ReferenceEquals(Me.ListPractitionerObjectField, value) <> True) Then
                    Me.ListPractitionerObjectField = value
                    Me.RaisePropertyChanged("ListPractitionerObject")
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
                ' A different ResultObject instance notifies even if its contents match the old
                ' one.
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

        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New Global.System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub

    End Class

End Namespace
