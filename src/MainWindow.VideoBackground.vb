' Paints the window background with a looping video. A MediaTimeline yields a MediaClock that
' drives a MediaPlayer, the player feeds a VideoDrawing, and a DrawingBrush over that drawing
' becomes the Background. The Completed handler rebuilds the timeline, player and clock from
' SelectedFilm and restarts them, reusing the VideoDrawing made by StartTheAnimation, so that
' method must run first. Both methods log errors instead of throwing them.
Imports System.IO.Ports
Imports System.Timers
Imports System.Windows.Threading
Imports System.Data.OleDb
Imports System.Drawing.Printing
Imports System.Drawing
Imports System.Net.Mail
Imports System.Data.SqlClient
Imports System.Net.Security
Imports System.Net.Sockets
Imports System.Security.Cryptography.X509Certificates
Imports ThoughtWorks.QRCode.Codec
Imports System.Runtime.Serialization.Json
Imports System.Xml.Serialization
Imports System.Security.Cryptography
Imports Newtonsoft.Json
Imports System.Windows.Forms
Imports System.Drawing.Drawing2D
Imports System.Windows
Imports System.Windows.Media
Imports System.Windows.Media.Animation


Namespace Brirezo
Partial Public Class MainWindow
    Inherits System.Windows.Window

#Region "Variables"

    Public WithEvents webBrowserForPrinting As System.Windows.Forms.WebBrowser

    ''' <summary>
    ''' Shared by both methods and replaced each time the timeline is rebuilt.
    ''' </summary>
    Dim clock As MediaClock
    Dim video As VideoDrawing
#End Region

    ''' <summary>
    ''' Starts the background video from timeline and player; an error is only logged under
    ''' source 3310.
    ''' </summary>
    Private Sub StartTheAnimation()
        Try
            ' Forever with AutoReverse plays the video forward, then backward, without end.
            timeline.RepeatBehavior = RepeatBehavior.Forever
            timeline.AutoReverse = True
            clock = timeline.CreateClock()
            video = New VideoDrawing
            player.Clock = clock
            ' Sets the drawing's 300 by 200 extent, and the brush scales it to fill the window.
            video.Rect = New Rect(0, 0, 300, 200)
            video.Player = player
            Dim videobrush As New DrawingBrush(video)
            Me.Background = videobrush
        Catch ex As Exception
            ex.Source = ErrorSources.GetSource(3310)
            ErrorLogger.Log(ex, False)
        End Try

    End Sub

    Private Sub timeline_Completed(ByVal sender As Object, ByVal e As System.EventArgs) Handles timeline.Completed
        Try
            ' SelectedFilm is appended to the application's base directory, so it must be a
            ' relative path.
            timeline = New MediaTimeline(New Uri(AppDomain.CurrentDomain.BaseDirectory & SelectedFilm))
            player = New MediaPlayer()
            timeline.RepeatBehavior = RepeatBehavior.Forever
            timeline.AutoReverse = True
            clock = timeline.CreateClock()
            player.Clock = clock
            video.Rect = New Rect(0, 0, 300, 200)
            video.Player = player
            clock.Controller.Begin()
        Catch ex As Exception
            ex.Source = ErrorSources.GetSource(3331)
            ErrorLogger.Log(ex, False)
        End Try
    End Sub

End Class
End Namespace
