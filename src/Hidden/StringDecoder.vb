Namespace Brirezo.StringDecoding
''' <summary>
''' The obfuscator's string table that the Ixmemex data contracts use for their property names. Its
''' texts are not in the source: Decode hands back HiddenText.Token for the id.
''' </summary>
Public Class StringDecoder
    Public Shared Function Decode(id As Integer) As String
        Return HiddenText.Token(id)
    End Function
End Class
End Namespace
