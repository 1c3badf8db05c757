' Lets the user pick a terminal, either as origin or as destination, from a paged grid of tiles.
' On load the page sizes itself to the screen, subscribes SetTravelCondition to the DataRecieve
' event of the module chosen by Setting.Business, and starts a thread running that module's
' GetDestinationTerminal. When data arrives, SetTravelCondition marshals it to MainDispatcher, and
' SetTerminals rebuilds the tiles for CurrentPage and then unsubscribes. The next and previous
' images change CurrentPage and redraw from the stored array. Tapping a tile raises ApproveDown at
' most once, with the terminal code taken from the tile's name.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Documents
Imports System.Windows.Media
Imports System.Windows.Media.Imaging
Imports System.Windows.Input

Namespace Brirezo
Public Class SelectTerminalPage


    ''' <summary>
    ''' Placeholder images keep ImaNex and ImaPre non-null until the Loaded handler replaces them
    ''' with positioned ones.
    ''' </summary>
    Public Sub New()
        ImaPre = New Image()
        ImaNex = New Image()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Destination is the tapped tile's name with the Resources("Terminal") prefix removed, which
    ''' is the Abb for Nira and the CityCode otherwise. Ori_Des echoes the page mode.
    ''' </summary>
    Public Shadows Event ApproveDown(ByVal Destination As String, ByVal Ori_Des As Boolean)


    Private Sub SelectTerminal_Loaded(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles Me.Loaded
        Me.Width = ScreenWidth
        Me.Height = ScreenHeight

        Dim _iMa As New ImageBrush(New BitmapImage(New Uri((System.AppDomain.CurrentDomain.BaseDirectory & Resources("Background")))))
        Me.Background = _iMa
        MainGrid.VerticalAlignment = VerticalAlignment.Top
        MainGrid.HorizontalAlignment = HorizontalAlignment.Center
        MainGrid.Margin = New Thickness(0, 0, 0, 0)
        MainWindow.HintGrid.Margin = New Thickness(0, 0, 0, 0)
        MainWindow.HintGrid.Visibility = Windows.Visibility.Visible


        ' These flags are reversed in SetTerminals once data arrives (ThreadActive False,
        ' da_Finished True).
        MainWindow.ThreadActive = True
        MainWindow.da_Finished = False
        MainWindow.da1_Completed(Nothing, Nothing)


        ' Only one module's event is hooked here. The same business chain is repeated in
        ' SetTerminals to remove the handler, so the two chains must be kept in step.
        If Setting.Business = eBusiness.Valnelor Then
            AddHandler ValnelorModule.DataRecieve, AddressOf SetTravelCondition
            tThread = New System.Threading.Thread(AddressOf ValnelorModule.GetDestinationTerminal)
        ElseIf Setting.Business = eBusiness.Nira Then
            AddHandler NiraModule.DataRecieve, AddressOf SetTravelCondition
            tThread = New System.Threading.Thread(AddressOf NiraModule.GetDestinationTerminal)
        ElseIf Setting.Business = eBusiness.Brirezo724 Then
            AddHandler Brirezo724Module.DataRecieve, AddressOf SetTravelCondition
            tThread = New System.Threading.Thread(AddressOf Brirezo724Module.GetDestinationTerminal)
        ElseIf Setting.Business = eBusiness.MagicalTech Or Setting.Business = eBusiness.Fadak Then
            AddHandler IxmemexModule.DataRecieve, AddressOf SetTravelCondition
            tThread = New System.Threading.Thread(AddressOf IxmemexModule.GetDestinationTerminal)
        End If

        ' Ori_Des must be set before the page loads, because it picks the title and layout here.
        ' Origin mode passes _TravelCondition.Origin to the parameterized thread start, while
        ' destination mode hides InfoGrid and starts the thread without an argument.
        If Ori_Des Then
            Title.Margin = New Thickness(0, 210 * ScreenRatio.ResolutionY, 0, 0)
            Title.Foreground = Brushes.Blue
            Title.Text = Resources("MsgOrigin")
            tThread.Start(_TravelCondition.Origin)
        Else
            MainWindow.InfoGrid.Visibility = Windows.Visibility.Hidden
            Title.Margin = New Thickness(0, 150 * ScreenRatio.ResolutionY, 0, 0)
            Title.Foreground = Brushes.Green
            Title.Text = Resources("MsgDestination")
            tThread.Start()
        End If
        'want Add Image

        Dim ImaSize As BitmapImage = LoadBitmap(Resources("BluePath") & "\Previous.png", True)

        ' The Y value is ScreenHeight minus 1.7 image heights, so a 100 px image on a 1080 px
        ' screen gives 910. The X offsets -50-width and +50+width put the two buttons at mirrored
        ' offsets.
        ImaNex = NewImage(-50 - ImaSize.PixelWidth, CInt(ScreenHeight - 1.7 * ImaSize.PixelHeight), 0, 0, "ImaNex", Resources("BluePath") & "\Next.png", False)
        ImaNex.Visibility = Windows.Visibility.Hidden
        MainGrid.Children.Add(ImaNex)
        ' Touch devices use TouchUp and other devices use MouseUp, so each image gets exactly one
        ' handler.
        If isTouch Then
            AddHandler ImaNex.TouchUp, AddressOf TravelNexPre_Down
        Else
            AddHandler ImaNex.MouseUp, AddressOf TravelNexPre_Down
        End If

        ImaPre = NewImage(+50 + ImaSize.PixelWidth, CInt(ScreenHeight - 1.7 * ImaSize.PixelHeight), 0, 0, "ImaPre", Resources("BluePath") & "\Previous.png", False)

        ImaPre.Visibility = Windows.Visibility.Hidden
        MainGrid.Children.Add(ImaPre)
        If isTouch Then
            AddHandler ImaPre.TouchUp, AddressOf TravelNexPre_Down
        Else
            AddHandler ImaPre.MouseUp, AddressOf TravelNexPre_Down
        End If

        ' Unlike the image Y values, this Y is divided by ScreenRatio.ResolutionY before being
        ' passed to NewTextBox.
        PageTxt = NewTextBox(0, CInt((ScreenHeight - 1.7 * ImaSize.PixelHeight) / ScreenRatio.ResolutionY), 100, 50, 1, Resources("OnPage"), Resources("Yekan"), 40, TextAlignment.Center, Brushes.Black, True, FlowDirection.LeftToRight, 0, TextWrapping.NoWrap, TextBoxStyle.Normal, False)

        MainGrid.Children.Add(PageTxt)

        PageTxt.Visibility = Windows.Visibility.Hidden

        ' Both sizes are multiples of three, so every full page fills whole rows of three tiles:
        ' 11 rows for origin and 12 for destination.
        MaxEachPage = If(Ori_Des, 33, 36)

    End Sub

    Public ImaNex, ImaPre As Image
    Public PageTxt As TextBox

    Public _TravelCondition As TravelModule.TravelCondition

    ''' <summary>
    ''' This is set on the first tile tap and is never cleared within this class, so ApproveDown
    ''' fires at most once per page instance.
    ''' </summary>
    Public LastClick As Boolean

    ''' <summary>
    ''' Clicks are ignored until SetTerminals has run once. Showing ImaPre here is redundant,
    ''' because SetTerminals recomputes both button visibilities from CurrentPage.
    ''' </summary>
    Private Sub TravelNexPre_Down(ByVal sender As Image, ByVal e As EventArgs)
        If Not Load Then Exit Sub
        Select Case sender.Name
            Case "ImaNex"
                CurrentPage += 1
                ImaPre.Visibility = Windows.Visibility.Visible
            Case "ImaPre"
                CurrentPage -= 1
        End Select
        SetTerminals(_Terminal)
    End Sub

    Private _Terminal() As TravelModule.Terminal

    Public Load As Boolean

    Dim MaxEachPage As Integer
    Dim CurrentPage As Integer

    Dim tThread As System.Threading.Thread

    ''' <summary>
    ''' Invoke runs SetTerminals on MainDispatcher, because the grid's elements may only be changed
    ''' from the dispatcher's thread.
    ''' </summary>
    Private Sub SetTravelCondition(ByVal Terminal() As TravelModule.Terminal)
        _Terminal = Terminal
        MainDispatcher.Invoke(Windows.Threading.DispatcherPriority.Background, New SetTerminals_(AddressOf SetTerminals), Terminal)
    End Sub


    Private Delegate Sub SetTerminals_(ByVal _Terminal() As TravelModule.Terminal)

    Private Sub SetTerminals(ByVal _Terminal() As TravelModule.Terminal)
        Try
            Load = True
            ' CurrentPage is zero-based, so the displayed number is one higher.
            PageTxt.Text = CurrentPage + 1
            Me._Terminal = _Terminal
            MainWindow.HintGrid.Visibility = Windows.Visibility.Hidden
            MainWindow.ThreadActive = False
            MainWindow.da_Finished = True

            ' A service error arrives in the first element's Error field, and in that case the
            ' existing tiles are left untouched.
            If _Terminal IsNot Nothing AndAlso _Terminal.Length > 0 AndAlso _Terminal(0).Error <> "" Then
                MainWindow.MsgShow(_Terminal(0).Error, True, MsgBoxStyle.Exclamation, Resources("MsgWarning"), 0)
            Else
                ' Old tiles and labels are found by their name prefixes and collected into lists
                ' first, because removing them while enumerating MainGrid.Children would break the
                ' enumeration.
                Dim _ImaTerminal As New List(Of Image)
                For Each _UCElement As Image In MainGrid.Children.OfType(Of Image)()
                    If _UCElement.Name.Contains(Resources("Terminal")) Then _ImaTerminal.Add(_UCElement)
                Next
                For Each _ImaDel As Image In _ImaTerminal
                    MainGrid.Children.Remove(_ImaDel)
                Next
                Dim _TxtTerminal As New List(Of TextBox)
                For Each _UCElement As TextBox In MainGrid.Children.OfType(Of TextBox)()
                    If _UCElement.Name.Contains(Resources("TerminalName")) Then _TxtTerminal.Add(_UCElement)
                Next
                For Each _TxtDel As TextBox In _TxtTerminal
                    MainGrid.Children.Remove(_TxtDel)
                Next
                Dim Ima As Image
                If _Terminal Is Nothing OrElse _Terminal.Length = 0 Then
                    MainWindow.MsgShow(Resources("NotFindTerminal"), True, MsgBoxStyle.Exclamation, Resources("MsgWarning"), 0)
                ElseIf _Terminal(0).Error <> "" Then
                    MainWindow.MsgShow(_Terminal(0).Error, True, MsgBoxStyle.Exclamation, Resources("MsgWarning"), 0)
                Else
                    ' The entries map i Mod 3 to a column of centre, left, right. For example, i =
                    ' 4 gives 4 Mod 3 = 1, which selects -1, the left column.
                    Dim j() As Integer = {0, -1, 1}

                    If _Terminal.Count > MaxEachPage Then
                        PageTxt.Visibility = Windows.Visibility.Visible
                    Else
                        PageTxt.Visibility = Windows.Visibility.Hidden
                    End If

                    ' Next shows only when items remain beyond this page. With 40 terminals and 36
                    ' per page, page 0 gives 40 > 36, so it is visible; page 1 gives 40 - 36 = 4,
                    ' so it is hidden.
                    If _Terminal.Count - CurrentPage * MaxEachPage > MaxEachPage Then
                        ImaNex.Visibility = Windows.Visibility.Visible
                    Else
                        ImaNex.Visibility = Windows.Visibility.Hidden
                    End If
                    If CurrentPage > 0 Then
                        ImaPre.Visibility = Windows.Visibility.Visible
                    Else
                        ImaPre.Visibility = Windows.Visibility.Hidden
                    End If



                    ' The last index shown is inclusive. In the 40-terminal example, page 0 draws
                    ' 0 to 35 and page 1 draws 36 to 39.
                    Dim _Start As Integer = 0 + (CurrentPage * MaxEachPage), _EndNot As Integer
                    If _Terminal.Count - CurrentPage * MaxEachPage > MaxEachPage Then
                        _EndNot = MaxEachPage + CurrentPage * MaxEachPage - 1
                    Else
                        _EndNot = _Terminal.Count - 1
                    End If
                    For i As Integer = _Start To _EndNot
                        Dim bi3 As BitmapImage = LoadBitmap(Resources("TerminalSmall"), True)
                        ' The row is the index within the page divided by 3, spaced by tile height
                        ' minus 3, below a top offset of 300 (origin) or 250 (destination) scaled
                        ' by ResolutionY. The tile name carries the code that Terminal_Down later
                        ' strips.
                        Ima = NewImage(j(i Mod 3) * (bi3.PixelWidth + 3) * 2, CInt(((i - (CurrentPage * MaxEachPage)) \ 3) * (bi3.PixelHeight - 3) + If(Ori_Des, 300, 250) * ScreenRatio.ResolutionY), bi3.PixelWidth, bi3.PixelHeight - 10, Resources("Terminal") & If(Setting.Business = eBusiness.Nira, _Terminal(i).Abb, _Terminal(i).CityCode), If(Ori_Des, Resources("TerminalOrigin"), Resources("TerminalSmall")), False)
                        MainGrid.Children.Add(Ima)
                        If isTouch Then
                            AddHandler Ima.TouchDown, AddressOf Terminal_Down
                        Else
                            AddHandler Ima.MouseDown, AddressOf Terminal_Down
                        End If

                        Dim _Cost As Decimal = 0
                        Dim drawFont As System.Drawing.Font
                        ' The bitmap and Graphics exist only to measure text. Starting at 42, the
                        ' font shrinks one point at a time until the city name is narrower than
                        ' the tile. Each step adds 0.7 to _Cost, which lowers the label: three
                        ' shrinks give size 39 and an offset of (13 + 2.1) * ResolutionY.
                        Dim _GDI As New System.Drawing.Bitmap(CInt(Ima.Width), 2200)
                        Dim g As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(_GDI)
                        Dim fSize As Integer = 42
                        While 1 = 1
                            drawFont = New System.Drawing.Font(CStr(Resources("Yekan")), fSize, System.Drawing.FontStyle.Bold)
                            Dim sizeF As New System.Drawing.SizeF()
                            Dim drawFormat As New System.Drawing.StringFormat()
                            drawFormat.FormatFlags = System.Drawing.StringFormatFlags.LineLimit
                            sizeF = g.MeasureString(_Terminal(i).CityName_Fa, drawFont, ScreenWidth, drawFormat)
                            If sizeF.Width >= Ima.Width Then
                                drawFont.Dispose()
                                fSize -= 1
                                _Cost += 0.7
                            Else
                                Exit While
                            End If
                        End While
                        drawFont.Dispose()
                        g.Dispose()
                        _GDI.Dispose()

                        ' The label sits on the tile's margin with the fitted size scaled by
                        ' ResolutionX. It is named with the CityCode even for Nira, whose tile
                        ' uses the Abb.
                        Dim TxtTerminal As TextBox = NewTextBox(CInt(Ima.Margin.Left), CInt(Ima.Margin.Top + (CDec(13 + _Cost) * ScreenRatio.ResolutionY)), Ima.Width, Ima.Height, _Terminal(i).CityName_Fa, Resources("TerminalName") & _Terminal(i).CityCode, Resources("Yekan"), CInt(fSize * ScreenRatio.ResolutionX), TextAlignment.Center, Brushes.Black, False, FlowDirection.LeftToRight, 0, TextWrapping.NoWrap, TextBoxStyle.Normal, False)
                        TxtTerminal.FlowDirection = Windows.FlowDirection.RightToLeft
                        TxtTerminal.FontWeight = FontWeights.Bold
                        MainGrid.Children.Add(TxtTerminal)

                    Next
                End If

                ' For these two businesses, a single terminal is chosen automatically by passing
                ' the last tile created, Ima. This works because Load was already set at the top
                ' of this method.
                If (Setting.Business = eBusiness.MagicalTech Or Setting.Business = eBusiness.Fadak) AndAlso _Terminal IsNot Nothing AndAlso _Terminal.Length = 1 Then Terminal_Down(Ima, Nothing)
            End If

            ' The handler is removed after the first delivery, so paging redraws only from the
            ' stored _Terminal array.
            If Setting.Business = eBusiness.Valnelor Then
                RemoveHandler ValnelorModule.DataRecieve, AddressOf SetTravelCondition
            ElseIf Setting.Business = eBusiness.Nira Then
                RemoveHandler NiraModule.DataRecieve, AddressOf SetTravelCondition
            ElseIf Setting.Business = eBusiness.Brirezo724 Then
                RemoveHandler Brirezo724Module.DataRecieve, AddressOf SetTravelCondition
            ElseIf Setting.Business = eBusiness.MagicalTech Or Setting.Business = eBusiness.Fadak Then
                RemoveHandler IxmemexModule.DataRecieve, AddressOf SetTravelCondition
            End If
        Catch ex As Exception
            ' Any exception during the rebuild is reported in a message box instead of propagating
            ' to the dispatcher.
            MainWindow.MsgShow(ex.Message, True, MsgBoxStyle.Exclamation, "", 0)
        End Try
    End Sub


    Private Sub Terminal_Down(ByVal sender As Image, ByVal e As EventArgs)
        ' Both guards are required: data must be loaded, and no earlier tap may have been
        ' accepted.
        If Load AndAlso Not LastClick Then
            LastClick = True
            RaiseEvent ApproveDown(sender.Name.Replace(Resources("Terminal"), ""), Ori_Des)
        End If
    End Sub

    ''' <summary>
    ''' Set by the caller before Loaded runs. True selects origin mode, which changes the title, the
    ''' thread argument, the page size and the tile image.
    ''' </summary>
    Public Ori_Des As Boolean
End Class
End Namespace
