' Shows a full-screen page whose background is a looping video when the current date falls inside
' a configured window and the file exists, and a still image otherwise, while collecting keyboard
' input in TxtInput. Enter is caught at page level through PreviewKeyDown. In five listed modes,
' text that converts to a Long raises ApproveDown once. LastClick is the shared latch: after the
' first raise it blocks further raises and stops the video restart in timeline_Completed, and this
' class never clears it.
Imports System.Windows.Controls
Imports System.Windows.Controls.Control
Imports System.Windows.Media
Imports System.Windows.Media.Animation
Imports System.Windows.Markup
Imports System.Windows.Media.Imaging
Imports System.Windows.Input
Imports WPFPageTransitions
Imports System.IO
Imports System.Windows
Namespace Brirezo
Public Class ReadBarcodePage
    Public Event ApproveDown(ByVal Barcode As String)
    Public LastClick As Boolean
    Public LostFocus As Boolean
    Public SelectedFilm As String = "BackGround.WMV"

    ''' <summary>
    ''' Built from the default file name at construction; Loaded replaces it, and because the field
    ''' is WithEvents, timeline_Completed follows the new instance.
    ''' </summary>
    Public WithEvents timeline As New MediaTimeline(New Uri(AppDomain.CurrentDomain.BaseDirectory + SelectedFilm))
    Private WithEvents player As New MediaPlayer()
    ''' <summary>
    ''' Created from the construction-time timeline, then overwritten in Loaded when a video is
    ''' used.
    ''' </summary>
    Dim clock As MediaClock = timeline.CreateClock
    Dim drawing As New VideoDrawing
    Dim videoctrl As Controls.Image

    Public Sub New()
        InitializeComponent()
        LostFocus = False
    End Sub

    ''' <summary>
    ''' Restarts playback on completion only while no approval has been raised.
    ''' </summary>
    Private Sub timeline_Completed(ByVal sender As Object, ByVal e As System.EventArgs) Handles timeline.Completed
        Try


            If LastClick = False Then
                clock.Controller.Begin()
            End If
        Catch ex As Exception
            ex.Source = "ReadBarcodePage.xaml.vb,timeline_Completed:328,101"
            ErrorLogger.Log(ex, False)
        End Try

    End Sub

    Private Sub ReadBarcodePage_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        Me.Width = ScreenWidth
        Me.Height = ScreenHeight
        ' Falls back from an .mp4 name to its .WMV counterpart. For example, "Intro.mp4" becomes
        ' "Intro.WMV" only if that file exists; the default "BackGround.WMV" is never changed.
        If File.Exists(AppDomain.CurrentDomain.BaseDirectory + SelectedFilm) Then
        Else
            If File.Exists(AppDomain.CurrentDomain.BaseDirectory + SelectedFilm.Replace(".mp4", ".WMV")) Then
                SelectedFilm = SelectedFilm.Replace(".mp4", ".WMV")
            End If
        End If
        ' Both date bounds are inclusive, so a date equal to A1Tarix or A2Tarix still plays the
        ' video.
        If (NowDate >= szr.CurentF.A1Tarix And NowDate <= szr.CurentF.A2Tarix) And File.Exists(AppDomain.CurrentDomain.BaseDirectory + SelectedFilm) Then
            timeline = New MediaTimeline(New Uri(AppDomain.CurrentDomain.BaseDirectory + SelectedFilm))
            clock = timeline.CreateClock
            Try
                timeline.RepeatBehavior = RepeatBehavior.Forever

                player.Clock = clock ' Again, creates a binding between timeline and player.

                ' The brush stretches this 300 by 200 rectangle over the page, so only its aspect
                ' ratio matters here.
                drawing.Rect = New Rect(0.0, 0.0, 300.0, 200.0)
                ' Creates a binding between player and drawing.
                drawing.Player = player


                Dim brush As New DrawingBrush(drawing)
                Me.Background = brush
            Catch ex As Exception
                ex.Source = "ReadBarcodePage.xaml.vb,ReadBarcodePage_Loaded:370,101"
                ErrorLogger.Log(ex, False)
            End Try
        Else
            Dim brush1 As New ImageBrush(New BitmapImage(New Uri(AppDomain.CurrentDomain.BaseDirectory + "BackGround.jpg")))
            Me.Background = brush1
        End If
        MainGrid.VerticalAlignment = VerticalAlignment.Top
        MainGrid.HorizontalAlignment = HorizontalAlignment.Center
        MainGrid.Margin = New Thickness(0, 0, 0, 0)
        Me.Focusable = False
        ' PreviewKeyDown tunnels, so this handler sees Enter before TxtInput's own KeyDown filter
        ' swallows it.
        AddHandler Me.PreviewKeyDown, AddressOf ReadBarcodePage_KeyDown
        TxtInput.Focus()
        Dim imgx As New BitmapImage
        imgx = LoadBitmap("Ok.PNG", True)
        OkIma.Source = imgx
    End Sub
    Private Sub ReadBarcodePage_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        Try


            If e.Key = Key.Enter Then

                If ControlParam.PType = ControlParam.TToBeriletkaYol.CheckIn Or ControlParam.PType = ControlParam.TToBeriletkaYol.CheckOut Or ControlParam.PType = ControlParam.TToBeriletkaYol.CheckRezStol Or ControlParam.PType = ControlParam.TToBeriletkaYol.CheckBroneBaxis Or ControlParam.PType = ControlParam.TToBeriletkaYol.CheckRezSuf Then
                    Try
                        ' The conversion throws on non-numeric or empty text, and the empty Catch
                        ' then skips the event. "12٫34" becomes 1234 and passes, but ApproveDown
                        ' still receives the unmodified text.
                        Dim NoDiv = CLng(TxtInput.Text.Replace("٫", ""))

                        If LastClick = False Then
                            LastClick = True
                            RaiseEvent ApproveDown(TxtInput.Text)
                            ' Replaces the field without building a clock or attaching it to the
                            ' player.
                            timeline = New MediaTimeline(New Uri(AppDomain.CurrentDomain.BaseDirectory + SelectedFilm))
                        End If
                    Catch ex As Exception

                    End Try
                End If

                ' Clears the input on every Enter, whether or not the mode matched or the text
                ' converted.
                TxtInput.Text = ""
            End If
        Catch ex As Exception
            ex.Source = "ReadBarcodePage.xaml.vb,ReadBarcodePage_KeyDown:335,101"
            Dim mss = MsgBox(ex.ToString)
        End Try
    End Sub
    Private Sub TxtInput_GotFocus(sender As Object, e As RoutedEventArgs) Handles TxtInput.GotFocus
        Try
            LostFocus = False
        Catch ex As System.Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    Private Sub TxtInput_KeyDown(sender As Object, e As KeyEventArgs) Handles TxtInput.KeyDown
        ' Digit keys are named "D0" to "D9" and "NumPad0" to "NumPad9", so stripping those
        ' prefixes leaves a numeric string. Keys that fail this check and are not minus or the
        ' decimal separator are swallowed.
        If IsNumeric(e.Key.ToString.Replace("D", "").Replace("NumPad", "")) OrElse (e.Key = Key.Subtract OrElse e.Key = Key.OemMinus OrElse e.Key = Key.Decimal) Then
        Else
            e.Handled = True
        End If
    End Sub
    Private Sub TxtInput_LostFocus(sender As Object, e As RoutedEventArgs) Handles TxtInput.LostFocus
        Try
            LostFocus = True
        Catch ex As System.Exception
            Dim mss = MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Fakes an Enter press by calling the page handler directly, so it goes through the same mode
    ''' check and LastClick latch.
    ''' </summary>
    Private Sub TxMessage_ReadKey()
        Dim plink As String = ""
        Try
            plink = TxtInput.Text
            ReadBarcodePage_KeyDown(OkIma, New KeyEventArgs(Keyboard.PrimaryDevice, PresentationSource.FromVisual(Me), 0, Key.Enter))
        Catch ex As Exception
            ' Appends the captured input to Source so the failing value appears in the message.
            ex.Source = "ReadBarcodePage.xaml.vb,TxMessage_ReadKey:365,101" & plink
            Dim mss = MsgBox(ex.ToString)
        End Try

        ' Runs even after an error, leaving the field empty and focused for the next entry.
        TxtInput.Text = ""
        TxtInput.Focus()
    End Sub
End Class
End Namespace
