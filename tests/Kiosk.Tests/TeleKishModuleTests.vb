Imports Brirezo.TeleKishModule

''' <summary>Bill lookup and payment against the stand-in (stubs/servers/TeleKish.vb, data/telekish.xml).</summary>
<Collection("server")>
Public Class TeleKishModuleTests
    ''' <summary>
    ''' Builds a POS result with the given RRN on terminal 5501. Each test passes its own RRN.
    ''' </summary>
    Private Shared Function Paid(rrn As String) As Brirezo.POS.POS.POSResponseData
        Return New Brirezo.POS.POS.POSResponseData With {.RRN = rrn, .TerminalID = "5501"}
    End Function

    <Fact>
    Public Sub BillIsFoundAndPaidByMobileOnce()
        Dim found As Service
        Dim h As BillDataRecievedEventHandler = Sub(s) found = s
        AddHandler BillDataRecieved, h
        ' The bill is looked up by mobile number, and its result arrives through BillDataRecieved.
        bill(New Service With {.Mobile = 9121234567})
        RemoveHandler BillDataRecieved, h
        Assert.True(found.Status)
        Assert.Equal(350000, found.Amount)
        Assert.Equal(1122334455L, found.BillID)

        found.SamanData = Paid("7001")
        ' ConfirmPaybill returns its result directly instead of raising an event. The second call
        ' with the same bill comes back with Status False, so a bill is paid only once.
        Dim paidBill As Service = ConfirmPaybill(found)
        Assert.Null(paidBill.Error)
        Assert.True(paidBill.Status)
        Assert.False(CType(ConfirmPaybill(found), Service).Status)
    End Sub

    <Fact>
    Public Sub BillIsPaidByItsIds()
        Dim got As Service
        Dim h As PayBillbyIDConfirmedEventHandler = Sub(s) got = s
        AddHandler PayBillbyIDConfirmed, h
        ' The bill is paid by BillID with PayID 0. The result, with the owner's mobile number,
        ' arrives through PayBillbyIDConfirmed.
        ConfirmPayBillbyID(New Service With {.BillID = 5566778899, .PayID = 0, .SamanData = Paid("7002")})
        RemoveHandler PayBillbyIDConfirmed, h
        Assert.True(got.Status)
        Assert.Equal(9127654321L, got.Mobile)
    End Sub
End Class
