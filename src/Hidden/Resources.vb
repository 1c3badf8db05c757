Namespace Global.My.Resources
''' <summary>
''' Hidden resource texts by id (see Brirezo.HiddenText).
''' </summary>
Public Module Resources
    Public ReadOnly Property d15005 As String
        Get
            Return Brirezo.HiddenText.Token(15005)
        End Get
    End Property

    Public ReadOnly Property d15022 As String
        Get
            Return Brirezo.HiddenText.Token(15022)
        End Get
    End Property
End Module
End Namespace
