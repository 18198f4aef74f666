' Posts the contractor invoice and credit rows listed in dgv_view_data to the accounting database
' over ODBC, one row at a time. Each row carries its prepared SQL and identifiers in a
' NameValueCollection in cell 5, its ledger accounts in an ArrayList in cell 7, and export and
' skip checkboxes in cells 2 and 3. An exported row goes through a duplicate check, its own insert
' transaction and a verification step. The row's outcome then decides whether Search_Data flags
' the source record, and test mode stops that flagging. ODBC failures are reduced to a bare
' message, logged with context and counted on lbl_coninv_error, while m_objOdbcConn is opened only
' around each insert.
Imports System.IO
Imports System.Security.Cryptography
Imports System.ComponentModel
Imports System.Text.RegularExpressions

Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Data.Odbc

Imports Newtonsoft.Json

Partial Public Class AccountingLinkMain
    Inherits Form

    ''' <summary>
    ''' Walks every grid row but acts only on rows whose first cell reads "Contractor Invoice" or
    ''' "Contractor Credit". Progress is written to lbl_coninv_loaded as "N of M" against
    ''' contractorInv_count, which is read here but not set. The stopme field can end the loop
    ''' early.
    ''' </summary>
    Public Sub post_contractorInv()
        ' The error label's text doubles as the failure counter for this run. Resetting it to 0 on
        ' a white background means later increments start from zero, and they rely on VB
        ' converting the label text back to a number.
        lbl_coninv_error.Text = 0
        lbl_coninv_error.BackColor = Color.White

        ' Debug output is written only when the class-level debug flag is set; the logging through
        ' common.writeLogToTalreVo further down happens either way.
        If debug = True Then common.write_debug("------------------------------")
        If debug = True Then common.write_debug("Exporting Contractor Invoices")


        Dim tmpCount As Integer


        ' The value from myobCS("") becomes the connection string. The command is created from
        ' this connection once, before the loop, and is reused for every row: only its CommandText
        ' and Transaction change per row.
        Dim tmp As String = myobCS("")
        m_objOdbcConn.ConnectionString = tmp
        Dim cmd As New Odbc.OdbcCommand
        cmd = m_objOdbcConn.CreateCommand



        ' tmpCount advances for both skipped and exported rows, so the progress text counts either
        ' kind, for example "Skipping 3 of 10" followed by "Exporting 4 of 10". Rows of other
        ' types, or with neither box ticked, leave it unchanged.
        tmpCount = 0
        Dim skip As Boolean = False
        For Each row As DataGridViewRow In dgv_view_data.Rows
            ' These locals are declared inside the loop, so every row starts from empty strings
            ' and no value from an earlier row survives into the next one.
            Dim sql As String = ""
            Dim tmpName As String = ""
            Dim recNum As String = ""
            Dim ContactID As String = ""
            Dim AmountExTax As String = ""
            Dim receiptID As String = ""
            Dim receiptNO As String = ""
            Dim ledgerAccountNumbers As String = ""
            Dim accountNumberExport As String = ""
            Dim orderNo As String = ""
            Dim GST As String = ""
            Dim taxType As String = ""

            ' stopme is tested only at the top of each row, so a stop request takes effect between
            ' rows and a row already being posted runs to completion.
            If stopme = True Then
                Exit For
            End If

            ' Cell 2 is the export box and cell 3 the skip box. The skip box is tested first
            ' below, so a row with both ticked is treated as skipped and never posted.
            Dim cellExport As dgvcbcell = row.Cells(2)
            Dim cellSkip As dgvcbcell = row.Cells(3)

            ' The new collection is replaced straight away by the object held in cell 5. Its keys
            ' feed distinct steps: SQL is the statement executed, and RecordNumber, ContactID and
            ' AmountExTax drive the duplicate check and verification. receiptID names the record
            ' to flag, while ReceiptNo and Type only appear in log lines.
            Dim tmpData As New Specialized.NameValueCollection
            tmpData = row.Cells(5).Value

            ' Any exception while reading the collection, such as cell 5 being empty, is
            ' swallowed. The fields read before the failure keep their values and the rest stay
            ' empty, and the row still continues to the export logic.
            Try
                sql = tmpData("SQL")
                tmpName = tmpData("Name")
                recNum = tmpData("RecordNumber")
                receiptID = tmpData("receiptID")
                receiptNO = tmpData("ReceiptNo")
                ContactID = tmpData("ContactID")
                AmountExTax = tmpData("AmountExTax")
                orderNo = tmpData("OrderNo")
                GST = tmpData("GST")
                taxType = tmpData("Type")
            Catch ex As Exception

            End Try

            ' Builds a quoted, comma-separated list of ledger accounts that is used only to enrich
            ' account-number error messages. Example: an ArrayList of "1-1100" and "6-2000" gives
            ' '1-1100', '6-2000'. If cell 7 holds nothing, the loop throws, the exception is
            ' swallowed, and the list stays empty.
            Try
                Dim tmpAL As New ArrayList
                tmpAL = row.Cells(7).Value
                For Each s As String In tmpAL
                    If ledgerAccountNumbers = "" Then
                        ledgerAccountNumbers = "'" & s & "'"
                    Else
                        ledgerAccountNumbers = ledgerAccountNumbers & ", '" & s & "'"
                    End If
                Next
            Catch ex As Exception

            End Try

            Dim dupecheck As String = ""
            ' skip means the source record should be flagged once this row is done. It is reset
            ' for every row so that an earlier row's decision cannot flag this one.
            skip = False


            Try
                ' Rows of any other type fall straight through the Try and are neither posted,
                ' counted nor flagged.
                If row.Cells(0).Value = "Contractor Invoice" Or row.Cells(0).Value = "Contractor Credit" Then
                    ' Skip branch: nothing is posted, but outside test mode skip becomes True, so
                    ' the flagging step below still runs for a row marked never to export.
                    If cellSkip.Value Then
                        tmpCount += 1
                        lbl_coninv_loaded.Text = "Skipping " & tmpCount.ToString & " of " & contractorInv_count.ToString
                        common.writeLogToTalreVo(recNum & " (Contractor Invoice ID: " & receiptNO & ")", taxType, "Skipping", 1, "")
                        Application.DoEvents()
                        If debug = True Then
                            ' txttoadd is a shared class-level field reused as scratch text for
                            ' log and debug messages. It is overwritten before each use, so its
                            ' earlier content does not matter.
                            txttoadd = "Never Export"
                            common.write_debug(txttoadd)
                            common.writeLogToTalreVo(recNum & " (Contractor Invoice ID: " & receiptNO & ")", taxType, txttoadd, 10, "")
                        End If

                        ' In test mode skip is forced False in this branch and again after a
                        ' successful insert. That keeps the flagging step from running for skipped
                        ' or freshly exported rows.
                        If cb_testmode.Checked = True Then
                            skip = False
                            If debug = True Then
                                txttoadd = "TEST MODE - RECORD NOT FLAGGED"
                                common.write_debug(txttoadd)
                                common.writeLogToTalreVo(recNum & " (Contractor Invoice ID: " & receiptNO & ")", taxType, txttoadd, 10, "")
                            End If
                        Else
                            skip = True
                        End If
                    ElseIf cellExport.Value Then
                        ' Reached only when the skip box is clear and the export box is ticked. A
                        ' row with neither box ticked does nothing.
                        tmpCount += 1
                        lbl_coninv_loaded.Text = "Exporting " & tmpCount.ToString & " of " & contractorInv_count.ToString
                        If debug = True Then
                            txttoadd = "Exporting"
                            common.write_debug(txttoadd & " " & taxType & " " & recNum & " (Contractor Invoice ID: " & receiptNO & ")")
                            common.writeLogToTalreVo(recNum & " (Contractor Invoice ID: " & receiptNO & ")", taxType, txttoadd, 10, "")
                        End If

                        ' DoEvents lets the progress label repaint before the slower duplicate
                        ' check and insert run.
                        Application.DoEvents()

                        ' The duplicate check is keyed on record number, contact and ex-tax
                        ' amount. Only the exact string "yes" counts as a duplicate; any other
                        ' result, including an empty one, lets the insert proceed.
                        dupecheck = check_for_supinvDupes(recNum, ContactID, AmountExTax)

                        If dupecheck <> "yes" Then
                            If debug = True Then common.write_debug("SQL Connection #2 Open")
                            ' The connection is opened only here, and each row's SQL runs in its
                            ' own transaction. A failing row therefore does not undo rows already
                            ' committed. If ExecuteNonQuery throws, control leaves with the
                            ' connection open and the transaction pending, and the ODBC handler
                            ' below either commits it or closes the connection.
                            m_objOdbcConn.Open()
                            Dim trans As Odbc.OdbcTransaction = m_objOdbcConn.BeginTransaction
                            cmd.Transaction = trans
                            cmd.CommandText = sql
                            cmd.ExecuteNonQuery()
                            trans.Commit()
                            m_objOdbcConn.Close()
                            ' "Exported" is logged once the commit and close have succeeded,
                            ' before verification decides whether the record is flagged.
                            common.writeLogToTalreVo(recNum & " (Contractor Invoice ID: " & receiptNO & ")", taxType, "Exported", 1, "")
                            If debug = True Then common.write_debug("SQL Connection #2 Closed")

                            If cb_testmode.Checked = True Then
                                skip = False
                                If debug = True Then
                                    txttoadd = "TEST MODE - RECORD NOT FLAGGED"
                                    common.write_debug(txttoadd)
                                    common.writeLogToTalreVo(recNum & " (Contractor Invoice ID: " & receiptNO & ")", taxType, txttoadd, 10, "")
                                End If
                            Else
                                skip = True
                            End If

                            ' verify_coninv returns text that is logged as the row's outcome. If
                            ' that text contains "[Could not be verified]", skip is forced False,
                            ' so the record is not flagged even though the insert committed. This
                            ' applies whether or not test mode is on.
                            accountNumberExport = verify_coninv(recNum, ContactID)
                            If InStr(accountNumberExport, "[Could not be verified]") <> 0 Then
                                skip = False
                                common.writeLogToTalreVo(recNum & " (Contractor Invoice ID: " & receiptNO & ")", taxType, accountNumberExport, 5, "")
                            Else
                                common.writeLogToTalreVo(recNum & " (Contractor Invoice ID: " & receiptNO & ")", taxType, accountNumberExport, 4, "")
                            End If
                        Else
                            ' Duplicate branch: the connection is never opened and nothing is
                            ' posted. cb_flagondup alone decides flagging, and test mode is not
                            ' consulted here, so with that box ticked a duplicate is flagged even
                            ' in test mode.
                            txttoadd = "[Duplicate Record found in MYOB]"
                            common.writeLogToTalreVo(recNum & " (Contractor Invoice ID: " & receiptNO & ")", taxType, txttoadd, 2, "")
                            If cb_flagondup.Checked = True Then
                                skip = True
                            Else
                                skip = False
                            End If
                        End If
                    End If

                    ' Flagging step shared by the skip, export and duplicate branches. V11 selects
                    ' v11Flag with "Contractor Invoices" or v10Flag with "ContractorInvoice", and
                    ' both are keyed by receiptID. A result is logged only when its Warning entry
                    ' is non-empty, and its Flagged entry equal to "1" selects the first of the
                    ' two log codes.
                    If skip Then
                        Dim tmpResults As New Specialized.NameValueCollection
                        If V11 = True Then
                            tmpResults = Search_Data.v11Flag("Contractor Invoices", receiptID)
                        Else
                            tmpResults = Search_Data.v10Flag("ContractorInvoice", receiptID)
                        End If
                        If tmpResults("Warning") <> "" Then
                            common.writeLogToTalreVo(recNum & " (Contractor Invoice ID: " & receiptNO & ")", taxType, tmpResults("Warning"), If(tmpResults("Flagged") = "1", 6, 7), "")
                            If debug = True Then common.write_debug(tmpName & " " & tmpResults("Warning"))
                        End If
                    End If
                End If
            Catch ex As Odbc.OdbcException
                ' Two driver messages are treated as warnings. They match as substrings anywhere
                ' in the message, and only outside test mode. The record is then flagged as in the
                ' normal path, but the "Exported" log line and verify_coninv are not reached. In
                ' test mode the same messages take the error path below and are counted as
                ' failures.
                If (InStr(ex.Message, "Job not found in list of detail jobs; job ignored.") Or InStr(ex.Message, "Tax code missing; default code used")) And cb_testmode.Checked = False Then
                    Dim tmpResults As New Specialized.NameValueCollection
                    If V11 = True Then
                        tmpResults = Search_Data.v11Flag("Contractor Invoices", receiptID)
                    Else
                        tmpResults = Search_Data.v10Flag("ContractorInvoice", receiptID)
                    End If
                    If tmpResults("Warning") <> "" Then
                        common.writeLogToTalreVo(recNum & " (Contractor Invoice ID: " & receiptNO & ")", taxType, tmpResults("Warning"), If(tmpResults("Flagged") = "1", 6, 7), "")
                        If debug = True Then common.write_debug(tmpName & " " & tmpResults("Warning"))
                    End If
                    ' Commits the posting the driver only warned about, then closes the connection.
                    ' The Else path closes the connection further down.
                    cmd.Transaction.Commit()
                    m_objOdbcConn.Close()
                Else
                    ' Strips the driver's bracketed prefixes by keeping the text after the last
                    ' "ODBC]". Example: "[Driver][ODBC] - Invalid date." splits into two parts.
                    ' The last, " - Invalid date.", is trimmed to "- Invalid date." and then loses
                    ' its leading "- " to become "Invalid date.". With no "ODBC]" present, the
                    ' whole message is kept.
                    Dim tmp_array As String() = Split(ex.Message, "ODBC]")
                    Dim tmp_array2 As String = ""

                    Dim tmpError As String = tmp_array(tmp_array.Length - 1).TrimStart(" ")
                    ' The length test guards Substring, so a message of two characters or fewer is
                    ' left unchanged.
                    If tmpError.Length > 2 AndAlso tmpError.Substring(0, 2) = "- " Then
                        tmpError = tmpError.Substring(2)
                    End If

                    ' Matching is exact, including punctuation and case. Only the account-number
                    ' messages add context, held in tmp_array2. Example: "Account Number must be
                    ' numeric." with the list above is logged as "Error Posting: Account Number
                    ' must be numeric. Account Numbers Specified: '1-1100', '6-2000'".
                    Select Case tmpError
                        ' Cases with empty bodies recognise a message but add nothing, so they end
                        ' up logged exactly like an unlisted message: the bare error text alone.
                        Case "Card ID may not be blank or invalid. Sale invoice not imported."
                        Case "Account Number may not be blank"
                            tmp_array2 = "Account Numbers Specified: " & ledgerAccountNumbers
                        Case "Account Number is too long."
                            tmp_array2 = "Account Numbers Specified: " & ledgerAccountNumbers
                        Case "Account Number must be numeric."
                            tmp_array2 = "Account Numbers Specified: " & ledgerAccountNumbers
                        Case "First digit of Account Number must be 1,2,3,4,5,6,8, or 9."
                            tmp_array2 = "Account Numbers Specified: " & ledgerAccountNumbers
                        Case "Duplicate Account Number."
                        Case "Item Number may not be blank."
                        Case "Item Number may not be more than 30 characters."
                        Case "Item Number contains invalid characters."
                        Case "Duplicate Item Number."
                        Case "Invalid date."
                        Case "Transactions dated before the beginning of your financial year may not be imported."
                        Case "Transactions dated before your conversion date may not be imported."
                        Case "Transactions dated before your ""Posting Complete"" date may not be imported."
                        ' These two cases, together with the four account-number cases above, are
                        ' the only ones that append the ledger account list.
                        Case "Invalid account number."
                            tmp_array2 = "Account Numbers Specified: " & ledgerAccountNumbers
                        Case "Account number not found in list of postable accounts."
                            tmp_array2 = "Account Numbers Specified: " & ledgerAccountNumbers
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
                        ' This exact text differs from the "; job ignored." substring tested in
                        ' the warning check above, so a message ending here is logged and counted
                        ' as an error rather than committed.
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
                        ' A message that matches no Case, including a known message with extra or
                        ' different trailing text, falls through with tmp_array2 empty and is
                        ' still logged as an error.
                        Case "Received quantity cannot exceed the Billed quantity"
                    End Select

                    ' Both branches log with the same code. The only difference is whether the
                    ' account-number context is appended.
                    If tmp_array2 = "" Then
                        txttoadd = "Error Posting: " & tmpError
                        common.writeLogToTalreVo(recNum & " (Contractor Invoice ID: " & receiptNO & ")", taxType, txttoadd, 3, "")
                    Else
                        txttoadd = "Error Posting: " & tmpError & " " & tmp_array2
                        common.writeLogToTalreVo(recNum & " (Contractor Invoice ID: " & receiptNO & ")", taxType, txttoadd, 3, "")
                    End If

                    ' The increment relies on implicit conversion: label text "2" plus 1 gives 3,
                    ' which is stored back as "3". The count starts at zero and only grows, so the
                    ' label turns red from the first failure of the run onward.
                    lbl_coninv_error.Text = lbl_coninv_error.Text + 1

                    If lbl_coninv_error.Text >= 1 Then
                        lbl_coninv_error.BackColor = Color.Red
                    Else
                        lbl_coninv_error.BackColor = Color.White
                    End If

                    ' Closes the connection without committing the pending transaction, so the
                    ' failed row's insert is not committed.
                    m_objOdbcConn.Close()
                    If debug = True Then common.write_debug("SQL Connection #2 Closed")

                End If


            Catch ex As Exception
                ' Handles non-ODBC exceptions raised anywhere in the row's processing, including
                ' the flagging calls and late-bound cell value tests. The log entry here uses
                ' recNum alone rather than the usual identity text, and the connection is closed
                ' and the same failure counter incremented.
                txttoadd = "Error Posting: " & ex.Message
                common.writeLogToTalreVo(recNum, taxType, txttoadd, 3, "")
                m_objOdbcConn.Close()
                lbl_coninv_error.Text = lbl_coninv_error.Text + 1

                If lbl_coninv_error.Text >= 1 Then
                    lbl_coninv_error.BackColor = Color.Red
                Else
                    lbl_coninv_error.BackColor = Color.White
                End If

            End Try
        Next
        ' Logged once after the loop ends, whether every row was processed or stopme ended it
        ' early.
        common.writeLogToTalreVo("", "Info", "Finished sending Contractor Invoices and Credits at " & Now.ToString, 9, "")

    End Sub


End Class
