' Builds and prints one receipt page for each reception code of a patient, then shows the recipe
' page. ShowPaperPage splits the patient's ReceptionCode on commas and handles each entry j in
' turn. It picks an HTML template by that entry's reception type and fills the template's
' bracketed tokens, mostly from the j-th item of the patient's parallel lists. It then embeds
' images as Base64 and hands the finished HTML to a WebBrowser whose DocumentCompleted event calls
' PrintDocument. Once every entry is done, it switches to theRecipePage through Transitioner.
Imports System.IO
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports Newtonsoft.Json.Linq
Imports System.Windows.Media.Animation
Imports WpfPageTransitions
Imports System.Windows.Forms.WebBrowser
Imports System.Text
Namespace Brirezo
Partial Public Class MainWindow
    Inherits Window
#Region "General"
    ''' <summary>
    ''' Inside ShowPaperPage a parameter of the same name hides this field, so that method reads
    ''' only the patient passed to it.
    ''' </summary>
    Dim theCurrentPatient As MelriLioModule.Patient
    Dim theActivePage As PageKinds
    Dim theMainTransitioner As WpfPageTransitions.PageTransition
#End Region
    ''' <summary>
    ''' Each reception entry gets its own try block, so a failure on one entry shows a message and
    ''' the loop moves on to the next entry. The page switch at the end runs even if every entry
    ''' failed.
    ''' </summary>
    Private Sub ShowPaperPage(theCurrentPatient As MelriLioModule.Patient)
        ' Records the step reached before a failure, so the error message can say how far the
        ' current entry got.
        Dim i As Integer = 0
        ' Empty entries are dropped, so a code like "A,,B" gives two passes, j = 0 and 1. The
        ' j-indexed lists below are expected to line up with these entries.
        For j = 0 To theCurrentPatient.ReceptionCode.Split({","c}, StringSplitOptions.RemoveEmptyEntries).Length - 1
            Try
                i = 1
                Dim strFileNameReceptType, strText As String
                strFileNameReceptType = ""

                i = 2
                If theCurrentPatient.ReceptTypes IsNot Nothing AndAlso
                theCurrentPatient.ReceptTypes.Count > j AndAlso theCurrentPatient.ReceptTypes(j) IsNot Nothing Then
                    ' The order of the tests matters because Contains matches substrings. "10" and
                    ' "11" must come before "1", and "1" before "0". If "1" were tested first, a
                    ' type of "10" would pick Radio instead of Lab.
                    If theCurrentPatient.ReceptTypes(j).Contains("10") Then
                        strFileNameReceptType = "Lab"
                    ElseIf theCurrentPatient.ReceptTypes(j).Contains("11") Then
                        strFileNameReceptType = "Visit"
                    ElseIf theCurrentPatient.ReceptTypes(j).Contains("1") Then
                        strFileNameReceptType = "Radio"
                    ElseIf theCurrentPatient.ReceptTypes(j).Contains("0") Then
                        strFileNameReceptType = "Paraclinic"
                    End If
                End If
                i = 3
                ' If no type matched, or ReceptTypes had no item j, the name stays empty and the
                ' path becomes "OnlyRecipe_.html". A missing file throws and sends this entry to
                ' the catch block. The text is decoded with Encoding.Default.
                strText = System.IO.File.ReadAllText(AppDomain.CurrentDomain.BaseDirectory & "Resources/html/OnlyRecipe_" & strFileNameReceptType & ".html", System.Text.Encoding.Default)
                Dim strTemp As String
                ' strText keeps the raw template, and strTemp takes each Replace in turn. Replace
                ' swaps every occurrence of a token, so a token repeated in the template is filled
                ' everywhere.
                strTemp = strText
                i = 4
                ' When admission dates exist, the reception date for entry j is the same value
                ' later placed in [Admit_Dates]. Otherwise it falls back to the patient-wide
                ' ReceptionDate, or an empty string.
                If theCurrentPatient.Admit_Dates IsNot Nothing AndAlso theCurrentPatient.Admit_Dates.Count > j Then
                    strTemp = strTemp.Replace("[ReceptionDate]", theCurrentPatient.Admit_Dates(j))
                Else
                    strTemp = strTemp.Replace("[ReceptionDate]", If(theCurrentPatient.ReceptionDate Is Nothing, "", theCurrentPatient.ReceptionDate))
                End If
                i = 5
                ' The two name tokens are replaced only when they sit side by side in the
                ' template. The result joins them with one space, for example "Sara" and "Ahmadi"
                ' become "Sara Ahmadi".
                strTemp = strTemp.Replace("[FirstName][LastName]", theCurrentPatient.FirstName & " " & theCurrentPatient.LastName)
                i = 6
                strTemp = strTemp.Replace("[ParaclinicName]", theCurrentPatient.ParaclinicName)

                i = 7
                ' Most tokens below follow one rule: use item j of a list when that list exists
                ' and has more than j items, otherwise use a fallback.
                If theCurrentPatient.ParaclinicNames IsNot Nothing AndAlso theCurrentPatient.ParaclinicNames.Count > j Then
                    strTemp = strTemp.Replace("[ParaclinicNames]", theCurrentPatient.ParaclinicNames(j))
                Else
                    strTemp = strTemp.Replace("[ParaclinicNames]", "")
                End If
                i = 7
                strTemp = strTemp.Replace("[ParaclinicCode]", theCurrentPatient.ParaclinicCode)
                i = 8
                strTemp = strTemp.Replace("[CardNumber]", theCurrentPatient.PaymentData.CardNumber)
                strTemp = strTemp.Replace("[RRN]", theCurrentPatient.PaymentData.RRN)
                i = 9
                strTemp = strTemp.Replace("[PatientCode]", theCurrentPatient.PatientCode)

                i = 10
                If theCurrentPatient.ScheduleCodes IsNot Nothing AndAlso theCurrentPatient.ScheduleCodes.Count > j Then
                    strTemp = strTemp.Replace("[ScheduleCodes]", theCurrentPatient.ScheduleCodes(j))
                Else
                    strTemp = strTemp.Replace("[ScheduleCodes]", "")
                End If
                i = 11
                strTemp = strTemp.Replace("[InsuranceSupplementaryName]", theCurrentPatient.InsuranceSupplementaryName)
                i = 12
                If theCurrentPatient.InsuranceNames IsNot Nothing AndAlso theCurrentPatient.InsuranceNames.Count > j Then
                    strTemp = strTemp.Replace("[InsuranceName]", theCurrentPatient.InsuranceNames(j))
                Else
                    strTemp = strTemp.Replace("[InsuranceName]", "")
                End If
                i = 13
                strTemp = strTemp.Replace("[InsuranceCode]",
                                          If(theCurrentPatient.InsuranceCodes IsNot Nothing AndAlso theCurrentPatient.InsuranceCodes.Count > j,
                                            theCurrentPatient.InsuranceCodes(j),
                                            ""))
                i = 14
                ' "N0" formats with group separators and no decimals, using the current culture,
                ' for example 1234567 becomes "1,234,567". The scalar InsuranceRate fallback is
                ' inserted as it is, without this formatting. The same holds for the Patient, Free
                ' and END rate fallbacks below.
                If theCurrentPatient.InsuranceRates IsNot Nothing AndAlso theCurrentPatient.InsuranceRates.Count > j Then
                    strTemp = strTemp.Replace("[InsuranceRate]", theCurrentPatient.InsuranceRates(j).ToString("N0"))
                Else
                    strTemp = strTemp.Replace("[InsuranceRate]", theCurrentPatient.InsuranceRate)
                End If
                i = 15
                ' DiscountRate has no per-entry list, so every page shows the same formatted
                ' value.
                strTemp = strTemp.Replace("[DiscountRate]", theCurrentPatient.DiscountRate.ToString("N0"))
                i = 16
                If theCurrentPatient.PatientRates IsNot Nothing AndAlso theCurrentPatient.PatientRates.Count > j Then
                    strTemp = strTemp.Replace("[PatientRate]", theCurrentPatient.PatientRates(j).ToString("N0"))
                Else
                    strTemp = strTemp.Replace("[PatientRate]", theCurrentPatient.PatientRate)
                End If
                i = 17
                strTemp = strTemp.Replace("[FreeRate]",
                                          If(theCurrentPatient.FreeRates IsNot Nothing AndAlso theCurrentPatient.FreeRates.Count > j,
                                            theCurrentPatient.FreeRates(j).ToString("N0"),
                                            theCurrentPatient.FreeRate))
                i = 18
                If theCurrentPatient.ENDRates IsNot Nothing AndAlso theCurrentPatient.ENDRates.Count > j Then
                    strTemp = strTemp.Replace("[ENDRate]", theCurrentPatient.ENDRates(j).ToString("N0"))
                Else
                    strTemp = strTemp.Replace("[ENDRate]", theCurrentPatient.ENDRate)
                End If
                i = 19
                If theCurrentPatient.Admit_Types IsNot Nothing AndAlso theCurrentPatient.Admit_Types.Count > j Then
                    strTemp = strTemp.Replace("[Admit_Types]", theCurrentPatient.Admit_Types(j))
                Else
                    strTemp = strTemp.Replace("[Admit_Types]", "")
                End If
                i = 20
                If theCurrentPatient.Admit_Dates IsNot Nothing AndAlso theCurrentPatient.Admit_Dates.Count > j Then
                    strTemp = strTemp.Replace("[Admit_Dates]", theCurrentPatient.Admit_Dates(j))
                Else
                    strTemp = strTemp.Replace("[Admit_Dates]", "")
                End If
                i = 21
                ' The [Admit_Times] token is filled from ScheduleTimes, not from a list named
                ' after admissions.
                If theCurrentPatient.ScheduleTimes IsNot Nothing AndAlso theCurrentPatient.ScheduleTimes.Count > j Then
                    strTemp = strTemp.Replace("[Admit_Times]", theCurrentPatient.ScheduleTimes(j))
                Else
                    strTemp = strTemp.Replace("[Admit_Times]", "")
                End If
                i = 22
                If theCurrentPatient.Bill_Nos IsNot Nothing AndAlso theCurrentPatient.Bill_Nos.Count > j Then
                    strTemp = strTemp.Replace("[Bill_No]", theCurrentPatient.Bill_Nos(j))
                Else
                    strTemp = strTemp.Replace("[Bill_No]", "")
                End If
                i = 23
                If theCurrentPatient.Commit_Costs IsNot Nothing AndAlso theCurrentPatient.Commit_Costs.Count > j Then
                    strTemp = strTemp.Replace("[Commit_Cost]", theCurrentPatient.Commit_Costs(j))
                Else
                    strTemp = strTemp.Replace("[Commit_Cost]", "")
                End If
                i = 24
                ' The barcode number appears as text here, and the same Barcodes(j) value drives
                ' the barcode images at step 38.
                If theCurrentPatient.Barcodes IsNot Nothing AndAlso theCurrentPatient.Barcodes.Count > j Then
                    strTemp = strTemp.Replace("[BarcodeNo]", theCurrentPatient.Barcodes(j))
                Else
                    strTemp = strTemp.Replace("[BarcodeNo]", "")
                End If
                i = 25
                If theCurrentPatient.Radiologists IsNot Nothing AndAlso theCurrentPatient.Radiologists.Count > j Then
                    ' The token is matched exactly as written, "[Raidologist]", so the template
                    ' must use the same spelling.
                    strTemp = strTemp.Replace("[Raidologist]", theCurrentPatient.Radiologists(j))
                Else
                    strTemp = strTemp.Replace("[Raidologist]", "")
                End If
                i = 26
                strTemp = strTemp.Replace("[Users]", If(theCurrentPatient.Users IsNot Nothing AndAlso theCurrentPatient.Users.Count > j, theCurrentPatient.Users(j), ""))
                i = 27
                strTemp = strTemp.Replace("[LabCode]", If(theCurrentPatient.LabAnswerCodes IsNot Nothing AndAlso theCurrentPatient.LabAnswerCodes.Count > j, theCurrentPatient.LabAnswerCodes(j), ""))
                i = 28
                strTemp = strTemp.Replace("[LabTraceNo]", If(theCurrentPatient.LabTraceNos IsNot Nothing AndAlso theCurrentPatient.LabTraceNos.Count > j, theCurrentPatient.LabTraceNos(j), ""))
                i = 29
                If theCurrentPatient.LabAnswerDates IsNot Nothing AndAlso theCurrentPatient.LabAnswerDates.Count > j Then
                    strTemp = strTemp.Replace("[LabAnswerDate]", theCurrentPatient.LabAnswerDates(j))
                Else
                    strTemp = strTemp.Replace("[LabAnswerDate]", "")
                End If
                i = 30
                strTemp = strTemp.Replace("[Service]", If(theCurrentPatient.Services IsNot Nothing AndAlso theCurrentPatient.Services.Count > j, theCurrentPatient.Services(j), ""))
                i = 31
                strTemp = strTemp.Replace("[DoctorRoom]", If(theCurrentPatient.DoctorRooms IsNot Nothing AndAlso theCurrentPatient.DoctorRooms.Count > j, theCurrentPatient.DoctorRooms(j), ""))
                i = 32
                If theCurrentPatient.Doctors IsNot Nothing AndAlso theCurrentPatient.Doctors.Count > j Then
                    strTemp = strTemp.Replace("[ConsultantDoctor]", theCurrentPatient.Doctors(j))
                Else
                    strTemp = strTemp.Replace("[ConsultantDoctor]", "")
                End If
                i = 33
                strTemp = strTemp.Replace("[Age]", theCurrentPatient.Age)
                i = 34
                strTemp = strTemp.Replace("[HIDCode]", If(theCurrentPatient.HIDCodes IsNot Nothing AndAlso theCurrentPatient.HIDCodes.Count > j, theCurrentPatient.HIDCodes(j), ""))
                i = 35
                If theCurrentPatient.MelliCodes IsNot Nothing AndAlso theCurrentPatient.MelliCodes.Count > j Then
                    strTemp = strTemp.Replace("[MelliCode]", theCurrentPatient.MelliCodes(j))
                Else
                    strTemp = strTemp.Replace("[MelliCode]", "")
                End If
                i = 36
                ' Mobile is a single patient value with no per-entry list; Nothing becomes an
                ' empty string.
                strTemp = strTemp.Replace("[Mobile]", If(theCurrentPatient.Mobile IsNot Nothing, theCurrentPatient.Mobile, ""))
                i = 37
                ' The stamp image is read from disk on every entry. It is disposed right after
                ' encoding, which also releases the lock that Image.FromFile holds on the file.
                Dim PatientShahiedIcon As System.Drawing.Image = Drawing.Image.FromFile(AppDomain.CurrentDomain.BaseDirectory & "Resources\Images\ShaheediImage.jpg")
                Dim Base64PatientShahiedIcon = ImageHelper.ImageToBase64String(PatientShahiedIcon, ImageFormat.Jpeg)
                PatientShahiedIcon.Dispose()
                strTemp = strTemp.Replace("[ShahidiIconBase64]", Base64PatientShahiedIcon)
                i = 38
                If theCurrentPatient.Barcodes IsNot Nothing AndAlso theCurrentPatient.Barcodes.Count > j Then
                    ' Two Code 39 renderings of the same value are made: 300 by 60 with the flag
                    ' False for [BarcodeBase64], and 60 by 500 with the flag True for
                    ' [BarcodeBase64_V]. Each image is disposed once its JPEG Base64 text has been
                    ' taken.
                    Dim imgBarcode = GenerateBarCode39(theCurrentPatient.Barcodes(j), 300, 60, False)
                    Dim BarcodeBase64 = ImageHelper.ImageToBase64String(imgBarcode, Drawing.Imaging.ImageFormat.Jpeg)
                    imgBarcode.Dispose()
                    strTemp = strTemp.Replace("[BarcodeBase64]", BarcodeBase64)
                    imgBarcode = GenerateBarCode39(theCurrentPatient.Barcodes(j), 60, 500, True)
                    BarcodeBase64 = ImageHelper.ImageToBase64String(imgBarcode, Drawing.Imaging.ImageFormat.Jpeg)
                    imgBarcode.Dispose()
                    strTemp = strTemp.Replace("[BarcodeBase64_V]", BarcodeBase64)
                Else
                    strTemp = strTemp.Replace("[BarcodeBase64]", "")
                    strTemp = strTemp.Replace("[BarcodeBase64_V]", "")
                End If
                ' The logo is optional. If images\logo.jpg is missing, the token is cleared and
                ' the page prints without it.
                If IO.File.Exists(AppDomain.CurrentDomain.BaseDirectory & "images\logo.jpg") Then
                    Dim PatientMelriLioIcon As System.Drawing.Image = Drawing.Image.FromFile(AppDomain.CurrentDomain.BaseDirectory & "images\logo.jpg")
                    Dim Base64PatientMelriLioIcon = ImageHelper.ImageToBase64String(PatientMelriLioIcon, ImageFormat.Jpeg)
                    PatientMelriLioIcon.Dispose()

                    strTemp = strTemp.Replace("[MelriLioIconBase64]", Base64PatientMelriLioIcon)

                Else

                    strTemp = strTemp.Replace("[MelriLioIconBase64]", "")
                End If
                i = 39
                ' aLoopStr freezes the fully filled page, so each print pass swaps [PIMSImage] in
                ' fresh text instead of text already changed by an earlier pass.
                Dim aLoopStr As String = strTemp
                ' PrintSettings.BarCodeImage sets how many copies print. Passes 0, 1 and 2 each
                ' point [PIMSImage] at a different relative image path. Passes from 3 upward leave
                ' strTemp as the previous pass made it.
                For k As Integer = 0 To PrintSettings.BarCodeImage - 1
                    If k = 0 Then
                        strTemp = aLoopStr.Replace("[PIMSImage]", "Images/barcode1.png")
                    ElseIf k = 1 Then
                        strTemp = aLoopStr.Replace("[PIMSImage]", "temp/barcode.png")
                    ElseIf k = 2 Then
                        strTemp = aLoopStr.Replace("[PIMSImage]", "temp/barcodeV.png")
                    End If

                    ' Each pass creates a new browser. Setting DocumentText starts an asynchronous
                    ' load, and PrintDocument runs when the DocumentCompleted event fires. The
                    ' RemoveHandler call makes sure the handler is attached only once.
                    webBrowserForPrinting = New System.Windows.Forms.WebBrowser
                    RemoveHandler webBrowserForPrinting.DocumentCompleted, AddressOf PrintDocument
                    AddHandler webBrowserForPrinting.DocumentCompleted, AddressOf PrintDocument
                    webBrowserForPrinting.ScriptErrorsSuppressed = False
                    webBrowserForPrinting.DocumentText = strTemp

                    ' Invoking an empty delegate at Background priority blocks until the
                    ' dispatcher has worked through its higher-priority queue. This gives pending
                    ' UI work a chance to run between passes.
                    Application.Current.Dispatcher.Invoke(Windows.Threading.DispatcherPriority.Background,
                        New Threading.ThreadStart(Sub()

                                                  End Sub))

                    ' Blocks the calling thread for one second after each pass, before the next
                    ' browser is created.
                    Threading.Thread.Sleep(1000)
                Next
                i = 40
            Catch ex As Exception

                ' The message includes the entry index j and the step number i, so a maintainer
                ' can find which token or resource failed.
                MsgShow("Lus1 : " & j & TBCS_ReadTextFa(TBConst.MessageErrorAccure) & i & " " & ex.Message, False, MsgBoxStyle.Exclamation, "", ErrorLogger.GetErrorLine(ex, 0, ""))
            End Try
        Next
        ' These state values are set once, after all entries are processed, whatever the outcome
        ' of each one.
        RunningComponent = ComponentName.theRecipePage : CurProccess = CurentProccess.HintSelectPassengerTicket
#If CPOS = 0 Then
        ' When CPOS is 0, a new RecipePage is built on each call. Otherwise the existing
        ' theRecipePage instance is reused.
        theRecipePage = New RecipePage
#End If
        ' The tracking code prefers Res. Without Res it shows the whole comma-joined
        ' ReceptionCode, or an empty string if that is Nothing too.
        theRecipePage.TrackingCode.Text = If(theCurrentPatient.Res Is Nothing, If(theCurrentPatient.ReceptionCode Is Nothing, "", theCurrentPatient.ReceptionCode), theCurrentPatient.Res)
        InfoGrid.Visibility = Visibility.Hidden
        Transitioner.ShowPage(theRecipePage)
    End Sub

End Class
End Namespace
