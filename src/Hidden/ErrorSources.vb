Namespace Brirezo
''' <summary>
''' Hidden error-source texts by id (see HiddenText).
''' </summary>
Public Class ErrorSources
    Public Shared Function GetSource(id As Integer) As String
        Return HiddenText.Token(id)
    End Function
End Class
End Namespace
