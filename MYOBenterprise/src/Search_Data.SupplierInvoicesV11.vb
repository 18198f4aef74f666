' Turns a list of supplier and contractor invoice results into rows of the review grid on
' AccountingLinkMain, each valid row carrying an INSERT statement for a service-purchase import
' table. For each invoice it gathers key fields into a NameValueCollection, checks the header
' fields, then checks and normalises each department line into one value tuple, and for credits in
' V11 mode it may add a restocking-fee tuple. The column list is then built under the same flag
' checks as the tuples, so the two always line up. Invalid invoices get a pink grid row and a log
' entry, and zero-total invoices are flagged and taken off the loaded counters instead of being
' queued. When dependent loading is on, each new contact ID is fetched once and passed to
' process_suppliers_v11, with the supplier and contractor checkboxes briefly forced on and then
' restored.
Imports System.ComponentModel
Imports IniParser
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports MYOBenterprise.ODBC

Partial Public Class Search_Data
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Works invoice by invoice and writes its results into shared state: grid rows, the loaded
    ''' counters and labels, supplierIDs and contractorIDs, datatotalcount and the txttoadd message
    ''' field. A missing default tax code sets stopme and leaves the method at once, so grid rows
    ''' already added for earlier invoices stay in place.
    ''' </summary>
    Public Sub process_supplier_invoices_v11(ByVal supplierInvoiceData As IList(Of SupplierInvoiceResult))
        If AccountingLinkMain.debug = True Then
            common.write_debug("Start Process Supplier and Contactor Invoice")
        End If
        ' Running invoice counter passed to update_label for progress. It is raised for every
        ' invoice, including invalid ones, but it reaches update_label only for invoices that get
        ' past all the validation steps.
        Dim x As Integer = 0
        If supplierInvoiceData.Count > 0 Then
            For Each supplierInvoice As SupplierInvoiceResult In supplierInvoiceData

                ' Summary fields for this invoice. The same collection is attached as the sixth
                ' cell of whichever grid row this invoice produces, and valid invoices also get
                ' the "SQL" entry added later.
                Dim xx As New Collections.Specialized.NameValueCollection
                Dim additional = ""
                Dim type As String = supplierInvoice.Type
                ' These lists are created anew for each invoice. accounts keeps the raw account
                ' numbers (with '-') for the grid, jobsused and catused record lookups that
                ' succeeded, and output gathers one SQL value tuple per line.
                Dim accounts As New ArrayList
                Dim jobsused As New ArrayList
                Dim catused As New ArrayList
                Dim output As New ArrayList

                x = x + 1

                xx.Add("Name", supplierInvoice.AccPayContactName)
                xx.Add("RecordNumber", supplierInvoice.AccPayInvoiceNo)
                ' The card ID prefix depends on the type text: any type containing "Supplier" gets
                ' "SUP" and all others get "CON". For example, type "Supplier Invoice" with
                ' contact ID 42 gives "SUP42". The same rule is used again for CardID and for the
                ' dependent lookup.
                xx.Add("ContactID", If(supplierInvoice.Type.Contains("Supplier"), "SUP", "CON") & supplierInvoice.AccPayContactID)
                xx.Add("ReceiptID", supplierInvoice.AccPayReceiptID)
                xx.Add("ReceiptNo", supplierInvoice.AccPayReceiptNo)
                xx.Add("OrderNo", supplierInvoice.OrderNo)
                xx.Add("AmountExTax", supplierInvoice.AmountExTax)
                ' Invoice tax is derived as inc minus ex. For example, AmountIncTax 110 and
                ' AmountExTax 100 give a GST of 10.
                xx.Add("GST", CDbl(supplierInvoice.AmountIncTax) - CDbl(supplierInvoice.AmountExTax))
                xx.Add("Type", type)
                xx.Add("JSON", supplierInvoice.json)

                ' An invoice with no department lines gets a row with both checkbox cells set True
                ' and locked, and is logged with status 1 as downloaded. No SQL is built for it,
                ' so it is treated as finished without importing anything.
                If supplierInvoice.Departments.Count = 0 Then
                    AccountingLinkMain.dgv_view_data.Rows.Add("Invalid " & type, "Invalid " & type & " - No Items Found - will not be transfered to MYOB and will be marked as exported in talreVo.", True, True, supplierInvoice.AccPayInvoiceNo, xx)
                    AccountingLinkMain.dgv_view_data.Rows(AccountingLinkMain.dgv_view_data.Rows.Count - 1).Cells(2).ReadOnly = True
                    AccountingLinkMain.dgv_view_data.Rows(AccountingLinkMain.dgv_view_data.Rows.Count - 1).Cells(3).ReadOnly = True
                    common.writeLogToTalreVo(supplierInvoice.AccPayInvoiceNo, "Invalid " & type, "Downloaded", 1, "")
                Else


                    Dim invFail As Boolean = False
                    Dim faileReason As String = ""

                    ' Outside V11 mode the numeric order number comes from oldOrderNo. If it
                    ' contains '-', the text before the first dash is kept, so "1234-2" becomes
                    ' "1234". Otherwise whatever RegexObj matches is removed from the text. In V11
                    ' mode OrderNo is used as delivered.
                    If AccountingLinkMain.V11 = False Then
                        'convert order to no -
                        'ensure integers only
                        supplierInvoice.OrderNo = 0
                        If supplierInvoice.oldOrderNo.Contains("-") Then
                            Dim tmpSplit() As String = Split(supplierInvoice.oldOrderNo, "-")
                            supplierInvoice.OrderNo = tmpSplit(0)

                        Else
                            supplierInvoice.OrderNo = RegexObj.Replace(supplierInvoice.oldOrderNo, "")
                        End If
                    End If
                    '**************
                    'test invoice for problems
                    '#1 - is empty?
                    If supplierInvoice.AccPayInvoiceNo = "" Then
                        AccountingLinkMain.txttoadd = type & " (" & supplierInvoice.AccPayInvoiceNo & ") Accounts Payable Invoice Number is empty"
                        common.writeLogToTalreVo("", "Validation Error", AccountingLinkMain.txttoadd, 3, "")
                        invFail = True
                        faileReason += AccountingLinkMain.txttoadd & vbNewLine
                    End If
                    '#2 - is empty?
                    If supplierInvoice.AccPayReceiptNo = 0 Then
                        AccountingLinkMain.txttoadd = type & " (" & supplierInvoice.AccPayInvoiceNo & ") Accounts Payable Receipt Number is empty"
                        common.writeLogToTalreVo("", "Validation Error", AccountingLinkMain.txttoadd, 3, "")
                        invFail = True
                        faileReason += AccountingLinkMain.txttoadd & vbNewLine
                    End If
                    '#3 - is empty?
                    If supplierInvoice.DateIssued = "" Then
                        AccountingLinkMain.txttoadd = type & " (" & supplierInvoice.AccPayInvoiceNo & ") Date Issued is empty"
                        common.writeLogToTalreVo("", "Validation Error", AccountingLinkMain.txttoadd, 3, "")
                        invFail = True
                        faileReason += AccountingLinkMain.txttoadd & vbNewLine
                    End If
                    '#4 - is empty?
                    If supplierInvoice.Type = "" Then
                        AccountingLinkMain.txttoadd = "(" & supplierInvoice.AccPayInvoiceNo & ") Receipt Type is empty"
                        common.writeLogToTalreVo("", "Validation Error", AccountingLinkMain.txttoadd, 3, "")
                        invFail = True
                        faileReason += AccountingLinkMain.txttoadd & vbNewLine
                    End If
                    '#5 - is empty?
                    If supplierInvoice.OrderNo = 0 Then
                        AccountingLinkMain.txttoadd = "(" & supplierInvoice.AccPayInvoiceNo & ") Order Number is empty"
                        common.writeLogToTalreVo("", "Validation Error", AccountingLinkMain.txttoadd, 3, "")
                        invFail = True
                        faileReason += AccountingLinkMain.txttoadd & vbNewLine
                    End If
                    '#7 - is empty?
                    If supplierInvoice.PaymentTerm = "" Then
                        AccountingLinkMain.txttoadd = "(" & supplierInvoice.AccPayInvoiceNo & ") Payment Term is empty"
                        common.writeLogToTalreVo("", "Validation Error", AccountingLinkMain.txttoadd, 3, "")
                        invFail = True
                        faileReason += AccountingLinkMain.txttoadd & vbNewLine
                    End If
                    '#9 - is empty?
                    If supplierInvoice.PaymentTermType = "" Then
                        AccountingLinkMain.txttoadd = "(" & supplierInvoice.AccPayInvoiceNo & ") Payment Term Type is empty"
                        common.writeLogToTalreVo("", "Validation Error", AccountingLinkMain.txttoadd, 3, "")
                        invFail = True
                        faileReason += AccountingLinkMain.txttoadd & vbNewLine
                    End If

                    ' Category is checked only when category tracking is on, and an empty category
                    ' passes. A name longer than 15 characters fails without any lookup. Otherwise
                    ' checkCategoryExists must confirm the name, and the name is then recorded in
                    ' catused.
                    If AccountingLinkMain.cb_cat_tracking.Checked Then
                        If Not String.IsNullOrEmpty(supplierInvoice.Category) Then
                            If supplierInvoice.Category.Length > 15 Then
                                AccountingLinkMain.txttoadd = type & " (" & supplierInvoice.AccPayInvoiceNo & ") Category [Cost Centre] '" & supplierInvoice.Category & "' name is greater than 15 characters.  Must be 15 characters or less."
                                common.writeLogToTalreVo("", "Validation Error", AccountingLinkMain.txttoadd, 3, "")
                                invFail = True
                                faileReason += AccountingLinkMain.txttoadd & vbNewLine
                            Else
                                If catused.Contains(supplierInvoice.Category) = False Then
                                    If checkCategoryExists(supplierInvoice.Category) Then
                                        catused.Add(supplierInvoice.Category)
                                    Else
                                        AccountingLinkMain.txttoadd = type & " (" & supplierInvoice.AccPayInvoiceNo & ") Category [Cost Centre] '" & supplierInvoice.Category & "' not found in MYOB"
                                        common.writeLogToTalreVo("", "Validation Error", AccountingLinkMain.txttoadd, 3, "")
                                        invFail = True
                                        faileReason += AccountingLinkMain.txttoadd & vbNewLine
                                    End If
                                End If
                            End If
                        End If
                    End If


                    ' Failed header checks give an unticked row: cell 2 is locked, cell 3 stays
                    ' editable, and the description cell is shaded pink. The invoice is logged at
                    ' level 3, and no department line is processed.
                    If invFail Then

                        AccountingLinkMain.dgv_view_data.Rows.Add("Invalid " & type, "Invalid " & type & " - Validation Error" & vbNewLine & faileReason.TrimEnd, False, False, supplierInvoice.AccPayInvoiceNo, xx)
                        AccountingLinkMain.dgv_view_data.Rows(AccountingLinkMain.dgv_view_data.Rows.Count - 1).Cells(2).ReadOnly = True
                        AccountingLinkMain.dgv_view_data.Rows(AccountingLinkMain.dgv_view_data.Rows.Count - 1).Cells(3).ReadOnly = False
                        AccountingLinkMain.dgv_view_data.Rows(AccountingLinkMain.dgv_view_data.Rows.Count - 1).Cells(1).Style.BackColor = Color.LightPink
                        common.writeLogToTalreVo(supplierInvoice.AccPayInvoiceNo, "Invalid " & type, "Downloaded", 3, "")

                    Else

                        ' Line breaks in the addresses are flattened to spaces so each address
                        ' goes into the import as a single-line value.
                        supplierInvoice.MailAddress = supplierInvoice.MailAddress.Replace(vbNewLine, " ")
                        supplierInvoice.HomeAddress = supplierInvoice.HomeAddress.Replace(vbNewLine, " ")
                        ' Freight tax is computed the same way as the invoice tax, but in Decimal.
                        ' For example, inc 22 minus ex 20 gives 2.
                        supplierInvoice.FreightGSTAmount = CDec(supplierInvoice.FreightAmountIncTax) - CDec(supplierInvoice.FreightAmountExTax)

                        Dim paymentTermDaysArray As New Collections.Specialized.NameValueCollection
                        ' getPaymentTerms returns a collection that is read later only through its
                        ' "PaymentIsDue" and "BalanceDueDays" keys, and the same values are used
                        ' for every tuple of this invoice.
                        paymentTermDaysArray = getPaymentTerms(supplierInvoice.PaymentTerm, supplierInvoice.PaymentTermType)
                        '------------------
                        If supplierInvoice.AccPayInvoiceNo.Length > 20 Then
                            supplierInvoice.AccPayInvoiceNo = supplierInvoice.AccPayInvoiceNo.Substring(0, 20)
                            additional = additional & "Supplier Invoice Greater than 20 character maximum.  Truncated to " & supplierInvoice.AccPayInvoiceNo & vbNewLine

                        End If

                        Dim dateIssuedFix As New Collections.Specialized.NameValueCollection
                        ' formatDate returns "newValue", which replaces DateIssued for the SQL and
                        ' the grid text, and an optional "warning", which is collected into
                        ' additional.
                        dateIssuedFix = formatDate(supplierInvoice.DateIssued, False)
                        supplierInvoice.DateIssued = dateIssuedFix("newValue")
                        If dateIssuedFix("warning") <> "" Then
                            additional += dateIssuedFix("warning") & vbNewLine
                        End If

                        ' The header checks all passed by this point. The flag and reason text are
                        ' reset so that they track only line-level failures.
                        invFail = False
                        faileReason = ""
                        '------------------

                        For Each dr In supplierInvoice.Departments

                            ' A tax code of "-1" is treated as empty, so the default purchase tax
                            ' code logic further down assigns a real code.
                            If dr.TaxCode = "-1" Then               'COGOS FIX
                                dr.TaxCode = ""
                            End If

                            ' Removes any CON or SUP prefix from the contact ID. Running this once
                            ' per line is harmless because a stripped ID has nothing left to
                            ' remove, and the prefix is added back exactly once where CardID is
                            ' written.
                            supplierInvoice.AccPayContactID = supplierInvoice.AccPayContactID.Replace("CON", "").Replace("SUP", "")
                            If dr.AccountNo = "" Then
                                AccountingLinkMain.txttoadd = dr.Name & " (" & supplierInvoice.AccPayInvoiceNo & ") Department Account Number is empty"
                                common.writeLogToTalreVo("", "Validation Error", AccountingLinkMain.txttoadd, 3, "")
                                invFail = True
                                faileReason += AccountingLinkMain.txttoadd & vbNewLine
                            End If
                            ' The account number must contain '-'. An empty value is excluded here
                            ' because the check above has already reported it.
                            If dr.AccountNo.Contains("-") = False And dr.AccountNo <> "" Then
                                AccountingLinkMain.txttoadd = dr.Name & " (" & supplierInvoice.AccPayInvoiceNo & ") Department Account Number (" & dr.AccountNo & ") not valid.  Must contian '-' seperator."
                                common.writeLogToTalreVo("", "Validation Error", AccountingLinkMain.txttoadd, 3, "")
                                invFail = True
                                faileReason += AccountingLinkMain.txttoadd & vbNewLine
                            End If
                            If dr.AmountIncTax = "" Then
                                AccountingLinkMain.txttoadd = dr.Name & " (" & supplierInvoice.AccPayInvoiceNo & ") Department Amount Inc Tax is empty"
                                common.writeLogToTalreVo("", "Validation Error", AccountingLinkMain.txttoadd, 3, "")
                                invFail = True
                                faileReason += AccountingLinkMain.txttoadd & vbNewLine
                            End If

                            If dr.AmountExTax = "" Then
                                AccountingLinkMain.txttoadd = dr.Name & " (" & supplierInvoice.AccPayInvoiceNo & ") Department Amount Ex Tax is empty"
                                common.writeLogToTalreVo("", "Validation Error", AccountingLinkMain.txttoadd, 3, "")
                                invFail = True
                                faileReason += AccountingLinkMain.txttoadd & vbNewLine
                            End If


                            ' invFail is never cleared inside this loop. After the first bad line,
                            ' every later line is skipped without being checked, so only the
                            ' failures up to and including that line are reported.
                            If invFail Then
                                Continue For
                            End If

                            '-----
                            dr.Description = dr.Description.Replace(vbNewLine, " ")
                            dr.Description = dr.Description.Replace(vbTab, " ")
                            ' accounts keeps the dashed form for the grid's eighth cell, while the
                            ' SQL gets the digits only. For example, "6-1000" is stored in
                            ' accounts and "61000" is written to the import.
                            accounts.Add(dr.AccountNo)
                            dr.AccountNo = dr.AccountNo.Replace("-", "")

                            ' With no tax code set, the default depends on whether ex and inc
                            ' differ. These are string comparisons: "100" against "110" picks the
                            ' taxed default, and "100" against "100" picks the tax-free one. A
                            ' missing default shows a message box, logs at level 0, sets stopme
                            ' and abandons the whole batch.
                            If dr.TaxCode = "" Then

                                If dr.AmountExTax <> dr.AmountIncTax Then
                                    If AccountingLinkMain.tb_taxIncPurchase.Text = "" Then
                                        AccountingLinkMain.txttoadd = "Cannot Continue.  A transaction using the Default Purchase Tax Code has been found, but the Default Purchase Tax Code has not being set on the setup page. "
                                        MsgBox(AccountingLinkMain.txttoadd, MsgBoxStyle.OkCancel, "Cannot Continue, No Default Purchase Tax Code")
                                        common.writeLogToTalreVo("", "Error", AccountingLinkMain.txttoadd, 0, "")
                                        AccountingLinkMain.stopme = True
                                        Exit Sub
                                    Else
                                        dr.TaxCode = AccountingLinkMain.tb_taxIncPurchase.Text
                                    End If
                                Else
                                    If String.IsNullOrEmpty(AccountingLinkMain.tb_taxFreePurchase.Text) Then
                                        AccountingLinkMain.txttoadd = "Cannot Continue.  A transaction using the Default Purchase Tax Free Tax Code has been found, but the Default Purchase Tax Free Tax Code has not being set on the setup page. "
                                        MsgBox(AccountingLinkMain.txttoadd, MsgBoxStyle.OkCancel, "Cannot Continue, No Default Purchase Tax Free Code")
                                        common.writeLogToTalreVo("", "Error", AccountingLinkMain.txttoadd, 0, "")
                                        AccountingLinkMain.stopme = True
                                        Exit Sub
                                    Else
                                        dr.TaxCode = AccountingLinkMain.tb_taxFreePurchase.Text
                                    End If
                                End If
                            End If

                            ' The line description is capped at its first 254 characters.
                            If dr.Description.Length > 254 Then
                                dr.Description = dr.Description.Substring(0, 254)
                            End If

                            ' With job tracking on and a tracking value present, JobNo is set only
                            ' if checkJobExists confirms it or it already passed earlier for this
                            ' invoice; an unknown job leaves JobNo as it was. With tracking on but
                            ' no value, JobNo is cleared. With tracking off, JobNo is left
                            ' untouched.
                            If AccountingLinkMain.cb_tracking.Checked And dr.Tracking <> "" Then
                                'Check the Tracking Exists
                                If jobsused.Contains(dr.Tracking) = False Then
                                    If checkJobExists(dr.Tracking) Then
                                        jobsused.Add(dr.Tracking)
                                        dr.JobNo = dr.Tracking

                                    End If
                                Else
                                    dr.JobNo = dr.Tracking
                                End If

                            ElseIf AccountingLinkMain.cb_tracking.Checked Then
                                dr.JobNo = ""
                            End If

                            ' Credit types store negated amounts back into the line. For example,
                            ' "100" becomes -100, so the import receives negative ex and inc
                            ' values.
                            If type.Contains("Credit") Then
                                dr.AmountExTax = CType(dr.AmountExTax, Double) * -1
                                dr.AmountIncTax = CType(dr.AmountIncTax, Double) * -1
                            End If

                            ' Line tax is inc minus ex, taken after any negation. For example, a
                            ' credit line of inc -110 and ex -100 gives -10. It is written only
                            ' when newGenODBC is off.
                            Dim gstVal As Object = Convert.ToDouble(Convert.ToDouble(dr.AmountIncTax) - Convert.ToDouble(dr.AmountExTax))
                            Dim output1 As String = ""

                            ' The tuple's value order must match the column list built after the
                            ' loop. The first value is an empty CoLastName. AddressLine1 to 4 are
                            ' the mail address, the suburb, state plus postcode, and the country.
                            ' After those come Inclusive, PurchaseNumber (OrderNo), PurchaseDate,
                            ' SuppliersNumber, DeliveryStatus, Description, AccountNumber,
                            ' ExTaxAmount, IncTaxAmount and Job.
                            output1 = "('','" & common.fix_sql(common.remove_tags(supplierInvoice.MailAddress, False)) & "','" & common.fix_sql(common.remove_tags(supplierInvoice.MailSuburb, False)) & "','" & common.fix_sql(common.remove_tags(supplierInvoice.MailState & " " & supplierInvoice.MailPostcode, False)) & "','" & common.fix_sql(common.remove_tags(supplierInvoice.MailCountry, False)) & "','" & common.fix_sql(supplierInvoice.Inclusive) & "','" & common.fix_sql(common.remove_tags(supplierInvoice.OrderNo, False)) & "','" & common.fix_sql(supplierInvoice.DateIssued) & "','" & common.fix_sql(common.remove_tags(supplierInvoice.AccPayInvoiceNo, False)) & "','" & common.fix_sql(common.remove_tags(supplierInvoice.DeliveryStatus, False)) & "','" & common.fix_sql(common.remove_tags(dr.Description, False)) & "','" & common.fix_sql(common.remove_tags(dr.AccountNo, False)) & "','" & common.fix_sql(dr.AmountExTax) & "','" & common.fix_sql(dr.AmountIncTax) & "','" & common.fix_sql(dr.JobNo) & "'"

                            ' GSTAmount is present only in the older import layout. The column
                            ' list adds it under the same newGenODBC test, which keeps positions
                            ' aligned.
                            If AccountingLinkMain.newGenODBC = False Then
                                output1 = output1 & "," & "'" & common.fix_sql(gstVal) & "'"

                            End If
                            output1 = output1 & "," & "'" & common.fix_sql(supplierInvoice.FreightAmountExTax) & "','" & common.fix_sql(supplierInvoice.FreightAmountIncTax) & "'"

                            ' FreightGSTAmount and PurchaseStatus are likewise included only when
                            ' newGenODBC is off, which mirrors the column list.
                            If AccountingLinkMain.newGenODBC = False Then
                                output1 = output1 & "," & "'" & common.fix_sql(supplierInvoice.FreightGSTAmount) & "','" & common.fix_sql(supplierInvoice.PurchaseStatus) & "'"

                            End If
                            ' Next come PaymentIsDue, DiscountDays, BalanceDueDays, CardID (the
                            ' prefixed contact ID) and Comment, which is the notes after
                            ' replace_enters and tag removal.
                            output1 = output1 & "," & "'" & common.fix_sql(paymentTermDaysArray.Item("PaymentIsDue")) & "','" & common.fix_sql(supplierInvoice.DiscountDays) & "','" & common.fix_sql(paymentTermDaysArray.Item("BalanceDueDays")) & "','" & common.fix_sql(If(supplierInvoice.Type.Contains("Supplier"), "SUP", "CON") & supplierInvoice.AccPayContactID) & "','" & common.fix_sql(common.remove_tags(replace_enters(supplierInvoice.Notes), False)) & "'"

                            ' Category and then CurrencyCode plus ExchangeRate are added only
                            ' under the same checkbox states that add those columns. The
                            ' checkboxes are read again for each line, so they must not change
                            ' during the call.
                            If AccountingLinkMain.cb_cat_tracking.Checked Then
                                output1 += ",'" & common.fix_sql(common.remove_tags(supplierInvoice.Category, False)) & "'"
                            End If
                            If AccountingLinkMain.cb_multiple_currencies.Checked Then

                                output1 = output1 & ",'" & common.fix_sql(common.remove_tags(supplierInvoice.Currency, False)) & "','" & common.fix_sql(supplierInvoice.ExchangeRate) & "'"

                            End If

                            ' Every tuple ends with TaxCode and a Memo of "Imported " plus the
                            ' contact name, which matches the last two columns.
                            output1 &= ",'" & common.fix_sql(dr.TaxCode) & "', 'Imported " & common.fix_sql(common.remove_tags(supplierInvoice.AccPayContactName, False)) & "')"

                            output.Add(output1)
                        Next


                        ' After the loop, any failed line turns the whole invoice into a pink,
                        ' unticked row. Continue For then skips SQL assembly, the final download
                        ' log and the progress update for this invoice.
                        If invFail Then
                            AccountingLinkMain.dgv_view_data.Rows.Add("Invalid " & type, "Invalid " & type & " - Validation error" & vbNewLine & faileReason.TrimEnd, False, False, supplierInvoice.AccPayInvoiceNo, xx)
                            AccountingLinkMain.dgv_view_data.Rows(AccountingLinkMain.dgv_view_data.Rows.Count - 1).Cells(2).ReadOnly = True
                            AccountingLinkMain.dgv_view_data.Rows(AccountingLinkMain.dgv_view_data.Rows.Count - 1).Cells(3).ReadOnly = False
                            AccountingLinkMain.dgv_view_data.Rows(AccountingLinkMain.dgv_view_data.Rows.Count - 1).Cells(1).Style.BackColor = Color.LightPink
                            common.writeLogToTalreVo(supplierInvoice.AccPayInvoiceNo, "Invalid " & type, "Downloaded", 3, "")
                            Continue For
                        End If


                        ' A restocking fee line is added only for credit types in V11 mode with a
                        ' fee above zero. Its account gets the same empty and '-' checks as
                        ' department lines, and then the dashes are removed.
                        If AccountingLinkMain.V11 And type.Contains("Credit") Then
                            If String.IsNullOrEmpty(supplierInvoice.RestockingFeeAmountIncTax) = False AndAlso Convert.ToDouble(supplierInvoice.RestockingFeeAmountIncTax) > 0 Then

                                invFail = False
                                faileReason = ""
                                If supplierInvoice.RestockingFeeAccount = "" Then
                                    AccountingLinkMain.txttoadd = "Restocking Fee Account Number is Empty"
                                    common.writeLogToTalreVo("", "Validation Error", AccountingLinkMain.txttoadd, 3, "")
                                    invFail = True
                                    faileReason += AccountingLinkMain.txttoadd & vbNewLine
                                End If
                                If supplierInvoice.RestockingFeeAccount.Contains("-") = False And supplierInvoice.RestockingFeeAccount <> "" Then
                                    AccountingLinkMain.txttoadd = "Restocking Fee Account Number is not valid.  Must contian '-' seperator."
                                    common.writeLogToTalreVo("", "Validation Error", AccountingLinkMain.txttoadd, 3, "")
                                    invFail = True
                                    faileReason += AccountingLinkMain.txttoadd & vbNewLine
                                End If
                                supplierInvoice.RestockingFeeAccount = supplierInvoice.RestockingFeeAccount.Replace("-", "")
                                Dim gstVal As Object = Convert.ToDouble(Convert.ToDouble(supplierInvoice.RestockingFeeAmountIncTax) - Convert.ToDouble(supplierInvoice.RestockingFeeAmountExTax))
                                Dim output2 As String = ""
                                ' Built in the same order as the department tuple, but with a
                                ' fixed "Restocking Fee" description, the fee account and amounts,
                                ' an empty Job value, and the fee's own tax code at the end.
                                output2 = "('','" & common.fix_sql(common.remove_tags(supplierInvoice.MailAddress, False)) & "','" & common.fix_sql(common.remove_tags(supplierInvoice.MailSuburb, False)) & "','" & common.fix_sql(common.remove_tags(supplierInvoice.MailState & " " & supplierInvoice.MailPostcode, False)) & "','" & common.fix_sql(common.remove_tags(supplierInvoice.MailCountry, False)) & "','" & common.fix_sql(supplierInvoice.Inclusive) & "','" & common.fix_sql(common.remove_tags(supplierInvoice.OrderNo, False)) & "','" & common.fix_sql(supplierInvoice.DateIssued) & "','" & common.fix_sql(common.remove_tags(supplierInvoice.AccPayInvoiceNo, False)) & "','" & common.fix_sql(common.remove_tags(supplierInvoice.DeliveryStatus, False)) & "','" & "Restocking Fee" & "','" & common.fix_sql(common.remove_tags(supplierInvoice.RestockingFeeAccount, False)) & "','" & common.fix_sql(supplierInvoice.RestockingFeeAmountExTax) & "','" & common.fix_sql(supplierInvoice.RestockingFeeAmountIncTax) & "',''"
                                If AccountingLinkMain.newGenODBC = False Then
                                    output2 = output2 & ",'" & common.fix_sql(gstVal) & "'"

                                End If
                                output2 = output2 & "," & "'" & common.fix_sql(supplierInvoice.FreightAmountExTax) & "','" & common.fix_sql(supplierInvoice.FreightAmountIncTax) & "'"

                                If AccountingLinkMain.newGenODBC = False Then
                                    output2 = output2 & "," & "'" & common.fix_sql(supplierInvoice.FreightGSTAmount) & "','" & common.fix_sql(supplierInvoice.PurchaseStatus) & "'"

                                End If
                                output2 = output2 & "," & "'" & common.fix_sql(paymentTermDaysArray.Item("PaymentIsDue")) & "','" & common.fix_sql(supplierInvoice.DiscountDays) & "','" & common.fix_sql(paymentTermDaysArray.Item("BalanceDueDays")) & "','" & common.fix_sql(If(supplierInvoice.Type.Contains("Supplier"), "SUP", "CON") & supplierInvoice.AccPayContactID) & "','" & common.fix_sql(common.remove_tags(replace_enters(supplierInvoice.Notes), False)) & "'"

                                If AccountingLinkMain.cb_cat_tracking.Checked Then
                                    output2 += ",'" & common.fix_sql(common.remove_tags(supplierInvoice.Category, False)) & "'"
                                End If
                                If AccountingLinkMain.cb_multiple_currencies.Checked Then

                                    output2 = output2 & ",'" & common.fix_sql(common.remove_tags(supplierInvoice.Currency, False)) & "','" & common.fix_sql(supplierInvoice.ExchangeRate) & "'"

                                End If

                                output2 = output2 & ",'" & common.fix_sql(supplierInvoice.RestockingFeeTaxCode) & "', 'Imported " & common.fix_sql(common.remove_tags(supplierInvoice.AccPayContactName, False)) & "')"

                                output.Add(output2)
                                ' A fee failure still adds a pink row and skips the rest of this
                                ' invoice, including the SQL assembly and the final download log.
                                If invFail Then
                                    AccountingLinkMain.dgv_view_data.Rows.Add("Invalid " & type, "Invalid " & type & " - Validation error" & vbNewLine & faileReason.TrimEnd, False, False, supplierInvoice.AccPayInvoiceNo, xx)
                                    AccountingLinkMain.dgv_view_data.Rows(AccountingLinkMain.dgv_view_data.Rows.Count - 1).Cells(2).ReadOnly = True
                                    AccountingLinkMain.dgv_view_data.Rows(AccountingLinkMain.dgv_view_data.Rows.Count - 1).Cells(3).ReadOnly = False
                                    AccountingLinkMain.dgv_view_data.Rows(AccountingLinkMain.dgv_view_data.Rows.Count - 1).Cells(1).Style.BackColor = Color.LightPink
                                    common.writeLogToTalreVo(supplierInvoice.AccPayInvoiceNo, "Invalid " & type, "Downloaded", 3, "")
                                    Continue For
                                End If
                            End If

                        End If


                        Dim output_A As String

                        output_A = ""
                        ' The import table name and its optional columns both depend on
                        ' newGenODBC. The older layout uses Import_Service_Purchases and adds the
                        ' GST, FreightGST and PurchaseStatus columns.
                        Dim jobtable As String = "Import_Service_Purchases"
                        If AccountingLinkMain.newGenODBC Then jobtable = "Import_Service_Purchase_Invoices"
                        output_A = "insert into " & jobtable & _
                                    " (CoLastName,AddressLine1,AddressLine2,AddressLine3,AddressLine4,Inclusive,PurchaseNumber,PurchaseDate,SuppliersNumber,DeliveryStatus,Description,AccountNumber,ExTaxAmount,IncTaxAmount,Job"

                        If AccountingLinkMain.newGenODBC = False Then
                            output_A += ",GSTAmount"
                        End If

                        output_A += ",FreightExTaxAmount,FreightIncTaxAmount"

                        If AccountingLinkMain.newGenODBC = False Then
                            output_A += ",FreightGSTAmount,PurchaseStatus"
                        End If

                        output_A += ",PaymentIsDue,DiscountDays,BalanceDueDays,CardID,Comment"

                        If AccountingLinkMain.cb_cat_tracking.Checked Then
                            output_A += ",Category"
                        End If

                        If AccountingLinkMain.cb_multiple_currencies.Checked Then
                            output_A += ",CurrencyCode,ExchangeRate"
                        End If

                        output_A += ",TaxCode, Memo" & _
                                     ") values "
                        ' With more than one tuple, the whole values list is wrapped in an extra
                        ' pair of parentheses, and a comma follows every tuple except the last.
                        ' Two tuples give "values ((..),(..))", while one tuple gives "values
                        ' (..)".
                        If output.Count > 1 Then
                            output_A = output_A & "("
                        End If
                        Dim line As Integer = 0

                        For Each Str As String In output
                            line += 1
                            output_A = output_A & Str
                            If line <> output.Count And output.Count > 1 Then output_A = output_A & ","
                        Next
                        If output.Count > 1 Then
                            output_A = output_A & ")"
                        End If


                        ' Zero-total invoices are not queued. Outside test mode, the type is
                        ' passed to v11Flag with an "s" added, or to v10Flag with spaces removed,
                        ' so "Supplier Invoice" becomes "Supplier Invoices" or "SupplierInvoice".
                        ' The loaded counter is lowered in both modes.
                        If supplierInvoice.AmountIncTax = 0 Then
                            If AccountingLinkMain.cb_testmode.Checked = False Then

                                additional = additional & " $0 amount not allowed." & vbNewLine
                                Dim warning As New Collections.Specialized.NameValueCollection
                                If AccountingLinkMain.V11 Then
                                    warning = v11Flag(type & "s", supplierInvoice.AccPayReceiptID)
                                Else
                                    warning = v10Flag(type.Replace(" ", ""), supplierInvoice.AccPayReceiptID)
                                End If
                                If warning("Warning") <> "" Then
                                    additional += warning("Warning") & vbNewLine
                                End If
                            Else
                                additional = additional & type & " has a $0 amount.  Test Mode Enabled - NOT flagged in talreVo." & vbNewLine
                            End If
                            ' Supplier types lower the supplier invoice count and all other types
                            ' lower the contractor invoice count, and the matching label is
                            ' refreshed.
                            If supplierInvoice.Type.Contains("Supplier") Then

                                AccountingLinkMain.xml_supinv_count -= 1
                                AccountingLinkMain.lbl_supinv_loaded.Text = AccountingLinkMain.xml_supinv_count
                            Else

                                AccountingLinkMain.xml_coninv_count -= 1
                                AccountingLinkMain.lbl_coninv_loaded.Text = AccountingLinkMain.xml_coninv_count
                            End If

                        Else
                            'Load Extra Fields
                            'Load Custom Fields

                            Dim customFields As String = ""
                            ' The grid description is built from checkboxes on viewDataTabOptions,
                            ' ordered by paired NumericUpDown values 1 to 9. A control named nud_X
                            ' pairs with cb_X. For example, nud_supinvoice_date set to 1 with
                            ' cb_supinvoice_date ticked puts "Issue Date: ..." first. Any
                            ' exception leaves whatever text was built so far.
                            Try
                                For x1 As Integer = 1 To 9

                                    For Each searchparam As Control In viewDataTabOptions.Controls
                                        If TypeOf searchparam Is NumericUpDown Then
                                            Dim aa = CType(searchparam, NumericUpDown)

                                            If aa.Value = x1 Then
                                                For Each chk As Control In viewDataTabOptions.Controls
                                                    If TypeOf chk Is CheckBox Then

                                                        Dim b = CType(chk, CheckBox)
                                                        If b.Name = aa.Name.Replace("nud_", "cb_") Then

                                                            If b.Checked = True Then
                                                                Dim colname = b.Name.Replace("cb_supinvoice_", "")

                                                                If colname = "clientName" Then
                                                                    customFields = customFields & common.remove_tags(supplierInvoice.AccPayContactName, False) & " "
                                                                ElseIf colname = "supplierNumber" Then
                                                                    customFields += "Supplier Number: " & supplierInvoice.AccPayInvoiceNo & " "
                                                                ElseIf colname = "PONumber" Then
                                                                    customFields += "PO Number: " & supplierInvoice.OrderNo & " "
                                                                ElseIf colname = "totalInc" Then
                                                                    customFields += "Total (Inc Tax): $" & supplierInvoice.AmountIncTax & " "

                                                                    ' Freight is appended to either total only when
                                                                    ' FreightAmountIncTax is not Nothing. The ex-tax
                                                                    ' branch also tests the inc field before printing
                                                                    ' the ex freight amount.
                                                                    If supplierInvoice.FreightAmountIncTax IsNot Nothing Then
                                                                        customFields += "Freight (Inc Tax): $" & supplierInvoice.FreightAmountIncTax & " "
                                                                    End If
                                                                ElseIf colname = "totalEx" Then
                                                                    customFields += "Total (Ex Tax): $" & supplierInvoice.AmountExTax & " "

                                                                    If supplierInvoice.FreightAmountIncTax IsNot Nothing Then
                                                                        customFields += "Freight (Ex Tax): $" & supplierInvoice.FreightAmountExTax & " "
                                                                    End If
                                                                ElseIf colname = "date" Then
                                                                    customFields += "Issue Date: " & supplierInvoice.DateIssued & " "
                                                                ElseIf colname = "currency" Then
                                                                    If AccountingLinkMain.cb_multiple_currencies.Checked Then
                                                                        customFields += "Currency: " & supplierInvoice.Currency & " "
                                                                    End If

                                                                ElseIf colname = "category" AndAlso Not supplierInvoice.Category = "" Then
                                                                    customFields += "Category: " & supplierInvoice.Category & " "
                                                                End If

                                                            End If


                                                        End If
                                                    End If
                                                Next
                                            End If
                                        End If
                                    Next
                                Next

                            Catch ex As Exception


                            End Try

                            ' Only valid, non-zero invoices get their SQL stored in xx. They then
                            ' get a ticked row keyed by the possibly truncated invoice number,
                            ' with the dashed account list in the last cell.
                            xx.Add("SQL", output_A)

                            '--------------------
                            AccountingLinkMain.dgv_view_data.Rows.Add(type, customFields, True, False, supplierInvoice.AccPayInvoiceNo, xx, "G", accounts)

                            '------------------
                            'if required, load supplier/contractor
                            'Only Load 1 Supplier/Contactor per Invoice.
                            If AccountingLinkMain.V11 And AccountingLinkMain.cb_load_dependents.Checked AndAlso ((AccountingLinkMain.supplierIDs.Contains(supplierInvoice.AccPayContactID) = False And supplierInvoice.Type.Contains("Supplier")) Or (AccountingLinkMain.contractorIDs.Contains(supplierInvoice.AccPayContactID) = False And supplierInvoice.Type.Contains("Contractor"))) Then
                                ' Contact retrieval runs only in V11 mode with dependent loading
                                ' on, and only when the unprefixed contact ID is not yet in
                                ' supplierIDs (for Supplier types) or contractorIDs (for
                                ' Contractor types). CompanyID is sent with an empty value, and
                                ' AccPayContactID is sent with its SUP or CON prefix.
                                Dim ExtraVariables As New Generic.List(Of ExtraList)
                                Dim tmpList As New ExtraList
                                tmpList.key = "CompanyID"
                                tmpList.value = ""
                                tmpList.type = "Integer"
                                ExtraVariables.Add(tmpList)

                                tmpList = New ExtraList
                                tmpList.key = "AccPayContactID"
                                tmpList.value = If(supplierInvoice.Type.Contains("Supplier"), "SUP", "CON") & supplierInvoice.AccPayContactID
                                tmpList.type = "String"
                                ExtraVariables.Add(tmpList)

                                Dim result As String = common.getsimPROResponse(Nothing, False, "", "AccPayContactRetrieve", ExtraVariables, False, False, False)

                                Dim supData As New List(Of AccPayResult)

                                If result <> "" Then

                                    ' When the result's first nested value has children, each
                                    ' child of "result" is deserialised as one contact. Otherwise
                                    ' "result" itself is treated as a single contact. Any parse
                                    ' failure is swallowed, so supData may end up empty, and each
                                    ' item keeps its raw JSON.
                                    Dim json As JObject = JObject.Parse(result)
                                    Try
                                        If json("result").First.First.HasValues Then
                                            Dim purchaseinvoice_list As JEnumerable(Of JToken) = json("result").Children()
                                            For Each purchaseOrderInside As JToken In purchaseinvoice_list
                                                Dim jsonSettings As New JsonSerializerSettings
                                                jsonSettings.NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore 'ignore empty fields 
                                                Dim purchaseO = JsonConvert.DeserializeObject(Of AccPayResult)(purchaseOrderInside.ToString, jsonSettings)
                                                purchaseO.json = purchaseOrderInside.ToString
                                                supData.Add(purchaseO)


                                            Next
                                        Else
                                            Dim jsonSettings As New JsonSerializerSettings
                                            jsonSettings.NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore 'ignore empty fields 
                                            Dim purchaseO = JsonConvert.DeserializeObject(Of AccPayResult)(json("result").ToString, jsonSettings)
                                            purchaseO.json = json("result").ToString
                                            supData.Add(purchaseO)
                                        End If
                                    Catch ex As Exception

                                    End Try

                                    ' An error response logs a level 3 warning and records
                                    ' nothing, so the same contact is requested again for its next
                                    ' invoice. Otherwise, entries whose Type is not exactly
                                    ' "Supplier" or "Contractor" (as the invoice requires) are
                                    ' removed, iterating backwards so RemoveAt does not shift
                                    ' unvisited items.
                                    If common.parseError(result, False) Then
                                        AccountingLinkMain.txttoadd = "Dependent: " & supplierInvoice.Type & " with ID of " & supplierInvoice.AccPayContactID & " not found."
                                        common.writeLogToTalreVo("", "Warning", AccountingLinkMain.txttoadd, 3, "")
                                    Else

                                        Dim index As Integer = 0
                                        If supplierInvoice.Type.Contains("Supplier") Then
                                            For index = supData.Count - 1 To 0 Step -1
                                                If supData(index).Type <> "Supplier" Then
                                                    supData.RemoveAt(index)
                                                End If
                                            Next
                                        Else
                                            For index = supData.Count - 1 To 0 Step -1
                                                If supData(index).Type <> "Contractor" Then
                                                    supData.RemoveAt(index)
                                                End If
                                            Next
                                        End If

                                        ' The totals rise by the filtered count, and the ID is
                                        ' recorded so later invoices from this contact skip the
                                        ' lookup.
                                        datatotalcount += supData.Count

                                        If supplierInvoice.Type.Contains("Supplier") Then
                                            AccountingLinkMain.xml_supplier_count += supData.Count
                                            AccountingLinkMain.supplierIDs.Add(supplierInvoice.AccPayContactID)
                                        Else
                                            AccountingLinkMain.xml_contractor_count += supData.Count
                                            AccountingLinkMain.contractorIDs.Add(supplierInvoice.AccPayContactID)
                                        End If
                                        ' The two checkbox states are saved, both boxes are forced
                                        ' on so process_suppliers_v11 accepts either kind, and
                                        ' each box is then restored from its own saved value.
                                        Dim tmpS, tmpC As Boolean
                                        tmpS = AccountingLinkMain.cb_contractors.Checked
                                        tmpC = AccountingLinkMain.cb_suppliers.Checked
                                        AccountingLinkMain.cb_contractors.Checked = True
                                        AccountingLinkMain.cb_suppliers.Checked = True

                                        Call process_suppliers_v11(supData)
                                        AccountingLinkMain.cb_contractors.Checked = tmpS
                                        AccountingLinkMain.cb_suppliers.Checked = tmpC

                                    End If


                                End If
                            End If
                            '----------------------

                        End If

                        ' Every invoice that reaches this point is logged as downloaded with
                        ' status 1, including zero-total ones. Collected notes such as truncations
                        ' and date or flag warnings are logged at level 3, with trailing line
                        ' breaks trimmed.
                        common.writeLogToTalreVo(supplierInvoice.AccPayInvoiceNo, type, "Downloaded", 1, "")
                        update_label(True, x)
                        If additional <> "" Then
                            common.writeLogToTalreVo("", type, additional.TrimEnd(ControlChars.Cr, ControlChars.Lf), 3, "")
                        End If

                    End If
                End If
            Next
        End If

    End Sub


End Class
