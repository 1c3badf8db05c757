' Shows a full-screen numeric keypad for entering a number of bounded length, such as a phone
' number, and reports the result through ApproveDown. Callers set the public lengths, InitialValue
' and theInputType before the control loads, because the Loaded handler reads them. The Loaded
' handler builds the backing images, the approve and delete images and the digit keys, then shows
' the initial value padded with underscores. Each press runs a Down handler that highlights the
' key, then an Up handler that edits Num and redraws TxtInput. SelectedKey and MelliCodeMouseDown
' are shared between these handlers, so an Up only acts after a Down. CheckApprove is reached from
' the approve image, or from Return when barcode input is on, and validates the entry before
' raising ApproveDown.
Imports PCPos
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Image
Imports System.Windows.Controls.Primitives
Imports System.Windows.Media
Imports System.Windows.Media.Animation
Imports System.Windows.Media.Effects
Imports System.Windows.Input
Imports System.ComponentModel
Imports WpfPageTransitions


Namespace Brirezo
Partial Public Class InputPage : Inherits UserControl
    ''' <summary>
    ''' Digits entered so far, without the underscore padding that TxtInput shows.
    ''' </summary>
    Public Num As String = ""
    Enum InputType
        Non
        Phone
        MelliCode
    End Enum
    ''' <summary>
    ''' The key image pressed last; the next press restores its normal background before
    ''' highlighting the new key.
    ''' </summary>
    Public SelectedKey As New Image
    Dim Ima_8 As New Image
    Dim Ima_9 As New Image
    Dim Ima_0 As New Image
    Dim Ima_1 As New Image
    Dim Ima_2 As New Image
    Dim Ima_3 As New Image
    Dim Ima_4 As New Image
    Dim Ima_5 As New Image
    Dim Ima_6 As New Image
    Dim Ima_7 As New Image
    Dim Ima_MelliCode_Del As New Image
    Dim Ima_Del As New Image
    Public BackIma As Image
    Public Approve As Image
    ''' <summary>
    ''' Raised with the entered number on success, or with "0" when the entry is too short or fails
    ''' the amount check.
    ''' </summary>
    Public Event ApproveDown(ByVal _InputTxt As String)
    ''' <summary>
    ''' True once TxtInput holds no underscore slots; a delete that brings slots back sets it to
    ''' False.
    ''' </summary>
    Public Complete As Boolean
    ''' <summary>
    ''' Set by the first successful approval; while True, CheckApprove raises no further success,
    ''' and this class never sets it back.
    ''' </summary>
    Public LastClick As Boolean

    ''' <summary>
    ''' Upper limit on digits from the keypad; with MinMaxLength 0 it is also the exact length that
    ''' approval requires.
    ''' </summary>
    Public MaxLength As UShort
    ''' <summary>
    ''' When nonzero, this is the shortest accepted length and the number of slots shown; e.g.
    ''' MinMaxLength 10 with MaxLength 12 shows ten slots.
    ''' </summary>
    Public MinMaxLength As UShort
    ''' <summary>
    ''' Delete never shortens Num below this; with MinLength 2 and Num "0912", repeated deletes stop
    ''' at "09".
    ''' </summary>
    Public MinLength As UShort
    ''' <summary>
    ''' Bitmap names for the normal key look; appending "Selected" gives the pressed look.
    ''' </summary>
    Public KeyImaName As String = "Ima_KeyBack"
    Public KeyDelImaName As String = "Ima_KeyDelBack"
    Public InitialValue As String
    Public LostFocus As Boolean
    ''' <summary>
    ''' When True, Loaded hooks PreviewKeyDown and focuses TxtInput, so typed input ending in Return
    ''' goes through ReadBarcodePage_KeyDown.
    ''' </summary>
    Public BarcodeActive As Boolean
    Public theInputType As InputType
    Public Sub New(Optional _BarcodeActive As Boolean = False)
        ' This call is required by the designer.
        InitializeComponent()
        Me.BarcodeActive = _BarcodeActive
        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub PhonePage_Loaded(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        Try
            ' Base offset passed to NewImage for each image here and to CreateNumKeys, so changing
            ' it moves the whole layout together.
            Dim LeftTitle As Integer = 200
            If theInputType = InputType.Phone Then
                ' The hint is queued on MainDispatcher at Background priority, so it runs after
                ' the loading work instead of inside it; InputType.Non plays no hint.
                MainDispatcher.BeginInvoke(Windows.Threading.DispatcherPriority.Background, New CalltheClick(AddressOf SetSound), Sounds.PhoneFirstHint)
            ElseIf theInputType = InputType.MelliCode Then
                MainDispatcher.BeginInvoke(Windows.Threading.DispatcherPriority.Background, New CalltheClick(AddressOf SetSound), Sounds.FirstHint)
            End If
            Me.Width = ScreenWidth
            Me.Height = ScreenHeight

            Dim mySourceBrush13 As New ImageBrush(New Media.Imaging.BitmapImage(New Uri(AppDomain.CurrentDomain.BaseDirectory & "Background1.png")))
            Me.Background = mySourceBrush13
            MainGrid.Margin = New Thickness(0, 0, 0, 0)
            NumGrid.Margin = New Thickness(0, 0, 0, 0)

            BackIma = NewImage(0, LeftTitle + 286, 0, 0, 69, 3116, True)
            MainGrid.Children.Add(BackIma)
            ' A negative Z-index keeps the backing images behind the text box and the keys.
            Panel.SetZIndex(BackIma, -1)

            Dim TextBackIma = NewImage(0, LeftTitle + 240, 0, 0, 1161, 3137, True)
            Dim Index3 = MainGrid.Children.Add(TextBackIma)
            Panel.SetZIndex(TextBackIma, -1)


            Approve = NewImage(0, LeftTitle + 896, 0, 0, 819, 493, True)
            Dim Index11 = MainGrid.Children.Add(Approve)
            ' Only touch events or only mouse events are wired, depending on isTouch, so a single
            ' press is not handled twice.
            If isTouch Then
                AddHandler Approve.TouchUp, AddressOf CheckApprove
            Else
                AddHandler Approve.MouseUp, AddressOf CheckApprove
            End If

            Ima_MelliCode_Del = NewImage(370, LeftTitle + 260, 0, 0, 1304, "Ima_KeyDelBack", True)
            MainGrid.Children.Add(Ima_MelliCode_Del)
            If isTouch Then
                AddHandler Ima_MelliCode_Del.TouchDown, AddressOf Ima_MelliCode_Del_Down
                AddHandler Ima_MelliCode_Del.TouchUp, AddressOf Ima_MelliCode_Del_Up
            Else
                AddHandler Ima_MelliCode_Del.MouseDown, AddressOf Ima_MelliCode_Del_Down
                AddHandler Ima_MelliCode_Del.MouseUp, AddressOf Ima_MelliCode_Del_Up
            End If


            ' Design sizes are scaled by ScreenRatio; e.g. with ResolutionX 1.5 the box is 495
            ' wide and its font size is 72.
            Title.Margin = New Thickness(0, Convert.ToDouble(150 * ScreenRatio.ResolutionY), 0, 0)
            TxtInput.Width = Convert.ToDouble(330 * ScreenRatio.ResolutionX)
            TxtInput.Height = Convert.ToDouble(64 * ScreenRatio.ResolutionY)
            TxtInput.Margin = New Thickness(Convert.ToDouble(-60 * ScreenRatio.ResolutionX), Convert.ToDouble(240 + 2) * ScreenRatio.ResolutionY, 0, 0)
            TxtInput.FontFamily = New System.Windows.Media.FontFamily(New Uri("pack://application:,,,/"), " /font/#B Nazanin")
            TxtInput.FontSize = Convert.ToDouble(48 * ScreenRatio.ResolutionX)


            ' The slot count is MinMaxLength if it is nonzero, else MaxLength; e.g. MaxLength 11
            ' and InitialValue "09" shows "09" plus nine underscores, and a value already filling
            ' the slots adds none.
            TxtInput.Text = InitialValue
            Num = InitialValue
            For i = TxtInput.Text.Length To (If(MinMaxLength = 0, MaxLength, MinMaxLength) - 1)
                TxtInput.Text &= "_"
            Next
            CreateNumKeys(LeftTitle + 380)
            If BarcodeActive Then
                AddHandler Me.PreviewKeyDown, AddressOf ReadBarcodePage_KeyDown
                TxtInput.Focus()
            End If
        Catch ex As Exception
            ' Any failure during setup is shown in a message box, and the page keeps whatever was
            ' built before it.
            MainWindow.MsgShow(ex.ToString, True, MsgBoxStyle.Exclamation, "", 0)
        End Try

    End Sub

    ''' <summary>
    ''' Acts only on Return. Underscores are stripped first, so the length test counts only real
    ''' characters: with MinMaxLength 0 and MaxLength 11 exactly 11 passes, and with MinMaxLength 10
    ''' and MaxLength 12 any length from 10 to 12 passes.
    ''' </summary>
    Private Sub ReadBarcodePage_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        Try
            If e.Key = Key.Return Then
                MainWindow.NullCount = 0
                TxtInput.Text = TxtInput.Text.Replace("_", "")
                If (MinMaxLength = 0 And TxtInput.Text.Length = MaxLength) Or (MinMaxLength > 0 And TxtInput.Text.Length >= MinMaxLength And TxtInput.Text.Length <= MaxLength) Then
                    CheckApprove()
                Else
                    ' Rejected input is reset to empty slots; Num is left unchanged here.
                    TxtInput.Text = ""
                    For i = 0 To (If(MinMaxLength = 0, MaxLength, MinMaxLength) - 1)
                        TxtInput.Text &= "_"
                    Next
                End If
            End If
        Catch ex As Exception
            ex.Source = "ReadBarCodePage , Event : ReadBarcodePage_KeyDown"
            MsgBox(ex.ToString)
        End Try
    End Sub    

    Private Sub CheckNumberAndApprove()
        Dim Source = "فرایند بررسی شماره شخصی"
        ' Anything that fails inside Try is reported with Source as its label; the box is cleared
        ' and refocused in either case.
        Try

        Catch ex As Exception
            ex.Source = "EventLog , Event : " & Source
            MsgBox(ex.ToString)
        End Try

        TxtInput.Text = ""
        TxtInput.Focus()
    End Sub

    Private Sub TxtInput_GotFocus(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles TxtInput.GotFocus
        Try
            LostFocus = False
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub TxtInput_LostFocus(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles TxtInput.LostFocus
        Try
            LostFocus = True
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Set by a Down handler and cleared by the matching Up, so a release whose press began
    ''' elsewhere does not edit Num.
    ''' </summary>
    Dim MelliCodeMouseDown As Boolean

    Private Sub Ima_MelliCode_Del_Up(ByVal sender As Image, ByVal e As System.EventArgs)
        ' Removes the last character, respecting MinLength, and redraws the slots. With
        ' MinMaxLength 10, deleting from 12 digits down to 11 leaves no underscore, so Complete
        ' stays True.
        If Not MelliCodeMouseDown Then Exit Sub

        MelliCodeMouseDown = False
        Dim mySourceDel As New Media.Imaging.BitmapImage
        If SelectedKey IsNot Nothing Then
            ' A previous key whose name contains "Ima_key" gets the delete background back; any
            ' other key gets the normal key background.
            If SelectedKey.Name.Contains("Ima_key") Then
                mySourceDel = LoadBitmap(KeyDelImaName, True)
            Else
                mySourceDel = LoadBitmap(KeyImaName, True)
            End If
            SelectedKey.Source = mySourceDel
        End If

        mySourceDel = New Media.Imaging.BitmapImage
        mySourceDel = LoadBitmap(KeyDelImaName & "Selected", True)
        ' The highlight always goes to Ima_MelliCode_Del, whichever image raised the event.
        Ima_MelliCode_Del.Source = mySourceDel
        SelectedKey = sender

        If Num.Length > MinLength Then Num = Num.Substring(0, Num.Length - 1)
        TxtInput.Text = Num
        For i = TxtInput.Text.Length To (If(MinMaxLength = 0, MaxLength, MinMaxLength) - 1)
            TxtInput.Text &= "_"
        Next
        If TxtInput.Text.Contains("_") Then
            Complete = False
        End If
    End Sub

    ''' <summary>
    ''' Only highlights the delete image and plays its sound; the deletion itself waits for the Up
    ''' event.
    ''' </summary>
    Private Sub Ima_MelliCode_Del_Down(ByVal sender As Image, ByVal e As System.EventArgs)
        MelliCodeMouseDown = True
        ClickPlayer.Stop() 'Enter aktinve ashtebah
        VoicePlayer.Stop()
        MainDispatcher.BeginInvoke(Windows.Threading.DispatcherPriority.Background, New CalltheClick(AddressOf SetSound), Sounds.DeleteKey)

        Dim mySourceDel As New Media.Imaging.BitmapImage
        If SelectedKey IsNot Nothing Then
            If SelectedKey.Name.Contains("Ima_key") Then
                mySourceDel = LoadBitmap(KeyDelImaName, True)
            Else
                mySourceDel = LoadBitmap(KeyImaName, True)
            End If
            SelectedKey.Source = mySourceDel
        End If

        mySourceDel = New Media.Imaging.BitmapImage
        mySourceDel = LoadBitmap(KeyDelImaName & "Selected", True)
        Ima_MelliCode_Del.Source = mySourceDel
        SelectedKey = sender
    End Sub

    Private Sub Ima_MelliCode_Down(ByVal sender As Image, ByVal e As System.EventArgs)
        ' A keypad key whose name ends in "Del", which exists only in the Afghanistan layout, is
        ' routed to the delete handlers.
        If sender.Name.EndsWith("Del") Then Ima_MelliCode_Del_Down(sender, e) : Return
        MelliCodeMouseDown = True
        ClickPlayer.Stop() 'Enter aktinve ashtebah
        VoicePlayer.Stop()

        Dim mySourceDel As New Media.Imaging.BitmapImage
        If SelectedKey IsNot Nothing Then
            If SelectedKey.Name.Contains("Ima_key") Then
                mySourceDel = LoadBitmap(KeyDelImaName, True)
            Else
                mySourceDel = LoadBitmap(KeyImaName, True)
            End If
            SelectedKey.Source = mySourceDel
        End If

        ' Unlike the delete path, the key sound is queued after the old key is restored.
        MainDispatcher.BeginInvoke(Windows.Threading.DispatcherPriority.Background, New CalltheClick(AddressOf SetSound), Sounds.KeyPress)
        mySourceDel = New Media.Imaging.BitmapImage
        mySourceDel = LoadBitmap(KeyImaName & "Selected", True)
        sender.Source = mySourceDel

        SelectedKey = sender
    End Sub

    Private Sub Ima_MelliCode_Up(ByVal sender As Image, ByVal e As System.EventArgs)
        ' The digit comes from the key's name, so "Ima_MelliCode_7" appends "7". A press at
        ' MaxLength still highlights the key but adds nothing.
        If sender.Name.EndsWith("Del") Then Ima_MelliCode_Del_Up(sender, e) : Return
        If Not MelliCodeMouseDown Then Exit Sub

        MelliCodeMouseDown = False
        Dim mySourceDel As New Media.Imaging.BitmapImage
        If SelectedKey IsNot Nothing Then
            If SelectedKey.Name.Contains("Ima_key") Then
                mySourceDel = LoadBitmap(KeyDelImaName, True)
            Else
                mySourceDel = LoadBitmap(KeyImaName, True)
            End If
            SelectedKey.Source = mySourceDel
        End If

        mySourceDel = New Media.Imaging.BitmapImage
        mySourceDel = LoadBitmap(KeyImaName & "Selected", True)
        sender.Source = mySourceDel
        SelectedKey = sender
        If Num.Length < MaxLength Then
            Num &= sender.Name.Replace("Ima_MelliCode_", "")
            TxtInput.Text = Num
            For i = TxtInput.Text.Length To (If(MinMaxLength = 0, MaxLength, MinMaxLength) - 1)
                TxtInput.Text &= "_"
            Next
        End If
        ' The Complete sound plays on every release that leaves no slots, including presses
        ' ignored at MaxLength.
        If Not TxtInput.Text.Contains("_") Then
            MainDispatcher.BeginInvoke(Windows.Threading.DispatcherPriority.Background, New CalltheClick(AddressOf SetSound), Sounds.Complete)
            Complete = True
        Else
            Complete = False
        End If
    End Sub

    Private Sub CheckApprove()
        Try
            ClickPlayer.Stop() 'Enter aktinve ashtebah
            VoicePlayer.Stop()
            MainDispatcher.BeginInvoke(Windows.Threading.DispatcherPriority.Background, New CalltheClick(AddressOf SetSound), Sounds.Approve)

            ' Num is rebuilt from TxtInput, so text typed through barcode input is used as well as
            ' keypad digits.
            Num = TxtInput.Text.Replace("_", "")
            If TxtInput.Text.Replace("_", "").Length < (If(MinMaxLength = 0, MaxLength, MinMaxLength)) Then
                MainDispatcher.BeginInvoke(Windows.Threading.DispatcherPriority.Background, New CalltheClick(AddressOf SetSound), Sounds.Invalid)
                RaiseEvent ApproveDown("0")
            ElseIf MaxLength = 10 AndAlso Title.Text = "مبلغ قبض" AndAlso MainModule.CheckMoney(TxtInput.Text.Replace("_", "")) = 0 Then
                MainDispatcher.BeginInvoke(Windows.Threading.DispatcherPriority.Background, New CalltheClick(AddressOf SetSound), Sounds.Invalid)
                RaiseEvent ApproveDown("0")
            ElseIf Not LastClick Then
                LastClick = True
                ' In a phone number every "0989" is replaced by "_", so "09891234567" is raised as
                ' "_1234567".
                RaiseEvent ApproveDown(If(theInputType = InputType.Phone, Num.Replace("0989", "_"), Num))
            End If

        Catch ex As Exception
            MainWindow.MsgShow(ex.ToString, True, MsgBoxStyle.Exclamation, "", 0)
        End Try
    End Sub

#Region " KeyBoard"

    ''' <summary>
    ''' Column offsets are -220, 0 and 220, and the rows are _Margin plus 0, 110, 220 and 330; with
    ''' _Margin 580 the rows are 580, 690, 800 and 910. Keys 9, 0 and 1 fill the first row, and so
    ''' on; 8 sits in the middle column of the fourth row, with Del to its right.
    ''' </summary>
    Private Sub CreateNumKeys(_Margin As Integer)
        Dim MySource = New Media.Imaging.BitmapImage
        Dim Margin(3) As Integer
        For i = 0 To 2
            Margin(i) = 220 * (i - 1)
        Next
        Dim X(3) As Integer
        For i = 0 To 3
            X(i) = _Margin + (110 * i)
        Next
        Dim Ima() As Image, LabelText() As String, MarginX() As Integer, MarginY() As Integer
        ' The Afghanistan layout adds an eleventh key for delete; otherwise there are ten keys,
        ' and the last MarginX and MarginY entries go unused.
        If AppSetting.Currency = CurrencyType.Afghanistan Then
            Ima = {Ima_9, Ima_0, Ima_1, Ima_2, Ima_3, Ima_4, Ima_5, Ima_6, Ima_7, Ima_8, Ima_Del}
            LabelText = {"Ima_MelliCode_9", "Ima_MelliCode_0", "Ima_MelliCode_1", "Ima_MelliCode_2", "Ima_MelliCode_3", "Ima_MelliCode_4", "Ima_MelliCode_5", "Ima_MelliCode_6", "Ima_MelliCode_7", "Ima_MelliCode_8", "Ima_MelliCode_Del"}
        Else
            Ima = {Ima_9, Ima_0, Ima_1, Ima_2, Ima_3, Ima_4, Ima_5, Ima_6, Ima_7, Ima_8}
            LabelText = {"Ima_MelliCode_9", "Ima_MelliCode_0", "Ima_MelliCode_1", "Ima_MelliCode_2", "Ima_MelliCode_3", "Ima_MelliCode_4", "Ima_MelliCode_5", "Ima_MelliCode_6", "Ima_MelliCode_7", "Ima_MelliCode_8"}
        End If
        MarginX = {Margin(0), Margin(1), Margin(2), Margin(0), Margin(1), Margin(2), Margin(0), Margin(1), Margin(2), Margin(1), Margin(2)}
        MarginY = {X(0), X(0), X(0), X(1), X(1), X(1), X(2), X(2), X(2), X(3), X(3)}
        For i As Integer = 0 To Ima.Length - 1
            ' Each key is named from LabelText, which the Up handler parses to get the digit.
            Ima(i) = NewImage(MarginX(i), MarginY(i), 0, 0, LabelText(i), "Ima_KeyBack", True)
            Dim Index = NumGrid.Children.Add(Ima(i))
            If isTouch Then
                AddHandler Ima(i).TouchDown, AddressOf Ima_MelliCode_Down
                AddHandler Ima(i).TouchUp, AddressOf Ima_MelliCode_Up
            Else
                AddHandler Ima(i).MouseDown, AddressOf Ima_MelliCode_Down
                AddHandler Ima(i).MouseUp, AddressOf Ima_MelliCode_Up
            End If
            'sending invisible lablel to the top
            Dim InVisibleImg As TextBox = NewTextBox(CInt(MarginX(i) * ScreenRatio.ResolutionX), CInt(MarginY(i) * ScreenRatio.ResolutionY), CInt(Ima(i).Width), CInt(Ima(i).Height), LabelText(i).Replace("Ima_MelliCode_", ""), "Ima_key" & LabelText(i).Replace("Ima_MelliCode_", ""), " /font/#B Nazanin", CInt(64 * ScreenRatio.ResolutionX), TextAlignment.Center, Brushes.Black, False, FlowDirection.LeftToRight, 0, TextWrapping.NoWrap, TextBoxStyle.Normal, False)
            NumGrid.Children.Add(InVisibleImg)
        Next
    End Sub
#End Region
End Class
End Namespace
