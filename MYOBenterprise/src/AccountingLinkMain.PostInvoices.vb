' Posts the grid's invoice rows to the accounting database over ODBC, running one prepared SQL
' statement per row, and logs the outcome of each row through common.writeLogToTalreVo.
' post_invoices walks dgv_view_data in order. For each invoice row it reads the fields carried in
' its cells and lets the never-export and export ticks decide whether to skip it or post it.
' Before posting it asks check_for_dupes, and after posting it calls verify_invoice. A row that
' ends with flag set goes to the Search_Data flag routine that V11 selects. Failures are cut down
' to the bare message, matched against a table of known texts, extended with the row field the
' message points at, logged and counted in lbl_inv_error. The loop shares m_objOdbcConn, one
' reused command, the txttoadd field and all_missing_clients across all rows.
Imports System.Data.Odbc

Partial Public Class AccountingLinkMain
    Inherits Form

#Region "Invoices"
    ''' <summary>
    ''' Reads and writes form controls directly and calls Application.DoEvents between steps, so it
    ''' runs on the form's thread and the labels repaint while the loop is still working.
    ''' </summary>
    Sub post_invoices()
        ' The error count is kept in the label's text. Assigning 0 stores "0", and the later Text
        ' + 1 is evaluated numerically through late binding, so the text goes "0", "1", "2" as
        ' errors occur. Resetting it here starts every run from zero.
        lbl_inv_error.Text = 0
        lbl_inv_error.BackColor = Color.White
        ' An upper bound of 0 leaves one empty slot at index 0. Names are appended with ReDim
        ' Preserve further down, so after two missing customers the array has length 3 and the
        ' names sit at indexes 1 and 2.
        ReDim all_missing_clients(0)
        If debug Then common.write_debug("------------------------------")
        If debug Then common.write_debug("Exporting Client Invoices")
        Dim count As Integer
        Dim flag As Boolean
        ' The connection string is built once and assigned before the loop while the connection is
        ' closed. Every per-row Open below reuses it.
        Dim MyConnectionString As String = myobCS("")
        m_objOdbcConn.ConnectionString = MyConnectionString
        Dim Command As New OdbcCommand
        ' The New command is replaced at once by one bound to m_objOdbcConn. That command is
        ' reused for every row, and only its Transaction and CommandText change per export.
        ' Because of this, the ODBC handler can still reach the most recent transaction through
        ' Command.Transaction.
        Command = m_objOdbcConn.CreateCommand
        ' count numbers skipped and exported rows together against invoice_count for the progress
        ' label. Rows that are not invoices, and invoice rows with neither tick set, are not
        ' counted.
        count = 0
        flag = False 'default value - do not flag record.
        ' Each row is handled on its own. Its values are read, a flag decision is made, and any
        ' exception is caught and logged, so one bad row never ends the loop.
        For Each row As DataGridViewRow In dgv_view_data.Rows
            ' stopme is read only here, before a row starts. A stop therefore takes effect between
            ' rows and never partway through posting one.
            If stopme Then
                Exit For
            Else
                ' Column 2 holds the export tick and column 3 the never-export tick. Their Value
                ' is tested directly as a Boolean below.
                Dim exporttest As dgvcbcell = row.Cells(2)
                Dim nevertest As dgvcbcell = row.Cells(3)
                ' Every field starts as "", so the log and error texts below can always be built,
                ' even when column 5 or column 7 could not be read.
                Dim sqlstring As String = ""
                Dim RecordNumber As String = ""
                Dim Account_Specified As String = ""
                Dim alz As New ArrayList
                Dim dateissued As String = ""
                Dim AmountExTax As String = ""
                Dim ContactID As String = ""
                Dim GST As String = ""
                Dim clientname As String = ""
                Dim dupfound As String = ""
                Dim tocheck As New System.Collections.Specialized.NameValueCollection
                ' Column 5 carries a NameValueCollection holding the prepared SQL and the invoice
                ' fields. The New instance above is discarded and replaced by the cell's value.
                tocheck = row.Cells(5).Value
                ' A key that is absent from the collection yields Nothing. A cell with no
                ' collection throws on the first lookup. The empty Catch keeps whatever was read
                ' before the failure and lets the row go on with the remaining fields left as "".
                Try
                    sqlstring = tocheck("SQL")
                    clientname = tocheck("Name")
                    RecordNumber = tocheck("RecordNumber")
                    AmountExTax = tocheck("AmountExTax")
                    GST = tocheck("GST")
                    ContactID = tocheck("ContactID")
                    dateissued = tocheck("DateIssued")
                Catch ex As Exception

                End Try
                ' Column 7 holds an ArrayList of account numbers. They are joined into a quoted,
                ' comma-separated list that is used only in error texts; for example 4-1000 and
                ' 1-2000 become '4-1000', '1-2000'. If the cell is Nothing, the For Each throws,
                ' and the empty Catch leaves the list as "".
                Try
                    alz = row.Cells(7).Value
                    For Each azi As String In alz
                        If Account_Specified = "" Then
                            Account_Specified = "'" & azi & "'"
                        Else
                            Account_Specified = Account_Specified & ", " & "'" & azi & "'"
                        End If
                    Next
                Catch ex As Exception

                End Try
                ' Both values are reset on every row, so a previous row's duplicate answer or flag
                ' decision cannot carry over into this one.
                dupfound = ""
                flag = False
                Try
                    ' Only rows whose first column reads Invoice are processed. Any other row
                    ' passes through without a count, a log entry or a flag.
                    If row.Cells(0).Value = "Invoice" Then
                        ' Never-export wins over the export tick. A row with both ticks set is
                        ' skipped and is never posted.
                        If nevertest.Value Then

                            count += 1
                            ' The progress label shares count with the export branch, so the
                            ' number shown is the position among all handled rows, not among
                            ' skipped rows only.
                            lbl_inv_loaded.Text = ("Skipping " & count.ToString & " of " & invoice_count.ToString)

                            common.writeLogToTalreVo(RecordNumber, "Invoice", "Skipping", 1, "")
                            ' DoEvents lets the label repaint and lets other queued window
                            ' messages run before the row continues.
                            Application.DoEvents()
                            If debug Then
                                txttoadd = "Never Export"
                                common.write_debug(txttoadd)
                                common.writeLogToTalreVo(RecordNumber, "Invoice", txttoadd, 10, "")
                            End If
                            ' Outside test mode, a never-export row is still flagged even though
                            ' nothing is posted. Test mode leaves it unflagged.
                            If cb_testmode.Checked Then
                                If debug Then
                                    txttoadd = "TEST MODE - RECORD NOT FLAGGED"
                                    common.write_debug(txttoadd)
                                    common.writeLogToTalreVo(RecordNumber, "Invoice", txttoadd, 10, "")
                                End If
                                flag = False
                            Else
                                flag = True
                            End If
                        Else
                            ' A row with neither tick set matches no branch here. flag stays
                            ' False, and nothing is logged or flagged for it.
                            If exporttest.Value Then
                                count += 1
                                lbl_inv_loaded.Text = ("Exporting " & count.ToString & " of " & invoice_count.ToString)
                                If debug Then common.write_debug("Exporting Invoice#  " & RecordNumber)
                                Application.DoEvents()
                                ' Only the exact reply "yes" stops the post. Any other string,
                                ' including "", lets the row be exported.
                                dupfound = check_for_dupes(RecordNumber, False)
                                If Not dupfound = "yes" Then
                                    If debug Then common.write_debug("SQL Connection #5 Open")
                                    ' One connection is opened for each exported row. If anything
                                    ' from here to ExecuteNonQuery throws, Commit and the Close
                                    ' below are skipped, and the exception handlers close the
                                    ' connection themselves.
                                    m_objOdbcConn.Open()
                                    ' The statement runs inside this transaction and is committed
                                    ' before the connection closes. On the error paths the commit
                                    ' here is never reached.
                                    Dim trans As OdbcTransaction = m_objOdbcConn.BeginTransaction()
                                    Command.Transaction = trans
                                    ' The row's SQL is sent exactly as stored under the SQL key in
                                    ' column 5. No parameters are added here.
                                    Command.CommandText = sqlstring
                                    Command.ExecuteNonQuery()
                                    trans.Commit()
                                    ' Closing after the commit leaves the connection closed, which
                                    ' is the state the next row's Open needs.
                                    m_objOdbcConn.Close()
                                    ' Exported is logged straight after the commit and before
                                    ' verification. A record that later fails verification
                                    ' therefore still shows an Exported entry.
                                    common.writeLogToTalreVo(RecordNumber, "Invoice", "Exported", 1, "")
                                    If debug Then common.write_debug("SQL Connection #5 Closed")
                                    ' In test mode the record is posted but flag stays False, so
                                    ' the flag routine below is not called for it.
                                    If cb_testmode.Checked Then
                                        flag = False
                                        If debug Then
                                            txttoadd = "TEST MODE - RECORD NOT FLAGGED"
                                            common.write_debug(txttoadd)
                                            common.writeLogToTalreVo(RecordNumber, "Invoice", txttoadd, 10, "")
                                        End If
                                    Else
                                        flag = True
                                    End If
                                    'verifying export
                                    Dim verifyup As String = verify_invoice(RecordNumber)
                                    ' verify_invoice reports through text. A reply containing
                                    ' "[Could not be verified]" clears flag even outside test
                                    ' mode, and the reply is logged with 5 instead of 4.
                                    If InStr(verifyup, "[Could not be verified]") > 0 Then
                                        flag = False
                                        common.writeLogToTalreVo(RecordNumber, "Invoice", verifyup, 5, "")
                                    Else
                                        common.writeLogToTalreVo(RecordNumber, "Invoice", verifyup, 4, "")
                                    End If

                                Else
                                    ' Nothing is posted for a duplicate. Whether it is flagged
                                    ' depends only on cb_flagondup, because test mode is not
                                    ' checked on this path.
                                    txttoadd = "[Duplicate Record found in MYOB]"
                                    common.writeLogToTalreVo(RecordNumber, "Invoice", txttoadd, 2, "")
                                    ' With cb_flagondup ticked, a duplicate is flagged as if it
                                    ' had been exported. Otherwise it is left unflagged.
                                    If cb_flagondup.Checked Then
                                        flag = True
                                    Else
                                        flag = False
                                    End If
                                End If

                            End If
                        End If
                        ' flag reaches this point True in only three cases: a never-export row
                        ' outside test mode, a verified export outside test mode, or a duplicate
                        ' with cb_flagondup ticked.
                        If flag Then
                            Dim warn_flag As New System.Collections.Specialized.NameValueCollection
                            ' V11 chooses between two flag routines. The v11 routine receives the
                            ' record number after RegexObj has removed whatever its pattern
                            ' matches. The v10 routine receives the number unchanged.
                            If V11 Then
                                warn_flag = Search_Data.v11Flag("Invoices", RegexObj.Replace(RecordNumber, ""))
                            Else
                                warn_flag = Search_Data.v10Flag("ClientInvoice", RecordNumber)
                            End If

                            ' A missing Warning key returns Nothing, which compares equal to "" in
                            ' Visual Basic, so it counts as no warning and nothing is logged. When
                            ' there is a warning, the log gets 6 if Flagged is "1" and 7
                            ' otherwise, with the client name put before the record number.
                            If Not warn_flag("Warning") = "" Then
                                common.writeLogToTalreVo(clientname & " - " & RecordNumber, "Invoice", warn_flag("Warning"), If(warn_flag("Flagged") = "1", 6, 7), "")
                                If debug Then common.write_debug(clientname & " " & warn_flag("Warning"))
                            End If

                        End If
                    End If
                Catch ex As OdbcException
                    ' The parentheses make this test read as " ignored" found or the tax-code
                    ' default message found, in either case only while not in test mode. InStr
                    ' returns a position, and any nonzero position counts as true. In test mode
                    ' either message is reported as an error below.
                    If (InStr(GetADONETError(ex), " ignored") Or InStr(ex.Message, "Tax code missing; default code used")) And Not cb_testmode.Checked Then
                        ' A message matched above is handled as a posted record with a warning.
                        ' The flag routine runs and the error counter is not raised. The Exported
                        ' log and verification never happen, because the steps after the failing
                        ' call were skipped. The open transaction is committed here first.
                        If Command.Transaction IsNot Nothing AndAlso Command.Transaction.Connection IsNot Nothing Then
                            ' OdbcTransaction.Connection becomes Nothing once a transaction is
                            ' committed or rolled back. The guard therefore skips a finished
                            ' transaction left on the command by an earlier row, and commits only
                            ' one that is still open.
                            Command.Transaction.Commit()
                        End If
                        ' This repeats the flag and warning steps of the normal path. A change to
                        ' either copy has to be made in both places for the two paths to stay
                        ' alike.
                        Dim warn_flag As New System.Collections.Specialized.NameValueCollection
                        If V11 Then
                            warn_flag = Search_Data.v11Flag("Invoices", RegexObj.Replace(RecordNumber, ""))
                        Else
                            warn_flag = Search_Data.v10Flag("ClientInvoice", RecordNumber)
                        End If
                        If Not warn_flag("Warning") = "" Then
                            common.writeLogToTalreVo(clientname & " - " & RecordNumber, "Invoice", warn_flag("Warning"), If(warn_flag("Flagged") = "1", 6, 7), "")
                            If debug Then common.write_debug(clientname & " " & warn_flag("Warning"))
                        End If
                        ' The failing call skipped the Close after the commit, so the connection
                        ' is closed here. No debug Closed line is written on this path.
                        m_objOdbcConn.Close()
                    Else
                        ' Worked case: "ERROR [HY000] [Drv][ODBC] - Transaction rollback - Card
                        ' not found." splits into two pieces on "ODBC]". The last piece, once
                        ' trimmed, is "- Transaction rollback - Card not found.". The next steps
                        ' drop the "- " and then the rollback prefix, leaving "Card not found.",
                        ' which matches its Case and adds the CardID.
                        Dim errorparts() As String = Split(ex.Message, "ODBC]")
                        Dim extra As String = ""
                        ' Taking the last piece drops everything up to the final ODBC] marker. A
                        ' message with no marker is kept whole, apart from its leading spaces.
                        Dim errmsg As String = errorparts(errorparts.Length - 1).TrimStart(" "c)
                        ' The length test leaves a message that is exactly "- " unchanged.
                        If errmsg.Length > 2 AndAlso errmsg.Substring(0, 2) = "- " Then
                            errmsg = errmsg.Substring(2)
                        End If
                        ' After this step errmsg is compared whole against the Case texts below.
                        ' Any leftover prefix or small difference, such as a missing full stop,
                        ' makes it match nothing, and extra stays "".
                        If InStr(errmsg, "Transaction rollback - ") > 0 Then
                            errmsg = errmsg.Replace("Transaction rollback - ", "")
                        End If
                        ' Select Case in Visual Basic does not fall through, and the first
                        ' matching Case wins. A Case with no statements, such as "Account Number
                        ' is too long.", adds no extra even when the Case under it sets one. Each
                        ' extra names the row value the message points at: ContactID, the account
                        ' list, dateissued, AmountExTax or GST.
                        Select Case errmsg
                            Case "Card ID may not be blank or invalid. Sale invoice not imported."
                                extra = "CardID: " & ContactID
                            Case "Account Number may not be blank"
                                extra = "Account Specified: " & Account_Specified
                            Case "Account Number is too long."
                            Case "Account Number must be numeric."
                                extra = "Account Specified: " & Account_Specified
                            Case "First digit of Account Number must be 1,2,3,4,5,6,8, or 9."
                                extra = "Account Specified: " & Account_Specified
                            Case "Duplicate Account Number."
                                extra = "Account Specified: " & Account_Specified
                            Case "Item Number may not be blank."
                            Case "Item Number may not be more than 30 characters."
                            Case "Item Number contains invalid characters."
                            Case "Duplicate Item Number."
                            Case "Invalid date."
                                ' The date shown is the raw DateIssued text from column 5, exactly
                                ' as it was read before posting.
                                extra = "Date Specified: " & dateissued
                            Case "Transactions dated before the beginning of your financial year may not be imported."
                                extra = "Date Specified: " & dateissued
                            Case "Transactions dated before your conversion date may not be imported."
                                extra = "Date Specified: " & dateissued
                            Case "Transactions dated before your ""Posting Complete"" date may not be imported."
                                extra = "Date Specified: " & dateissued
                            Case "Invalid account number."
                                extra = "Account Specified: " & Account_Specified
                            Case "Account number not found in list of postable accounts."
                                extra = "Account Specified: " & Account_Specified
                            Case "Invalid debit amount."
                            Case "Invalid credit amount."
                            Case "Each line must have debit or credit, but not both."
                            Case "Unbalanced transaction."
                            Case "Company Name contains invalid characters."
                            Case "First Name contains invalid characters."
                            Case "Last Name contains invalid characters."
                            Case "Co./Last Name may not be blank."
                            Case "Duplicate card."
                            Case "Invalid amount."
                                extra = "Amount: " & AmountExTax
                            Case "Card not found."
                                extra = "CardID: " & ContactID
                            Case "A non-zero amount requires an account."
                            Case "Item is not sold."
                            Case "Invalid tax amount."
                                extra = "Tax Amount: " & GST
                            Case "Invalid quantity."
                            Case "Insufficient quantity on hand."
                            Case "Item is not bought."
                            Case "Invalid detail date."
                            Case "Not a customer in card file."
                                extra = "CardID: " & ContactID
                            Case "Not a supplier in card file."
                            Case "Freight amount invalid."
                            Case "Invalid freight GSTamount."
                            Case "Default account for freight charges not specified."
                            Case "Income account must be specified for each item."
                            Case "Inventory Asset account must be specified for each inventoried item."
                            Case "Expense account must be specified for each non-inventoried item."
                            Case "Cost of Sales account must be specified for each inventoried item."
                            Case "Tax may not be charged on a 0.00 dollar amount."
                            Case "No account specified for Tax collected."
                            Case "No account specified for Tax paid."
                            Case "Insufficient inventory value."
                            Case "Excessive inventory value."
                            Case "Account Name contains invalid characters."
                            Case "Invalid transaction amount."
                            Case "Activity ID not found."
                            Case "Employee Card not found."
                            Case "Customer not found."
                                extra = "CardID: " & ContactID
                                ' The array grows by one because ReDim Preserve takes the current
                                ' Length as the new upper bound, and the client name goes into the
                                ' new last slot. A client missing on several rows is added once
                                ' per row, so names can repeat.
                                ReDim Preserve all_missing_clients(all_missing_clients.Length)
                                all_missing_clients(all_missing_clients.Length - 1) = clientname
                            Case "Invalid Rate."
                            Case "Invalid Units."
                            Case "Employee may not be blank."
                            Case "Activity ID may not be blank."
                            Case "Date may not be blank."
                            Case "Duplicate Slip ID#."
                            Case "Duplicate Activity ID."
                            Case "Activity ID contains invalid characters."
                            Case "Activity ID may not be more than 30 characters."
                            Case "Employee Co./Last Name may not be blank."
                            Case "Employee Co./Last Name is too long or contains invalid characters."
                            Case "Employee First Name is too long or contains invalid characters."
                            Case "Customer Co./Last Name is too long or contains invalid characters."
                            Case "Customer Card not found."
                                extra = "CardID: " & ContactID
                            Case "Customer Co./Last Name cannot be blank; activity is chargeable."
                            Case "Customer First Name is too long or contains invalid characters."
                            Case "Invalid unit amount."
                            Case "Currency code is too long or contains invalid characters."
                            Case "Transactions in foreign currency attached to card."
                            Case "Currency Code not found in the currency list."
                            Case "Multiple currencies specified."
                            Case "The invoice's currency code is different than the customer's currency code."
                            Case "Transactions in foreign currency attached to account."
                            Case "No exchange account specified."
                            Case "Account type of the exchange account cannot be different than the account type of the foreign account."
                            Case "Exchange account must be a local currency account."
                            Case "Exchange account is not present in the accounts list."
                            Case "Currency code of transaction cannot be different from the currency code of the allocation account."
                            Case "Tax account linked account is missing."
                            Case "The PO's currency code is different than the supplier's currency code."
                            Case "Customer and Salesman have different foreign currencies."
                            Case "Foreign currency linked accounts missing."
                            Case "Activity is not chargeable."
                            Case "First digit of Account Number must be 1,2,3."
                                extra = "Account Specified: " & Account_Specified
                            Case "Invalid Tax code for this transaction."
                            Case "Level 1 header account cannot be foreign."
                            Case "Exchange account is already a linked account to a foreign account."
                            Case "Ex-Tax Amount and Inc-Tax Amount are invalid or blank."
                            Case "Only One LCT amount can exist within the same invoice set."
                            Case "Invalid Tax Code when Bought for this Item."
                            Case "Invalid Tax Code when Sold for this Item."
                            Case "Invalid Amount Paid."
                            Case "Linked Cheque Account for undeposited funds is missing."
                            Case "Linked Cheque Account for customer receipts is missing."
                            Case "Linked Cheque Account for customer receipts in the foreign currency is missing."
                            Case "Linked Liability Account for customer deposits is missing."
                            Case "Linked Liability Account for customer deposits in the foreign currency is missing."
                            Case "Linked Cheque Account for making supplier payments is missing."
                            Case "Linked Cheque Account for making supplier payments in the foreign currency is missing."
                            Case "Linked Asset Account for paid deposits is missing."
                            Case "Linked Asset Account for deposits paid in the foreign currency is missing."
                            Case "Card ID contains invalid characters."
                                extra = "CardID: " & ContactID
                            Case "Activity ID or Item Number not found."
                            Case "The Tax Code Field is required for this import."
                            Case "The Tax Code is invalid."
                            Case "The Tax Type Field is required for this import."
                            Case "Tax type not found."
                            Case "The rate for the tax code is required for this import."
                            Case "Invalid tax code rate."
                            Case "The Consolidated Tax Code Field is required for this import."
                            Case "The Consolidated Tax Code is invalid."
                            Case "The Sub-tax Code Field is required for this import."
                            Case "Sub-tax Code not found."
                            Case "A particular tax code may not be included twice in one consolidated code."
                            Case "A consolidated tax code may not be an element of another consolidated code."
                            Case "Only One LCT Deposit per Transaction."
                            Case "Duplicate Deposit ID Number."
                            Case "Duplicate Cheque ID Number."
                            Case "The Tax Code is invalid; Importing Cancelled."
                            Case "Mandatory Inc-Tax Amount is invalid or blank."
                            Case "Mandatory Inc-Tax Freight Amount is invalid or blank."
                            Case "Tax Code already exists; rejected."
                            Case "This Import requires Time Billing component."
                            Case "Tax Type not found."
                            Case "Transactions dated before your ""Lock Period"" date may not be imported."
                            Case "Activity ID/Item Number may not be blank."
                            Case "The currency of linked accounts cannot be changed."
                            Case "Disbursement is Electronic Payment. Supplier or Employee card required."
                            Case "Invoice # not found."
                            Case "Purchase # not found."
                            Case "Payments are not allowed on quotes & credits."
                            Case "Payments are not allowed on quotes & debits."
                            Case "The card attached to the invoice is not the same as the card attached to the payment."
                            Case "The card attached to the purchase is not the same as the card attached to the payment."
                            Case "A value must exist within either the Invoice # or Customer PO # fields."
                            Case "A value must exist within either the Purchase # or Supplier's # fields."
                            Case "Multiple Co/Last Names found."
                            Case "Multiple First Names found."
                            Case "Deposit Account must have cheque privileges."
                                extra = "Account Specified: " & Account_Specified
                            Case "Payment Account must have cheque privileges."
                                extra = "Account Specified: " & Account_Specified
                            Case "The Currency of the Deposit Account # must be local or same as Customer's."
                            Case "The Currency of the Payment Account # must be local or same as Supplier's."
                            Case "Invalid Customer PO #."
                            Case "Invalid Purchase #."
                            Case "The same invoice cannot receive multiple applications within one payment."
                            Case "The same bill cannot receive multiple applications within one bill payment."
                            Case "Invoice date not found."
                                extra = "Date Specified: " & dateissued
                            Case "Bill date not found."
                            Case "Customer PO # not found."
                            Case "Supplier # not found."
                            Case "Invalid Customer PO #."
                            Case "Invalid Supplier #."
                            Case "Amount Applied is invalid or blank."
                            Case "The Receive Payments currency code is different than the Customer's currency code."
                            Case "The Pay Bills currency code is different than the Supplier's currency code."
                            Case "Linked Asset Account for customer receivables is missing."
                            Case "Linked Asset Account for customer receivables in the foreign currency is missing."
                            Case "Linked Liability Account for supplier payables is missing."
                            Case "Linked Liability Account for supplier payables in the foreign currency is missing."
                            Case "The customer's number doesn't match number on invoice."
                            Case "The supplier's number doesn't match number on purchase."
                            Case "Linked account for discounts given is missing."
                            Case "Linked account for discounts given in the foreign currency is missing."
                            Case "Linked account for discounts taken is missing."
                            Case "Linked account for discounts taken in the foreign currency is missing."
                            Case "Job not found in list of detail jobs."
                            Case "Multiple jobs may not be imported."
                            Case "A cost centre is required."
                            Case "A valid entry must exist within either the Co./Last Name or CardID fields."
                                extra = "CardID: " & ContactID
                            Case "Duplicate Card ID found, Record not updated."
                                extra = "CardID: " & ContactID
                            Case "Card ID does not match with a Customer card. Record not updated."
                                extra = "CardID: " & ContactID
                            Case "Card ID does not match with a Supplier card. Record not updated."
                                extra = "CardID: " & ContactID
                            Case "Card ID does not match with an Employee card. Record not updated."
                                extra = "CardID: " & ContactID
                            Case "Card ID does not match with a Personal card. Record not updated."
                                extra = "CardID: " & ContactID
                            Case "Job Number may not be blank."
                            Case "Job Number contains invalid characters."
                            Case "Duplicate Job Number."
                            Case "File is busy; Import did not start."
                            Case "Account number prefix does not match Account Type"
                            Case "Duplicate Invoice Number"
                            Case "Duplicate Customer PO number"
                            Case "Account Type is too long or contains invalid characters. Duplicate account number"
                            Case "Exchange account cannot be a header account."
                            Case "Exchange account must be a postable account"
                            Case "Duplicate Purchase Order Number"
                            Case "Sub-Job Number contains invalid characters"
                            ' This message adds the client to the missing list just as "Customer
                            ' not found." does, but it leaves extra empty, so its log entry
                            ' carries no CardID.
                            Case "Customer not found. Sale invoice not imported."
                                ReDim Preserve all_missing_clients(all_missing_clients.Length)
                                all_missing_clients(all_missing_clients.Length - 1) = clientname
                            Case "Card ID does not match with a Customer card. Sale invoice not imported"
                                extra = "CardID: " & ContactID
                            Case "Duplicate Supplier Invoice Number"
                            Case "Tax code does not allow Non-GST amounts"
                            Case "Tax code does not allow GST amounts"
                            Case "Tax code does not allow LCT amounts"
                            Case "Tax code does not allow Freight Non-GST amounts"
                            Case "Tax code does not allow Freight GST amounts"
                            Case "Tax code does not allow Freight LCT amounts"
                            Case "The Ex-Tax Amount must equal the Inc-tax Amount within the first line of a Spend Money transaction"
                            Case "A Tax Code cannot be applied to the first line of a Spend Money Transaction"
                            Case "The Non GST/Import Duty Amount must be $0.00 within the first line of a Spend Money Transaction"
                            Case "The GST Amount must be $0.00 within the first line of a Spend Money Transaction"
                            Case "The Import Duty Amount must be $0.00 within the first line of a Spend Money Transaction"
                            Case "The Ex-Tax Amount must equal the Inc-tax Amount within the first line of a Receive Money transaction"
                            Case "A Tax Code cannot be applied to the first line of a Receive Money Transaction"
                            Case "The Non GST/LCT Amount must be $0.00 within the first line of a Receive Money Transaction"
                            Case "The GST Amount must be $0.00 within the first line of a Receive Money Transaction"
                            Case "The Import Duty Amount must be $0.00 within the first line of a Receive Money Transaction"
                            Case "Account number has no match."
                            Case "Budgets cannot be imported for Header Accounts."
                            Case "Account already has budget information."
                            Case "Payroll Category may not be blank."
                            Case "Employee must be of local currency."
                            Case "Payroll category contains invalid characters."
                            Case "This Import requires Payroll component."
                            Case "Payroll category not found."
                            Case "Payroll category is not linked to employee."
                            Case "Payroll category is not an hourly wage category."
                            Case "Location ID may not be more than 10 characters."
                            Case "Location ID contains invalid characters."
                            Case "Location ID not found in the location list."
                            Case "Order quantity must be numeric."
                            Case "Billed quantity must be numeric."
                            Case "Billed quantity cannot exceed the Received quantity."
                            Case "Insufficient quantity at Location specified."
                            Case "Location ID may not be blank."
                            Case "Location may not be blank."
                            Case "Received quantity must be numeric."
                            Case "Location invalid on Quote."
                            Case "Location invalid on non-inventoried item."
                            Case "Location is not a sell or ship from location."
                            Case "No location specified; default location cannot be substituted due to insufficient quantity."
                            Case "Received quantity on order cannot be less than zero."
                            Case "Received quantity cannot exceed the Ordered quantity."
                            Case "Co/Last Name blank or invalid. Sale invoice not imported."
                            Case "Co/Last Name blank or invalid. Purchase order not imported."
                            Case "Card ID blank or invalid. Sale invoice not imported."
                                extra = "CardID: " & ContactID
                            Case "Card ID blank or invalid. Purchase order not imported."
                            Case "Record ID blank or invalid. Sale invoice not imported."
                            Case "Record ID blank or invalid. Purchase order not imported."
                            Case "Supplier not found. Purchase order not imported."
                            Case "More than 1 customer found. Sale invoice not imported."
                            Case "More than 1 supplier found. Purchase order not imported."
                            Case "Co/Last Name blank or invalid. Receive payment not imported."
                            Case "Co/Last Name blank or invalid. Pay bill not imported."
                            Case "Card ID blank or invalid. Receive payment not imported."
                            Case "Card ID blank or invalid. Pay bill not imported."
                            Case "Record ID blank or invalid. Receive payment not imported."
                            Case "Record ID blank or invalid. Pay bill not imported."
                            Case "Customer not found. Receive payment not imported."
                            Case "Supplier not found. Pay bill not imported."
                            Case "More than 1 customer found. Receive payment not imported."
                            Case "More than 1 supplier found. Pay bill not imported."
                            Case "Co/Last Name blank or invalid. Spend money transaction not imported."
                            Case "Card ID blank or invalid. Spend money transaction not imported."
                            Case "Record ID blank or invalid. Spend money transaction not imported."
                            Case "Card not found. Spend money transaction not imported."
                            Case "More than 1 card found. Spend money not imported."
                            Case "Emp. Co/Last Name blank or invalid. Activity slip not imported."
                            Case "Emp. Card ID blank or invalid. Activity slip not imported."
                            Case "Emp. Record ID blank or invalid. Activity slip not imported."
                            Case "Employee/Supplier not found. Activity slip not imported."
                            Case "More than 1 employee/supplier found. Activity slip not imported."
                            Case "Co/Last Name blank or invalid. Card not imported/updated."
                            Case "Record ID does not match with a Customer card. Record not updated."
                            Case "Record ID does not match with a Supplier card. Record not updated."
                            Case "Record ID does not match with an Employee card. Record not updated."
                            Case "Record ID does not match with a Personal card. Record not updated."
                            Case "Card ID blank or invalid. Card not imported/updated."
                            Case "Record ID blank or invalid. Card not updated."
                            Case "Item not found."
                            Case "Item is not inventoried."
                            Case "Location not found."
                            Case "The combination of Quantity, Unit Cost and Amounts values is invalid."
                            Case "You may not transfer more items than you have on hand."
                            Case "If an item has a positive on-hand quantity, its value must be positive or zero."
                            Case "If you have no items on hand, the value of your stock must be zero."
                            Case "No Account specified."
                                extra = "Account Specified: " & Account_Specified
                            Case "Account not found."
                                extra = "Account Specified: " & Account_Specified
                            Case "Account invalid."
                                extra = "Account Specified: " & Account_Specified
                            Case "Category not found."
                            Case "Custom List Name may not be blank."
                            Case "Custom List Name contains invalid characters."
                            Case "Type may not be blank."
                            Case "Invalid Type."
                            Case "Number may not be blank."
                            Case "Invalid Number."
                            Case "Duplicate Custom List record."
                            Case "Duplicate Custom List record. Update Custom List Name may not be blank."
                            Case "Duplicate Custom List record. Update Custom List Name contains invalid characters."
                            Case "At least one of the fields Co./Last Name, Card ID or Card Record ID must contain a value."
                            Case "act log not imported."
                            Case "Card not found. Contact log not imported."
                            Case "More than 1 card found. Contact log not imported."
                            Case "Contact Log Record ID may not be blank. Contact log not imported."
                            Case "Duplicate Contact Log."
                            Case "Employee not found. Timesheet not imported."
                            Case "More than 1 employee found. Timesheet not imported."
                            Case "Emp. Co./Last Name may not be blank. Timesheet not imported."
                            Case "Emp. Card ID may not be blank. Timesheet not imported."
                            Case "Emp. Record ID may not be blank. Timesheet not imported."
                            Case "Linked Liability account for Item Receipts is missing."
                            Case "Received quantity cannot exceed the Billed quantity"
                        End Select
                        ' Both branches log with the same code. They differ only in whether extra
                        ' is appended after a space.
                        If extra = "" Then
                            txttoadd = "Error Posting: " & errmsg
                            common.writeLogToTalreVo(RecordNumber, "Invoice", txttoadd, 3, "")
                        Else
                            txttoadd = "Error Posting: " & errmsg & " " & extra
                            common.writeLogToTalreVo(RecordNumber, "Invoice", txttoadd, 3, "")
                        End If
                        ' The label text is turned into a number and increased by one. The
                        ' comparison also reads it as a number, so any count of one or more turns
                        ' the label red.
                        lbl_inv_error.Text = lbl_inv_error.Text + 1
                        If lbl_inv_error.Text >= 1 Then
                            lbl_inv_error.BackColor = Color.Red
                        Else
                            lbl_inv_error.BackColor = Color.White
                        End If
                        ' The connection is closed after the failed statement, and the transaction
                        ' begun for this row is not committed on this path.
                        m_objOdbcConn.Close()
                        If debug Then common.write_debug("SQL Connection #5 Closed")
                    End If
                Catch ex As Exception
                    ' Every other exception lands here, including ones thrown by check_for_dupes,
                    ' verify_invoice or the flag routines. One thrown after the commit is still
                    ' logged and counted as an error, even though the statement was posted.
                    txttoadd = "Error Posting: " & ex.Message
                    common.writeLogToTalreVo(RecordNumber, "Invoice", txttoadd, 3, "")
                    m_objOdbcConn.Close()
                    ' This uses the same late-bound counter as the ODBC branch, so both error
                    ' paths add to one total on the label.
                    lbl_inv_error.Text = lbl_inv_error.Text + 1
                    If lbl_inv_error.Text >= 1 Then
                        lbl_inv_error.BackColor = Color.Red
                    Else
                        lbl_inv_error.BackColor = Color.White
                    End If
                End Try
            End If
        Next
        ' Written once the loop ends, whether every row was handled or stopme cut the run short.
        ' Now.ToString formats the time in the current culture.
        common.writeLogToTalreVo("", "Info", "Finished sending Invoices at " & Now.ToString, 9, "")
    End Sub
#End Region

End Class
