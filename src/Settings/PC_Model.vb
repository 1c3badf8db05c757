Namespace Brirezo
''' <summary>
''' Settings owner PC_Model.Parametrs (keys "PC_Model.Parametrs.Member"): the paraclinic list files of
''' the Evvero hospital service, beside the executable.
''' </summary>
Public Class PC_Model
    Public Class Parametrs
        ''' <summary>The paraclinic IDs the kiosk offers, one a line, first field.</summary>
        Public Shared ParaclinicDefList As String = SettingReader.Read("PC_Model.Parametrs.ParaclinicDefList", "ParaclinicDefList.txt")
        ''' <summary>Written: the locations that have a POS account.</summary>
        Public Shared ParaclinicDefList_Add2 As String = SettingReader.Read("PC_Model.Parametrs.ParaclinicDefList_Add2", "ParaclinicDefList_Add2.txt")
    End Class
End Class
End Namespace
