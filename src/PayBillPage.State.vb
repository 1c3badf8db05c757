Namespace Brirezo
''' <summary>
''' PayBillPage's busy state while the terminal works, and the head of its cancel-log line.
''' </summary>
Partial Public Class PayBillPage
    Private Enum UiState
        Busy
        Ready
    End Enum

    Private Delegate Sub UpdateUIDelegate(state As UiState)

    Private msg As String

    Private Sub RefreshUI(state As UiState)
        Cursor = If(state = UiState.Busy, Cursors.Wait, Cursors.Arrow)
    End Sub

    Private ReadOnly Property LogPrefix As String
        Get
            Return Now.ToString("yyyy/MM/dd HH:mm:ss ")
        End Get
    End Property

    Private ReadOnly Property DeviceInfo As String
        Get
            Return Device.Id & " " & Device.Preset
        End Get
    End Property
End Class
End Namespace
