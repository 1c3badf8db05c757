Namespace Brirezo
Partial Public Class RozanehModule
    ''' <summary>The sign-in sent as UserInfo with every query; LastToken is the one the queries last used.</summary>
    Private Token, LastToken As String

    ''' <summary>
    ''' Signs the kiosk in: its user info from the settings, else a GUID of its own, becomes the token (MyGUID) that
    ''' every query sends.
    ''' </summary>
    Public Function Authentication() As Boolean
        Token = If(UserInfo <> "", UserInfo, Guid.NewGuid().ToString())
        MyGUID = Token
        Return True
    End Function

    ' Thread entry points of MainWindow: each takes its one argument as Object and reports through the events.
    Public Sub ReadInputCode(ByVal Code As Object)
        PatientListByReceptionCode(CStr(Code))
    End Sub
    Public Sub ReadBarcode(ByVal Code As Object)
        PatientListByReceptionCode(CStr(Code))
    End Sub
    Public Sub rz1_Start(ByVal thePatient As Object)
        PatientListAddPayment(thePatient)
    End Sub
End Class
End Namespace
