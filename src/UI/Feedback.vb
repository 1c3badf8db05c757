Namespace Brirezo
''' <summary>
''' Click sounds and spoken hints: each plays Sounds\&lt;name&gt;.wav under the program's folder when that file is there.
''' </summary>
Public Module Feedback
    ''' <summary>
    ''' Each member's name doubles as its wav file name, so renaming KeyPress changes the file
    ''' looked for to Sounds\&lt;new name&gt;.wav.
    ''' </summary>
    Public Enum Sounds
        KeyPress
        DeleteKey
        Approve
        Complete
        Invalid
        FirstHint
        SecondHint
        NumberComplete
        PhoneFirstHint
        PhoneSecondHint
        WaitForPrice
    End Enum

    Public Delegate Sub CalltheClick(sound As Sounds)
    Public ClickPlayer As New System.Media.SoundPlayer
    Public VoicePlayer As New System.Media.SoundPlayer

    Public Sub SetSound(sound As Sounds)
        Play(ClickPlayer, sound.ToString)
    End Sub

    Public Sub PlayHint(sound As Sounds)
        Play(VoicePlayer, sound.ToString)
    End Sub

    Private Sub Play(player As System.Media.SoundPlayer, name As String)
        ' BaseDirectory ends with a separator, so KeyPress gives <program
        ' folder>\Sounds\KeyPress.wav. A missing file ends the call quietly, with no sound and no
        ' error.
        Dim file As String = AppDomain.CurrentDomain.BaseDirectory & "Sounds\" & name & ".wav"
        If Not IO.File.Exists(file) Then Return
        player.SoundLocation = file
        ' Play returns at once and plays in the background. A second Play on the same player
        ' replaces the sound in progress.
        player.Play()
    End Sub
End Module
End Namespace
