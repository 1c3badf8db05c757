Public Class MainModuleTests
    ''' <summary>The bill-amount pad takes a whole positive number of Rials and refuses anything else (0).</summary>
    <Fact>
    Public Sub BillAmountRule()
        Assert.Equal(125000, MainModule.CheckMoney("125000"))
        Assert.Equal(0, MainModule.CheckMoney("0"))
        Assert.Equal(0, MainModule.CheckMoney("12_5"))
    End Sub

    ''' <summary>A scanned national code counts only when it is all digits.</summary>
    <Fact>
    Public Sub NationalCodeDigits()
        Assert.True(MainModule.IsNumber("0012345678"))
        Assert.False(MainModule.IsNumber("00123-5678"))
        Assert.False(MainModule.IsNumber(""))
    End Sub
End Class
