' Exports the supplier and contractor rows listed in the form's grid to the accounting database
' over ODBC, one row at a time, and records the outcome of each row through
' common.writeLogToTalreVo. Each grid row carries a NameValueCollection in cell 5 holding the SQL
' statement, display name, record number and type, and the check boxes in cells 2 and 3 decide
' whether that SQL is run or the row is only skipped. One connection, m_objOdbcConn, and one
' command are shared by all rows, so each export opens the connection, runs its statement in its
' own transaction and closes it again before the next row. Rows that are exported or skipped
' outside test mode are then passed to Search_Data.v11Flag or v10Flag, and any warning that comes
' back is logged. ODBC errors are reduced to the driver's message text, logged, and counted on
' lbl_sup_error, and the loop then moves on to the next row.
Imports MYOBenterprise.SQLFunctions
Imports MYOBenterprise.MYOBFunctions
Imports MYOBenterprise.CommonFunctions
Imports MYOBenterprise.ToolAppConstants

Imports System.IO
Imports System.Management
Imports System.Threading
Imports System.Data.Odbc
Imports INIFile
Imports System.Resources
Imports System.Reflection
Imports System.ComponentModel
Imports System.Web
Imports System.Environment
Imports System.Text.RegularExpressions
Imports System.Net.Mail
Imports Newtonsoft.Json

Partial Public Class AccountingLinkMain
    Inherits Form


    ''' <summary>
    ''' Walks every row of dgv_view_data once. Rows whose first cell is neither "Supplier" nor
    ''' "Contractor" are passed over with no counting, logging or flagging. The progress label
    ''' divides by supplier_count, so that total is expected to be set before this runs, and the
    ''' form-level switches debug, V11, stopme and cb_testmode steer the branches below.
    ''' </summary>
    Sub post_suppliers()
        ' The error counter is kept in the label text itself. It is reset to "0" on a white
        ' background here, and each catch block below adds one and turns the label red.
        lbl_sup_error.Text = 0
        lbl_sup_error.BackColor = Color.White

        ' Both trace lines are written only when the form-level debug switch is on.
        If debug Then common.write_debug("------------------------------")
        If debug Then common.write_debug("Exporting Suppliers")


        Dim strResponse As String
        Dim talrevo_code As String
        Dim count As Integer
        Dim hasfile As Boolean

        ' The connection string from myobCS is assigned while m_objOdbcConn is closed, because
        ' OdbcConnection does not accept a new connection string while it is open. Each branch
        ' below that opens the connection also closes it for its row, which leaves it closed for
        ' the next call of this method.
        strResponse = myobCS("")
        m_objOdbcConn.ConnectionString = strResponse

        ' CreateCommand binds the command to m_objOdbcConn, and this one command object is reused
        ' for every row. Only its CommandText and Transaction change from row to row.
        Dim m_objOdbcCmd As New OdbcCommand
        m_objOdbcCmd = m_objOdbcConn.CreateCommand

        ' count goes up for skipped rows and exported rows alike, so the progress label shows the
        ' position reached among supplier_count rather than the number of exports.
        count = 0
        hasfile = False

        ' The loop checks stopme only at the start of each row, so a row that is already running
        ' always finishes before the loop exits. The DoEvents calls inside the loop let the form
        ' handle input while the export runs.
        For Each row As DataGridViewRow In dgv_view_data.Rows
            ' hasfile is reset for each row so that a flagging decision from the previous row
            ' cannot carry over. It ends True only when a row was skipped or exported outside test
            ' mode.
            hasfile = False
            If stopme Then Exit For

            ' Cell 2 is the export check box and cell 3 is the never-export check box. These casts
            ' sit outside the Try blocks, so a cell of another type throws out of the whole method
            ' instead of being logged for this row.
            Dim select_dgv As dgvcbcell = row.Cells(2)
            Dim never_dgv As dgvcbcell = row.Cells(3)

            ' These variables start as empty strings so that the log text built below still reads
            ' sensibly when the collection cannot be read.
            Dim sql As String = ""
            Dim filename As String = ""
            Dim record_id As String = ""
            Dim talrevo_type As String = ""
            Dim isIndividual As String = ""
            Dim type As String = ""

            ' The new collection is replaced at once by the one stored in cell 5. If that cell
            ' holds nothing, myNVC becomes Nothing.
            Dim myNVC As New System.Collections.Specialized.NameValueCollection
            myNVC = row.Cells(5).Value

            ' Reading the keys is wrapped in a Try with an empty handler. A missing collection
            ' therefore leaves the remaining variables as empty strings, and the row is still
            ' processed. An absent key returns Nothing from NameValueCollection, and string
            ' concatenation treats Nothing as empty text.
            Try
                sql = myNVC.Item("SQL")
                filename = myNVC.Item("Name")
                record_id = myNVC.Item("RecordNumber")
                isIndividual = myNVC.Item("isIndividual")
                type = myNVC.Item("Type")
            Catch ex As Exception

            End Try


            ' This Try has two handlers. OdbcException catches failures from the database calls,
            ' and the general Exception handler catches everything else, including failures inside
            ' the flagging calls.
            Try
                ' Only supplier and contractor rows are handled. Any other row type falls through
                ' with hasfile still False, so it is neither exported nor flagged.
                If (row.Cells(0).Value = "Supplier" Or row.Cells(0).Value = "Contractor") Then
                    ' The never-export box is tested first. A row with both boxes ticked is
                    ' therefore skipped, and its SQL is never run.
                    If never_dgv.Value = True Then
                        ' A skipped row still counts toward progress and is logged as Skipping.
                        ' Outside test mode it is flagged below in the same way as an exported
                        ' row.
                        count = count + 1
                        lbl_sup_loaded.Text = "Skipping " + count.ToString + " of " + supplier_count.ToString
                        common.writeLogToTalreVo(filename + " - " + record_id, type, "Skipping", 1, "")
                        ' In a single-line If, every statement joined by colons after Then belongs
                        ' to the If, so none of these log calls runs when debug is off.
                        If debug Then txttoadd = "Never Export" : common.write_debug(txttoadd) : common.writeLogToTalreVo(filename + " - " + record_id, type, txttoadd, 10, "")
                        Application.DoEvents()
                        ' Test mode keeps hasfile False, so the flagging step below is bypassed
                        ' for this row.
                        If cb_testmode.Checked = True Then
                            hasfile = False
                            If debug Then txttoadd = "TEST MODE - RECORD NOT FLAGGED" : common.write_debug(txttoadd) : common.writeLogToTalreVo(filename + " - " + record_id, type, txttoadd, 10, "")
                        Else
                            hasfile = True
                        End If
                    ElseIf select_dgv.Value = True Then
                        ' A row is exported only when it is not marked never-export and its export
                        ' box is ticked. Rows with neither box ticked do nothing and are not
                        ' counted.
                        count = count + 1
                        lbl_sup_loaded.Text = "Exporting " + count.ToString + " of " + supplier_count.ToString
                        If debug Then txttoadd = "Exporting" : common.write_debug(txttoadd) : common.writeLogToTalreVo(filename + " - " + record_id, type, txttoadd, 10, "")
                        ' DoEvents repaints the progress label and processes pending form input
                        ' before the slower database work starts.
                        Application.DoEvents()
                        If debug Then common.write_debug("SQL Connection #8 Open")

                        ' Each exported row gets its own open, transaction, commit and close, so a
                        ' failing statement affects only its own row. If Open, BeginTransaction or
                        ' ExecuteNonQuery throws, Commit is not reached and control passes to the
                        ' handlers below.
                        m_objOdbcConn.Open()
                        Dim objOdbcTrans As OdbcTransaction
                        objOdbcTrans = m_objOdbcConn.BeginTransaction()
                        ' The statement runs inside this row's transaction only because the
                        ' transaction is attached to the shared command here. The "substituted"
                        ' handler below later commits through this same property.
                        m_objOdbcCmd.Transaction = objOdbcTrans

                        ' The whole SQL text from the row's collection is sent as one statement.
                        ' Its affected-row count is ignored, so success means only that the driver
                        ' raised no error.
                        m_objOdbcCmd.CommandText = sql
                        m_objOdbcCmd.ExecuteNonQuery()

                        objOdbcTrans.Commit()
                        m_objOdbcConn.Close()

                        ' Exported is logged only after both Commit and Close have returned. It is
                        ' therefore written only when the statement and the commit succeeded.
                        common.writeLogToTalreVo(record_id, type, "Exported", 1, "")

                        If debug Then common.write_debug("SQL Connection #8 Closed")
                        ' As with skipped rows, test mode leaves hasfile False, so a record
                        ' exported in test mode is not flagged.
                        If cb_testmode.Checked = True Then
                            hasfile = False
                            If debug Then txttoadd = "TEST MODE - RECORD NOT FLAGGED" : common.write_debug(txttoadd) : common.writeLogToTalreVo(filename + " - " + record_id, type, txttoadd, 10, "")
                        Else
                            hasfile = True
                        End If
                    End If
                End If

                ' Flagging runs for skipped rows and for exported rows alike. Any warning the flag
                ' call returns is logged, and it does not count as an error.
                If hasfile Then

                    Dim warning As New System.Collections.Specialized.NameValueCollection

                    ' The prefix depends only on the Type value. "Contractor" gives "CON" and
                    ' anything else gives "SUP", so a Supplier with record number 42 is sent as
                    ' "SUP42".
                    talrevo_code = "SUP"
                    If type = "Contractor" Then talrevo_code = "CON"

                    ' V11 decides both which flag call is made and how its arguments are built.
                    ' The v11 call pluralises the type by appending "s", so "Supplier" becomes
                    ' "Suppliers", and passes the prefixed code. The v10 call removes spaces from
                    ' the type and passes the bare record number.
                    If V11 Then
                        warning = Search_Data.v11Flag(type + "s", talrevo_code + record_id)
                    Else
                        warning = Search_Data.v10Flag(type.Replace(" ", ""), record_id)
                    End If
                    ' A missing Warning entry compares equal to "" in VB, so nothing is logged in
                    ' that case. A non-empty warning is logged with 6 when Flagged is "1" and with
                    ' 7 otherwise.
                    If warning("Warning") <> "" Then
                        common.writeLogToTalreVo(filename + " - " + record_id, type, warning("Warning"), If(warning("Flagged") = "1", 6, 7), "")
                        If debug Then common.write_debug(filename + " " + warning("Warning"))
                    End If

                End If
            Catch ex As OdbcException
                ' An ODBC error whose message contains "substituted" is treated as a completed
                ' export when test mode is off. InStr returns the match position, and And with the
                ' Boolean keeps that position non-zero only when test mode is off. In test mode
                ' the same message goes to the error branch and is counted as an error.
                If (InStr(ex.Message, "substituted") And cb_testmode.Checked = False) Then
                    ' This commits the transaction opened for this row. It is still pending
                    ' because ExecuteNonQuery threw before the normal Commit was reached.
                    m_objOdbcCmd.Transaction.Commit()
                    m_objOdbcConn.Close()
                    Dim myNVC2 As New System.Collections.Specialized.NameValueCollection

                    ' Flagging here follows the normal path and chooses between the v11 and v10
                    ' calls by the same V11 switch.
                    If V11 Then
                        myNVC2 = Search_Data.v11Flag(type + "s", record_id)
                    Else
                        myNVC2 = Search_Data.v10Flag(type.Replace(" ", ""), record_id)
                    End If
                    ' The warning is logged with the same rule as in the normal path: 6 when
                    ' Flagged is "1", otherwise 7.
                    If myNVC2("Warning") <> "" Then
                        common.writeLogToTalreVo(filename + " - " + record_id, type, myNVC2("Warning"), If(myNVC2("Flagged") = "1", 6, 7), "")
                        If debug Then common.write_debug(filename + " " + myNVC2("Warning"))
                    End If
                Else
                    ' The error text is taken from after the last "ODBC]" marker in the message.
                    ' If the marker is absent, Split returns the whole message as its only
                    ' element, and the full message is used. For example, "[A][ODBC] - Duplicate
                    ' card." splits to a last part of " - Duplicate card.", TrimStart gives "-
                    ' Duplicate card.", and the check below strips that to "Duplicate card.".
                    Dim allparts() As String = Split(ex.Message, "ODBC]")
                    Dim talrevo_value As String = ""
                    Dim errortext As String = allparts(allparts.Length - 1).TrimStart(" "c)
                    ' The length test stops Substring(0, 2) from throwing on text shorter than two
                    ' characters. Text of exactly two characters is left unchanged.
                    If (errortext.Length > 2) Then
                        If (errortext.Substring(0, 2) = "- ") Then errortext = errortext.Substring(2)
                    End If
                    ' Each Case runs only its own body. An empty Case does not fall into the next
                    ' one, so only the Cases that assign talrevo_value add the card ID. Every
                    ' other message, listed or not, is logged as plain text.
                    Select Case errortext
                        ' A Case matches only when the whole cleaned text equals its string,
                        ' including the final punctuation. For example, "Card not found." gets the
                        ' card suffix, but "Card not found" without the full stop does not.
                        Case "Card ID may not be blank or invalid. Sale invoice not imported."
                            talrevo_value = "CardID: " + record_id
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
                            talrevo_value = "CardID: " + record_id
                        Case "A non-zero amount requires an account."
                        Case "Item is not sold."
                        Case "Invalid tax amount."
                        Case "Invalid quantity."
                        Case "Insufficient quantity on hand."
                        Case "Item is not bought."
                        Case "Invalid detail date."
                        Case "Not a customer in card file."
                            talrevo_value = "CardID: " + record_id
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
                            talrevo_value = "CardID: " + record_id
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
                            talrevo_value = "CardID: " + record_id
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
                            talrevo_value = "CardID: " + record_id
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
                            ' These card-matching messages report a problem with the card itself,
                            ' so the record number is appended to the log entry to identify which
                            ' card failed.
                            talrevo_value = "CardID: " + record_id
                        Case "Duplicate Card ID found, Record not updated."
                            talrevo_value = "CardID: " + record_id
                        Case "Card ID does not match with a Customer card. Record not updated."
                            talrevo_value = "CardID: " + record_id
                        Case "Card ID does not match with a Supplier card. Record not updated."
                            talrevo_value = "CardID: " + record_id
                        Case "Card ID does not match with an Employee card. Record not updated."
                            talrevo_value = "CardID: " + record_id
                        Case "Card ID does not match with a Personal card. Record not updated."
                            talrevo_value = "CardID: " + record_id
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
                            talrevo_value = "CardID: " + record_id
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
                            talrevo_value = "CardID: " + record_id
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
                    ' The two log entries differ only in the suffix. For record 17 failing with
                    ' "Card not found.", the second form logs "Error Posting Supplier: Card not
                    ' found. CardID: 17".
                    If talrevo_value = "" Then
                        txttoadd = "Error Posting " + type + ": " + errortext
                        common.writeLogToTalreVo(filename + " - " + record_id, type, txttoadd, 3, "")
                    Else
                        txttoadd = "Error Posting " + type + ": " + errortext + " " + talrevo_value
                        common.writeLogToTalreVo(filename + " - " + record_id, type, txttoadd, 3, "")
                    End If

                    ' The label text is converted to a number, incremented and written back. For
                    ' example, "2" becomes "3".
                    lbl_sup_error.Text = lbl_sup_error.Text + 1
                    ' After any increment the value is at least 1, so the label always turns red
                    ' once an error has been counted.
                    If (lbl_sup_error.Text >= 1) Then
                        lbl_sup_error.BackColor = Color.Red
                    Else
                        lbl_sup_error.BackColor = Color.White
                    End If

                    ' The connection is closed without Commit, so this row's statement is not
                    ' committed. The next row then opens the connection afresh.
                    m_objOdbcConn.Close()
                    If debug Then common.write_debug("SQL Connection #8 Closed")
                End If

            Catch ex2 As Exception
                ' Non-ODBC failures, such as an exception from a flag call, are logged with their
                ' raw message and counted in the same way as ODBC errors.
                txttoadd = "Error Posting " + type + ": " + ex2.Message
                common.writeLogToTalreVo(filename + " - " + record_id, type, txttoadd, 3, "")
                lbl_sup_error.Text = lbl_sup_error.Text + 1
                If (lbl_sup_error.Text >= 1) Then
                    lbl_sup_error.BackColor = Color.Red
                Else
                    lbl_sup_error.BackColor = Color.White
                End If
                ' Close is also reached when the connection was not opened for this row, for
                ' example after a failed flag call on a skipped row. Calling Close on an already
                ' closed OdbcConnection does not throw.
                m_objOdbcConn.Close()
            End Try
        Next

        ' The finish entry is written after the loop ends, and that includes the case where stopme
        ' ended the loop early.
        common.writeLogToTalreVo("", "Info", "Finished sending Suppliers and Contractors at " + Now.ToString, 9, "")

    End Sub


End Class
