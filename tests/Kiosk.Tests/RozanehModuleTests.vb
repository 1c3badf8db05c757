''' <summary>RozanehModule's lookup against the Rozaneh stand-in (its payment calls MainWindow and can't run here).</summary>
<Collection("server")>
Public Class RozanehModuleTests
    <Fact>
    Public Sub ReceiptIsReadWithItsPriceAndServices()
        ' Authentication runs before the lookup. The handler is removed in Finally because
        ' PatientDataRecieved is shared, so a failing assert doesn't leave it subscribed.
        Dim Rz As New RozanehModule
        Dim got As MelriLioModule.Patient = Nothing
        Dim handler = Sub(p As MelriLioModule.Patient) got = p
        AddHandler RozanehModule.PatientDataRecieved, handler
        Try
            Rz.Authentication()
            Rz.ReadInputCode("40300105001")
            Assert.Null(got.Error)
            Assert.Equal({"Reza Nouri", "M", "40300105001"}, {got.FirstName, got.Sex, got.ReceptionCode})
            ' FreeRate is Amount plus InsuranceRate (60000 + 40000 = 100000), and ENDRate equals
            ' Amount at 60000.
            Assert.Equal({60000L, 40000L, 100000L, 60000L}, {got.Amount, got.InsuranceRate, got.FreeRate, got.ENDRate})
            Assert.Equal({"Visit", "Injection"}, got.Services)
            Assert.Equal({"Dr Karimi", "Nurse"}, got.Doctors)
            ' An unknown code read as a barcode reports "Not Found" through the same event.
            Rz.ReadBarcode("40300105009")
            Assert.Equal("Not Found", got.Error)
        Finally
            RemoveHandler RozanehModule.PatientDataRecieved, handler
        End Try
    End Sub
End Class
