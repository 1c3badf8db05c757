' Wraps three calls to a payment web service: a bill lookup by mobile number, a payment
' confirmation by mobile, amount and period, and a confirmation by bill and payment IDs. Each
' method sleeps for Delay, opens a fresh client, closes it in Finally, copies the reply into its
' own copy of Service, and raises a shared event with that copy. No exception escapes these
' methods; failures become text in Error. Both confirmations read RRN and TerminalID from
' SamanData, so those must be set before calling.
Namespace Brirezo
Public Class TeleKishModule

    Public Enum ServiceType
        PayBillbyMobile
        PayBillbyID
        Charge
    End Enum

    ''' <summary>
    ''' Service is a structure passed ByVal, so each method changes only its own copy. Callers see
    ''' the results only through the raised event or through ConfirmPaybill's return value.
    ''' </summary>
    Public Structure Service
        Dim Type As ServiceType
        Dim Mobile As Long
        Dim PayID As Long
        Dim BillID As Long
        Dim MidMode As Boolean
        Dim Amount As Integer
        Dim Period As Integer
        Dim [Error] As String
        Dim Access As Boolean
        Dim Status As Boolean
        Dim SamanData As POS.POS.POSResponseData
    End Structure

    Public Shared Event BillDataRecieved(_Service As Service)
    Public Shared Event PayBillConfirmed(_Service As Service)
    Public Shared Event PayBillbyIDConfirmed(_Service As Service)

    Private Shared Delay As Integer = 100

    ''' <summary>
    ''' A faulted channel cannot close cleanly, so it is aborted. If Close itself throws, Abort
    ''' still releases the channel.
    ''' </summary>
    Private Shared Sub CloseClient(client As System.ServiceModel.ICommunicationObject)
        Try
            If client.State = System.ServiceModel.CommunicationState.Faulted Then
                client.Abort()
            Else
                client.Close()
            End If
        Catch
            client.Abort()
        End Try
    End Sub

    Public Shared Sub bill(_Service As Service)

        ' Blocks the calling thread for Delay milliseconds, which is 100 here, before every
        ' request.
        Threading.Thread.Sleep(Delay)

        Try

            Dim client As New TeleKish.telekishPaymentServicePortTypeClient

            Dim bill As New TeleKish.billInfo


            Try
                bill = client.bill(Token.Telekish, _Service.Mobile, False) ' Send Request
            Catch ex As Exception
                ' Any failure of the call, not only a timeout, is reported as the TimeOut message.
                ' The outer Catch stores it in Error.
                Throw New Exception(Lang.TimeOut)
            Finally
                CloseClient(client)
            End Try

            ' On success Error keeps whatever value the caller passed in.
            If bill Is Nothing Then
                _Service.Error = Lang.Invalid_Response
            Else
                _Service.Access = bill.access
                _Service.Status = bill.status
                _Service.Mobile = bill.subscriber
                _Service.Amount = bill.amount
                _Service.BillID = bill.billId
                _Service.PayID = bill.paymentId
                _Service.Period = bill.period
            End If

        Catch ex As Exception
            _Service.Error = ex.Message
        End Try

        ' Raised on every path, including failures, so handlers must check Error.
        RaiseEvent BillDataRecieved(_Service)

    End Sub

    ''' <summary>
    ''' With no As clause the function returns Object, which here is the boxed updated copy.
    ''' </summary>
    Public Shared Function ConfirmPaybill(_Service As Service)

        Threading.Thread.Sleep(Delay)

        Try
            Dim client As New TeleKish.telekishPaymentServicePortTypeClient

            Dim bill As New TeleKish.billConfirm

            Try
                bill = client.confirm(Token.Telekish, _Service.Mobile, _Service.Amount, _Service.Period, _Service.SamanData.RRN, _Service.SamanData.TerminalID)
            Catch ex As Exception
                Throw New Exception(Lang.TimeOut)
            Finally
                CloseClient(client)
            End Try

            If bill Is Nothing Then
                _Service.Error = Lang.Invalid_Response
            Else
                _Service.Access = bill.access
                _Service.Status = bill.status
                _Service.Mobile = bill.subscriber
                _Service.Amount = bill.amount
            End If
        Catch ex As Exception
            _Service.Error = ex.Message
        End Try

        ' Like the other events, this is raised whether or not the confirmation succeeded.
        RaiseEvent PayBillConfirmed(_Service)

        Return _Service

    End Function

    Public Shared Sub ConfirmPayBillbyID(_Service As Service)

        Threading.Thread.Sleep(Delay)

        Try

            Dim client As New TeleKish.telekishPaymentServicePortTypeClient

            Dim bill As New TeleKish.billConfirm

            Try
                bill = client.billConfirm(Token.Telekish, _Service.BillID, _Service.PayID, _Service.SamanData.RRN, _Service.SamanData.TerminalID)
            Catch ex As Exception
                Throw New Exception(Lang.TimeOut)
            Finally
                CloseClient(client)
            End Try

            If bill Is Nothing Then
                _Service.Error = Lang.Invalid_Response
            Else
                _Service.Access = bill.access
                _Service.Status = bill.status
                _Service.Mobile = bill.subscriber
                _Service.Amount = bill.amount
            End If

        Catch ex As Exception
            _Service.Error = ex.Message
        End Try

        ' The updated copy leaves this method only through this event.
        RaiseEvent PayBillbyIDConfirmed(_Service)

    End Sub

End Class

End Namespace
