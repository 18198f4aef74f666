' Exports grid rows tagged "Client" to the accounting database over ODBC and records the outcome
' of each row. post_clients walks dgv_view_data one row at a time. A row whose never-export box is
' ticked is only counted and logged as skipped. A row whose export box is ticked has its prepared
' SQL run inside a transaction on the shared connection m_objOdbcConn; that SQL comes from a
' NameValueCollection in the sixth cell. Outside test mode, each skipped or exported row is then
' marked through Search_Data's v11Flag or v10Flag, and every failure is logged and counted in
' lbl_clients_error.
Imports System.Data.Odbc
Imports System.Text.RegularExpressions
Imports System.ComponentModel
Imports System.Collections.Specialized


Partial Public Class AccountingLinkMain
    Inherits Form

    ''' <summary>
    ''' Reads the form's fields debug, stopme, cb_testmode, V11, client_count and RegexObj as it
    ''' runs, so their values during the loop decide what is exported, flagged and logged. Each row
    ''' is handled inside its own Try, so one failing row is logged and the loop carries on with the
    ''' next.
    ''' </summary>
    Sub post_clients()
        ' The error count lives in the label text. With implicit conversion the Integer 0 is
        ' stored as "0", and each later += 1 adds numerically, giving "1", "2" and so on. White
        ' here marks a fresh run; red is only set after an error.
        lbl_clients_error.Text = 0
        lbl_clients_error.BackColor = Color.White

        If debug = True Then common.write_debug("------------------------------")
        If debug = True Then common.write_debug("Exporting Clients")
        Dim tmpCompanyID As String
        Dim tmprowcounter As Integer
        Dim tmpcontinue As Boolean
        ' The connection string from myobCS("") is set once, before the loop. Every row reuses
        ' this one connection, opening and closing it for each export.
        tmpCompanyID = myobCS("")
        m_objOdbcConn.ConnectionString = tmpCompanyID
        Dim myCmd As New Odbc.OdbcCommand
        ' One command object serves all rows, and its CommandText and Transaction are overwritten
        ' for each exported row. The "substituted" handler below reaches the open transaction
        ' through this object.
        myCmd = m_objOdbcConn.CreateCommand

        ' The counter goes up for both skipped and exported rows, so the first number in the
        ' progress label covers both kinds and is shown against client_count.
        tmprowcounter = 0
        tmpcontinue = False
        ' Declared outside the loop and replaced by a fresh lookup result each time a record is
        ' flagged.
        Dim client_custom_flag As NameValueCollection
        For Each x As DataGridViewRow In dgv_view_data.Rows
          ' stopme is read only at the top of each row. Setting it lets the current row finish,
          ' including its commit and flagging, and ends the loop before the next row; the closing
          ' "Finished" log line is still written.
          If stopme = True Then
              Exit For
          End If
          Dim client_inactive_cb As dgvcbcell 
          Dim client_active_cb As dgvcbcell 
          Dim SQL_Statement As String
          Dim MYOB_ID As String
          Dim MYOB_Name As String
          Dim MYOB_RN As String
          Dim tmpMYOB_Individual As String
          ' Column 2 holds the export box and column 3 the never-export box. The never-export box
          ' is tested first, so a row with both boxes ticked is skipped rather than exported.
          client_active_cb = x.Cells(2)
          client_inactive_cb = x.Cells(3)
          SQL_Statement = ""
          MYOB_Name = ""
          MYOB_RN = ""
          tmpMYOB_Individual = ""
          MYOB_ID = ""
          Dim debug_info As New NameValueCollection
          ' Column 5 carries the row's prepared data: the SQL to run, plus Name, RecordNumber and
          ' isIndividual. A missing key just returns Nothing. If the cell holds no collection, the
          ' lookups throw; the empty Catch swallows that and leaves all four strings at "", so the
          ' row goes on with empty SQL and blank names.
          debug_info = x.Cells(5).Value
          Try
            SQL_Statement = debug_info("SQL")
            MYOB_Name = debug_info("Name")
            MYOB_RN = debug_info("RecordNumber")
            tmpMYOB_Individual = debug_info("isIndividual")
          Catch ex As Exception
          End Try

          ' Cleared for every row so that a flag decision never carries over from the previous
          ' row. Only the two branches below can set it.
          tmpcontinue = False

            Try
              ' A row whose first column is anything other than "Client" falls through with
              ' tmpcontinue still False, so it is neither counted, exported nor flagged.
              If x.Cells(0).Value = "Client" Then
                ' The checkbox value is an Object and is converted to Boolean at run time. A row
                ' with neither box ticked takes neither branch and is left alone.
                If client_inactive_cb.Value = True Then
                  tmprowcounter += 1
                  ' For example, the third handled row out of 40 clients shows "Skipping 3 of 40".
                  lbl_clients_loaded.Text = "Skipping " + tmprowcounter.ToString + " of " + client_count.ToString
                  common.writeLogToTalreVo(MYOB_Name + " - " + MYOB_RN, "Client", "Skipping", 1, "")
                  ' DoEvents processes queued window messages, so the label repaints while this
                  ' loop holds the UI thread.
                  Application.DoEvents()

                  If debug = True Then
                    txttoadd = "Never Export"
                    common.write_debug(txttoadd)
                    common.writeLogToTalreVo(MYOB_Name + " - " + MYOB_RN, "Client", txttoadd, 10, "")
                  End If

                  ' In test mode nothing is sent to Search_Data for a skipped record. Outside test
                  ' mode the skipped record is flagged exactly like an exported one, through the
                  ' block after the branches.
                  If cb_testmode.Checked = True Then         'Test Mode
                    If debug = True Then
                      txttoadd = "TEST MODE - RECORD NOT FLAGGED"
                      common.write_debug(txttoadd)
                      common.writeLogToTalreVo(MYOB_Name + " - " + MYOB_RN, "Client", txttoadd, 10, "")
                    End If
                    tmpcontinue = False
                  Else
                    tmpcontinue = True
                  End If
                ElseIf client_active_cb.Value = True Then
                  tmprowcounter += 1
                  lbl_clients_loaded.Text = "Exporting " + tmprowcounter.ToString + " of " + client_count.ToString
                  If debug = True Then
                    txttoadd = "Exporting Client " + MYOB_Name + " " + MYOB_RN
                    common.write_debug(txttoadd)
                    common.writeLogToTalreVo(MYOB_Name + " - " + MYOB_RN, "Client", txttoadd, 10, "")
                  End If
                  Application.DoEvents()

                  ' The connection is opened for each exported row and closed after the commit, so
                  ' it is closed between rows. If anything below throws, the Catch blocks close it
                  ' instead.
                  m_objOdbcConn.Open()
                  If debug = True Then common.write_debug("SQL Connection #1 Open")

                  Dim myTran As OdbcTransaction
                  ' The statement runs inside an explicit transaction, so the "substituted"
                  ' handler can still commit it after an OdbcException has been raised.
                  myTran = m_objOdbcConn.BeginTransaction()
                  myCmd.Transaction = myTran

                  ' SQL_Statement is taken unchanged from the row's column-5 collection and is ""
                  ' if that lookup failed. Any exception from ExecuteNonQuery goes to the Catch
                  ' blocks below.
                  myCmd.CommandText = SQL_Statement
                  myCmd.ExecuteNonQuery()

                  ' "Exported into MYOB" is logged only after both Commit and Close succeed; an
                  ' exception in either one skips that line.
                  myTran.Commit()
                  m_objOdbcConn.Close()
                  common.writeLogToTalreVo(MYOB_Name + " - " + MYOB_RN, "Client", "Exported into MYOB", 1, "")

                  If debug = True Then common.write_debug("SQL Connection #1 Closed")

                  ' Test mode does not stop the SQL above from running and committing. It only
                  ' suppresses the flag step that follows.
                  If cb_testmode.Checked = True Then         'Test Mode
                    If debug = True Then
                      txttoadd = "TEST MODE - RECORD NOT FLAGGED"
                      common.write_debug(txttoadd)
                      common.writeLogToTalreVo(MYOB_Name + " - " + MYOB_RN, "Client", txttoadd, 10, "")
                    End If
                    tmpcontinue = False
                  Else
                    tmpcontinue = True
                  End If
                End If
              End If


              ' Reached for skipped and exported records outside test mode. An exception raised
              ' while flagging goes to the same Catch blocks and is logged as an error posting the
              ' client, even though the export has already been committed.
              If tmpcontinue = True Then
                client_custom_flag = New NameValueCollection
                ' V11 picks the lookup. v11Flag gets the table name "Clients" and the record
                ' number with RegexObj's matches removed; v10Flag gets "Client" and the record
                ' number as it is.
                If V11 = True Then
                  client_custom_flag = My.Forms.Search_Data.v11Flag("Clients", RegexObj.Replace(MYOB_RN, ""))
                Else
                  client_custom_flag = My.Forms.Search_Data.v10Flag("Client", MYOB_RN)
                End If
                ' A blank Warning means nothing is logged, and so does a missing one, because
                ' Nothing compares equal to "" in Visual Basic string comparison. A non-blank
                ' warning is logged at level 6 when Flagged is "1" and at level 7 otherwise.
                If client_custom_flag("Warning") <> "" Then
                  common.writeLogToTalreVo(MYOB_Name + " - " + MYOB_RN, "Client", client_custom_flag("Warning"), If(client_custom_flag("Flagged") = "1", 6, 7), "")
                  If debug = True Then common.write_debug(MYOB_Name + " " + client_custom_flag("Warning"))
                End If
              End If


            Catch ex_ as Odbc.OdbcException            
              ' InStr returns 0 when "substituted" is absent. A message that contains it is
              ' handled as a success outside test mode: the open transaction is committed and the
              ' record is flagged. In test mode the same message goes to the Else branch and is
              ' counted as a failure.
              If InStr(Ex_.Message, "substituted") <> 0 And Not cb_testmode.Checked Then          'Test Mode
                If debug = True Then common.write_debug("Record Substituted in MYOB")
                ' The transaction attached to myCmd is committed here rather than dropped, so the
                ' statement's effect is kept. No "Exported into MYOB" line is written on this
                ' path.
                myCmd.Transaction.Commit()
                m_objOdbcConn.Close()
                ' Repeats the flag lookup and warning logging of the normal path, because jumping
                ' into this handler skipped that block.
                client_custom_flag = New NameValueCollection
                If V11 = True Then
                  client_custom_flag = My.Forms.Search_Data.v11Flag("Clients", RegexObj.Replace(MYOB_RN, ""))
                Else
                  client_custom_flag = My.Forms.Search_Data.v10Flag("Client", MYOB_RN)
                End If
                If client_custom_flag("Warning") <> "" Then
                   common.writeLogToTalreVo(MYOB_Name + " - " + MYOB_RN, "Client", client_custom_flag("Warning"), If(client_custom_flag("Flagged") = "1", 6, 7), "")
                  If debug = True Then common.write_debug(MYOB_Name + " " + client_custom_flag("Warning"))
                End If
              Else
                Dim msg_parts As String()
                Dim Tmp_Desc As String
                ' Driver messages carry bracketed prefixes, and splitting on "ODBC]" and keeping
                ' the last piece drops them. For example, text ending "[ODBC] - Duplicate card."
                ' leaves " - Duplicate card.". TrimStart turns that into "- Duplicate card.", and
                ' the prefix strip below gives "Duplicate card.". If "ODBC]" is absent, Split
                ' returns one element and the whole message is kept.
                msg_parts = Split(Ex_.Message, "ODBC]")
                Tmp_Desc = ""
                Dim Tmp_WarningMessage As String
                Tmp_WarningMessage = msg_parts(msg_parts.Length - 1).TrimStart(" ")
                ' The length test keeps Substring(0, 2) from being called on a message shorter
                ' than two characters. A message of exactly two characters is left untouched.
                If Tmp_WarningMessage.Length > 2 Then
                  If Tmp_WarningMessage.Substring(0, 2) = "- " Then
                    Tmp_WarningMessage = Tmp_WarningMessage.Substring(2)
                  End If
                End If
                ' Each Case text must match the stripped message exactly, including case and the
                ' final punctuation. Only the card-identity cases set Tmp_Desc to "CardID: " plus
                ' the record number. Every other listed case, and any message not listed, leaves
                ' Tmp_Desc empty, so the message is logged as it is.
                Select Case Tmp_WarningMessage
                  Case "Card ID may not be blank or invalid. Sale invoice not imported."                       ' IMPORT-0061 Job Import 
                    Tmp_Desc = "CardID: " + MYOB_RN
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
                  Case "Company Name contains invalid characters." ' no def cross ref
                  Case "First Name contains invalid characters." ' no def cross ref
                  Case "Last Name contains invalid characters." ' no def cross ref
                  Case "Co./Last Name may not be blank."  ' IMPORT-0046
                  Case "Duplicate card." ' can not map to a field
                  ' Visual Basic's Select Case never falls through, so an empty Case such as
                  ' "Duplicate card." just above does nothing. Only "Card not found." on the next
                  ' line adds the CardID text.
                  Case "Invalid amount."
                  Case "Card not found." 'IMPORT-0061
                    Tmp_Desc = "CardID: " + MYOB_RN
                  Case "A non-zero amount requires an account."
                  Case "Item is not sold."
                  Case "Invalid tax amount."
                  Case "Invalid quantity."
                  Case "Insufficient quantity on hand."
                  Case "Item is not bought."
                  Case "Invalid detail date."
                  Case "Not a customer in card file." 'IMPORT-0061
                    Tmp_Desc = "CardID: " + MYOB_RN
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
                  Case "Account Name contains invalid characters."   ' missing XMAP definition
                  Case "Invalid transaction amount."
                  Case "Activity ID not found."
                  Case "Employee Card not found."    ' IMPORT-0287
                  ' "Employee Card not found." on the line above gets no hint. "Customer not
                  ' found." does, because it is the customer's card number that this row carries.
                  Case "Customer not found."   ' IMPORT-0047
                    Tmp_Desc = "CardID: " + MYOB_RN
                  Case "Invalid Rate."   
                  Case "Invalid Units."
                  Case "Employee may not be blank."
                  Case "Activity ID may not be blank."
                  Case "Date may not be blank."
                  Case "Duplicate Slip ID#."
                  Case "Duplicate Activity ID."    
                  Case "Activity ID contains invalid characters."
                  Case "Activity ID may not be more than 30 characters."
                  Case "Employee Co./Last Name may not be blank."   ' no def cross ref
                  Case "Employee Co./Last Name is too long or contains invalid characters."    ' IMPORT-0287
                  Case "Employee First Name is too long or contains invalid characters."  ' no def cross ref
                  Case "Customer Co./Last Name is too long or contains invalid characters."   ' IMPORT-0047
                  Case "Customer Card not found."    ' IMPORT-0061
                    Tmp_Desc = "CardID: " + MYOB_RN
                  Case "Customer Co./Last Name cannot be blank; activity is chargeable."
                  Case "Customer First Name is too long or contains invalid characters."   ' no def cross ref
                  Case "Invalid unit amount."
                  Case "Currency code is too long or contains invalid characters."
                  Case "Transactions in foreign currency attached to card."
                  Case "Currency Code not found in the currency list."
                  Case "Multiple currencies specified."
                  Case "The invoice's currency code is different than the customer's currency code."
                  Case "Transactions in foreign currency attached to account."   ' no def cross ref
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
                  Case "Card ID contains invalid characters."    ' IMPORT-0061
                    Tmp_Desc = "CardID: " + MYOB_RN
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
                  Case "Invoice # not found."      ' IMPORT-0301
                  Case "Purchase # not found."     ' IMPORT-0301
                  Case "Payments are not allowed on quotes & credits."   ' IMPORT-0301
                  Case "Payments are not allowed on quotes & debits."   ' IMPORT-0301
                  Case "The card attached to the invoice is not the same as the card attached to the payment."   ' IMPORT-0301
                  Case "The card attached to the purchase is not the same as the card attached to the payment."  ' IMPORT-0301
                  Case "A value must exist within either the Invoice # or Customer PO # fields."   ' IMPORT-0301
                  Case "A value must exist within either the Purchase # or Supplier's # fields."  ' IMPORT-0301
                  Case "Multiple Co/Last Names found."  ' IMPORT-0301
                  Case "Multiple First Names found."    ' IMPORT-0301  missing XMAP def
                  Case "Deposit Account must have cheque privileges."   ' IMPORT-0301
                  Case "Payment Account must have cheque privileges."    ' IMPORT-0301
                  Case "The Currency of the Deposit Account # must be local or same as Customer's."    ' IMPORT-0301
                  Case "The Currency of the Payment Account # must be local or same as Supplier's."      ' IMPORT-0301
                  Case "Invalid Customer PO #."       ' IMPORT-0301
                  Case "Invalid Purchase #."          ' IMPORT-0301
                  Case "The same invoice cannot receive multiple applications within one payment."   ' IMPORT-0301
                  Case "The same bill cannot receive multiple applications within one bill payment."  ' IMPORT-0301
                  Case "Invoice date not found."      ' IMPORT-0301
                  Case "Bill date not found."         ' IMPORT-0301
                  Case "Customer PO # not found."     ' IMPORT-0301
                  Case "Supplier # not found."        ' IMPORT-0301
                  Case "Invalid Customer PO #."       ' IMPORT-0301
                  Case "Invalid Supplier #."          ' IMPORT-0301
                  Case "Amount Applied is invalid or blank."      ' IMPORT-0301
                  Case "The Receive Payments currency code is different than the Customer's currency code."  ' IMPORT-0301
                  Case "The Pay Bills currency code is different than the Supplier's currency code."        ' IMPORT-0301
                  Case "Linked Asset Account for customer receivables is missing."     ' IMPORT-0301
                  Case "Linked Asset Account for customer receivables in the foreign currency is missing."   ' IMPORT-0301
                  Case "Linked Liability Account for supplier payables is missing."    ' IMPORT-0301
                  Case "Linked Liability Account for supplier payables in the foreign currency is missing."   ' IMPORT-0301
                  Case "The customer's number doesn't match number on invoice."   ' IMPORT-0301
                  Case "The supplier's number doesn't match number on purchase."   ' IMPORT-0301
                  Case "Linked account for discounts given is missing."   ' IMPORT-0301
                  Case "Linked account for discounts given in the foreign currency is missing."   ' IMPORT-0301
                  Case "Linked account for discounts taken is missing."   ' IMPORT-0301
                  Case "Linked account for discounts taken in the foreign currency is missing."   ' IMPORT-0301
                  Case "Job not found in list of detail jobs."  
                  Case "Multiple jobs may not be imported."  
                  Case "A cost centre is required."       
                  ' Messages that say the card could not be identified or matched get the record
                  ' number appended, so the log shows which card ID was sent.
                  Case "A valid entry must exist within either the Co./Last Name or CardID fields."   ' IMPORT-0301
                    Tmp_Desc = "CardID: " + MYOB_RN
                  Case "Duplicate Card ID found, Record not updated."   ' IMPORT-0301
                    Tmp_Desc = "CardID: " + MYOB_RN
                  Case "Card ID does not match with a Customer card. Record not updated."    ' IMPORT-0301
                    Tmp_Desc = "CardID: " + MYOB_RN
                  Case "Card ID does not match with a Supplier card. Record not updated."    ' IMPORT-0301
                    Tmp_Desc = "CardID: " + MYOB_RN
                  Case "Card ID does not match with an Employee card. Record not updated."   ' IMPORT-0301
                    Tmp_Desc = "CardID: " + MYOB_RN
                  Case "Card ID does not match with a Personal card. Record not updated."   ' IMPORT-0301
                    Tmp_Desc = "CardID: " + MYOB_RN
                  Case "Job Number may not be blank."
                  Case "Job Number contains invalid characters."
                  Case "Duplicate Job Number."
                  Case "File is busy; Import did not start."   ' IMPORT-0288
                  Case "Account number prefix does not match Account Type"
                  Case "Duplicate Invoice Number"
                  Case "Duplicate Customer PO number"
                  Case "Account Type is too long or contains invalid characters. Duplicate account number"  ' IMPORT-0053
                  Case "Exchange account cannot be a header account." 
                  Case "Exchange account must be a postable account"
                  Case "Duplicate Purchase Order Number"
                  Case "Sub-Job Number contains invalid characters"
                  ' This wording gets no hint, while the Card ID wording on the next line does;
                  ' the exact text decides it.
                  Case "Customer not found. Sale invoice not imported."
                  Case "Card ID does not match with a Customer card. Sale invoice not imported"   ' IMPORT-0061
                    Tmp_Desc = "CardID: " + MYOB_RN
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
                  Case "Card ID blank or invalid. Sale invoice not imported." 'IMPORT-0061
                    Tmp_Desc = "CardID: " + MYOB_RN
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
                  Case "Co/Last Name blank or invalid. Spend money transaction not imported."    'missing refs       
                  Case "Card ID blank or invalid. Spend money transaction not imported."  
                  Case "Record ID blank or invalid. Spend money transaction not imported."  
                  Case "Card not found. Spend money transaction not imported."  
                  Case "More than 1 card found. Spend money not imported."  
                  Case "Emp. Co/Last Name blank or invalid. Activity slip not imported." 
                  Case "Emp. Card ID blank or invalid. Activity slip not imported." 
                  Case "Emp. Record ID blank or invalid. Activity slip not imported." 
                  Case "Employee/Supplier not found. Activity slip not imported." 
                  Case "More than 1 employee/supplier found. Activity slip not imported."  
                  Case "Co/Last Name blank or invalid. Card not imported/updated."   'no refs 
                  ' The Record ID variants get no CardID text, unlike the matching Card ID
                  ' variants above, which append MYOB_RN.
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
                  ' This is the last listed text; anything after it in the driver's vocabulary is
                  ' simply logged unchanged.
                  Case "Received quantity cannot exceed the Billed quantity" 
                End Select

                ' Builds the log line from the name, the stripped message and any hint. For
                ' example, name "Alpha", message "Card not found." and record "C001" give "Error
                ' Posting Client Alpha: Card not found. CardID: C001".
                txttoadd = "Error Posting Client " + MYOB_Name + ": " + Tmp_WarningMessage
                If Tmp_Desc <> "" Then
                    txttoadd += " " + Tmp_Desc
                End If
                 common.writeLogToTalreVo(MYOB_Name + " - " + MYOB_RN, "Client", txttoadd, 3, "")
                ' Text += 1 converts the label's text to a number, adds 1 and stores the result,
                ' so "2" becomes "3". The >= test also compares the text as a number, so after any
                ' error the label turns red.
                lbl_clients_error.Text += 1
                If lbl_clients_error.Text >= 1 Then
                    lbl_clients_error.BackColor = Color.Red
                Else
                    lbl_clients_error.BackColor = Color.White
                End If
                ' Closes the connection left open by the failed row so that the next row's Open
                ' starts from a closed connection. Nothing is committed on this path.
                m_objOdbcConn.Close()
                If debug = True Then common.write_debug("SQL Connection #1 Closed")
              End If
            Catch ex As Exception
              ' Any exception that is not an OdbcException is logged here with its raw message and
              ' no record-number hint. That includes a checkbox value that cannot be converted to
              ' Boolean and a failing flag lookup.
              txttoadd = "Error Posting Client " + MYOB_Name + ": " + ex.Message
              common.writeLogToTalreVo(MYOB_Name + " - " + MYOB_RN, "Client", txttoadd, 3, "")
              ' Counted and coloured the same way as in the ODBC branch, so both kinds of failure
              ' add to one total.
              lbl_clients_error.Text += 1
              If debug = True Then common.write_debug("An Error occured: " + ex.Message)
              If lbl_clients_error.Text >= 1 Then
                lbl_clients_error.BackColor = Color.Red
              Else
                lbl_clients_error.BackColor = Color.White
              End If
              ' Closed for the same reason as in the ODBC branch, so the next exported row can
              ' open the connection again.
              m_objOdbcConn.Close()
            End Try

        Next
        ' Written once after the loop, whether it ended normally or was stopped through stopme,
        ' with the current time in the text.
        common.writeLogToTalreVo("", "Info", "Finished sending Clients at " + Now.ToString, 9, "")
        If debug = True Then common.write_debug("------------------------------")
    End Sub



End Class
