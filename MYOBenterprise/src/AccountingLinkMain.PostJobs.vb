Imports System.Data.Odbc
Partial Public Class AccountingLinkMain
    Inherits Form

    ''' <summary>
    ''' Exports or skips each "Job" row of dgv_view_data and flags it outside test mode, logging
    ''' each outcome. Errors from the export and flag steps are logged and counted per row, and the
    ''' loop moves on to the next row.
    ''' </summary>
    Public Sub post_jobs()
        ' Resets the error counter that the catch blocks increment through this label's text. It
        ' must hold a number before the loop starts.
        lbl_jobs_error.Text = 0
        lbl_jobs_error.BackColor = Color.White

        ' Debug output is written only when the debug flag is set. Every such line in this method
        ' is guarded the same way, so turning the flag off changes no export, skip or flag
        ' behaviour, only what reaches the debug output and the extra log entries.
        If debug = True Then common.write_debug("------------------------------")
        ' This heading is written once per call, before any row is read, so the debug output
        ' groups each run's entries under it.
        If debug = True Then common.write_debug("Exporting Jobs")

        Dim conn_jobs As String
        Dim cmd_exec1 As OdbcCommand
        ' trans is replaced for each exported row and is committed only on the success path. The
        ' catches close the connection without calling Rollback; closing an ODBC connection rolls
        ' back a transaction still pending on it, so a failed row leaves nothing half committed.
        Dim trans As OdbcTransaction
        ' job_counter rises once per skipped or exported "Job" row, before that row's work starts,
        ' so a row whose export then fails is still counted in the progress text. job_count is
        ' only read here; this method never sets it.
        Dim job_counter As Integer
        Dim err_no As Boolean

        ' The result of myobCS is used unchanged as the connection string of m_objOdbcConn, the
        ' one connection that every exported row below opens and closes in turn.
        conn_jobs = myobCS("")
        ' The connection string is set once, before the loop. OdbcConnection refuses a new
        ' ConnectionString while open, so this must run with the connection closed.
        m_objOdbcConn.ConnectionString = conn_jobs

        Dim newValue As String

        cmd_exec1 = New OdbcCommand()
        ' One command object is reused for every row; only its Transaction and CommandText change
        ' per export.
        cmd_exec1 = m_objOdbcConn.CreateCommand

        ' Both start fresh on every call, so progress numbers from an earlier run never carry into
        ' this one.
        job_counter = 0
        ' err_no is set again at the start of each row, so this first value matters only before
        ' the loop.
        err_no = False

        For Each r As DataGridViewRow In dgv_view_data.Rows
            ' The stop check runs before each row, so a row already started always finishes. The
            ' jump skips the remaining rows but still writes the finishing log line.
            If stopme = True Then
                ' Leaving the For Each with GoTo ends the enumeration. Rows after this one get no
                ' log entry of any kind, not even a skip, and only the finishing line is written.
                GoTo jobs_complete
            End If

            ' Columns 2 and 3 are read as dgvcbcell before the Try below. A cell of another type
            ' throws here, outside the per-row catches, and the exception leaves post_jobs instead
            ' of being logged against the row.
            Dim ck_never As dgvcbcell = r.Cells(2)
            ' Column 3 drives the skip branch and column 2 the export branch. The tests below
            ' convert each cell's Value to Boolean by late binding, and a Value of Nothing
            ' converts to False.
            Dim ck_ignore As dgvcbcell = r.Cells(3)
            ' Column 6 gives the default SQL text and column 4 the default record ID. Both are
            ' converted to String by late binding, and the collection in column 5 can replace them
            ' just below.
            Dim sqlString As String = r.Cells(6).Value
            ' dgv_recordID labels the row in every log entry. If column 4 is empty and no
            ' collection supplies a RecordNumber, the entries carry Nothing as the ID.
            Dim dgv_recordID As String = r.Cells(4).Value
            Dim hash As New Collections.Specialized.NameValueCollection
            ' Column 5 holds the per-row collection. When present, its SQL and RecordNumber
            ' entries replace the values read from columns 6 and 4.
            hash = r.Cells(5).Value

            ' If column 5 is empty, hash is Nothing and the lookup throws. The empty catch then
            ' keeps the values read from columns 6 and 4. If the collection exists but lacks a
            ' key, the lookup returns Nothing, and that Nothing replaces the column value.
            Try
                ' A NameValueCollection key that was added more than once returns all of its
                ' values joined by commas, and that joined text would then become the SQL sent for
                ' the row.
                sqlString = hash("SQL")
                ' The ID chosen here is the one used in every log entry, the debug text and the
                ' flag call for this row.
                dgv_recordID = hash("RecordNumber")
            Catch ex As Exception

            End Try

            newValue = ""
            ' err_no means "flag this record after the branches below". It is reset per row so
            ' that one row's outcome never flags the next.
            err_no = False
            ' Everything from the type test to the flag call sits inside this Try. A failure in
            ' one row is therefore logged against dgv_recordID, and the loop goes on with the next
            ' row.
            Try
                ' The comparison is late-bound. A row whose column 0 holds Nothing or any other
                ' text passes both If blocks with err_no still False, so it is not counted,
                ' logged, exported or flagged.
                If r.Cells(0).Value = "Job" Then
                    ' Column 3 takes precedence over column 2, so a row with both checked is
                    ' skipped and never exported. Outside test mode a skipped row is still
                    ' flagged, the same as an exported one.
                    If ck_ignore.Value Then
                        ' The skip branch raises the same counter as the export branch. If the
                        ' third of ten rows is skipped, the label reads "Skipping 3 of 10" and
                        ' then "Exporting 4 of 10" for the next one.
                        job_counter += 1
                        ' job_counter counts skipped and exported rows together against job_count.
                        lbl_job_loaded.Text = "Skipping " & job_counter.ToString & " of " & job_count.ToString
                        ' The skip entry is written whether or not debug is on, with 1 as its
                        ' fourth argument, unlike the debug-only entries below, which pass 10.
                        common.writeLogToTalreVo(dgv_recordID, "Job", "Skipping", 1, "")
                        ' DoEvents lets the form process pending messages, so the progress label
                        ' repaints during the loop.
                        Application.DoEvents()

                        ' The debug text written here is "Never Export", even though this branch
                        ' is chosen by column 3. It goes to both the debug output and the log.
                        If debug = True Then
                            txttoadd = "Never Export"
                            common.write_debug(txttoadd)
                            common.writeLogToTalreVo(dgv_recordID, "Job", txttoadd, 10, "")
                        End If

                        ' Test mode decides only whether the skipped record is flagged. Nothing is
                        ' executed against the connection in this branch either way.
                        If cb_testmode.Checked = True Then
                            err_no = False

                            If debug = True Then
                                txttoadd = "TEST MODE - RECORD NOT FLAGGED"
                                common.write_debug(txttoadd)
                                common.writeLogToTalreVo(dgv_recordID, "Job", txttoadd, 10, "")
                            End If
                        Else
                            ' A skipped row reaches the flag step here without any SQL having run,
                            ' so the connection is never opened for it.
                            err_no = True
                        End If
                    ElseIf ck_never.Value Then
                        ' A row reaches this branch only when column 3 converts to False and
                        ' column 2 to True. When both are False, the row gets no counter step, no
                        ' log entry and no flag.
                        job_counter += 1
                        ' The label is set before the DoEvents call below, so the form shows the
                        ' row being exported rather than the last one that finished.
                        lbl_job_loaded.Text = "Exporting " & job_counter.ToString & " of " & job_count.ToString

                        ' These debug entries name the record before the connection is opened, so
                        ' they appear even when the Open itself fails.
                        If debug = True Then
                            txttoadd = "Exporting"
                            ' The debug line carries the type and record ID in its text, while the
                            ' log entry carries the ID in its first argument instead.
                            common.write_debug(txttoadd & " " & "Job" & " " & dgv_recordID)
                            common.writeLogToTalreVo(dgv_recordID, "Job", txttoadd, 10, "")
                        End If

                        ' Messages handled during this call run before the connection is opened
                        ' for this row, not inside its transaction.
                        Application.DoEvents()

                        If debug = True Then common.write_debug("SQL Connection #6 Open")
                        ' Each export opens, commits and closes the connection itself. The
                        ' connection must therefore be closed when a row reaches this branch,
                        ' since Open on an open connection throws.
                        m_objOdbcConn.Open()
                        ' The transaction begins right after Open and covers this one statement
                        ' only. Each row commits on its own, so a later row's failure never undoes
                        ' an earlier row's commit.
                        trans = m_objOdbcConn.BeginTransaction()
                        ' ADO.NET requires a command on a connection with a pending local
                        ' transaction to carry that transaction. Without this assignment,
                        ' ExecuteNonQuery throws InvalidOperationException, which would land in
                        ' the general catch.
                        cmd_exec1.Transaction = trans
                        ' The row's whole SQL text is sent as one command. If sqlString is Nothing
                        ' or empty, ExecuteNonQuery throws InvalidOperationException rather than
                        ' OdbcException, so the general catch logs it and closes the connection.
                        cmd_exec1.CommandText = sqlString
                        ' If the statement fails, Commit, Close and the "Exported" log line are
                        ' all skipped. Control goes to the OdbcException catch, which closes the
                        ' connection. err_no stays False, so a failed record is never flagged.
                        cmd_exec1.ExecuteNonQuery()
                        ' Commit must come before Close, because Close rolls back a transaction
                        ' that is still pending and the statement would be lost.
                        trans.Commit()
                        ' Closing here leaves the connection closed for the next exported row's
                        ' Open.
                        m_objOdbcConn.Close()
                        ' "Exported" is logged only after the commit and close have both
                        ' succeeded.
                        common.writeLogToTalreVo(dgv_recordID, "Job", "Exported", 10, "")

                        If debug = True Then common.write_debug("SQL Connection #6 Closed")


                        ' Test mode still runs and commits the SQL. It only withholds the flag, so
                        ' the record stays unflagged.
                        If cb_testmode.Checked = True Then
                            err_no = False

                            ' This debug entry is the only trace that an exported record was
                            ' deliberately left unflagged; with debug off, the log shows
                            ' "Exported" and nothing more.
                            If debug = True Then
                                txttoadd = "TEST MODE - RECORD NOT FLAGGED"
                                common.write_debug(txttoadd)
                                common.writeLogToTalreVo(dgv_recordID, "Job", txttoadd, 10, "")
                            End If
                        Else
                            ' This line is reached only after ExecuteNonQuery, Commit and Close
                            ' have all returned, since any exception among them leaves the Try
                            ' before it.
                            err_no = True
                        End If

                    End If
                End If


                ' Flagging runs only after a successful commit, or after a skip outside test mode.
                ' Any exception raised in here lands in the catches below and is counted as an
                ' Error Posting, even though the export has already committed.
                If err_no = True Then
                    ' V11 chooses between the two flag calls. Each one receives this row's ID and
                    ' returns a NameValueCollection that is read the same way.
                    If V11 = True Then
                        Dim results As New Collections.Specialized.NameValueCollection
                        ' The v11 path passes "Jobs" and the record ID with every RegexObj match
                        ' removed. The v10 path passes "Job" and the ID unchanged.
                        results = Search_Data.v11Flag("Jobs", RegexObj.Replace(dgv_recordID, ""))

                        ' A missing "Warning" key gives Nothing, which VB's = treats as equal to
                        ' "", so no warning is logged. The level is 6 when "Flagged" is "1" and 7
                        ' otherwise.
                        If Not results("Warning") = "" Then
                            ' The warning is logged against the unmodified dgv_recordID, not the
                            ' RegexObj-stripped ID that was passed to v11Flag.
                            common.writeLogToTalreVo(dgv_recordID, "Job", results("Warning"), If(results("Flagged") = "1", 6, 7), "")
                            If debug = True Then common.write_debug(results("Warning"))
                        End If

                    Else
                        Dim results As New Collections.Specialized.NameValueCollection
                        ' On this path the type argument is the singular "Job", and the ID goes
                        ' through without any RegexObj change.
                        results = Search_Data.v10Flag("Job", dgv_recordID)

                        ' As on the v11 path, a missing or empty Warning writes no log entry, so a
                        ' successful flag leaves no line of its own in the log.
                        If Not results("Warning") = "" Then
                            common.writeLogToTalreVo(dgv_recordID, "Job", results("Warning"), If(results("Flagged") = "1", 6, 7), "")
                            ' The debug copy is written only alongside a logged warning, never for
                            ' a flag that returned no warning.
                            If debug = True Then common.write_debug(results("Warning"))
                        End If
                    End If
                End If

            Catch err_myob As OdbcException

                ' These locals exist only inside this catch, so each ODBC error is parsed from its
                ' own message alone.
                Dim err_array As String()
                Dim error_msg As String
                Dim error_ext_msg As String
                ' The driver puts bracketed prefixes ahead of the message text. Splitting on
                ' "ODBC]" and keeping the last piece keeps only what follows the final prefix. A
                ' message without that marker is kept whole. Example: "[X][ODBC] - Invalid date."
                ' splits into "[X][" and " - Invalid date.", and the trim and dash removal below
                ' reduce the last piece to "Invalid date.".
                err_array = Split(err_myob.Message, "ODBC]")
                ' Starts empty for each error. The logging at the end appends it, after a space,
                ' only when it holds text.
                error_ext_msg = ""
                ' TrimStart removes only leading spaces. The rest of the text, including its final
                ' period, must match a case exactly.
                error_msg = err_array(err_array.Length - 1).TrimStart(" "c)

                ' The length test guards Substring(0, 2). A text of exactly "- " is left as it is
                ' rather than being cut to an empty string.
                If error_msg.Length > 2 Then
                    ' Only one leading "- " is removed. "- - Duplicate card." becomes "- Duplicate
                    ' card." and then matches no case.
                    If error_msg.Substring(0, 2) = "- " Then
                        ' Substring(2) keeps everything after the dash and space, so "- Duplicate
                        ' card." becomes "Duplicate card.", which the Select can match.
                        error_msg = error_msg.Substring(2)
                    End If
                End If

                ' Cases compare the whole cleaned text. The split, trim and dash removal above
                ' must therefore run first, or no case can match. VB cases never fall through, so
                ' the empty first case ends the Select just as Exit Select does.
                Select Case error_msg
                    Case "Card ID may not be blank or invalid. Sale invoice not imported."
                    ' Each Case holds one exact message text. A message with extra words after the
                    ' listed text, or with a different final character, matches no case. This text
                    ' has no final period, so only a message without one matches it.
                    Case "Account Number may not be blank"
                        Exit Select
                    Case "Account Number is too long."
                        Exit Select
                    Case "Account Number must be numeric."
                        Exit Select
                    ' The list of digits is part of the text. The similar case further down that
                    ' ends "1,2,3." is a separate message, and each case matches only its own
                    ' wording.
                    Case "First digit of Account Number must be 1,2,3,4,5,6,8, or 9."
                        Exit Select
                    Case "Duplicate Account Number."
                        Exit Select
                    Case "Item Number may not be blank."
                        Exit Select
                    Case "Item Number may not be more than 30 characters."
                        Exit Select
                    Case "Item Number contains invalid characters."
                        Exit Select
                    Case "Duplicate Item Number."
                        Exit Select
                    ' Short texts such as this one also match only when the whole cleaned message
                    ' is exactly these words, with nothing before or after them.
                    Case "Invalid date."
                        Exit Select
                    Case "Transactions dated before the beginning of your financial year may not be imported."
                        Exit Select
                    Case "Transactions dated before your conversion date may not be imported."
                        Exit Select
                    ' Each doubled quote mark stands for one quote character, so this case matches
                    ' a message with Posting Complete in quotes.
                    Case "Transactions dated before your ""Posting Complete"" date may not be imported."
                        Exit Select
                    Case "Invalid account number."
                        Exit Select
                    Case "Account number not found in list of postable accounts."
                        Exit Select
                    Case "Invalid debit amount."
                        Exit Select
                    Case "Invalid credit amount."
                        Exit Select
                    Case "Each line must have debit or credit, but not both."
                        Exit Select
                    Case "Unbalanced transaction."
                        Exit Select
                    Case "Company Name contains invalid characters."
                        Exit Select
                    Case "First Name contains invalid characters."
                        Exit Select
                    Case "Last Name contains invalid characters."
                        Exit Select
                    Case "Co./Last Name may not be blank."
                        Exit Select
                    Case "Duplicate card."
                        Exit Select
                    Case "Invalid amount."
                        Exit Select
                    Case "Card not found."
                        Exit Select
                    Case "A non-zero amount requires an account."
                        Exit Select
                    Case "Item is not sold."
                        Exit Select
                    Case "Invalid tax amount."
                        Exit Select
                    Case "Invalid quantity."
                        Exit Select
                    Case "Insufficient quantity on hand."
                        Exit Select
                    Case "Item is not bought."
                        Exit Select
                    Case "Invalid detail date."
                        Exit Select
                    Case "Not a customer in card file."
                        Exit Select
                    Case "Not a supplier in card file."
                        Exit Select
                    Case "Freight amount invalid."
                        Exit Select
                    ' Matching is character for character, including the spacing exactly as
                    ' written here.
                    Case "Invalid freight GSTamount."
                        Exit Select
                    Case "Default account for freight charges not specified."
                        Exit Select
                    Case "Income account must be specified for each item."
                        Exit Select
                    Case "Inventory Asset account must be specified for each inventoried item."
                        Exit Select
                    Case "Expense account must be specified for each non-inventoried item."
                        Exit Select
                    Case "Cost of Sales account must be specified for each inventoried item."
                        Exit Select
                    Case "Tax may not be charged on a 0.00 dollar amount."
                        Exit Select
                    Case "No account specified for Tax collected."
                        Exit Select
                    Case "No account specified for Tax paid."
                        Exit Select
                    Case "Insufficient inventory value."
                        Exit Select
                    Case "Excessive inventory value."
                        Exit Select
                    Case "Account Name contains invalid characters."
                        Exit Select
                    Case "Invalid transaction amount."
                        Exit Select
                    Case "Activity ID not found."
                        Exit Select
                    Case "Employee Card not found."
                        Exit Select
                    Case "Customer not found."
                        Exit Select
                    Case "Invalid Rate."
                        Exit Select
                    Case "Invalid Units."
                        Exit Select
                    Case "Employee may not be blank."
                        Exit Select
                    Case "Activity ID may not be blank."
                        Exit Select
                    Case "Date may not be blank."
                        Exit Select
                    Case "Duplicate Slip ID#."
                        Exit Select
                    Case "Duplicate Activity ID."
                        Exit Select
                    Case "Activity ID contains invalid characters."
                        Exit Select
                    Case "Activity ID may not be more than 30 characters."
                        Exit Select
                    Case "Employee Co./Last Name may not be blank."
                        Exit Select
                    Case "Employee Co./Last Name is too long or contains invalid characters."
                        Exit Select
                    Case "Employee First Name is too long or contains invalid characters."
                        Exit Select
                    Case "Customer Co./Last Name is too long or contains invalid characters."
                        Exit Select
                    Case "Customer Card not found."
                        Exit Select
                    Case "Customer Co./Last Name cannot be blank; activity is chargeable."
                        Exit Select
                    Case "Customer First Name is too long or contains invalid characters."
                        Exit Select
                    Case "Invalid unit amount."
                        Exit Select
                    Case "Currency code is too long or contains invalid characters."
                        Exit Select
                    Case "Transactions in foreign currency attached to card."
                        Exit Select
                    Case "Currency Code not found in the currency list."
                        Exit Select
                    Case "Multiple currencies specified."
                        Exit Select
                    Case "The invoice's currency code is different than the customer's currency code."
                        Exit Select
                    Case "Transactions in foreign currency attached to account."
                        Exit Select
                    Case "No exchange account specified."
                        Exit Select
                    Case "Account type of the exchange account cannot be different than the account type of the foreign account."
                        Exit Select
                    Case "Exchange account must be a local currency account."
                        Exit Select
                    Case "Exchange account is not present in the accounts list."
                        Exit Select
                    Case "Currency code of transaction cannot be different from the currency code of the allocation account."
                        Exit Select
                    Case "Tax account linked account is missing."
                        Exit Select
                    Case "The PO's currency code is different than the supplier's currency code."
                        Exit Select
                    Case "Customer and Salesman have different foreign currencies."
                        Exit Select
                    Case "Foreign currency linked accounts missing."
                        Exit Select
                    Case "Activity is not chargeable."
                        Exit Select
                    Case "First digit of Account Number must be 1,2,3."
                        Exit Select
                    Case "Invalid Tax code for this transaction."
                        Exit Select
                    Case "Level 1 header account cannot be foreign."
                        Exit Select
                    Case "Exchange account is already a linked account to a foreign account."
                        Exit Select
                    Case "Ex-Tax Amount and Inc-Tax Amount are invalid or blank."
                        Exit Select
                    Case "Only One LCT amount can exist within the same invoice set."
                        Exit Select
                    Case "Invalid Tax Code when Bought for this Item."
                        Exit Select
                    Case "Invalid Tax Code when Sold for this Item."
                        Exit Select
                    Case "Invalid Amount Paid."
                        Exit Select
                    Case "Linked Cheque Account for undeposited funds is missing."
                        Exit Select
                    Case "Linked Cheque Account for customer receipts is missing."
                        Exit Select
                    Case "Linked Cheque Account for customer receipts in the foreign currency is missing."
                        Exit Select
                    Case "Linked Liability Account for customer deposits is missing."
                        Exit Select
                    Case "Linked Liability Account for customer deposits in the foreign currency is missing."
                        Exit Select
                    Case "Linked Cheque Account for making supplier payments is missing."
                        Exit Select
                    Case "Linked Cheque Account for making supplier payments in the foreign currency is missing."
                        Exit Select
                    Case "Linked Asset Account for paid deposits is missing."
                        Exit Select
                    Case "Linked Asset Account for deposits paid in the foreign currency is missing."
                        Exit Select
                    Case "Card ID contains invalid characters."
                        Exit Select
                    Case "Activity ID or Item Number not found."
                        Exit Select
                    Case "The Tax Code Field is required for this import."
                        Exit Select
                    Case "The Tax Code is invalid."
                        Exit Select
                    Case "The Tax Type Field is required for this import."
                        Exit Select
                    Case "Tax type not found."
                        Exit Select
                    Case "The rate for the tax code is required for this import."
                        Exit Select
                    Case "Invalid tax code rate."
                        Exit Select
                    Case "The Consolidated Tax Code Field is required for this import."
                        Exit Select
                    Case "The Consolidated Tax Code is invalid."
                        Exit Select
                    Case "The Sub-tax Code Field is required for this import."
                        Exit Select
                    Case "Sub-tax Code not found."
                        Exit Select
                    Case "A particular tax code may not be included twice in one consolidated code."
                        Exit Select
                    Case "A consolidated tax code may not be an element of another consolidated code."
                        Exit Select
                    Case "Only One LCT Deposit per Transaction."
                        Exit Select
                    Case "Duplicate Deposit ID Number."
                        Exit Select
                    Case "Duplicate Cheque ID Number."
                        Exit Select
                    Case "The Tax Code is invalid; Importing Cancelled."
                        Exit Select
                    Case "Mandatory Inc-Tax Amount is invalid or blank."
                        Exit Select
                    Case "Mandatory Inc-Tax Freight Amount is invalid or blank."
                        Exit Select
                    Case "Tax Code already exists; rejected."
                        Exit Select
                    Case "This Import requires Time Billing component."
                        Exit Select
                    Case "Tax Type not found."
                        Exit Select
                    ' As in the Posting Complete case, the doubled quotes match single quote
                    ' characters around Lock Period.
                    Case "Transactions dated before your ""Lock Period"" date may not be imported."
                        Exit Select
                    Case "Activity ID/Item Number may not be blank."
                        Exit Select
                    Case "The currency of linked accounts cannot be changed."
                        Exit Select
                    Case "Disbursement is Electronic Payment. Supplier or Employee card required."
                        Exit Select
                    Case "Invoice # not found."
                        Exit Select
                    Case "Purchase # not found."
                        Exit Select
                    Case "Payments are not allowed on quotes & credits."
                        Exit Select
                    Case "Payments are not allowed on quotes & debits."
                        Exit Select
                    Case "The card attached to the invoice is not the same as the card attached to the payment."
                        Exit Select
                    Case "The card attached to the purchase is not the same as the card attached to the payment."
                        Exit Select
                    Case "A value must exist within either the Invoice # or Customer PO # fields."
                        Exit Select
                    Case "A value must exist within either the Purchase # or Supplier's # fields."
                        Exit Select
                    Case "Multiple Co/Last Names found."
                        Exit Select
                    Case "Multiple First Names found."
                        Exit Select
                    Case "Deposit Account must have cheque privileges."
                        Exit Select
                    Case "Payment Account must have cheque privileges."
                        Exit Select
                    Case "The Currency of the Deposit Account # must be local or same as Customer's."
                        Exit Select
                    Case "The Currency of the Payment Account # must be local or same as Supplier's."
                        Exit Select
                    Case "Invalid Customer PO #."
                        Exit Select
                    Case "Invalid Purchase #."
                        Exit Select
                    Case "The same invoice cannot receive multiple applications within one payment."
                        Exit Select
                    Case "The same bill cannot receive multiple applications within one bill payment."
                        Exit Select
                    Case "Invoice date not found."
                        Exit Select
                    Case "Bill date not found."
                        Exit Select
                    Case "Customer PO # not found."
                        Exit Select
                    Case "Supplier # not found."
                        Exit Select
                    Case "Invalid Customer PO #."
                        Exit Select
                    Case "Invalid Supplier #."
                        Exit Select
                    Case "Amount Applied is invalid or blank."
                        Exit Select
                    Case "The Receive Payments currency code is different than the Customer's currency code."
                        Exit Select
                    Case "The Pay Bills currency code is different than the Supplier's currency code."
                        Exit Select
                    Case "Linked Asset Account for customer receivables is missing."
                        Exit Select
                    Case "Linked Asset Account for customer receivables in the foreign currency is missing."
                        Exit Select
                    Case "Linked Liability Account for supplier payables is missing."
                        Exit Select
                    Case "Linked Liability Account for supplier payables in the foreign currency is missing."
                        Exit Select
                    Case "The customer's number doesn't match number on invoice."
                        Exit Select
                    Case "The supplier's number doesn't match number on purchase."
                        Exit Select
                    Case "Linked account for discounts given is missing."
                        Exit Select
                    Case "Linked account for discounts given in the foreign currency is missing."
                        Exit Select
                    Case "Linked account for discounts taken is missing."
                        Exit Select
                    Case "Linked account for discounts taken in the foreign currency is missing."
                        Exit Select
                    ' The cases cover messages for many kinds of record, not only jobs. A job
                    ' export rejected with any of these texts is logged the same way below.
                    Case "Job not found in list of detail jobs."
                        Exit Select
                    Case "Multiple jobs may not be imported."
                        Exit Select
                    Case "A cost centre is required."
                        Exit Select
                    Case "A valid entry must exist within either the Co./Last Name or CardID fields."
                        Exit Select
                    Case "Duplicate Card ID found, Record not updated."
                        Exit Select
                    Case "Card ID does not match with a Customer card. Record not updated."
                        Exit Select
                    Case "Card ID does not match with a Supplier card. Record not updated."
                        Exit Select
                    Case "Card ID does not match with an Employee card. Record not updated."
                        Exit Select
                    Case "Card ID does not match with a Personal card. Record not updated."
                        Exit Select
                    ' Job number messages get no handling of their own; they reach the same
                    ' logging as every other text.
                    Case "Job Number may not be blank."
                        Exit Select
                    Case "Job Number contains invalid characters."
                        Exit Select
                    Case "Duplicate Job Number."
                        Exit Select
                    Case "File is busy; Import did not start."
                        Exit Select
                    ' Several texts from here on have no final period, so a driver message that
                    ' ends in one matches none of them.
                    Case "Account number prefix does not match Account Type"
                        Exit Select
                    Case "Duplicate Invoice Number"
                        Exit Select
                    Case "Duplicate Customer PO number"
                        Exit Select
                    Case "Account Type is too long or contains invalid characters. Duplicate account number"
                        Exit Select
                    Case "Exchange account cannot be a header account."
                        Exit Select
                    Case "Exchange account must be a postable account"
                        Exit Select
                    Case "Duplicate Purchase Order Number"
                        Exit Select
                    Case "Sub-Job Number contains invalid characters"
                        Exit Select
                    Case "Customer not found. Sale invoice not imported."
                        Exit Select
                    Case "Card ID does not match with a Customer card. Sale invoice not imported"
                        Exit Select
                    Case "Duplicate Supplier Invoice Number"
                        Exit Select
                    Case "Tax code does not allow Non-GST amounts"
                        Exit Select
                    Case "Tax code does not allow GST amounts"
                        Exit Select
                    Case "Tax code does not allow LCT amounts"
                        Exit Select
                    Case "Tax code does not allow Freight Non-GST amounts"
                        Exit Select
                    Case "Tax code does not allow Freight GST amounts"
                        Exit Select
                    Case "Tax code does not allow Freight LCT amounts"
                        Exit Select
                    ' Long texts must match in full, including the dollar figure and the absence
                    ' of a final period.
                    Case "The Ex-Tax Amount must equal the Inc-tax Amount within the first line of a Spend Money transaction"
                        Exit Select
                    Case "A Tax Code cannot be applied to the first line of a Spend Money Transaction"
                        Exit Select
                    Case "The Non GST/Import Duty Amount must be $0.00 within the first line of a Spend Money Transaction"
                        Exit Select
                    Case "The GST Amount must be $0.00 within the first line of a Spend Money Transaction"
                        Exit Select
                    Case "The Import Duty Amount must be $0.00 within the first line of a Spend Money Transaction"
                        Exit Select
                    Case "The Ex-Tax Amount must equal the Inc-tax Amount within the first line of a Receive Money transaction"
                        Exit Select
                    Case "A Tax Code cannot be applied to the first line of a Receive Money Transaction"
                        Exit Select
                    Case "The Non GST/LCT Amount must be $0.00 within the first line of a Receive Money Transaction"
                        Exit Select
                    Case "The GST Amount must be $0.00 within the first line of a Receive Money Transaction"
                        Exit Select
                    Case "The Import Duty Amount must be $0.00 within the first line of a Receive Money Transaction"
                        Exit Select
                    ' A message's wording decides which case matches, never its meaning, so two
                    ' texts that mean the same thing need two cases.
                    Case "Account number has no match."
                        Exit Select
                    Case "Budgets cannot be imported for Header Accounts."
                        Exit Select
                    Case "Account already has budget information."
                        Exit Select
                    Case "Payroll Category may not be blank."
                        Exit Select
                    Case "Employee must be of local currency."
                        Exit Select
                    Case "Payroll category contains invalid characters."
                        Exit Select
                    Case "This Import requires Payroll component."
                        Exit Select
                    Case "Payroll category not found."
                        Exit Select
                    Case "Payroll category is not linked to employee."
                        Exit Select
                    Case "Payroll category is not an hourly wage category."
                        Exit Select
                    Case "Location ID may not be more than 10 characters."
                        Exit Select
                    Case "Location ID contains invalid characters."
                        Exit Select
                    Case "Location ID not found in the location list."
                        Exit Select
                    Case "Order quantity must be numeric."
                        Exit Select
                    Case "Billed quantity must be numeric."
                        Exit Select
                    Case "Billed quantity cannot exceed the Received quantity."
                        Exit Select
                    Case "Insufficient quantity at Location specified."
                        Exit Select
                    Case "Location ID may not be blank."
                        Exit Select
                    Case "Location may not be blank."
                        Exit Select
                    Case "Received quantity must be numeric."
                        Exit Select
                    Case "Location invalid on Quote."
                        Exit Select
                    Case "Location invalid on non-inventoried item."
                        Exit Select
                    Case "Location is not a sell or ship from location."
                        Exit Select
                    Case "No location specified; default location cannot be substituted due to insufficient quantity."
                        Exit Select
                    Case "Received quantity on order cannot be less than zero."
                        Exit Select
                    Case "Received quantity cannot exceed the Ordered quantity."
                        Exit Select
                    Case "Co/Last Name blank or invalid. Sale invoice not imported."
                        Exit Select
                    Case "Co/Last Name blank or invalid. Purchase order not imported."
                        Exit Select
                    Case "Card ID blank or invalid. Sale invoice not imported."
                        Exit Select
                    Case "Card ID blank or invalid. Purchase order not imported."
                        Exit Select
                    Case "Record ID blank or invalid. Sale invoice not imported."
                        Exit Select
                    Case "Record ID blank or invalid. Purchase order not imported."
                        Exit Select
                    Case "Supplier not found. Purchase order not imported."
                        Exit Select
                    Case "More than 1 customer found. Sale invoice not imported."
                        Exit Select
                    Case "More than 1 supplier found. Purchase order not imported."
                        Exit Select
                    Case "Co/Last Name blank or invalid. Receive payment not imported."
                        Exit Select
                    Case "Co/Last Name blank or invalid. Pay bill not imported."
                        Exit Select
                    Case "Card ID blank or invalid. Receive payment not imported."
                        Exit Select
                    Case "Card ID blank or invalid. Pay bill not imported."
                        Exit Select
                    Case "Record ID blank or invalid. Receive payment not imported."
                        Exit Select
                    Case "Record ID blank or invalid. Pay bill not imported."
                        Exit Select
                    Case "Customer not found. Receive payment not imported."
                        Exit Select
                    Case "Supplier not found. Pay bill not imported."
                        Exit Select
                    Case "More than 1 customer found. Receive payment not imported."
                        Exit Select
                    Case "More than 1 supplier found. Pay bill not imported."
                        Exit Select
                    Case "Co/Last Name blank or invalid. Spend money transaction not imported."
                        Exit Select
                    Case "Card ID blank or invalid. Spend money transaction not imported."
                        Exit Select
                    Case "Record ID blank or invalid. Spend money transaction not imported."
                        Exit Select
                    Case "Card not found. Spend money transaction not imported."
                        Exit Select
                    Case "More than 1 card found. Spend money not imported."
                        Exit Select
                    Case "Emp. Co/Last Name blank or invalid. Activity slip not imported."
                        Exit Select
                    Case "Emp. Card ID blank or invalid. Activity slip not imported."
                        Exit Select
                    Case "Emp. Record ID blank or invalid. Activity slip not imported."
                        Exit Select
                    Case "Employee/Supplier not found. Activity slip not imported."
                        Exit Select
                    Case "More than 1 employee/supplier found. Activity slip not imported."
                        Exit Select
                    Case "Co/Last Name blank or invalid. Card not imported/updated."
                        Exit Select
                    Case "Record ID does not match with a Customer card. Record not updated."
                        Exit Select
                    Case "Record ID does not match with a Supplier card. Record not updated."
                        Exit Select
                    Case "Record ID does not match with an Employee card. Record not updated."
                        Exit Select
                    Case "Record ID does not match with a Personal card. Record not updated."
                        Exit Select
                    Case "Card ID blank or invalid. Card not imported/updated."
                        Exit Select
                    Case "Record ID blank or invalid. Card not updated."
                        Exit Select
                    Case "Item not found."
                        Exit Select
                    Case "Item is not inventoried."
                        Exit Select
                    Case "Location not found."
                        Exit Select
                    Case "The combination of Quantity, Unit Cost and Amounts values is invalid."
                        Exit Select
                    Case "You may not transfer more items than you have on hand."
                        Exit Select
                    Case "If an item has a positive on-hand quantity, its value must be positive or zero."
                        Exit Select
                    Case "If you have no items on hand, the value of your stock must be zero."
                        Exit Select
                    Case "No Account specified."
                        Exit Select
                    Case "Account not found."
                        Exit Select
                    Case "Account invalid."
                        Exit Select
                    Case "Category not found."
                        Exit Select
                    Case "Custom List Name may not be blank."
                        Exit Select
                    Case "Custom List Name contains invalid characters."
                        Exit Select
                    Case "Type may not be blank."
                        Exit Select
                    Case "Invalid Type."
                        Exit Select
                    Case "Number may not be blank."
                        Exit Select
                    Case "Invalid Number."
                        Exit Select
                    Case "Duplicate Custom List record."
                        Exit Select
                    Case "Duplicate Custom List record. Update Custom List Name may not be blank."
                        Exit Select
                    Case "Duplicate Custom List record. Update Custom List Name contains invalid characters."
                        Exit Select
                    Case "At least one of the fields Co./Last Name, Card ID or Card Record ID must contain a value."
                        Exit Select
                    Case "act log not imported."
                        Exit Select
                    Case "Card not found. Contact log not imported."
                        Exit Select
                    Case "More than 1 card found. Contact log not imported."
                        Exit Select
                    Case "Contact Log Record ID may not be blank. Contact log not imported."
                        Exit Select
                    Case "Duplicate Contact Log."
                        Exit Select
                    Case "Employee not found. Timesheet not imported."
                        Exit Select
                    Case "More than 1 employee found. Timesheet not imported."
                        Exit Select
                    Case "Emp. Co./Last Name may not be blank. Timesheet not imported."
                        Exit Select
                    Case "Emp. Card ID may not be blank. Timesheet not imported."
                        Exit Select
                    Case "Emp. Record ID may not be blank. Timesheet not imported."
                        Exit Select
                    Case "Linked Liability account for Item Receipts is missing."
                        Exit Select
                    ' After the last case, a message that matched none of them leaves the Select
                    ' unchanged. In every case, error_msg reaches the logging below just as it was
                    ' cleaned above.
                    Case "Received quantity cannot exceed the Billed quantity"
                        Exit Select
                End Select

                ' The cleaned text, not the raw driver message, goes into the log, so the
                ' bracketed prefixes never appear there.
                If error_ext_msg = "" Then
                    ' The "Error Posting: " prefix is the same in both catches, so every failure
                    ' of a row carries it in the log.
                    txttoadd = "Error Posting: " & error_msg
                    ' Both catches log errors against the row's record ID with 3 as the fourth
                    ' argument.
                    common.writeLogToTalreVo(dgv_recordID, "Job", txttoadd, 3, "")
                Else
                    txttoadd = "Error Posting: " & error_msg & " " & error_ext_msg
                    ' This form differs only in appending error_ext_msg after a single space.
                    common.writeLogToTalreVo(dgv_recordID, "Job", txttoadd, 3, "")
                End If

                ' The label text doubles as the error counter. With late binding, "0" + 1 is added
                ' as numbers and stored back as "1", and the >= test compares numerically.
                ' Anything written to this label must stay numeric, or the increment throws.
                lbl_jobs_error.Text += 1

                If lbl_jobs_error.Text >= 1 Then
                    ' The label turns red at the first error of the run and stays red until the
                    ' next call resets it.
                    lbl_jobs_error.BackColor = Color.Red
                Else
                    lbl_jobs_error.BackColor = Color.White
                End If

                ' Closes the connection left open when Execute or Commit failed, so the next
                ' exported row can Open it again.
                m_objOdbcConn.Close()
                ' Written only when debug is on; the Close above runs either way.
                If debug = True Then common.write_debug("SQL Connection #6 Closed")
            Catch ex As Exception
                ' This catch handles every exception that is not an OdbcException, such as a
                ' failed conversion, a failed flag call or a missing SQL text. VB tests catches in
                ' order, so it must stay after the OdbcException catch. The raw message is logged
                ' without any prefix stripping.
                txttoadd = "Error Posting: " & ex.Message
                common.writeLogToTalreVo(dgv_recordID, "Job", txttoadd, 3, "")
                ' The ODBC catch adds to this same label counter, so the count covers both kinds
                ' of failure.
                lbl_jobs_error.Text += 1

                ' The same numeric comparison as in the ODBC catch; the label goes red after this
                ' run's first error of either kind.
                If lbl_jobs_error.Text >= 1 Then
                    lbl_jobs_error.BackColor = Color.Red
                Else
                    lbl_jobs_error.BackColor = Color.White
                End If

                ' Closes the connection if it was left open, so the next exported row can Open it again.
                m_objOdbcConn.Close()
            End Try
        Next

' Reached either when the loop finishes or by the stop jump. Rows not yet reached after a stop
' leave no log entry.
jobs_complete:

        ' Written both after the last row and after a stop jump.
        common.writeLogToTalreVo("", "Info", "Finished sending Jobs at " & Now.ToString, 9, "")

    End Sub
End Class
