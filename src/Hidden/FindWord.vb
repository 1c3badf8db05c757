Namespace Brirezo
''' <summary>
''' Hidden texts and file names by id (see HiddenText), as EnterPassengerDataPage reads them.
''' </summary>
Public Module FindWordText
    Public Function FindWord(id As Integer) As String
        Return HiddenText.Token(id)
    End Function

    Public Function FindFileForWindth(id As Integer) As String
        Return HiddenText.Token(id)
    End Function
End Module
End Namespace
