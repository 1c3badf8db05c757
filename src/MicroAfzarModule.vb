' Looks up a reception's billing rows by barcode through a stored procedure and folds them into
' one MelriLioModule.Patient. Later, it records a card payment for that patient through two stored
' procedures and a service-code query. GetDetailsForPay sums per-row amounts, joins descriptive
' text and groups the Medical, Drug and Mat prices into payment slots keyed by account and
' purchase ID. SavePayResultByBarcode reads those reception fields back, together with
' PaymentData. Both methods build the connection string from DataBaseConfig on every call, append
' a trace to DataBaseLog.txt in the application base directory, and report through the shared
' events, which fire on success and on error alike.
Imports System.IO
Imports System.Data.SqlClient

Namespace Brirezo
Public Class MicroAfzarModule
    ''' <summary>
    ''' Raised once at the end of every GetDetailsForPay call, including failed ones, so handlers
    ''' must check Patient.Error rather than assume data was found.
    ''' </summary>
    Public Shared Event PatientDataRecieved(ByVal Patient As MelriLioModule.Patient)
    ''' <summary>
    ''' Raised once at the end of every SavePayResultByBarcode call, after all three database steps
    ''' or after the first one that threw; handlers must inspect Error.
    ''' </summary>
    Public Shared Event PatientPaymentDataSend(ByVal Patient As MelriLioModule.Patient)
    ''' <summary>
    ''' Fixed message stored in Patient.Error when opening a connection fails or an exception
    ''' message mentions a timeout or a refused connection.
    ''' </summary>
    Private Const nodbconnectError As String = "عدم ارتباط با پایگاه داده"
    ''' <summary>
    ''' Fills a fresh Patient from every row that the reception lookup returns and then raises
    ''' PatientDataRecieved with it. It returns True once its own catch has run, so the result
    ''' travels only through the event. The local variable step1 holds the last stage reached and is
    ''' shown if an unexpected exception occurs.
    ''' </summary>
    Public Function GetDetailsForPay(ByVal Barcode As String)
        Dim step1 As Integer
        ' Every total starts at zero and every list starts empty, because the row loop only adds
        ' with += and Add. ReceptionCode is preset to the barcode so it still holds the input when
        ' no row comes back.
        Dim Patient = New MelriLioModule.Patient
        Dim myBulder As String = ""

        Try
            With Patient
                .ReceptionCode = Barcode
                .Amount = 0
                .ENDRate = 0
                .FreeRate = 0
                .PaymentRate = 0
                .PatientRate = 0
                .DiscountRate = 0
                .InsuranceRate = 0
                .SubsidyRate = 0
                .InsuranceSupplementaryRate = 0
                .ServiceDescription = ""
                .PosAccountNos = New List(Of String)()
                .ENDRates = New List(Of Long)()
                .PatientRates = New List(Of Long)()
                .FreeRates = New List(Of Long)()
                .InsuranceRates = New List(Of Long)()
                .InsuranceSupplementaryRates = New List(Of Long)()
                .DiscountRates = New List(Of Long)()
                .SubsidyRates = New List(Of Long)()
                .ReceptionCodes = New List(Of String)()
                .PurchaseIDs = New List(Of String)()
            End With

            Dim myDataTable As New DataTable

            ' The server, database name and credentials are read from DataBaseConfig at call time,
            ' so changes there take effect on the next lookup.
            Dim ConnectionString As String = "Data Source=" & DataBaseConfig.SourceServer & "; Initial Catalog=" & DataBaseConfig.DbName & "; uid=" & DataBaseConfig.DbUserName & "; pwd=" & DataBaseConfig.DbPassword & ""
            Using connection As New SqlConnection(ConnectionString)
                Dim myCommand As New SqlCommand()
                myCommand.Connection = connection
                myCommand.CommandType = CommandType.StoredProcedure
                Dim myDataAdapter As New SqlDataAdapter(myCommand)
                ' A failed Open only records the error and does not leave the block.
                ' SqlDataAdapter.Fill opens a closed connection itself, so a second attempt
                ' happens there, and if it throws, the outer catch replaces this Error.
                Try
                    connection.Open()
                Catch ex As Exception
                    Patient.Error = nodbconnectError
                End Try
                ' First and last name are sent as SQL NULL, so the procedure is driven by
                ' @ReceptionCode alone, together with @Count and @PromptMode fixed at zero.
                myCommand.Parameters.Clear()
                Dim Param4 = myCommand.Parameters.Add("@FirstName", SqlDbType.VarChar)
                myCommand.Parameters("@FirstName").Value = DBNull.Value

                Dim Param5 = myCommand.Parameters.Add("@LastName", SqlDbType.VarChar)
                myCommand.Parameters("@LastName").Value = DBNull.Value

                myCommand.Parameters.Add("@ReceptionCode", SqlDbType.VarChar)
                myCommand.Parameters("@ReceptionCode").Value = Barcode

                Dim Param2 = myCommand.Parameters.Add("@Count", SqlDbType.BigInt)
                myCommand.Parameters("@Count").Value = 0

                Dim Param3 = myCommand.Parameters.Add("@PromptMode", SqlDbType.Bit)
                myCommand.Parameters("@PromptMode").Value = 0


                ' Twenty seconds; a timeout surfaces as an exception that the outer catch maps to
                ' the connection message when its text contains "Timeout".
                myCommand.CommandTimeout = 20

                myCommand.CommandText = "[Insurance].[Ins_p_GetPatientWithID]"

                Dim rowsAffected As Integer = myDataAdapter.Fill(myDataTable)
                connection.Close()
            End Using
            ' Starts empty so the Doctor, Doctor2 and Doctor3 branches below can append with a
            ' trailing dash across all rows.
            Patient.Doctor = ""
            If myDataTable IsNot Nothing AndAlso myDataTable.Rows.Count > 0 Then
                ' Each row is read column by column. Scalar fields keep the value of the last row
                ' that had them, amounts are summed and listed, and text fields are joined.
                ' Nothing is grouped until every row is done.
                For i As Integer = 0 To myDataTable.Rows.Count - 1
                    ' Reset per row so that, if an exception occurs, the shown value tells whether
                    ' the failure happened in a specific column branch or before any branch ran
                    ' for that row.
                    step1 = 1000
                    For Each col As DataColumn In myDataTable.Columns

                        ' Null cells are skipped entirely, so they neither overwrite a scalar nor
                        ' add a list entry. With three rows where one DiscountAmount is null,
                        ' DiscountRates ends with two entries, so list lengths can differ from the
                        ' row count.
                        If (col.ColumnName Is DBNull.Value OrElse col.ColumnName Is Nothing) OrElse myDataTable.Rows(i).Item(col.ColumnName) Is Nothing OrElse myDataTable.Rows(i).Item(col.ColumnName) Is DBNull.Value Then Continue For

                        ' Accumulates "column : value," lines for every non-null cell of every
                        ' row; this text goes to the log file and into the error text if an
                        ' exception occurs.
                        myBulder = myBulder & col.ColumnName & " : " & If(myDataTable.Rows(i).Item(col.ColumnName) Is DBNull.Value, "NULL", myDataTable.Rows(i).Item(col.ColumnName)) & "," & ControlChars.NewLine
                        ' The row's reception code overwrites the barcode preset, so the last row
                        ' wins, while ReceptionCodes keeps one entry per row that had a code.
                        If col.ColumnName = "ReceptionCode" Then
                            step1 = 1001
                            Patient.ReceptionCode = myDataTable.Rows(i).Item(col.ColumnName)
                            Patient.ReceptionCodes.Add(myDataTable.Rows(i).Item(col.ColumnName))
                        ElseIf col.ColumnName = "PatientCode" Then
                            step1 = 1002
                            Patient.PatientCode = myDataTable.Rows(i).Item(col.ColumnName)
                        ElseIf col.ColumnName = "FirstName" Then
                            step1 = 1003
                            Patient.FirstName = myDataTable.Rows(i).Item(col.ColumnName)
                        ElseIf col.ColumnName = "LastName" Then
                            step1 = 1003
                            Patient.LastName = myDataTable.Rows(i).Item(col.ColumnName)
                        ElseIf col.ColumnName = "TotalAmount" Then
                            step1 = 1004
                            If (myDataTable.Rows(i).Item(col.ColumnName).ToString = "NULL") Then myDataTable.Rows(i).Item(col.ColumnName) = 0
                            ' Summed across rows and also listed per row: rows with 1000 and 2500
                            ' give InsuranceRate 3500 and InsuranceRates [1000, 2500]. The
                            ' supplementary, discount, patient and free amounts below follow the
                            ' same pattern.
                            Patient.InsuranceRate += myDataTable.Rows(i).Item(col.ColumnName)
                            Patient.InsuranceRates.Add(myDataTable.Rows(i).Item(col.ColumnName))
                        ElseIf col.ColumnName = "InsuranceExtraAmount" Then
                            step1 = 1005
                            If (myDataTable.Rows(i).Item(col.ColumnName).ToString = "NULL") Then myDataTable.Rows(i).Item(col.ColumnName) = 0
                            Patient.InsuranceSupplementaryRate += myDataTable.Rows(i).Item(col.ColumnName)
                            Patient.InsuranceSupplementaryRates.Add(myDataTable.Rows(i).Item(col.ColumnName))
                        ElseIf col.ColumnName = "DiscountAmount" Then
                            step1 = 1006
                            If (myDataTable.Rows(i).Item(col.ColumnName).ToString = "NULL") Then myDataTable.Rows(i).Item(col.ColumnName) = 0
                            Patient.DiscountRate += myDataTable.Rows(i).Item(col.ColumnName)
                            Patient.DiscountRates.Add(myDataTable.Rows(i).Item(col.ColumnName))
                        ElseIf col.ColumnName = "PatientAmount" Then
                            step1 = 1007
                            If (myDataTable.Rows(i).Item(col.ColumnName).ToString = "NULL") Then myDataTable.Rows(i).Item(col.ColumnName) = 0
                            Patient.PatientRate += myDataTable.Rows(i).Item(col.ColumnName)
                            Patient.PatientRates.Add(myDataTable.Rows(i).Item(col.ColumnName))
                        ElseIf col.ColumnName = "" Then
                            step1 = 1008
                            If (myDataTable.Rows(i).Item(col.ColumnName).ToString = "NULL") Then myDataTable.Rows(i).Item(col.ColumnName) = 0
                            Patient.PaymentRate += myDataTable.Rows(i).Item(col.ColumnName)
                        ElseIf col.ColumnName = "InsurancePartPaymentAmount" Then
                            step1 = 1009
                            If (myDataTable.Rows(i).Item(col.ColumnName).ToString = "NULL") Then myDataTable.Rows(i).Item(col.ColumnName) = 0
                            ' Summed without a per-row list. This total later becomes
                            ' Patient.Amount, is sent as @ENDAmount when saving, and decides the
                            ' not-found error when it stays zero.
                            Patient.ENDRate += myDataTable.Rows(i).Item(col.ColumnName)
                        ElseIf col.ColumnName = "FixedOldFreeAmount" Then
                            step1 = 1010
                            If (myDataTable.Rows(i).Item(col.ColumnName).ToString = "NULL") Then myDataTable.Rows(i).Item(col.ColumnName) = 0
                            Patient.FreeRate += myDataTable.Rows(i).Item(col.ColumnName)
                            Patient.FreeRates.Add(myDataTable.Rows(i).Item(col.ColumnName))
                        ElseIf col.ColumnName = "ReceptionDate" Then
                            step1 = 1011
                            Patient.ReceptionDate = myDataTable.Rows(i).Item(col.ColumnName)
                        ElseIf col.ColumnName = "ParaclinicCode" Then
                            step1 = 1012
                            Patient.ParaclinicCode = myDataTable.Rows(i).Item(col.ColumnName)
                        ElseIf col.ColumnName = "ParaclinicName" Then
                            step1 = 1013
                            Patient.ParaclinicName = myDataTable.Rows(i).Item(col.ColumnName)
                            ' ParaclinicName keeps only the last row's value, while
                            ' ServiceDescription collects every row's name, each followed by a
                            ' dash: rows "A" and "B" give "A-B-".
                            Patient.ServiceDescription = Patient.ServiceDescription & myDataTable.Rows(i).Item(col.ColumnName) & "-"
                        ElseIf col.ColumnName = "Doctor" Then
                            step1 = 1015
                            ' The three doctor columns of every row are appended in column order
                            ' with a dash after each, so two rows with one doctor each give
                            ' "X-Y-".
                            Patient.Doctor = Patient.Doctor & myDataTable.Rows(i).Item(col.ColumnName) & "-"
                        ElseIf col.ColumnName = "Doctor2" Then
                            step1 = 1016
                            Patient.Doctor = Patient.Doctor & myDataTable.Rows(i).Item(col.ColumnName) & "-"
                        ElseIf col.ColumnName = "Doctor3" Then
                            step1 = 1017
                            Patient.Doctor = Patient.Doctor & myDataTable.Rows(i).Item(col.ColumnName) & "-"
                        ElseIf col.ColumnName = "MedicalPrice" Then
                            step1 = 1018
                            ' Medical, drug and mat prices, the IDs and the IBANs are overwritten,
                            ' not summed, so the grouping below sees only the last non-null value
                            ' of each.
                            Patient.MedicalPrice = myDataTable.Rows(i).Item(col.ColumnName)
                        ElseIf col.ColumnName = "DrugPrice" Then
                            step1 = 1019
                            Patient.DrugPrice = myDataTable.Rows(i).Item(col.ColumnName)
                        ElseIf col.ColumnName = "MatPrice" Then
                            step1 = 1020
                            Patient.MatPrice = myDataTable.Rows(i).Item(col.ColumnName)
                        ElseIf col.ColumnName = "ID1" Then
                            step1 = 1021
                            Patient.ID1 = myDataTable.Rows(i).Item(col.ColumnName)
                        ElseIf col.ColumnName = "ID2" Then
                            step1 = 1022
                            Patient.ID2 = myDataTable.Rows(i).Item(col.ColumnName)
                        ElseIf col.ColumnName = "ID3" Then
                            step1 = 1023
                            Patient.ID3 = myDataTable.Rows(i).Item(col.ColumnName)
                        ElseIf col.ColumnName = "IBAN1" Then
                            step1 = 1024
                            Patient.IBAN1 = myDataTable.Rows(i).Item(col.ColumnName)
                        ElseIf col.ColumnName = "IBAN2" Then
                            step1 = 1025
                            Patient.IBAN2 = myDataTable.Rows(i).Item(col.ColumnName)
                        ElseIf col.ColumnName = "IBAN3" Then
                            step1 = 1026
                            Patient.IBAN3 = myDataTable.Rows(i).Item(col.ColumnName)
                        ElseIf col.ColumnName = "MelliCode" Then
                            Patient.MelliCode = myDataTable.Rows(i).Item(col.ColumnName)
                        ElseIf col.ColumnName = "CashDescription" Then
                            Patient.CashDescription = myDataTable.Rows(i).Item(col.ColumnName)
                        End If
                    Next
                Next
                step1 = 1026
                ' Builds parallel lists in which index k of ENDRates, PurchaseIDs and
                ' PosAccountNos describes one payment slot. With MedicalPrice 500, DrugPrice 300
                ' and MatPrice 200, where IBAN1 and IBAN2 match and ID1 and ID2 match but IBAN3
                ' differs, the result is ENDRates [800, 200] with slots (ID1, IBAN1) and (ID3,
                ' IBAN3).
                If (Patient.MedicalPrice > 0) Then
                    Patient.ENDRates.Add(Patient.MedicalPrice)
                    Patient.PurchaseIDs.Add(Patient.ID1)
                    Patient.PosAccountNos.Add(Patient.IBAN1)
                End If
                step1 = 1027
                If (Patient.DrugPrice > 0) Then
                    ' Drug is merged into slot 0 only when slot 0 exists, which here means the
                    ' medical price created it, and both account and purchase ID match. Otherwise
                    ' it gets its own slot, which is slot 0 when MedicalPrice was zero.
                    If (Patient.IBAN1 = Patient.IBAN2 AndAlso Patient.ID1 = Patient.ID2 AndAlso Patient.ENDRates.Count > 0) Then
                        Patient.ENDRates(0) = Patient.ENDRates(0) + Patient.DrugPrice
                    Else
                        Patient.ENDRates.Add(Patient.DrugPrice)
                        Patient.PurchaseIDs.Add(Patient.ID2)
                        Patient.PosAccountNos.Add(Patient.IBAN2)
                    End If
                End If
                step1 = 1028
                If (Patient.MatPrice > 0) Then
                    ' Mat is compared against the stored slot 0 and then slot 1, whichever price
                    ' created them. It is merged into the first slot whose account and purchase ID
                    ' both match, and otherwise appended as a new slot, giving at most three
                    ' slots.
                    If (Patient.ENDRates.Count > 0 AndAlso (Patient.PosAccountNos(0) = Patient.IBAN3 AndAlso Patient.PurchaseIDs(0) = Patient.ID3)) Then
                        Patient.ENDRates(0) = Patient.ENDRates(0) + Patient.MatPrice
                    ElseIf (Patient.ENDRates.Count > 1 AndAlso (Patient.PosAccountNos(1) = Patient.IBAN3 AndAlso Patient.PurchaseIDs(1) = Patient.ID3)) Then
                        Patient.ENDRates(1) = Patient.ENDRates(1) + Patient.MatPrice
                    Else
                        Patient.ENDRates.Add(Patient.MatPrice)
                        Patient.PurchaseIDs.Add(Patient.ID3)
                        Patient.PosAccountNos.Add(Patient.IBAN3)
                    End If
                End If
                step1 = 1029
            End If

            ' Appends the collected row text to the shared log, creating the file first if it is
            ' absent; any failure here is swallowed so logging cannot change the lookup result.
            Try
                Dim DataBaseLogFile As FileStream
                Dim sw As StreamWriter
                If (Not IO.File.Exists(AppDomain.CurrentDomain.BaseDirectory & "DataBaseLog.txt")) Then
                    DataBaseLogFile = New FileStream(AppDomain.CurrentDomain.BaseDirectory & "DataBaseLog.txt", FileMode.Create)
                    sw = New StreamWriter(DataBaseLogFile)
                Else
                    DataBaseLogFile = New FileStream(AppDomain.CurrentDomain.BaseDirectory & "DataBaseLog.txt", FileMode.Append)
                    sw = New StreamWriter(DataBaseLogFile)
                End If
                sw.WriteLine("Returned Data:" & myBulder)
                sw.Flush()
                sw.Close()
                DataBaseLogFile.Close()
            Catch ex As Exception

            End Try
            ' Amount mirrors the summed InsurancePartPaymentAmount, not the ENDRates slots, so the
            ' two can disagree when the price columns differ from that sum.
            Patient.Amount = Patient.ENDRate
            ' Zero covers both "no rows returned" and "rows whose part-payment amounts add up to
            ' zero"; either way the fixed not-found message is set while the other fields keep
            ' what was read.
            If (Patient.ENDRate = 0) Then
                Patient.Error = "اطلاعات یافت نشد"
            End If
        Catch ex As Exception
            ' Connection problems are recognised only by message text. Any other exception shows
            ' the stage marker in a message box and stores an error that combines GetErrorMessage,
            ' the row dump collected so far and the raw message.
            If (ex.Message.Contains("Timeout") Or ex.Message.Contains("target machine actively refused")) Then
                Patient.Error = nodbconnectError
            Else
                MsgBox(step1)
                Patient.Error = GetErrorMessage(ex, 0, "") & "," & ControlChars.NewLine & myBulder & "," & ControlChars.NewLine & ex.Message
            End If

        End Try

        ' Runs after both success and handled failure, so subscribers always receive the Patient,
        ' possibly partially filled.
        RaiseEvent PatientDataRecieved(Patient)
        Return True
    End Function
    Public Function SavePayResultByBarcode(ByVal thePatient As MelriLioModule.Patient)
        Dim myBulder As String = ""
        Dim myBulder2 As String = ""

        Try
            ' Reads PaymentData immediately, so a Patient without PaymentData fails here and ends
            ' in the outer catch before any database call.
            myBulder = "PatientCode: " & thePatient.PatientCode & "," &
            "ReceptionDate: " & thePatient.ReceptionDate & "," &
            "DateAndTime: " & thePatient.PaymentData.DateAndTime & "," &
            "RRN: " & thePatient.PaymentData.RRN & "," &
            "TraceNumber: " & thePatient.PaymentData.TraceNumber & "," &
            "SNumber: " & thePatient.PaymentData.SNumber & "," &
            "TerminalID: " & thePatient.PaymentData.TerminalID & ","
            ' Unlike the lookup, a log failure here is shown to the user, and processing then
            ' continues with the database steps.
            Try
                Dim DataBaseLogFile As FileStream
                Dim sw As StreamWriter
                If (Not IO.File.Exists(AppDomain.CurrentDomain.BaseDirectory & "DataBaseLog.txt")) Then
                    DataBaseLogFile = New FileStream(AppDomain.CurrentDomain.BaseDirectory & "DataBaseLog.txt", FileMode.Create)
                    sw = New StreamWriter(DataBaseLogFile)
                Else
                    DataBaseLogFile = New FileStream(AppDomain.CurrentDomain.BaseDirectory & "DataBaseLog.txt", FileMode.Append)
                    sw = New StreamWriter(DataBaseLogFile)
                End If
                sw.WriteLine("Insurance.Ins_p_InsertENDPOS" & myBulder)
                sw.Flush()
                sw.Close()
                DataBaseLogFile.Close()
            Catch ex As Exception
                MainWindow.MsgShow("Error Deleting Database Log, " & ex.Message & ", " & myBulder, False, MsgBoxStyle.Exclamation, "", 0)
            End Try

            ' Takes the first address in the DNS entry for this machine's host name; on a machine
            ' with several adapters, this is whatever the resolver lists first.
            Dim DeviceIP As String = System.Net.Dns.GetHostByName(System.Net.Dns.GetHostName).AddressList(0).ToString
            Dim myDataTable As New DataTable
            Dim ConnectionString As String = "Data Source=" & DataBaseConfig.SourceServer & "; Initial Catalog=" & DataBaseConfig.DbName & "; uid=" & DataBaseConfig.DbUserName & "; pwd=" & DataBaseConfig.DbPassword & ""
            Using connection As New SqlConnection(ConnectionString)
                Dim myCommand As New SqlCommand()
                myCommand.Connection = connection
                myCommand.CommandType = CommandType.StoredProcedure

                Dim myDataAdapter As New SqlDataAdapter(myCommand)
                ' As in the lookup, a failed Open only sets Error. ExecuteNonQuery below requires
                ' an open connection, so it then throws, and the outer catch overwrites this
                ' Error.
                Try
                    connection.Open()
                Catch ex As Exception
                    thePatient.Error = nodbconnectError
                End Try
                myCommand.Parameters.Clear()
                Dim Param1 = myCommand.Parameters.Add("@PatientCode", SqlDbType.VarChar)
                myCommand.Parameters("@PatientCode").Value = thePatient.PatientCode

                Dim Param2 = myCommand.Parameters.Add("@ReceptionDate", SqlDbType.VarChar)
                myCommand.Parameters("@ReceptionDate").Value = thePatient.ReceptionDate

                myCommand.Parameters.Add("@RequesterSystemIP", SqlDbType.VarChar)
                myCommand.Parameters("@RequesterSystemIP").Value = DeviceIP

                Dim Param5 = myCommand.Parameters.Add("@PromptMode", SqlDbType.VarChar)
                myCommand.Parameters("@PromptMode").Value = DBNull.Value

                myCommand.Parameters.Add("@Region", SqlDbType.VarChar)
                myCommand.Parameters("@Region").Value = DBNull.Value

                Dim Param16 = myCommand.Parameters.Add("@LangID", SqlDbType.VarChar)
                myCommand.Parameters("@LangID").Value = DBNull.Value

                Dim Param17 = myCommand.Parameters.Add("@BarcodeReader", SqlDbType.VarChar)
                myCommand.Parameters("@BarcodeReader").Value = DBNull.Value

                Dim parameter As SqlParameter = myCommand.Parameters.Add("@TransactionType", SqlDbType.SmallInt)
                myCommand.Parameters("@TransactionType").Value = DBNull.Value

                Dim Param6 = myCommand.Parameters.Add("@Barcode", SqlDbType.VarChar)
                myCommand.Parameters("@Barcode").Value = DBNull.Value

                Dim Param7 = myCommand.Parameters.Add("@LastName", SqlDbType.VarChar)
                myCommand.Parameters("@LastName").Value = thePatient.LastName

                myCommand.Parameters.Add("@FirstName", SqlDbType.VarChar)
                myCommand.Parameters("@FirstName").Value = thePatient.FirstName

                Dim Param9 = myCommand.Parameters.Add("@ParaclinicCode", SqlDbType.Int)
                ' Sends SQL NULL when the code is missing or consists only of dashes, so "--"
                ' becomes NULL. Any other string, such as "12", is passed as it stands for the Int
                ' parameter.
                myCommand.Parameters("@ParaclinicCode").Value = If(thePatient.ParaclinicCode IsNot Nothing AndAlso thePatient.ParaclinicCode.Replace("-", "") <> "", thePatient.ParaclinicCode, DBNull.Value)

                Dim Param10 = myCommand.Parameters.Add("@ENDAmount", SqlDbType.Int)
                myCommand.Parameters("@ENDAmount").Value = thePatient.ENDRate

                Dim Param11 = myCommand.Parameters.Add("@ENDAuthorizeNo", SqlDbType.VarChar)
                myCommand.Parameters("@ENDAuthorizeNo").Value = DBNull.Value

                ' ReceptionCode is sent as BigInt here and in the second procedure, while the
                ' lookup sent the barcode as VarChar, so the value must be numeric text.
                Dim Param12 = myCommand.Parameters.Add("@ReceptionCode", SqlDbType.BigInt)
                myCommand.Parameters("@ReceptionCode").Value = thePatient.ReceptionCode

                Dim TraceNumber = myCommand.Parameters.Add("@TraceNumber", SqlDbType.VarChar)
                myCommand.Parameters("@TraceNumber").Value = thePatient.PaymentData.TraceNumber

                myCommand.Parameters.Add("@TerminalID", SqlDbType.VarChar)
                myCommand.Parameters("@TerminalID").Value = thePatient.PaymentData.TerminalID

                Dim Param13 = myCommand.Parameters.Add("@SNumber", SqlDbType.VarChar)
                myCommand.Parameters("@SNumber").Value = thePatient.PaymentData.SNumber

                Dim Param14 = myCommand.Parameters.Add("@CardNumber", SqlDbType.VarChar)
                myCommand.Parameters("@CardNumber").Value = thePatient.PaymentData.CardNumber

                myCommand.Parameters.Add("@DealDescription", SqlDbType.VarChar)
                myCommand.Parameters("@DealDescription").Value = DBNull.Value

                myCommand.Parameters.Add("@DateAndTime", SqlDbType.VarChar)
                myCommand.Parameters("@DateAndTime").Value = thePatient.PaymentData.DateAndTime

                myCommand.Parameters.Add("@RRN", SqlDbType.VarChar)
                myCommand.Parameters("@RRN").Value = thePatient.PaymentData.RRN

                Dim Param15 = myCommand.Parameters.Add("@TranACTCode", SqlDbType.Int)
                ' The terminal's response code is stored as @TranACTCode; it is passed through,
                ' and nothing in this method checks whether the transaction succeeded.
                myCommand.Parameters("@TranACTCode").Value = thePatient.PaymentData.ResponseCode

                myCommand.CommandTimeout = 20

                myCommand.CommandText = "Insurance.Ins_p_InsertENDPOS"
                myBulder2 = myCommand.CommandText
                ' The row count is not checked; success is assumed unless the call throws.
                Dim recAffected As Integer = myCommand.ExecuteNonQuery()
                connection.Close()
            End Using

            ' Second step on its own connection; it runs only if the first procedure completed
            ' without an exception.
            Using connection As New SqlConnection(ConnectionString)
                Dim myCommand As New SqlCommand()
                myCommand.Connection = connection
                myCommand.CommandType = CommandType.StoredProcedure

                Dim myDataAdapter As New SqlDataAdapter(myCommand)
                Try
                    connection.Open()
                Catch ex As Exception
                    thePatient.Error = nodbconnectError
                End Try
                myCommand.Parameters.Clear()
                Dim Param1 = myCommand.Parameters.Add("@ReceptionCode", SqlDbType.BigInt)
                myCommand.Parameters("@ReceptionCode").Value = thePatient.ReceptionCode

                Dim Param2 = myCommand.Parameters.Add("@PromptMode", SqlDbType.VarChar)
                ' The device address is passed here as @PromptMode, while the first procedure
                ' received it as @RequesterSystemIP.
                myCommand.Parameters("@PromptMode").Value = DeviceIP

                myCommand.Parameters.Add("@TraceNumber", SqlDbType.VarChar)
                myCommand.Parameters("@TraceNumber").Value = thePatient.PaymentData.TraceNumber

                Dim Param3 = myCommand.Parameters.Add("@TerminalID", SqlDbType.VarChar)
                myCommand.Parameters("@TerminalID").Value = thePatient.PaymentData.TerminalID

                Dim Param4 = myCommand.Parameters.Add("@SNumber", SqlDbType.VarChar)
                myCommand.Parameters("@SNumber").Value = thePatient.PaymentData.SNumber

                Dim Param5 = myCommand.Parameters.Add("@CardNumber", SqlDbType.VarChar)
                myCommand.Parameters("@CardNumber").Value = thePatient.PaymentData.CardNumber

                Dim Param6 = myCommand.Parameters.Add("@DealDescription", SqlDbType.VarChar)
                myCommand.Parameters("@DealDescription").Value = DBNull.Value

                Dim Param7 = myCommand.Parameters.Add("@DateAndTime", SqlDbType.VarChar)
                myCommand.Parameters("@DateAndTime").Value = thePatient.PaymentData.DateAndTime

                Dim Param8 = myCommand.Parameters.Add("@RRN", SqlDbType.VarChar)
                myCommand.Parameters("@RRN").Value = thePatient.PaymentData.RRN

                ' Output-only parameter; its value can be read only after ExecuteNonQuery returns.
                myCommand.Parameters.Add("@PosCount", SqlDbType.BigInt)
                myCommand.Parameters("@PosCount").Direction = ParameterDirection.Output

                myCommand.CommandTimeout = 20

                myCommand.CommandText = "Insurance.Ins_p_InsertENDPOSPayment"
                myBulder2 = myCommand.CommandText
                Dim recAffected As Integer = myCommand.ExecuteNonQuery()
                ' Stores the procedure's @PosCount output on the Patient for the event handlers;
                ' if the procedure leaves it unset, the assigned value is DBNull.
                thePatient.ReceptionCode3 = myCommand.Parameters("@PosCount").Value
                connection.Close()
            End Using

            Using connection As New SqlConnection(ConnectionString)
                Dim myCommand As New SqlCommand()
                myCommand.Connection = connection
                ' Plain parameterized text query rather than a stored procedure.
                myCommand.CommandType = CommandType.Text

                Dim myDataAdapter As New SqlDataAdapter(myCommand)
                Try
                    connection.Open()
                Catch ex As Exception
                    thePatient.Error = nodbconnectError
                End Try
                myCommand.Parameters.Clear()
                Dim Param1 = myCommand.Parameters.Add("@TraceNumber", SqlDbType.BigInt)
                ' Despite its name, @TraceNumber here carries the reception code, which the query
                ' compares with ReceptionCode in the view.
                myCommand.Parameters("@TraceNumber").Value = thePatient.ReceptionCode
                myCommand.CommandTimeout = 20

                ' Descending order with TOP 1 returns the single highest ServiceCode among the
                ' reception's services.
                myCommand.CommandText = "select top 1 s.ServiceCode from  [Small].SMall_vw_ReceptionServices s where s.ReceptionCode=@TraceNumber order by s.ServiceCode desc "

                myBulder2 = myCommand.CommandText
                ' The same DataTable receives this result, and it has not been used before in this
                ' method, so Rows(0) is this query's row.
                Dim rowsAffected As Integer = myDataAdapter.Fill(myDataTable)
                connection.Close()
            End Using

            ' ReceptionCode2 is assigned only when a row exists and its value is not NULL;
            ' otherwise it keeps whatever value the Patient already held.
            If myDataTable IsNot Nothing AndAlso (myDataTable.Rows.Count > 0 AndAlso myDataTable.Rows(0).Item(0) IsNot DBNull.Value) Then
                thePatient.ReceptionCode2 = myDataTable.Rows(0).Item(0)
            End If
        Catch ex As Exception
            ' Same message-based split as in the lookup, but unexpected errors are shown through
            ' MainWindow.MsgShow with the payment summary, and the stored error omits that
            ' summary.
            If (ex.Message.Contains("Timeout") Or ex.Message.Contains("target machine actively refused")) Then
                thePatient.Error = nodbconnectError
            Else
                MainWindow.MsgShow("" & ex.Message & ", " & myBulder, False, MsgBoxStyle.Exclamation, "", 0)
                thePatient.Error = GetErrorMessage(ex, 0, "") & "," & ControlChars.NewLine & ex.Message
            End If
        End Try

        ' Raised after every attempt, successful or not; thePatient is also returned so a direct
        ' caller sees the same object the handlers receive.
        RaiseEvent PatientPaymentDataSend(thePatient)
        Return thePatient
    End Function

    ' Thread entry points of MainWindow: each takes its one argument as Object and reports through the events.
    Public Sub ReadInputCode(ByVal Code As Object)
        ' CStr converts the Object argument; ReadInputCode and ReadBarcode behave identically, and
        ' the lookup result arrives only through PatientDataRecieved.
        GetDetailsForPay(CStr(Code))
    End Sub
    Public Sub ReadBarcode(ByVal Code As Object)
        GetDetailsForPay(CStr(Code))
    End Sub
    Public Sub ma1_Start(ByVal thePatient As Object)
        ' The Object argument is implicitly narrowed to MelriLioModule.Patient; anything else
        ' throws InvalidCastException here, before the method's own catch can run.
        SavePayResultByBarcode(thePatient)
    End Sub
End Class
End Namespace
