' Describes a single bed as a data contract holding its identifier, a name, and the identifiers of
' the room and ward it belongs to. The Integer setters compare by value and the Name setter
' compares by reference. Each real change fires PropertyChanged with the property's name.
' ExtensionData carries members the contract does not define across a DataContractSerializer round
' trip. BedListObject and RoomObject hold arrays of this type.
Imports System.Runtime.Serialization
Imports System.CodeDom.Compiler

Imports Brirezo.EvveroGeneral

Namespace Brirezo.EvveroGeneral
    '''<summary>
    '''<para>DTO Class to handle Bed objects.</para>
    '''</summary>
    <System.Serializable()> _
    <GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")> _
    <DataContractAttribute(Namespace:="http://schemas.datacontract.org/2004/07/Business", Name:="BedsObject")> _
    <DebuggerStepThrough()> _
    Public Class BedsObject
        Inherits Object
        Implements IExtensibleDataObject, ComponentModel.INotifyPropertyChanged

#Region "Properties"
        <NonSerialized()> _
        Private extensionDataField As ExtensionDataObject

        ''' <summary>
        ''' Integer fields start at 0. A new instance therefore reports BedID 0, and setting 0 first
        ''' raises no change.
        ''' </summary>
        <OptionalField()> _
        Private BedIDField As Integer

        <OptionalField()> _
        Private NameField As String

        <OptionalField()> _
        Private RoomIDField As Integer

        <OptionalField()> _
        Private WardIDField As Integer

#Region "BedID Property"

        Public Property ExtensionData() As ExtensionDataObject Implements IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set(ByVal value As ExtensionDataObject)
                Me.extensionDataField = value
            End Set
        End Property

        <DataMember()> _
        Public Property BedID() As Integer
            Get
                Return Me.BedIDField
            End Get
            Set(ByVal value As Integer)
                ' This is a value comparison. With BedIDField at 7, assigning 7 leaves state and
                ' listeners untouched, while assigning 8 stores it and raises BedID.
                If (Me.BedIDField.Equals(value) <> True) Then
                    Me.BedIDField = value
                    Me.RaisePropertyChanged("BedID")
                End If
            End Set
        End Property

#End Region

#Region "Name Property"

        <DataMember()> _
        Public Property Name() As String
            Get
                Return Me.NameField
            End Get
            Set(ByVal value As String)
                ' Strings are compared by reference here. Assigning equal text held in a different
                ' string instance still raises Name, while assigning Nothing over Nothing is
                ' skipped.
                If (Object.ReferenceEquals(Me.NameField, value) <> True) Then
                    Me.NameField = value
                    Me.RaisePropertyChanged("Name")
                End If
            End Set
        End Property

#End Region

#Region "RoomID Property"

        <DataMember()> _
        Public Property RoomID() As Integer
            Get
                Return Me.RoomIDField
            End Get
            Set(ByVal value As Integer)
                If (Me.RoomIDField.Equals(value) <> True) Then
                    Me.RoomIDField = value
                    Me.RaisePropertyChanged("RoomID")
                End If
            End Set
        End Property

#End Region

#Region "WardID Property"

        ''' <summary>
        ''' Nothing ties WardID to RoomID or to the WardID of a RoomObject that lists this bed, so
        ''' callers must keep them consistent.
        ''' </summary>
        <DataMember()> _
        Public Property WardID() As Integer
            Get
                Return Me.WardIDField
            End Get
            Set(ByVal value As Integer)
                If (Me.WardIDField.Equals(value) <> True) Then
                    Me.WardIDField = value
                    Me.RaisePropertyChanged("WardID")
                End If
            End Set
        End Property

#End Region

#End Region

        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")> _
        Public Event PropertyChanged As Global.System.ComponentModel.PropertyChangedEventHandler Implements Global.System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Protected, so a derived class can raise notifications for its own members through the
        ''' same event.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New Global.System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub

    End Class

End Namespace
