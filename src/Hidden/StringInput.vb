Namespace Brirezo
''' <summary>
''' Hidden texts by id (see HiddenText), as TicketCodePage reads them.
''' </summary>
Public Module StringInputText
    Public Function StringInput(id As Integer) As String
        Return HiddenText.Token(id)
    End Function
End Module
End Namespace
