' Runs a full-screen page where the user enters an ID code and two name fields for each passenger,
' up to nine, on on-screen keypads, and then hands the filled Travel back through the ApproveDown
' event. The Loaded handler lays out the tabs, field boxes and keypads, seeds a Passenger array
' from Travel.SelectedSeats, and calls Butt_Down with Nothing to draw the first step. Butt_Down is
' a step machine over _Step, where step 3 * n + f means passenger n and field f. Each approve
' press saves, looks up or advances, while taps on a field or a tab rewrite _Step and re-enter it.
' The key and delete handlers edit EnteredTxt and mirror it into ActiveTxt, and the TextChanged
' handler refits the name fonts to the box width.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Media.Imaging

Namespace Brirezo
Public Class EnterPassengerDataPage
    ''' <summary>
    ''' ImageDel is the delete key, Approve the hidden image that Butt_Down treats as the default
    ''' sender, and WhiteBoxIma the highlight moved behind the active field; Loaded replaces all
    ''' three with NewImage results.
    ''' </summary>
    Public ImageDel As New Image, Approve As New Image, WhiteBoxIma As New Image
    ''' <summary>
    ''' Raised at most once per page because LastClick guards it: with the filled Travel when every
    ''' passenger is complete, or with Nothing from Butt_Down's fallback branch.
    ''' </summary>
    Public Event ApproveDown(ByVal Travel As TravelModule.Travel)
    Public Sub New()

        ' This call is required by the designer.

        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub
    ''' <summary>
    ''' Loaded reads these to size the list, with the sum capped at 9. Butt_Down reads them to give
    ''' each passenger an age category by position: the first AdultNum are adults, then ChildNum
    ''' children, then infants. They must be set before the page loads.
    ''' </summary>
    Public AdultNum, ChildNum, InfantNum As UInt16
    ''' <summary>
    ''' _Step is always one past the step on screen, because Butt_Down increments it after drawing.
    ''' A step s means passenger s \ 3 and field s Mod 3, where 0 is the ID code and 1 and 2 are the
    ''' two name fields. Example: after the first name field of passenger index 1 is drawn, _Step is
    ''' 5.
    ''' </summary>
    Public _Step As Integer
    ''' <summary>
    ''' Holds the step last drawn. Butt_Down reloads the boxes from Passengers only when _lastStep \
    ''' 3 differs from the passenger about to be shown, and Loaded sets it to -3 so that -3 \ 3 = -1
    ''' never matches passenger 0.
    ''' </summary>
    Public _lastStep As Integer
    ''' <summary>
    ''' Width of the background strip behind the tabs; Butt_Down measures the selected-tab highlight
    ''' offset from it.
    ''' </summary>
    Public BackWidth As Integer
    ''' <summary>
    ''' Must be set before load. Butt_Down writes names and codes into Travel.SelectedSeats at each
    ''' passenger index, so SelectedSeats needs an entry for every passenger that gets saved.
    ''' </summary>
    Public Travel As TravelModule.Travel
    ''' <summary>
    ''' Adults plus children plus infants, capped at 9 in Loaded; it bounds both Passengers and the
    ''' number of tabs.
    ''' </summary>
    Dim PassengerCount As Integer

    ''' <summary>
    ''' Key images for the digit pad and the Latin letter pad. CreateNumberKey and CreateKeyBoardKey
    ''' place them, and each key's name decides which character a press adds.
    ''' </summary>
    Dim Key0 As New Image, Key1 As New Image, Key2 As New Image, Key3 As New Image, Key4 As New Image
    Dim Key5 As New Image, Key6 As New Image, Key7 As New Image, Key8 As New Image, Key9 As New Image
    Dim KeyA As New Image, KeyB As New Image, KeyC As New Image, KeyD As New Image, KeyE As New Image
    Dim KeyF As New Image, KeyG As New Image, KeyH As New Image, KeyI As New Image, KeyJ As New Image
    Dim KeyK As New Image, KeyL As New Image, KeyM As New Image, KeyN As New Image, KeyO As New Image
    Dim KeyP As New Image, KeyQ As New Image, KeyR As New Image, KeyS As New Image, KeyT As New Image
    Dim KeyU As New Image, KeyV As New Image, KeyW As New Image, KeyX As New Image, KeyY As New Image
    Dim KeyZ As New Image
    ''' <summary>
    ''' Key images for the pad built by CreateFaaleKey, including KeySpace. The array there holds
    ''' these same objects, so the properties it sets land on these fields.
    ''' </summary>
    Dim FaKey11 As New Image, FaKey29 As New Image, FaKey27 As New Image, FaKey13 As New Image, FaKey02 As New Image
    Dim FaKey14 As New Image, FaKey15 As New Image, FaKey16 As New Image, FaKey08 As New Image, FaKey17 As New Image
    Dim FaKey18 As New Image, FaKey19 As New Image, FaKey06 As New Image, FaKey30 As New Image, FaKey07 As New Image
    Dim FaKey09 As New Image, FaKey00 As New Image, FaKey03 As New Image, FaKey12 As New Image, FaKey04 As New Image
    Dim FaKey26 As New Image, FaKey28 As New Image, FaKey01 As New Image, FaKey22 As New Image, FaKey05 As New Image
    Dim FaKey21 As New Image, KeySpace As New Image, FaKey10 As New Image, FaKey20 As New Image, FaKeyExtra As New Image
    Dim FaKey25 As New Image, FaKey24 As New Image, FaKey23 As New Image, FaKey31 As New Image

    ''' <summary>
    ''' A key or delete press sets this and the matching release clears it, so a release only edits
    ''' text when a press on a key came first.
    ''' </summary>
    Dim firstclick As Boolean
    ''' <summary>
    ''' The text box that currently receives typed characters; Butt_Down switches it between
    ''' TxtMelliCode and the two name boxes.
    ''' </summary>
    Public ActiveTxt As TextBox
    ''' <summary>
    ''' Holds the typed characters without padding. Key and delete releases edit this and copy it
    ''' into ActiveTxt, and they pad the ID box with FindWord(1600) up to ActiveisChangable
    ''' characters.
    ''' </summary>
    Dim EnteredTxt As String = ""
    ''' <summary>
    ''' Maximum length of EnteredTxt: Butt_Down sets 10 for the ID step and 20 for the name steps.
    ''' </summary>
    Dim ActiveisChangable As UInt16 = 10
    ''' <summary>
    ''' Has one entry per passenger, indexed by _Step \ 3. Butt_Down fills it from lookups and typed
    ''' text, and copies it back to Travel.SelectedSeats.
    ''' </summary>
    Dim Passengers() As IxmemexModule.Passenger
    ''' <summary>
    ''' These file names restore a key to its unpressed look; appending FindWord(2076) gives the
    ''' pressed look. Butt_Down switches KeyImaName according to whether the ID box is active.
    ''' </summary>
    Public KeyImaName As String
    Public KeyDelImaName As String
    Public KeySpaceImaName As String
    ''' <summary>
    ''' Becomes True the first time ApproveDown is raised and is never reset here, so further
    ''' presses on the final step raise nothing.
    ''' </summary>
    Public LastClick As Boolean
    ''' <summary>
    ''' The font size the name boxes start with, read at the end of Loaded; the TextChanged handler
    ''' never grows a font past it.
    ''' </summary>
    Dim MaxTitleSize As Integer
    ''' <summary>
    ''' Tracks whether TxtInput has focus; only its two focus handlers set it.
    ''' </summary>
    Public LostFocus As Boolean
    ''' <summary>
    ''' Has the same effect as the Projects.DraravoTour setting: the ID code is the only required
    ''' field, the name steps are skipped, and the IDs are joined into Travel.MelliCode.
    ''' </summary>
    Public MelliCodeOnly As Boolean
    ''' <summary>
    ''' Copied from AppConfig on load. When True, the last-name field comes before the first-name
    ''' field, both on screen and in step order; when False, the order is swapped.
    ''' </summary>
    Dim isSampleLastName As Boolean

    ''' <summary>
    ''' Builds the whole page and ends by calling Butt_Down with Approve and Nothing, which draws
    ''' the first passenger's ID step without saving anything. Order matters here: Passengers must
    ''' be sized and the tabs placed before that call, and MaxTitleSize is read only after the boxes
    ''' are set up.
    ''' </summary>
    Private Sub SelectAirport_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        isSampleLastName = AppConfig.isSampleLastName
        TxtInput.Opacity = 1
        TxtInput.Width = 100
        KeySpaceImaName = FindFileForWindth(1044)
        _lastStep = -3
        Me.Width = ScreenWidth
        Me.Height = ScreenHeight
        ' A ZIndex of 10 draws these controls above sibling elements that keep the default of 0.
        Canvas.SetZIndex(Title, 10)
        Canvas.SetZIndex(TxtSelectedTab, 10)
        Canvas.SetZIndex(ImaSelectedTab, 10)
        Canvas.SetZIndex(TxtMelliCode, 10)
        Canvas.SetZIndex(TxtLastName, 10)
        Canvas.SetZIndex(TxtFirstName, 10)
        Canvas.SetZIndex(ImaMelliCode, 10)
        Canvas.SetZIndex(ImaLastName, 10)
        Canvas.SetZIndex(ImaFirstName, 10)
        Canvas.SetZIndex(KeyGrid, 10)
        Canvas.SetZIndex(NumGrid, 10)

        '-------------------------------------------------------
        '---------- Calculating Size of Window -----------------
        '-------------------------------------------------------
        Dim imageBrush As New Media.ImageBrush(LoadBitmap(FindFileForWindth(24)))
        Me.Background = imageBrush
        Me.MainGrid.VerticalAlignment = Windows.VerticalAlignment.Top
        Me.MainGrid.HorizontalAlignment = Windows.HorizontalAlignment.Center
        MainGrid.Margin = New Thickness(0, 0, 0, 0)
        KeyGrid.Margin = New Thickness(0, 0, 0, 0)
        NumGrid.Margin = New Thickness(0, 0, 0, 0)


        '-------------------------------------------------------
        '---------- Making and drawing Tabs --------------------
        '-------------------------------------------------------
        Dim Img As New BitmapImage
        ' Vertical anchor in design units. Each Y position below is Topp plus an offset,
        ' multiplied by ScreenRatio.ResolutionY where it is scaled here. Example: the ID box sits
        ' at (300 + 300) * ResolutionY.
        Dim Topp As Integer = 300
        Title.Margin = New Thickness(0, (Topp + 200) * ScreenRatio.ResolutionY, 0, 0)
        TxtMelliCode.Margin = New Thickness(0, (Topp + 300) * ScreenRatio.ResolutionY, 0, 0)
        ImaMelliCode.Margin = New Thickness(-600 * ScreenRatio.ResolutionX, (Topp + 300) * ScreenRatio.ResolutionY, 0, 0)
        ' The name box placed 100 units below the ID box is the one entered first, and Butt_Down's
        ' step order follows the same isSampleLastName choice.
        If isSampleLastName = True Then
            TxtLastName.Margin = New Thickness(0, (Topp + 400) * ScreenRatio.ResolutionY, 0, 0)
            ImaLastName.Margin = New Thickness(-600 * ScreenRatio.ResolutionX, (Topp + 400) * ScreenRatio.ResolutionY, 0, 0)
            TxtFirstName.Margin = New Thickness(0, (Topp + 500) * ScreenRatio.ResolutionY, 0, 0)
            ImaFirstName.Margin = New Thickness(-600 * ScreenRatio.ResolutionX, (Topp + 500) * ScreenRatio.ResolutionY, 0, 0)
        Else
            TxtFirstName.Margin = New Thickness(0, (Topp + 400) * ScreenRatio.ResolutionY, 0, 0)
            ImaFirstName.Margin = New Thickness(-600 * ScreenRatio.ResolutionX, (Topp + 400) * ScreenRatio.ResolutionY, 0, 0)
            TxtLastName.Margin = New Thickness(0, (Topp + 500) * ScreenRatio.ResolutionY, 0, 0)
            ImaLastName.Margin = New Thickness(-600 * ScreenRatio.ResolutionX, (Topp + 500) * ScreenRatio.ResolutionY, 0, 0)
        End If
        ' The three field images share one bitmap and take its pixel size. Butt_Down later gives
        ' another bitmap to fields whose box is gray.
        Img = LoadBitmap(FindFileForWindth(1063), True)
        ImaMelliCode.Width = Img.PixelWidth
        ImaMelliCode.Height = Img.PixelHeight
        ImaMelliCode.Source = Img
        ImaLastName.Width = Img.PixelWidth
        ImaLastName.Height = Img.PixelHeight
        ImaLastName.Source = Img
        ImaFirstName.Width = Img.PixelWidth
        ImaFirstName.Height = Img.PixelHeight
        ImaFirstName.Source = Img

        ImaSelectedTab.Margin = New Thickness(0, Topp * ScreenRatio.ResolutionY, 0, 0)
        Img = LoadBitmap(FindFileForWindth(1096), True)
        ImaSelectedTab.Width = Img.PixelWidth
        ImaSelectedTab.Height = Img.PixelHeight
        ImaSelectedTab.Source = Img
        ' The Y argument divides the highlight height back by ResolutionY, so the strip starts
        ' directly under the tab highlight in design units.
        Dim BackImage As Image = NewImage(0, Topp + ImaSelectedTab.Height / ScreenRatio.ResolutionY, 0, 0, FindFileForWindth(1129), FindFileForWindth(1144), True)
        BackWidth = BackImage.Width
        ' X of the first tab in design units: the width of the strip left free beside the
        ' highlight, with the scaling taken back out. Each later tab steps left from here.
        Dim StartOfSelectedTabs As Integer = (BackWidth - ImaSelectedTab.Width) / ScreenRatio.ResolutionX
        MainGrid.Children.Add(BackImage)
        WhiteBoxIma = NewImage(0, 5 + Topp + ImaSelectedTab.Height / ScreenRatio.ResolutionY, 0, 0, FindFileForWindth(1161), FindFileForWindth(1184), True)
        ' Narrows the white box to 1/1.2 of its loaded width; Butt_Down derives ImageDel's X from
        ' this width.
        WhiteBoxIma.Width /= 1.2
        MainGrid.Children.Add(WhiteBoxIma)

        Dim FinalImage As Image, i As Integer
        ' Example: 3 adults, 4 children and 5 infants give 12, which is capped to 9, so Passengers
        ' gets indexes 0 to 8.
        PassengerCount = AdultNum + ChildNum + InfantNum
        PassengerCount = If(PassengerCount <= 9, PassengerCount, 9)
        ReDim Passengers(PassengerCount - 1)
        ' Seeds Passengers from seats that already hold data. Whichever branch runs, the copy
        ' covers the first min(seat count, PassengerCount) entries, and nothing is copied when
        ' SelectedSeats is missing or empty.
        If Travel.SelectedSeats Is Nothing OrElse Travel.SelectedSeats.Length = 0 Then
        ElseIf Travel.SelectedSeats.Length > PassengerCount Then
            For i = 0 To PassengerCount - 1
                Passengers(i).AgeCategory = Travel.SelectedSeats(i).Age
                Passengers(i).FirstName = Travel.SelectedSeats(i).FirstName
                Passengers(i).LastName = Travel.SelectedSeats(i).LastName
                Passengers(i).MelliCode = Travel.SelectedSeats(i).MelliCode
            Next
        ElseIf Travel.SelectedSeats.Length < PassengerCount Then
            For i = 0 To Travel.SelectedSeats.Length - 1
                Passengers(i).AgeCategory = Travel.SelectedSeats(i).Age
                Passengers(i).FirstName = Travel.SelectedSeats(i).FirstName
                Passengers(i).LastName = Travel.SelectedSeats(i).LastName
                Passengers(i).MelliCode = Travel.SelectedSeats(i).MelliCode
            Next
        Else
            For i = 0 To Travel.SelectedSeats.Length - 1
                Passengers(i).AgeCategory = Travel.SelectedSeats(i).Age
                Passengers(i).FirstName = Travel.SelectedSeats(i).FirstName
                Passengers(i).LastName = Travel.SelectedSeats(i).LastName
                Passengers(i).MelliCode = Travel.SelectedSeats(i).MelliCode
            Next
        End If
        If Passengers Is Nothing OrElse Passengers.Length = 0 Then
            ReDim Passengers(PassengerCount - 1)
        ElseIf Passengers.Length <> PassengerCount Then
            ReDim Passengers(PassengerCount - 1)
        End If

        ' Builds one tab per passenger, numbered from 1. The first and last tabs use their own end
        ' bitmaps and the rest share a middle one. Butt_Down recognises a tab by FindWord(1215) in
        ' its name and reads the passenger number from the rest of the name.
        For i = 1 To PassengerCount
            If i = 1 Then
                FinalImage = NewImage(StartOfSelectedTabs, Topp, 0, 0, FindFileForWindth(1215) & i, FindFileForWindth(1234), True)
            ElseIf i = PassengerCount Then
                FinalImage = NewImage(StartOfSelectedTabs, Topp, 0, 0, FindFileForWindth(1215) & i, FindFileForWindth(1253), True)
            Else
                FinalImage = NewImage(StartOfSelectedTabs, Topp, 0, 0, FindFileForWindth(1215) & i, FindFileForWindth(1270), True)
            End If
            MainGrid.Children.Add(FinalImage)
            ' Tabs react on release, while the field images set up below react on press.
            If isTouch Then AddHandler FinalImage.TouchUp, AddressOf Butt_Down Else AddHandler FinalImage.MouseUp, AddressOf Butt_Down
            ' The label over each tab shows Places(i - 1) and sits 50 units below the tab top.
            MainGrid.Children.Add(NewTextBox(StartOfSelectedTabs, Topp + 50, FinalImage.Width / ScreenRatio.ResolutionX, 50, Places(i - 1), FindFileForWindth(1285) & i, FindFileForWindth(158), 26, TextAlignment.Center, Media.Brushes.Black, True, FlowDirection.LeftToRight, 0, TextWrapping.NoWrap, TextBoxStyle.Normal, False))
            ' Moves the next tab left by twice its width with the scaling taken back out, plus
            ' one. Example: at ratio 1, a tab 80 units wide at X 400 puts the next tab at 400 -
            ' 161 = 239.
            StartOfSelectedTabs -= (2 * FinalImage.Width / ScreenRatio.ResolutionX + 1)
        Next

        '-------------------------------------------------------
        '---------- Making and drawing Approve Button ----------
        '-------------------------------------------------------

        Approve = NewImage(0, Topp + 600, 0, 0, FindFileForWindth(819), FindFileForWindth(493), True)
        If isTouch Then AddHandler Approve.TouchUp, AddressOf Butt_Down Else AddHandler Approve.MouseUp, AddressOf Butt_Down
        MainGrid.Children.Add(Approve)
        ' Hidden from view, yet it is still the sender that Loaded, the Enter handler and
        ' Butt_Down's own jumps pass to Butt_Down.
        Approve.Visibility = Visibility.Hidden

        '-------------------------------------------------------
        '---------- Making and drawing Delete Button -----------
        '-------------------------------------------------------

        ImageDel = NewImage(0, Topp + 500, 60, 60, FindFileForWindth(1304), FindFileForWindth(1317), True)
        MainGrid.Children.Add(ImageDel)
        ' Field images act on press, so a tap on a gray field can jump back to it. The delete key
        ' splits press and release the same way the character keys do.
        If isTouch Then
            AddHandler ImaMelliCode.TouchDown, AddressOf Butt_Down
            AddHandler ImaLastName.TouchDown, AddressOf Butt_Down
            AddHandler ImaFirstName.TouchDown, AddressOf Butt_Down
            AddHandler ImageDel.TouchDown, AddressOf Ima_MelliCode_Del_Down
            AddHandler ImageDel.TouchUp, AddressOf Ima_MelliCode_Del_Up
        Else
            AddHandler ImaMelliCode.MouseDown, AddressOf Butt_Down
            AddHandler ImaLastName.MouseDown, AddressOf Butt_Down
            AddHandler ImaFirstName.MouseDown, AddressOf Butt_Down
            AddHandler ImageDel.MouseDown, AddressOf Ima_MelliCode_Del_Down
            AddHandler ImageDel.MouseUp, AddressOf Ima_MelliCode_Del_Up
        End If

        '-------------------------------------------------------
        '---------- Making and drawing Key Board and Button ----
        '-------------------------------------------------------
        AddHandler Me.PreviewKeyDown, AddressOf ReadBarcodePage_KeyDown
        TxtInput.Focus()


        ' CreateFaaleKey fills KeyGrid for the names and CreateNumberKey fills NumGrid for the
        ' code; Butt_Down shows only one of the two grids at a time.
        CreateFaaleKey(Topp + 740)
        CreateNumberKey(Topp + 410)
        ' Adds a side label for each of the three fields, level with its box. The two name labels
        ' follow the same isSampleLastName order as the boxes.
        MainGrid.Children.Add(NewTextBox(690 * ScreenRatio.ResolutionX, TxtMelliCode.Margin.Top + 5 * ScreenRatio.ResolutionY, 200 * ScreenRatio.ResolutionX, 50 * ScreenRatio.ResolutionY, FindFileForWindth(1358), FindFileForWindth(1371), FindFileForWindth(158), 24 * ScreenRatio.ResolutionX, TextAlignment.Left, Media.Brushes.Black, False, FlowDirection.LeftToRight, 0, TextWrapping.NoWrap, TextBoxStyle.Normal, False))
        If isSampleLastName = True Then
            MainGrid.Children.Add(NewTextBox(690 * ScreenRatio.ResolutionX, TxtLastName.Margin.Top + 5, 200 * ScreenRatio.ResolutionX, 50 * ScreenRatio.ResolutionY, FindFileForWindth(1402), FindFileForWindth(1429), FindFileForWindth(158), 24 * ScreenRatio.ResolutionX, TextAlignment.Left, Media.Brushes.Black, False, FlowDirection.LeftToRight, 0, TextWrapping.NoWrap, TextBoxStyle.Normal, False))
            MainGrid.Children.Add(NewTextBox(690 * ScreenRatio.ResolutionX, TxtFirstName.Margin.Top + 5, 200 * ScreenRatio.ResolutionX, 50 * ScreenRatio.ResolutionY, FindFileForWindth(1458), FindFileForWindth(1429), FindFileForWindth(158), 24 * ScreenRatio.ResolutionX, TextAlignment.Left, Media.Brushes.Black, False, FlowDirection.LeftToRight, 0, TextWrapping.NoWrap, TextBoxStyle.Normal, False))
        Else
            MainGrid.Children.Add(NewTextBox(690 * ScreenRatio.ResolutionX, TxtFirstName.Margin.Top + 5, 200 * ScreenRatio.ResolutionX, 50 * ScreenRatio.ResolutionY, FindFileForWindth(1458), FindFileForWindth(1429), FindFileForWindth(158), 24 * ScreenRatio.ResolutionX, TextAlignment.Left, Media.Brushes.Black, False, FlowDirection.LeftToRight, 0, TextWrapping.NoWrap, TextBoxStyle.Normal, False))
            MainGrid.Children.Add(NewTextBox(690 * ScreenRatio.ResolutionX, TxtLastName.Margin.Top + 5, 200 * ScreenRatio.ResolutionX, 50 * ScreenRatio.ResolutionY, FindFileForWindth(1402), FindFileForWindth(1429), FindFileForWindth(158), 24 * ScreenRatio.ResolutionX, TextAlignment.Left, Media.Brushes.Black, False, FlowDirection.LeftToRight, 0, TextWrapping.NoWrap, TextBoxStyle.Normal, False))
        End If
        ' Read after the boxes exist, so it captures their starting font size as the limit for
        ' regrowth.
        MaxTitleSize = TxtLastName.FontSize
        ' Draws the first passenger's ID step. Because e is Nothing, Butt_Down skips its save
        ' block.
        Butt_Down(Approve, Nothing)
    End Sub
    ''' <summary>
    ''' On Enter, this accepts TxtInput as an ID code only while the ID step is on screen. That is
    ''' the case when _Step Mod 3 = 1, because _Step runs one ahead of the shown step. A valid value
    ''' has exactly 10 characters and passes IsNumber; it is copied to TxtMelliCode and submitted as
    ''' an Approve press with e = Nothing. Any other value is cleared and a message is shown.
    ''' </summary>
    Private Sub ReadBarcodePage_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Input.KeyEventArgs)
        Try
            If e.Key = Key.Enter Then
                ' Resets the main window's NullCount on every Enter, whatever the step.
                MainWindow.NullCount = 0
                If _Step Mod 3 = 1 Then
                    If TxtInput.Text.Length = 10 AndAlso IsNumber(TxtInput.Text) Then
                        TxtMelliCode.Text = TxtInput.Text
                        TxtInput.Text = ""
                        Butt_Down(Approve, Nothing)
                    Else
                        TxtInput.Text = ""
                        MainWindow.MsgShow(FindWord(1467), True, MsgBoxStyle.Exclamation, FindWord(1508), 0)
                    End If
                End If
            End If
        Catch ex As Exception
            ex.Source = FindWord(1515)
            MsgBox(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' After the Try block, clears TxtInput and gives it focus again.
    ''' </summary>
    Private Sub ReadBarcode()
        Dim ErrorStep As String = ""
        Try
        Catch ex As Exception
            ex.Source = FindWord(1562) + ErrorStep
            MsgBox(ex.ToString)
        End Try
        TxtInput.Text = ""
        TxtInput.Focus()
    End Sub

    ''' <summary>
    ''' This handler and the next keep the LostFocus field in step with TxtInput's focus.
    ''' </summary>
    Private Sub TxtInput_GotFocus(sender As Object, e As System.Windows.RoutedEventArgs) Handles TxtInput.GotFocus
        Try
            LostFocus = False
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    Private Sub TxtInput_LostFocus(sender As Object, e As System.Windows.RoutedEventArgs) Handles TxtInput.LostFocus
        Try
            LostFocus = True
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' True when the ID box holds 10 real characters and no padding; Butt_Down and the key handlers
    ''' set it.
    ''' </summary>
    Public Complete As Boolean
    ''' <summary>
    ''' The key image that is drawn pressed. The next press or step restores its normal bitmap,
    ''' choosing the delete, space or character look from its name.
    ''' </summary>
    Public SelectedKey As Image
    ''' <summary>
    ''' Advances or redirects the entry flow. For a validated sender it runs the step machine. At
    ''' field 0 it saves the previous passenger (only when e is not Nothing) and loads the next one.
    ''' At field 1 it checks and looks up the ID. Past the last passenger it checks every entry and
    ''' raises ApproveDown. Otherwise, a tap on a gray field or on a passenger tab rewrites _Step,
    ''' and the method calls itself again with Approve and Nothing.
    ''' </summary>
    Private Sub Butt_Down(sender As Image, e As EventArgs)
        Dim tempPass As New TravelModule.Seat
        Dim ValidatedMelliCode As Boolean, ValidatedLastName As Boolean, ValidatedFirstName As Boolean
        Dim Theplace As Integer, i As Integer
        ' AndAlso binds tighter than Or, so a sender named FindWord(819) always validates here.
        ' The FindWord(1575) sender validates only if the ID box holds no FindWord(1600) padding
        ' and is black. The two name senders need more than one character in a black box.
        ValidatedMelliCode = (sender.Name = FindWord(819) Or sender.Name = FindWord(1575) AndAlso TxtMelliCode.Text.Contains(FindWord(1600)) = False AndAlso TxtMelliCode.Foreground Is Brushes.Black)
        ValidatedLastName = (sender.Name = FindWord(1603) AndAlso TxtLastName.Text.Length > 1 AndAlso TxtLastName.Foreground Is Brushes.Black)
        ValidatedFirstName = (sender.Name = FindWord(1626) AndAlso TxtFirstName.Text.Length > 1 AndAlso TxtFirstName.Foreground Is Brushes.Black)

        If ValidatedMelliCode Or ValidatedLastName Or ValidatedFirstName Then
AfterStep3:


            ' Field 0 of a passenger: the previous passenger's three fields are saved at index
            ' _Step \ 3 - 1. Example: _Step 3 saves index 0 and then shows passenger 1.
            If _Step Mod 3 = 0 Then
                ' Internal calls pass e = Nothing, so they redraw without writing the boxes'
                ' current text over stored data.
                If Not e Is Nothing Then
                    Passengers(_Step \ 3 - 1).MelliCode = TxtMelliCode.Text
                    Passengers(_Step \ 3 - 1).LastName = TxtLastName.Text
                    Passengers(_Step \ 3 - 1).FirstName = TxtFirstName.Text
                    Travel.SelectedSeats(_Step \ 3 - 1).MelliCode = TxtMelliCode.Text
                    Travel.SelectedSeats(_Step \ 3 - 1).LastName = TxtLastName.Text
                    Travel.SelectedSeats(_Step \ 3 - 1).FirstName = TxtFirstName.Text

                    ' The age category comes from position, compared 1-based here. Example: with
                    ' AdultNum 2 and ChildNum 1, saving at _Step 9 gives 9 \ 3 = 3, which is not
                    ' <= 2 but is <= 3, so index 2 is a child.
                    If _Step \ 3 <= AdultNum Then
                        Passengers(_Step \ 3 - 1).AgeCategory = TravelModule.Age.Adult
                    ElseIf _Step \ 3 <= AdultNum + ChildNum Then
                        Passengers(_Step \ 3 - 1).AgeCategory = TravelModule.Age.Child
                    Else
                        Passengers(_Step \ 3 - 1).AgeCategory = TravelModule.Age.Infant
                    End If

                End If
                Complete = False

                ' Refills the boxes only when moving to a different passenger, so redrawing the
                ' same passenger keeps the text already typed.
                If _Step \ 3 < PassengerCount AndAlso _lastStep \ 3 <> _Step \ 3 Then
                    TxtMelliCode.Text = Passengers(_Step \ 3).MelliCode
                    TxtFirstName.Text = Passengers(_Step \ 3).FirstName
                    TxtLastName.Text = Passengers(_Step \ 3).LastName
                End If

                ' Strips the padding and compares the remaining length with ActiveisChangable as
                ' the previous step left it.
                If TxtMelliCode.Text.Replace(FindWord(1600), "").Length = ActiveisChangable Then
                    Complete = True
                Else
                    Complete = False
                End If
            End If

            ' Reached once _Step passes the last passenger, for example _Step 6 with two
            ' passengers. _Step is not advanced in this branch, so each further approve press runs
            ' this check again.
            If _Step \ 3 >= PassengerCount Then 'kol pasenger ha be etmam residand
                ' -1 means every passenger is complete; otherwise it holds 3 times the index of
                ' the last incomplete passenger found.
                Theplace = -1
                ' The save step writes seat _Step \ 3 - 1 for every passenger, and this loop copies
                ' each passenger onto its seat; seats past the ninth keep their own details.
                For i = 0 To Math.Min(PassengerCount, Travel.SelectedSeats.Length) - 1
                    If Passengers(i).MelliCode Is Nothing OrElse Passengers(i).MelliCode = "" Then
                        Theplace = (i) * 3
                    End If
                    ' For DraravoTour only the ID is required, and the IDs are joined onto
                    ' Travel.MelliCode separated by FindWord(1651).
                    If AppConfig.ProjectRefrence = Projects.DraravoTour OrElse MelliCodeOnly Then
                        If i > 0 Then Travel.MelliCode = Travel.MelliCode & FindWord(1651)
                        Travel.MelliCode = Travel.MelliCode & Passengers(i).MelliCode
                    Else
                        If Passengers(i).LastName Is Nothing OrElse Passengers(i).LastName = "" Then
                            Theplace = (i) * 3
                        End If
                        If Passengers(i).FirstName Is Nothing OrElse Passengers(i).FirstName = "" Then
                            Theplace = (i) * 3
                        End If
                    End If
                    ' Each passenger, including its age category, is copied onto its seat whether
                    ' or not it is complete.
                    Travel.SelectedSeats(i).FirstName = Passengers(i).FirstName
                    Travel.SelectedSeats(i).LastName = Passengers(i).LastName
                    Travel.SelectedSeats(i).Age = Passengers(i).AgeCategory
                    Travel.SelectedSeats(i).MelliCode = Passengers(i).MelliCode

                Next

                If Theplace = -1 Then 'Az Riz Hame passengarha Daro shod 
                    If LastClick = False Then
                        LastClick = True
                        RaiseEvent ApproveDown(Travel)
                    End If
                Else
                    ' Names the incomplete passenger through Places(Theplace \ 3) and stays on
                    ' this step.
                    MainWindow.MsgShow(FindWord(1654) & Places(Theplace \ 3) & FindWord(1679), True, MsgBoxStyle.Exclamation, FindWord(1508), 0)
                End If


            Else
                ' Age label for the title, chosen 0-based from the passenger index with the same
                ' adult, child, infant order.
                Dim ImageisChangableLe As String
                If _Step \ 3 < AdultNum Then
                    ImageisChangableLe = FindWord(1718)
                ElseIf _Step \ 3 < AdultNum + ChildNum Then 'Second Tab (Child)
                    ImageisChangableLe = FindWord(1733)
                Else 'Infant 
                    ImageisChangableLe = FindWord(1742)
                End If
                ' Moves the selected-tab highlight and its label by passenger index n = _Step \ 3,
                ' to BackWidth - 2 * (width + 0.5) * (n + 0.5). Example: with BackWidth 1000,
                ' highlight width 100 and n = 1, the result is 1000 - 201 * 1.5 = 698.5.
                ImaSelectedTab.Margin = New Thickness(BackWidth - (2 * (ImaSelectedTab.Width + 0.5) * (_Step \ 3 + 0.5)), ImaSelectedTab.Margin.Top, 0, 0)
                TxtSelectedTab.Margin = New Thickness(BackWidth - (2 * (ImaSelectedTab.Width + 0.5) * (_Step \ 3 + 0.5)), ImaSelectedTab.Margin.Top, 0, 0)
                TxtSelectedTab.Text = FindWord(1755) + Places(_Step \ 3)
                TxtSelectedTab.FontSize = 40 * ScreenRatio.ResolutionX

                ' ID step: only the ID box is shown and active, and the digit pad replaces the
                ' text pad. The box is padded with FindWord(1600) to 10 characters, and EnteredTxt
                ' holds the unpadded part.
                If _Step Mod 3 = 0 Then
                    Title.Text = FindWord(1766) & Places(_Step \ 3) & FindWord(681) & ImageisChangableLe & FindWord(1787)
                    TxtLastName.Visibility = Visibility.Hidden
                    TxtFirstName.Visibility = Visibility.Hidden
                    TxtMelliCode.Visibility = Visibility.Visible
                    EnableTextBox(TxtMelliCode, True)
                    EnableTextBox(TxtFirstName, False)
                    EnableTextBox(TxtLastName, False)
                    ActiveTxt = TxtMelliCode
                    KeyGrid.Visibility = Visibility.Hidden
                    NumGrid.Visibility = Visibility.Visible
                    ActiveisChangable = 10
                    EnteredTxt = ActiveTxt.Text.Replace(FindWord(1600), "")
                    ' The loop runs zero times when the box already holds 10 or more characters.
                    For i = ActiveTxt.Text.Length To ActiveisChangable - 1
                        ActiveTxt.Text += FindWord(1600)
                    Next

                ElseIf _Step Mod 3 = 1 Then
                    ' DraravoTour skips both name steps. From 3k + 1 the jump lands on 3k + 3,
                    ' and the label re-enters the Mod 0 handling without repeating the validation
                    ' above. Example: _Step 4 becomes 6, which saves passenger index 1 when the
                    ' press was real.
                    If AppConfig.ProjectRefrence = Projects.DraravoTour OrElse MelliCodeOnly Then
                        Passengers(_Step \ 3).MelliCode = TxtMelliCode.Text
                        Travel.SelectedSeats(_Step \ 3).MelliCode = TxtMelliCode.Text
                        _Step += 2
                        GoTo AfterStep3
                    End If
                    'Now we look if this MelliCode has been entered before
                    Dim MelliCodeInList As Integer
                    MelliCodeInList = Passengers.ToList().FindIndex(Function(x) x.MelliCode = TxtMelliCode.Text)
                    ' The search covers every Passengers slot. A match at the current index is
                    ' allowed, so a passenger can submit the same code again; a match elsewhere
                    ' blocks the step.
                    If MelliCodeInList > -1 AndAlso MelliCodeInList <> _Step \ 3 Then
                        MainWindow.MsgShow(FindWord(1816), True, MsgBoxStyle.Exclamation, FindWord(1508), 0)
                        Exit Sub
                    End If

                    ' A non-numeric code reuses the FindWord(1851) text as its message. The ID
                    ' step stays on screen because Exit Sub comes before _Step is advanced.
                    If IsNumber(TxtMelliCode.Text) = False Then
                        tempPass.Error = FindWord(1851)
                        MainWindow.MsgShow(tempPass.Error, True, MsgBoxStyle.Exclamation, FindWord(1508), 0)
                        Exit Sub
                    Else
                        ' GetPersonalInfo looks up the typed code, and the result is cast to a
                        ' Seat.
                        Dim tempPassTemp As Object = IxmemexModule.GetPersonalInfo(TxtMelliCode.Text)
                        tempPass = If(tempPassTemp Is Nothing, Nothing, CType(tempPassTemp, TravelModule.Seat))
                    End If

                    ' And binds tighter than Or, so the page stops on FindWord(1851), on any text
                    ' containing FindWord(1886), or on any other non-empty error that is not
                    ' FindWord(1901) and does not contain FindWord(1906). Errors that get past
                    ' this check still reach the name step. FindWord(1901) leaves the names
                    ' untouched, and only an empty error fills them in.
                    If tempPass.Error = FindWord(1851) Or tempPass.Error.Contains(FindWord(1886)) Or tempPass.Error <> FindWord(1901) And tempPass.Error <> "" And Not tempPass.Error.Contains(FindWord(1906)) Then
                        MainWindow.MsgShow(tempPass.Error, True, MsgBoxStyle.Exclamation, FindWord(1508), 0)
                        Exit Sub
                    ElseIf tempPass.Error = FindWord(1901) Then
                    ElseIf tempPass.Error = "" Then

                        ' A clean lookup fills the age, names and code from the result and copies
                        ' them to the seat, so the name steps open already filled.
                        Passengers(_Step \ 3).AgeCategory = tempPass.Age
                        Passengers(_Step \ 3).FirstName = tempPass.FirstName
                        Passengers(_Step \ 3).LastName = tempPass.LastName
                        Passengers(_Step \ 3).MelliCode = TxtMelliCode.Text
                        Passengers(_Step \ 3).Sex = -tempPass.Sex

                        If Passengers(_Step \ 3).FirstName Is Nothing = False Then
                            TxtFirstName.Text = Passengers(_Step \ 3).FirstName
                        End If

                        If Passengers(_Step \ 3).LastName Is Nothing = False Then
                            TxtLastName.Text = Passengers(_Step \ 3).LastName
                        End If

                        Travel.SelectedSeats(_Step \ 3).MelliCode = TxtMelliCode.Text
                        Travel.SelectedSeats(_Step \ 3).LastName = TxtLastName.Text
                        Travel.SelectedSeats(_Step \ 3).FirstName = TxtFirstName.Text

                    End If

                    ' Field 1 screen: the ID box stays visible but turns gray, and the name box
                    ' that comes first in the isSampleLastName order becomes active. The text pad
                    ' moves up by 230 units.
                    EnableTextBox(TxtMelliCode, False)
                    TxtMelliCode.Visibility = Visibility.Visible
                    If isSampleLastName = True Then 'MilliCode, LastName,FirstName
                        Title.Text = FindWord(1933) & Places(_Step \ 3) & FindWord(681) & ImageisChangableLe & FindWord(1787)
                        EnableTextBox(TxtLastName, True)
                        EnableTextBox(TxtFirstName, False)
                        ActiveTxt = TxtLastName
                        TxtLastName.Visibility = Visibility.Visible
                        TxtFirstName.Visibility = Visibility.Hidden
                    Else
                        Title.Text = FindWord(1966) & Places(_Step \ 3) & FindWord(681) & ImageisChangableLe & FindWord(1787)
                        EnableTextBox(TxtLastName, False)
                        EnableTextBox(TxtFirstName, True)
                        ActiveTxt = TxtFirstName
                        TxtLastName.Visibility = Visibility.Hidden
                        TxtFirstName.Visibility = Visibility.Visible
                    End If
                    KeyGrid.Margin = New Thickness(0, -230 * ScreenRatio.ResolutionY, 0, 0)
                    KeyGrid.Visibility = Visibility.Visible
                    NumGrid.Visibility = Visibility.Hidden

                    ' Names allow up to 20 characters. EnteredTxt starts from the box's current
                    ' text, so keys append to a name that came from the lookup.
                    ActiveisChangable = 20
                    EnteredTxt = ActiveTxt.Text
                    Complete = False
                ElseIf _Step Mod 3 = 2 Then
                    EnableTextBox(TxtMelliCode, False)
                    If isSampleLastName = True Then
                        Title.Text = FindWord(1966) & Places(_Step \ 3) & FindWord(681) & ImageisChangableLe & FindWord(1787)
                        EnableTextBox(TxtFirstName, True)
                        EnableTextBox(TxtLastName, False)
                        ActiveTxt = TxtFirstName
                    Else
                        Title.Text = FindWord(1933) & Places(_Step \ 3) & FindWord(681) & ImageisChangableLe & FindWord(1787)
                        EnableTextBox(TxtFirstName, False)
                        EnableTextBox(TxtLastName, True)
                        ActiveTxt = TxtLastName
                    End If
                    TxtMelliCode.Visibility = Visibility.Visible
                    TxtFirstName.Visibility = Visibility.Visible
                    TxtLastName.Visibility = Visibility.Visible
                    KeyGrid.Margin = New Thickness(0, -130 * ScreenRatio.ResolutionY, 0, 0)
                    KeyGrid.Visibility = Visibility.Visible
                    NumGrid.Visibility = Visibility.Hidden
                    ActiveisChangable = 20
                    EnteredTxt = ActiveTxt.Text
                    Complete = False
                End If

                ActiveTxt.Height = 50

                ' Each field image follows the visibility of its box.
                ImaLastName.Visibility = TxtLastName.Visibility
                ImaFirstName.Visibility = TxtFirstName.Visibility
                ImaMelliCode.Visibility = TxtMelliCode.Visibility

                ' Black boxes get bitmap FindFileForWindth(1063) and gray ones
                ' FindFileForWindth(1983), so the images show which field is active.
                If TxtMelliCode.Foreground Is Brushes.Black Then
                    Dim Img As BitmapImage = LoadBitmap(FindFileForWindth(1063), True)
                    ImaMelliCode.Source = Img
                Else
                    Dim Img As BitmapImage = LoadBitmap(FindFileForWindth(1983), True)
                    ImaMelliCode.Source = Img
                End If
                If TxtLastName.Foreground Is Brushes.Black Then
                    Dim Img As BitmapImage = LoadBitmap(FindFileForWindth(1063), True)
                    ImaLastName.Source = Img
                Else
                    Dim Img As BitmapImage = LoadBitmap(FindFileForWindth(1983), True)
                    ImaLastName.Source = Img
                End If
                If TxtFirstName.Foreground Is Brushes.Black Then
                    Dim Img As BitmapImage = LoadBitmap(FindFileForWindth(1063), True)
                    ImaFirstName.Source = Img
                Else
                    Dim Img As BitmapImage = LoadBitmap(FindFileForWindth(1983), True)
                    ImaFirstName.Source = Img
                End If

                ' Restores the last pressed key to its normal bitmap before KeyImaName changes,
                ' then clears SelectedKey.
                If SelectedKey IsNot Nothing AndAlso SelectedKey.Name <> "" Then
                    Dim Img As BitmapImage
                    If SelectedKey.Name.Contains(FindWord(2020)) Then
                        Img = LoadBitmap(KeyDelImaName, True)
                    Else
                        Img = LoadBitmap(KeyImaName, True)
                    End If
                    SelectedKey.Source = Img
                End If
                SelectedKey = Nothing
                ' Digit keys use FindFileForWindth(2027) as their normal look and text keys use
                ' FindFileForWindth(2048).
                If ActiveTxt.Name = TxtMelliCode.Name Then
                    KeyImaName = FindFileForWindth(2027)
                Else
                    KeyImaName = FindFileForWindth(2048)
                End If
                KeyDelImaName = FindFileForWindth(1317)
                ' Places the white box under the active box and the delete key to its right, at
                ' the white box's width plus 1.2 key widths.
                WhiteBoxIma.Margin = New Thickness(0, 5 + ActiveTxt.Margin.Top, 0, 0)
                ImageDel.Margin = New Thickness(WhiteBoxIma.Width + ImageDel.Width * 1.2, ActiveTxt.Margin.Top, 0, 0)

                ' Records the step just drawn and moves _Step one ahead, which is why later code
                ' reads the shown step as _Step - 1.
                _lastStep = _Step
                _Step += 1
            End If

        Else

            ' Handles a tap on a gray field image. And and AndAlso bind tighter than Or, so each
            ' line is one test of name plus gray state.
            If sender.Name = FindWord(1575) AndAlso TxtMelliCode.Foreground IsNot Brushes.Black Or _
             sender.Name = FindWord(1603) AndAlso TxtLastName.Foreground IsNot Brushes.Black Or _
              sender.Name = FindWord(1626) AndAlso TxtFirstName.Foreground IsNot Brushes.Black Then

                ' Rewinds _Step to the chosen field of the passenger on screen: (_Step - 1) \ 3 *
                ' 3 plus 0, 1 or 2 for the ID, last-name and first-name images. Example: _Step 5
                ' shows step 4; a tap on ImaMelliCode gives 3 and a tap on ImaFirstName gives 5.
                If sender.Name = ImaMelliCode.Name Then
                    _Step = (_Step - 1) \ 3 * 3
                ElseIf sender.Name = ImaLastName.Name Then
                    _Step = (_Step - 1) \ 3 * 3 + 1
                ElseIf sender.Name = ImaFirstName.Name Then
                    _Step = (_Step - 1) \ 3 * 3 + 2
                End If
                ' Redraws the chosen step with e = Nothing, so nothing is saved. The boxes keep
                ' their text because the passenger does not change.
                Butt_Down(Approve, Nothing)

            ElseIf sender.Name.Contains(FindWord(1215)) Then
                ' Tab tap: allowed only if the passenger on screen, (_Step - 1) \ 3, already has a
                ' code and both names stored in Passengers. Text typed into the boxes but not yet
                ' saved does not count.
                Theplace = (-1)
                If Passengers(((_Step - 1) \ 3)).MelliCode Is Nothing OrElse Passengers(((_Step - 1) \ 3)).MelliCode = "" Then
                    Theplace = (((_Step - 1) \ 3)) * 3
                End If
                If Passengers(((_Step - 1) \ 3)).LastName Is Nothing OrElse Passengers(((_Step - 1) \ 3)).LastName = "" Then
                    Theplace = (((_Step - 1) \ 3)) * 3
                End If
                If Passengers(((_Step - 1) \ 3)).FirstName Is Nothing OrElse Passengers(((_Step - 1) \ 3)).FirstName = "" Then
                    Theplace = (((_Step - 1) \ 3)) * 3
                End If

                If Theplace = -1 Then 'Az Riz Hame passengarha Daro shod 
                    ' Tab number n, read from the tab's name, gives _Step = (n - 1) * 3. Example:
                    ' tab 3 gives 6, the ID step of index 2, and its data is loaded when _lastStep
                    ' points at another passenger.
                    _Step = (CDbl(sender.Name.Replace(FindWord(1215), "")) - 1) * 3
                    Butt_Down(Approve, Nothing)
                Else
                    MainWindow.MsgShow(FindWord(1654) & Places(Theplace \ 3) & FindWord(1679), True, MsgBoxStyle.Exclamation, FindWord(1508), 0)
                End If
            Else
                ' Any other sender ends up here and raises ApproveDown with Nothing, once.
                If LastClick = False Then
                    LastClick = True
                    RaiseEvent ApproveDown(Nothing)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Butt_Down reads the foreground brush as the field's state: Black marks the active field and
    ''' Gray an inactive one. Its tests compare brush references with Is, so only Brushes.Black
    ''' itself counts as active.
    ''' </summary>
    Private Sub EnableTextBox(ByVal txt As TextBox, ByVal Enabled As Boolean)
        If Enabled = True Then
            txt.Foreground = Brushes.Black
        Else
            txt.Foreground = Brushes.Gray
        End If
    End Sub


    ''' <summary>
    ''' Release of the delete key; it acts only after a press has set firstclick. It restores the
    ''' previously pressed key, shows the delete key pressed and makes it SelectedKey. It then drops
    ''' the last character of EnteredTxt (nothing when it is empty) and rewrites ActiveTxt. Example:
    ''' "123" becomes "12", and the ID box is padded again to 10 characters.
    ''' </summary>
    Private Sub Ima_MelliCode_Del_Up(sender As Image, e As EventArgs)
        If firstclick = True Then
            firstclick = False
            Dim Img As New BitmapImage
            If SelectedKey IsNot Nothing Then
                If SelectedKey.Name.Contains(FindWord(2020)) Then
                    Img = LoadBitmap(KeyDelImaName, True)
                ElseIf SelectedKey.Name.Contains(FindWord(2073)) Then
                    Img = LoadBitmap(KeySpaceImaName, True)
                Else
                    Img = LoadBitmap(KeyImaName, True)
                End If
                SelectedKey.Source = Img
            End If
            Dim i As Integer
            Img = New BitmapImage
            Img = LoadBitmap(KeyDelImaName & FindWord(2076), True)
            ImageDel.Source = Img
            ' With SelectedKey set to ImageDel, the name TextChanged handler lets the font grow
            ' back.
            SelectedKey = sender
            If EnteredTxt.Length > 0 Then
                EnteredTxt = EnteredTxt.Substring(0, EnteredTxt.Length - 1)
            End If
            ActiveTxt.Text = EnteredTxt
            If ActiveTxt.Name = TxtMelliCode.Name Then
                For i = ActiveTxt.Text.Length To ActiveisChangable - 1
                    ActiveTxt.Text += FindWord(1600)
                Next
                ' Any padding left means the code is no longer complete.
                If ActiveTxt.Text.Contains(FindWord(1600)) Then Complete = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Press of the delete key: arms firstclick, stops both players, plays the delete sound,
    ''' restores the last pressed key and draws the delete key pressed.
    ''' </summary>
    Private Sub Ima_MelliCode_Del_Down(sender As Image, e As EventArgs)
        firstclick = True
        ClickPlayer.Stop()
        VoicePlayer.Stop()
        ' Invoke at Background priority runs SetSound on MainDispatcher with the given sound.
        MainDispatcher.Invoke(Windows.Threading.DispatcherPriority.Background, New CalltheClick(AddressOf SetSound), Sounds.DeleteKey)
        Dim Img As New BitmapImage
        If SelectedKey IsNot Nothing Then
            If SelectedKey.Name.Contains(FindWord(2020)) Then
                Img = LoadBitmap(KeyDelImaName, True)
            ElseIf SelectedKey.Name.Contains(FindWord(2073)) Then
                Img = LoadBitmap(KeySpaceImaName, True)
            Else
                Img = LoadBitmap(KeyImaName, True)
            End If
            SelectedKey.Source = Img
        End If
        Img = New BitmapImage
        Img = LoadBitmap(KeyDelImaName & FindWord(2076), True)
        ImageDel.Source = Img
    End Sub

    ''' <summary>
    ''' Press of a character key: arms firstclick, stops the sounds, restores the last pressed key,
    ''' plays the key sound and draws this key pressed. A name containing FindWord(2073) uses the
    ''' space bitmap. The character itself is added only on release.
    ''' </summary>
    Private Sub Ima_Key_Down(sender As Image, e As EventArgs)
        firstclick = True
        ClickPlayer.Stop()
        VoicePlayer.Stop()
        Dim Img As New BitmapImage
        If SelectedKey IsNot Nothing Then
            If SelectedKey.Name.Contains(FindWord(2020)) Then
                Img = LoadBitmap(KeyDelImaName, True)
            ElseIf SelectedKey.Name.Contains(FindWord(2073)) Then
                Img = LoadBitmap(KeySpaceImaName, True)
            Else
                Img = LoadBitmap(KeyImaName, True)
            End If
            SelectedKey.Source = Img
        End If

        MainDispatcher.Invoke(Windows.Threading.DispatcherPriority.Background, New CalltheClick(AddressOf SetSound), Sounds.KeyPress)
        Img = New BitmapImage
        If sender.Name.Contains(FindWord(2073)) Then
            Img = LoadBitmap(KeySpaceImaName & FindWord(2076), True)
        Else
            Img = LoadBitmap(KeyImaName & FindWord(2076), True)
        End If
        sender.Source = Img
    End Sub
    ''' <summary>
    ''' Release of a character key; after a press, it makes this key SelectedKey. While EnteredTxt
    ''' is shorter than ActiveisChangable, it appends the key's name minus FindWord(2083). Example:
    ''' in the ID step with 9 characters typed, one more release fills all 10 places, removes the
    ''' last padding, plays the completion sound and sets Complete.
    ''' </summary>
    Private Sub Ima_Key_Up(sender As Image, e As EventArgs)
        If firstclick = True Then
            firstclick = False
            Dim Img As New BitmapImage
            If SelectedKey IsNot Nothing Then
                If SelectedKey.Name.Contains(FindWord(2020)) Then
                    Img = LoadBitmap(KeyDelImaName, True)
                ElseIf SelectedKey.Name.Contains(FindWord(2073)) Then
                    Img = LoadBitmap(KeySpaceImaName, True)
                Else
                    Img = LoadBitmap(KeyImaName, True)
                End If
                SelectedKey.Source = Img
            End If

            Dim i As Integer
            Img = New BitmapImage

            If sender.Name.Contains(FindWord(2073)) Then
                Img = LoadBitmap(KeySpaceImaName & FindWord(2076), True)
            Else
                Img = LoadBitmap(KeyImaName & FindWord(2076), True)
            End If

            sender.Source = Img
            SelectedKey = sender
            'END OF GRAPHIC

            If EnteredTxt.Length < ActiveisChangable Then
                ' The space key adds FindWord(146) only after at least one character, and never
                ' twice in a row.
                If sender.Name.Replace(FindWord(2083), "") = FindWord(2073) Then
                    Dim character As String = FindWord(146)
                    If EnteredTxt.Length > 0 AndAlso EnteredTxt.Substring(EnteredTxt.Length - 1) <> FindWord(146) Then
                        EnteredTxt += character
                    End If
                Else
                    Dim character As String = sender.Name.Replace(FindWord(2083), "")
                    EnteredTxt += character
                End If
                ActiveTxt.Text = EnteredTxt
                ' Only the ID box is padded back to its 10-character width.
                If ActiveTxt.Name = TxtMelliCode.Name Then
                    For i = ActiveTxt.Text.Length To ActiveisChangable - 1
                        ActiveTxt.Text += FindWord(1600)
                    Next
                End If
            End If
            ' In the ID step, Complete is updated on every release, even when the length limit
            ' blocked the key.
            If ActiveTxt.Name = TxtMelliCode.Name Then
                If ActiveTxt.Text.Contains(FindWord(1600)) = False Then
                    MainDispatcher.Invoke(Windows.Threading.DispatcherPriority.Background, New CalltheClick(AddressOf SetSound), Sounds.Complete)
                    Complete = True
                Else
                    Complete = False
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Builds the digit pad in NumGrid: a 3-by-3 block for 1 to 9, with 0 in the middle of a fourth
    ''' row. Each key gets a read-only label named FindWord(2224) plus its digit.
    ''' </summary>
    Private Sub CreateNumberKey(ByVal Topp As Integer)
        Dim Img As New BitmapImage
        Dim CorrectTextImg As Image = NewImage(0, Topp - 10, 0, 0, FindFileForWindth(2090), FindFileForWindth(2105), True)
        NumGrid.Children.Add(CorrectTextImg)

        Dim i As Integer
        Dim RowPoint(3) As Integer
        ' X offsets of -220, 0 and 220 around the centre; rows are 110 units apart, starting at
        ' Topp.
        For i = 0 To 2
            RowPoint(i) = 220 * (i - 1)
        Next
        Dim ColumnPoint(3) As Integer
        For i = 0 To 3
            ColumnPoint(i) = Topp + 110 * i
        Next
        Dim ImageKeyArr() As Image = {Key1, Key2, Key3, Key4, Key5, Key6, Key7, Key8, Key9, Key0}
        Dim ImaName() As String = {FindWord(2134), FindWord(2143), FindWord(2152), FindWord(2161), FindWord(2170), FindWord(2179), FindWord(2188), FindWord(2197), FindWord(2206), FindWord(2215)}
        ' Key i takes column i Mod 3 and row i \ 3, and the tenth key, 0, takes the middle column
        ' of the fourth row.
        Dim RowNumApp() As Integer = {RowPoint(0), RowPoint(1), RowPoint(2), RowPoint(0), RowPoint(1), RowPoint(2), RowPoint(0), RowPoint(1), RowPoint(2), RowPoint(1)}
        Dim ColumnNumApp() As Integer = {ColumnPoint(0), ColumnPoint(0), ColumnPoint(0), ColumnPoint(1), ColumnPoint(1), ColumnPoint(1), ColumnPoint(2), ColumnPoint(2), ColumnPoint(2), ColumnPoint(3)}
        For i = 0 To ImageKeyArr.Length - 1
            ImageKeyArr(i) = NewImage(RowNumApp(i), ColumnNumApp(i), 0, 0, ImaName(i), FindWord(2027), True)
            NumGrid.Children.Add(ImageKeyArr(i))
            If isTouch Then
                AddHandler ImageKeyArr(i).TouchDown, AddressOf Ima_Key_Down
                AddHandler ImageKeyArr(i).TouchUp, AddressOf Ima_Key_Up
            Else
                AddHandler ImageKeyArr(i).MouseDown, AddressOf Ima_Key_Down
                AddHandler ImageKeyArr(i).MouseUp, AddressOf Ima_Key_Up
            End If
            ' The label lies over its key at ScreenRatio scale and shows the digit, which is the
            ' key name minus FindWord(2083).
            NumGrid.Children.Add(NewTextBox(RowNumApp(i) * ScreenRatio.ResolutionX, ColumnNumApp(i) * ScreenRatio.ResolutionY, ImageKeyArr(i).Width, ImageKeyArr(i).Height, ImaName(i).Replace(FindWord(2083), ""), FindWord(2224) & ImaName(i).Replace(FindWord(2083), ""), FindWord(158), 64 * ScreenRatio.ResolutionX, TextAlignment.Center, Media.Brushes.Black, False, FlowDirection.LeftToRight, 0, TextWrapping.NoWrap, TextBoxStyle.Normal, False))
        Next

    End Sub


    ''' <summary>
    ''' Lays out a Latin letter pad in KeyGrid with rows of ten, nine and seven keys. The second row
    ''' starts 80 units right of the first, and the third row starts one key further right than the
    ''' second. Each key gets a non-interactive label 40 units lower that shows its name minus
    ''' FindWord(2083).
    ''' </summary>
    Private Sub CreateKeyBoardKey(ByVal Topp As Integer)
        Dim Img As New BitmapImage
        Dim CorrectTextImg As Image = NewImage(0, Topp - 10, 0, 0, FindFileForWindth(2090), FindFileForWindth(2105), True)
        KeyGrid.Children.Add(CorrectTextImg)

        Dim i As Integer
        Dim RowPoint(19) As Integer
        For i = 0 To 9
            ' X positions of the top row are -800 + 178 * i, scaled; the second row starts at -720
            ' with the same spacing.
            RowPoint(i) = (-800 + 178 * i) * ScreenRatio.ResolutionX
        Next
        For i = 0 To 8
            RowPoint(i + 10) = (-720 + 178 * i) * ScreenRatio.ResolutionX
        Next
        Dim ColumnPoint(3) As Integer
        For i = 0 To 3
            ColumnPoint(i) = (Topp + 140 * i) * ScreenRatio.ResolutionY
        Next
        Dim ImageKeysArr() As Image = {Key0, Key1, Key2, Key3, Key4, Key5, Key6, Key7, Key8, Key9}
        Dim ImaName() As String = {FindWord(2215), FindWord(2134), FindWord(2143), FindWord(2152), FindWord(2161), FindWord(2170), FindWord(2179), FindWord(2188), FindWord(2197), FindWord(2206), FindWord(2231)}
        Dim RowNumApp() As Integer = {RowPoint(0), RowPoint(1), RowPoint(2), RowPoint(3), RowPoint(4), RowPoint(5), RowPoint(6), RowPoint(7), RowPoint(8), RowPoint(9)}
        Dim ColumnNumApp() As Integer = {ColumnPoint(0), ColumnPoint(0), ColumnPoint(0), ColumnPoint(0), ColumnPoint(0), ColumnPoint(0), ColumnPoint(0), ColumnPoint(0), ColumnPoint(0), ColumnPoint(0)}
        ImageKeysArr = {KeyQ, KeyW, KeyE, KeyR, KeyT, KeyY, KeyU, KeyI, KeyO, KeyP, KeyA, KeyS, KeyD, KeyF, KeyG, KeyH, KeyJ, KeyK, KeyL, KeyZ, KeyX, KeyC, KeyV, KeyB, KeyN, KeyM}
        ImaName = {FindWord(2248), FindWord(2257), FindWord(2266), FindWord(2275), FindWord(2284), FindWord(2293), FindWord(2302), FindWord(2311), FindWord(2320), FindWord(2329), FindWord(2338), FindWord(2347), FindWord(2356), FindWord(2365), FindWord(2374), FindWord(2383), FindWord(2392), FindWord(2401), FindWord(2410), FindWord(2419), FindWord(2428), FindWord(2437), FindWord(2446), FindWord(2455), FindWord(2464), FindWord(2473), FindWord(2482)}
        RowNumApp = {RowPoint(0), RowPoint(1), RowPoint(2), RowPoint(3), RowPoint(4), RowPoint(5), RowPoint(6), RowPoint(7), RowPoint(8), RowPoint(9), RowPoint(10), RowPoint(11), RowPoint(12), RowPoint(13), RowPoint(14), RowPoint(15), RowPoint(16), RowPoint(17), RowPoint(18), RowPoint(11), RowPoint(12), RowPoint(13), RowPoint(14), RowPoint(15), RowPoint(16), RowPoint(17), RowPoint(14)}
        ColumnNumApp = {ColumnPoint(0), ColumnPoint(0), ColumnPoint(0), ColumnPoint(0), ColumnPoint(0), ColumnPoint(0), ColumnPoint(0), ColumnPoint(0), ColumnPoint(0), ColumnPoint(0), ColumnPoint(1), ColumnPoint(1), ColumnPoint(1), ColumnPoint(1), ColumnPoint(1), ColumnPoint(1), ColumnPoint(1), ColumnPoint(1), ColumnPoint(1), ColumnPoint(2), ColumnPoint(2), ColumnPoint(2), ColumnPoint(2), ColumnPoint(2), ColumnPoint(2), ColumnPoint(2), ColumnPoint(3)}
        ' Configures the existing Key fields in place: the array holds those objects, so the name,
        ' size, bitmap and margin set here land on them.
        For i = 0 To ImageKeysArr.Length - 1
            ImageKeysArr(i).Name = ImaName(i)
            ImageKeysArr(i).VerticalAlignment = Windows.VerticalAlignment.Top
            ImageKeysArr(i).HorizontalAlignment = Windows.HorizontalAlignment.Center
            ImageKeysArr(i).Width = 75 * ScreenRatio.ResolutionX
            ImageKeysArr(i).Height = 150 * ScreenRatio.ResolutionY
            Img = New BitmapImage
            Img = LoadBitmap(FindWord(2491), True)
            ImageKeysArr(i).Source = Img
            ImageKeysArr(i).Margin = New Thickness(RowNumApp(i), ColumnNumApp(i), 0, 0)
            KeyGrid.Children.Add(ImageKeysArr(i))
            If isTouch Then
                AddHandler ImageKeysArr(i).TouchDown, AddressOf Ima_Key_Down
                AddHandler ImageKeysArr(i).TouchUp, AddressOf Ima_Key_Up
            Else
                AddHandler ImageKeysArr(i).MouseDown, AddressOf Ima_Key_Down
                AddHandler ImageKeysArr(i).MouseUp, AddressOf Ima_Key_Up
            End If
            Dim DontHaveNewLine As New TextBox
            DontHaveNewLine.Background = Brushes.Transparent
            DontHaveNewLine.Width = 75 * ScreenRatio.ResolutionX
            DontHaveNewLine.Height = 150 * ScreenRatio.ResolutionY
            DontHaveNewLine.TextAlignment = TextAlignment.Center
            DontHaveNewLine.Text = ImaName(i).Replace(FindWord(2083), "")
            DontHaveNewLine.Name = FindWord(2224) & DontHaveNewLine.Text
            DontHaveNewLine.VerticalAlignment = Windows.VerticalAlignment.Top
            DontHaveNewLine.HorizontalAlignment = Windows.HorizontalAlignment.Center
            DontHaveNewLine.Margin = New Thickness(RowNumApp(i), ColumnNumApp(i) + 40 * ScreenRatio.ResolutionY, 0, 0)
            ' Labels ignore hits and focus, so presses reach the key image underneath.
            DontHaveNewLine.IsHitTestVisible = False
            DontHaveNewLine.Focusable = False
            DontHaveNewLine.IsReadOnly = True
            DontHaveNewLine.FontFamily = New FontFamily(FindWord(699))
            DontHaveNewLine.FontSize = 42 * ScreenRatio.ResolutionX
            DontHaveNewLine.BorderThickness = New Thickness(0)
            KeyGrid.Children.Add(DontHaveNewLine)


        Next
    End Sub

    ''' <summary>
    ''' Builds the pad used for names in KeyGrid: 32 character keys in rows of ten, eleven and
    ''' eleven, plus a 525-unit space key in row four at X 40. Keys are named from FindWord values,
    ''' and Ima_Key_Up types each key's name minus FindWord(2083).
    ''' </summary>
    Private Sub CreateFaaleKey(ByVal Topp As Integer)
        Dim Img As New BitmapImage
        Dim CorrectTextImg As Image = NewImage(0, Topp - 10, 0, 0, FindFileForWindth(2090), FindFileForWindth(2105), True)
        KeyGrid.Children.Add(CorrectTextImg)

        Dim i As Integer
        Dim RowPoint(21) As Integer
        ' Rows one and three start at -750, and row two starts 50 units further left at -800; keys
        ' are 158 units apart and rows 138 apart.
        For i = 0 To 10
            RowPoint(i) = (-750 + 158 * i) * ScreenRatio.ResolutionX
        Next
        For i = 11 To 21
            RowPoint(i) = (-800 + 158 * (i - 11)) * ScreenRatio.ResolutionX
        Next
        Dim ColumnPoint(4) As Integer
        For i = 0 To 4
            ColumnPoint(i) = (Topp + 138 * i) * ScreenRatio.ResolutionY
        Next
        Dim ImageKeysArr() As Image = {FaKey00, FaKey01, FaKey02, FaKey03, FaKey04, FaKey05, FaKey06, FaKey07, FaKey08, FaKey09, FaKey10, FaKey11, FaKey12, FaKey13, FaKey14, FaKey15, FaKey16, FaKey17, FaKey18, FaKey19, FaKey20, FaKey21, FaKey22, FaKey23, FaKey24, FaKey25, FaKey26, FaKey27, FaKey28, FaKey29, FaKey30, FaKey31, KeySpace}
        Dim ImaName() As String = {FindWord(2536), FindWord(2545), FindWord(2554), FindWord(2563), FindWord(2572), FindWord(2581), FindWord(2590), FindWord(2599), FindWord(2608), FindWord(2617), FindWord(2626), FindWord(2635), FindWord(2644), FindWord(2653), FindWord(2662), FindWord(2671), FindWord(2680), FindWord(2689), FindWord(2698), FindWord(2707), FindWord(2716), FindWord(2725), FindWord(2734), FindWord(2743), FindWord(2752), FindWord(2761), FindWord(2770), FindWord(2779), FindWord(2788), FindWord(2797), FindWord(2806), FindWord(2815), FindWord(2824)}
        Dim RowNumApp() As Integer = {RowPoint(0), RowPoint(1), RowPoint(2), RowPoint(3), RowPoint(4), RowPoint(5), RowPoint(6), RowPoint(7), RowPoint(8), RowPoint(9), RowPoint(11), RowPoint(12), RowPoint(13), RowPoint(14), RowPoint(15), RowPoint(16), RowPoint(17), RowPoint(18), RowPoint(19), RowPoint(20), RowPoint(21), RowPoint(0), RowPoint(1), RowPoint(2), RowPoint(3), RowPoint(4), RowPoint(5), RowPoint(6), RowPoint(7), RowPoint(8), RowPoint(9), RowPoint(10), RowPoint(5)}
        Dim ColumnNumApp() As Integer = {ColumnPoint(0), ColumnPoint(0), ColumnPoint(0), ColumnPoint(0), ColumnPoint(0), ColumnPoint(0), ColumnPoint(0), ColumnPoint(0), ColumnPoint(0), ColumnPoint(0), ColumnPoint(1), ColumnPoint(1), ColumnPoint(1), ColumnPoint(1), ColumnPoint(1), ColumnPoint(1), ColumnPoint(1), ColumnPoint(1), ColumnPoint(1), ColumnPoint(1), ColumnPoint(1), ColumnPoint(2), ColumnPoint(2), ColumnPoint(2), ColumnPoint(2), ColumnPoint(2), ColumnPoint(2), ColumnPoint(2), ColumnPoint(2), ColumnPoint(2), ColumnPoint(2), ColumnPoint(2), ColumnPoint(3)}
        For i = 0 To ImageKeysArr.Length - 1
            ImageKeysArr(i).Name = ImaName(i)
            ImageKeysArr(i).VerticalAlignment = Windows.VerticalAlignment.Top
            ImageKeysArr(i).HorizontalAlignment = Windows.HorizontalAlignment.Center
            ImageKeysArr(i).Height = 150 * ScreenRatio.ResolutionY

            Img = New BitmapImage
            ' The space key, named FindWord(2824), is seven normal widths wide (525 against 75)
            ' and uses its own bitmap; its label shows FindWord(146) instead of its name.
            If ImageKeysArr(i).Name = FindWord(2824) Then
                Img = LoadBitmap(FindWord(1044), True)
                ImageKeysArr(i).Width = 525 * ScreenRatio.ResolutionX
            Else
                Img = LoadBitmap(FindWord(2048), True)
                ImageKeysArr(i).Width = 75 * ScreenRatio.ResolutionX
            End If
            ImageKeysArr(i).Source = Img
            ImageKeysArr(i).Margin = New Thickness(RowNumApp(i), ColumnNumApp(i), 0, 0)
            KeyGrid.Children.Add(ImageKeysArr(i))
            If isTouch Then
                AddHandler ImageKeysArr(i).TouchDown, AddressOf Ima_Key_Down
                AddHandler ImageKeysArr(i).TouchUp, AddressOf Ima_Key_Up
            Else
                AddHandler ImageKeysArr(i).MouseDown, AddressOf Ima_Key_Down
                AddHandler ImageKeysArr(i).MouseUp, AddressOf Ima_Key_Up
            End If
            Dim DontHaveNewLine As New TextBox
            DontHaveNewLine.Background = Brushes.Transparent
            DontHaveNewLine.TextAlignment = TextAlignment.Center
            DontHaveNewLine.Height = ImageKeysArr(i).Height
            DontHaveNewLine.Width = ImageKeysArr(i).Width
            If ImaName(i).Replace(FindWord(2083), "") = FindWord(2073) Then
                DontHaveNewLine.Text = FindWord(146)

            Else
                DontHaveNewLine.Text = ImaName(i).Replace(FindWord(2083), "")
            End If
            DontHaveNewLine.VerticalAlignment = Windows.VerticalAlignment.Top
            DontHaveNewLine.HorizontalAlignment = Windows.HorizontalAlignment.Center
            DontHaveNewLine.Margin = New Thickness(RowNumApp(i), ColumnNumApp(i) + 40 * ScreenRatio.ResolutionY, 0, 0)
            DontHaveNewLine.IsHitTestVisible = False
            DontHaveNewLine.Focusable = False
            DontHaveNewLine.IsReadOnly = True
            DontHaveNewLine.FontFamily = New FontFamily(FindWord(158))
            DontHaveNewLine.FontSize = 42 * ScreenRatio.ResolutionX
            DontHaveNewLine.BorderThickness = New Thickness(0)
            KeyGrid.Children.Add(DontHaveNewLine)


        Next
    End Sub


    ''' <summary>
    ''' Shrinks a name box's font one point at a time until the text is no wider than the box width
    ''' minus 5. After a delete, when SelectedKey is ImageDel, it first grows the font while the
    ''' text is narrower than the width plus 5 and the size is below MaxTitleSize. Any overshoot
    ''' from growing is then trimmed by the shrink loop. Example: in a 200-wide box, shrinking stops
    ''' once the measured width is 195 or less.
    ''' </summary>
    Private Sub TxtLastName_TextChanged(sender As TextBox, e As TextChangedEventArgs) Handles TxtLastName.TextChanged, TxtFirstName.TextChanged
        Dim Size As Integer = MeasureText(sender.Text, sender.FontFamily, sender.FontStyle, sender.FontWeight, sender.FontStretch, sender.FontSize).Width
        If SelectedKey IsNot Nothing AndAlso SelectedKey.Name = ImageDel.Name Then
            Do While Size < sender.Width + 5 And sender.FontSize < MaxTitleSize
                sender.FontSize += 1
                Size = MeasureText(sender.Text, sender.FontFamily, sender.FontStyle, sender.FontWeight, sender.FontStretch, sender.FontSize).Width
            Loop
        End If
        Do While Size > sender.Width - 5
            sender.FontSize -= 1
            Size = MeasureText(sender.Text, sender.FontFamily, sender.FontStyle, sender.FontWeight, sender.FontStretch, sender.FontSize).Width
        Loop

    End Sub

End Class

End Namespace
