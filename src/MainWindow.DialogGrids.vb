' Builds the hidden overlay panels of the main window: a hint banner, a stack of info rows, a
' yes/no question box and a message box with an OK button. Each builder fills a shared Grid field
' with a background image, images and text boxes, leaves the grid hidden and returns it, so the
' caller decides when to show it. Positions and font sizes are scaled by ScreenRatio, and the
' grids cover the whole screen under a translucent grey. The hint's sliding effect runs in
' da1_Completed, which keeps restarting itself until da_Finished is True.
Imports System
Imports KICCCPCPOSDLLTotal
Imports pec.pcpos
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Windows.Threading
Imports System.Drawing.Printing

Imports System.Net.Mail

Imports System.Net.NetworkInformation
Imports System.Runtime.InteropServices
Imports System.Security.Principal
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Converters
Imports System.ServiceModel
Imports WpfPageTransitions
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Media.Imaging
Imports System.Windows.Automation.Peers
Imports System.Windows.Automation
Imports System.Windows.Media.Animation
Imports System.Xaml


Namespace Brirezo


Partial Public Class MainWindow
    Inherits Window




    ''' <summary>
    ''' Builds the hint overlay in HintGrid: a background image, a border holding the P_message
    ''' image, and a bold green text box over the background. Returns the grid hidden and resets the
    ''' animation flags that da1_Completed reads.
    ''' </summary>
    Private Function ShowHintGrid(ByVal P_Left As Integer, _
                            ByVal P_Top As Integer, _
                            ByVal P_message As String, _
                            ByVal P_Ima As String) As Grid

        Dim bi3 As New BitmapImage()
        bi3 = LoadBitmap(P_Ima, True)
        ' Width is the bitmap's unscaled pixel width, while top and height are scaled by
        ' ResolutionY. For example, with ResolutionY 1.5, P_Top 100 and a 600x200 bitmap, the top
        ' is 150 and the height 200 + 7.5 = 207.5, which Convert.ToInt32 rounds to the even 208.
        HintBackImage = NewImage(0, Convert.ToInt32(P_Top * ScreenRatio.ResolutionY), bi3.PixelWidth, Convert.ToInt32(bi3.PixelHeight + 5 * ScreenRatio.ResolutionY), _
                                      1062, _
                                                                         P_Ima, False)
        Dim rtv As Integer = HintGrid.Children.Add(HintBackImage)


        With HintGrid
            .Margin = New Thickness(P_Left, 0, 0, 0)
            .Width = ScreenWidth
            .Height = ScreenHeight
            .VerticalAlignment = Windows.VerticalAlignment.Top
            .HorizontalAlignment = HorizontalAlignment.Center
            .Visibility = Windows.Visibility.Hidden

        End With

        HintIma = New Image
        HintIma = NewImage(0, 0, 0, 0, 842, _
                                                                 P_message, False)
        HintIma.HorizontalAlignment = Windows.HorizontalAlignment.Right

        HintBorder = New Border()

        With HintBorder
            ' The border is right-aligned, so a right margin of half the leftover width centres it
            ' over the background. For example, a 1920-wide grid and a 600-wide image give (1920 -
            ' 600) / 2 = 660.
            .Margin = New Thickness(0, Convert.ToDouble(P_Top * ScreenRatio.ResolutionY), (HintGrid.Width - HintBackImage.Width) / 2, 0)
            .Width = HintBackImage.Width
            .Height = HintBackImage.Height
            .BorderBrush = Windows.Media.Brushes.Violet
            ' At zero thickness the violet brush draws nothing, so the border only positions and
            ' sizes HintIma.
            .BorderThickness = New Thickness(0)
            .VerticalAlignment = Windows.VerticalAlignment.Top
            .HorizontalAlignment = HorizontalAlignment.Right
            Dim rta As Integer = HintGrid.Children.Add(HintBorder)
        End With

        HintBorder.Child = HintIma

        ' With da_Finished True, da1_Completed will not start the slide animations until other
        ' code clears the flag.
        ThreadActive = False
        da_Finished = True

        Dim HintText As New TextBox
        ' This text box is not kept in a field. After this method it can only be reached through
        ' HintGrid.Children. It starts 10 units lower than the background so the text sits inside
        ' it.
        HintText = NewTextBox(0, Convert.ToInt32((P_Top + 10) * ScreenRatio.ResolutionY), HintBackImage.Width, HintBackImage.Height, _
                                          "Theme", "FontSize", "ForeColor", _
                                          Convert.ToInt32(30 * ScreenRatio.ResolutionX), _
                                          TextAlignment.Center, Brushes.LimeGreen, False, System.Windows.FlowDirection.RightToLeft, 10, TextWrapping.NoWrap, FontSetting.MainFont, False)

        HintText.FontWeight = FontWeights.Bold
        HintGrid.Children.Add(HintText)

        ' Z-index 11 puts the hint under the question and message grids, which use 12.
        Panel.SetZIndex(HintGrid, 11)

        HintGrid.Background = New SolidColorBrush(Color.FromArgb(200, 100, 100, 100))
        Return HintGrid
    End Function
    ''' <summary>
    ''' Runs whenever the current da1 finishes. It swaps HintIma between right and left alignment
    ''' and sets up the next two-second slide in the opposite direction, so the hint moves back and
    ''' forth for as long as da_Finished stays False.
    ''' </summary>
    Public Shared Sub da1_Completed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles da1.Completed

        ' Assigning a new instance to the WithEvents field da1 moves this Handles binding to the
        ' new animation, so its Completed event calls this sub again.
        da1 = New DoubleAnimation()
        da = New DoubleAnimation()
        da1.Duration = New Duration(TimeSpan.FromSeconds(2))
        da.Duration = New Duration(TimeSpan.FromSeconds(2))
        ' If the image is right-aligned, both animations grow from 0. With a 1920 grid, an 800
        ' background and a 200 image, da runs 0 to 1060 and da1 runs 0 to 500. The other branch
        ' runs the same values in reverse and anchors the border on the left instead.
        Select Case HintIma.HorizontalAlignment
            Case HorizontalAlignment.Right

                HintBorder.Margin = New Thickness(0, HintBorder.Margin.Top, (HintGrid.Width - HintBackImage.Width) / 2, 0)
                HintBorder.HorizontalAlignment = HorizontalAlignment.Right
                HintIma.HorizontalAlignment = HorizontalAlignment.Left
                da.From = 0
                da.To = (HintGrid.Width + HintIma.Width) / 2
                da1.From = 0
                da1.To = (HintBackImage.Width + HintIma.Width) / 2
            Case Else
                HintBorder.Margin = New Thickness((HintGrid.Width - HintBackImage.Width) / 2, HintBorder.Margin.Top, 0, 0)
                da.From = (HintGrid.Width + HintIma.Width) / 2
                da.To = 0
                da1.From = (HintBackImage.Width + HintIma.Width) / 2
                da1.To = 0
                HintBorder.HorizontalAlignment = HorizontalAlignment.Left
                HintIma.HorizontalAlignment = HorizontalAlignment.Right
        End Select
        ' Both animations are still rebuilt while da_Finished is True, but they are never started,
        ' so no further Completed fires and the cycle ends.
        If Not da_Finished Then
            HintBorder.BeginAnimation(Canvas.RightProperty, da)
            HintBorder.BeginAnimation(FrameworkElement.WidthProperty, da1)
        End If

    End Sub

    ''' <summary>
    ''' Fills InfoGrid with one hidden image and one hidden text box per InfoIma slot, stacked
    ''' vertically and all using the P_Ima background.
    ''' </summary>
    Private Function ShowMsgGrid1(ByVal P_Top As Integer, _
                            ByVal P_Ima As String) As Grid

        Dim bi3 As BitmapImage = LoadBitmap(P_Ima, True)

        For i As Integer = 0 To InfoIma.Length - 1
            ' Row tops use P_Top and the bitmap's pixel height without ResolutionY scaling. For
            ' example, P_Top 100 and a 60-pixel bitmap place rows at 100, 160 and 220.
            InfoIma(i) = NewImage(0, Convert.ToInt32(P_Top + bi3.PixelHeight * i), 0, 0, 1086, _
                             P_Ima, False)
            InfoIma(i).Visibility = Windows.Visibility.Hidden
            InfoGrid.Children.Add(InfoIma(i))
            ' InfoTxt needs at least as many slots as InfoIma. Each text box copies its row
            ' image's top and size so it overlays that row exactly.
            InfoTxt(i) = NewTextBox(0, Convert.ToInt32(InfoIma(i).Margin.Top), InfoIma(i).Width, InfoIma(i).Height, _
                                 "Theme", "FontSize", "4154", _
                                 Convert.ToInt32(30 * ScreenRatio.ResolutionX), _
                                 TextAlignment.Center, Brushes.Black, False, System.Windows.FlowDirection.RightToLeft, 0, TextWrapping.NoWrap, FontSetting.MainFont, False)
            InfoTxt(i).Visibility = Windows.Visibility.Hidden
            Dim rty As Integer = InfoGrid.Children.Add(InfoTxt(i))
            InfoGrid.Visibility = Windows.Visibility.Hidden
        Next

        Panel.SetZIndex(InfoGrid, 11)

        Return InfoGrid


    End Function


    ''' <summary>
    ''' Builds the question overlay in QuesGrid. It has a background, a red title, wrapped grey body
    ''' text, and yes and no images that both route clicks or touches to Question_Down.
    ''' </summary>
    Private Function ShowQuesGrid( _
                                  ByVal P_Left As Integer, _
                            ByVal P_Top As Integer, _
                           ByVal YesMes As String, ByVal NoMes As String, _
                            ByVal P_Ima As String) As Grid
        Dim bi3 As New BitmapImage()
        bi3 = LoadBitmap(P_Ima, True)
        QuesBackImage = NewImage(0, Convert.ToInt32(P_Top * ScreenRatio.ResolutionY), bi3.PixelWidth, Convert.ToInt32(bi3.PixelHeight + 5 * ScreenRatio.ResolutionY), _
                                     1090, _
                                                                        P_Ima, False)
        Dim rtq As Integer = QuesGrid.Children.Add(QuesBackImage)
        With QuesGrid
            .Margin = New Thickness(P_Left, 0, 0, 0)
            .Width = ScreenWidth
            .Height = ScreenHeight
            .VerticalAlignment = Windows.VerticalAlignment.Top
            .HorizontalAlignment = HorizontalAlignment.Center
            .Visibility = Windows.Visibility.Hidden

        End With

        YesIma = New Image
        YesIma.HorizontalAlignment = Windows.HorizontalAlignment.Center
        ' NoIma must already hold an image here, because its alignment is set before it is
        ' replaced further down.
        NoIma.HorizontalAlignment = HorizontalAlignment.Center

        bi3 = LoadBitmap(YesMes, True)
        ' The yes image sits 200 to the side of centre, and the no image mirrors it at -200. Its
        ' top keeps half a button height of space above the background's bottom edge. For example,
        ' top 200 + height 500 - 80 * 1.5 = 580.
        YesIma = NewImage(200, Convert.ToInt32(QuesBackImage.Margin.Top + QuesBackImage.Height - bi3.PixelHeight * 1.5), 0, 0, _
                         1097, _
                                                                    YesMes, False)
        Dim rtt As Integer = QuesGrid.Children.Add(YesIma)

        ' Only one input event is wired, touch or mouse, depending on isTouch.
        If isTouch Then
            AddHandler YesIma.TouchDown, AddressOf Question_Down
        Else
            AddHandler YesIma.MouseDown, AddressOf Question_Down
        End If

        NoIma = New Image
        NoIma.HorizontalAlignment = Windows.HorizontalAlignment.Center
        NoIma.HorizontalAlignment = HorizontalAlignment.Center

        bi3 = LoadBitmap(NoMes, True)
        NoIma = NewImage(-200, Convert.ToInt32(QuesBackImage.Margin.Top + QuesBackImage.Height - bi3.PixelHeight * 1.5), 0, 0, _
                         1110, _
                                                                    NoMes, False)
        Dim ru As Integer = QuesGrid.Children.Add(NoIma)
        If isTouch Then
            AddHandler NoIma.TouchDown, AddressOf Question_Down
        Else
            AddHandler NoIma.MouseDown, AddressOf Question_Down
        End If

        ' The body text starts 100 scaled units below P_Top and is 100 units shorter than the
        ' background, leaving room for the title drawn at P_Top + 10.
        QuesTxt = NewTextBox(0, Convert.ToInt32((P_Top + 100) * ScreenRatio.ResolutionY), QuesBackImage.Width, QuesBackImage.Height - Convert.ToDouble(100 * ScreenRatio.ResolutionY), _
                                        1111, _
                                          "FontSize", "FFFFFF", _
                                          Convert.ToInt32(30 * ScreenRatio.ResolutionX), _
                                          TextAlignment.Center, Brushes.DarkGray, False, System.Windows.FlowDirection.RightToLeft, 10, TextWrapping.NoWrap, FontSetting.MainFont, False)
        ' This overrides the NoWrap passed to NewTextBox so long questions break into lines.
        QuesTxt.TextWrapping = TextWrapping.Wrap
        QuesTxt.FontWeight = FontWeights.Bold
        Dim rtu As Integer = QuesGrid.Children.Add(QuesTxt)

        QuesTitle = NewTextBox(0, Convert.ToInt32((P_Top + 10) * ScreenRatio.ResolutionY), QuesBackImage.Width, QuesBackImage.Height, _
                                        1120, _
                                          "FontSize", "FF0000", _
                                          Convert.ToInt32(40 * ScreenRatio.ResolutionX), _
                                          TextAlignment.Center, Brushes.Red, False, System.Windows.FlowDirection.RightToLeft, 10, TextWrapping.NoWrap, FontSetting.MainFont, False)


        QuesTitle.FontWeight = FontWeights.Bold
        Dim rtuu As Integer = QuesGrid.Children.Add(QuesTitle)

        ' Z-index 12 places this grid above the hint and info grids at 11. Its background is
        ' lighter (alpha 150) than the hint's (alpha 200).
        Panel.SetZIndex(QuesGrid, 12)
        QuesGrid.Background = New SolidColorBrush(Color.FromArgb(150, 100, 100, 100))

        Return QuesGrid

    End Function
    ''' <summary>
    ''' Builds the message overlay in MsgGrid with the same layout as ShowQuesGrid. The yes and no
    ''' images are replaced by a single centred P_message image that acts as the OK button and calls
    ''' MsgOk_Down.
    ''' </summary>
    Private Function ShowMsgGrid( _
                          ByVal P_Left As Integer, _
                            ByVal P_Top As Integer, _
                           ByVal P_message As String, _
                            ByVal P_Ima As String) As Grid
        Dim bi3 As New BitmapImage()
        bi3 = LoadBitmap(P_Ima, True)
        MsgBackImage = NewImage(0, Convert.ToInt32(P_Top * ScreenRatio.ResolutionY), bi3.PixelWidth, Convert.ToInt32(bi3.PixelHeight + 5 * ScreenRatio.ResolutionY), _
                                     1125, _
                                                                        P_Ima, False)
        Dim rtq As Integer = MsgGrid.Children.Add(MsgBackImage)
        With MsgGrid
            .Margin = New Thickness(P_Left, 0, 0, 0)
            .Width = ScreenWidth
            .Height = ScreenHeight
            .VerticalAlignment = Windows.VerticalAlignment.Top
            .HorizontalAlignment = HorizontalAlignment.Center
            .Visibility = Windows.Visibility.Hidden

        End With

        MsgIma = New Image
        MsgIma.HorizontalAlignment = Windows.HorizontalAlignment.Center


        bi3 = LoadBitmap(P_message, True)
        ' Like the question buttons, the OK image's top leaves 1.5 times its own bitmap height
        ' above the background's bottom edge.
        MsgIma = NewImage(0, Convert.ToInt32(MsgBackImage.Margin.Top + MsgBackImage.Height - bi3.PixelHeight * 1.5), 0, 0, _
                      1141, _
                                                                 P_message, False)

        MsgGrid.Children.Add(MsgIma)

        If isTouch Then
            AddHandler MsgIma.TouchDown, AddressOf MsgOk_Down
        Else
            AddHandler MsgIma.MouseDown, AddressOf MsgOk_Down
        End If

        ' The title and body text use the same offsets as the question grid, so both dialogs line
        ' up at the same P_Top.
        MsgTxt = NewTextBox(0, Convert.ToInt32((P_Top + 100) * ScreenRatio.ResolutionY), MsgBackImage.Width, MsgBackImage.Height - Convert.ToDouble(100 * ScreenRatio.ResolutionY), _
                                        1156, _
                                          "FontSize", "FFFFFF", _
                                          Convert.ToInt32(30 * ScreenRatio.ResolutionX), _
                                          TextAlignment.Center, Brushes.DarkGray, False, System.Windows.FlowDirection.RightToLeft, 10, TextWrapping.NoWrap, FontSetting.MainFont, False)
        MsgTxt.TextWrapping = TextWrapping.Wrap
        MsgTxt.FontWeight = FontWeights.Bold
        Dim rtu As Integer = MsgGrid.Children.Add(MsgTxt)

        MsgTitle = NewTextBox(0, Convert.ToInt32((P_Top + 10) * ScreenRatio.ResolutionY), MsgBackImage.Width, MsgBackImage.Height, _
                                        1166, _
                                          "FontSize", "FF0000", _
                                          Convert.ToInt32(40 * ScreenRatio.ResolutionX), _
                                          TextAlignment.Center, Brushes.Red, False, System.Windows.FlowDirection.RightToLeft, 10, TextWrapping.NoWrap, FontSetting.MainFont, False)


        MsgTitle.FontWeight = FontWeights.Bold
        Dim rtuu As Integer = MsgGrid.Children.Add(MsgTitle)

        Panel.SetZIndex(MsgGrid, 12)

        ' This grid uses the same z-index 12 and alpha-150 grey as the question grid. If both are
        ' visible, their order in the parent decides which one is drawn on top.
        MsgGrid.Background = New SolidColorBrush(Color.FromArgb(150, 100, 100, 100))
        Return MsgGrid

    End Function

End Class
End Namespace
