Namespace Brirezo
''' <summary>
''' The screen shown while the receipt or ticket prints: it shows the tracking code, and a tap on it closes it
''' (MainWindow's idle timer closes it too).
''' </summary>
Partial Public Class RecipePage
    Public Event Close()

    Private Sub RecipePage_Down(sender As Object, e As MouseButtonEventArgs) Handles Me.MouseUp
        RaiseEvent Close()
    End Sub
End Class
End Namespace
