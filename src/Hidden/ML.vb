Namespace Brirezo
''' <summary>
''' Hidden texts by id (see HiddenText).
''' </summary>
Partial Public Class ML
    Public Shared Function Lang(id As Integer) As String
        Return HiddenText.Token(id)
    End Function
End Class
End Namespace
