' Fills an HTML receipt template for a patient's zone payment, then creates one WinForms
' WebBrowser per configured copy, with its DocumentCompleted event routed to PrintDocument.
' Placeholders are replaced with the admission date, department, card number, RRN and rates, plus
' base64 JPEG strings of the sign image and an optional check image. If filling fails, the error
' is reported with the last step marker reached. In every case the window then switches to a new
' RecipePage that shows the patient's tracking code.
Imports System.Windows
Imports System.Windows.Controls
Imports WpfPageTransitions
Imports Newtonsoft.Json
Imports System.IO
Imports OnBarcode.Barcode.ASPNET
Imports Brirezo.clsResponse
Imports System.Threading
Imports System.Windows.Threading
Imports System.Windows.Media.Animation
Imports OnBarcode.Barcode
Imports System.Data.SqlClient
Imports System.ServiceModel
Imports PcPosClassLibrary
Imports Brirezo.Private_Class
Imports System.Security.AccessControl
Imports System.Security
Imports System.Drawing.Printing
Imports System.Drawing.Imaging
Imports Microsoft.Win32
Imports System.Runtime.Serialization.Formatters.Binary


Imports Brirezo.MelriLioModule
Imports Brirezo.MelriLioModule.ReportResults
Imports Brirezo.MelriLioModule.PacsAdminInformationServices_
Imports Brirezo.MelriLioModule.ImagingServices_
Imports Brirezo.MelriLioModule.PacsBasicInfoServices_


Namespace Brirezo
Partial Public Class MainWindow
    Inherits Window

    ''' <summary>
    ''' Set to OrgdInfo by PrintPecSysavio once the receipt page is shown.
    ''' </summary>
    Private CurrentPageDisplay As PageDisplayMode
    Private _CurrentPatient As Patient

    Private Sub PrintPecSysavio(ByVal patientZone As Patient)
        ' Step marker, updated before each stage so the error message shows how far filling got.
        Dim charindex As Integer = 0
        Dim printHtml As String
        Dim tempHolder As String
        Dim printHtmlPath As String = ""
        printHtmlPath = ProjectSetting.FileAddress.RelativePath.ZonePrint

        ' Read before the Try, so a missing template file propagates to the caller instead of
        ' being reported here; Encoding.Default is the system's ANSI code page.
        printHtml = System.IO.File.ReadAllText(System.AppDomain.CurrentDomain.BaseDirectory & ProjectSetting.FileAddress.RelativePath.ZoneFilesFolder & printHtmlPath & ProjectSetting.FileAddress.RelativePath.HtmlExtension, Text.Encoding.Default)
        tempHolder = printHtml
        Try
            charindex = 4
            ' A Nothing admission date becomes an empty string, so the placeholder never survives
            ' into the output.
            tempHolder = tempHolder.Replace(KeyWord.Date, If(patientZone.Admit_Date Is Nothing, "", patientZone.Admit_Date))

            charindex = 5
            tempHolder = tempHolder.Replace(KeyWord.Department, If(patientZone.ParaclinicName IsNot Nothing, patientZone.ParaclinicName, ""))

            charindex = 7
            tempHolder = tempHolder.Replace(KeyWord.CardNumber, patientZone.PaymentData.CardNumber)

            charindex = 9
            tempHolder = tempHolder.Replace(KeyWord.RRN, patientZone.PaymentData.RRN)

            charindex = 10
            tempHolder = tempHolder.Replace(KeyWord.Tariff, patientZone.PatientRate)

            charindex = 17
            tempHolder = tempHolder.Replace(KeyWord.FreeRate, patientZone.FreeRate)

            charindex = 18
            tempHolder = tempHolder.Replace(KeyWord.TotalRate, patientZone.ENDRate)

            charindex = 19

            charindex = 31
            Dim img As System.Drawing.Image
            Dim imgBase64String As String
            ' Unlike the check image there is no existence check, so a missing sign file stops
            ' filling at marker 31; the image is disposed right after encoding to release the
            ' file.
            img = System.Drawing.Image.FromFile(AppDomain.CurrentDomain.BaseDirectory & ProjectSetting.FileAddress.RelativePath.SignImage)
            imgBase64String = ImageHelper.ImageToBase64String(img, Drawing.Imaging.ImageFormat.Jpeg)
            img.Dispose()
            tempHolder = tempHolder.Replace(KeyWord.SignImage, imgBase64String)

            charindex = 38
            ' The stamp placeholder is always cleared.
            tempHolder = tempHolder.Replace(KeyWord.StampImage, "")
            ' The check image is optional; without the file its placeholder is removed.
            If System.IO.File.Exists(AppDomain.CurrentDomain.BaseDirectory & ProjectSetting.FileAddress.RelativePath.CheckImage) Then
                img = System.Drawing.Image.FromFile(AppDomain.CurrentDomain.BaseDirectory & ProjectSetting.FileAddress.RelativePath.CheckImage)
                imgBase64String = ImageHelper.ImageToBase64String(img, Drawing.Imaging.ImageFormat.Jpeg)
                img.Dispose()
                tempHolder = tempHolder.Replace(KeyWord.CheckImage, imgBase64String)
            Else
                tempHolder = tempHolder.Replace(KeyWord.CheckImage, "")
            End If

            charindex = 39
            ' Keeps the filled template as the result when the copy loop runs zero times.
            printHtml = tempHolder

            ' One pass per _PrintSetup count; passes 0, 1 and 2 fill the "##" slot with Original,
            ' Patient and Doctor, so a count of 2 yields an Original copy then a Patient copy.
            For i As Integer = 0 To MyMainWindow._PrintSetup - 1
                If i = 0 Then
                    printHtml = tempHolder.Replace("##", "Original")

                ElseIf i = 1 Then
                    printHtml = tempHolder.Replace("##", "Patient")
                ElseIf i = 2 Then
                    printHtml = tempHolder.Replace("##", "Doctor")
                End If

                ' A new browser is created for every copy, and its DocumentCompleted is routed to
                ' PrintDocument.
                webBrowserForPrinting = New Forms.WebBrowser
                '如果有设置过，先取消之前的设置
                RemoveHandler webBrowserForPrinting.DocumentCompleted, AddressOf PrintDocument
                '添加文档加载完成后的事件回调函数
                AddHandler webBrowserForPrinting.DocumentCompleted, AddressOf PrintDocument

                webBrowserForPrinting.ScriptErrorsSuppressed = False
                webBrowserForPrinting.DocumentText = printHtml
                ' Runs DoEvents synchronously at Background priority, then blocks this thread for
                ' one second before the next copy.
                Application.Current.Dispatcher.Invoke(DispatcherPriority.Background, New ThreadStart(AddressOf DoEvents))
                Thread.Sleep(1000)

            Next

            charindex = 40

        Catch ex As Exception
            ' The message carries the step marker and the exception text; execution then continues
            ' to the page switch below.
            MsgShow("خطا در ساخت صفحه سند پزشک معالج  " & charindex & ": " & ex.Message, False, MsgBoxStyle.Exclamation, "", ErrorLogger.GetErrorLine(ex, 0, ""))
        End Try

        ' Runs whether or not filling succeeded.
        CurrentPageDisplay = PageDisplayMode.OrgdInfo

        theRecipePage = New RecipePage()
        ' The tracking code prefers Res, falls back to ReceptionCode, and is empty when both are
        ' Nothing.
        theRecipePage.TrackingCode.Text = If(patientZone.Res Is Nothing, If(patientZone.ReceptionCode Is Nothing, "", patientZone.ReceptionCode), patientZone.Res)
        InfoGrid.Visibility = Visibility.Hidden
        Transitioner.ShowPage(theRecipePage)

    End Sub

End Class
End Namespace
