Namespace Brirezo
''' <summary>The string table of GardaBexModule's reception lookup: its texts are hidden (HiddenText).</summary>
Public Class StringStore
    Public Shared Function GetString(id As Integer) As String
        Return HiddenText.Token(id)
    End Function
End Class
End Namespace
