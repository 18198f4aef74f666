' Walks the rows of a data grid and, for each row whose first column reads "Employee", either runs
' that row's stored SQL statement over an ODBC connection or skips it, then in live mode calls a
' version-specific flag routine on the record. One form-level connection and one command object
' are reused for every row. The connection is opened, given a transaction and closed again for
' each exported row, and each error handler also closes it. ODBC errors are reduced to the
' driver's own message text. Two known warnings are committed and flagged as successes, while any
' other error is logged and added to an on-screen error counter. Progress, skip and error details
' go through common.writeLogToTalreVo, and extra detail goes to common.write_debug when debug is
' on.
Imports System.Data.Odbc
Imports Newtonsoft.Json
Imports System.Text.RegularExpressions
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.TaskBand
Imports System.IO
Imports System.Threading
Imports System.Collections.Specialized
Imports System.ComponentModel

Partial Public Class AccountingLinkMain
  Inherits System.Windows.Forms.Form

  ''' <summary>
  ''' Processes every row of dgv_view_data in grid order and returns nothing. It reads the
  ''' form-level values debug, stopme, employee_count, V11, RegexObj and cb_testmode, and writes the
  ''' form-level txttoadd and the labels lbl_emp_loaded and lbl_emp_error.
  ''' </summary>
  Public Sub post_employees()
    ' The error label's text doubles as a numeric counter, relying on implicit string/number
    ' conversion. Setting it to 0 here means the later "text + 1" steps give 1, 2, 3 and so on for
    ' this run only.
    lbl_emp_error.Text = 0
    lbl_emp_error.BackColor = Color.White

    If debug = True Then common.write_debug("------------------------------")
    If debug = True Then common.write_debug("Exporting Exmployees")

    'Setup Connection
    Dim constr As String = myobCS("")
    ' The connection string is set once, before the loop. This has to happen while the connection
    ' is closed, and each row's handling below leaves the connection closed again.
    m_objOdbcConn.ConnectionString = constr
    Dim m_objOdbcCmd As New OdbcCommand
    ' CreateCommand replaces the object built on the line above, so the one command used for every
    ' row belongs to m_objOdbcConn. Its Transaction and CommandText are reassigned for each
    ' exported row.
    m_objOdbcCmd = m_objOdbcConn.CreateCommand()
    ' Counts both skipped and exported employee rows, so the progress label reads like "Exporting
    ' 3 of 10" against employee_count whatever the mix of actions.
    Dim task_count As Integer
    task_count = 0

    ' Decides whether the current row's record gets flagged after its action. Only a True value
    ' reaches the flag call below.
    Dim can_skip = False
    For Each x As DataGridViewRow In dgv_view_data.Rows
      ' The stop request is only checked between rows. A row already committed stays committed,
      ' and the loop ends before the next row's SQL runs.
      If stopme = True Then
        Exit For
      End If
      ' Column 2 holds the post checkbox, column 3 the ignore checkbox, column 0 the row type and
      ' column 5 the row's NameValueCollection.
      Dim cb_post As dgvcbcell = x.Cells(2)

      Dim cb_ignore As dgvcbcell = x.Cells(3)
      Dim SQLStatement As String = ""
      Dim TaskName As String = ""

      Dim RecordNumber As String = ""
      Dim isIndividual As String = ""
      Dim txtResponse As String = ""
      Dim hashData As New NameValueCollection
      ' Column 5 is expected to hold a NameValueCollection with the keys SQL, Name, RecordNumber
      ' and isIndividual. Any key not present comes back as Nothing. This read sits outside the
      ' Try below, so the per-row handlers do not cover it.
      hashData = x.Cells(5).value
      SQLStatement = hashData("SQL")
      TaskName = hashData("Name")
      RecordNumber = hashData("RecordNumber")
      isIndividual = hashData("isIndividual")
      ' Reset for each row so that a flag decision from the previous row never carries over.
      can_skip = False

      Try
        ' Rows of any other type pass through untouched, with can_skip still False, so they are
        ' neither executed nor flagged here.
        If x.Cells(0).Value = "Employee" Then
          ' Ignore is tested before post, so a row with both boxes ticked is only skipped and its
          ' SQL never runs.
          If cb_ignore.Value Then
            task_count = task_count + 1
            ' The count is bumped before display. For example, the third handled row out of an
            ' employee_count of 10 shows "Skipping 3 of 10".
            lbl_emp_loaded.text = "Skipping " & task_count.ToString & " of " & employee_count.ToString
            common.writeLogToTalreVo(TaskName & " - " & RecordNumber, "Employee", "Skipping", 1, "")
            If debug = True Then
              txttoadd = "Never Export"
              common.write_debug(txttoadd)
              common.writeLogToTalreVo(TaskName & " - " & RecordNumber, "Employee", txttoadd, 10, "")
            End If
            ' Yields to the message loop so the label repaints and pending UI events are handled
            ' in the middle of the loop.
            Application.DoEvents()
            ' In test mode an ignored row is left unflagged, so it will still appear as pending on
            ' the next run. In live mode it is flagged just like an exported row.
            If cb_testmode.Checked = True Then
              can_skip = False
              If debug = True Then
                txttoadd = "TEST MODE - RECORD NOT FLAGGED"
                common.write_debug(txttoadd)
                common.writeLogToTalreVo(TaskName & " - " & RecordNumber, "Employee", txttoadd, 10, "")
              End If
            Else
              can_skip = True
            End If
          ElseIf cb_post.Value Then
            ' Shares the same counter as skipped rows, so the label's running number keeps rising
            ' across both kinds of action.
            task_count = task_count + 1
            lbl_emp_loaded.text = "Exporting " & task_count.ToString & " of " & employee_count.ToString
            If debug = True Then
              txttoadd = "Exporting"
              common.write_debug(txttoadd & " Employee " & RecordNumber)
              common.writeLogToTalreVo(TaskName & " - " & RecordNumber, "Employee", txttoadd, 10, "")
            End If
            Application.DoEvents()
            If debug = True Then common.write_debug("SQL Connection #3 Open")
            ' Opened per row rather than once for the loop. Every path below closes it again,
            ' because a second Open on an already open connection would throw.
            m_objOdbcConn.Open()
            Dim odbcTrans As OdbcTransaction
            ' The row's single statement runs inside its own transaction. If ExecuteNonQuery
            ' throws, the transaction is never committed here, and the handlers either commit it
            ' for the two tolerated warnings or close the connection, which discards the pending
            ' transaction.
            odbcTrans = m_objOdbcConn.BeginTransaction()
            m_objOdbcCmd.Transaction = odbcTrans
            ' The whole statement comes straight from the row's collection and is executed as
            ' stored, with no parameters added here.
            m_objOdbcCmd.CommandText = SQLStatement
            '***** EXECUTE SQL
            m_objOdbcCmd.ExecuteNonQuery()
            ' The commit comes before Close, so closing never discards a statement that succeeded.
            odbcTrans.Commit()
            m_objOdbcConn.Close()
            ' Logged as Exported with severity 1 even in test mode. Test mode still commits the
            ' SQL and only withholds the flag step below.
            common.writeLogToTalreVo(RecordNumber, "Employee", "Exported", 1, "")
            If debug = True Then common.write_debug("SQL Connection #3 Closed")
            ' Same test-mode rule as for skipped rows: True only outside test mode, so test runs
            ' can be repeated on the same records.
            If cb_testmode.Checked = True Then
              If debug = True Then
                txttoadd = "TEST MODE - RECORD NOT FLAGGED"
                common.write_debug(txttoadd)
                common.writeLogToTalreVo(TaskName & " - " & RecordNumber, "Employee", txttoadd, 10, "")
              End If
              can_skip = False
            Else
              can_skip = True
            End If
          End If
        End If
        ' Reached after either a skip or a successful export, but only when can_skip was set. The
        ' two tolerated ODBC warnings repeat this same flag step inside the handler.
        If can_skip = True Then
          Dim tmp_val As New Collections.Specialized.NameValueCollection

          ' The V11 path passes the record number with every RegexObj match removed. The older
          ' path prefixes "EMP", so record number 42 is sent as "EMP42". The first argument also
          ' differs between the two paths: "Employees" versus "Employee".
          If V11 Then
            tmp_val = search_data.v11Flag("Employees", RegexObj.Replace(RecordNumber, ""))
          Else
            tmp_val = search_data.v10Flag("Employee", "EMP" & RecordNumber)
          End If

          ' A non-empty Warning is logged under the "Client" category, with severity 6 when
          ' Flagged is "1" and 7 otherwise. An empty warning logs nothing.
          If tmp_val("Warning") <> "" Then
            common.writeLogToTalreVo(TaskName & " - " & RecordNumber, "Client", tmp_val("Warning"), If(tmp_val("Flagged") = "1", 6, 7), "")
            If debug Then common.write_debug(TaskName & " " & tmp_val("Warning"))
          End If
        End If
      Catch ex As OdbcException
        ' Keeps only the text after the last "ODBC]" marker. A message with no marker is kept
        ' whole, because Split then returns one element.
        Dim isVal() As String = Split(ex.Message, "ODBC]")
        Dim errorcode As String = ""
        ' For example, "[x][ODBC] - Duplicate card." splits to " - Duplicate card.", which
        ' TrimStart turns into "- Duplicate card." and the "- " check below turns into "Duplicate
        ' card.", matching a Case exactly.
        Dim rawError As String = isVal(isVal.Length - 1).TrimStart(" ")
        ' The length guard keeps Substring(0, 2) in range. A message of exactly "- " is left as
        ' is.
        If rawError.Length > 2 Then
          If rawError.Substring(0, 2) = "- " Then
            rawError = rawError.Substring(2)
          End If
        End If
        ' These two messages are treated as warnings rather than failures, and only in live mode.
        ' In test mode they are not matched anywhere below, so they are logged and counted as
        ' errors, and the transaction is discarded when the connection closes.
        If (rawError = "Employment Category blank; Permanent substituted." Or rawError = "Default Superannuation Fund not found; ignored") And cb_testmode.Checked = False Then
          ' Commits the transaction opened for this row, reached through the command it was
          ' attached to, so the statement that raised the warning is kept.
          m_objOdbcCmd.Transaction.Commit()
          m_objOdbcConn.Close()
          If debug = True Then common.write_debug("SQL Connection #3 Closed")
          ' Repeats the normal flag step because Exit Try below bypasses the can_skip block, which
          ' sits inside the Try. Without this, a warned but committed record would stay unflagged.
          Dim tmp_val As New Collections.Specialized.NameValueCollection
          If V11 Then
            tmp_val = search_data.v11Flag("Employees", RegexObj.Replace(RecordNumber, ""))
          Else
            tmp_val = search_data.v10Flag("Employee", "EMP" & RecordNumber)
          End If
          If tmp_val("Warning") <> "" Then
            common.writeLogToTalreVo(TaskName & " - " & RecordNumber, "Client", tmp_val("Warning"), If(tmp_val("Flagged") = "1", 6, 7), "")
            If debug Then common.write_debug(TaskName & " " & tmp_val("Warning"))
          End If
          ' Leaves the handler before the error logging, the counter increment and the second
          ' Close, so a tolerated warning is never counted as an error.
          Exit Try
        End If
        ' The only effect of this Select is to set errorcode. A Case with no body does nothing,
        ' and Visual Basic never falls through to the next Case, so only the messages with an
        ' assignment add the record number. Any message not listed leaves errorcode empty.
        Select Case rawError
          Case "Card ID may not be blank or invalid. Sale invoice not imported."
            ' Card-related messages append "CardID: " plus the record number. For record 42 the
            ' log line ends "... Sale invoice not imported. CardID: 42".
            errorcode = "CardID: " & RecordNumber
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
            errorcode = "CardID: " & RecordNumber
          Case "A non-zero amount requires an account."
          Case "Item is not sold."
          Case "Invalid tax amount."
          Case "Invalid quantity."
          Case "Insufficient quantity on hand."
          Case "Item is not bought."
          Case "Invalid detail date."
          Case "Not a customer in card file."
            errorcode = "CardID: " & RecordNumber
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
            errorcode = "CardID: " & RecordNumber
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
            errorcode = "CardID: " & RecordNumber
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
            errorcode = "CardID: " & RecordNumber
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
            errorcode = "CardID: " & RecordNumber
          Case "Duplicate Card ID found, Record not updated."
            errorcode = "CardID: " & RecordNumber
          Case "Card ID does not match with a Customer card. Record not updated."
            errorcode = "CardID: " & RecordNumber
          Case "Card ID does not match with a Supplier card. Record not updated."
            errorcode = "CardID: " & RecordNumber
          Case "Card ID does not match with an Employee card. Record not updated."
            errorcode = "CardID: " & RecordNumber
          Case "Card ID does not match with a Personal card. Record not updated."
            errorcode = "CardID: " & RecordNumber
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
            errorcode = "CardID: " & RecordNumber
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
            errorcode = "CardID: " & RecordNumber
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
        ' Both branches log at severity 3 under the "Employee" category. They differ only in
        ' whether the CardID suffix is appended.
        If errorcode = "" Then
          txttoadd = "Error Posting Employee: " & rawError
          common.writeLogToTalreVo(TaskName & " - " & RecordNumber, "Employee", txttoadd, 3, "")
        Else
          txttoadd = "Error Posting Employee: " & rawError & " " & errorcode
          common.writeLogToTalreVo(TaskName & " - " & RecordNumber, "Employee", txttoadd, 3, "")
        End If
        ' Implicit conversion turns the label text into a number, adds 1, and writes the result
        ' back as text. For example, "2" becomes "3".
        lbl_emp_error.text = lbl_emp_error.text + 1
        ' The comparison also converts the text, so any count of one or more turns the label red.
        If lbl_emp_error.Text >= 1 Then
          lbl_emp_error.BackColor = Color.Red
        Else
          lbl_emp_error.BackColor = Color.White
        End If
        ' Closing here also ends this row's uncommitted transaction, so the connection is left
        ' closed and ready for the next row's Open.
        m_objOdbcConn.Close()
        If debug = True Then common.write_debug("SQL Connection #3 Closed")
      Catch ex As Exception

        ' Catches every non-ODBC failure inside the Try, such as a checkbox value that cannot be
        ' read as a Boolean or an exception from a flag routine. Only the message is logged, and
        ' no CardID suffix is added.
        txttoadd = "Error Posting Employee: " & ex.Message
        common.writeLogToTalreVo(TaskName & " - " & RecordNumber, "Employee", txttoadd, 3, "")
        ' Counted the same way as ODBC errors, so the red label reflects both kinds of failure.
        lbl_emp_error.text = lbl_emp_error.text + 1
        If lbl_emp_error.Text >= 1 Then
          lbl_emp_error.BackColor = Color.Red
        Else
          lbl_emp_error.BackColor = Color.White
        End If
        ' Also runs when the failure happened before Open or after the export's own Close, in
        ' which case the connection is already closed.
        m_objOdbcConn.Close()
        If debug = True Then common.write_debug("SQL Connection #3 Closed")
      End Try
    Next
lbl_search1:
    ' Always written once the loop ends, whether every row was handled or a stop request cut the
    ' loop short. It uses severity 9 and the current local time.
    common.writeLogToTalreVo("", "Info", "Finished sending Employees at " & Now.ToString, 9, "")
  End Sub
End Class
