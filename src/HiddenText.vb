Namespace Brirezo
''' <summary>
''' The texts behind numeric ids are not in the source. Every accessor of them hands back this fixed token.
''' </summary>
Public Module HiddenText
    Public Function Token(id As Object) As String
        Return "T" & CStr(id)
    End Function
End Module
End Namespace
