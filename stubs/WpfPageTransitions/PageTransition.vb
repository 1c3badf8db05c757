' Stand-in for the WpfPageTransitions library (its PageTransition page host), which no package registry serves:
' only what the kiosk calls (ShowPage, TransitionType, PageTransitionType), compiled into the kiosk.
Namespace WpfPageTransitions
''' <summary>
''' The page host that sits in MainWindow's MyGrid: ShowPage puts a page in the place of the one shown, fading it in.
''' </summary>
Public Class PageTransition
    Inherits UserControl

    Public Property TransitionType As PageTransitionType = PageTransitionType.Fade

    Public Sub ShowPage(newPage As UserControl)
        Content = newPage
        If TransitionType = PageTransitionType.Fade Then
            newPage.BeginAnimation(OpacityProperty, New Media.Animation.DoubleAnimation(0, 1, New Duration(TimeSpan.FromMilliseconds(300))))
        End If
    End Sub
End Class

Public Enum PageTransitionType
    Fade
End Enum
End Namespace
