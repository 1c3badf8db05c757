Namespace Brirezo
''' <summary>
''' Messages of the ship-ticket module by key and language, from appSettings "Localization.key.lang";
''' a missing key gives the module's own "no data received" text.
''' </summary>
Public Class Localization
    Public Class Message
        Public ErrorMessage As String
    End Class

    Public Shared Function Travel_Details(key As String, lang As String) As Message
        Return New Message With {.ErrorMessage = SettingReader.Read("Localization." & key & "." & lang, "اطلاعاتی دریافت نشد")}
    End Function
End Class
End Namespace
