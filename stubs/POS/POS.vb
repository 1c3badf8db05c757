' STAND-IN for the card POS terminal (Brirezo.POS), a bank device reached over a serial line or the
' network. A device is not rebuilt: this class opens no port and talks to no bank. It declines every
' payment (unpaid) unless a test's own call sets Approve; the result arrives on a background thread,
' as from a device. Members are those the kiosk calls (PayBillPage and the modules).

Namespace Brirezo.POS

    Public Class POS

        ''' <summary>Only a test's own call sets this; the terminal then approves the payments it is sent.</summary>
        Public Shared Approve As Boolean

        ''' <summary>The terminal's number and the masked number of the card it reads, as its answers give them
        ''' (appSettings "POS.Terminal" and "POS.Card").</summary>
        Public Shared Terminal As String = SettingReader.Read("POS.Terminal", "21004417")
        Public Shared Card As String = SettingReader.Read("POS.Card", "603799******1234")

        Public Class POSResponseData
            Public AffectedAmount As Long
            Public Amount As Long
            Public CardNumber As String
            Public CardNumberFull As String
            Public [Date] As String
            Public Date_Fa As String
            Public DateAndTime As String
            Public ResponseCode As Integer
            Public ResponseEn As String
            Public ResponseFa As String
            Public RRN As String
            Public SNumber As String
            Public Successful As Boolean
            Public TerminalID As String
            Public Time As String
            Public TraceNumber As String
        End Class

        ''' <summary>The per-bank state the page reads: WaitVal is True while the terminal waits for the card.</summary>
        Public Class BankTerminal
            Public WaitVal As Boolean
        End Class

        Public theSamanPOS As New BankTerminal
        Public theMellatPOS As New BankTerminal
        Public theNovinPOS As New BankTerminal

        Public Event OnDone(ByVal POSResponse As POSResponseData)
        Public Event WaiteforAck(ByVal POSResponse As POSResponseData)

        ''' <summary>True once OnDone is raised for the payment in progress.</summary>
        Public Raised As Boolean
        ''' <summary>Payments sent to this terminal.</summary>
        Public Count As Integer

        Private ReadOnly _WaitForAck As Boolean
        Private _Amount As Long
        Private Shared _Serial As Integer

        Public Sub New(kind As String, address As String, port As String, bankType As String, extra As String,
                       waitForAck As Boolean, flag As Boolean, payInfo As String, inquiryCode As String,
                       Optional p10 As String = Nothing, Optional p11 As String = Nothing, Optional p12 As String = Nothing)
            _WaitForAck = waitForAck
        End Sub

        Public Sub btbDoSyncPayment_Click(amounts As Long(), invoiceNums As String(), titles As String(), s As String,
                                          ibans As String(), purchaseIds As String())
            Count += 1
            Raised = False
            _Amount = If(amounts Is Nothing, 0, amounts.Sum())
            SetWaiting(True)
            Dim approved As Boolean = Approve
            Dim t As New Thread(Sub() Finish(approved, Nothing))
            t.IsBackground = True
            t.Start()
        End Sub

        Public Sub Port_Dispose()
            SetWaiting(False)
        End Sub

        ''' <summary>Cancels the payment in progress; OnDone reports it declined with the reason given.</summary>
        Public Sub PortClose(reason As String)
            SetWaiting(False)
            Finish(False, reason)
        End Sub

        Private Sub SetWaiting(value As Boolean)
            theSamanPOS.WaitVal = value
            theMellatPOS.WaitVal = value
            theNovinPOS.WaitVal = value
        End Sub

        Private Sub Finish(approved As Boolean, reason As String)
            Dim r As New POSResponseData
            SyncLock Me
                If Raised Then Return
                Raised = True
                r.Amount = _Amount
                r.AffectedAmount = If(approved, _Amount, 0)
                r.TerminalID = Terminal
                r.Successful = approved
                r.ResponseCode = If(approved, 0, -1)
                r.ResponseEn = If(approved, "", If(reason, "Declined"))
                r.ResponseFa = r.ResponseEn
                Dim now As Date = Date.Now
                r.Date = now.ToString("yyyyMMdd")
                r.Time = now.ToString("HHmmss")
                ' Date_Fa as yyyyMMdd (GardaBex reads its first 8 characters as a number), DateAndTime with "/" and seconds.
                r.Date_Fa = ToPersian(now).Replace("/", "")
                r.DateAndTime = ToPersian(now) & " " & now.ToString("HH:mm:ss")
                If approved Then
                    _Serial += 1
                    r.TraceNumber = _Serial.ToString("000000")
                    r.RRN = now.ToString("yyMMdd") & r.TraceNumber
                    r.SNumber = r.TraceNumber
                    r.CardNumber = Card
                End If
            End SyncLock
            SetWaiting(False)
            If approved AndAlso _WaitForAck Then RaiseEvent WaiteforAck(r)
            RaiseEvent OnDone(r)
        End Sub

        Private Shared Function ToPersian(d As Date) As String
            Dim pc As New Globalization.PersianCalendar
            Return String.Format("{0:0000}/{1:00}/{2:00}", pc.GetYear(d), pc.GetMonth(d), pc.GetDayOfMonth(d))
        End Function

    End Class

End Namespace
