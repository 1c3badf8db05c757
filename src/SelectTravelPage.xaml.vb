' Shows a paged list of trips for the search held in TravelCondition and reports the trip the user
' picks. On load it wires the active provider's availability and fare events, and Refresh_Down
' starts that provider's availability query on a worker thread. The result comes back through
' SetTravels, which sorts it and marshals _SetTravels onto the dispatcher to draw nine rows per
' page. Clicking a row's border runs Travel_Down, which asks for the fare; SetTravel and
' _SetTravel merge that fare into the listed trip and raise ApproveDown. The Load flag is shared
' by all of these: it is cleared when a request starts and set again when a result is drawn, so
' clicks in between are ignored.
Imports WPFPageTransitions
Imports System.Threading
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Media.Imaging
Imports System.Windows.Threading
Imports System.Globalization


Namespace Brirezo
Public Class SelectTravelPage
    ''' <summary>
    ''' Both images are replaced by the ones built in the Loaded handler, and clicks on either of
    ''' them page through Travels.
    ''' </summary>
    Public ImaPre As New Image
    Public ImaNex As New Image
    Public PageTxt As TextBox
    ''' <summary>
    ''' Raised from _SetTravel with the trip whose fare has just been merged, and only while
    ''' LastClick is still False.
    ''' </summary>
    Public Event ApproveDown(ByVal Travel As TravelModule.Travel)
    ''' <summary>
    ''' Must be filled before the page loads, because Refresh_Down reads its Persian Year, Month and
    ''' Day and writes the Gregorian fields from them.
    ''' </summary>
    Public TravelCondition As TravelModule.TravelCondition
    ''' <summary>
    ''' Latest availability result in display order. Paging, row clicks and fare merging all index
    ''' into this array.
    ''' </summary>
    Public Travels As TravelModule.Travel()
    Dim Thread As Thread
    Public LastClick As Boolean   'be in ostadan ke in boolian true shode yani reside be marheleh dovom
    ''' <summary>
    ''' _SetTravels and _SetTravel set it True when a result arrives. Refresh_Down and Travel_Down
    ''' set it False when they start a request.
    ''' </summary>
    Public Load As Boolean   'stop clicking while loading travels
    ''' <summary>
    ''' Zero-based page number, so page n shows Travels(n*9) through Travels(n*9+8).
    ''' </summary>
    Dim IndexPage As Integer
    Dim NumberOfinPage As Integer = 9

    ''' <summary>
    ''' Used with MainDispatcher.Invoke so that results arriving from worker threads touch the
    ''' controls on the dispatcher thread.
    ''' </summary>
    Private Delegate Sub SetTravelsCallback()
    Private Delegate Sub SetTravelCallback(ByVal _Travel As TravelModule.Travel)

    ''' <summary>
    ''' Sizes the page to the screen, subscribes only the active provider's result events, and
    ''' starts the first query. It then builds the two paging images and the page label, which stay
    ''' hidden until _SetTravels decides whether they are needed.
    ''' </summary>
    Private Sub SelectTerminal_Loaded(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        Width = ScreenWidth
        Height = ScreenHeight
        Dim backbrush As New ImageBrush(New BitmapImage(New Uri(AppDomain.CurrentDomain.BaseDirectory + "res\Backg.png")))
        Background = backbrush
        MainGrid.VerticalAlignment = Windows.VerticalAlignment.Top
        MainGrid.HorizontalAlignment = Windows.HorizontalAlignment.Center
        MainGrid.Margin = New Thickness(0, 0, 0, 0)
        Dim BmpScale As New BitmapImage

        ' Only the selected provider's events are wired. Ixmemex/ChapAli have no fare event, so
        ' Travel_Down hands their trip straight to SetTravel.
        If (Setting.Business = eBusiness.Valnelor) Then
            AddHandler ValnelorModule.DataRecieve_Availibility, AddressOf SetTravels
            AddHandler ValnelorModule.DataRecieve_Fare, AddressOf SetTravel
        ElseIf (Setting.Business = eBusiness.Nira) Then
            AddHandler NiraModule.DataRecieve_Availibility, AddressOf SetTravels
            AddHandler NiraModule.DataRecieve_Fare, AddressOf SetTravel
        ElseIf (Setting.Business = eBusiness.Brirezo724) Then
            AddHandler Brirezo724Module.DataRecieve_Availibility, AddressOf SetTravels
            AddHandler Brirezo724Module.DataRecieve_Fare, AddressOf SetTravel
        ElseIf (Setting.Business = eBusiness.Ixmemex Or Setting.Business = eBusiness.ChapAli) Then
            AddHandler IxmemexModule.DataRecieve_Availibility, AddressOf SetTravels
        End If

        MainWindow.HintGrid.Margin = New Thickness(0, 0, 0, 0)
        ' Load must be True here, or Refresh_Down would return without starting the first query.
        Load = True
        Refresh_Down(Nothing, Nothing)
        ' The pixel size of this bitmap places both paging images and the page label at the same
        ' height near the bottom of the screen.
        BmpScale = LoadBitmap("Left4.png", True)
        ImaNex = NewImage(-70 - BmpScale.PixelWidth, ScreenHeight - 3.2 * BmpScale.PixelHeight, 0, 0, "Left4.png", "NexTrav.png", False)
        ImaNex.Visibility = Visibility.Hidden
        MainGrid.Children.Add(ImaNex)
        If isTouch Then
            AddHandler ImaNex.TouchUp, AddressOf TravelNexPre_Down
        Else
            AddHandler ImaNex.MouseUp, AddressOf TravelNexPre_Down
        End If


        ImaPre = NewImage(70 + BmpScale.PixelWidth, ScreenHeight - 3.2 * BmpScale.PixelHeight, 0, 0, "NexTrav.png", "Left4.png", False)
        ImaPre.Visibility = Visibility.Hidden
        MainGrid.Children.Add(ImaPre)
        If isTouch Then
            AddHandler ImaPre.TouchUp, AddressOf TravelNexPre_Down
        Else
            AddHandler ImaPre.MouseUp, AddressOf TravelNexPre_Down
        End If

        PageTxt = NewTextBox(0, (ScreenHeight - 3.2 * BmpScale.PixelHeight) / ScreenRatio.ResolutionY, 100, 50, 1, "صفحه", "Word Article", 32, TextAlignment.Center, Brushes.Black, True, FlowDirection.LeftToRight, 0, TextWrapping.NoWrap, TextBoxStyle.Normal, False)
        MainGrid.Children.Add(PageTxt)
        PageTxt.Visibility = Visibility.Hidden

    End Sub

    ''' <summary>
    ''' Starts a fresh availability query from page 0. It is skipped while a request is running or
    ''' once a trip has been approved.
    ''' </summary>
    Private Sub Refresh_Down(ByVal sender As Image, ByVal e As System.EventArgs)
        If Load = False OrElse LastClick Then Exit Sub
        IndexPage = 0
        Load = False
        ' Ixmemex/ChapAli take TravelCondition without the calendar conversion.
        If (Setting.Business = eBusiness.Ixmemex Or Setting.Business = eBusiness.ChapAli) Then

        Else
            ' Building the DateTime with a PersianCalendar converts the stored Persian date, and
            ' the resulting Gregorian parts are written back for the provider.
            Dim now As System.DateTime = New System.DateTime(TravelCondition.Year, CInt(TravelCondition.Month), CInt(TravelCondition.Day), New PersianCalendar)
            TravelCondition.Day_En = now.Day
            TravelCondition.Month_En = now.Month
            TravelCondition.Year_En = now.Year
            ' Maps .NET's Sunday=0..Saturday=6 onto Saturday=1..Friday=7. Saturday (6) gives (7
            ' Mod 7)+1 = 1, Sunday (0) gives 2, and Friday (5) gives 7.
            TravelCondition.DayofWeek = (now.DayOfWeek + 1) Mod 7 + 1
        End If
        ' Shows MainWindow's hint grid and sets its busy flags. _SetTravels and _SetTravel reverse
        ' these settings when a result arrives.
        MainWindow.HintGrid.Visibility = Visibility.Visible
        MainWindow.ThreadActive = True
        MainWindow.da_Finished = False
        MainWindow.da1_Completed(Nothing, Nothing)
        If (Setting.Business = eBusiness.Valnelor) Then
            Thread = New Thread(AddressOf ValnelorModule.GetAvailability_old)
        ElseIf (Setting.Business = eBusiness.Nira) Then
            Thread = New Thread(AddressOf NiraModule.GetAvailability)
        ElseIf (Setting.Business = eBusiness.Brirezo724) Then
            Thread = New Thread(AddressOf Brirezo724Module.GetAvailability)
        ElseIf (Setting.Business = eBusiness.Ixmemex Or Setting.Business = eBusiness.ChapAli) Then
            Thread = New Thread(AddressOf IxmemexModule.GetAvailability)
        End If
        ' The provider method receives TravelCondition as its thread argument and reports back
        ' through the DataRecieve_Availibility event wired in the Loaded handler.
        Thread.Start(TravelCondition)

    End Sub

    ''' <summary>
    ''' Runs when a row's border image is clicked, and requests the fare for that row's trip.
    ''' </summary>
    Private Sub Travel_Down(ByVal sender As Image, ByVal e As EventArgs)
        If Load Then
            Load = False
            MainWindow.HintGrid.Visibility = Visibility.Visible
            MainWindow.ThreadActive = True
            MainWindow.da_Finished = False
            MainWindow.da1_Completed(Nothing, Nothing)
            ' Recovers the MoveCode from the image name that _SetTravels gave the border. For
            ' example, MoveCode "img12" was named "Locationbox12", which turns back into "img12".
            Dim Ind As Integer = Travels.ToList().FindIndex(Function(t) t.MoveCode = sender.Name.Replace("Location", "").Replace("box", "img"))
            If (Setting.Business = eBusiness.Valnelor) Then
                Thread = New Thread(AddressOf ValnelorModule.GetFare)
                Thread.Start(Travels(Ind))
            ElseIf (Setting.Business = eBusiness.Nira) Then
                Thread = New Thread(AddressOf NiraModule.GetFare)
                Thread.Start(Travels(Ind))
            ElseIf (Setting.Business = eBusiness.Brirezo724) Then
                Thread = New Thread(AddressOf Brirezo724Module.GetFare)
                Thread.Start(Travels(Ind))
            ElseIf (Setting.Business = eBusiness.Ixmemex Or Setting.Business = eBusiness.ChapAli) Then
                ' These providers get no fare request: the listed trip goes straight to SetTravel,
                ' which still marshals through the dispatcher.
                SetTravel(Travels(Ind))
            End If
        End If
    End Sub
    ''' <summary>
    ''' Shared by both paging images, and told apart by reference.
    ''' </summary>
    Private Sub TravelNexPre_Down(ByVal sender As Image, ByVal e As EventArgs)
        If Load Then
            ' ImaNex shows "NexTrav.png" and ImaPre "Left4.png".
            If sender Is ImaNex Then
                IndexPage += 1
                ImaPre.Visibility = Visibility.Visible
            ElseIf sender Is ImaPre Then
                IndexPage -= 1
            End If
            ' Redraws from the existing Travels without a new query. _SetTravels also recomputes
            ' the visibility of both paging images.
            _SetTravels()
        End If
    End Sub

    ''' <summary>
    ''' Handler for the availability events, and may run off the UI thread. It stores the result and
    ''' then marshals the drawing.
    ''' </summary>
    Sub SetTravels(ByVal _Travels As TravelModule.Travel())
        Dim tempListTravels As List(Of TravelModule.Travel) = New List(Of TravelModule.Travel)
        For i As Integer = 0 To _Travels.Length - 1
            tempListTravels.Add(_Travels(i))
        Next
        If Not (Setting.Business = eBusiness.Ixmemex Or Setting.Business = eBusiness.ChapAli) Then
            ' Two sorts run in a row, and the second one decides the final order, which is by
            ' MoveTime. Ixmemex and ChapAli results keep the provider's order.
            tempListTravels.Sort(Function(c1, c2) (c1.MoveDate.CompareTo(c2.MoveDate)))
            tempListTravels.Sort(Function(c1, c2) (c1.MoveTime.CompareTo(c2.MoveTime)))
        End If
        Travels = tempListTravels.ToArray()
        ' Invoke is synchronous, so the calling thread waits until _SetTravels has redrawn the
        ' page.
        MainDispatcher.Invoke(DispatcherPriority.Background, New SetTravelsCallback(AddressOf _SetTravels))
    End Sub

    ''' <summary>
    ''' Draws the current page of Travels, replacing any rows already shown. It also releases the
    ''' busy state and the Load guard.
    ''' </summary>
    Sub _SetTravels()
        Load = True
        'setting travels on screen and showing locations
        PageTxt.Text = CStr(IndexPage + 1) + "/" + CStr((Travels.Count() - 1) \ NumberOfinPage + 1)
        MainWindow.HintGrid.Visibility = Visibility.Hidden
        MainWindow.ThreadActive = False
        MainWindow.da_Finished = True


        Try
            ' Rows are collected first and removed afterwards, because removing children while
            ' enumerating MainGrid.Children would break the enumeration.
            Dim EraseTemp As New List(Of Grid)
            For Each TravelBox As Grid In MainGrid.Children.OfType(Of Grid)()
                If TravelBox.Name.Contains("box") Then
                    EraseTemp.Add(TravelBox)
                End If
            Next
            For Each TravelBox As Grid In EraseTemp
                MainGrid.Children.Remove(TravelBox)
            Next

            ' An empty result shows a fixed message, and no rows or paging controls are drawn.
            If Travels Is Nothing OrElse Travels.Length = 0 Then
                MainWindow.MsgShow("اتوبوسی در تاریخ و مکان انتخاب شده وجود ندارد.", True, MsgBoxStyle.Exclamation)
            ElseIf Not Travels(0).Error = "" Then
                MainWindow.MsgShow(Travels(0).Error, True, MsgBoxStyle.Exclamation)
            Else
                Dim BmpScale As New BitmapImage

                If Travels.Count() > NumberOfinPage Then

                    PageTxt.Visibility = Visibility.Visible
                Else
                    PageTxt.Visibility = Visibility.Hidden
                End If
                ' The next-page image appears only if rows remain beyond this page. With 20 trips,
                ' page 0 leaves 20 > 9 and page 1 leaves 11 > 9, so both show it, while page 2
                ' leaves 2 and hides it.
                If Travels.Count() - IndexPage * NumberOfinPage > NumberOfinPage Then

                    ImaNex.Visibility = Visibility.Visible

                Else
                    ImaNex.Visibility = Visibility.Hidden

                End If
                If (IndexPage > 0) Then

                    ImaPre.Visibility = Visibility.Visible
                Else
                    ImaPre.Visibility = Visibility.Hidden

                End If
                Dim BoxBorder As New Image
                ' The loop runs from the page's first index to the smaller of its ninth index and
                ' the last trip. With 20 trips on page 2, i runs from 18 to 19.
                For i As Integer = 0 + (IndexPage * NumberOfinPage) To If(Travels.Count() - IndexPage * NumberOfinPage > NumberOfinPage, NumberOfinPage + IndexPage * NumberOfinPage - 1, Travels.Count() - 1)


                    Dim Box As New Grid
                    ' The "box" prefix is what the removal loop above looks for on the next
                    ' redraw.
                    Box.Name = "box" & i
                    Box.VerticalAlignment = Windows.VerticalAlignment.Top
                    Box.HorizontalAlignment = Windows.HorizontalAlignment.Center
                    Box.Width = ScreenWidth
                    Box.Height = 115 * ScreenRatio.ResolutionY
                    ' Rows are stacked 115 units apart, starting at 350, before scaling. Row 0 of
                    ' a page is at 350 and row 8 is at 1270.
                    Box.Margin = New Thickness(0, ((i - (IndexPage * NumberOfinPage)) * 115 + 350) * ScreenRatio.ResolutionY, 0, 0)
                    Dim backbrush As New ImageBrush(New BitmapImage(New Uri(AppDomain.CurrentDomain.BaseDirectory + "res\box4.png")))
                    Box.Background = backbrush
                    MainGrid.Children.Add(Box)
                    BmpScale = LoadBitmap("boxborder.png", True)
                    ' The border is the clickable part of the row. Its name carries the MoveCode,
                    ' with "img" replaced by "box", so that Travel_Down can find the trip again.
                    BoxBorder = NewImage(ScreenWidth - BmpScale.PixelWidth - 50 * ScreenRatio.ResolutionX, (Box.Height - BmpScale.PixelHeight) / 2, 0, 0, "Location" + Travels(i).MoveCode.Replace("img", "box"), "boxborder.png", False)
                    Box.Children.Add(BoxBorder)

                    If isTouch Then
                        AddHandler BoxBorder.TouchUp, AddressOf Travel_Down
                    Else
                        AddHandler BoxBorder.MouseUp, AddressOf Travel_Down
                    End If

                    ' Converts the border's top margin back to unscaled units, and the row's text
                    ' boxes are placed relative to it.
                    Dim Amount As Integer = CInt(BoxBorder.Margin.Top / ScreenRatio.ResolutionY)
                    If (Travels(i).DisAmount > 0) Then
                        ' When a discount exists, the sum of DisAmount and Price is shown in red
                        ' above the regular price. Like the price, it is divided by
                        ' MainWindow.ScreenXScale.
                        Box.Children.Add(NewTextBox(600, Amount + 10, 150, 50, CStr((Travels(i).DisAmount + Travels(i).Price) / MainWindow.ScreenXScale), "", "Word Article", 34, TextAlignment.Center, Brushes.Red, True, FlowDirection.LeftToRight, 0, TextWrapping.NoWrap, TextBoxStyle.Number, False))
                        Box.Children.Add(NewTextBox(300, Amount + 10, 200, 50, MainWindow.PriceType, "", "Word Article", 20, TextAlignment.Right, Brushes.Black, True, FlowDirection.LeftToRight, 0, TextWrapping.NoWrap, TextBoxStyle.Normal, False))

                    End If

                    If Not (Setting.Business = eBusiness.Ixmemex Or Setting.Business = eBusiness.ChapAli) Then
                        Box.Children.Add(NewTextBox(600, Amount + 35, 150, 50, CStr(Travels(i).Price / MainWindow.ScreenXScale), "", "Word Article", 34, TextAlignment.Center, Brushes.Blue, True, FlowDirection.LeftToRight, 0, TextWrapping.NoWrap, TextBoxStyle.Number, False))
                        Box.Children.Add(NewTextBox(300, Amount + 45, 200, 50, MainWindow.PriceType, "", "Word Article", 20, TextAlignment.Right, Brushes.Black, True, FlowDirection.LeftToRight, 0, TextWrapping.NoWrap, TextBoxStyle.Normal, False))
                        ' Formats the departure time as two-digit hours and minutes, so 7:05 shows
                        ' as "07:05".
                        Box.Children.Add(NewTextBox(150, Amount, 200, 50, Travels(i).MoveTime.Hour.ToString("00") + ":" + Travels(i).MoveTime.Minute.ToString("00"), "", "Word Article", 22, TextAlignment.Right, Brushes.Black, True, FlowDirection.LeftToRight, 0, TextWrapping.NoWrap, TextBoxStyle.Normal, False))
                        Box.Children.Add(NewTextBox(150, Amount + 50, 200, 50, "حرکت", "", "Word Article", 22, TextAlignment.Right, Brushes.Black, True, FlowDirection.LeftToRight, 0, TextWrapping.NoWrap, TextBoxStyle.Normal, False))
                        ' A date whose first part has four digits is read as year/month/day, so
                        ' "1403/06/25" shows "06/25". Otherwise the first part is taken as the
                        ' day, so "25-06-2024" shows "06/25". At least three parts are required.
                        If Travels(i).MoveDate.Split("/"c, "-"c)(0).Length = 4 Then
                            Box.Children.Add(NewTextBox(30, Amount + 50, 200, 50, Travels(i).MoveDate.Split("/"c, "-"c)(1) + "/" + Travels(i).MoveDate.Split("/"c, "-"c)(2), "", "Word Article", 22, TextAlignment.Right, Brushes.Black, True, FlowDirection.LeftToRight, 0, TextWrapping.NoWrap, TextBoxStyle.Normal, False))
                        Else
                            Box.Children.Add(NewTextBox(30, Amount + 50, 200, 50, Travels(i).MoveDate.Split("/"c, "-"c)(1) + "/" + Travels(i).MoveDate.Split("/"c, "-"c)(0), "", "Word Article", 22, TextAlignment.Right, Brushes.Black, True, FlowDirection.LeftToRight, 0, TextWrapping.NoWrap, TextBoxStyle.Normal, False))
                        End If
                    End If
                    ' The company label is switched to right-to-left and allowed to wrap after
                    ' creation, so long names stay inside the row.
                    Dim CompanyLabel As TextBox = NewTextBox(-450, Amount + 15, 250, 80, "شرکت " + Travels(i).FinalName, "", "Word Article", 22, TextAlignment.Right, Brushes.Black, True, FlowDirection.LeftToRight, 0, TextWrapping.NoWrap, TextBoxStyle.Normal, False)
                    CompanyLabel.FlowDirection = FlowDirection.RightToLeft
                    CompanyLabel.TextWrapping = TextWrapping.Wrap
                    CompanyLabel.TextAlignment = TextAlignment.Left
                    Box.Children.Add(CompanyLabel)

                    ' The seat count and its caption are shown only when Capacity is positive.
                    If Travels(i).Capacity > 0 Then

                        Box.Children.Add(NewTextBox(-120, Amount + 10, 200, 50, "تعداد صندلی ", "", "Word Article", 26, TextAlignment.Right, Brushes.Black, True, FlowDirection.LeftToRight, 0, TextWrapping.NoWrap, TextBoxStyle.Normal, False))
                        Box.Children.Add(NewTextBox(-310, Amount + 15, 200, 50, CStr(Travels(i).Capacity), "", "Word Article", 26, TextAlignment.Right, Brushes.Black, True, FlowDirection.LeftToRight, 0, TextWrapping.NoWrap, TextBoxStyle.Number, False))
                    End If
                    If Not Travels(i).Description Is Nothing Then
                        Box.Children.Add(NewTextBox(-450, Amount + 55, 530, 50, Travels(i).Description, "", "Word Article", 18, TextAlignment.Right, Brushes.Black, True, FlowDirection.LeftToRight, 0, TextWrapping.NoWrap, TextBoxStyle.Normal, False))
                    End If
                    Box.Children.Add(NewImage(380, 20, 0, 0, "Logo.png", "ClearBack.png", True))
                    Box.Children.Add(NewImage(100, 20, 0, 0, "Logo.png", "ClearBack.png", True))
                    Dim Logo As String
                    If (Setting.Business = eBusiness.Valnelor) Then

                        ' For Valnelor, LineCoCode is used as a file name under res\Company. Tabs
                        ' are stripped only for the empty check.
                        If Not Travels(i).LineCoCode Is Nothing AndAlso Not Travels(i).LineCoCode.Replace(vbTab, "") = "" Then
                            Logo = "res\Company\" + Travels(i).LineCoCode
                        End If
                    ElseIf (Setting.Business = eBusiness.Nira) Then
                        If Travels(i).LineCoCode = "ARYA" Then
                            Logo = "res\Company\Arya.png"
                        ElseIf Travels(i).LineCoCode = "POUYA BAR" Then
                            Logo = "res\Company\PouyaBar.png"
                        End If
                    End If

                    ' The logo is drawn only when Logo is neither Nothing nor blank apart from
                    ' tabs.
                    If Not Logo Is Nothing AndAlso Not Logo.Replace(vbTab, "") = "" Then
                        BmpScale = LoadBitmap(Logo, True)
                        BoxBorder = NewImage(-Box.Width + BmpScale.PixelWidth, (Box.Height - BmpScale.PixelHeight) / 2, 0, 0, Logo, Logo, False)
                        Box.Children.Add(BoxBorder)

                    End If
                Next


                ' For Ixmemex/ChapAli the only trip is picked automatically. BoxBorder still holds
                ' that row's border because logos are only added for Valnelor and Nira.
                ' Travel_Down proceeds because Load was set True above.
                If Travels.Count() = 1 AndAlso (Setting.Business = eBusiness.Ixmemex Or Setting.Business = eBusiness.ChapAli) Then
                    Detail_Display.LastClick = True
                    Travel_Down(BoxBorder, Nothing)
                Else
                    Detail_Display.LastClick = False
                End If
            End If
        Catch ex As Exception
            ' Any exception while drawing is shown to the user rather than propagated.
            MainWindow.MsgShow(ex.Message, True, MsgBoxStyle.Exclamation, "", 0)
        End Try

    End Sub

    ''' <summary>
    ''' Handler for the fare events. It marshals the result onto the dispatcher, and Invoke waits
    ''' until _SetTravel has finished.
    ''' </summary>
    Sub SetTravel(ByVal _Travel As TravelModule.Travel)
        MainDispatcher.Invoke(DispatcherPriority.Background, New SetTravelCallback(AddressOf _SetTravel), _Travel)
    End Sub

    ''' <summary>
    ''' Releases the busy state, and on success merges the fare into the matching listed trip before
    ''' raising ApproveDown.
    ''' </summary>
    Sub _SetTravel(ByVal _Travel As TravelModule.Travel)
        Load = True
        MainWindow.HintGrid.Visibility = Visibility.Hidden
        MainWindow.ThreadActive = False
        MainWindow.da_Finished = True

        If _Travel.Error = "" Then
            Dim index As Integer
            Dim TempTrav As TravelModule.Travel
            TempTrav = New TravelModule.Travel
            TempTrav = _Travel
            ' Looks up the trip by MoveCode. When it is found, the fare fields are copied onto the
            ' listed entry; otherwise the returned trip is used as it stands.
            index = Travels.ToList().FindIndex(Function(t) t.MoveCode = _Travel.MoveCode)
            If index > -1 Then
                TempTrav = Travels(index)
                TempTrav.Price = _Travel.Price
                TempTrav.Description = _Travel.Description
                TempTrav.GetoffPlace = _Travel.GetoffPlace
                TempTrav.RidingPlace = _Travel.RidingPlace
                TempTrav.DestinName = _Travel.DestinName
                TempTrav.Seats = _Travel.Seats
            Else
                'returned not valid travel id
            End If

            ' LastClick lets ApproveDown fire only once. Later fare results are ignored, and
            ' Refresh_Down also stops working, until something outside this class clears
            ' LastClick.
            If Not LastClick Then
                LastClick = True
                RaiseEvent ApproveDown(TempTrav)
            End If
        Else
            ' On a fare error a fixed message plus the provider's error text is shown, and Load is
            ' already True again, so the user can pick another row.
            MainWindow.MsgShow("مشکل در بازخوانی اطلاعات" & vbCrLf & _Travel.Error, True, MsgBoxStyle.Exclamation)

        End If
    End Sub

End Class
End Namespace
