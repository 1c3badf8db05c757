' Describes a room as a data contract with its identifier, name, ward identifier and the array of
' BedsObject entries it contains, so a room and its beds travel together. Each setter compares the
' new value with the stored one and only on a difference stores it and raises PropertyChanged.
' Option Strict Off permits implicit narrowing conversions and late binding anywhere in this file.
' ExtensionData keeps unknown contract members across DataContractSerializer round trips.
Option Strict Off
Option Explicit On

Imports System.Runtime.Serialization
Imports System.CodeDom.Compiler

Namespace Brirezo.EvveroGeneral
    '''<summary>
    '''<para>DTO Class to handle Room objects.</para>
    '''</summary>
    <System.Serializable()> _
     <DebuggerStepThrough()> _
     <System.Runtime.Serialization.DataContractAttribute(Namespace:="http://schemas.datacontract.org/2004/07/Business", Name:="RoomObject")> _
      <GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")> _
      Public Class RoomObject
        Inherits Object
        Implements IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged

        <NonSerialized()>
        Private extensionDataField As ExtensionDataObject

        ''' <summary>
        ''' Each BedsObject carries its own RoomID and WardID, and nothing here checks that they
        ''' match this room's values.
        ''' </summary>
        <OptionalField()>
        Private BedListField() As BedsObject

        <OptionalField()>
        Private RoomIDField As Integer

        <OptionalField()>
        Private RoomNameField As String

        <OptionalField()>
        Private WardIDField As Integer

#Region "Property Implementations"

#Region "BedList Property"

        ''' <summary>
        ''' Its setter raises no notification, and the property is not a DataMember. The serializer
        ''' writes its contents back out as extra members instead.
        ''' </summary>
        Public Property ExtensionData() As ExtensionDataObject Implements IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set(ByVal value As ExtensionDataObject)
                Me.extensionDataField = value
            End Set
        End Property

        <DataMember()>
        Public Property BedList() As BedsObject()
            Get
                Return Me.BedListField
            End Get
            Set(ByVal value As BedsObject())
                ' This is a reference comparison, so reassigning the same array is ignored. After
                ' changing the beds, assign a new array to notify listeners.
                If (Object.ReferenceEquals(Me.BedListField, value) <> True) Then
                    Me.BedListField = value
                    Me.RaisePropertyChanged("BedList")
                End If
            End Set
        End Property

#End Region

#Region "RoomID Property"

        <DataMember()>
        Public Property RoomID() As Integer
            Get
                Return Me.RoomIDField
            End Get
            Set(ByVal value As Integer)
                ' This is a value comparison on Integer. RoomID is 0 by default, so setting 0 on a
                ' new room raises nothing, whereas setting 12 raises RoomID.
                If (Me.RoomIDField.Equals(value) <> True) Then
                    Me.RoomIDField = value
                    Me.RaisePropertyChanged("RoomID")
                End If
            End Set
        End Property

#End Region

#Region "RoomName Property"

        <DataMember()>
        Public Property RoomName() As String
            Get
                Return Me.RoomNameField
            End Get
            Set(ByVal value As String)
                ' Two distinct string instances with the same text count as different and raise
                ' RoomName.
                If (Object.ReferenceEquals(Me.RoomNameField, value) <> True) Then
                    Me.RoomNameField = value
                    Me.RaisePropertyChanged("RoomName")
                End If
            End Set
        End Property

#End Region

#Region "WardID Property"

        <DataMember()>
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
        ''' Handlers run synchronously on the setter's thread before the setter returns.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New Global.System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub

    End Class

End Namespace
