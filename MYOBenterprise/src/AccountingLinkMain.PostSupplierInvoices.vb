' Sends each supplier invoice or credit row in the data grid to MYOB through an ODBC connection,
' one transaction per row, then flags the source record and logs the outcome. post_supplierInv
' walks the grid rows in order. For each row it reads the prepared SQL and record details from a
' NameValueCollection in cell 5 and account numbers from cell 7. It then skips the row, checks for
' a duplicate, executes and verifies the SQL, or reports an error. The connection m_objOdbcConn
' and the command com are shared across all rows, so each row opens and closes the connection
' itself. Flagging goes through Search_Data.v11Flag or v10Flag depending on V11, and nothing is
' flagged while test mode is checked.
Imports MYOBenterprise.common
Imports System.ComponentModel
Imports System
Imports System.Threading
Imports System.Collections.Specialized
Imports System.IO
Imports System.Collections
Imports IniParser
Imports IniParser.Model
Imports Newtonsoft.Json
Imports System.Data.Odbc

Partial Public Class AccountingLinkMain
    Inherits Form

#Region "Supplier Invoice Export"
    ''' <summary>
    ''' Processes rows until the grid ends or stopme becomes True. Each row's failure is caught and
    ''' logged, so the loop carries on with the next row. Rows whose first cell is not one of the
    ''' four supplier invoice or credit labels are passed over without counting or logging.
    ''' </summary>
    Public Sub post_supplierInv()
        ' The error label's Text doubles as this run's error counter. Assigning 0 stores "0", and
        ' later "Text + 1" and "Text >= 1" work through late-bound string-to-number conversion, so
        ' after two failed rows the label reads 2.
        lbl_supinv_error.Text = 0
        lbl_supinv_error.BackColor = Color.White
        If debug Then common.write_debug("------------------------------")
        If debug Then common.write_debug("Exporting Supplier Invoices (Receipts)")
        ' myobCS supplies the connection string. It is set once here, and every Open below reuses
        ' it.
        Dim myobconstring As String = myobCS("")
        Me.m_objOdbcConn.ConnectionString = myobconstring
        ' com ends up as the command returned by CreateCommand below, bound to m_objOdbcConn. That
        ' one command is reused for every row, with only its Transaction and CommandText changed
        ' per row.
        Dim com As OdbcCommand = New OdbcCommand

        'get a command object
        com = m_objOdbcConn.CreateCommand

        ' i counts only rows that were skipped or exported, for the progress label. Rows with
        ' neither box ticked and rows of other types do not advance it.
        Dim i As Integer = 0
        ' flagme decides whether the source record is flagged once the row is handled. It is set
        ' back to False before each row's handling, so one row's outcome never carries into the
        ' next.
        Dim flagme As Boolean = False

        For Each row As DataGridViewRow In dgv_view_data.Rows
            ' This is assigned only when a row reaches BeginTransaction. The OdbcException handler
            ' reaches the pending transaction through com.Transaction rather than through this
            ' variable.
            Dim trans As OdbcTransaction

            ' stopme is read before each row, so a stop takes effect between rows, never part way
            ' through an export. The finishing log entry after the loop is still written.
            If stopme = True Then
                Exit For
            End If
            ' Cell 2 holds the export tick and cell 3 the skip tick, both read through .Value as
            ' booleans. A ticked cb_stopme is what triggers an export. Skip wins when both are
            ' ticked, because it is tested first.
            Dim cb_stopme As dgvcbcell = row.Cells(2)
            Dim cb_skipme As dgvcbcell = row.Cells(3)
            ' These strings start empty so that, if reading the row data fails part way, the later
            ' checks and log entries still have a value to use.
            Dim sql As String = ""
            Dim display As String = ""
            Dim name As String = ""
            Dim customerID As String = ""
            Dim logref As String = ""
            Dim exTax As String = ""
            Dim altID As String = ""
            Dim accounts As New ArrayList
            Dim accNumList As String = ""
            Dim ordernum As String = ""
            Dim GST As String = ""
            Dim type As String = ""
            Dim nvc As New NameValueCollection

            ' Cell 5 carries the row's prepared data as a NameValueCollection keyed by SQL, Name,
            ' RecordNumber, receiptID, ReceiptNo, ContactID, AmountExTax, OrderNo, GST and Type. A
            ' missing key simply yields Nothing.
            nvc = row.Cells(5).Value
            ' If cell 5 held Nothing, the first lookup throws and the error is swallowed, leaving
            ' every field empty. The row is then still processed, with an empty SQL string and
            ' blank log keys.
            Try
                sql = nvc("SQL")
                name = nvc("Name")
                logref = nvc("RecordNumber")
                altID = nvc("receiptID")
                display = nvc("ReceiptNo")
                customerID = nvc("ContactID")
                exTax = nvc("AmountExTax")
                ordernum = nvc("OrderNo")
                GST = nvc("GST")
                type = nvc("Type")
            Catch ex As Exception

            End Try
            ' Cell 7 is expected to hold an ArrayList of account number strings. If it is Nothing,
            ' the For Each throws, the error is swallowed and accNumList stays empty.
            Try
                accounts = row.Cells(7).Value 'Will allow us to check if account numbers causing error
                ' Builds a quoted, comma-separated list for error messages. For accounts 1-1100
                ' and 6-2000 the loop yields '1-1100', then '1-1100', '6-2000'.
                For Each account As String In accounts
                    If accNumList = "" Then
                        accNumList = "'" & account & "'"
                    Else
                        accNumList = accNumList & ", " & "'" & account & "'"
                    End If
                Next
            Catch ex As Exception

            End Try

            ' duplicateresult stays empty unless the duplicate check runs, and only the exact text
            ' "yes" counts as a duplicate.
            Dim duplicateresult As String = ""
            flagme = False
            Try
                ' Only these four labels in column 0 are handled. Any other value falls straight
                ' past the whole block, with no log entry and no flag.
                If row.Cells(0).Value = "Supplier Invoice" Or row.Cells(0).Value = "Supplier Credit" Or row.Cells(0).Value = "Invalid Supplier Invoice" Or row.Cells(0).Value = "Invalid Supplier Credit" Then
                    ' A ticked skip box means the record is never sent to MYOB. Outside test mode
                    ' it is still flagged below, just as an exported record would be.
                    If cb_skipme.Value Then
                        i = i + 1
                        lbl_supinv_loaded.Text = "Skipping " & i.ToString & " of " & supplierInv_count.ToString
                        ' Skips are logged at level 1 even outside debug mode, under the record
                        ' number with the receipt number in brackets.
                        common.writeLogToTalreVo(logref & " (ReceiptID: " & display & ")", type, "Skipping", 1, "")
                        ' DoEvents lets the form repaint the progress label and process pending
                        ' messages while this loop runs on the UI thread.
                        Application.DoEvents()
                        If debug Then
                            ' txttoadd is not declared in this method. It is form-level state,
                            ' overwritten by each message built here.
                            txttoadd = "Never Export"
                            common.write_debug(txttoadd)
                            common.writeLogToTalreVo(logref & " (ReceiptID: " & display & ")", type, txttoadd, 10, "")
                        End If
                        ' In test mode a skipped record is left unflagged; otherwise flagme is set
                        ' so the flag step below runs.
                        If cb_testmode.Checked = True Then
                            flagme = False
                            If debug Then
                                txttoadd = "TEST MODE - RECORD NOT FLAGGED"
                                common.write_debug(txttoadd)
                                common.writeLogToTalreVo(logref & " (ReceiptID: " & display & ")", type, txttoadd, 10, "")
                            End If
                        Else
                            flagme = True
                        End If
                    Else
                        ' Rows with neither box ticked do nothing: no count, no log, and flagme
                        ' stays False.
                        If cb_stopme.Value Then
                            i = i + 1
                            ' The progress text counts exports and skips together, so after one
                            ' skip and one export it reads "Exporting 2 of" followed by
                            ' supplierInv_count.
                            lbl_supinv_loaded.Text = "Exporting " & i.ToString & " of " & supplierInv_count.ToString
                            'perform export
                            If debug Then
                                txttoadd = "Exporting"
                                common.write_debug(txttoadd & " " & type & " " & logref)
                                common.writeLogToTalreVo(logref & " (ReceiptID: " & display & ")", type, txttoadd, 10, "")
                            End If
                            Application.DoEvents()
                            ' The duplicate check runs before the connection is opened. It is
                            ' keyed on the record number, contact ID and ex-tax amount taken from
                            ' cell 5.
                            duplicateresult = check_for_supinvDupes(logref, customerID, exTax)
                            If duplicateresult <> "yes" Then
                                ' A statement longer than 32768 characters is rejected before the
                                ' connection opens. For a 33000-character statement the message
                                ' says "exceeded by 232 chars", and the thrown Exception lands in
                                ' the general handler at the end, which logs it and counts an
                                ' error.
                                If sql.Length > 32768 Then
                                    Throw New Exception("MYOB Import Limit Size has been exceeded by " & (sql.Length - 32768) & " chars.  " & type & " Unable to be exported.")
                                End If
                                If debug Then common.write_debug("SQL Connection #7 Open")
                                ' Each row opens the shared connection here and closes it again,
                                ' either on the success path or in a catch handler.
                                m_objOdbcConn.Open()
                                trans = m_objOdbcConn.BeginTransaction()
                                ' The command must carry the connection's pending transaction,
                                ' because ADO.NET refuses to execute a command on a connection
                                ' with an open local transaction unless the command is enlisted in
                                ' it.
                                com.Transaction = trans
                                com.CommandText = sql

                                ' If MYOB rejects the import, ExecuteNonQuery throws an
                                ' OdbcException. Commit and the success log below are then never
                                ' reached, and the ODBC handler decides whether the work is kept.
                                com.ExecuteNonQuery()
                                ' Only after this commit succeeds is the row logged as Exported
                                ' and considered for flagging.
                                trans.Commit()
                                m_objOdbcConn.Close()
                                ' The Exported entry is written before verification, so a later
                                ' verification failure shows up as a second entry for the same
                                ' record.
                                common.writeLogToTalreVo(logref & " (ReceiptID: " & display & ")", type, "Exported", 1, "")
                                If debug Then common.write_debug("SQL Connection #7 Closed")
                                ' Outside test mode a committed export is flagged, unless the
                                ' verification below cancels it.
                                If cb_testmode.Checked = True Then
                                    flagme = False
                                    If debug Then
                                        txttoadd = "TEST MODE - RECORD NOT FLAGGED"
                                        common.write_debug(txttoadd & " (" & logref & " (ReceiptID: " & display & ")")
                                        common.writeLogToTalreVo(logref & "(" & display & ")", type, txttoadd, 10, "")
                                    End If
                                Else
                                    flagme = True
                                End If
                                'Do verifying
                                Dim queryresult As String = verify_supinv(logref, customerID)
                                ' verify_supinv runs even in test mode. InStr returns the match
                                ' position, which If treats as True when it is nonzero. A result
                                ' containing "[Could not be verified]" cancels the flag and is
                                ' logged at level 5. Any other result is logged at level 4 under
                                ' the bare record number.
                                If InStr(queryresult, "[Could not be verified]") Then
                                    flagme = False
                                    common.writeLogToTalreVo(logref & " (ReceiptID: " & display & ")", type, queryresult, 5, "")
                                Else
                                    common.writeLogToTalreVo(logref, type, queryresult, 4, "")
                                End If
                            Else
                                ' A duplicate is never posted. It is logged at level 2, and
                                ' cb_flagondup decides whether the source record is flagged
                                ' anyway.
                                txttoadd = "[Duplicate Record found in MYOB]"
                                common.writeLogToTalreVo(logref & " (ReceiptID: " & display & ")", type, txttoadd, 2, "")

                                If cb_flagondup.Checked = True Then
                                    flagme = True
                                Else
                                    flagme = False
                                End If

                            End If
                        End If
                    End If
                    ' Flagging happens inside the same Try, after the row's outcome is settled. A
                    ' failure while flagging is therefore caught and logged as an error for this
                    ' row.
                    If flagme = True Then
                        Dim nvcflag As New NameValueCollection
                        ' V11 selects which flag routine and table name are used. Both routines
                        ' are given the receiptID from cell 5.
                        If V11 Then
                            nvcflag = Search_Data.v11Flag("Supplier Invoices", altID)
                        Else
                            nvcflag = Search_Data.v10Flag("SupplierInvoice", altID)
                        End If
                        ' A missing Warning key yields Nothing, which VB treats as equal to "", so
                        ' nothing is logged. A warning is logged under the type "Invoice", at
                        ' level 6 when Flagged is "1" and at level 7 otherwise.
                        If nvcflag("Warning") <> "" Then
                            Dim warningtype As Integer = 7
                            If nvcflag("Flagged") = "1" Then warningtype = 6
                            common.writeLogToTalreVo(logref & " (ReceiptID: " & display & ")", "Invoice", nvcflag("Warning"), warningtype, "")
                            If debug Then common.write_debug(name & " " & nvcflag("Warning"))
                        End If
                    End If
                End If

            Catch ex As Odbc.OdbcException

                ' Two MYOB messages count as warnings when not in test mode. InStr gives
                ' positions, Or combines them bitwise, and Not Checked becomes -1 or 0 when mixed
                ' with integers. For a "Job not found" match at position 12, 12 Or 0 = 12 and 12
                ' And -1 = 12, which is nonzero, so the branch runs. In test mode the And gives 0,
                ' and the message goes through normal error reporting instead.
                If (InStr(ex.Message, "Job not found in list of detail jobs; job ignored.") Or InStr(ex.Message, "Tax code missing; default code used")) And Not cb_testmode.Checked Then
                    ' The statement raised an OdbcException, but its transaction is still pending
                    ' on the open connection, so committing here keeps the imported invoice. This
                    ' path writes no Exported entry, runs no verification, and flags the record
                    ' directly, even though flagme was never set.
                    com.Transaction.Commit()
                    Dim nvcflag As New NameValueCollection
                    If V11 Then
                        nvcflag = Search_Data.v11Flag("Supplier Invoices", altID)
                    Else
                        nvcflag = Search_Data.v10Flag("SupplierInvoice", altID)
                    End If
                    If nvcflag("Warning") <> "" Then
                        Dim warningtype As Integer = 7
                        If nvcflag("Flagged") = "1" Then warningtype = 6
                        common.writeLogToTalreVo(logref & " (ReceiptID: " & display & ")", "Invoice", nvcflag("Warning"), warningtype, "")
                        If debug Then common.write_debug(name & " " & nvcflag("Warning"))
                    End If
                    m_objOdbcConn.Close()
                    ' Exit Try leaves the whole Try block, skipping the error reporting below, and
                    ' the loop moves on to the next row.
                    Exit Try
                End If
                ' Reduces the provider's text to MYOB's own message: split on "ODBC]", keep the
                ' last piece, trim leading spaces and drop a leading "- ". For a message such as
                ' "ERROR [HY000] [MYOB ODBC] - Invalid date." this leaves "Invalid date.". A
                ' message without "ODBC]" is used whole.
                Dim errorsplit() As String = Split(ex.Message, "ODBC]")
                Dim accounterror As String = ""
                Dim first = errorsplit(errorsplit.Length - 1)
                Dim trimmed As String = first.TrimStart(" ")
                ' A remainder of exactly "- " is left as it is, because the length test needs more
                ' than two characters.
                If trimmed.Length > 2 AndAlso trimmed.Substring(0, 2) = "- " Then
                    trimmed = trimmed.Substring(2)
                End If
                ' VB cases do not fall through, so an empty Case does nothing, and control reaches
                ' sosorry just after End Select whichever case matched. The list therefore only
                ' decides which messages get the account list appended, and an unlisted message is
                ' still reported the same way.
                Select Case trimmed

                    ' Only the cases that assign accounterror attach the quoted account list.
                    ' "Account Number may not be blank" has an empty body, so it is reported
                    ' without the list.
                    Case "Card ID may not be blank or invalid. Sale invoice not imported."
                    Case "Account Number may not be blank"
                    Case "Account Number is too long."
                        ' Appends the list built from cell 7, for example "Account Numbers
                        ' Specified: '1-1100', '6-2000'", or nothing after the colon when cell 7
                        ' could not be read.
                        accounterror = "Account Numbers Specified: " & accNumList
                    Case "Account Number must be numeric."
                        accounterror = "Account Numbers Specified: " & accNumList
                    Case "First digit of Account Number must be 1,2,3,4,5,6,8, or 9."
                        accounterror = "Account Numbers Specified: " & accNumList
                    Case "Duplicate Account Number."
                    Case "Item Number may not be blank."
                    Case "Item Number may not be more than 30 characters."
                    Case "Item Number contains invalid characters."
                    Case "Duplicate Item Number."
                    Case "Invalid date."
                    Case "Transactions dated before the beginning of your financial year may not be imported."
                    Case "Transactions dated before your conversion date may not be imported."
                    Case "Transactions dated before your ""Posting Complete"" date may not be imported."
                    Case "Invalid account number."
                        accounterror = "Account Numbers Specified: " & accNumList
                    Case "Account number not found in list of postable accounts."
                        accounterror = "Account Numbers Specified: " & accNumList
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
                    Case "Card not found."
                    Case "A non-zero amount requires an account."
                    Case "Item is not sold."
                    Case "Invalid tax amount."
                    Case "Invalid quantity."
                    Case "Insufficient quantity on hand."
                    Case "Item is not bought."
                    Case "Invalid detail date."
                    Case "Not a customer in card file."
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
                    Case "Payment Account must have cheque privileges."
                    Case "The Currency of the Deposit Account # must be local or same as Customer's."
                    Case "The Currency of the Payment Account # must be local or same as Supplier's."
                    Case "Invalid Customer PO #."
                    Case "Invalid Purchase #."
                    Case "The same invoice cannot receive multiple applications within one payment."
                    Case "The same bill cannot receive multiple applications within one bill payment."
                    Case "Invoice date not found."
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
                    Case "Duplicate Card ID found, Record not updated."
                    Case "Card ID does not match with a Customer card. Record not updated."
                    Case "Card ID does not match with a Supplier card. Record not updated."
                    Case "Card ID does not match with an Employee card. Record not updated."
                    Case "Card ID does not match with a Personal card. Record not updated."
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
                    Case "Customer not found. Sale invoice not imported."
                    Case "Card ID does not match with a Customer card. Sale invoice not imported"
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
                    Case "Account not found."
                        accounterror = "Account Numbers Specified: " & accNumList
                    Case "Account invalid."
                        accounterror = "Account Numbers Specified: " & accNumList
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
                    ' Both this case and Case Else jump to sosorry, the same place every other
                    ' case reaches by leaving the Select.
                    Case "Received quantity cannot exceed the Billed quantity"
                        GoTo sosorry
                    Case Else
                        GoTo sosorry
                End Select
sosorry:
                ' Every OdbcException not treated as a warning ends here. It is logged at level 3,
                ' with the record number followed by the receipt number in brackets.
                If accounterror = "" Then
                    txttoadd = "Error Posting: " & trimmed
                    common.writeLogToTalreVo(logref & "(" & display & ")", type, txttoadd, 3, "")
                Else
                    txttoadd = "Error Posting: " & trimmed & " " & accounterror
                    common.writeLogToTalreVo(logref & "(" & display & ")", type, txttoadd, 3, "")
                End If
                ' The counter increments through late-bound conversion. Since it starts at 0 and
                ' has just been raised, the test below always sees 1 or more and turns the label
                ' red.
                lbl_supinv_error.Text = lbl_supinv_error.Text + 1
                If lbl_supinv_error.Text >= 1 Then
                    lbl_supinv_error.BackColor = Color.Red
                Else
                    lbl_supinv_error.BackColor = Color.White
                End If
                ' Closing ends the connection after a failed row. ADO.NET rolls back a transaction
                ' still pending on a closed connection, and the next row can open the connection
                ' afresh.
                m_objOdbcConn.Close()
                If debug Then common.write_debug("SQL Connection #7 Closed")
            Catch ex As Exception
                ' Catches everything else, including the size-limit exception, failures from the
                ' duplicate, verify and flag routines, and non-ODBC errors. It logs the raw
                ' message at level 3 and counts it like an ODBC error.
                txttoadd = "Error Posting: " & ex.Message

                common.writeLogToTalreVo(logref & "(" & display & ")", type, txttoadd, 3, "")
                lbl_supinv_error.Text += 1
                If lbl_supinv_error.Text >= 1 Then
                    lbl_supinv_error.BackColor = Color.Red
                Else
                    lbl_supinv_error.BackColor = Color.White
                End If
                ' This Close is also reached when the connection was never opened, as with the
                ' size limit. Closing an already closed ADO.NET connection raises no error.
                m_objOdbcConn.Close()
            End Try
        Next
        ' Written once after the loop, including when stopme ended it early, stamped with the
        ' current local time.
        common.writeLogToTalreVo("", "Info", "Finished sending Supplier Invoices and Credits at " & Now.ToString, 9, "")
    End Sub
#End Region

End Class
