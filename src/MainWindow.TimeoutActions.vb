' Handles timer ticks for a kiosk-style window by looking at which screen the flow is on
' (CurProccess) and which timer fired (TimerType), then acting for that pair. On most screens a
' timeout calls Return_Down to step back. On keyboard entry screens the reset timer puts the
' pressed key's normal image back, the hint timers queue a spoken hint and animate a hand image
' toward the field or button to press, and the PhoneRemove timer clears the entry before stepping
' back. Every branch reads page objects and shared window fields (MainDispatcher, HintIma_Hand,
' ScreenWidth), and any exception is reported through MsgShow rather than thrown.
Imports System.IO.Ports
Imports System.ServiceModel
Imports System.ServiceModel.Description
Imports System.Security.Cryptography
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports System.Windows.Controls
Imports System.Windows.Media.Imaging
Imports System.Windows.Threading
Imports A

Namespace Brirezo
Partial Public Class MainWindow
    Inherits System.Windows.Window


#Region "TimerTicks"
    ''' <summary>
    ''' TimerType is compared against TimerVal members, so one handler serves every timer. What a
    ''' tick does depends on both it and CurProccess; a state with no Case here makes the tick do
    ''' nothing.
    ''' </summary>
    Private Sub Timer_Tick(ByVal TimerType As Integer)
        ' The catch covers the whole dispatch, so a failing page lookup or bitmap load becomes a
        ' message box and never reaches the timer's caller.
        Try

            Select Case CurProccess
                Case CurentProccess.HintSelectPassengerTicket
                    ' This state ignores TimerType, so any timer that fires here steps back. The
                    ' same holds for PassengerName, PassengerLastname, PassengerFatherName and
                    ' PassengerType below.
                    Return_Down(Nothing, Nothing)


                Case CurentProccess.SelectPassengerData
                    ' On this screen a tick only pulls keyboard focus back to TxtInput if the page
                    ' lost it. No timer type causes navigation.
                    If theReadBarcodePage.LostFocus Then
                        theReadBarcodePage.TxtInput.Focus()
                    End If

                Case CurentProccess.PassengerName
                    Return_Down(Nothing, Nothing)

                Case CurentProccess.PassengerLastname
                    Return_Down(Nothing, Nothing)

                Case CurentProccess.PassengerFatherName
                    Return_Down(Nothing, Nothing)

                Case CurentProccess.PassengerNum
                    ' The PassengerNum state drives theFullNamePage. ResetButtImage swaps the
                    ' selected key from its pressed look back to the idle image for its kind of
                    ' key.
                    If TimerType = TimerVal.ResetButtImage Then
                        Dim fullPath As New BitmapImage
                        ' Skips the reset when no key is selected or the key has an empty name,
                        ' because the name is what picks the image.
                        If Not theFullNamePage.SelectedKey Is Nothing AndAlso Not theFullNamePage.SelectedKey.Name = "" Then
                            If theFullNamePage.SelectedKey.Name = "BKSP" Then
                                fullPath = LoadBitmap(theFullNamePage.KeyDelImaName, True)
                            ElseIf theFullNamePage.SelectedKey.Name.Contains("vk") Then
                                fullPath = LoadBitmap(theFullNamePage.KeySpaceImaName, True)
                            Else
                                fullPath = LoadBitmap(theFullNamePage.KeyImaName, True)
                            End If
                            theFullNamePage.SelectedKey.Source = fullPath
                        End If
                    ElseIf TimerType = TimerVal.FirstHint Then
                        ' BeginInvoke queues the spoken hint on the UI dispatcher and returns at
                        ' once, so the tick does not wait for playback.
                        MainDispatcher.BeginInvoke(DispatcherPriority.Background, New CalltheClick(AddressOf PlayHint), Sounds.FirstHint)
                        ' The hand is centred horizontally: for ScreenWidth 1080 and a hand 200
                        ' wide, x = 540 - 100 = 440. The y value adds the input box's top margin,
                        ' the grid's top margin and the white box height (for example 300 + 100 +
                        ' 60 = 460), which places the hand just under the entry area. The trailing
                        ' arguments are the same in every HintPlay call in this method.
                        HintPlay(HintIma_Hand, ScreenWidth / 2 - HintIma_Hand.Width / 2, theFullNamePage.InputTxt.Margin.Top + theFullNamePage.MainGrid.Margin.Top + theFullNamePage.WhiteBoxIma.Height, 3, 0, -25, 0.25, Canvas.TopProperty, True, Nothing, 1)
                    ElseIf TimerType = TimerVal.SecondHint Then
                        MainDispatcher.BeginInvoke(DispatcherPriority.Background, New CalltheClick(AddressOf PlayHint), Sounds.SecondHint)
                        ' The second hint uses the same position as the first and differs only in
                        ' the queued sound.
                        HintPlay(HintIma_Hand, ScreenWidth / 2 - HintIma_Hand.Width / 2, theFullNamePage.InputTxt.Margin.Top + theFullNamePage.MainGrid.Margin.Top + theFullNamePage.WhiteBoxIma.Height, 3, 0, -25, 0.25, Canvas.TopProperty, True, Nothing, 1)

                    ElseIf TimerType = TimerVal.PhoneRemove Then
                        Return_Down(Nothing, Nothing)
                    End If
                Case CurentProccess.EnterPassengerDate
                    ' The focus check runs on every tick in this state, before and apart from the
                    ' TimerType branches, so a hint or reset tick also restores focus.
                    If theEnterPassengerDataPage.LostFocus Then
                        theEnterPassengerDataPage.TxtInput.Focus()
                    End If
                    If TimerType = TimerVal.ResetButtImage Then
                        Dim fullPath As New BitmapImage
                        If Not theEnterPassengerDataPage.SelectedKey Is Nothing AndAlso Not theEnterPassengerDataPage.SelectedKey.Name = "" Then
                            If theEnterPassengerDataPage.SelectedKey.Name = "BKSP" Then
                                fullPath = LoadBitmap(theEnterPassengerDataPage.KeyDelImaName, True)
                            ElseIf theEnterPassengerDataPage.SelectedKey.Name.Contains("vk") Then
                                fullPath = LoadBitmap(theEnterPassengerDataPage.KeySpaceImaName, True)
                            Else
                                fullPath = LoadBitmap(theEnterPassengerDataPage.KeyImaName, True)
                            End If
                            theEnterPassengerDataPage.SelectedKey.Source = fullPath
                        End If
                    ElseIf TimerType = TimerVal.FirstHint Then
                        MainDispatcher.BeginInvoke(DispatcherPriority.Background, New CalltheClick(AddressOf PlayHint), Sounds.FirstHint)
                        ' The vertical anchor is ActiveTxt, the text box currently being edited on
                        ' this page, rather than a fixed field.
                        HintPlay(HintIma_Hand, ScreenWidth / 2 - HintIma_Hand.Width / 2, theEnterPassengerDataPage.ActiveTxt.Margin.Top + theEnterPassengerDataPage.MainGrid.Margin.Top + theEnterPassengerDataPage.WhiteBoxIma.Height, 3, 0, -25, 0.25, Canvas.TopProperty, True, Nothing, 1)
                    ElseIf TimerType = TimerVal.SecondHint Then
                        MainDispatcher.BeginInvoke(DispatcherPriority.Background, New CalltheClick(AddressOf PlayHint), Sounds.SecondHint)
                        HintPlay(HintIma_Hand, ScreenWidth / 2 - HintIma_Hand.Width / 2, theEnterPassengerDataPage.ActiveTxt.Margin.Top + theEnterPassengerDataPage.MainGrid.Margin.Top + theEnterPassengerDataPage.WhiteBoxIma.Height, 3, 0, -25, 0.25, Canvas.TopProperty, True, Nothing, 1)

                    ElseIf TimerType = TimerVal.PhoneRemove Then
                        Return_Down(Nothing, Nothing)

                    End If
                ' Four states share one handler because each page is an InputPage. thePage is
                ' picked from CurProccess, and everything after this uses only that variable.
                Case CurentProccess.PassengerPhone, CurentProccess.PassengerMelli, CurentProccess.PassengerTicket, CurentProccess.NewTicBarcode
                    Dim thePage As InputPage
                    If CurProccess = CurentProccess.PassengerPhone Then
                        thePage = thePhonePage
                    ElseIf CurProccess = CurentProccess.PassengerMelli Then
                        thePage = theMelliCodePage
                    ElseIf CurProccess = CurentProccess.PassengerTicket Then
                        thePage = theTicketNoPage
                    ElseIf CurProccess = CurentProccess.NewTicBarcode Then
                        thePage = theReadBarcodePageInput
                    End If
                    ' Focus is pulled back only while the page's barcode mode is active, so
                    ' keyboard-style input keeps reaching TxtInput. With barcode mode off, the
                    ' user's touch focus is left alone.
                    If thePage.BarcodeActive AndAlso thePage.LostFocus Then
                        thePage.TxtInput.Focus()
                    End If

                    ' The completion hint points at the Approve button and plays only when the
                    ' page reports its input complete. The ResetButtImage check below still runs
                    ' on the same tick.
                    If TimerType = TimerVal.NumberComplete And thePage.Complete Then
                        MainDispatcher.BeginInvoke(DispatcherPriority.Background, New CalltheClick(AddressOf PlayHint), Sounds.NumberComplete)
                        HintPlay(HintIma_Hand, ScreenWidth / 2 - HintIma_Hand.Width / 2, thePage.Approve.Margin.Top + thePage.MainGrid.Margin.Top + thePage.Approve.Height, 3, 0, -25, 0.25, Canvas.TopProperty, True, Nothing, 1)

                    End If

                    If TimerType = TimerVal.ResetButtImage Then
                        Dim fullPath As New BitmapImage
                        ' Unlike the name and date pages, this reset has no empty-name or "vk"
                        ' check. Any selected key that is not "BKSP" gets the plain key image.
                        If Not thePage.SelectedKey Is Nothing Then
                            If thePage.SelectedKey.Name = "BKSP" Then
                                fullPath = LoadBitmap(thePage.KeyDelImaName, True)
                            Else
                                fullPath = LoadBitmap(thePage.KeyImaName, True)
                            End If
                            thePage.SelectedKey.Source = fullPath
                        End If
                    ElseIf TimerType = TimerVal.FirstHint And Not thePage.Complete Then

                        ' Only the phone and national-code screens queue a first-hint sound. On
                        ' the ticket and barcode screens this tick just animates the hand.
                        If CurProccess = CurentProccess.PassengerPhone Then
                            MainDispatcher.BeginInvoke(DispatcherPriority.Background, New CalltheClick(AddressOf PlayHint), Sounds.PhoneFirstHint)
                        ElseIf CurProccess = CurentProccess.PassengerMelli Then
                            MainDispatcher.BeginInvoke(DispatcherPriority.Background, New CalltheClick(AddressOf PlayHint), Sounds.FirstHint)
                        End If

                        ' An unset WPF Height is NaN, and adding it would make the y position NaN.
                        ' The If() uses 0 instead, so the hand then sits at the text box's top
                        ' edge plus the grid margin.
                        HintPlay(HintIma_Hand, ScreenWidth / 2 - HintIma_Hand.Width / 2, thePage.TxtInput.Margin.Top + thePage.MainGrid.Margin.Top + If(Double.IsNaN(thePage.TxtInput.Height), 0.0, thePage.TxtInput.Height), 3, 0, -25, 0.25, Canvas.TopProperty, True, Nothing, 1)

                    ElseIf TimerType = TimerVal.SecondHint And Not thePage.Complete Then

                        If CurProccess = CurentProccess.PassengerMelli Then
                            MainDispatcher.BeginInvoke(DispatcherPriority.Background, New CalltheClick(AddressOf PlayHint), Sounds.SecondHint)
                        ElseIf CurProccess = CurentProccess.PassengerPhone Then
                            MainDispatcher.BeginInvoke(DispatcherPriority.Background, New CalltheClick(AddressOf PlayHint), Sounds.PhoneSecondHint)
                        End If

                        HintPlay(HintIma_Hand, ScreenWidth / 2 - HintIma_Hand.Width / 2, thePage.TxtInput.Margin.Top + thePage.MainGrid.Margin.Top + If(Double.IsNaN(thePage.TxtInput.Height), 0.0, thePage.TxtInput.Height), 3, 0, -25, 0.25, Canvas.TopProperty, True, Nothing, 1)

                    ElseIf TimerType = TimerVal.PhoneRemove Then
                        ' Timing out here clears the stored Num and strips every digit character
                        ' from the visible text before stepping back. For example "0912-345"
                        ' becomes "-", and any non-digit characters stay.
                        thePage.Num = ""
                        thePage.TxtInput.Text = _
                            thePage.TxtInput.Text.Replace("0", "").Replace("1", "").Replace("2", "") _
                        .Replace("2", "").Replace("2", "") _
                        .Replace("3", "").Replace("4", "").Replace("5", "").Replace("6", "") _
                        .Replace("7", "").Replace("8", "").Replace("9", "")
                        Return_Down(Nothing, Nothing)

                    End If


                ' On the price confirmation screen, FirstHint points at the approve image. Every
                ' other timer type steps back.
                Case CurentProccess.WaitForPrice
                    If TimerType = TimerVal.FirstHint Then
                        MainDispatcher.BeginInvoke(DispatcherPriority.Background, New CalltheClick(AddressOf PlayHint), Sounds.WaitForPrice)
                        HintPlay(HintIma_Hand, ScreenWidth / 2 - HintIma_Hand.Width / 2, theAcceptPricePage.ApproveIma.Margin.Top + theAcceptPricePage.MainGrid.Margin.Top + theAcceptPricePage.ApproveIma.Height, 3, 0, -25, 0.25, Canvas.TopProperty, True, Nothing, 1)
                    Else
                        Return_Down(Nothing, Nothing)
                    End If
                Case CurentProccess.PassengerType
                    Return_Down(Nothing, Nothing)

                Case CurentProccess.ChoosePrintType
                    ' The seat icon grid is taken off MyGrid before PrintType runs, so it does not
                    ' stay on screen over whatever PrintType shows.
                    MyGrid.Children.Remove(seaticonGrid)
                    PrintType()

                Case CurentProccess.TicketCode
                    ' The TicketCode state repeats the InputPage logic with a TicketCodePage. Its
                    ' hint position adds TxtInput.Height directly.
                    Dim thePage As TicketCodePage = theTicketCodePage
                    If TimerType = TimerVal.NumberComplete And thePage.Complete Then
                        MainDispatcher.BeginInvoke(DispatcherPriority.Background, New CalltheClick(AddressOf PlayHint), Sounds.NumberComplete)
                        HintPlay(HintIma_Hand, ScreenWidth / 2 - HintIma_Hand.Width / 2, thePage.Approve.Margin.Top + thePage.MainGrid.Margin.Top + thePage.Approve.Height, 3, 0, -25, 0.25, Canvas.TopProperty, True, Nothing, 1)

                    End If

                    If TimerType = TimerVal.ResetButtImage Then
                        Dim fullPath As New BitmapImage
                        If Not thePage.SelectedKey Is Nothing Then
                            If thePage.SelectedKey.Name = "BKSP" Then
                                fullPath = LoadBitmap(thePage.KeyDelImaName, True)
                            Else
                                fullPath = LoadBitmap(thePage.KeyImaName, True)
                            End If
                            thePage.SelectedKey.Source = fullPath
                        End If
                    ElseIf TimerType = TimerVal.FirstHint And Not thePage.Complete Then
                        MainDispatcher.BeginInvoke(DispatcherPriority.Background, New CalltheClick(AddressOf PlayHint), Sounds.FirstHint)

                        HintPlay(HintIma_Hand, ScreenWidth / 2 - HintIma_Hand.Width / 2, thePage.TxtInput.Margin.Top + thePage.MainGrid.Margin.Top + thePage.TxtInput.Height, 3, 0, -25, 0.25, Canvas.TopProperty, True, Nothing, 1)

                    ElseIf TimerType = TimerVal.SecondHint And Not thePage.Complete Then
                        MainDispatcher.BeginInvoke(DispatcherPriority.Background, New CalltheClick(AddressOf PlayHint), Sounds.SecondHint)

                        HintPlay(HintIma_Hand, ScreenWidth / 2 - HintIma_Hand.Width / 2, thePage.TxtInput.Margin.Top + thePage.MainGrid.Margin.Top + thePage.TxtInput.Height, 3, 0, -25, 0.25, Canvas.TopProperty, True, Nothing, 1)

                    ElseIf TimerType = TimerVal.PhoneRemove Then
                        ' Either branch calls Return_Down, so the PhoneRemove timer always leaves
                        ' the ticket code screen.
                        If CurProccess = CurentProccess.PassengerPhone Then
                            Return_Down(Nothing, Nothing)
                        Else
                            Return_Down(Nothing, Nothing)
                        End If
                    End If

                Case CurentProccess.SelectItem
                    ' Only the SelectItem timer steps back from the item list. Any other timer
                    ' that fires in this state does nothing.
                    If TimerType = TimerVal.SelectItem Then

                        Return_Down(Nothing, Nothing)

                    End If

            End Select
        Catch ex As Exception
            ' Tags the exception with this method's location so the error line lookup and any
            ' later logging can identify where it came from.
            ex.Source = "MainWindow - Timer_Tick"

            ' The message puts the current state, the timer type and the exception text on
            ' separate lines. ErrorLogger supplies the failing line number as the last argument.
            MsgShow("Timer_Tick: " & CurProccess & _
                            vbCrLf & TimerType & _
                            vbCrLf & ex.Message, True, vbExclamation, "", CInt(ErrorLogger.GetErrorLine(ex, 0, "")))
        End Try
    End Sub

#End Region

End Class
End Namespace
