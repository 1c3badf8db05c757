' Builds a full-screen page where the user picks passenger counts from rows of numbered images,
' then reports the choice as an array of seats. The Loaded handler lays out the rows and
' preselects the image matching each incoming count by calling AirPort_Down directly, with a null
' event. Every image, including the confirm button, routes to AirPort_Down, which tells them apart
' by name prefix. It either moves the highlight within a row or, for confirm, validates the counts
' and raises ApproveDown. The count fields must be set before the control loads, because Loaded
' snapshots them into the Last*Number fields.
Imports System.ServiceModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Media.Imaging

Namespace Brirezo
Partial Public Class SelectPassengerNumberPageIxmemex
    Inherits System.Windows.Controls.UserControl

    ''' <summary>
    ''' Raised at most once while LastClick stays True; it carries either freshly built seats or
    ''' Travel.SelectedSeats.
    ''' </summary>
    Public Event ApproveDown(ByVal Seats As TravelModule.Seat())
    ''' <summary>
    ''' Current selections, parsed from the clicked image's name; callers may preset them before
    ''' Loaded to choose the initial highlight.
    ''' </summary>
    Public InfantNumber As UShort
    Public ChildNumber As UShort
    Public AdultNumber As UShort
    ''' <summary>
    ''' Snapshot of the counts taken in Loaded before preselection; on confirm, any difference means
    ''' new seats are built instead of reusing Travel.SelectedSeats.
    ''' </summary>
    Public LastInfantNumber As UShort
    Public LastChildNumber As UShort
    Public LastAdultNumber As UShort
    ''' <summary>
    ''' Currently highlighted image in each row, so AirPort_Down can restore the previous one's
    ''' bitmap when another is picked.
    ''' </summary>
    Dim LastInfant As Image
    Dim LastChild As Image
    Dim LastAdult As Image
    ''' <summary>
    ''' Latch that blocks a second ApproveDown from repeated confirm clicks; nothing in this class
    ''' resets it.
    ''' </summary>
    Public LastClick As Boolean
    ''' <summary>
    ''' Must be set when the counts are left unchanged, since confirm then reads
    ''' Travel.SelectedSeats.
    ''' </summary>
    Public Travel As TravelModule.Travel
    Private Sub SelectAirport_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        Me.Width = ScreenWidth
        Me.Height = ScreenHeight
        Dim bgbrush = New ImageBrush(LoadBitmap(MainWindow.GetLanguage(24)))
        Me.Background = bgbrush
        MainGrid.VerticalAlignment = VerticalAlignment.Top
        MainGrid.HorizontalAlignment = HorizontalAlignment.Center
        MainGrid.Margin = New Thickness(0, 0, 0, 0)
        ' The top margin scales with ScreenRatio.ResolutionY so the title keeps its place across
        ' vertical resolutions.
        Title.Margin = New Thickness(0, 250 * ScreenRatio.ResolutionY, 0, 0)
        MainGrid.Children.Add(NewImage(0, 436, 0, 0, MainWindow.GetLanguage(59010), MainWindow.GetLanguage(59035)))
        MainGrid.Children.Add(NewTextBox(700, 450, 200, 50, MainWindow.GetLanguage(1718), MainWindow.GetLanguage(59068), MainWindow.GetLanguage(158), 32, TextAlignment.Left, Brushes.Black))
        MainGrid.Children.Add(NewTextBox(700, 500, 200, 50, MainWindow.GetLanguage(59087), MainWindow.GetLanguage(59068), MainWindow.GetLanguage(158), 22, TextAlignment.Left, Brushes.Black))
        ' Rows depend on MainWindow.CIP: 2 or 3 adds the child labels, 1 or 3 adds the infant
        ' labels, and the adult row always appears.
        If MainWindow.CIP = 2 Or MainWindow.CIP = 3 Then
            MainGrid.Children.Add(NewTextBox(700, 580, 200, 50, MainWindow.GetLanguage(1733), MainWindow.GetLanguage(59122), MainWindow.GetLanguage(158), 32, TextAlignment.Left, Brushes.Black))
            MainGrid.Children.Add(NewTextBox(700, 630, 200, 50, MainWindow.GetLanguage(59141), MainWindow.GetLanguage(59122), MainWindow.GetLanguage(158), 22, TextAlignment.Left, Brushes.Black))
        End If
        If MainWindow.CIP = 1 Or MainWindow.CIP = 3 Then
            MainGrid.Children.Add(NewTextBox(700, 710, 200, 50, MainWindow.GetLanguage(59172), MainWindow.GetLanguage(59183), MainWindow.GetLanguage(158), 32, TextAlignment.Left, Brushes.Black))
            MainGrid.Children.Add(NewTextBox(700, 760, 200, 50, MainWindow.GetLanguage(59202), MainWindow.GetLanguage(59183), MainWindow.GetLanguage(158), 22, TextAlignment.Left, Brushes.Black))
        End If

        ' The snapshot has to come before the loop, because the preselection calls below can
        ' change AdultNumber.
        LastInfantNumber = InfantNumber
        LastChildNumber = ChildNumber
        LastAdultNumber = AdultNumber
        For index As Integer = 1 To 9
            Dim X, Y As Integer
            ' X drops by 140 per step: index 1 sits at 400 and index 9 at -720, so higher counts
            ' are placed further left.
            X = 540 - (140 * index)
            Y = 450
            ' The number is appended to the name so AirPort_Down can recover it by stripping the
            ' prefix.
            Dim ChangeImage = NewImage(X, Y, 0, 0, MainWindow.GetLanguage(59233) & index, MainWindow.GetLanguage(59250))
            MainGrid.Children.Add(ChangeImage)
            If isTouch Then
                AddHandler ChangeImage.TouchUp, AddressOf Me.AirPort_Down
            Else
                AddHandler ChangeImage.MouseUp, AddressOf Me.AirPort_Down
            End If
            ' For a UShort, Nothing compares as 0, so an AdultNumber of 0 preselects 1; the
            ' snapshot stays 0, so confirm then sees a change and builds new seats.
            If index = If(AdultNumber <> Nothing, AdultNumber, 1) Then
                AirPort_Down(ChangeImage, Nothing)
            End If
            MainGrid.Children.Add(NewTextBox(X + 70, Y, 100, 50, CStr(index), MainWindow.GetLanguage(1285) & index, MainWindow.GetLanguage(158), 32, TextAlignment.Left, Brushes.Black))
            MainGrid.Children.Add(NewTextBox(X + 70, Y + 50, 100, 50, MainWindow.GetLanguage(8336), MainWindow.GetLanguage(59277) & index, MainWindow.GetLanguage(158), 22, TextAlignment.Left, Brushes.Black))
            If MainWindow.CIP = 2 Or MainWindow.CIP = 3 Then
                Y = 580
                ' Child and infant names use index - 1, giving child values 0 to 8 and infant
                ' values 0 to 4, so zero can be chosen.
                ChangeImage = NewImage(X, Y, 0, 0, MainWindow.GetLanguage(59298) & (index - 1), MainWindow.GetLanguage(59250))
                MainGrid.Children.Add(ChangeImage)
                If isTouch Then
                    AddHandler ChangeImage.TouchUp, AddressOf Me.AirPort_Down
                Else
                    AddHandler ChangeImage.MouseUp, AddressOf Me.AirPort_Down
                End If
                ' ChildNumber 0 matches index 1, whose image is named with 0.
                If index = ChildNumber + 1 Then
                    AirPort_Down(ChangeImage, Nothing)
                End If
                MainGrid.Children.Add(NewTextBox(X + 70, Y, 100, 50, CStr(index - 1), MainWindow.GetLanguage(1285) & (index - 1), MainWindow.GetLanguage(158), 32, TextAlignment.Left, Brushes.Black))
                MainGrid.Children.Add(NewTextBox(X + 70, Y + 50, 100, 50, MainWindow.GetLanguage(8336), MainWindow.GetLanguage(59277) & (index - 1), MainWindow.GetLanguage(158), 22, TextAlignment.Left, Brushes.Black))
            End If
            ' Only the first five indices get an infant image, which caps infants at 4.
            If index <= 5 Then
                If MainWindow.CIP = 1 Or MainWindow.CIP = 3 Then
                    Y = 710
                    ChangeImage = NewImage(X, Y, 0, 0, MainWindow.GetLanguage(59315) & (index - 1), MainWindow.GetLanguage(59250))
                    MainGrid.Children.Add(ChangeImage)
                    If isTouch Then
                        AddHandler ChangeImage.TouchUp, AddressOf Me.AirPort_Down
                    Else
                        AddHandler ChangeImage.MouseUp, AddressOf Me.AirPort_Down
                    End If
                    If index = InfantNumber + 1 Then
                        AirPort_Down(ChangeImage, Nothing)
                    End If
                    MainGrid.Children.Add(NewTextBox(X + 70, Y, 100, 50, CStr(index - 1), MainWindow.GetLanguage(1285) & (index - 1), MainWindow.GetLanguage(158), 32, TextAlignment.Left, Brushes.Black))
                    MainGrid.Children.Add(NewTextBox(X + 70, Y + 50, 100, 50, MainWindow.GetLanguage(8336), MainWindow.GetLanguage(59277) & (index - 1), MainWindow.GetLanguage(158), 22, TextAlignment.Left, Brushes.Black))
                End If
            End If
        Next
        ' The confirm image shares the same handler; it is recognised by an exact name match
        ' rather than a prefix.
        Dim Confirm = NewImage(0, 850, 0, 0, MainWindow.GetLanguage(819), MainWindow.GetLanguage(493))
        If isTouch Then
            AddHandler Confirm.TouchUp, AddressOf AirPort_Down
        Else
            AddHandler Confirm.MouseUp, AddressOf AirPort_Down
        End If
        MainGrid.Children.Add(Confirm)
    End Sub
    ''' <summary>
    ''' Takes an Image rather than Object; the null event from Loaded is never read.
    ''' </summary>
    Private Sub AirPort_Down(ByVal sender As Image, e As EventArgs)

        Dim bis As New BitmapImage
        ' Order matters: the prefix checks run adult, child, infant, and the first match wins.
        If sender.Name.Contains(MainWindow.GetLanguage(59233)) Then
            If LastAdult IsNot Nothing Then
                bis = LoadBitmap(MainWindow.GetLanguage(59334), True)
                LastAdult.Source = bis
            End If
            bis = LoadBitmap(MainWindow.GetLanguage(59381), True)
            sender.Source = bis
            LastAdult = sender
            ' Strips the prefix and converts the remaining digits implicitly to UShort, for
            ' example a name ending in 7 gives AdultNumber 7.
            AdultNumber = sender.Name.Replace(MainWindow.GetLanguage(59233), "")
        ElseIf sender.Name.Contains(MainWindow.GetLanguage(59298)) Then
            If LastChild IsNot Nothing Then
                bis = LoadBitmap(MainWindow.GetLanguage(59334), True)
                LastChild.Source = bis
            End If
            bis = LoadBitmap(MainWindow.GetLanguage(59381), True)
            sender.Source = bis
            LastChild = sender
            ChildNumber = sender.Name.Replace(MainWindow.GetLanguage(59298), "")
        ElseIf sender.Name.Contains(MainWindow.GetLanguage(59315)) Then
            If LastInfant IsNot Nothing Then
                bis = LoadBitmap(MainWindow.GetLanguage(59334), True)
                LastInfant.Source = bis
            End If
            bis = LoadBitmap(MainWindow.GetLanguage(59381), True)
            sender.Source = bis
            LastInfant = sender
            InfantNumber = sender.Name.Replace(MainWindow.GetLanguage(59315), "")
        ElseIf sender.Name = MainWindow.GetLanguage(819) Then
            ' Example: 5 adults, 3 children and 2 infants total 10, so the first message is shown
            ' and no event fires.
            If AdultNumber + ChildNumber + InfantNumber > 9 Then
                MainWindow.MsgShow(MainWindow.GetLanguage(59434), True, MsgBoxStyle.Exclamation, MainWindow.GetLanguage(1508))
            ElseIf InfantNumber > AdultNumber Then
                MainWindow.MsgShow(MainWindow.GetLanguage(59539), True, MsgBoxStyle.Exclamation, MainWindow.GetLanguage(1508))
            Else
                Dim Seats As New List(Of TravelModule.Seat)
                ' Comparing against the values snapshotted in Loaded decides whether the
                ' previously selected seats are still valid.
                If LastInfantNumber <> InfantNumber Or LastChildNumber <> ChildNumber Or LastAdultNumber <> AdultNumber Then
                    ' Seats are added as infants, then children, then adults; for 1 infant, 0
                    ' children and 2 adults the array holds Infant, Adult, Adult.
                    For i = 0 To InfantNumber - 1
                        Dim Seat As New TravelModule.Seat
                        Seat.Age = TravelModule.Age.Infant
                        Seats.Add(Seat)
                    Next
                    For i = 0 To ChildNumber - 1
                        Dim Seat As New TravelModule.Seat
                        Seat.Age = TravelModule.Age.Child
                        Seats.Add(Seat)
                    Next
                    For i = 0 To AdultNumber - 1
                        Dim Seat As New TravelModule.Seat
                        Seat.Age = TravelModule.Age.Adult
                        Seats.Add(Seat)
                    Next
                    If LastClick = False Then
                        LastClick = True
                        RaiseEvent ApproveDown(Seats.ToArray)
                    End If
                Else
                    ' Counts match what the page opened with, so the existing Travel.SelectedSeats
                    ' is passed on unchanged.
                    If LastClick = False Then
                        LastClick = True
                        RaiseEvent ApproveDown(Travel.SelectedSeats)
                    End If
                End If
            End If
        End If

    End Sub
End Class
End Namespace
