' Holds one bill's details for a SOAP-encoded exchange with a payment service. It has seven
' private fields, each exposed through a property whose setter stores the value and then raises
' PropertyChanged with the property's name.
Option Strict On
Option Explicit On

Namespace Brirezo.TeleKish
    
    ''' <summary>
    ''' SoapTypeAttribute places the type in the service's SOAP namespace for encoded serialization,
    ''' so that namespace must stay as the service expects. The properties carry no XML attributes,
    ''' so their element names follow the lowercase property names.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3062.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.SoapTypeAttribute([Namespace]:="http://my.telekish.ir/soap/telekishPaymentService")>  _
    Public Class billInfo
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' The Boolean fields start False and the Long fields 0, which is what unset values look
        ''' like to the serializer and to callers.
        ''' </summary>
        Private accessField As Boolean
        
        Private statusField As Boolean
        
        Private subscriberField As String
        
        Private amountField As Long
        
        Private billIdField As Long
        
        Private paymentIdField As Long
        
        Private periodField As Long
        
        Public Property access() As Boolean
            Get
                Return Me.accessField
            End Get
            Set
                ' There is no equality check, so every assignment raises PropertyChanged even when
                ' the value is unchanged, unlike the guarded setters of PaymentObject.
                Me.accessField = value
                Me.RaisePropertyChanged("access")
            End Set
        End Property
        
        Public Property status() As Boolean
            Get
                Return Me.statusField
            End Get
            Set
                Me.statusField = value
                Me.RaisePropertyChanged("status")
            End Set
        End Property
        
        Public Property subscriber() As String
            Get
                Return Me.subscriberField
            End Get
            Set
                Me.subscriberField = value
                Me.RaisePropertyChanged("subscriber")
            End Set
        End Property
        
        Public Property amount() As Long
            Get
                Return Me.amountField
            End Get
            Set
                Me.amountField = value
                Me.RaisePropertyChanged("amount")
            End Set
        End Property
        
        Public Property billId() As Long
            Get
                Return Me.billIdField
            End Get
            Set
                Me.billIdField = value
                Me.RaisePropertyChanged("billId")
            End Set
        End Property
        
        Public Property paymentId() As Long
            Get
                Return Me.paymentIdField
            End Get
            Set
                Me.paymentIdField = value
                Me.RaisePropertyChanged("paymentId")
            End Set
        End Property
        
        Public Property period() As Long
            Get
                Return Me.periodField
            End Get
            Set
                Me.periodField = value
                Me.RaisePropertyChanged("period")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Every setter calls this, and RaiseEvent is skipped silently when nothing is subscribed.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
End Namespace
