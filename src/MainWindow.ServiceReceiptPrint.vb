' Prints one receipt per reception service of a patient. It reads an HTML template and fills its
' bracketed placeholders with patient, payment and per-service values. It embeds an image as
' base64, then stamps a copy label on the HTML for each requested copy. Each copy's text is loaded
' into a WinForms WebBrowser held in the shared webBrowserForPrinting field, whose
' DocumentCompleted event runs PrintDocument. The integer ipart records which step was running, so
' error messages can report it. When asked, the method then shows RecipePage with the tracking
' code.
Imports Microsoft.Reporting.WinForms
Imports System.Windows.Threading
Imports System.Threading
Imports System.IO
Imports System.Text
Imports System.Security.Cryptography
Imports System.Convert
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Drawing.Imaging
Imports Newtonsoft.Json.Linq
Imports System.Net.WebSockets
Imports System.Globalization
Imports WpfPageTransitions
Imports System.Drawing.Printing
Imports System.Drawing
Imports Printer.PrinterSection
Imports Brirezo.Ado
Imports System.ServiceModel
Imports Newtonsoft.Json
Imports PcPosClassLibrary
Imports pec.pcpos
Imports ADODB.DataTypeEnum
Imports ADODB.CursorTypeEnum
Imports ADODB.LockTypeEnum
Imports ADODB.ConnectionEnum
Imports ADODB.ExecuteOptionEnum
Imports System.Deployment.Application
Imports System.Data.SqlTypes
Imports System.Text.RegularExpressions.Regex
Imports System.Drawing.Drawing2D
Imports System.Drawing.Image
Imports Newtonsoft.Json.Linq.JToken
Imports Brirezo.MainWindow
Imports Brirezo.Helper
Namespace Brirezo
Partial Public Class MainWindow
    Inherits Window

    ''' <summary>
    ''' Pat supplies every value printed; ischecklist only decides whether RecipePage is shown after
    ''' all copies have been queued.
    ''' </summary>
    Private Sub PrintRecipe(Pat As MelriLioModule.Patient, ischecklist As Boolean)
        ' Progress marker for error messages: 100*i plus one per step in the main fill, and 1000*i
        ' plus one per step in the inner block. For service i=2 it reads 201 at the patient code
        ' step and 2001 at the Doctors_1 step.
        Dim ipart As Integer = 0
        Try
            ' The template is read once with the system default code page. If the file is missing,
            ' the outer Catch reports it and nothing is printed.
            Dim template As String = File.ReadAllText(AppDomain.CurrentDomain.BaseDirectory & "Recipe3.html",
                                                      System.Text.Encoding.Default)
            For i = 0 To Pat.ReceptionCodes.Count - 1
                ipart = 100 * i

                ' A null or empty SelectedItems prints every service; otherwise only listed
                ' reception codes print. With codes {A,B,C} and SelectedItems {B}, only i=1 is
                ' printed.
                If Pat.SelectedItems IsNot Nothing AndAlso Pat.SelectedItems.Count > 0 AndAlso Pat.SelectedItems.FindIndex(Function(c) c = Pat.ReceptionCodes(i)) = -1 Then
                    Continue For
                End If


                ipart += 1

                ' Strings are immutable, so each service starts from the unfilled template.
                Dim b = template

                ' Replace swaps every occurrence, so when a placeholder is filled twice the first
                ' call decides the printed text. InsuranceRate, PatientRate, ScheduleCode,
                ' Servicedescription and DiscountRate are filled here only when their per-service
                ' list has no entry for this service.
                b = b.Replace("[#PATIENTCODE#]", Pat.PatientCode)

                ipart += 1
                b = b.Replace("[#PATIENTRECORDNO#]", Pat.PatientRecordNo)

                ipart += 1
                ' Invariant culture always writes the decimal point as "." whatever the machine's
                ' regional settings.
                b = b.Replace("[#Amount_Total#]", Pat.PaymentData.Amount.ToString(CultureInfo.InvariantCulture))

                ipart += 1
                b = b.Replace("[#Sin#]", "")

                ipart += 1
                b = b.Replace("[#RECEPTIONDATE#]", Pat.ReceptionDate)

                ipart += 1
                b = b.Replace("[#ADMIT_DATE#]", Pat.Admit_Date)

                ipart += 1
                b = b.Replace("[#RECEPTIONTIME#]", Pat.ReceptionTime)

                ipart += 1
                b = b.Replace("[#RRN#]", Pat.PaymentData.RRN)

                ipart += 1
                b = b.Replace("[#CardNumber#]", Pat.PaymentData.CardNumber)

                ipart += 1
                b = b.Replace("[#Amount#]", Pat.Amount.ToString(CultureInfo.InvariantCulture))

                ipart += 1
                b = b.Replace("[#Name#]", Pat.FirstName & " " & Pat.LastName)

                ipart += 1
                b = b.Replace("[#ReceptionCode#]", Pat.ReceptionCode)

                Dim TSref As String = ""
                ipart += 1
                ' TSref is empty, so the receipt number always prints blank.
                b = b.Replace("[#ReceiptNo#]", TSref)

                ipart += 1
                b = b.Replace("[#InsuranceName#]", Pat.InsuranceName)

                ipart += 1
                b = b.Replace("[#InsuranceBimeCode#]", Pat.InsuranceCode)

                ipart += 1
                ' When InsuranceRates has an entry for i, the placeholder is left in place and
                ' filled in the inner block with "#,0" formatting instead of this raw invariant
                ' value.
                If Pat.InsuranceRates Is Nothing OrElse Pat.InsuranceRates.Count <= i Then b = b.Replace("[#InsuranceRate#]", Pat.InsuranceRate.ToString(CultureInfo.InvariantCulture))

                ipart += 1
                If Pat.PatientRates Is Nothing OrElse Pat.PatientRates.Count <= i Then b = b.Replace("[#PatientRate#]", Pat.PatientRate.ToString(CultureInfo.InvariantCulture))
                ipart += 1
                b = b.Replace("[#PaymentRate#]", Pat.PaymentRate.ToString(CultureInfo.InvariantCulture))
                ipart += 1
                b = b.Replace("[#FreeRate#]", Pat.FreeRate.ToString(CultureInfo.InvariantCulture))
                ipart += 1
                If Pat.DiscountRates Is Nothing OrElse Pat.DiscountRates.Count <= i Then b = b.Replace("[#DiscountRate#]", Pat.DiscountRate.ToString(CultureInfo.InvariantCulture))

                ipart += 1
                b = b.Replace("[#Amount#]", Pat.Amount.ToString(CultureInfo.InvariantCulture))


                ipart += 1
                b = b.Replace("[#PaymentTime#]", Pat.PaymentData.Time)

                ipart += 1
                b = b.Replace("[#TIME#]", Pat.PaymentData.Time)

                ipart += 1
                b = b.Replace("[#DATE#]", Pat.PaymentData.Date)
                ipart += 1
                b = b.Replace("[#DATEFA#]", Pat.PaymentData.Date_Fa)
                ' This step has no ipart increment, so an error here reports the DATEFA step's
                ' number.
                b = b.Replace("[#HospitalName#]", Pat.HospitalName)

                ipart += 1
                ' Same fallback rule as the rates: the patient-level description is used only when
                ' MasterMasterServices has no entry for i.
                If Pat.MasterMasterServices Is Nothing OrElse Pat.MasterMasterServices.Count <= i Then b = b.Replace("[#Servicedescription#]", Pat.ServiceDescription)

                ipart += 1
                b = b.Replace("[#Comment#]", Pat.Comment)

                ipart += 1
                b = b.Replace("[#SSN#]", Pat.MelliCode)

                ipart += 1
                b = b.Replace("[#BeneficiaryName#]", Pat.BeneficiaryName)

                ipart += 1
                ' A Nothing ScheduleCode is passed as an empty string.
                If Pat.ScheduleCodes Is Nothing OrElse Pat.ScheduleCodes.Count <= i Then b = b.Replace("[#ScheduleCode#]", If(Pat.ScheduleCode Is Nothing, "", Pat.ScheduleCode))

                ipart += 1
                b = b.Replace("[#InsuranceSupplementaryName#]", Pat.InsuranceSupplementaryName)
                ipart += 1
                b = b.Replace("[#InsuranceSupplementaryRate#]", Pat.InsuranceSupplementaryRate.ToString(CultureInfo.InvariantCulture))

                ipart += 1
                If Pat.InsuranceRates Is Nothing OrElse Pat.InsuranceRates.Count <= i Then b = b.Replace("[#InsuranceRate#]", Pat.InsuranceRate.ToString(CultureInfo.InvariantCulture))

                ipart += 1
                ' Only the first barcode is used, and it is the same for every service of this
                ' patient.
                b = b.Replace("[#Barcode#]", If(Pat.Barcodes IsNot Nothing, If(Pat.Barcodes.Count > 0,
                                                                               Pat.Barcodes(0), ""), ""))

                Try
                    ' An exception inside this block is shown, and the loop continues with
                    ' whatever placeholders remain unfilled in b.
                    ipart = 1000 * i
                    ' Each per-service list is guarded by a null check and Count > i. A list
                    ' shorter than ReceptionCodes prints empty text for that service, or the
                    ' patient's value where one was filled above.
                    b = b.Replace("[#Doctors_1#]", If(Pat.Doctors_1 IsNot Nothing,
                                                If(Pat.Doctors_1.Count > i, Pat.Doctors_1(i), ""), ""))

                    ipart += 1
                    b = b.Replace("[#Doctors#]", If(Pat.Doctors IsNot Nothing,
                                                If(Pat.Doctors.Count > i, Pat.Doctors(i), ""), ""))

                    ipart += 1
                    b = b.Replace("[#ParaclinicName#]",
                                  If(Pat.ParaclinicNames IsNot Nothing, If(Pat.ParaclinicNames.Count > i,
                                                                           Pat.ParaclinicNames(i), ""), ""))
                    ipart += 1
                    b = b.Replace("[#HostSpecial#]",
                                  If(Pat.ReceptionCodes IsNot Nothing, If(Pat.ReceptionCodes.Count > i,
                                                                           Pat.ReceptionCodes(i), ""), ""))
                    ipart += 1
                    ' "#,0" rounds to a whole number with group separators from the current
                    ' culture; 1234567.6 becomes "1,234,568" where the separator is a comma.
                    b = b.Replace("[#ShareAmount#]",
                                  If(Pat.ENDRates IsNot Nothing, If(Pat.ENDRates.Count > i, Pat.ENDRates(i).ToString("#,0"), ""), ""))
                    ipart += 1
                    b = b.Replace("[#PatientRate#]",
                                  If(Pat.PatientRates IsNot Nothing,
                                     If(Pat.PatientRates.Count > i, Pat.PatientRates(i).ToString("#,0"), ""), ""))
                    ipart += 1
                    b = b.Replace("[#ScheduleCode#]",
                                  If(Pat.ScheduleCodes IsNot Nothing, If(Pat.ScheduleCodes.Count > i,
                                                                         Pat.ScheduleCodes(i), ""), ""))
                    ipart += 1
                    ' Every "]" character is stripped from the service name before it is inserted.
                    b = b.Replace("[#Servicedescription#]",
                                  If(Pat.MasterMasterServices IsNot Nothing, If(Pat.MasterMasterServices.Count > i,
                                                                                Pat.MasterMasterServices(i).Replace("]", ""), ""), ""))
                    ipart += 1
                    b = b.Replace("[#TetleService#]",
                                  If(Pat.MasterServices IsNot Nothing,
                                     If(Pat.MasterServices.Count > i,
                                        Pat.MasterServices(i).Replace("]", ""), ""), ""))
                    ipart += 1
                    b = b.Replace("[#DiscountAmountRate#]",
                                  If(Pat.DiscountAmountRates IsNot Nothing,
                                     If(Pat.DiscountAmountRates.Count > i,
                                        Pat.DiscountAmountRates(i).ToString("#,0"), ""), ""))

                    ipart += 1
                    b = b.Replace("[#DiscountRate#]", If(Pat.DiscountRates IsNot Nothing AndAlso Pat.DiscountRates.Count > i, Pat.DiscountRates(i).ToString("#,0"), ""))

                    ipart += 1
                    b = b.Replace("[#Loc#]", If(Pat.LocationNames IsNot Nothing, If(Pat.LocationNames.Count > i,
                                                                                    Pat.LocationNames(i), ""), ""))

                    ipart += 1
                    b = b.Replace("[#InsuranceRate#]", If(Pat.InsuranceRates IsNot Nothing AndAlso Pat.InsuranceRates.Count > i,
                                                          Pat.InsuranceRates(i).ToString("#,0"), ""))
                Catch ex As Exception
                    ' Only the part number and exception message are shown; printing of this
                    ' service goes on.
                    MsgShow("خطا در قسمت " & ipart & vbCrLf & ex.Message, True, MsgBoxStyle.Exclamation, "", ErrorLogger.GetErrorLine(ex, 0, ""))
                End Try
                Dim AS1 As String
                ' The image is reloaded for each service and converted to JPEG base64 for inline
                ' embedding. Dispose releases the lock Image.FromFile keeps on the file.
                Dim recipeImage As Image = Image.FromFile(AppDomain.CurrentDomain.BaseDirectory & "M6.png")
                Dim base64String As String = ImageHelper.ImageToBase64String(recipeImage, ImageFormat.Jpeg)
                recipeImage.Dispose()

                b = b.Replace("[#IMAGECODE#]", base64String)
                ' AS1 keeps the filled HTML so that each copy's label is applied to the same base
                ' text.
                AS1 = b

                ' Only parts 0 to 2 get a label. If MelliNoPrint is above 3, later copies reuse b
                ' from part 2. If it is 0 or less, nothing prints for this service.
                For part = 0 To Globals.MelliNoPrint - 1
                    Select Case part
                        Case 0
                            b = AS1.Replace("[#PartCopy#]", "[بیمار]")
                        Case 1
                            b = AS1.Replace("[#PartCopy#]", "[ پرسنل]")
                        Case 2
                            b = AS1.Replace("[#PartCopy#]", "[ مالی ]")

                    End Select

                    ' A new browser is created for each copy, and the shared field is overwritten
                    ' each time. Tag carries the patient code, total amount and RRN joined with
                    ' marker strings.
                    webBrowserForPrinting = New System.Windows.Forms.WebBrowser With {
                                           .Tag = "[#PATIENTCODE#]" & Pat.PatientCode & "[#Amount_Total#]" &
                                           Pat.PaymentData.Amount & "[#RRN#]" & Pat.PaymentData.RRN
                                       }
                    ' Add the event to be sure page is fully loaded and ready to print.
                    RemoveHandler webBrowserForPrinting.DocumentCompleted, AddressOf PrintDocument
                    AddHandler webBrowserForPrinting.DocumentCompleted, AddressOf PrintDocument
                    webBrowserForPrinting.ScriptErrorsSuppressed = False


                    ' Setting DocumentText starts an asynchronous load; PrintDocument runs only
                    ' once DocumentCompleted fires.
                    webBrowserForPrinting.DocumentText = b
                    ' DoEvents is queued at Background priority so pending dispatcher work,
                    ' including the browser load, can proceed. The one-second sleep then blocks
                    ' the UI thread per copy, so two services with three copies take at least six
                    ' seconds.
                    Application.Current.Dispatcher.Invoke(DispatcherPriority.Background, New ThreadStart(AddressOf DoEvents))
                    Thread.Sleep(1000)


                Next
            Next
            ' This runs after every service and copy has been queued. It switches the window to
            ' the reception path and hides InfoGrid behind the new page.
            If ischecklist Then
                MyPath = Descendants.Reception
                theRecipePage = New RecipePage
                ' Res is preferred as the tracking code, falling back to the patient's
                ' ReceptionCode when Res is Nothing.
                theRecipePage.TrackingCode.Text = If(Pat.Res Is Nothing, Pat.ReceptionCode, Pat.Res)
                theRecipePage.TrackingCode.FontFamily = New System.Windows.Media.FontFamily("B Nazanin")
                InfoGrid.Visibility = Visibility.Hidden
                Transitioner.ShowPage(theRecipePage)
            End If
        Catch ex As Exception
            ' An error outside the inner block stops all remaining services and copies, and
            ' reports the last ipart value reached.
            MsgShow("خطا در قسمت " & ipart & vbCrLf & ex.Message, True, MsgBoxStyle.Exclamation, "", ErrorLogger.GetErrorLine(ex, 0, ""))
        End Try


    End Sub

End Class

End Namespace
