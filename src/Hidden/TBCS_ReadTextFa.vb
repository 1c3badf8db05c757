Namespace Brirezo
''' <summary>
''' The hidden Persian texts of the per-visit receipt (TBCS_ReadTextFa(TBConst.X)).
''' </summary>
Public Module TBCS
    Public Enum TBConst
        MessageErrorAccure
    End Enum

    Public Function TBCS_ReadTextFa(id As TBConst) As String
        Return HiddenText.Token(CInt(id))
    End Function
End Module
End Namespace
