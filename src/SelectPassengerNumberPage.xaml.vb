' Builds a seat-picking screen from Travel.Seats: a vehicle background, one image per seat (with a
' number box on free seats), a quantity counter, reset and confirm buttons, and a dark overlay
' that asks for a gender first. Every clickable image is wired to Terminal_Down, which tells the
' actions apart by text in the sender's Name. The gender stored in TGender decides the icon and
' Gender of each seat picked later. Picks build up in SelectedSeats until reset clears them and
' reopens the overlay, or confirm raises ApproveDown. Travel must be set before the page loads,
' because Loaded reads it at once.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Media.Imaging
Imports Brirezo.TravelModule
Imports Brirezo
Imports WpfPageTransitions

Namespace Brirezo
Public Class SelectPassengerNumberPage

    ''' <summary>
    ''' Raised with SelectedSeats as an array when confirm is pressed while LastClick is still
    ''' False.
    ''' </summary>
    Public Event ApproveDown(ByVal Seats() As TravelModule.Seat)
    Public Travel As TravelModule.Travel
    ''' <summary>
    ''' Set to True just before ApproveDown is raised, so later confirm presses raise nothing unless
    ''' outside code clears it.
    ''' </summary>
    Public LastClick As Boolean

    ''' <summary>
    ''' Each entry's ImaIndex is the seat's index in Terminals, which reset uses to restore that
    ''' seat's icon.
    ''' </summary>
    Private SelectedSeats As New List(Of TravelModule.Seat)
    ''' <summary>
    ''' Indexed by the seat's position in Travel.Seats; the array has 51 slots, 0 to 50.
    ''' </summary>
    Private Terminals(50) As Image
    ''' <summary>
    ''' Written only by the overlay's two gender images; seat clicks read it for the icon and the
    ''' stored Gender.
    ''' </summary>
    Private TGender As TravelModule.Gender

    Private Sub SelectTerminal_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        Me.Width = ScreenWidth
        Me.Height = ScreenHeight


        MainWindow.InfoGrid.Visibility = Windows.Visibility.Visible
        MainGrid.Width = ScreenWidth
        BusGrid.Width = ScreenWidth
        Dim b As New ImageBrush(LoadBitmap(StringTable.GetString(24)))
        Me.Background = b
        MainGrid.VerticalAlignment = Windows.VerticalAlignment.Top
        MainGrid.HorizontalAlignment = Windows.HorizontalAlignment.Center
        MainGrid.Margin = New Thickness(0, 0, 0, 0)
        Title.Margin = New Thickness(0, 250 * ScreenRatio.ResolutionY, 0, 0)

        ' MovI is a column shift added to every seat's X before it becomes pixels, chosen by
        ' vehicle mode and seat count; for example, Car mode with 25 seats gives -1.
        Dim MovI As Integer
        Dim Busbkg As Image
        If Settings.Bus = CarMode.Bus Then
            MovI = -6
            If Travel.Seats.Count = 25 Then
                Busbkg = NewImage(167, 412, 0, 0, StringTable.GetString(58121), StringTable.GetString(58144), True)
            ElseIf Travel.Seats.Count = 36 Or Travel.Seats.Count = 40 Or Travel.Seats.Count = 42 Or Travel.Seats.Count = 45 Then
                If Settings.Bus = CarMode.Car AndAlso (Travel.Seats.Count = 42 Or Travel.Seats.Count = 45) Then MovI = -1
                Busbkg = NewImage(103, 412, 0, 0, StringTable.GetString(58121), StringTable.GetString(58175), True)
            Else
                Busbkg = NewImage(167, 412, 0, 0, StringTable.GetString(58121), StringTable.GetString(58144), True)
            End If

        ElseIf Settings.Bus = CarMode.Car Then
            If Travel.Seats.Count = 25 Then
                MovI = -1
            Else
                MovI = -2
            End If
            Busbkg = NewImage(103, 412, 0, 0, StringTable.GetString(58121), StringTable.GetString(58175), True)

        ElseIf Settings.Bus = CarMode.Train Then
            If Travel.Seats.Count = 25 Then
                MovI = -1
            Else
                MovI = -2
            End If
            Busbkg = NewImage(103, 412, 0, 0, StringTable.GetString(58121), StringTable.GetString(58175), True)
        End If

        Busbkg.HorizontalAlignment = Windows.HorizontalAlignment.Left
        BusGrid.Children.Add(Busbkg)

        Dim SeatIcon As BitmapImage = LoadBitmap(StringTable.GetString(58204), False)

        ' Left = base + icon width × (X + MovI), where base is 240 for 40 or 26 seats and 173
        ' otherwise; Top = 544 + icon height × Y. With a 60 px icon, 40 seats, MovI = -6 and X =
        ' 8, Left = 240 + 60 × 2 = 360.
        For I As Integer = 0 To Travel.Seats.Count - 1
            Dim Left As Integer
            Dim Top As Integer

            If Travel.Seats.Count = 40 Or Travel.Seats.Count = 26 Then
                Left = 240 + SeatIcon.PixelWidth * (Travel.Seats(I).X + MovI)
            Else
                Left = 173 + SeatIcon.PixelWidth * (Travel.Seats(I).X + MovI)
            End If
            Top = 544 + SeatIcon.PixelHeight * Travel.Seats(I).Y

            ' Only free seats get a Tag and a click handler; taken seats show a gender-specific
            ' icon and no number box.
            If Travel.Seats(I).Status = SeatStatus.Free Then
                ' The Name is a prefix plus I, so Terminal_Down can get the Terminals index back
                ' by removing the prefix.
                Terminals(I) = NewImage(Left, Top, 0, 0, StringTable.GetString(58225) & I, StringTable.GetString(58204), True)
                Terminals(I).Tag = Travel.Seats(I).X & StringTable.GetString(1651) & Travel.Seats(I).Y

                If isTouch Then AddHandler Terminals(I).TouchDown, AddressOf Terminal_Down Else AddHandler Terminals(I).MouseDown, AddressOf Terminal_Down
            Else
                If Travel.Seats(I).Gender = TravelModule.Gender.Male Then
                    Terminals(I) = NewImage(Left, Top, 0, 0, StringTable.GetString(58225) & I, StringTable.GetString(58240), True)
                Else
                    Terminals(I) = NewImage(Left, Top, 0, 0, StringTable.GetString(58225) & I, StringTable.GetString(58265), True)
                End If
            End If

            Terminals(I).HorizontalAlignment = Windows.HorizontalAlignment.Left
            Dim TermText As TextBox = NewTextBox(Terminals(I).Margin.Left, Terminals(I).Margin.Top, Terminals(I).Width, Terminals(I).Height, Travel.Seats(I).SeatNo, StringTable.GetString(9844) & I, StringTable.GetString(158), 30 * ScreenRatio.ResolutionX, TextAlignment.Center, Brushes.Black, False, FlowDirection.LeftToRight, 0, TextWrapping.NoWrap, TextBoxStyle.Main, False)
            TermText.HorizontalAlignment = Windows.HorizontalAlignment.Left
            BusGrid.Children.Add(Terminals(I))
            If Travel.Seats(I).Status = SeatStatus.Free Then BusGrid.Children.Add(TermText)
        Next

        Dim QC As Image
        QC = NewImage(666, 702, 0, 0, StringTable.GetString(58304), StringTable.GetString(58335), True)
        QC.HorizontalAlignment = Windows.HorizontalAlignment.Left
        BusGrid.Children.Add(QC)
        ' Raises the quantity texts above the counter image added just before them.
        Panel.SetZIndex(QuantityTxt, 2)
        Panel.SetZIndex(QuantityTitle, 2)
        QuantityTxt.FontSize = 70 * ScreenRatio.ResolutionX
        QuantityTxt.Width = QC.Width * 0.65
        QuantityTxt.TextAlignment = TextAlignment.Center
        ' The count fills the right 65% of the counter image, and the title sits right-aligned in
        ' its left half.
        QuantityTxt.Margin = New Thickness(QC.Margin.Left + QC.Width * 0.35, 720 * ScreenRatio.ResolutionY, 0, 0)
        QuantityTitle.Margin = New Thickness(QC.Margin.Left + 5, 750 * ScreenRatio.ResolutionY, 0, 0)
        QuantityTitle.Width = QC.Width / 2
        QuantityTitle.TextAlignment = TextAlignment.Right
        QuantityTitle.FontSize = 40 * ScreenRatio.ResolutionX

        Dim SelBtn As Image = NewImage(667, 997, 0, 0, StringTable.GetString(58362), StringTable.GetString(58383), True)
        SelBtn.HorizontalAlignment = Windows.HorizontalAlignment.Left
        BusGrid.Children.Add(SelBtn)
        If isTouch Then AddHandler SelBtn.TouchUp, AddressOf Terminal_Down Else AddHandler SelBtn.MouseUp, AddressOf Terminal_Down

        Dim OKBtn As Image = NewImage(666, 857, 0, 0, StringTable.GetString(819), StringTable.GetString(58406), True)
        If isTouch Then AddHandler OKBtn.TouchUp, AddressOf Terminal_Down Else AddHandler OKBtn.MouseUp, AddressOf Terminal_Down
        OKBtn.HorizontalAlignment = Windows.HorizontalAlignment.Left
        BusGrid.Children.Add(OKBtn)

        ' The overlay is visible from the start, so a gender must be picked before any seat click
        ' has an effect on the icon.
        SelectGrid.Visibility = Windows.Visibility.Visible
        SelectGrid.Width = ScreenWidth
        SelectGrid.Height = ScreenHeight
        SelectGrid.Background = New SolidColorBrush(Color.FromArgb(180, 50, 50, 50))
        Dim bImgW As BitmapImage = LoadBitmap(StringTable.GetString(58433), False)
        Dim SelAndEx As Image = NewImage(0, 0, 0, 0, StringTable.GetString(6653), StringTable.GetString(58470), False)
        SelAndEx.VerticalAlignment = Windows.VerticalAlignment.Center
        SelectGrid.Children.Add(SelAndEx)

        Dim SelText As TextBox = NewTextBox(0, -SelAndEx.Height / 2 + 20, SelAndEx.Width, SelAndEx.Height / 2, StringTable.GetString(58509), StringTable.GetString(6529), StringTable.GetString(158), 30 * ScreenRatio.ResolutionX, TextAlignment.Center, Brushes.Black, False, FlowDirection.RightToLeft, 2, TextWrapping.NoWrap, TextBoxStyle.Main, False)
        SelText.VerticalAlignment = Windows.VerticalAlignment.Center

        SelectGrid.Children.Add(SelText)

        ' The male and female images sit either side of centre, each offset by the width of the
        ' bImgW bitmap plus 20.
        Dim MaleSelected As Image = NewImage(0 - bImgW.PixelWidth - 20, 0, 0, 0, StringTable.GetString(58530), StringTable.GetString(58549), False)
        MaleSelected.VerticalAlignment = Windows.VerticalAlignment.Center

        SelectGrid.Children.Add(MaleSelected)
        If isTouch Then AddHandler MaleSelected.TouchUp, AddressOf Terminal_Down Else AddHandler MaleSelected.MouseUp, AddressOf Terminal_Down

        Dim FemaleSelected As Image = NewImage(bImgW.PixelWidth + 20, 0, 0, 0, StringTable.GetString(58602), StringTable.GetString(58433), False)
        FemaleSelected.VerticalAlignment = Windows.VerticalAlignment.Center

        SelectGrid.Children.Add(FemaleSelected)
        If isTouch Then AddHandler FemaleSelected.TouchUp, AddressOf Terminal_Down Else AddHandler FemaleSelected.MouseUp, AddressOf Terminal_Down

        ' InfoGrid stays hidden while the overlay is up; a gender choice in Terminal_Down shows it
        ' again.
        MainWindow.InfoGrid.Visibility = Windows.Visibility.Hidden
    End Sub

    ''' <summary>
    ''' Handles every clickable image on the page. The branches test the Name with Contains in a
    ''' fixed order, and the first match wins. Only confirm is matched by exact equality.
    ''' </summary>
    Private Sub Terminal_Down(sender As Image, e As EventArgs)
        Dim Ima As New BitmapImage

        If sender.Name.Contains(StringTable.GetString(58530)) Then
            TGender = TravelModule.Gender.Male
            SelectGrid.Visibility = Visibility.Hidden
            MainWindow.InfoGrid.Visibility = Visibility.Visible
        ElseIf sender.Name.Contains(StringTable.GetString(58602)) Then
            TGender = TravelModule.Gender.Female
            SelectGrid.Visibility = Visibility.Hidden
            MainWindow.InfoGrid.Visibility = Visibility.Visible
        ElseIf sender.Name.Contains(StringTable.GetString(58225)) Then
            ' If TGender is neither value, the seat icon is left unchanged, but the seat is still
            ' recorded below.
            If TGender = Gender.Male Then
                Ima = LoadBitmap(StringTable.GetString(58617), True)
                sender.Source = Ima
            ElseIf TGender = Gender.Female Then
                Ima = LoadBitmap(StringTable.GetString(58642), True)
                sender.Source = Ima
            End If
            ' Hides this seat's number box, found by matching the box's prefix plus the sender's
            ' index.
            For Each chil As TextBox In BusGrid.Children.OfType(Of TextBox)()
                If chil.Name = StringTable.GetString(9844) & sender.Name.Replace(StringTable.GetString(58225), "") Then
                    chil.Visibility = Windows.Visibility.Hidden
                End If
            Next
            ' A seat already in SelectedSeats is not added a second time, and the count stays the
            ' same.
            If SelectedSeats.FindIndex(Function(si) si.ImaIndex = sender.Name.Replace(StringTable.GetString(58225), "")) = -1 Then
                ' no selected
                For I As Integer = 0 To Travel.Seats.Length - 1
                    ' Tag holds X and Y joined by StringTable.GetString(1651) at load time, and the split on that same text reads them back by
                    ' position. The first seat with matching coordinates wins.
                    If Travel.Seats(I).X = sender.Tag.ToString.Split({StringTable.GetString(1651)}, StringSplitOptions.None)(0) AndAlso Travel.Seats(I).Y = sender.Tag.ToString.Split({StringTable.GetString(1651)}, StringSplitOptions.None)(1) Then
                        Dim Chosen As New TravelModule.Seat
                        Chosen = Travel.Seats(I)
                        Chosen.ImaIndex = sender.Name.Replace(StringTable.GetString(58225), "")
                        ' Male is stored as 0; any other TGender is stored as 1.
                        Chosen.Gender = If(TGender = Gender.Male, 0, 1)
                        SelectedSeats.Add(Chosen)

                        ' Warns when a list neighbour is sold, is in the same row and has the
                        ' other gender: the next entry must have X one less than the chosen seat,
                        ' and the previous entry X one more. For example, if the chosen seat is
                        ' X=3, Y=1 and Seats(I+1) is sold with X=2, Y=1 and the other gender, the
                        ' message appears. The seat stays selected either way.
                        If (I < (Travel.Seats.Length - 1) AndAlso Travel.Seats(I + 1).Status = SeatStatus.Sold AndAlso Travel.Seats(I + 1).Y = Chosen.Y AndAlso Travel.Seats(I + 1).Gender <> Chosen.Gender AndAlso Travel.Seats(I + 1).X + 1 = Chosen.X) OrElse (I > 0 AndAlso Travel.Seats(I - 1).Y = Chosen.Y AndAlso Travel.Seats(I - 1).Status = SeatStatus.Sold AndAlso Travel.Seats(I - 1).Gender <> Chosen.Gender AndAlso Travel.Seats(I - 1).X - 1 = Chosen.X) Then
                            MainWindow.MsgShow(StringTable.GetString(58681), True, MsgBoxStyle.Exclamation, StringTable.GetString(58845), 0)
                        End If
                        Exit For
                    End If
                Next
                QuantityTxt.Text = SelectedSeats.Count
            End If
        ElseIf sender.Name.Contains(StringTable.GetString(58362)) Then
            ' Reset puts the free icon back on every selected seat, shows its number box, empties
            ' the list and reopens the overlay so the gender is asked again.
            Dim Ima2 As BitmapImage = LoadBitmap(StringTable.GetString(58204), False)
            For I As Integer = 0 To SelectedSeats.Count - 1
                Terminals(SelectedSeats(I).ImaIndex).Source = Ima2
                For Each chil As TextBox In BusGrid.Children.OfType(Of TextBox)()
                    If chil.Name = StringTable.GetString(9844) & Terminals(SelectedSeats(I).ImaIndex).Name.Replace(StringTable.GetString(58225), "") Then
                        chil.Visibility = Windows.Visibility.Visible
                    End If
                Next
            Next
            SelectedSeats = New List(Of TravelModule.Seat)
            SelectGrid.Visibility = Windows.Visibility.Visible
            MainWindow.InfoGrid.Visibility = Visibility.Hidden

            QuantityTxt.Text = SelectedSeats.Count
        ElseIf sender.Name = StringTable.GetString(819) Then
            ' Confirm with nothing selected only shows a message; no event is raised.
            If SelectedSeats.Count = 0 Then
                MainWindow.MsgShow(StringTable.GetString(58856), True, MsgBoxStyle.Exclamation, StringTable.GetString(58845), 0)
            Else
                If Not LastClick Then
                    LastClick = True
                    RaiseEvent ApproveDown(SelectedSeats.ToArray)
                End If
            End If
        End If
    End Sub

End Class
End Namespace
