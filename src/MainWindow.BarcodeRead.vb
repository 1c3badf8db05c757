' Handlers for the two barcode entry pages. Each takes the entered code, shows the hint grid, sets
' the shared flags `ThreadActive` and `da_Finished`, and calls `da1_Completed` directly. It then
' starts a background thread that passes the code to the reader chosen by `E.Config.HisType`. The
' barcode page also loads agency data first, and in test mode it shows a fixed patient on the
' calling thread instead of starting a thread.
Imports System.Data.OleDb
Imports System.Runtime.Serialization.Json
Imports Newtonsoft.Json
Imports System.ServiceModel
Imports System.Windows.Media.Animation
Imports System.Drawing.Printing
Imports System.Threading

Namespace Brirezo
Partial Public Class MainWindow
    Inherits System.Windows.Window

    ''' <summary>
    ''' Holds the worker thread, but only the GardaBex branch of the input handler stores it; every
    ''' other branch starts a local thread that is not kept.
    ''' </summary>
    Private ReadBarcodeThread As Thread

    Dim theReadBarcodeThreadPatient As MelriLioModule.Patient
    ''' <summary>
    ''' Both handlers store the raw entered code here before any worker thread is started.
    ''' </summary>
    Dim theReadBarcodeThreadBarcode As String

    ''' <summary>
    ''' Runs a lookup only when the code length passes the page's length rules; otherwise it
    ''' animates a hint toward the input box.
    ''' </summary>
    Private Sub theReadBarcodePageInput_ApproveDown(inputCode As String) Handles theReadBarcodePageInput.ApproveDown
        Try
            ' When `MinMaxLength` is positive, any code at least that long is accepted; in every
            ' case, a code exactly `MaxLength` long is accepted. Example: with `MinMaxLength` 10
            ' and `MaxLength` 12, a 10-character code passes. With `MinMaxLength` 0, only a
            ' 12-character code passes.
            If (theReadBarcodePageInput.MinMaxLength > 0 And inputCode.Length >= theReadBarcodePageInput.MinMaxLength) Or inputCode.Length = theReadBarcodePageInput.MaxLength Then
                theReadBarcodeThreadBarcode = inputCode
                HintGrid.Visibility = Windows.Visibility.Visible

                ' The flags are set before `da1_Completed` is called with no sender or arguments,
                ' and before the background read starts.
                MainWindow.ThreadActive = True
                MainWindow.da_Finished = False
                da1_Completed(Nothing, Nothing)
                ' Each HisType value selects one reader and passes the code as the thread's object
                ' argument. If no branch matches, no thread is started, although the hint grid and
                ' flags are already set.
                If E.Config.HisType = E.HisTypes.Talsarel Then
                    Dim _thread As Thread = New Thread(New ParameterizedThreadStart(AddressOf TH.ReadInputCode))
                    _thread.Start(inputCode)
                ElseIf E.Config.HisType = E.HisTypes.Peyvand Then
                    Dim _thread As Thread = New Thread(New ParameterizedThreadStart(AddressOf PD.ReadInputCode))
                    _thread.Start(inputCode)
                ElseIf E.Config.HisType = E.HisTypes.MicroAfzar Then
                    Dim _thread As Thread = New Thread(New ParameterizedThreadStart(AddressOf MA.ReadInputCode))
                    _thread.Start(inputCode)
                ElseIf E.Config.HisType = E.HisTypes.Rozaneh Then
                    Dim _thread As Thread = New Thread(New ParameterizedThreadStart(AddressOf Rz.ReadInputCode))
                    _thread.Start(inputCode)
                ElseIf E.Config.HisType = E.HisTypes.Evvero Then
                    Dim _thread As Thread = New Thread(New ParameterizedThreadStart(AddressOf Ra.ReadInputCode))
                    _thread.Start(inputCode)
                ElseIf E.Config.HisType = E.HisTypes.GardaBex Then
                    ' With InputType 2 under GardaBex, the typed code is stored as the MelliCode
                    ' and the patient is read through ReadPatient instead of ReadInputCode.
                    If E.Config.InputType = 2 Then
                        PatientParray.MelliCode = inputCode
                        ' Here the whole `PatientParray` object, not the string, is passed to the
                        ' thread.
                        ReadBarcodeThread = New Thread(New ParameterizedThreadStart(AddressOf MS.ReadPatient))
                        ReadBarcodeThread.Start(PatientParray)
                    Else
                        ReadBarcodeThread = New Thread(New ParameterizedThreadStart(AddressOf MS.ReadInputCode))
                        ReadBarcodeThread.Start(inputCode)
                    End If
                End If
            Else
                ' The hand is centred horizontally: for example, `ScreenWidth` 1080 and a hand
                ' width 100 give x = 540 − 50 = 490. Its top is placed just below the text box, at
                ' the two top margins plus the box height.
                HintPlay(HintIma_Hand, CInt(ScreenWidth / 2 - (HintIma_Hand.Width) / 2), CInt(theReadBarcodePageInput.TxtInput.Margin.Top + theReadBarcodePageInput.MainGrid.Margin.Top + theReadBarcodePageInput.TxtInput.Height), 3, 0, -25, 0.25, System.Windows.Controls.Canvas.TopProperty, True, Nothing, 1)
            End If
        Catch ex As Exception
            ' Any exception is reported with its full text, plus the line number obtained from
            ' `ErrorLogger`.
            MsgShow(MSG1215() & ex.ToString, True, MsgBoxStyle.Exclamation, "", CInt(ErrorLogger.GetErrorLine(ex, 0, ""))) : Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Always uses the first agency in `AgencyList`; an empty list throws, and the Catch below
    ''' reports it.
    ''' </summary>
    Private Sub theReadBarcodePage_ApproveDown(inputCode As String) Handles theReadBarcodePage.ApproveDown
        Try
            E.Agency = AgencyList(0)
            ' The text from `MSG1216()` is removed before conversion, so any other non-numeric
            ' content makes `CInt` throw.
            E.TellerNo = CInt(E.Agency.HDTELLR1.Replace(MSG1216(), ""))
            ' Converts "H:M" to HHMM by adding 100 to each part and dropping the first digit to
            ' zero-pad it. For example, "8:5" gives 108 → "08" and 105 → "05", so "0805" becomes
            ' 805.
            E.AgencyTime = CInt((CDbl(E.Agency.HDCNPDH1.Split(":"c)(0)) + 100).ToString.Substring(1) & (CDbl(E.Agency.HDCNPDH1.Split(":"c)(1)) + 100).ToString.Substring(1))

            theReadBarcodeThreadBarcode = inputCode

            HintGrid.Visibility = Windows.Visibility.Visible

            MainWindow.ThreadActive = True
            MainWindow.da_Finished = False
            da1_Completed(Nothing, Nothing)

            ' Test mode fills a patient with fixed values and calls `ShowPatientData` directly on
            ' this thread, without starting any reader.
            If E.Config.TestMode Then
                Dim _Patient As MelriLioModule.Patient = Nothing
                _Patient.PatientRates = New List(Of Long)
                _Patient.ENDRates = New List(Of Long)
                _Patient.PatientRates = New List(Of Long)
                _Patient.ENDRates = New List(Of Long)

                _Patient.FirstName = MSG1217_4()
                _Patient.LastName = MSG1217_4()
                _Patient.ReceptionCode = MSG1217_11()
                _Patient.ParaclinicCode = MSG1217_18()
                ' The amounts are all 1000 and both insurance shares are 0.
                _Patient.FreeRate = 1000
                _Patient.DiscountRate = 1000
                _Patient.RemainingRate = 1000
                _Patient.PatientRate = 1000
                _Patient.PatientRates.Add(1000)
                _Patient.PaymentRate = 1000
                _Patient.InsuranceRate = 0
                _Patient.InsuranceSupplementaryRate = 0
                _Patient.ENDRate = 1000
                _Patient.ENDRates.Add(1000)
                _Patient.Amount = 1000
                _Patient.ParaclinicName = MSG1217_4()
                _Patient.InsuranceName = MSG1217_25()
                _Patient.InsuranceCode = MSG1217_2()
                _Patient.HospitalName = MSG1217_36()
                _Patient.AgeType = MSG1217_27()
                _Patient.Age = MSG1217_3()
                _Patient.Sex = MSG1217_23()
                _Patient.ReceptionDate = MSG1217_39()
                _Patient.ReceptionTime = MSG1217_40()
                _Patient.ReceptionTime = MSG1217_40()
                _Patient.ReceptionName = ""
                _Patient.Bastari = ""
                _Patient.CashName = ""
                _Patient.ServiceType = MelriLioModule.ServiceType.Paraclinic
                _Patient.PatientCode = ""
                _Patient.PayBillType = ""
                _Patient.FileNo = ""
                ShowPatientData(_Patient)
            ElseIf E.Config.HisType = E.HisTypes.Talsarel Then
                Dim _thread As Thread = New Thread(New ParameterizedThreadStart(AddressOf TH.ReadBarcode))
                _thread.Start(inputCode)
            ElseIf E.Config.HisType = E.HisTypes.Peyvand Then
                Dim _thread As Thread = New Thread(New ParameterizedThreadStart(AddressOf PD.ReadBarcode))
                _thread.Start(inputCode)
            ElseIf E.Config.HisType = E.HisTypes.MicroAfzar Then
                Dim _thread As Thread = New Thread(New ParameterizedThreadStart(AddressOf MA.ReadBarcode))
                _thread.Start(inputCode)
            ElseIf E.Config.HisType = E.HisTypes.Rozaneh Then
                Dim _thread As Thread = New Thread(New ParameterizedThreadStart(AddressOf Rz.ReadBarcode))
                _thread.Start(inputCode)
            ElseIf E.Config.HisType = E.HisTypes.GardaBex Then
                Dim _thread As Thread = New Thread(New ParameterizedThreadStart(AddressOf MS.ReadBarcode))
                _thread.Start(inputCode)
            ElseIf E.Config.HisType = E.HisTypes.Evvero Then
                Dim _thread As Thread = New Thread(New ParameterizedThreadStart(AddressOf Ra.ReadBarcode))
                _thread.Start(inputCode)
            End If
        Catch ex As Exception
            MsgShow(MSG1215() & ex.ToString, True, MsgBoxStyle.Exclamation, "", CInt(ErrorLogger.GetErrorLine(ex, 0, ""))) : Exit Sub
        End Try
    End Sub

End Class

End Namespace
