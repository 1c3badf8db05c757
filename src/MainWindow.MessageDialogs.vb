' Shows yes/no questions and messages inside the window and appends each message shown through
' MsgShow to a log file. QuesShow puts a question into QuesGrid. When an answer image is pressed,
' Question_Down reads the patient stored in QuesGrid.Tag and matches the question text against
' AcceptPriceQs. It then either opens the phone-entry page or the price page, or asks the
' follow-up question. MsgShow fills MsgGrid and writes the log line, and MsgOk_Down closes it,
' calling Return_Down when the text is one of Qs.
Imports System.IO
Imports System.Windows
Imports System.Windows.Controls
Imports TravelModule
Imports MelriLioModule

Namespace Brirezo
Partial Public Class MainWindow
    Inherits Window

    Private KeyboardPage As KeyboardPageType


#Region "افزودن سوال و پیام"

    ''' <summary>
    ''' Each call appends ten texts to Qs, so calling it twice doubles the list that MsgOk_Down
    ''' searches.
    ''' </summary>
    Private Sub AddQuestion()

        Qs.Add(A.Txt(6666))  '1
        Qs.Add(A.Txt(6737))  '2
        Qs.Add(A.Txt(6836))  '3
        Qs.Add(A.Txt(6921))  '4
        Qs.Add(A.Txt(7008))  '5
        Qs.Add(A.Txt(7061))  '6
        Qs.Add(A.Txt(7008))  '7
        Qs.Add(A.Txt(7110))  '8
        Qs.Add(A.Txt(7161))  '9
        Qs.Add(A.Txt(7204))  '10

    End Sub

    ''' <summary>
    ''' Order matters: index 0 is the first question and index 1 is the follow-up that Question_Down
    ''' asks when the first is declined.
    ''' </summary>
    Private Sub AddAcceptPriceQuestion()
        AcceptPriceQs.Add(A.Txt(7267))
        AcceptPriceQs.Add(A.Txt(7330))
    End Sub

#End Region

#Region "توابع سوال"

    Public Sub Question_Down(sender As Image, e As EventArgs)

        Dim Pati As Patient
        ' Tag is cleared after reading so the patient is not picked up by a later question; the
        ' decline branch below puts it back for the follow-up.
        QuesGrid.Visibility = Visibility.Hidden
        Pati = CType(QuesGrid.Tag, Patient)
        QuesGrid.Tag = Nothing

        ' The checks compare against fixed entries 0 and 1, and a matching text exits on the first
        ' pass. A text matching neither leaves every pass with no effect. AcceptPriceQs must hold
        ' both entries whenever it is non-empty.
        For aa As Double = 0 To CDbl(AcceptPriceQs.Count.ToString) - 1 Step 1
            If QuesTxt.Text = AcceptPriceQs(0) Then
                ' The pressed image's Name decides the answer: A.Txt(6569) selects the accepting
                ' branch and A.Txt(6582) the other.
                If sender.Name = A.Txt(6569) Then
                    ReturnIma.Visibility = Visibility.Visible
                    ResetIma.Visibility = Visibility.Visible
                    MyPatient = Pati
                    ' A.Setting.isMobileErsal chooses between asking the passenger phone first and
                    ' going straight to the price page; each branch sets RunningComponent and
                    ' CurProccess to match the page it shows.
                    If A.Setting.isMobileErsal Then
                        RunningComponent = ComponentName.theSelectPhonePage : CurProccess = CurentProccess.PassengerPhone
                        ' The phone entry accepts between 2 and 11 characters.
                        thePhonePage = New InputPage(False) With {.theInputType = InputPage.InputType.Phone, .LastClick = False, .InitialValue = If(MyPatient.Mobile Is Nothing, "", MyPatient.Mobile), .MaxLength = 11, .MinLength = 2}
                        thePhonePage.InitialValue = A.Txt(7389)
                        thePhonePage.Title.Text = A.Txt(7394)
                        Transitioner.ShowPage(thePhonePage)

                    Else
                        RunningComponent = ComponentName.thePrepayScreenPage : CurProccess = CurentProccess.WaitForPrice

                        theAcceptPricePage = New AcceptPricePage() With {
                        .Patient = MyPatient,
                        .TravelCondition = MyTravelCondition,
                        .LastClick = False
                   }

                        Transitioner.ShowPage(theAcceptPricePage)
                    End If


                ElseIf sender.Name = A.Txt(6582) Then
                    ' Restoring the patient lets this same handler read it again when the
                    ' follow-up question is answered.
                    QuesGrid.Tag = Pati
                    QuesShow(AcceptPriceQs(1))
                End If
                Exit Sub
            End If

            If QuesTxt.Text = AcceptPriceQs(1) Then
                If sender.Name = A.Txt(6569) Then
                    Try
                        ' Accepting the follow-up turns the patient into a free-rate case with
                        ' insurance code 10000 and rate 0.
                        Pati.InsuranceName = A.Txt(7461)
                        ' The current InsuranceRate is kept in InsuranceRates(0) before it is
                        ' zeroed, but only when that list exists and has an entry.
                        If Pati.InsuranceRates IsNot Nothing AndAlso Pati.InsuranceRates.Count > 0 Then
                            Pati.InsuranceRates(0) = Pati.InsuranceRate
                        End If

                        Pati.InsuranceCode = CStr(10000)
                        Pati.InsuranceRate = 0
                        ' Both ENDRate and Amount take FreeRate, e.g. FreeRate 50000 gives Amount
                        ' 50000.
                        Pati.ENDRate = Pati.FreeRate
                        Pati.Amount = Pati.FreeRate
                        ReturnIma.Visibility = Visibility.Visible
                        ResetIma.Visibility = Visibility.Visible

                        MyPatient = Pati
                        If A.Setting.isMobileErsal Then
                            RunningComponent = ComponentName.theSelectPhonePage : CurProccess = CurentProccess.PassengerPhone
                            thePhonePage = New InputPage(False) With {.theInputType = InputPage.InputType.Phone, .LastClick = False, .InitialValue = If(MyPatient.Mobile Is Nothing, "", MyPatient.Mobile), .MaxLength = 11, .MinLength = 2}
                            thePhonePage.InitialValue = A.Txt(7389)
                            thePhonePage.Title.Text = A.Txt(7394)
                            Transitioner.ShowPage(thePhonePage)

                        Else
                            RunningComponent = ComponentName.thePrepayScreenPage : CurProccess = CurentProccess.WaitForPrice

                            theAcceptPricePage = New AcceptPricePage() With {
                            .Patient = MyPatient,
                            .TravelCondition = MyTravelCondition,
                            .LastClick = False
                       }

                            Transitioner.ShowPage(theAcceptPricePage)
                        End If
                    Catch ex As Exception
                        ' Any failure while changing the patient or opening a page is shown as the
                        ' exception text, and QuesGrid stays hidden.
                        Dim Result As MsgBoxResult = MsgBox(ex.Message)
                    End Try

                ElseIf sender.Name = A.Txt(6582) Then

                    ' Declining the follow-up ends with a message instead of a page change.
                    MsgShow(A.Txt(7470))
                End If

                Exit Sub
            End If

        Next

    End Sub

#End Region

#Region "دکمه تایید پیام"

    Public Sub MsgOk_Down(sender As Image, e As EventArgs)
        ' Line tracks progress for the error text. With no match over three entries it goes 1, 31,
        ' 62, 94. A match at index 1 gives 62, then 73, then 94 after Return_Down. After the loop
        ' it becomes 2, then 3.
        Dim Line As Integer = 0
        Try
            MsgGrid.Visibility = Visibility.Hidden
            Line += 1
            For a As Double = 0 To CDbl(Qs.Count.ToString) - 1 Step 1
                Line += 30 + a
                ' The match is on exact text, so MsgShow must have received one of the Qs strings
                ' and displayed it unchanged by its split and replacements.
                If MsgTxt.Text = Qs(CInt(a)) Then
                    Line += 10 + a
                    MsgTxt.Text = ""
                    ' Runs the return action as if ReturnIma had been pressed.
                    Return_Down(ReturnIma, Nothing)
                    Line += 20 + a
                    Exit For
                End If
            Next

            Line = 2
            ' MsgTxt is emptied whether or not a match was found.
            MsgTxt.Text = ""
            Line += 1

        Catch ex As Exception
            MsgBox(A.Txt(7499) & Line & ex.Message, MsgBoxStyle.Exclamation, A.Txt(1508))
        End Try
    End Sub

#End Region

#Region "توابع نمایش پیام و سوال"

    ''' <summary>
    ''' نمایش پیام
    ''' </summary>
    ''' <param name="Txt">متن پیام</param>
    ''' <param name="Show">نمایش پیغام</param>
    ''' <param name="_Style">سبک پیغام</param>
    ''' <param name="_Title">عنوان پیغام</param>
    ''' <param name="_Line">شماره خط کدی که این تابع را فراخوانی کرده است</param>
    Public Shared Sub MsgShow(ByVal Txt As String, Optional Show As Boolean = True, Optional ByVal _Style As MsgBoxStyle = MsgBoxStyle.Exclamation, Optional ByVal _Title As String = "", Optional ByVal _Line As Integer = 0)

        Try
            ' The inner Try keeps display errors from stopping the log write below.
            Try
                If Show Then
                    MsgGrid.Visibility = Visibility.Visible
                Else
                    MsgGrid.Visibility = Visibility.Hidden
                End If

                ' Only the last part after a Chr(3) split is displayed. For example, "x" & Chr(3)
                ' & "y" shows "y", while the log gets the whole Txt.
                Dim p As String() = Txt.Split(Chr(3))
                MsgTxt.Text = p(p.Length - 1).Replace(A.Txt(7510), A.Txt(7549)).Replace(A.Txt(7598), A.Txt(7635)).Replace(A.Txt(7684), A.Txt(7717)).Replace(A.Txt(7748), A.Txt(7791))
                ' An empty or Nothing title falls back to A.Txt(1508).
                MsgTitle.Text = If(_Title IsNot Nothing AndAlso _Title <> "", _Title, A.Txt(1508))

            Catch ex As Exception

            End Try

            Dim FILE_NAME As String = AppDomain.CurrentDomain.BaseDirectory & A.Txt(7832)
            If System.IO.File.Exists(FILE_NAME) Then
                ' When the log exceeds 10,000,000 bytes it is renamed with the clinic and terminal
                ' ids appended. The existence check below then finds no file and creates a new
                ' one.
                If (System.IO.File.ReadAllBytes(FILE_NAME).Length > 10000000) Then
                    Rename(FILE_NAME, FILE_NAME & A.Txt(2073) & A.CurrentClinicId & A.Txt(2073) & A.MyTerminalId & A.Txt(7867))
                End If

            End If

            Dim fs As FileStream
            Dim sw As StreamWriter
            If Not System.IO.File.Exists(FILE_NAME) Then

                fs = New FileStream(FILE_NAME, FileMode.Create)
                sw = New StreamWriter(fs)

            Else
                fs = New FileStream(FILE_NAME, FileMode.Append)
                sw = New StreamWriter(fs)
            End If

            ' Each log line holds the clinic id, the terminal id, the current second, the caller's
            ' _Line and the full unsplit text.
            sw.WriteLine(A.CurrentClinicId.ToString(A.Txt(7876)) & A.Txt(6270) & A.MyTerminalId.ToString(A.Txt(7897)) & A.Txt(691) & Now.Second & A.Txt(7908) & _Line & A.Txt(6270) & Txt)
            sw.Flush()
            sw.Close()

            fs.Close()

        Catch ex As Exception
            ' A failure while renaming or writing the log is reported together with the message
            ' text.
            MsgBox(A.Txt(7921) & Txt)
        End Try

    End Sub

    ''' <summary>
    ''' نمایش سوال
    ''' </summary>
    ''' <param name="Txt">متن سوال</param>
    ''' <param name="Show">نمایش پیغام</param>
    ''' <param name="_Title">عنوان پیغام</param>
    Public Shared Sub QuesShow(ByVal Txt As String, Optional Show As Boolean = True, Optional ByVal _Title As String = "")
        ' The caller must store the patient in QuesGrid.Tag first, and only texts equal to an
        ' AcceptPriceQs entry are acted on by Question_Down.
        Try
            Try

                If Show Then
                    QuesGrid.Visibility = Visibility.Visible
                Else
                    QuesGrid.Visibility = Visibility.Hidden
                End If

                QuesTxt.Text = Txt
                ' An empty or Nothing title falls back to A.Txt(6602).
                QuesTitle.Text = If(_Title IsNot Nothing AndAlso _Title <> "", _Title, A.Txt(6602))

            Catch ex As Exception

            End Try
        Catch ex As Exception
            Dim Result As MsgBoxResult = MsgBox(A.Txt(7948) & Txt)
        End Try
    End Sub

#End Region
#Region "پر کردن آرایه اطلاعات"

    ''' <summary>
    ''' پر کردن آرایه ای از اطلاعات
    ''' </summary>
    ''' <param name="Vis">نمایش فاکتور</param>
    ''' <param name="Txt">اطلاعات درون فاکتور</param>
    Private Sub InfoFill(ByVal Vis() As Visibility, ByVal Txt() As String)
        ' Each InfoTxt slot with a matching Txt item takes that text and its Vis value; the other
        ' slots are hidden and cleared. For example, five slots and three texts show slots 0 to 2
        ' per Vis and hide slots 3 and 4. Vis needs as many items as Txt within that range, and
        ' InfoIma as many as InfoTxt.
        Dim a As Integer = 0
        For a = 0 To InfoTxt.Length - 1 Step 1
            If Txt.Length > a Then

                InfoTxt(a).Visibility = Vis(a)
                InfoIma(a).Visibility = Vis(a)
            Else
                InfoTxt(a).Visibility = Visibility.Hidden
                InfoIma(a).Visibility = Visibility.Hidden
            End If

            If Txt.Length > a Then

                InfoTxt(a).Text = Txt(a)
            Else
                InfoTxt(a).Text = Nothing
            End If

        Next

    End Sub

#End Region

#Region "لیست سوال و پیغام"

    ''' <summary>
    ''' Texts filled by AddQuestion that make MsgOk_Down run the return action.
    ''' </summary>
    Private Qs As New List(Of String)

    ''' <summary>
    ''' Question texts filled by AddAcceptPriceQuestion and compared by Question_Down.
    ''' </summary>
    Private AcceptPriceQs As New List(Of String)

#End Region

    ''' <summary>
    ''' Set by Question_Down before a page opens, and passed to AcceptPricePage as its Patient.
    ''' </summary>
    Dim MyPatient As Patient

    Dim MyTravelCondition As TravelCondition

End Class
End Namespace
