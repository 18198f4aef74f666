' Posts customer payments from the rows of a grid view to an accounting database over ODBC, one
' transaction per row, and records each outcome through common.writeLogToTalreVo. Each row carries
' a type text, a check cell, a flag cell, a collection of payment values with the insert SQL, and
' a list of payment lines. Together these decide whether the row is skipped, posted, written to a
' tab-separated file instead, or reported as an error. A single connection and command are shared
' across rows and are opened and closed around each posting. ODBC errors are reduced to their
' final message text, matched against known messages to attach context such as the card ID or
' account, and counted in an on-screen error label, while missing invoices found along the way are
' gathered into all_missing_invoices for the run.
Imports System.Data.Odbc

Partial Public Class AccountingLinkMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Walks every grid row in order. For each payment selected for export it runs, in sequence, a
    ''' duplicate check, an optional finance charge, a size check on the insert SQL, the insert in
    ''' its own transaction, a verification, and finally a flag lookup when badflag ends up True.
    ''' Rows are independent: a failure in one is caught inside the loop, logged and counted, and
    ''' the loop moves on to the next row. Test mode (cb_testmode) keeps badflag False for skipped
    ''' and exported records, so no flag lookup is made for them.
    ''' </summary>
    Sub multi_post_payments() 'Exports Customer Payments

        ' The error counter lives in the label text as a number. It starts at 0 on a white
        ' background, and each caught failure below adds one and turns the label red.
        lbl_invpay_error.Text = 0
        lbl_invpay_error.BackColor = Color.White

        If debug Then common.write_debug("------------------------------")
        If debug Then common.write_debug("Exporting Payments")
        ' Resets the run-wide list of missing invoice numbers to a one-element array whose element
        ' is Nothing. The "Invoice # not found." branch appends to this list, so without the
        ' reset, numbers from an earlier run would remain in it.
        ReDim all_missing_invoices(0)


        Dim strODBCconnectionstr As String
        ' The connection string is assigned once for the whole run, while the connection itself is
        ' opened before and closed after each individual posting.
        strODBCconnectionstr = myobCS("")
        m_objOdbcConn.ConnectionString = strODBCconnectionstr


        Dim cmdUpdate As OdbcCommand
        cmdUpdate = New OdbcCommand
        ' One command is reused for every row. Its Transaction and CommandText are replaced before
        ' each insert.
        cmdUpdate = m_objOdbcConn.CreateCommand

        Dim curr_paymentcount As Integer
        Dim badflag As Boolean
        ' curr_paymentcount counts rows that reach the skip path or the export path and drives the
        ' "n of payment_count" progress text. Rows that are neither checked nor flagged, and rows
        ' that are not payments, do not advance it.
        curr_paymentcount = 0
        badflag = False
        For Each row As DataGridViewRow In Me.dgv_view_data.Rows
            ' stopme is read before each row, so a stop takes effect between payments, and rows
            ' already posted stay committed.
            If stopme Then Exit For
            Dim checkcell As dgvcbcell
            Dim flagcell As dgvcbcell
            ' Cells 2 and 3 are read as check boxes. The check cell selects the row for export,
            ' and the flag cell marks it as never to be exported, which takes precedence over the
            ' check cell.
            checkcell = row.Cells(2)
            flagcell = row.Cells(3)
            Dim strSQL As String
            Dim strPaymentnumber As String
            Dim strinvoicenumbers As String
            Dim strname As String
            Dim strdateEntered As String
            Dim straccountno As String
            Dim strcardid As String
            Dim strtotal As String
            Dim strfinanceFee As String
            Dim strfinanceFeeAccountNo As String
            Dim strfinanceSQL As String
            strSQL = ""
            strPaymentnumber = ""
            strinvoicenumbers = ""
            strdateEntered = ""
            strname = ""
            straccountno = ""
            strcardid = ""
            strtotal = ""
            ' badflag is reset for each row so that a flag decision from the previous payment
            ' cannot trigger a flag lookup for this one.
            badflag = False
            strfinanceFee = ""
            strfinanceFeeAccountNo = ""
            strfinanceSQL = ""
            Dim strduplicate As String : strduplicate = ""
            Dim strbuilder As String : strbuilder = ""

            Dim strrowname As String : strrowname = ""
            Dim strpaydate As String : strpaydate = ""

            Dim pmtVals As New System.Collections.Specialized.NameValueCollection
            ' Cell 5 is expected to hold a NameValueCollection with the insert SQL and the fields
            ' used in log messages. A missing key reads as Nothing. If the cell holds no
            ' collection, the first lookup throws, the empty Catch swallows it, and every field
            ' keeps its empty default while the row continues.
            pmtVals = row.Cells(5).Value
            Try
                ' If the SQL key is absent, strSQL becomes Nothing. When the row reaches the
                ' export path, the Length check then throws, and the outer general Catch logs that
                ' as a posting error.
                strSQL = pmtVals("SQL")

                strPaymentnumber = pmtVals("RecordNumber")
                strname = pmtVals("Name")
                strinvoicenumbers = pmtVals("InvoiceNumbers")
                strdateEntered = pmtVals("DateIssued")
                straccountno = pmtVals("AccountNo")
                strcardid = pmtVals("ContactID")
                strtotal = pmtVals("PaymentTotal")
                ' financeFee may be absent. VB compares Nothing as equal to "", so an absent fee
                ' skips the finance charge exactly as an empty one does.
                strfinanceFee = pmtVals("financeFee")
                strfinanceFeeAccountNo = pmtVals("financeFeeAccountNo")
                strfinanceSQL = pmtVals("financeSQL")
            Catch ex As Exception
            End Try

            Try 'Payments
                ' Only rows whose first cell is exactly "Payment" are handled. Any other row
                ' passes through the whole block with no log and no count.
                If row.Cells(0).Value = "Payment" Then
                    If flagcell.Value Then
                        ' A flagged row is never posted. It still advances the progress count and
                        ' is logged as skipping.
                        curr_paymentcount = curr_paymentcount + 1 : lbl_invpay_loaded.Text = "Skipping " & curr_paymentcount.ToString & " of " & payment_count.ToString : common.writeLogToTalreVo(strPaymentnumber, "Payment", "Skipping", 1, "") : Application.DoEvents()
                        If debug Then txttoadd = "Never Export" : common.write_debug(txttoadd) : common.writeLogToTalreVo(strPaymentnumber, "Payment", txttoadd, 10, "")
                        ' In a single-line If, every statement after Then, including the nested
                        ' Ifs, runs only when the condition holds. So in test mode badflag is
                        ' cleared and the debug notes are written only when debug is on. Outside
                        ' test mode the next line sets badflag, which sends the skipped row
                        ' through the flag lookup below.
                        If cb_testmode.Checked = True Then badflag = False : If debug Then txttoadd = "TEST MODE - RECORD NOT FLAGGED" : If debug Then common.write_debug(txttoadd) : If debug Then common.writeLogToTalreVo(strPaymentnumber, "Payment", txttoadd, 10, "")
                        If cb_testmode.Checked = False Then badflag = True
                    Else
                        ' Rows that are neither checked nor flagged are left alone: nothing is
                        ' posted, logged or counted for them.
                        If checkcell.Value Then
                            Dim tostep(0) As String
                            curr_paymentcount = curr_paymentcount + 1 : lbl_invpay_loaded.Text = "Exporting " & curr_paymentcount.ToString & " of " & payment_count.ToString
                            If debug Then common.write_debug("Exporting Payment# " & strPaymentnumber)
                            ' DoEvents lets the form repaint the progress label and handle pending
                            ' input between postings.
                            Application.DoEvents()
                            ' The duplicate check runs before anything is written, including the
                            ' finance charge. Only the exact result "yes" counts as a duplicate;
                            ' any other text lets the posting go ahead.
                            strduplicate = multi_check_for_paydupes(strPaymentnumber)
                            Dim failmsg As String : failmsg = ""
                            If strduplicate <> "yes" Then
                                'FinanceFee
                                If strfinanceFee <> "" Then
                                    ' FormatNumber rounds the fee to two decimals as text before
                                    ' the sign test. For example, "12.5" becomes "12.50", CDec
                                    ' gives 12.5, and the charge is created; "0" becomes "0.00"
                                    ' and is skipped.
                                    strfinanceFee = FormatNumber(strfinanceFee, 2)
                                    If CDec(strfinanceFee) > 0 Then
                                        ' The finance charge is created before the size check and
                                        ' before the payment insert. It has therefore already been
                                        ' sent when either of those later steps fails.
                                        createFinanceCharge(strfinanceSQL, strPaymentnumber)

                                    End If

                                End If

                                ' Insert text longer than 32768 characters is refused without
                                ' touching the database. For example, a 33000-character statement
                                ' gives a message saying the limit is exceeded by 232 characters.
                                If strSQL.Length > 32768 Then


                                    failmsg = "MYOB Import Limit Size has been exceeded by " & strSQL.Length - 32768 & " Characters (MYOB ODBC Max 32768).  Payment Unable to be exported."

                                    ' With cb_manualPayments checked, the payment lines from cell
                                    ' 8 are written out as a tab-separated text file so the
                                    ' payment can be imported by hand. The header names nine
                                    ' columns, and each MYOBPayment adds one line with its fields
                                    ' in the same order.
                                    If cb_manualPayments.Checked Then
                                        Dim bills As IList(Of MYOBPayment)
                                        Dim pay As MYOBPayment
                                        bills = row.Cells(8).Value
                                        Dim paymentline As String = "Deposit Account #:" & vbTab & "ID #:" & vbTab & "Receipt Date:" & vbTab & "Invoice #:" & vbTab & "Amount Applied:" & vbTab & "Memo:" & vbTab & "Payment Method:" & vbTab & "Payment Notes:" & vbTab & "Card ID:"
                                        For Each pay In bills
                                            paymentline = paymentline & vbNewLine & pay.DepositAccount & vbTab & pay.ID & vbTab & pay.ReceiptDate & vbTab & pay.InvoiceNumber & vbTab & pay.AmountApplied & vbTab & pay.Memo & vbTab & pay.PaymentMethod & vbTab & pay.PaymentNotes & vbTab & pay.CardID
                                        Next


                                        Dim strpath As String : strpath = ""
                                        Try
                                            ' The target folder comes from the PaymentDIR key of
                                            ' the ini section named Host & "_" & selectedCompany.
                                            ' A read failure is ignored and leaves the path empty;
                                            ' in that case no file is written and only the size
                                            ' message is reported.
                                            strpath = common.iniLoad(Host & "_" & selectedCompany, "PaymentDIR")

                                        Catch ex As Exception

                                        End Try
                                        If strpath <> "" Then
                                            ' The file name joins the payer name, with spaces
                                            ' turned into underscores, and the payment number. For
                                            ' example, name "North Side" and number "P100" give
                                            ' "\MYOBPaymentImportFile-North_Side-P100.txt", and
                                            ' the leading backslash separates this name from the
                                            ' configured folder.
                                            Dim finame As String : finame = "\MYOBPaymentImportFile-" & strname.Replace(" ", "_") & "-" & strPaymentnumber & ".txt"


                                            Try
                                                ' The writer is opened with append set to False, so
                                                ' exporting the same payment again replaces the
                                                ' earlier file instead of adding to it.
                                                Dim objWriter2 As New System.IO.StreamWriter(strpath & finame, False)
                                                objWriter2.Write(paymentline)
                                                objWriter2.Close()
                                                ' On success the file path is appended to the
                                                ' failure message. A write error is logged on its
                                                ' own and does not stop the size failure from being
                                                ' raised below.
                                                failmsg = failmsg & vbNewLine & " Import File Saved ready for import into MYOB: " & strpath & finame
                                            Catch ex As Exception
                                                txttoadd = "Error writing Payment Export File: " & ex.Message
                                                common.writeLogToTalreVo("", "Error", txttoadd, 0, "")

                                            End Try


                                        End If

                                    End If

                                    ' Throwing here routes the row to the general Catch at the
                                    ' end, which logs the message, counts an error and closes the
                                    ' connection. The payment itself is never sent.
                                    Throw New System.Exception(failmsg)
                                End If

                                ' The connection is opened only for this insert, after all checks
                                ' have passed, and is closed again right after the commit. On an
                                ' ODBC error it stays open until one of the Catch blocks closes
                                ' it.
                                m_objOdbcConn.Open()

                                Dim objTrans As OdbcTransaction
                                ' The transaction stays attached to cmdUpdate, which lets the ODBC
                                ' Catch commit it when the driver reports only a warning.
                                objTrans = m_objOdbcConn.BeginTransaction()
                                cmdUpdate.Transaction = objTrans
                                cmdUpdate.CommandText = strSQL
                                ' If the driver raises an error here, Commit and Close are
                                ' skipped. Control goes to the OdbcException handler with the
                                ' transaction still pending.
                                cmdUpdate.ExecuteNonQuery()
                                objTrans.Commit()
                                m_objOdbcConn.Close()

                                common.writeLogToTalreVo(strPaymentnumber, "Payment", "Exported", 1, "")
                                ' After a successful insert, the record is marked for flagging
                                ' unless test mode is on. This is the normal path into the flag
                                ' lookup below.
                                If cb_testmode.Checked = True Then badflag = False : If debug Then txttoadd = "TEST MODE - RECORD NOT FLAGGED" : If debug Then common.write_debug(txttoadd) : If debug Then common.writeLogToTalreVo(strPaymentnumber, "Payment", txttoadd, 10, "")
                                If cb_testmode.Checked = False Then badflag = True

                                Dim invoiceverifier As String

                                ' The verification runs after the commit. When its text contains
                                ' "[Could not be verified]", badflag is cleared so the record is
                                ' not flagged, and the text is logged with code 5 instead of 4.
                                invoiceverifier = verify_payment(strPaymentnumber)
                                If InStr(invoiceverifier, "[Could not be verified]") <> 0 Then
                                    badflag = False
                                    common.writeLogToTalreVo(strPaymentnumber, "Payment", invoiceverifier, 5, "")
                                Else
                                    common.writeLogToTalreVo(strPaymentnumber, "Payment", invoiceverifier, 4, "")
                                End If

                            Else
                                ' A duplicate is never posted again. Whether it is flagged depends
                                ' only on cb_flagondup, not on test mode.
                                txttoadd = "[Duplicate Record found in MYOB]" : common.writeLogToTalreVo(strPaymentnumber, "Payment", txttoadd, 2, "")
                                If cb_flagondup.Checked = True Then badflag = True Else badflag = False
                            End If
                        End If
                    End If
                    ' At most one flag lookup is made per row, for skipped, exported or duplicate
                    ' records alike, and only when badflag is True at this point.
                    If badflag = True Then
                        Dim warnings As New System.Collections.Specialized.NameValueCollection
                        If V11 Then
                            ' With V11 set, the payment number is passed through RegexObj.Replace
                            ' before the lookup, while the other call takes it unchanged. Either
                            ' way, the returned collection supplies "Warning" and "Flagged".
                            warnings = Search_Data.v11Flag("Payments", RegexObj.Replace(strPaymentnumber, ""))
                        Else
                            warnings = Search_Data.v10Flag("ClientPayment", strPaymentnumber)
                        End If
                        If warnings("Warning") <> "" Then
                            ' A warning is logged with the payer name prefixed, using code 6 when
                            ' "Flagged" is "1" and 7 otherwise. An empty warning logs nothing.
                            common.writeLogToTalreVo(strname & " - " & strPaymentnumber, "Payment", warnings("Warning"), If(warnings("Flagged") = "1", 6, 7), "")
                            If debug Then common.write_debug(strname & " " & warnings("Warning"))
                        End If
                    End If
                End If
            Catch Odbcx As OdbcException
                ' InStr returns a position, which is zero when the text is absent, so the Or of
                ' the two positions is non-zero when either warning text occurs. Combined with Not
                ' test mode, the error is treated as a warning only in normal mode. In test mode
                ' these messages fall to the error branch and are counted as errors.
                If (InStr(Odbcx.Message, "Memo is blank or contains invalid characters; default substituted.") Or InStr(Odbcx.Message, " ignored")) And Not cb_testmode.Checked Then
                    ' The pending insert is committed as accepted. This path runs the flag lookup
                    ' regardless of badflag, but it writes no "Exported" log and skips
                    ' verify_payment.
                    cmdUpdate.Transaction.Commit()
                    Dim warnings As New System.Collections.Specialized.NameValueCollection
                    If V11 Then
                        warnings = Search_Data.v11Flag("Payments", RegexObj.Replace(strPaymentnumber, ""))
                    Else
                        warnings = Search_Data.v10Flag("ClientPayment", strPaymentnumber)
                    End If
                    If warnings("Warning") <> "" Then
                        common.writeLogToTalreVo(strname & " - " & strPaymentnumber, "Payment", warnings("Warning"), If(warnings("Flagged") = "1", 6, 7), "")
                        If debug Then common.write_debug(strname & " " & warnings("Warning"))
                    End If
                    m_objOdbcConn.Close()
                Else
                    ' The last piece after "ODBC]" is the driver's own text, and leading spaces
                    ' and a leading "- " are removed from it. For example, " - Invalid date."
                    ' after the split becomes "- Invalid date." and then "Invalid date.". A
                    ' message without "ODBC]" is kept whole.
                    Dim s() As String = Split(Odbcx.Message, "ODBC]")
                    Dim addlinfo As String : addlinfo = ""
                    Dim myobmsg As String = s(s.Length - 1).TrimStart(" ")
                    If myobmsg.Length > 2 AndAlso myobmsg.Substring(0, 2) = "- " Then
                        myobmsg = myobmsg.Substring(2)
                    End If
                    Dim failed As Boolean = False

                    ' Cases match the whole cleaned text exactly. Most cases are empty, which
                    ' behaves the same as a message that is not listed at all: the text is logged
                    ' as it is. Cases that name a field append the value sent for it, such as the
                    ' card ID, account number, entered date or total.
                    Select Case myobmsg
                        Case "Card ID may not be blank or invalid. Sale invoice not imported."
                            addlinfo = "CardID: " & strcardid
                        Case "Account Number may not be blank"
                            addlinfo = "Account Specified: '" & straccountno & "'"
                        Case "Account Number is too long."

                        Case "Account Number must be numeric."
                            addlinfo = "Account Specified: '" & straccountno & "'"
                        Case "First digit of Account Number must be 1,2,3,4,5,6,8, or 9."
                            addlinfo = "Account Specified: '" & straccountno & "'"
                        Case "Duplicate Account Number."
                            addlinfo = "Account Specified: '" & straccountno & "'"

                        Case "Deposit Account must be a Bank Account."
                            addlinfo = "Account Specified: '" & straccountno & "'"


                        Case "Item Number may not be blank."

                        Case "Item Number may not be more than 30 characters."

                        Case "Item Number contains invalid characters."

                        Case "Duplicate Item Number."

                        Case "Invalid date."
                            addlinfo = "Date Specified: " & strdateEntered
                        Case "Transactions dated before the beginning of your financial year may not be imported."
                            addlinfo = "Date Specified: " & strdateEntered
                        Case "Transactions dated before your conversion date may not be imported."
                            addlinfo = "Date Specified: " & strdateEntered
                        Case "Transactions dated before your ""Posting Complete"" date may not be imported."
                            addlinfo = "Date Specified: " & strdateEntered
                        Case "Invalid account number."
                            addlinfo = "Account Specified: '" & straccountno & "'"
                        Case "Account number not found in list of postable accounts."
                            addlinfo = "Account Specified: '" & straccountno & "'"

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
                            addlinfo = "Amount: " & strtotal
                        Case "Card not found."
                            addlinfo = "CardID: " & strcardid
                        Case "A non-zero amount requires an account."

                        Case "Item is not sold."

                        Case "Invalid tax amount."

                        Case "Invalid quantity."

                        Case "Insufficient quantity on hand."

                        Case "Item is not bought."

                        Case "Invalid detail date."

                        Case "Not a customer in card file."
                            addlinfo = "CardID: " & strcardid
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
                            addlinfo = "CardID: " & strcardid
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
                            addlinfo = "CardID: " & strcardid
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
                            addlinfo = "Account Specified: '" & straccountno & "'"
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
                            addlinfo = "CardID: " & strcardid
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
                            ' Handles a payment that names an invoice the accounting data does not
                            ' have. The payment's invoice list is split on ", " and checked to
                            ' find out which invoices are missing.
                            Dim allmissinginvoices As String : allmissinginvoices = ""
                            Dim invoicenumbersplit(0) As String
                            invoicenumbersplit = Split(strinvoicenumbers, ", ")
                            Dim missing_inv_check As String()
                            missing_inv_check = check_for_missing_invoices(invoicenumbersplit)
                            ' This grows the run-wide list that is reset at the start of the
                            ' method. Example: length 1 plus a 3-entry result gives upper bound 0
                            ' + 3 = 3, a length of 4, with the new entries placed after the old.
                            ReDim Preserve all_missing_invoices(all_missing_invoices.Length - 1 + missing_inv_check.Length)
                            Array.Copy(missing_inv_check, 0, all_missing_invoices, all_missing_invoices.Length - missing_inv_check.Length, missing_inv_check.Length)
                            If missing_inv_check.Length > 1 Then
                                ' Entries that are Nothing or empty are skipped, because VB
                                ' compares Nothing as equal to "", and leading zeros are trimmed.
                                ' For {"00123","00456"} the loop builds " and 123 and 456", and
                                ' Substring(5) removes the first " and ", leaving "123 and 456".
                                For Each invnum As String In missing_inv_check
                                    If invnum <> Nothing Then
                                        invnum = invnum.TrimStart("0")
                                        allmissinginvoices = allmissinginvoices & " and " & invnum
                                    End If
                                Next
                                If allmissinginvoices <> "" Then
                                    allmissinginvoices = allmissinginvoices.Substring(5)
                                End If
                                ' The wording depends on the array length: exactly 2 uses
                                ' "Invoice" and more than 2 uses "Invoices".
                                If missing_inv_check.Length = 2 Then
                                    txttoadd = "Invoice " & allmissinginvoices & " cannot be found in MYOB" : common.writeLogToTalreVo(strPaymentnumber, "Payment", txttoadd, 3, "")
                                ElseIf missing_inv_check.Length > 2 Then
                                    txttoadd = "Invoices " & allmissinginvoices & " cannot be found in MYOB" : common.writeLogToTalreVo(strPaymentnumber, "Payment", txttoadd, 3, "")
                                Else
                                    txttoadd = "One of the payment invoices is missing in MYOB.  Unable to determine which one." : common.writeLogToTalreVo(strPaymentnumber, "Payment", txttoadd, 3, "")

                                End If

                            Else
                                ' A result of length 1 or 0 cannot name any invoice, so only the
                                ' generic missing-invoice message is logged.
                                txttoadd = "One of the payment invoices is missing in MYOB.  Unable to determine which one." : common.writeLogToTalreVo(strPaymentnumber, "Payment", txttoadd, 3, "")

                            End If

                            ' failed suppresses the generic "Error Posting" log below, because a
                            ' more specific message was just written. The error counter is still
                            ' incremented.
                            failed = True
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
                            addlinfo = "Account Specified: '" & straccountno & "'"
                        Case "Payment Account must have cheque privileges."
                            addlinfo = "Account Specified: '" & straccountno & "'"
                        Case "The Currency of the Deposit Account # must be local or same as Customer's."

                        Case "The Currency of the Payment Account # must be local or same as Supplier's."

                        Case "Invalid Customer PO #."

                        Case "Invalid Purchase #."

                        Case "The same invoice cannot receive multiple applications within one payment."

                        Case "The same bill cannot receive multiple applications within one bill payment."

                        Case "Invoice date not found."
                            addlinfo = "Date Specified: " & strdateEntered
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
                            addlinfo = "CardID: " & strcardid
                        Case "Duplicate Card ID found, Record not updated."
                            addlinfo = "CardID: " & strcardid
                        Case "Card ID does not match with a Customer card. Record not updated."
                            addlinfo = "CardID: " & strcardid
                        Case "Card ID does not match with a Supplier card. Record not updated."
                            addlinfo = "CardID: " & strcardid
                        Case "Card ID does not match with an Employee card. Record not updated."
                            addlinfo = "CardID: " & strcardid
                        Case "Card ID does not match with a Personal card. Record not updated."
                            addlinfo = "CardID: " & strcardid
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
                            addlinfo = "CardID: " & strcardid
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

                        Case "Account number has no match.", "Budgets cannot be imported for Header Accounts.", _
                             "Account already has budget information.", "Payroll Category may not be blank.", _
                             "Employee must be of local currency.", "Payroll category contains invalid characters.", _
                             "This Import requires Payroll component.", "Payroll category not found.", _
                             "Payroll category is not linked to employee.", "Payroll category is not an hourly wage category.", _
                             "Location ID may not be more than 10 characters.", "Location ID contains invalid characters.", _
                             "Location ID not found in the location list.", "Order quantity must be numeric.", "Billed quantity must be numeric.", _
                             "Billed quantity cannot exceed the Received quantity.", "Insufficient quantity at Location specified.", _
                             "Location ID may not be blank.", "Location may not be blank.", "Received quantity must be numeric.", _
                             "Location invalid on Quote.", "Location invalid on non-inventoried item.", "Location is not a sell or ship from location.", _
                             "No location specified; default location cannot be substituted due to insufficient quantity.", _
                             "Received quantity on order cannot be less than zero.", _
                             "Received quantity cannot exceed the Ordered quantity.", _
                             "Co/Last Name blank or invalid. Sale invoice not imported.", _
                             "Co/Last Name blank or invalid. Purchase order not imported."
                        Case "Card ID blank or invalid. Sale invoice not imported."
                            addlinfo = "CardID: " & strcardid

                        Case "Card ID blank or invalid. Purchase order not imported.", "Record ID blank or invalid. Sale invoice not imported.", _
                             "Record ID blank or invalid. Purchase order not imported.", "Supplier not found. Purchase order not imported.", _
                             "More than 1 customer found. Sale invoice not imported.", "More than 1 supplier found. Purchase order not imported.", _
                             "Co/Last Name blank or invalid. Receive payment not imported.", "Co/Last Name blank or invalid. Pay bill not imported.", _
                             "Card ID blank or invalid. Receive payment not imported.", "Card ID blank or invalid. Pay bill not imported.", _
                             "Record ID blank or invalid. Receive payment not imported.", "Record ID blank or invalid. Pay bill not imported.", _
                             "Customer not found. Receive payment not imported.", "Supplier not found. Pay bill not imported.", _
                             "More than 1 customer found. Receive payment not imported.", "More than 1 supplier found. Pay bill not imported.", _
                             "Co/Last Name blank or invalid. Spend money transaction not imported.", _
                             "Card ID blank or invalid. Spend money transaction not imported.", _
                             "Record ID blank or invalid. Spend money transaction not imported.", "Card not found. Spend money transaction not imported.", _
                             "More than 1 card found. Spend money not imported.", _
                             "Emp. Co/Last Name blank or invalid. Activity slip not imported.", "Emp. Card ID blank or invalid. Activity slip not imported.", _
                             "Emp. Record ID blank or invalid. Activity slip not imported.", "Employee/Supplier not found. Activity slip not imported.", _
                             "More than 1 employee/supplier found. Activity slip not imported.", "Co/Last Name blank or invalid. Card not imported/updated.", _
                             "Record ID does not match with a Customer card. Record not updated.", "Record ID does not match with a Supplier card. Record not updated.", _
                             "Record ID does not match with an Employee card. Record not updated.", "Record ID does not match with a Personal card. Record not updated.", _
                             "Card ID blank or invalid. Card not imported/updated.", "Record ID blank or invalid. Card not updated.", "Item not found.", _
                             "Item is not inventoried.", "Location not found.", _
                             "The combination of Quantity, Unit Cost and Amounts values is invalid.", "You may not transfer more items than you have on hand.", _
                             "If an item has a positive on-hand quantity, its value must be positive or zero.", _
                             "If you have no items on hand, the value of your stock must be zero."
                        Case "No Account specified."
                            addlinfo = "Account Specified: '" & straccountno & "'"
                        Case "Account not found."
                            addlinfo = "Account Specified: '" & straccountno & "'"
                        Case "Account invalid."
                            addlinfo = "Account Specified: '" & straccountno & "'"
                        Case "Category not found.", _
                             "Custom List Name may not be blank.", "Custom List Name contains invalid characters.", "Type may not be blank.", _
                             "Invalid Type.", "Number may not be blank.", "Invalid Number.", "Duplicate Custom List record.", _
                             "Duplicate Custom List record. Update Custom List Name may not be blank.", _
                             "Duplicate Custom List record. Update Custom List Name contains invalid characters.", _
                             "At least one of the fields Co./Last Name, Card ID or Card Record ID must contain a value.", _
                             "act log not imported.", "Card not found. Contact log not imported.", _
                             "More than 1 card found. Contact log not imported.", _
                             "Contact Log Record ID may not be blank. Contact log not imported.", _
                             "Duplicate Contact Log.", "Employee not found. Timesheet not imported.", _
                             "More than 1 employee found. Timesheet not imported.", _
                             "Emp. Co./Last Name may not be blank. Timesheet not imported.", _
                             "Emp. Card ID may not be blank. Timesheet not imported.", "Emp. Record ID may not be blank. Timesheet not imported.", _
                             "Linked Liability account for Item Receipts is missing."
                        Case "Received quantity cannot exceed the Billed quantity"
                            'Can happen, do not error on this one.
                    End Select

                    ' This check uses InStr rather than an exact match, so it applies whatever
                    ' text surrounds those words. Such messages are rewritten to a plain account
                    ' message with the account number attached.
                    If InStr(myobmsg, "Invalid Value") <> 0 AndAlso InStr(myobmsg, "DepositAccount") <> 0 Then
                        myobmsg = "Invalid Account Number Specified."
                        addlinfo = "Account Specified: '" & straccountno & "'"
                    End If

                    ' Every ODBC failure except the missing-invoice case gets exactly one log line
                    ' here, with the context value appended when a case set one.
                    If failed = False Then
                        If addlinfo = "" Then
                            txttoadd = "Error Posting: " & myobmsg : common.writeLogToTalreVo(strPaymentnumber, "Payment", txttoadd, 3, "")
                        Else
                            txttoadd = "Error Posting: " & myobmsg & " " & addlinfo : common.writeLogToTalreVo(strPaymentnumber, "Payment", txttoadd, 3, "")
                        End If
                    End If
                    ' The label text is converted to a number, incremented and stored back. After
                    ' any increment it is at least 1, so the label turns red.
                    lbl_invpay_error.Text = lbl_invpay_error.Text + 1 : If lbl_invpay_error.Text >= 1 Then lbl_invpay_error.BackColor = Color.Red Else lbl_invpay_error.BackColor = Color.White
                    ' The connection was opened before the failed insert, so it is closed here.
                    ' The pending transaction is not committed on this path.
                    m_objOdbcConn.Close() : If debug Then common.write_debug("SQL Connection #9 Closed")
                End If

            Catch ex As Exception
                ' Catches the size-limit exception thrown above and any other non-ODBC failure in
                ' the row, such as one raised by the duplicate check or finance charge calls. The
                ' message is logged and counted, and the connection is closed so that the next row
                ' can open it again.
                txttoadd = "Error Posting: " & ex.Message
                common.writeLogToTalreVo(strPaymentnumber, "Payment", txttoadd, 3, "")
                lbl_invpay_error.Text = lbl_invpay_error.Text + 1 : If lbl_invpay_error.Text >= 1 Then lbl_invpay_error.BackColor = Color.Red Else lbl_invpay_error.BackColor = Color.White
                m_objOdbcConn.Close()
            End Try
        Next
        ' Written once after the loop, including when stopme ended it early, with the current time
        ' in the message.
        common.writeLogToTalreVo("", "Info", "Finished sending Payments at " & Now.ToString, 9, "")


    End Sub

End Class
