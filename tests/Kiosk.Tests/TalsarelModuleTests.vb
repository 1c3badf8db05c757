''' <summary>TalsarelModule's sign-in against the Talsarel stand-in (its lookup and payment call MainWindow and can't run here).</summary>
<Collection("server")>
Public Class TalsarelModuleTests
    <Fact>
    Public Sub KioskSignsIn()
        Assert.True(New TalsarelModule().Authentication())
    End Sub
End Class
