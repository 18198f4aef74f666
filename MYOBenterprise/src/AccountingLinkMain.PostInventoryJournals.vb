Imports System.Data.Odbc
Imports System.Management
Imports System.Security
Imports System.IO
Imports Newtonsoft.Json
Imports System.Collections.Specialized
Partial Public Class AccountingLinkMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Posts each "Inventory" row of the grid to the accounting package, one committed transaction
    ''' per row, then flags the row in the job system. A failing row is logged and counted, and the
    ''' loop moves on, so journals posted earlier stay committed.
    ''' </summary>
    Public Sub post_inventory_journals()
        ' The label text doubles as the error counter. Later "+ 1" converts the text to a number,
        ' so it must always hold a plain number, starting at 0.
        lbl_inventory_error.Text = 0
        ' Resets the colour along with the count, so a run with no errors shows white even if the
        ' previous run turned it red. Red returns only through the error paths below, and each of
        ' them repaints the label right after incrementing the count.
        lbl_inventory_error.BackColor = Color.White
        ' Both header lines go only to the debug output. Progress for each journal later goes to
        ' the debug output and, in debug mode, also to writeLogToTalreVo.
        If debug = True Then common.write_debug("------------------------------")
        If debug = True Then common.write_debug("Exporting Inventory Journals")


        ' The connection string is set once here; the connection itself is opened and closed per
        ' journal inside the loop.
        Dim myconstr As String = myobCS("")
        ' An OdbcConnection accepts a new connection string only while it is closed, so this sub
        ' expects m_objOdbcConn to be closed on entry. The success path and both handlers close it
        ' again before the next row, which keeps that true for the rows that follow and for the
        ' next run.
        m_objOdbcConn.ConnectionString = myconstr


        Dim objPvOdbcCmd As New OdbcCommand

        ' One command object serves the whole run. It stays bound to m_objOdbcConn across each
        ' Close and Open, and every posted row overwrites its Transaction and CommandText before
        ' executing, so no statement runs under a transaction from an earlier row.
        objPvOdbcCmd = m_objOdbcConn.CreateCommand

        ' Holds the transaction of the row being posted. A new one is begun after every Open,
        ' because a transaction ends with its Commit or with the Close that discards it, and
        ' cannot be reused for the next row.
        Dim objPvOdbcTrans As OdbcTransaction
        ' Decides, for each row, whether the job system is told the record is done. The posting
        ' branch and the duplicate branch set it, and it is read once at the end of the inventory
        ' block.
        Dim exported As Boolean = False
        Dim the_col As dgvcbcell
        Dim the_dgvb As dgvcbcell
        ' Declared outside the loop, so it keeps counting across rows, unlike the per-row strings
        ' declared inside the loop.
        Dim i As Integer = 0
        ' Rows are handled in grid order and independently of each other. A failure in one row
        ' does not undo journals already committed.
        For Each row As DataGridViewRow In dgv_view_data.Rows
            ' The stop request is checked only between rows, so a journal already being posted
            ' completes before the loop ends.
            If stopme Then Exit For
            ' Cells 2 and 3 must hold dgvcbcell instances. These casts run before the per-row Try,
            ' so a cell of another type raises an exception that leaves the sub. That skips the
            ' remaining rows and save_inv_journal.
            the_col = CType(row.Cells(2), dgvcbcell)
            the_dgvb = CType(row.Cells(3), dgvcbcell)
            ' Declared inside the loop with an initial value, so every row starts from empty
            ' strings. A row whose parameters cannot be read never inherits the SQL or record
            ' number of the row before it.
            Dim sql_string As String = ""
            Dim record_number As String = ""
            Dim INI_Type As String = ""


            Dim MyParameters As New NameValueCollection

            ' Column 5 holds the row's parameters: the posting SQL under "SQL" and the journal id
            ' under "RecordNumber".
            MyParameters = row.Cells(5).Value
            ' If the cell holds no collection, the lookup throws and the exception is swallowed,
            ' leaving both strings empty. A missing key likewise yields Nothing.
            Try
                ' A missing or empty SQL entry is not caught here. If the duplicate check lets the
                ' row through, the empty text reaches ExecuteNonQuery after the connection is
                ' opened and a transaction is begun. It fails there, and the general handler below
                ' logs it, counts it and closes the connection.
                sql_string = MyParameters("SQL")
                ' The record number is the key for the duplicate check, every log call, the
                ' exported track and the flag call. An empty value still flows through all of them
                ' unchanged.
                record_number = MyParameters("RecordNumber")
            Catch ex As Exception

            End Try

            ' Reset for every row so a flag decision never carries over from the previous row, in
            ' particular when this row throws before deciding.
            exported = False

            ' The Try wraps the whole inventory block. Errors from the post, the logging and the
            ' flag calls therefore end in one of the two handlers below instead of ending the
            ' loop, and the next row is still processed.
            Try

                ' Other row types are skipped without touching the counter, so i counts inventory
                ' rows only. With inventory_count at 7, the third inventory row shows "Exporting 3
                ' of 7".
                If row.Cells(0).Value = "Inventory" Then
                    i = i + 1
                    ' The & operator turns inventory_count into text, so the label shows whatever
                    ' total that member holds, next to the running count of inventory rows.
                    lbl_inventory_loaded.Text = "Exporting " & i.ToString & " of " & inventory_count
                    ' Lets the form repaint the progress label and handle pending input while the
                    ' loop runs on the UI thread.
                    Application.DoEvents()

                    ' The debug flag controls both the debug file line and an extra log entry with
                    ' code 10. Without debug, the log records only the outcome of each journal,
                    ' not its start.
                    If debug = True Then
                        ' txttoadd is a shared member, not a local, reused as scratch text by
                        ' every log call in this sub. Each use assigns it right before logging, so
                        ' no earlier text leaks into a message.
                        txttoadd = "Exporting"
                        ' record_number is appended as it stands, so a row with no readable
                        ' parameters shows an empty number here.
                        common.write_debug(txttoadd & " Inventory Journal " & record_number)
                        common.writeLogToTalreVo(record_number, "Inventory Journal", txttoadd, 10, "")
                    End If

                    ' Only the exact answer "no" leads to posting. Any other return value goes to
                    ' the duplicate branch, where it is logged and counted.
                    If journal_dupe_check(record_number) = "no" Then


                        ' Written before Open, so a failing Open still leaves this line in the
                        ' debug output, followed by what the OdbcException handler writes.
                        If debug = True Then common.write_debug("SQL Connection #4 Open")
                        ' Must come after the previous row's Close, because opening a connection
                        ' that is already open throws.
                        m_objOdbcConn.Open()
                        'transaction set up
                        objPvOdbcTrans = m_objOdbcConn.BeginTransaction
                        ' Assign transaction object for a pending local transaction
                        objPvOdbcCmd.Transaction = objPvOdbcTrans
                        ' The statement comes straight from the row's parameters and runs
                        ' verbatim. Nothing in this sub builds or checks it, so whatever produced
                        ' the grid decides what is posted.
                        objPvOdbcCmd.CommandText = sql_string
                        ' The affected-row count returned here is discarded. Success means only
                        ' that the driver raised no error for the statement.
                        objPvOdbcCmd.ExecuteNonQuery()
                        ' Commit runs only if the statement succeeded; an OdbcException jumps to
                        ' the handler before reaching this line.
                        objPvOdbcTrans.Commit()
                        ' Closing right after the commit means the connection is not held open
                        ' between rows, or while the logging and flag calls below run.
                        m_objOdbcConn.Close()
                        ' Logged as exported in test mode too, because test mode does not stop the
                        ' posting.
                        common.writeLogToTalreVo(record_number, "Inventory Journal", "Exported", 1, "")
                        ' Appended as soon as the post commits and before the test-mode check, so
                        ' test-mode posts are tracked too. After journals 101 and 102 post, the
                        ' track reads "101|102|", trailing separator included. save_inv_journal
                        ' stores it after the loop.
                        inv_journal_track &= record_number & "|"
                        ' Comes after the commit and the Exported log entry, so in the success
                        ' path this closing line appears only for journals that actually posted.
                        If debug = True Then common.write_debug("SQL Connection #4 Closed")


                        ' Test mode still executes and commits the SQL and only skips flagging.
                        ' The job system keeps offering the record, and the next run finds it as a
                        ' duplicate.
                        If cb_testmode.Checked Then
                            ' Set explicitly so the flag block is skipped even though the
                            ' statement has been committed.
                            exported = False
                            If debug = True Then
                                ' This note is logged only when debug is on. With debug off, the
                                ' only trace of a test-mode post is the Exported entry above and
                                ' the tracked number.
                                txttoadd = "TEST MODE - RECORD NOT FLAGGED"
                                common.write_debug(txttoadd)
                                common.writeLogToTalreVo(record_number, "Inventory Journal", txttoadd, 10, "")
                            End If
                        Else
                            exported = True
                        End If

                    Else
                        ' A duplicate counts toward the error total even when the option below
                        ' flags it.
                        lbl_inventory_error.Text = lbl_inventory_error.Text + 1
                        ' The label text is converted back to a number for this comparison. It was
                        ' just incremented from the reset value of 0 or more, so it reads at least
                        ' 1 here and the label turns red.
                        If lbl_inventory_error.Text >= 1 Then
                            lbl_inventory_error.BackColor = Color.Red
                        Else
                            lbl_inventory_error.BackColor = Color.White
                        End If
                        ' Logged with code 2, the same code journal_dupe_check uses when its own
                        ' check fails. The entry is keyed by the record number that the accounting
                        ' package already holds.
                        txttoadd = "[Duplicate Journal Entry found in MYOB]"
                        common.writeLogToTalreVo(record_number, "Inventory Journal", txttoadd, 2, "")
                        ' With this option checked, a journal already in the accounting package is
                        ' flagged as done so it stops being offered. Unchecked, it is left for the
                        ' next run and will be reported again.
                        If cb_flagondup.Checked = True Then
                            exported = True
                        Else
                            exported = False
                        End If
                    End If

                    ' True only after a committed post outside test mode, or for a duplicate with
                    ' the flag option on.
                    If exported = True Then
                        Dim my_Results As New Collections.Specialized.NameValueCollection

                        ' The two flag calls use different table names. Only the V11 call passes
                        ' the record number through RegexObj, dropping whatever it matches.
                        If V11 = True Then

                            ' Only the id sent to v11Flag is altered. The log calls below still
                            ' use the unmodified record_number, so log entries and the exported
                            ' track keep the original form.
                            my_Results = Search_Data.v11Flag("Inventory Journals", RegexObj.Replace(record_number, ""))
                        Else
                            ' The V10 call passes the record number unchanged and names the table
                            ' without a space.
                            my_Results = Search_Data.v10Flag("InventoryJournal", record_number)
                        End If
                        ' A missing "Warning" key returns Nothing, which VB compares equal to "",
                        ' so nothing is logged in that case. The logged code is 6 when "Flagged"
                        ' is "1" and 7 otherwise.
                        If my_Results("Warning") <> "" Then
                            common.writeLogToTalreVo(record_number, "Inventory Journal", my_Results("Warning"), If(my_Results("Flagged") = "1", 6, 7), "")
                            ' The same warning is echoed to the debug output, whatever value
                            ' Flagged returned.
                            If debug = True Then common.write_debug(my_Results("Warning"))
                        End If

                    End If
                End If
            Catch exp1 As OdbcException
                ' Driver errors land here. The handler reduces the message to its final part, logs
                ' it against the row's record number and counts it, the same way the duplicate
                ' branch counts.
                Dim my_array() As String
                Dim err_msg As String
                Dim message_string As String

                ' Keeps only the text after the last "ODBC]" so that driver prefixes are dropped;
                ' a message without that marker is kept whole. For example, "[Driver][ODBC] -
                ' Invalid date." becomes " - Invalid date.", and after the trim and the strip
                ' below it is "Invalid date."
                my_array = Split(exp1.Message, "ODBC]")
                err_msg = ""
                ' Split returns at least one element, so the last index is valid even when the
                ' marker is absent. TrimStart removes only leading spaces. A leading tab or line
                ' break is kept and stops the "- " strip below.
                message_string = my_array(my_array.Length - 1).TrimStart(" ")

                ' Strip out leading "- "
                If message_string.Length > 2 AndAlso message_string.Substring(0, 2) = "- " Then
                    ' A message that is exactly "- " is left unchanged, because the length test
                    ' needs more than two characters.
                    message_string = message_string.Substring(2)
                End If

                Select Case message_string
                    Case "Card ID may not be blank or invalid. Sale invoice not imported."
                    Case "Account Number may not be blank"
                    Case "Account Number is too long."
                    Case "Account Number must be numeric."
                    Case "First digit of Account Number must be 1,2,3,4,5,6,8, or 9."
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
                    Case "Account number not found in list of postable accounts."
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
                    Case "Account invalid."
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

                If err_msg = "" Then
                    ' The logged text is the stripped driver message behind a fixed prefix. With
                    ' the earlier example the entry reads "Error Posting: Invalid date."
                    txttoadd = "Error Posting: " & message_string
                    ' Driver errors use code 3, the same code as the general handler, so both
                    ' kinds of failure appear alike in the log apart from their text.
                    common.writeLogToTalreVo(record_number, "Inventory Journal", txttoadd, 3, "")
                Else
                    txttoadd = "Error Posting: " & message_string & " " & err_msg
                    common.writeLogToTalreVo(record_number, "Inventory Journal", txttoadd, 3, "")
                End If

                ' Counted as well as logged, so the label total covers duplicates, driver errors
                ' and other failures alike.
                lbl_inventory_error.Text = lbl_inventory_error.Text + 1
                ' Same conversion and recolouring as in the duplicate branch. After this increment
                ' the count is at least 1, so the label turns red.
                If lbl_inventory_error.Text >= 1 Then
                    lbl_inventory_error.BackColor = Color.Red
                Else
                    lbl_inventory_error.BackColor = Color.White
                End If
                ' Closing leaves the connection ready for the next row's Open. It also rolls back
                ' the uncommitted transaction left by the failed statement.
                m_objOdbcConn.Close()
                ' Mirrors the success path's closing message and is written only in debug mode.
                If debug = True Then common.write_debug("SQL Connection #4 Closed")
            Catch ex As Exception
                ' Any other failure is logged and counted in the same way, and the loop continues
                ' with the next row.
                txttoadd = "Error Posting: " & ex.Message
                ' Unlike driver errors, the exception message is logged whole, with no prefix
                ' removed. This handler catches everything that is not an OdbcException, such as
                ' failures in the flag calls or in the logging itself.
                common.writeLogToTalreVo(record_number, "Inventory Journal", txttoadd, 3, "")
                ' Same counter and colour update as the other two error paths. Each adds one per
                ' failing row, so at the end the label totals the duplicates and failures of this
                ' run.
                lbl_inventory_error.Text = lbl_inventory_error.Text + 1
                If lbl_inventory_error.Text >= 1 Then
                    lbl_inventory_error.BackColor = Color.Red
                Else
                    lbl_inventory_error.BackColor = Color.White
                End If
                ' Also reached when the failure came after the connection was already closed, for
                ' instance in a flag call. Closing an already closed OdbcConnection raises no
                ' error, so this line works on both paths.
                m_objOdbcConn.Close()
            End Try
        Next
        ' Runs once after the loop, including when the stop request ended it early.
        save_inv_journal()
        ' The row id is empty because the entry concerns the whole run. Now.ToString formats the
        ' finish time with the current culture.
        common.writeLogToTalreVo("", "Info", "Finished sending Inventory Journals at " & Now.ToString, 9, "")
    End Sub

    ''' <summary>
    ''' Returns "yes" when MYOB already holds a general journal with this number, else "no". Like
    ''' check_for_dupes, a failed check is logged and answered "no".
    ''' </summary>
    Public Function journal_dupe_check(ByVal journal_number As String)
        ' Uses a second connection, separate from m_objOdbcConn but built from the same connection
        ' string, so the check never disturbs the posting connection. The caller runs it while
        ' m_objOdbcConn is closed, before the row's Open.
        MYOBConnectionDupCheck.ConnectionString = myobCS("")
        Try
            MYOBConnectionDupCheck.Open()
            ' ODBC binds parameters to ? markers by position. The name given when adding the value
            ' below is not used for matching; only the order in which parameters are added
            ' matters.
            Dim SqlComm As New OdbcCommand("select GeneralJournalID from GeneralJournals where GeneralJournalNumber = ?", MYOBConnectionDupCheck)
            SqlComm.Parameters.AddWithValue("@GeneralJournalNumber", journal_number)
            ' Read returns True when at least one journal matches, so any number of matches
            ' answers "yes". With two existing journals numbered 101, Read succeeds on the first
            ' and the answer is "yes"; with none, it returns False and the answer is "no".
            Dim found As Boolean = SqlComm.ExecuteReader().Read()
            ' Closed before returning, because the next call reassigns this connection's string at
            ' the top of the function, which needs a closed connection.
            MYOBConnectionDupCheck.Close()
            ' The function declares no return type, so the string comes back as Object. The caller
            ' compares it with "no" as text.
            Return If(found, "yes", "no")
        Catch ex As Exception
            ' Any failure, including a failed Open, is logged with code 2 against the journal
            ' number. The message warns that the post may create a duplicate.
            common.writeLogToTalreVo(journal_number, "Inventory Journal", "Duplicate Check for Journal " & journal_number & " failed.  This may create a duplicate record in MYOB." & vbCrLf & "Exception Error Message: " & vbCrLf & ex.Message, 2, "")
            ' Also reached when Open itself failed. Closing a connection that never opened raises
            ' no error.
            MYOBConnectionDupCheck.Close()
            ' Answering "no" lets the caller go on to post the journal, so a failed check never
            ' blocks posting.
            Return "no"
        End Try
    End Function

    ''' <summary>
    ''' Keeps the numbers of the journals this post exported (inv_journal_track) in the INI as
    ''' INVENTORY/JOURNALS, then starts a new track.
    ''' </summary>
    Public Sub save_inv_journal()
        ' Only a non-empty track is written, so a run that exported nothing leaves the stored
        ' INVENTORY/JOURNALS value in place. The whole pipe-separated text, such as "101|102|", is
        ' passed as one value.
        If inv_journal_track <> "" Then common.iniSave("INVENTORY", "JOURNALS", inv_journal_track)
        ' Cleared afterwards so the next run starts a new track and does not carry over journals
        ' already stored by this one.
        inv_journal_track = ""
    End Sub

End Class
