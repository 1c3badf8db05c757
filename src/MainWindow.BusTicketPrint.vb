' Prints tickets by filling an HTML template file with booking data and loading the result into a
' WinForms WebBrowser whose DocumentCompleted event is routed to PrintDocument. Each routine
' follows the same path: read TicketTemplate.txt, substitute placeholder tokens with text or
' base64 image data, assign DocumentText, then show a RecipePage. The routines share the
' webBrowserForPrinting field, the wait field and theRecipePage. A new browser is created for
' every document, so several documents can be loading at once.
Imports System.Windows.Threading
Imports SystemModule.Packets
Imports System.ServiceModel
Imports System.Threading
Imports System.Threading.Thread
Imports Ted
Imports Newtonsoft.Json
Imports System.IO
Imports Travel.DestinationModule
Imports System.Windows.Markup
Imports System.Data.SqlClient
Imports Travel.UserModule
Imports Travel.ExportGatesModule
Imports Travel.PathModule
Imports Travel.ShipCompanyModule
Imports WpfPageTransitions
Imports System.Windows
Imports System.Windows.Controls

Namespace Brirezo
Partial Public Class MainWindow
    Inherits System.Windows.Window

    ''' <summary>
    ''' Set to NotWaiting by each print routine just before the recipe page is shown.
    ''' </summary>
    Dim wait As WaitState
    Dim mainGoodPage As PageTransition

    ''' <summary>
    ''' NotWaiting is the only member.
    ''' </summary>
    Private Enum WaitState
        NotWaiting
    End Enum

    ''' <summary>
    ''' Prints one ticket per selected seat. Each seat gets its own document and browser, built from
    ''' one template read.
    ''' </summary>
    Private Sub PrintTicket(TInfo As TravelModule.Travel)
        Try
            Dim HtmlContent As String = File.ReadAllText(AppDomain.CurrentDomain.BaseDirectory + "TicketTemplate.txt", System.Text.Encoding.Default)
            ' Missing issue date and time are written back onto TInfo, so every seat's ticket
            ' carries the same stamp and the values stay on the object.
            If TInfo.IssueDate Is Nothing Then
                TInfo.IssueDate = DateModule.GetFarsiDate(0).FarsiDate
            End If
            If TInfo.IssueTime Is Nothing Then TInfo.IssueTime = DateTime.Now.ToString("HH:mm")
            ' With an empty SelectedSeats nothing is loaded, but the recipe page is still shown.
            For index As Integer = 0 To TInfo.SelectedSeats.Length - 1
                ' Each seat starts again from the unmodified template, so no seat's values leak
                ' into the next document.
                Dim tmp As String = HtmlContent

                webBrowserForPrinting = New System.Windows.Forms.WebBrowser
                ' Removing before adding leaves exactly one PrintDocument subscription on the new
                ' browser.
                RemoveHandler webBrowserForPrinting.DocumentCompleted, AddressOf PrintDocument
                AddHandler webBrowserForPrinting.DocumentCompleted, AddressOf PrintDocument
                webBrowserForPrinting.ScriptErrorsSuppressed = False
                tmp = tmp.Replace("NNNNN", TInfo.PaymentData.TerminalID)
                tmp = tmp.Replace("RRRR", TInfo.PaymentData.RRN)
                tmp = tmp.Replace("6219861018743083", TInfo.PaymentData.CardNumber)
                tmp = tmp.Replace("XPrice", TInfo.SelectedSeats(index).Cost.ToString("N0"))
                ' Only the names are HTML-encoded, so characters such as < or & show as text; the
                ' other fields go in as they are.
                tmp = tmp.Replace("PSName", System.Net.WebUtility.HtmlEncode(TInfo.SelectedSeats(index).FirstName))
                tmp = tmp.Replace("PLName", System.Net.WebUtility.HtmlEncode(TInfo.SelectedSeats(index).LastName))
                tmp = tmp.Replace("XPrice", TInfo.SelectedSeats(index).Cost.ToString("N0"))
                tmp = tmp.Replace("2222", TInfo.SelectedSeats(index).ExportGate)
                tmp = tmp.Replace("135", TInfo.SelectedSeats(index).Title)
                tmp = tmp.Replace("كوه بنان", TInfo.SelectedSeats(index).DownDes)
                tmp = tmp.Replace("چارتر", TInfo.SelectedSeats(index).ShipTypeName)
                tmp = tmp.Replace("مبدا - مقصد", TInfo.SelectedSeats(index).PathName)
                tmp = tmp.Replace("بزرگسال", TInfo.SelectedSeats(index).PersonTypeName)

                ' Sex selects one of two fixed labels.
                tmp = tmp.Replace("Fsex", If(TInfo.SelectedSeats(index).Sex, "پسر", "دختر"))
                tmp = tmp.Replace("sdate", TInfo.IssueDate & "-" & TInfo.IssueTime)
                tmp = tmp.Replace("1234567890", TInfo.PaymentData.RRN)
                ' Number, followed by " - " and the TicketNo when one is set; Number 12 with
                ' TicketNo "A7" gives "12 - A7".
                tmp = tmp.Replace("numti", TInfo.SelectedSeats(index).Number & If(TInfo.SelectedSeats(index).TicketNo IsNot Nothing, " - " & TInfo.SelectedSeats(index).TicketNo, ""))


                ' The logo is re-read from the application folder for each seat and disposed once
                ' it has been encoded.
                Dim bimg As System.Drawing.Image = System.Drawing.Image.FromFile(AppDomain.CurrentDomain.BaseDirectory + "bankmellat.png")
                Dim b64 As String = ImageHelper.ImageToBase64String(bimg, System.Drawing.Imaging.ImageFormat.Jpeg)
                bimg.Dispose()
                ' BigQRLogo must be replaced before BigQR, because BigQR is a prefix of BigQRLogo
                ' and would otherwise overwrite the start of it.
                tmp = tmp.Replace("BigQRLogo", b64)

                bimg = RStrCore.QR.GetQrCode(TInfo.SelectedSeats(index).QR, "", 3, "Selam Brirezo", 4)
                b64 = ImageHelper.ImageToBase64String(bimg, System.Drawing.Imaging.ImageFormat.Jpeg)
                bimg.Dispose()
                tmp = tmp.Replace("BigQR", b64)
                webBrowserForPrinting.DocumentText = tmp
                ' Blocks until the dispatcher reaches Background priority and runs DoEvents, which
                ' lets queued work such as the browser load proceed between seats.
                Dim ctl = Application.Current.Dispatcher.Invoke(DispatcherPriority.Background, New ThreadStart(AddressOf DoEvents))
            Next
            ' Pauses the calling thread for one second before the page switch.
            System.Threading.Thread.Sleep(1000)
            wait = WaitState.NotWaiting
            theRecipePage = New RecipePage
            theRecipePage.TrackingCode.Text = TInfo.PNR
            InfoGrid.Visibility = Windows.Visibility.Hidden
            Transitioner.ShowPage(theRecipePage)

        Catch ex As Exception
            ' Any failure, such as a missing template or image file or null seat or payment data,
            ' ends here; the page is not switched.
            MsgShow("Error Is : " + ex.Message, True, MsgBoxStyle.Exclamation, "", ErrorLogger.GetErrorLine(ex, 0, ""))
        End Try

    End Sub

    ''' <summary>
    ''' When IsMainTicket is True, prints one document for the whole booking, with the booking
    ''' TicketNo as barcode and a passenger block repeated per seat. When False, prints one document
    ''' per seat with that seat's TicketID.
    ''' </summary>
    Private Sub PrintTicketBus(TInfo As TravelModule.Travel, Optional IsMainTicket As Boolean = True)
        Try
            Dim HtmlContent As String = File.ReadAllText(AppDomain.CurrentDomain.BaseDirectory + "TicketTemplate.txt", System.Text.Encoding.Default)
            If TInfo.IssueDate Is Nothing Then
                TInfo.IssueDate = DateModule.GetFarsiDate(0).FarsiDate
            End If
            If TInfo.IssueTime Is Nothing Then TInfo.IssueTime = DateTime.Now.ToString("HH:mm")
            Dim tmp As String = HtmlContent


            ' The crop image is optional; without it the BigQRLogo token is left as it is.
            If IO.File.Exists(AppDomain.CurrentDomain.BaseDirectory + "cropTicketImage.png") Then
                Dim bimg As System.Drawing.Image = System.Drawing.Image.FromFile(AppDomain.CurrentDomain.BaseDirectory + "cropTicketImage.png")
                Dim b64 As String = ImageHelper.ImageToBase64String(bimg, System.Drawing.Imaging.ImageFormat.Jpeg)
                bimg.Dispose()
                tmp = tmp.Replace("BigQRLogo", b64)
            End If


            tmp = tmp.Replace("sdate", TInfo.IssueDate & "-" & TInfo.IssueTime)
            ' The ship type comes from the first seat, so an empty SelectedSeats throws here and
            ' goes to the handler.
            tmp = tmp.Replace("sh-type", TInfo.SelectedSeats(0).ShipTypeName)
            tmp = tmp.Replace("dest", TInfo.DestinName)

            ' The repeated passenger block runs from the footer div up to and including the
            ' closing body tag.
            Dim StartTag, EndTag As String
            StartTag = "<div class=""footer"">"
            EndTag = "</body>"

            Dim startIndex As Integer
            Dim endIndex As Integer

            ' Stopping 50 characters before the end keeps both Substring calls in range for these
            ' tag lengths. The end tag is searched for only after a start has been found, and the
            ' loop stops at the first end tag.
            For stI As Integer = 0 To HtmlContent.Length - 50
                If HtmlContent.Substring(stI, StartTag.Length) = StartTag Then
                    startIndex = stI
                End If
                If startIndex > 0 Then
                    If HtmlContent.Substring(stI, EndTag.Length) = EndTag Then
                        endIndex = stI
                        Exit For
                    End If
                End If
            Next

            ' The shared tokens above are already substituted, so both branches start from the
            ' same partly filled text.
            If IsMainTicket Then
                tmp = tmp.Replace("asas", TInfo.TicketNo)
                Dim bimg As System.Drawing.Image = GenerateBarCode39(TInfo.TicketNo, 300, 60, False)
                Dim b64 As String = ImageHelper.ImageToBase64String(bimg, System.Drawing.Imaging.ImageFormat.Jpeg)
                bimg.Dispose()
                tmp = tmp.Replace("BigQR", b64)
                webBrowserForPrinting = New System.Windows.Forms.WebBrowser
                RemoveHandler webBrowserForPrinting.DocumentCompleted, AddressOf PrintDocument
                AddHandler webBrowserForPrinting.DocumentCompleted, AddressOf PrintDocument
                webBrowserForPrinting.ScriptErrorsSuppressed = False
                tmp = tmp.Replace("XPrice", TInfo.TPrice.ToString("N0"))
                ' The length adds EndTag.Length so the block includes </body>; startIndex 1000 and
                ' endIndex 1400 give 407 characters.
                Dim peoplePart As String = HtmlContent.Substring(startIndex, endIndex - startIndex + EndTag.Length)
                Dim newPart As String = ""

                For i As Integer = 0 To TInfo.SelectedSeats.Length - 1
                    Dim tmpPart As String = peoplePart
                    tmpPart = tmpPart.Replace("PSName", System.Net.WebUtility.HtmlEncode(TInfo.SelectedSeats(i).FirstName))
                    tmpPart = tmpPart.Replace("PLName", System.Net.WebUtility.HtmlEncode(TInfo.SelectedSeats(i).LastName))
                    tmpPart = tmpPart.Replace("Fage", TInfo.SelectedSeats(i).Age)
                    ' Passengers are numbered from 1, so three seats give 1, 2 and 3.
                    tmpPart = tmpPart.Replace("Fcount", i + 1)
                    newPart += tmpPart
                Next

                ' The block is taken from the raw template but replaced in tmp. This only matches
                ' if the block holds none of the tokens substituted earlier.
                webBrowserForPrinting.DocumentText = tmp.Replace(peoplePart, newPart)
                Dim ctl = Application.Current.Dispatcher.Invoke(DispatcherPriority.Background, New ThreadStart(AddressOf DoEvents))
            Else
                ' tmp2 keeps the shared substitutions, and each seat restarts from it so the asas
                ' and BigQR tokens are present again.
                Dim tmp2 As String = tmp
                For pIndex As Integer = 0 To TInfo.SelectedSeats.Length - 1
                    tmp = tmp2
                    tmp = tmp.Replace("asas", TInfo.SelectedSeats(pIndex).TicketID)

                    ' The barcode encodes the seat's TicketID rather than the booking TicketNo.
                    Dim bimg As System.Drawing.Image = GenerateBarCode39(TInfo.SelectedSeats(pIndex).TicketID, 300, 60, False)
                    Dim b64 As String = ImageHelper.ImageToBase64String(bimg, System.Drawing.Imaging.ImageFormat.Jpeg)
                    bimg.Dispose()
                    tmp = tmp.Replace("BigQR", b64)

                    webBrowserForPrinting = New System.Windows.Forms.WebBrowser
                    RemoveHandler webBrowserForPrinting.DocumentCompleted, AddressOf PrintDocument
                    AddHandler webBrowserForPrinting.DocumentCompleted, AddressOf PrintDocument
                    webBrowserForPrinting.ScriptErrorsSuppressed = False

                    Dim peoplePart As String = HtmlContent.Substring(startIndex, endIndex - startIndex + EndTag.Length)
                    Dim newPart As String = ""
                    Dim tmpPart As String = peoplePart
                    tmpPart = tmpPart.Replace("PSName", System.Net.WebUtility.HtmlEncode(TInfo.SelectedSeats(pIndex).FirstName))
                    tmpPart = tmpPart.Replace("PLName", System.Net.WebUtility.HtmlEncode(TInfo.SelectedSeats(pIndex).LastName))
                    tmpPart = tmpPart.Replace("Fage", TInfo.SelectedSeats(pIndex).Age)
                    tmpPart = tmpPart.Replace("Fcount", pIndex + 1)
                    newPart += tmpPart

                    ' XPrice is filled last, after the block swap, with the seat cost and a fixed
                    ' currency suffix. Under comma grouping, a cost of 1500000 gives "1,500,000"
                    ' followed by the suffix.
                    webBrowserForPrinting.DocumentText = tmp.Replace(peoplePart, newPart).Replace("XPrice", TInfo.SelectedSeats(pIndex).Cost.ToString("N0") & " )ریال(")
                    Dim ctl = Application.Current.Dispatcher.Invoke(DispatcherPriority.Background, New ThreadStart(AddressOf DoEvents))
                Next

            End If
            System.Threading.Thread.Sleep(1000)
            wait = WaitState.NotWaiting
            theRecipePage = New RecipePage
            theRecipePage.TrackingCode.Text = TInfo.PNR
            Me.InfoGrid.Visibility = Windows.Visibility.Hidden
            Transitioner.ShowPage(theRecipePage)

        Catch ex As Exception
            MsgShow("Error Is : " + ex.Message, True, MsgBoxStyle.Exclamation, "", ErrorLogger.GetErrorLine(ex, 0, ""))
        End Try


    End Sub
    ''' <summary>
    ''' Builds a fixed-content document from the same template, using static images, fixed barcode
    ''' texts and a fixed tracking code; no booking data is used.
    ''' </summary>
    Private Sub PrintAgencyExpense()
        Try
            ' Detaching from the previous browser keeps it from calling PrintDocument again.
            If webBrowserForPrinting IsNot Nothing Then
                RemoveHandler webBrowserForPrinting.DocumentCompleted, AddressOf PrintDocument
            End If
            Dim HtmlContent As String = File.ReadAllText(AppDomain.CurrentDomain.BaseDirectory + "TicketTemplate.txt", System.Text.Encoding.Default)

            Dim tmp As String = HtmlContent
            webBrowserForPrinting = New System.Windows.Forms.WebBrowser
            AddHandler webBrowserForPrinting.DocumentCompleted, AddressOf PrintDocument
            webBrowserForPrinting.ScriptErrorsSuppressed = False
            ' The logo file is opened from the application folder; a missing file throws and is
            ' reported by the handler.
            Dim BImg As System.Drawing.Image = System.Drawing.Image.FromFile(AppDomain.CurrentDomain.BaseDirectory + "logo.jpg")
            Dim b64 As String = ImageHelper.ImageToBase64String(BImg, System.Drawing.Imaging.ImageFormat.Jpeg)
            BImg.Dispose()
            tmp = tmp.Replace("BigQR", b64)

            BImg = GenerateBarCode39("Selam Brirezo", 300, 60, False)
            b64 = ImageHelper.ImageToBase64String(BImg, System.Drawing.Imaging.ImageFormat.Jpeg)
            BImg.Dispose()
            tmp = tmp.Replace("Pelneriaimage", b64)

            ' The narrow width and large height give a tall barcode image for the VerticalBarcode
            ' token.
            BImg = GenerateBarCode39("0000000000", 60, 500, True)
            b64 = ImageHelper.ImageToBase64String(BImg, System.Drawing.Imaging.ImageFormat.Jpeg)
            BImg.Dispose()
            tmp = tmp.Replace("VerticalBarcode", b64)

            BImg = System.Drawing.Image.FromFile(AppDomain.CurrentDomain.BaseDirectory + "Pelneriaers.png")
            ' This image is encoded as PNG, while the others are encoded as JPEG.
            b64 = ImageHelper.ImageToBase64String(BImg, System.Drawing.Imaging.ImageFormat.Png)
            BImg.Dispose()
            tmp = tmp.Replace("QRQR", b64)


            ' Unlike the ticket routines, there is no DoEvents call or pause, so the page switches
            ' while the document may still be loading.
            webBrowserForPrinting.DocumentText = tmp
            wait = WaitState.NotWaiting
            theRecipePage = New RecipePage
            ' The tracking code shown is a fixed value, not a booking PNR.
            theRecipePage.TrackingCode.Text = "5687952322"
            Me.InfoGrid.Visibility = Windows.Visibility.Hidden
            Transitioner.ShowPage(theRecipePage)


        Catch ex As Exception
            MsgShow("Error Is: " + ex.Message, True, MsgBoxStyle.Exclamation, "", ErrorLogger.GetErrorLine(ex, 0, ""))
        End Try

    End Sub
End Class

End Namespace
