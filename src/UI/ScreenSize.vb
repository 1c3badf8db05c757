Namespace Brirezo
''' <summary>
''' The screen's size, and its scale against the 1080 x 1920 portrait layout that the pages are drawn for.
''' </summary>
Public Module ScreenSize
    Public ReadOnly Property ScreenWidth As Double
        Get
            Return SystemParameters.PrimaryScreenWidth
        End Get
    End Property

    Public ReadOnly Property ScreenHeight As Double
        Get
            Return SystemParameters.PrimaryScreenHeight
        End Get
    End Property
End Module

Public Class ScreenRatio
    Public Shared ReadOnly Property ResolutionX As Double
        Get
            Return ScreenWidth / 1080
        End Get
    End Property

    Public Shared ReadOnly Property ResolutionY As Double
        Get
            Return ScreenHeight / 1920
        End Get
    End Property
End Class
End Namespace
