' Shows one month of the Persian calendar as a grid and lets the user pick a travel day.
' Rendatable builds the month header, arrow images, day cells and weekday labels from a yyyymmdd
' integer. It also records the displayed month and year in fields that Terminal_Down reads.
' Terminal_Down handles every click: an arrow calls ClearMounth, steps the month and re-renders,
' while a day cell fills the travel condition and raises ApproveDown. ClearMounth must run before
' each re-render, because every render adds new elements with the same names.
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media.Animation
Namespace Brirezo
Partial Public Class SelectDatePage
    ''' <summary>
    ''' Raised with the filled travel condition when a selectable day is clicked, and only if
    ''' LastClick was still False.
    ''' </summary>
    Event ApproveDown(_TravelCondition As TravelModule.TravelCondition)
    ''' <summary>
    ''' Set True on the first day click, so later clicks raise no further ApproveDown; nothing in
    ''' this page sets it back.
    ''' </summary>
    Public LastClick As Boolean
    Public theTravelCondithion As TravelModule.TravelCondition
    Dim theDate As DateInfo
    ''' <summary>
    ''' mNowMonth and mNowYear are the month and year now on screen. Rendatable sets them, and the
    ''' arrow handlers step them before re-rendering.
    ''' </summary>
    Dim mNowYear, mNowMonth, mNowDay, mNowDayOfWeek, mNowvalue As Integer
    Private Sub SelectTerminal_Loaded(sender As Object, e As RoutedEventArgs) Handles MyBase.Loaded
        Me.Width = ScreenWidth
        Me.Height = ScreenHeight

        Dim sourceb As New System.Windows.Media.ImageBrush(New System.Windows.Media.Imaging.BitmapImage(New Uri(AppDomain.CurrentDomain.BaseDirectory & "Images\BackgroundImageWithPattern.png")))
        Me.Background = sourceb

        MainGrid.VerticalAlignment = Windows.VerticalAlignment.Top
        MainGrid.HorizontalAlignment = Windows.HorizontalAlignment.Center
        MainGrid.Margin = New Thickness(0, 0, 0, 0)

        Title.Margin = New Thickness(0, 287 * ScreenRatio.ResolutionY, 0, 0)
        ' A NowDate of 0 is replaced inside Rendatable by the date text that GetFarsiDate returns.
        Rendatable(NowDate)
    End Sub
    Private Sub Rendatable(dateint As Integer)
        Try


            Dim DayMargan As Integer = 400
            theDate = DateModule.GetFarsiDate(dateint)

            ' The date text is converted implicitly to an integer once its slashes are removed.
            ' The rest of the method reads it as year*10000 + month*100 + day.
            If dateint = 0 Then dateint = theDate.FarsiDate.Replace("/", "")
            mNowMonth = (dateint Mod 10000) \ 100
            ' mNowDay, mNowDayOfWeek and mNowvalue hold the month, day and year of the first render: today.
            mNowYear = dateint \ 10000
            ' mNowvalue is 0 only before the first render, so the starting date is captured once
            ' and later renders leave it alone.
            If mNowvalue = 0 Then
                mNowDay = mNowMonth
                mNowDayOfWeek = dateint Mod 100
                mNowvalue = dateint \ 10000
            End If
            Dim Days As Integer
            ' Column of day 1 in the week grid, from 0 to 6. VB's Mod keeps the sign of its left
            ' operand, so the +7 and the final Mod 7 fold negative results back into range;
            ' FirstDay 3 and DayOfWeek 1 give -2 + 1 = -1, then -1 + 7 = 6.
            Days = CInt(((-(theDate.FirstDay - 1) Mod 7 + theDate.DayOfWeek) Mod 7 + 7) Mod 7)
            Dim btn As New Image
            Dim txt As New TextBox

            MainGrid.Children.Add(NewTextBox(0, DayMargan, 200, 50, theDate.MonthName, "Impact", "White", 32, TextAlignment.Center, Windows.Media.Brushes.Black, True, FlowDirection.LeftToRight, 0, TextWrapping.NoWrap, TextBoxStyle.Normal, False))
            MainGrid.Children.Add(NewTextBox(0, DayMargan + 40, 200, 60, CStr(theDate.Year), "Tahoma", "White", 40, TextAlignment.Center, Windows.Media.Brushes.Black, True, FlowDirection.LeftToRight, 0, TextWrapping.NoWrap, TextBoxStyle.Normal, False))
            Dim bmp As New System.Windows.Media.Imaging.BitmapImage

            ' The Next arrow starts hidden. Terminal_Down shows it only when the displayed month
            ' lies after the starting month.
            btn = NewImage(500, DayMargan + 40, 0, 0, "Next", "Images\up.png", True)
            btn.Visibility = Visibility.Hidden
            MainGrid.Children.Add(btn)

            If isTouch Then
                AddHandler btn.TouchDown, AddressOf Terminal_Down
            Else
                AddHandler btn.MouseDown, AddressOf Terminal_Down
            End If

            ' Name of the previous month: (Month - 2 + 12) Mod 12 maps month 1 to index 11 and
            ' month 5 to index 3. Terminal_Down finds this label by the name yearDate and hides or
            ' shows it together with the Next arrow.
            txt = NewTextBox(CInt(btn.Margin.Left - (110 * ScreenRatio.ResolutionX)), CInt(btn.Margin.Top + 2), btn.Width, btn.Height, DateModule.ArraySadeySmall(CInt((theDate.Month - 2 + 12) Mod 12)), "yearDate", "White", 32 * ScreenRatio.ResolutionX, TextAlignment.Right, Windows.Media.Brushes.Black, False, FlowDirection.LeftToRight, 0, TextWrapping.NoWrap, TextBoxStyle.Normal, False)
            txt.Visibility = Visibility.Hidden
            MainGrid.Children.Add(txt)

            btn = NewImage(-500, DayMargan + 40, 0, 0, "Down", "Images\Down.png", True)
            MainGrid.Children.Add(btn)
            If isTouch Then
                AddHandler btn.TouchDown, AddressOf Terminal_Down
            Else
                AddHandler btn.MouseDown, AddressOf Terminal_Down
            End If

            ' Name of the next month: Month Mod 12 is the following month's zero-based index, so
            ' month 12 wraps to 0.
            MainGrid.Children.Add(NewTextBox(CInt(btn.Margin.Left + (110 * ScreenRatio.ResolutionX)), CInt(btn.Margin.Top + 2), btn.Width, btn.Height, DateModule.ArraySadeySmall(CInt((theDate.Month) Mod 12)), "Tahoma", "White", 32 * ScreenRatio.ResolutionX, TextAlignment.Left, Windows.Media.Brushes.Black, False, FlowDirection.LeftToRight, 0, TextWrapping.NoWrap, TextBoxStyle.Normal, False))

            ' The loop variable counts the days of the month, not months.
            For Month As Integer = 1 To theDate.DayofMonth

                Dim txtbrush As Windows.Media.Brush
                Dim Backpath As String
                ' dateint Mod 100 is the reference day. Earlier days are greyed, the reference day
                ' is highlighted and later days are plain.
                If (dateint Mod 100) > Month Then
                    txtbrush = Windows.Media.Brushes.LightGray
                    Backpath = "Images\NumberTime3.png"
                ElseIf (dateint Mod 100) = Month Then
                    txtbrush = Windows.Media.Brushes.LimeGreen
                    Backpath = "Images\NumberTime.png"
                Else
                    txtbrush = Windows.Media.Brushes.Black
                    Backpath = "Images\NumberTime2.png"
                End If

                bmp = LoadBitmap(Backpath, True)
                ' The cell index Month + Days - 1 gives the column (index Mod 7) and the row
                ' (index \ 7). X falls as the column rises, so each week runs right to left around
                ' column 3; with Days 6, day 1 lands in column 6 of row 0 and day 2 in column 0 of
                ' row 1.
                btn = NewImage(CInt(7 * ScreenRatio.ResolutionX - ((Month + Days - 1) Mod 7 - 3) * bmp.PixelWidth * 2), CInt((Month + Days - 1) \ 7 * bmp.PixelHeight + (DayMargan + 190) * ScreenRatio.ResolutionY), bmp.PixelWidth, bmp.PixelHeight, "Number" & Month, Backpath, False)
                MainGrid.Children.Add(btn)
                ' Only the reference day and later days get a click handler, so earlier days
                ' cannot be chosen.
                If (dateint Mod 100) <= Month Then
                    If isTouch Then
                        AddHandler btn.TouchDown, AddressOf Terminal_Down
                    Else
                        AddHandler btn.MouseDown, AddressOf Terminal_Down
                    End If
                End If

                MainGrid.Children.Add(NewTextBox(CInt(btn.Margin.Left), CInt(btn.Margin.Top), btn.Width, btn.Height, CStr(Month), "HijriMounth" & Month, "White", 40 * ScreenRatio.ResolutionX, TextAlignment.Center, txtbrush, False, FlowDirection.LeftToRight, 0, TextWrapping.NoWrap, TextBoxStyle.Normal, False))
                ' (dateint \ 100) Mod 100 is the month, because \ binds tighter than Mod.
                ' Subtracting one gives the zero-based index of the month name shown under each
                ' number.
                MainGrid.Children.Add(NewTextBox(CInt(btn.Margin.Left), CInt(btn.Margin.Top + 60 * ScreenRatio.ResolutionY), btn.Width, btn.Height, DateModule.ArraySadeySmall((dateint \ 100 Mod 100) - 1), "HijriMounth" & Month, "White", 24 * ScreenRatio.ResolutionX, TextAlignment.Center, txtbrush, False, FlowDirection.LeftToRight, 0, TextWrapping.NoWrap, TextBoxStyle.Normal, False))
            Next

            For Day As Integer = 1 To 7
                ' The width comes from btn, the last day cell, so the seven weekday labels line up
                ' with the day columns.
                MainGrid.Children.Add(NewTextBox(CInt(7 * ScreenRatio.ResolutionX - ((Day - 1) Mod 7 - 3) * btn.Width * 2), (DayMargan + 140) * ScreenRatio.ResolutionY, btn.Width, btn.Height, DateModule.ArraySadeyAbrivation7(Day - 1), "HijriMounth" & Day, "White", 26 * ScreenRatio.ResolutionX, TextAlignment.Center, Windows.Media.Brushes.Black, False, FlowDirection.LeftToRight, 0, TextWrapping.NoWrap, TextBoxStyle.Normal, False))
            Next
        Catch ex As Exception
            ' Any failure while building the month is shown as a message instead of propagating,
            ' and the elements added so far stay in the grid.
            MainWindow.MsgShow(ex.Message, True, MsgBoxStyle.Exclamation, "", 0)
        End Try
    End Sub

    Private Sub Terminal_Down(sender As Image, e As EventArgs)
        ' Day cells are named Number plus their day, so removing the prefix recovers the day.
        If sender.Name.Contains("Number") Then
            theTravelCondithion.Adult = 1
            theTravelCondithion.Day = CUShort(sender.Name.Replace("Number", ""))
            theTravelCondithion.Month = mNowMonth
            theTravelCondithion.Year = mNowYear
            ' The Date constructor with a PersianCalendar reads the displayed year, month and day
            ' as Persian values and gives the matching Gregorian date for the _En fields.
            Dim dateEn As New Date(mNowYear, mNowMonth, theTravelCondithion.Day, New PersianCalendar)
            theTravelCondithion.Day_En = dateEn.Day
            theTravelCondithion.Month_En = dateEn.Month
            theTravelCondithion.Year_En = dateEn.Year
            ' Remaps DayOfWeek, which runs from Sunday 0 to Saturday 6, so that Saturday becomes
            ' 1, Sunday 2 and Friday 7.
            theTravelCondithion.DayofWeek = (dateEn.DayOfWeek + 1) Mod 7 + 1
            If LastClick = False Then
                LastClick = True
                RaiseEvent ApproveDown(theTravelCondithion)
            End If
        ElseIf sender.Name = "Next" Then
            ClearMounth()
            ' Steps back one month with wraparound, so 1 becomes 12 and 5 becomes 4. Wrapping to
            ' 12 also moves back one year.
            mNowMonth = (mNowMonth - 2 + 12) Mod 12 + 1
            mNowYear = If(mNowMonth = 12, mNowYear - 1, mNowYear)
            ' In the starting month, rendering from today's day keeps the earlier days
            ' unselectable. Any other month renders from day 1.
            Dim mBaseDay As Integer = If(mNowMonth = mNowDay, mNowDayOfWeek, 1)
            Dim mNewDay As Integer = mNowYear * 10000 + mNowMonth * 100 + mBaseDay
            Rendatable(mNewDay)
            For Each item In MainGrid.Children.OfType(Of TextBox)
                If item.Name = "yearDate" Then
                    ' Hides the Next arrow and its label when the displayed month is at or before
                    ' the starting month of the starting year, so paging stops there. Exit For
                    ' takes the first match, which is the new element because ClearMounth removed
                    ' the old ones.
                    If mNowDay >= mNowMonth And mNowvalue = mNowYear Then
                        item.Visibility = Visibility.Hidden
                    Else
                        item.Visibility = Visibility.Visible
                    End If
                    Exit For
                End If
            Next
            For Each item In MainGrid.Children.OfType(Of Image)
                If item.Name = "Next" Then
                    If mNowDay >= mNowMonth And mNowvalue = mNowYear Then
                        item.Visibility = Visibility.Hidden
                    Else
                        item.Visibility = Visibility.Visible
                    End If
                    Exit For
                End If
            Next

        ElseIf sender.Name = "Down" Then
            ClearMounth()
            ' Steps forward with wraparound, so 12 becomes 1, which also moves on one year.
            mNowMonth = mNowMonth Mod 12 + 1
            mNowYear = If(mNowMonth = 1, mNowYear + 1, mNowYear)
            Dim mBaseDay As Integer = If(mNowMonth = mNowDay, mNowDayOfWeek, 1)
            Dim mNewDay As Integer = mNowYear * 10000 + mNowMonth * 100 + mBaseDay
            Rendatable(mNewDay)
            ' After a forward step there is always an earlier month to return to, so Next and its
            ' label are shown without a check.
            For Each item In MainGrid.Children.OfType(Of Image)
                If item.Name = "Next" Then
                    item.Visibility = Visibility.Visible
                    Exit For
                End If
            Next
            For Each item In MainGrid.Children.OfType(Of TextBox)
                If item.Name = "yearDate" Then
                    item.Visibility = Visibility.Visible
                    Exit For
                End If
            Next

        End If
    End Sub
    Private Sub ClearMounth()
        ' Items are copied to a list first, because removing from Children while enumerating it
        ' would invalidate the enumerator.
        Dim c As New List(Of Image)
        For Each item In MainGrid.Children.OfType(Of Image)
            c.Add(item)
        Next
        For a As Integer = 0 To c.Count - 1
            MainGrid.Children.Remove(c(a))
        Next

        Dim h As New List(Of TextBox)
        For Each item In MainGrid.Children.OfType(Of TextBox)
            ' Title, NameText and PriceText survive every clear. All other text boxes and all
            ' images belong to the rendered month.
            If item IsNot Title AndAlso item IsNot NameText AndAlso item IsNot PriceText Then
                h.Add(item)
            End If
        Next
        For a As Integer = 0 To h.Count - 1
            MainGrid.Children.Remove(h(a))
        Next

    End Sub

End Class
End Namespace
