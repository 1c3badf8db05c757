' Drives idle-time screen changes for the main window from a timer. Each Elapsed event advances
' counters, and every second event it raises the shared idle counter NullCount and checks it
' against the TimerVal thresholds for whichever page RunningComponent names. When a threshold and
' its page condition match, Timer_Tick is called on the UI dispatcher with the current count.
' NullCount is shared with the code that reads and resets it, and it is left alone while
' ThreadActive is set. ScreenTag records how far the handler got, so an error message can point to
' the branch that failed.
Imports System.Windows.Threading

Namespace Brirezo
Partial Public Class MainWindow
    Inherits System.Windows.Window

    ''' <summary>
    ''' Raised by the Elapsed event of tim. Every screen change is marshalled through
    ''' MainDispatcher.Invoke, which blocks until Timer_Tick returns.
    ''' </summary>
    Private Sub tim_Elapsed(sender As Object, e As Timers.ElapsedEventArgs) Handles tim.Elapsed
        ' Progress marker shown in the error message; it stays 0 if the failure happens before any
        ' branch assigns it, and the recipe and ticket-code branches only set it, if at all, when
        ' they fire.
        Dim ScreenTag As Integer
        Try
' CodeRunCheck counts every Elapsed event, including skipped ones, and cycles through 1..10000:
' 10000 Mod 10000 + 1 gives 1.
CodeRunCheck = CodeRunCheck Mod 10000 + 1 : CodeRunCheckKill += 1
            If CodeRunCheckKill Mod 2 = 0 Then   ''' Run Only Every Second Cycle
                ' The counter is reset, so the body below runs on every second Elapsed event and
                ' NullCount advances at half the timer rate.
                CodeRunCheckKill = 0
                ' NullCount wraps within 0..99; for example 99 becomes 100 Mod 100 = 0.
                NullCount += 1 : NullCount = NullCount Mod 100
                ''''' Check for already running thread 
                If ThreadActive Then
                    ' While another thread is active, idle time does not build up, and the count
                    ' starts again from 0 once it ends.
                    NullCount = 0
                    Exit Sub
                End If

                '''''''' Start Code//
                If RunningComponent = ComponentName.ReadBarCodePage Then
                    ScreenTag = 1
                    ' MsgGrid.Visibility is read through MainDispatcher so the element is accessed
                    ' on the dispatcher's thread. The tick fires only when the barcode page has
                    ' lost focus and no message grid is showing.
                    If theReadBarcodePage.LostFocus AndAlso MainDispatcher.Invoke(Function() MsgGrid.Visibility) <> Windows.Visibility.Visible Then
                        ' NullCount is passed by value before it is reset, so Timer_Tick sees
                        ' the count that triggered the call.
                        MainDispatcher.Invoke(DispatcherPriority.Background, New Speak(AddressOf Timer_Tick), NullCount)
                        ' This reset happens after every tick here, so the check repeats each
                        ' cycle while the condition holds.
                        NullCount = 0
                        ScreenTag = 2
                    End If
                ElseIf RunningComponent = ComponentName.theSelectPhonePage Or RunningComponent = ComponentName.TheSelectMelliCodePage _
                                Or RunningComponent = ComponentName.theSelectTicketNoPage Or RunningComponent = ComponentName.theSelectBarcodePage Then
                    ScreenTag = 3
                    ' Exactly one of the four branches below assigns this, because the outer
                    ' condition admits only these four components.
                    Dim theInputPage As InputPage
                    If RunningComponent = ComponentName.theSelectPhonePage Then
                        theInputPage = thePhonePage
                    ElseIf RunningComponent = ComponentName.TheSelectMelliCodePage Then
                        theInputPage = theMelliCodePage
                    ElseIf RunningComponent = ComponentName.theSelectTicketNoPage Then
                        theInputPage = theTicketNoPage
                    ElseIf RunningComponent = ComponentName.theSelectBarcodePage Then
                        theInputPage = theReadBarcodePageInput
                    End If
                    ' Gives each input page its own error tag; a component value of 3, for
                    ' instance, gives 403.
                    ScreenTag = 400 + RunningComponent
                    ' In the ElseIf chain only the first matching threshold fires, so at most one
                    ' Timer_Tick runs per cycle. Only PhoneRemove resets the counter, which lets
                    ' the hint steps be passed and later thresholds reached.
                    If NullCount = TimerVal.NumberComplete And theInputPage.Complete Then
                        MainDispatcher.Invoke(DispatcherPriority.Background, New Speak(AddressOf Timer_Tick), NullCount)
                    ElseIf NullCount = TimerVal.ResetButtImage And theInputPage.SelectedKey IsNot Nothing Then
                        MainDispatcher.Invoke(DispatcherPriority.Background, New Speak(AddressOf Timer_Tick), NullCount)
                    ElseIf NullCount = TimerVal.FirstHint And Not theInputPage.Complete Then
                        MainDispatcher.Invoke(DispatcherPriority.Background, New Speak(AddressOf Timer_Tick), NullCount)
                    ElseIf NullCount = TimerVal.SecondHint Then
                        MainDispatcher.Invoke(DispatcherPriority.Background, New Speak(AddressOf Timer_Tick), NullCount)
                    ElseIf NullCount = TimerVal.PhoneRemove Then
                        MainDispatcher.Invoke(DispatcherPriority.Background, New Speak(AddressOf Timer_Tick), NullCount)
                        NullCount = 0
                    End If
                    ScreenTag = 5
                ElseIf RunningComponent = ComponentName.theEnterPassengerDataPagee Then
                    ScreenTag = 6
                    ' Uses the same threshold sequence as the input pages, applied to the
                    ' passenger data page.
                    If NullCount = TimerVal.NumberComplete And theEnterPassengerDataPage.Complete Then
                        MainDispatcher.Invoke(DispatcherPriority.Background, New Speak(AddressOf Timer_Tick), NullCount)
                    ElseIf NullCount = TimerVal.ResetButtImage And theEnterPassengerDataPage.SelectedKey IsNot Nothing Then
                        MainDispatcher.Invoke(DispatcherPriority.Background, New Speak(AddressOf Timer_Tick), NullCount)
                    ElseIf NullCount = TimerVal.FirstHint And Not theEnterPassengerDataPage.Complete Then
                        MainDispatcher.Invoke(DispatcherPriority.Background, New Speak(AddressOf Timer_Tick), NullCount)
                    ElseIf NullCount = TimerVal.SecondHint Then
                        MainDispatcher.Invoke(DispatcherPriority.Background, New Speak(AddressOf Timer_Tick), NullCount)
                    ElseIf NullCount = TimerVal.PhoneRemove Then
                        MainDispatcher.Invoke(DispatcherPriority.Background, New Speak(AddressOf Timer_Tick), NullCount)
                        NullCount = 0
                    End If
                    ScreenTag = 7

                ElseIf RunningComponent = ComponentName.theSelectTerminalPage Then
                    ScreenTag = 8
                    ' Pages with a single threshold fire once, then restart their idle count from
                    ' 0.
                    If NullCount = TimerVal.SelectTerminalRemove Then
                        MainDispatcher.Invoke(DispatcherPriority.Background, New Speak(AddressOf Timer_Tick), NullCount)
                        NullCount = 0
                    End If
                    ScreenTag = 9
                ElseIf RunningComponent = ComponentName.theSelectTravelPage Then
                    ScreenTag = 10
                    If NullCount = TimerVal.SelectTravelRemove Then
                        MainDispatcher.Invoke(DispatcherPriority.Background, New Speak(AddressOf Timer_Tick), NullCount)
                        NullCount = 0
                    End If
                    ScreenTag = 11
                ElseIf RunningComponent = ComponentName.SelectDatePage Then
                    ScreenTag = 12
                    If NullCount = TimerVal.SelectDateRemove Then
                        MainDispatcher.Invoke(DispatcherPriority.Background, New Speak(AddressOf Timer_Tick), NullCount)
                        NullCount = 0
                    End If
                    ScreenTag = 13
                ElseIf RunningComponent = ComponentName.PassengerNumberPage Then
                    ScreenTag = 14
                    If NullCount = TimerVal.PassengerNumberRemove Then
                        MainDispatcher.Invoke(DispatcherPriority.Background, New Speak(AddressOf Timer_Tick), NullCount)
                        NullCount = 0
                    End If
                    ScreenTag = 15

                ElseIf RunningComponent = ComponentName.thePrepayScreenPage Then
                    ' AcceptPrice is tested first and resets the count. FirstHint leaves it
                    ' running, so AcceptPrice can still be reached later.
                    If NullCount = TimerVal.AcceptPrice Then
                        ScreenTag = 16
                        MainDispatcher.Invoke(DispatcherPriority.Background, New Speak(AddressOf Timer_Tick), NullCount)
                        NullCount = 0
                    ElseIf NullCount = TimerVal.FirstHint Then
                        ScreenTag = 17
                        MainDispatcher.Invoke(DispatcherPriority.Background, New Speak(AddressOf Timer_Tick), NullCount)
                    End If
                ElseIf RunningComponent = ComponentName.thePayBillPage Then
                    ScreenTag = 18
                    ' While the POS is busy, the count is held at 0, so PayBillRemove cannot be
                    ' reached during a POS operation.
                    If thePayBillPage.POSBusy Then NullCount = 0
                    If NullCount = TimerVal.PayBillRemove Then
                        ScreenTag = 19
                        MainDispatcher.Invoke(DispatcherPriority.Background, New Speak(AddressOf Timer_Tick), NullCount)
                        NullCount = 0
                    End If
                ElseIf RunningComponent = ComponentName.theRecipePage Then
                    ' This uses >= rather than the equality the other pages use, so the tick still
                    ' fires if the count is already past the threshold.
                    If NullCount >= TimerVal.RecipeRemove Then
                        ScreenTag = 20
                        MainDispatcher.Invoke(DispatcherPriority.Background, New Speak(AddressOf Timer_Tick), NullCount)
                        NullCount = 0
                    End If
                ElseIf RunningComponent = ComponentName.theTicketCodePage Then
                    ' Until the ticket code page reports Load, its count is held at 0 and none of
                    ' the thresholds below can match.
                    If Not theTicketCodePage.Load Then NullCount = 0
                    If NullCount = TimerVal.NumberComplete And theTicketCodePage.Complete Then
                        MainDispatcher.Invoke(DispatcherPriority.Background, New Speak(AddressOf Timer_Tick), NullCount)
                    ElseIf NullCount = TimerVal.ResetButtImage And theTicketCodePage.SelectedKey IsNot Nothing Then
                        MainDispatcher.Invoke(DispatcherPriority.Background, New Speak(AddressOf Timer_Tick), NullCount)
                    ElseIf NullCount = TimerVal.FirstHint And Not theTicketCodePage.Complete Then
                        MainDispatcher.Invoke(DispatcherPriority.Background, New Speak(AddressOf Timer_Tick), NullCount)
                    ElseIf NullCount = TimerVal.SecondHint Then
                        MainDispatcher.Invoke(DispatcherPriority.Background, New Speak(AddressOf Timer_Tick), NullCount)
                    ElseIf NullCount = TimerVal.PhoneRemove Then
                        MainDispatcher.Invoke(DispatcherPriority.Background, New Speak(AddressOf Timer_Tick), NullCount)
                        NullCount = 0
                    End If
                ElseIf RunningComponent = ComponentName.SelectItemPage Then
                    ScreenTag = 23
                    ' ScreenTag moves to 24 only after the tick returns and the count has been
                    ' reset.
                    If NullCount = TimerVal.SelectItem Then
                        MainDispatcher.Invoke(DispatcherPriority.Background, New Speak(AddressOf Timer_Tick), NullCount)
                        NullCount = 0
                        ScreenTag = 24
                    End If

                End If

            End If
        Catch ex As Exception
            ' The message combines ScreenTag, the exception text and the line number that
            ' ErrorLogger.GetErrorLine extracts from ex, and it is passed to MsgShow with an
            ' exclamation style.
            MsgShow("تغییر صفحه " & ScreenTag & " - " & ex.Message, True, MsgBoxStyle.Exclamation, "", CInt(ErrorLogger.GetErrorLine(ex, 0, "")))
        End Try
    End Sub
End Class
End Namespace
