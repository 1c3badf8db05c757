Namespace Brirezo
''' <summary>
''' The string tables named A (A.Txt and the obfuscated table the data contracts use for their
''' property names). Their texts are not in the source: each accessor hands back HiddenText.Token.
''' </summary>
Partial Public Class A

    Public Shared Function Txt(id As Integer) As String
        Return HiddenText.Token(id)
    End Function

    Public Class ced4c1d0a5fefefbf80235bee6ece06ab
        Public Shared Function cefad5e8fcf61bf13bb916ea6c4235b07(id As Integer) As String
            Return HiddenText.Token(id)
        End Function
    End Class

End Class
End Namespace
