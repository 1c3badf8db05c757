' Shows a full-name entry screen with an on-screen keyboard and stores the typed name on the
' shared Travel object. On load it sizes and places the title, input and hint text, adds the form,
' input-box, delete and approve images to MainGrid, then builds the key images and labels in
' KeyGrid. Key and delete handlers share SelectedKey and KeyPressed: a press swaps in the
' highlighted image, and the release edits ActiveVal and copies it to InputTxt. Approve_Down
' validates InputTxt by travel mode and raises ApproveDown. Travel must be assigned before the
' page loads.
Imports System.Windows.Threading
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Media.Imaging
Imports Common


Namespace Brirezo
Public Class FullNamePage
    Public ImageDel As Image = New Image()
    Public Approve As Image = New Image()
    Public WhiteBoxIma As Image = New Image()
    ''' <summary>
    ''' Raised by Approve_Down with the accepted name, or with Nothing when the text fails the mode
    ''' check.
    ''' </summary>
    Public Event ApproveDown(FullName As String)
    Public Event DenyDown()
    ''' <summary>
    ''' Read in FullName_Loaded and written by Approve_Down, so it must be set before Loaded fires.
    ''' </summary>
    Public Travel As TravelModule.Travel
    ''' <summary>
    ''' Key images that CreateKeyboard places in its own order through the Image_Key_Nam array. Each
    ''' one's Name becomes the value that key types.
    ''' </summary>
    Private KeyImage01, KeyImage02, KeyImage03, KeyImage04 As New Image
    Private KeyImage05, KeyImage06, KeyImage07, KeyImage08 As New Image
    Private KeyImage09, KeyImage10, KeyImage11, KeyImage12 As New Image
    Private KeyImage13, KeyImage14, KeyImage15, KeyImage16 As New Image
    Private KeyImage17, KeyImage18, KeyImage19, KeyImage20 As New Image
    Private KeyImage21, KeyImage22, KeyImage23, KeyImage24 As New Image
    Private KeyImage25, KeyImage26, KeyImage27, KeyImage28 As New Image
    Private KeyImage29, KeyImage30, KeyImage31, KeyImage32 As New Image
    Private KeyImage33, KeyImage34 As New Image
    ''' <summary>
    ''' The image shown highlighted last. The next press or release restores its normal image by
    ''' testing its Name.
    ''' </summary>
    Public SelectedKey As Image = New Image()
    ''' <summary>
    ''' Base image names for normal, delete and wide keys. Appending string-table entry 2076 gives
    ''' the highlighted variant.
    ''' </summary>
    Public KeyImaName As String
    Public KeyDelImaName As String
    Public KeySpaceImaName As String
    ''' <summary>
    ''' The name being built. Only the key and delete release handlers change it, and each change is
    ''' mirrored into InputTxt.Text.
    ''' </summary>
    Public ActiveVal As String
    ''' <summary>
    ''' Checked before a key's text is appended, so a 24-character value still takes one more key
    ''' and can end longer than 25.
    ''' </summary>
    Private MaxNameLength As UShort = 25

    ''' <summary>
    ''' Stops the success branch of Approve_Down from raising ApproveDown a second time. Nothing in
    ''' this class resets it.
    ''' </summary>
    Public LastClick As Boolean

    Private Sub FullName_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded


        ' Fills the screen. Every later offset and font size is a design-space number multiplied
        ' by ScreenRatio.ResolutionX or ResolutionY.
        Width = ScreenWidth
        Height = ScreenHeight

        ' Z-index 10 puts the three text elements in front of siblings left at the default index,
        ' such as the images added below.
        Panel.SetZIndex(Title, 10)
        Panel.SetZIndex(InputTxt, 10)
        Panel.SetZIndex(HintTxt, 10)

        Dim BackGrBackCol As New ImageBrush With {
            .ImageSource = LoadBitmap(StringTable.GetString(24))
        }
        Background = BackGrBackCol

        MainGrid.VerticalAlignment = VerticalAlignment.Top
        MainGrid.HorizontalAlignment = HorizontalAlignment.Center
        MainGrid.Margin = New Thickness(0, 0, 0, 0)
        KeyGrid.Margin = New Thickness(0, 0, 0, 0)

        Dim TopMargin As Integer = 80

        Dim GraphicBmpImg As New BitmapImage
        ' With TopMargin 80, the tops fall at 360, 465 and 540 design units, scaled by
        ' ResolutionY.
        Title.Margin = New Thickness(0, CType(((TopMargin + 280) * ScreenRatio.ResolutionY), Double), 0, 0)
        InputTxt.Margin = New Thickness(0, CType(((TopMargin + 380 + 5) * ScreenRatio.ResolutionY), Double), 0, 0)
        HintTxt.Margin = New Thickness(0, CType(((TopMargin + 460) * ScreenRatio.ResolutionY), Double), 0, 0)

        Title.Text = StringTable.GetString(2922)
        HintTxt.Text = StringTable.GetString(2993)
        HintTxt.FontFamily = New FontFamily(StringTable.GetString(158))
        InputTxt.FontFamily = New FontFamily(StringTable.GetString(158))

        InputTxt.FontSize = CType((32 * ScreenRatio.ResolutionX), Double)
        HintTxt.FontSize = CType((32 * ScreenRatio.ResolutionX), Double)
        HintTxt.Foreground = Brushes.LimeGreen

        HintTxt.FlowDirection = FlowDirection.RightToLeft


        ' The images use the same TopMargin base as the text: the form at 320, the input box and
        ' delete key at 455, and approve at 610.
        Dim MainForm1 As Image = NewImage(0, TopMargin + 240, 0, 0, StringTable.GetString(1129), StringTable.GetString(3038), True)
        MainGrid.Children.Add(MainForm1)

        WhiteBoxIma = NewImage(0, TopMargin + 375, 0, 0, StringTable.GetString(1161), StringTable.GetString(1184), True)
        MainGrid.Children.Add(WhiteBoxIma)

        ImageDel = NewImage(500, TopMargin + 375, 70, 70, StringTable.GetString(1304), StringTable.GetString(1317), True)
        MainGrid.Children.Add(ImageDel)

        Approve = NewImage(0, TopMargin + 530, 0, 0, StringTable.GetString(819), StringTable.GetString(493), True)

        ' The isTouch flag picks touch or mouse events. Approve reacts only on release, so a press
        ' alone does nothing.
        If isTouch = True Then
            AddHandler Approve.TouchUp, AddressOf Approve_Down
        Else
            AddHandler Approve.MouseUp, AddressOf Approve_Down
        End If
        MainGrid.Children.Add(Approve)

        ' Delete needs both press and release: the press sets KeyPressed, and the release only
        ' deletes while that flag is set.
        If isTouch = True Then
            AddHandler ImageDel.TouchDown, AddressOf Ima_Del_Down
            AddHandler ImageDel.TouchUp, AddressOf Ima_Del_Up
        Else
            AddHandler ImageDel.MouseDown, AddressOf Ima_Del_Down
            AddHandler ImageDel.MouseUp, AddressOf Ima_Del_Up
        End If

        ' Stored before CreateKeyboard runs, because it and every press and release handler load
        ' these image names.
        KeyImaName = StringTable.GetString(2048)
        KeyDelImaName = StringTable.GetString(1317)
        KeySpaceImaName = StringTable.GetString(1044)

        ' Starts from any name already held on Travel, so returning to the page resumes editing
        ' instead of clearing.
        ActiveVal = If(Travel.FullName Is Nothing, "", Travel.FullName)
        InputTxt.Text = ActiveVal

        ' Places the keyboard's first row at 80 + 700 = 780 design units.
        CreateKeyboard(TopMargin + 700)

    End Sub

    ''' <summary>
    ''' Validates InputTxt by travel mode and publishes the result through ApproveDown.
    ''' </summary>
    Private Sub Approve_Down(sender As Image, e As EventArgs)

        ' Acts only when the sender's Name equals entry 819, the same entry passed to NewImage
        ' when Approve was created.
        If sender.Name = StringTable.GetString(819) Then
            ' Flight needs entry 146 somewhere in the text and at least 7 characters. Train and
            ' Bus need at least 5 characters. For example, a 4-character Train name falls to the
            ' Else branch. Because these are non-short-circuit And/Or, every mode test is
            ' evaluated.
            If (GlobalModule.Config.Mode = GlobalModule.TravelMode.Flight And
                    InputTxt.Text.Contains(StringTable.GetString(146)) And
                    InputTxt.Text.Length > 6) Or
                    (GlobalModule.Config.Mode = GlobalModule.TravelMode.Train And
                     (InputTxt.Text.Length > 4)) Or
                      (GlobalModule.Config.Mode = GlobalModule.TravelMode.Bus And
                     (InputTxt.Text.Length > 4)) Then
                Travel.FullName = InputTxt.Text
                ' The first valid approve raises the event. Later valid approves still overwrite
                ' Travel.FullName but raise nothing.
                If LastClick = False Then
                    LastClick = True
                    RaiseEvent ApproveDown(Travel.FullName)
                End If
            Else
                ' An invalid name clears Travel.FullName, and the event carries Nothing. This
                ' branch does not check or set LastClick.
                Travel.FullName = Nothing
                RaiseEvent ApproveDown(Travel.FullName)
            End If
        End If

    End Sub
    ''' <summary>
    ''' Set by any key or delete press and cleared by the next handled release. The flag is shared,
    ''' so a release on delete after a press on a letter key still deletes.
    ''' </summary>
    Private KeyPressed As Boolean

    ''' <summary>
    ''' On a release that follows a press, restores the previously highlighted key, shows the delete
    ''' image in its highlighted form, and removes one character.
    ''' </summary>
    Private Sub Ima_Del_Up(sender As Image, e As EventArgs)
        If KeyPressed = False Then

        Else
            KeyPressed = False
            Dim GraphicBmpImg As New BitmapImage
            ' The image for SelectedKey's normal look is chosen from its Name: containing entry
            ' 2020 gives the delete image, containing entry 2073 gives the wide key image, and
            ' anything else gives the normal key image.
            If SelectedKey IsNot Nothing Then
                If SelectedKey.Name.Contains(StringTable.GetString(2020)) Then
                    GraphicBmpImg = LoadBitmap(KeyDelImaName, True)
                ElseIf SelectedKey.Name.Contains(StringTable.GetString(2073)) Then
                    GraphicBmpImg = LoadBitmap(KeySpaceImaName, True)
                Else
                    GraphicBmpImg = LoadBitmap(KeyImaName, True)
                End If
                SelectedKey.Source = GraphicBmpImg
            End If

            GraphicBmpImg = New BitmapImage

            GraphicBmpImg = LoadBitmap(KeyDelImaName + StringTable.GetString(2076), True)
            ImageDel.Source = GraphicBmpImg

            ' After Ima_Del_Down, SelectedKey is already ImageDel, so the restore above acts on
            ' the delete key before it is highlighted again.
            SelectedKey = sender

            ' An empty value stays empty. Otherwise the last character is dropped, for example
            ' "ABC" becomes "AB".
            If ActiveVal.Length > 0 Then
                ActiveVal = ActiveVal.Substring(0, ActiveVal.Length - 1)
            End If

            InputTxt.Text = ActiveVal

        End If
    End Sub

    ''' <summary>
    ''' Stops any playing click or voice audio, queues the delete sound, and moves the highlight
    ''' from SelectedKey to the delete image.
    ''' </summary>
    Private Sub Ima_Del_Down(sender As Image, e As EventArgs)
        KeyPressed = True
        ClickPlayer.Stop()
        VoicePlayer.Stop()
        ' Invokes the member named by entry 1 on MainDispatcher through late binding, passing
        ' Background priority, a SetSound delegate and the sound. The sound therefore plays after
        ' the pending UI work.
        CallByName(MainDispatcher, StringTable.GetString(1), CallType.Method, DispatcherPriority.Background, New CalltheClick(AddressOf SetSound), Sounds.DeleteKey)

        Dim GraphicBmpImg As New BitmapImage

        If SelectedKey IsNot Nothing Then
            If SelectedKey.Name.Contains(StringTable.GetString(2020)) Then
                GraphicBmpImg = LoadBitmap(KeyDelImaName, True)
            ElseIf SelectedKey.Name.Contains(StringTable.GetString(2073)) Then
                GraphicBmpImg = LoadBitmap(KeySpaceImaName, True)
            Else
                GraphicBmpImg = LoadBitmap(KeyImaName, True)
            End If
            SelectedKey.Source = GraphicBmpImg
        End If

        SelectedKey = sender

        GraphicBmpImg = New BitmapImage

        GraphicBmpImg = LoadBitmap(KeyDelImaName + StringTable.GetString(2076), True)
        ImageDel.Source = GraphicBmpImg
    End Sub


    ''' <summary>
    ''' On a key press, restores the previous key's image, queues the key sound, and shows this key
    ''' highlighted, using the wide variant when the name contains entry 2073. No text changes until
    ''' the release.
    ''' </summary>
    Private Sub Ima_Key_Down(sender As Image, e As EventArgs)
        KeyPressed = True
        ClickPlayer.Stop()
        VoicePlayer.Stop()
        Dim GraphicBmpImg As New BitmapImage


        ' Undoes the previous highlight before SelectedKey is replaced, so only one key looks
        ' pressed at a time.
        If SelectedKey IsNot Nothing Then
            If SelectedKey.Name.Contains(StringTable.GetString(2020)) Then
                GraphicBmpImg = LoadBitmap(KeyDelImaName, True)
            ElseIf SelectedKey.Name.Contains(StringTable.GetString(2073)) Then
                GraphicBmpImg = LoadBitmap(KeySpaceImaName, True)
            Else
                GraphicBmpImg = LoadBitmap(KeyImaName, True)
            End If
            SelectedKey.Source = GraphicBmpImg
        End If

        SelectedKey = sender
        CallByName(MainDispatcher, StringTable.GetString(1), CallType.Method, DispatcherPriority.Background, New CalltheClick(AddressOf SetSound), Sounds.KeyPress)

        GraphicBmpImg = New BitmapImage

        If sender.Name.Contains(StringTable.GetString(2073)) Then
            GraphicBmpImg = LoadBitmap(KeySpaceImaName + StringTable.GetString(2076), True)
        Else
            GraphicBmpImg = LoadBitmap(KeyImaName + StringTable.GetString(2076), True)
        End If

        sender.Source = GraphicBmpImg


    End Sub

    ''' <summary>
    ''' On a release that follows a press, highlights the released key, makes it SelectedKey, and
    ''' appends its value while under the length limit. The key keeps its highlighted image until
    ''' the next press restores it.
    ''' </summary>
    Private Sub Ima_Key_Up(sender As Image, e As EventArgs)
        If KeyPressed = False Then

        Else
            KeyPressed = False


            Dim GraphicBmpImg As New BitmapImage
            If SelectedKey IsNot Nothing Then
                If SelectedKey.Name.Contains(StringTable.GetString(2020)) Then
                    GraphicBmpImg = LoadBitmap(KeyDelImaName, True)
                ElseIf SelectedKey.Name.Contains(StringTable.GetString(2073)) Then
                    GraphicBmpImg = LoadBitmap(KeySpaceImaName, True)
                Else
                    GraphicBmpImg = LoadBitmap(KeyImaName, True)
                End If
                SelectedKey.Source = GraphicBmpImg

            End If

            GraphicBmpImg = New BitmapImage

            If sender.Name.Contains(StringTable.GetString(2073)) Then
                GraphicBmpImg = LoadBitmap(KeySpaceImaName + StringTable.GetString(2076), True)
            Else
                GraphicBmpImg = LoadBitmap(KeyImaName + StringTable.GetString(2076), True)
            End If

            sender.Source = GraphicBmpImg


            SelectedKey = sender

            ' Text is added only below MaxNameLength. Key releases at the limit still update the
            ' images but leave ActiveVal unchanged.
            If ActiveVal.Length < MaxNameLength Then

                ' The typed value is the key's Name with entry 2083 removed. The key whose
                ' stripped name equals entry 2073 is handled on its own.
                If sender.Name.Replace(StringTable.GetString(2083), "") = StringTable.GetString(2073) Then
                    Dim ActiveStr As String = StringTable.GetString(146)
                    ' That key adds entry 146 only after at least one character, and only when the
                    ' last character is not already entry 146. So "" stays "" and a value ending
                    ' in entry 146 is left unchanged.
                    If ActiveVal.Length > 0 AndAlso ActiveVal.Substring(ActiveVal.Length - 1) <> StringTable.GetString(146) Then
                        ActiveVal = ActiveVal & ActiveStr
                    End If
                Else
                    Dim ActiveStr As String = sender.Name.Replace(StringTable.GetString(2083), "")
                    ActiveVal = ActiveVal & ActiveStr
                End If

                InputTxt.Text = ActiveVal
            End If

        End If
    End Sub

    ''' <summary>
    ''' Builds 33 key images and, for each, a read-only label of the same size, laid out in four
    ''' rows from TopMargin in KeyGrid.
    ''' </summary>
    Private Sub CreateKeyboard(TopMargin As Integer)
        Dim GraphicBmpImg As New BitmapImage


        ' The keyboard background image goes in first, 10 units above the first row, so the keys
        ' added later sit over it.
        Dim Image_Key_34 As Image = NewImage(0, TopMargin - 10, 0, 0, StringTable.GetString(2090), StringTable.GetString(2105), True)

        KeyGrid.Children.Add(Image_Key_34)

        ' Index i pairs Image_Key_Nam(i), Image_Key_Val(i), IntValX(i) and IntYX(i). All four
        ' 33-element arrays must stay in step.
        Dim Image_Key_Nam(32) As Image

        Image_Key_Nam(0) = KeyImage17
        Image_Key_Nam(1) = KeyImage23
        Image_Key_Nam(2) = KeyImage05
        Image_Key_Nam(3) = KeyImage18
        Image_Key_Nam(4) = KeyImage20
        Image_Key_Nam(5) = KeyImage25
        Image_Key_Nam(6) = KeyImage13
        Image_Key_Nam(7) = KeyImage15
        Image_Key_Nam(8) = KeyImage09
        Image_Key_Nam(9) = KeyImage16
        Image_Key_Nam(10) = KeyImage28
        Image_Key_Nam(11) = KeyImage01
        Image_Key_Nam(12) = KeyImage19
        Image_Key_Nam(13) = KeyImage04
        Image_Key_Nam(14) = KeyImage06
        Image_Key_Nam(15) = KeyImage07
        Image_Key_Nam(16) = KeyImage08
        Image_Key_Nam(17) = KeyImage10
        Image_Key_Nam(18) = KeyImage11
        Image_Key_Nam(19) = KeyImage12
        Image_Key_Nam(20) = KeyImage29
        Image_Key_Nam(21) = KeyImage26
        Image_Key_Nam(22) = KeyImage24
        Image_Key_Nam(23) = KeyImage33
        Image_Key_Nam(24) = KeyImage32
        Image_Key_Nam(25) = KeyImage31
        Image_Key_Nam(26) = KeyImage21
        Image_Key_Nam(27) = KeyImage03
        Image_Key_Nam(28) = KeyImage22
        Image_Key_Nam(29) = KeyImage02
        Image_Key_Nam(30) = KeyImage14
        Image_Key_Nam(31) = KeyImage34
        Image_Key_Nam(32) = KeyImage30

        Dim Image_Key_Val(32) As String
        Image_Key_Val(0) = StringTable.GetString(2536)
        Image_Key_Val(1) = StringTable.GetString(2545)
        Image_Key_Val(2) = StringTable.GetString(2554)
        Image_Key_Val(3) = StringTable.GetString(2563)
        Image_Key_Val(4) = StringTable.GetString(2572)
        Image_Key_Val(5) = StringTable.GetString(2581)
        Image_Key_Val(6) = StringTable.GetString(2590)
        Image_Key_Val(7) = StringTable.GetString(2599)
        Image_Key_Val(8) = StringTable.GetString(2608)
        Image_Key_Val(9) = StringTable.GetString(2617)
        Image_Key_Val(10) = StringTable.GetString(2626)
        Image_Key_Val(11) = StringTable.GetString(2635)
        Image_Key_Val(12) = StringTable.GetString(2644)
        Image_Key_Val(13) = StringTable.GetString(2653)
        Image_Key_Val(14) = StringTable.GetString(2662)
        Image_Key_Val(15) = StringTable.GetString(2671)
        Image_Key_Val(16) = StringTable.GetString(2680)
        Image_Key_Val(17) = StringTable.GetString(2689)
        Image_Key_Val(18) = StringTable.GetString(2698)
        Image_Key_Val(19) = StringTable.GetString(2707)
        Image_Key_Val(20) = StringTable.GetString(2716)
        Image_Key_Val(21) = StringTable.GetString(2725)
        Image_Key_Val(22) = StringTable.GetString(2734)
        Image_Key_Val(23) = StringTable.GetString(2743)
        Image_Key_Val(24) = StringTable.GetString(2752)
        Image_Key_Val(25) = StringTable.GetString(2761)
        Image_Key_Val(26) = StringTable.GetString(2770)
        Image_Key_Val(27) = StringTable.GetString(2779)
        Image_Key_Val(28) = StringTable.GetString(2788)
        Image_Key_Val(29) = StringTable.GetString(2797)
        Image_Key_Val(30) = StringTable.GetString(2806)
        Image_Key_Val(31) = StringTable.GetString(2815)
        Image_Key_Val(32) = StringTable.GetString(2824)

        Dim IntVal(21) As Integer
        Dim IntVal3(4) As Integer

        ' Two sets of column offsets, 158 units apart: set A runs from -750 to 830 (indexes 0 to
        ' 10), and set B from -800 to 780 (indexes 11 to 21), scaled by ResolutionX. Set B starts
        ' 50 units left of set A.
        For i1 = 0 To 10
            IntVal(i1) = CType(((-750 + 158 * i1) * ScreenRatio.ResolutionX), Integer)
        Next
        For i1 = 11 To 21
            IntVal(i1) = CType(((-800 + 158 * (i1 - 11)) * ScreenRatio.ResolutionX), Integer)
        Next


        ' Row tops are 138 units apart. With TopMargin 780 they sit at 780, 918, 1056 and 1194
        ' before scaling. The fifth value (index 4) is never used below.
        For i3 = 0 To 4
            IntVal3(i3) = CType(((TopMargin + 138 * i3) * ScreenRatio.ResolutionY), Integer)
        Next

        ' Keys 0 to 9 take the first 10 set-A columns. Keys 10 to 20 take all 11 set-B columns.
        ' Keys 21 to 31 take all 11 set-A columns. Key 32 reuses set-A column 5, which is (-750 +
        ' 790) = 40 units.
        Dim IntValX(32) As Integer
        IntValX(0) = IntVal(0)
        IntValX(1) = IntVal(1)
        IntValX(2) = IntVal(2)
        IntValX(3) = IntVal(3)
        IntValX(4) = IntVal(4)
        IntValX(5) = IntVal(5)
        IntValX(6) = IntVal(6)
        IntValX(7) = IntVal(7)
        IntValX(8) = IntVal(8)
        IntValX(9) = IntVal(9)
        IntValX(10) = IntVal(11)
        IntValX(11) = IntVal(12)
        IntValX(12) = IntVal(13)
        IntValX(13) = IntVal(14)
        IntValX(14) = IntVal(15)
        IntValX(15) = IntVal(16)
        IntValX(16) = IntVal(17)
        IntValX(17) = IntVal(18)
        IntValX(18) = IntVal(19)
        IntValX(19) = IntVal(20)
        IntValX(20) = IntVal(21)
        IntValX(21) = IntVal(0)
        IntValX(22) = IntVal(1)
        IntValX(23) = IntVal(2)
        IntValX(24) = IntVal(3)
        IntValX(25) = IntVal(4)
        IntValX(26) = IntVal(5)
        IntValX(27) = IntVal(6)
        IntValX(28) = IntVal(7)
        IntValX(29) = IntVal(8)
        IntValX(30) = IntVal(9)
        IntValX(31) = IntVal(10)
        IntValX(32) = IntVal(5)

        ' Rows hold 10, 11 and 11 keys, and key 32 sits alone on the fourth row.
        Dim IntYX(32) As Integer
        IntYX(0) = IntVal3(0)
        IntYX(1) = IntVal3(0)
        IntYX(2) = IntVal3(0)
        IntYX(3) = IntVal3(0)
        IntYX(4) = IntVal3(0)
        IntYX(5) = IntVal3(0)
        IntYX(6) = IntVal3(0)
        IntYX(7) = IntVal3(0)
        IntYX(8) = IntVal3(0)
        IntYX(9) = IntVal3(0)
        IntYX(10) = IntVal3(1)
        IntYX(11) = IntVal3(1)
        IntYX(12) = IntVal3(1)
        IntYX(13) = IntVal3(1)
        IntYX(14) = IntVal3(1)
        IntYX(15) = IntVal3(1)
        IntYX(16) = IntVal3(1)
        IntYX(17) = IntVal3(1)
        IntYX(18) = IntVal3(1)
        IntYX(19) = IntVal3(1)
        IntYX(20) = IntVal3(1)
        IntYX(21) = IntVal3(2)
        IntYX(22) = IntVal3(2)
        IntYX(23) = IntVal3(2)
        IntYX(24) = IntVal3(2)
        IntYX(25) = IntVal3(2)
        IntYX(26) = IntVal3(2)
        IntYX(27) = IntVal3(2)
        IntYX(28) = IntVal3(2)
        IntYX(29) = IntVal3(2)
        IntYX(30) = IntVal3(2)
        IntYX(31) = IntVal3(2)
        IntYX(32) = IntVal3(3)

        ' Each key's Name is set to its value string. The release handlers read Name both to type
        ' the key and to choose which image restores it.
        For i1 = 0 To Image_Key_Nam.Length - 1
            Image_Key_Nam(i1).Name = Image_Key_Val(i1)
            Image_Key_Nam(i1).VerticalAlignment = VerticalAlignment.Top
            Image_Key_Nam(i1).HorizontalAlignment = HorizontalAlignment.Center
            Image_Key_Nam(i1).Height = CType((150 * ScreenRatio.ResolutionY), Double)
            GraphicBmpImg = New BitmapImage

            ' The key named entry 2824 (index 32) gets the wide key image and a width of 525
            ' units. Every other key is 75 units wide.
            If Image_Key_Nam(i1).Name = StringTable.GetString(2824) Then
                GraphicBmpImg = LoadBitmap(KeySpaceImaName, True)
                Image_Key_Nam(i1).Width = CType((525 * ScreenRatio.ResolutionX), Double)
            Else
                GraphicBmpImg = LoadBitmap(KeyImaName, True)
                Image_Key_Nam(i1).Width = CType((75 * ScreenRatio.ResolutionX), Double)
            End If

            Image_Key_Nam(i1).Source = GraphicBmpImg


            ' The left margin offsets each key from the centred position. Negative values move it
            ' left.
            Image_Key_Nam(i1).Margin = New Thickness(IntValX(i1), IntYX(i1), 0, 0)
            KeyGrid.Children.Add(Image_Key_Nam(i1))

            If isTouch = True Then
                AddHandler Image_Key_Nam(i1).TouchDown, AddressOf Ima_Key_Down
                AddHandler Image_Key_Nam(i1).TouchUp, AddressOf Ima_Key_Up
            Else
                AddHandler Image_Key_Nam(i1).MouseDown, AddressOf Ima_Key_Down
                AddHandler Image_Key_Nam(i1).MouseUp, AddressOf Ima_Key_Up
            End If


            ' Each label shares the key's size and column, 40 units below the key's top. Hit
            ' testing, focus and editing are off so presses reach the image beneath.
            Dim TxKey As New TextBox
            TxKey.Background = Brushes.Transparent
            TxKey.TextAlignment = TextAlignment.Center

            TxKey.Height = Image_Key_Nam(i1).Height
            TxKey.Width = Image_Key_Nam(i1).Width


            ' The label shows what the key types, with entry 2083 removed. The key with value
            ' entry 2073 shows entry 146 instead, matching what Ima_Key_Up appends.
            If Image_Key_Val(i1).Replace(StringTable.GetString(2083), "") = StringTable.GetString(2073) Then
                TxKey.Text = StringTable.GetString(146)
            Else
                TxKey.Text = Image_Key_Val(i1).Replace(StringTable.GetString(2083), "")
            End If
            TxKey.VerticalAlignment = VerticalAlignment.Top
            TxKey.HorizontalAlignment = HorizontalAlignment.Center

            TxKey.Margin = New Thickness(IntValX(i1), CType((IntYX(i1) + (40 * ScreenRatio.ResolutionY)), Double), 0, 0)
            TxKey.IsHitTestVisible = False
            TxKey.Focusable = False
            TxKey.IsReadOnly = True

            TxKey.FontFamily = New FontFamily(StringTable.GetString(158))

            TxKey.FontSize = CType((42 * ScreenRatio.ResolutionX), Double)
            TxKey.BorderThickness = New Thickness(0)
            KeyGrid.Children.Add(TxKey)

        Next

    End Sub

End Class
End Namespace
