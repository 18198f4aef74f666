' Turns a list of invoice results into MYOB import SQL and rows in AccountingLinkMain's data grid,
' one invoice at a time. Each invoice first passes header checks, then gets its dates, address and
' payment terms formatted, then its department lines become one VALUES tuple each, with a second
' round of checks. Failing invoices get a pink error row. Passing ones with a non-zero total get a
' ticked row whose parameter collection carries the INSERT text, and may pull in their client
' through process_client_v11. Shared state on AccountingLinkMain (txttoadd, invoiceIDs, clientIDs,
' counters, stopme) is read and changed throughout.
Imports System.Collections.Specialized
Imports Newtonsoft.Json.Linq

Partial Public Class Search_Data
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Walks invoiceData in order and writes its results straight into the grid, logs and counters.
    ''' A missing default tax code ends the whole call with stopme set, so invoices already handled
    ''' keep their rows and later ones are never looked at.
    ''' </summary>
    Sub process_client_invoices_v11(invoiceData As IList(Of InvoiceResult))

        If AccountingLinkMain.debug Then
            common.write_debug("Start Process Invoices")
        End If

        ' Goes up for every invoice, valid or not, but is only passed to update_label on the path
        ' where department checks pass, so the label sees gaps for invalid invoices.
        Dim TransTypeCounter As Integer = 0

        ' These four constants and DeliveryStatus are the same in every tuple; by position
        ' txCreditNumber and txOrderNumber fill the DiscountDays and PercentDiscount columns.
        Dim txOrderNumber As String
        Dim txCreditNumber As String
        Dim PercentMonthlyCharge As String
        Dim SaleStatus As String
        Dim DeliveryStatus As String = "I" 'I or P

        txOrderNumber = "0"
        txCreditNumber = "0"
        PercentMonthlyCharge = "0"

        SaleStatus = "A"

        If invoiceData.Count > 0 Then

            For Each invoice In invoiceData

                Dim invoicename As String
                ' Stays empty on both invalid paths; only the valid path fills it before it is
                ' stored as a grid cell.
                Dim parameterCollection = New NameValueCollection 'For passing data from the form to the functions not at the end of the process.
                Dim jobNumberList As ArrayList
                Dim departmentList As ArrayList
                ' Despite its name this holds category names, and it is recreated for each
                ' invoice, so nothing learned about a category carries over to the next invoice.
                Dim salespersonarray As ArrayList
                Dim total As ArrayList

                ' Counts from 1 for the first invoice.
                TransTypeCounter += 1

                Dim formattedDateTime As NameValueCollection
                Dim formattedDateTimeDue As NameValueCollection

                Dim PaymentTerm As NameValueCollection
                Dim formattedAddress As NameValueCollection

                Dim warningMessage As String = ""
                Dim ValidationError As Boolean
                Dim ValidationReasons As String

                'variables for the query information
                invoicename = invoice.Type
                jobNumberList = New ArrayList
                salespersonarray = New ArrayList
                total = New ArrayList
                departmentList = New ArrayList

                ' Stays empty, and so sends an empty SalesPersonLastName, unless the salesperson
                ' checkbox is both checked and visible.
                Dim salespersonName As String = ""

                'Replace any symbols from the contact ID
                invoice.AccRecContactID = RegexObj.Replace(invoice.AccRecContactID, "")

                'Validation
                'Invoices
                ValidationError = False
                ' Header checks don't stop at the first failure: each one logs at level 3 and
                ' appends a line, so an invoice missing both number and issue date lists two
                ' reasons in its error row.
                ValidationReasons = ""

                If invoice.AccRecInvoiceNo = "" Then
                    AccountingLinkMain.txttoadd = invoicename & " (" & invoice.AccRecInvoiceNo & ") Invoice Number is empty"
                    common.writeLogToTalreVo("", "Validation Error", AccountingLinkMain.txttoadd, 3, "")
                    ValidationError = True
                    ValidationReasons += AccountingLinkMain.txttoadd + vbNewLine
                End If

                If invoice.DateIssued = "" Then
                    AccountingLinkMain.txttoadd = invoicename & " (" & invoice.AccRecInvoiceNo & ") Date Issued is empty"
                    common.writeLogToTalreVo("", "Validation Error", AccountingLinkMain.txttoadd, 3, "")
                    ValidationError = True
                    ValidationReasons += AccountingLinkMain.txttoadd + vbNewLine
                End If

                If invoice.PaymentTerm = "" Then
                    AccountingLinkMain.txttoadd = invoicename & " (" & invoice.AccRecInvoiceNo & ") Payment Days is empty"
                    common.writeLogToTalreVo("", "Validation Error", AccountingLinkMain.txttoadd, 3, "")
                    ValidationError = True
                    ValidationReasons += AccountingLinkMain.txttoadd + vbNewLine
                End If

                If invoice.PaymentTermType = "" Then
                    AccountingLinkMain.txttoadd = invoicename & " (" & invoice.AccRecInvoiceNo & ") Payment Terms Type is empty"
                    common.writeLogToTalreVo("", "Validation Error", AccountingLinkMain.txttoadd, 3, "")
                    ValidationError = True
                    ValidationReasons += AccountingLinkMain.txttoadd + vbNewLine
                End If

                ' Only checked when category tracking is on and the invoice has a category. A name
                ' over 15 characters is rejected before the MYOB lookup, so checkCategoryExists
                ' only ever sees names of 15 characters or fewer.
                If AccountingLinkMain.cb_cat_tracking.Checked = True AndAlso Not String.IsNullOrEmpty(invoice.Category) Then
                    If invoice.Category.Length > 15 Then
                        AccountingLinkMain.txttoadd = invoicename & " (" & invoice.AccRecInvoiceNo & ") Category [Cost Centre] '" & invoice.Category & "' name is greater than 15 characters.  Must be 15 characters or less."
                        common.writeLogToTalreVo("", "Validation Error", AccountingLinkMain.txttoadd, 3, "")
                        ValidationError = True
                        ValidationReasons += AccountingLinkMain.txttoadd + vbNewLine
                    Else
                        If Not salespersonarray.Contains(invoice.Category) Then
                            If checkCategoryExists(invoice.Category) Then
                                salespersonarray.Add(invoice.Category)
                            Else
                                AccountingLinkMain.txttoadd = invoicename & " (" & invoice.AccRecInvoiceNo & ") Category [Cost Centre] '" & invoice.Category & "' not found in MYOB"
                                common.writeLogToTalreVo("", "Validation Error", AccountingLinkMain.txttoadd, 3, "")
                                ValidationError = True
                                ValidationReasons += AccountingLinkMain.txttoadd + vbNewLine

                            End If
                        End If
                    End If
                End If

                ' The error row holds type, reasons, an unticked and locked cell 2, an editable
                ' cell 3, the invoice number, the empty parameter collection and "E"; cell 1 is
                ' shaded pink.
                If ValidationError = True Then

                    AccountingLinkMain.dgv_view_data.Rows.Add("Invalid " & invoicename, "Invalid " & invoicename & " - Validation Error" + vbNewLine + ValidationReasons.TrimEnd(), False, False, invoice.AccRecInvoiceNo, parameterCollection, "E")
                    AccountingLinkMain.dgv_view_data.Rows(AccountingLinkMain.dgv_view_data.Rows.Count - 1).Cells(2).ReadOnly = True
                    AccountingLinkMain.dgv_view_data.Rows(AccountingLinkMain.dgv_view_data.Rows.Count - 1).Cells(3).ReadOnly = False
                    AccountingLinkMain.dgv_view_data.Rows(AccountingLinkMain.dgv_view_data.Rows.Count - 1).Cells(1).Style.BackColor = Color.LightPink
                    common.writeLogToTalreVo(invoice.AccRecInvoiceNo, "Invalid " & invoicename, "Downloaded", 3, "")

                Else 'If passes validation, proceed

                    ' Outside V11 both totals start at 0 and are rebuilt at the end of each kept
                    ' department line, so they end as the sum of the lines; under V11 the incoming
                    ' totals are kept as they are.
                    If AccountingLinkMain.V11 = False Then
                        'Totals should not be calculated for V11
                        invoice.AmountExTax = 0
                        invoice.AmountIncTax = 0
                    End If

                    ' Recorded as soon as header checks pass, so an invoice later rejected by the
                    ' department checks is still in this list.
                    AccountingLinkMain.invoiceIDs.Add(invoice.AccRecInvoiceNo)

                    'salesperson
                    If AccountingLinkMain.cb_invoice_salesperson.Checked And AccountingLinkMain.cb_invoice_salesperson.Visible Then
                        salespersonName = invoice.Salesperson
                    End If


                    formattedDateTime = New NameValueCollection
                    ' formatDate returns a collection with "newValue" and "warning"; the object
                    ' made on the line above is thrown away. The formatted date replaces
                    ' DateIssued and is what the SQL and the description use.
                    formattedDateTime = formatDate(invoice.DateIssued, False)

                    invoice.DateIssued = formattedDateTime.Item("newValue")
                    If formattedDateTime.Item("warning") <> "" Then
                        warningMessage = warningMessage + formattedDateTime.Item("warning") + vbNewLine
                    End If

                    formattedDateTimeDue = New NameValueCollection
                    formattedDateTimeDue = formatDate(invoice.DateDue, False)

                    invoice.DateDue = formattedDateTimeDue.Item("newValue")
                    If formattedDateTimeDue.Item("warning") <> "" Then
                        warningMessage = warningMessage + formattedDateTimeDue.Item("warning") + vbNewLine
                    End If

                    formattedAddress = New NameValueCollection
                    ' Only the warning from myobAddressFormat is used; the tuple below reads
                    ' invoice.MailAddress and the other mail fields directly.
                    formattedAddress = myobAddressFormat(invoice.MailAddress, "Mailing")
                    If formattedAddress.Item("warning") <> "" Then
                        warningMessage = warningMessage + formattedAddress.Item("warning")
                    End If

                    PaymentTerm = New NameValueCollection
                    ' Only "PaymentIsDue" and "BalanceDueDays" are read from this result, when
                    ' each tuple is built.
                    PaymentTerm = getPaymentTerms(invoice.PaymentTerm, invoice.PaymentTermType)

                    ' Header errors can't reach this branch, so the flag and reasons are reset
                    ' here to hold department-line errors only.
                    ValidationError = False
                    ValidationReasons = ""

                    For Each Department In invoice.Departments
                        ' An empty account number only raises this message, because the next check
                        ' also requires a non-empty number.
                        If Department.AccountNo = "" Then
                            AccountingLinkMain.txttoadd = Department.Name & " (" & invoice.AccRecInvoiceNo & ") Department Account Number is empty"
                            common.writeLogToTalreVo("", "Validation Error", AccountingLinkMain.txttoadd, 3, "")
                            ValidationError = True
                            ValidationReasons += AccountingLinkMain.txttoadd + vbNewLine
                        End If

                        ' For example "41000" fails here while "4-1000" passes; the dash is
                        ' removed further down, after these checks.
                        If Not Department.AccountNo.Contains("-") And Not Department.AccountNo = "" Then
                            AccountingLinkMain.txttoadd = Department.Name & " (" & invoice.AccRecInvoiceNo & ") Department Account Number (" & Department.AccountNo & ") not valid.  Must contian '-' seperator."
                            common.writeLogToTalreVo("", "Validation Error", AccountingLinkMain.txttoadd, 3, "")
                            ValidationError = True
                            ValidationReasons += AccountingLinkMain.txttoadd + vbNewLine
                        End If

                        ' Keeps the account number with its dash and without repeats, and includes
                        ' lines that are skipped below for a zero amount; the list goes into the
                        ' valid row's last cell.
                        If Not departmentList.Contains(Department.AccountNo) Then
                            departmentList.Add(Department.AccountNo)
                        End If

                        ' A line with no tax code counts as taxed when both amounts are present
                        ' and differ. For example ex 100 / inc 110 gets tb_taxInc, while ex 100 /
                        ' inc 100, or an empty amount, gets tb_taxFree. If the needed default is
                        ' blank, the run stops whichever message box button is pressed.
                        If Department.TaxCode = "" Then
                            If Department.AmountExTax <> "" AndAlso Department.AmountIncTax <> "" AndAlso CDbl(Department.AmountExTax) <> CDbl(Department.AmountIncTax) Then
                                If String.IsNullOrEmpty(AccountingLinkMain.tb_taxInc.Text) Then
                                    AccountingLinkMain.txttoadd = "Cannot Continue.  A transaction using the Default Sales Tax Code has been found, but the Default Sales Tax Code has not being set on the setup page. "
                                    MsgBox(AccountingLinkMain.txttoadd, MsgBoxStyle.OkCancel, "Cannot Continue, No Default Sales Tax Code")
                                    common.writeLogToTalreVo("", "Error", AccountingLinkMain.txttoadd, 0, "")
                                    AccountingLinkMain.stopme = True

                                    Exit Sub
                                Else
                                    Department.TaxCode = AccountingLinkMain.tb_taxInc.Text
                                End If

                            Else
                                If String.IsNullOrEmpty(AccountingLinkMain.tb_taxFree.Text) Then
                                    AccountingLinkMain.txttoadd = "Cannot Continue.  A transaction using the Default Sales Tax Free Code has been found, but the Default Sales Tax Free Code has not being set on the setup page. "
                                    MsgBox(AccountingLinkMain.txttoadd, MsgBoxStyle.OkCancel, "Cannot Continue, No Default Sales Tax Free Tax Code")
                                    common.writeLogToTalreVo("", "Error", AccountingLinkMain.txttoadd, 0, "")
                                    AccountingLinkMain.stopme = True

                                    Exit Sub
                                Else
                                    Department.TaxCode = AccountingLinkMain.tb_taxFree.Text
                                End If

                            End If

                        End If

                        ' Done after the dash check and after departmentList is filled, so
                        ' "4-1000" is sent to MYOB as "41000".
                        Department.AccountNo = Department.AccountNo.Replace("-", "")

                        Dim glTaxAmount As Double

                        Try
                            glTaxAmount = CDbl((Convert.ToDouble(Department.AmountIncTax) - Convert.ToDouble(Department.AmountExTax)).ToString)
                        Catch ex As Exception

                        End Try

                        ' Outside V11 each line takes the invoice's job number. Under V11 the line
                        ' keeps its own, and a comma in the invoice's job number marks it as
                        ' multi-job; the new OrderNo then fills CustomersNumber and the
                        ' description's order number.
                        If AccountingLinkMain.V11 = False Then
                            'JobNumber
                            Department.JobNo = invoice.JobNo
                        Else
                            If invoice.JobNo.Contains(",") Then
                                'Many Jobs on One Invoice
                                invoice.OrderNo = "Consolidated Invoice"
                            End If
                        End If

                        'Testing for Section - Category
                        If Department.Section = "" Then
                            ' For example Description "Labour", Section "Install", Name "Site"
                            ' gives "Labour [Install - Site]"; an empty Section gives "Labour
                            ' [Site]".
                            Department.InvoiceDescription = Department.Description & " [" & Department.Name & "]"
                        Else
                            Department.InvoiceDescription = Department.Description & " [" & Department.Section & " - " & Department.Name & "]"
                        End If

                        ' Lines with no amount are dropped here, after validation and
                        ' departmentList, so they can still fail the invoice but add no tuple.
                        ' Only the exact strings "" and "0" match, so "0.00" is kept.
                        If Department.AmountIncTax = "" Or Department.AmountIncTax = "0" Then
                            Continue For
                        End If

                        'Tracking
                        If AccountingLinkMain.cb_tracking.Checked And Department.Tracking <> "" Then
                            If Not jobNumberList.Contains(Department.Tracking) Then
                                If checkJobExists(Department.Tracking) Then
                                    jobNumberList.Add(Department.Tracking)
                                    Department.JobNo = Department.Tracking
                                End If
                            Else
                                Department.JobNo = Department.Tracking
                            End If
                        Else
                            If AccountingLinkMain.cb_tracking.Checked Then
                                Department.JobNo = ""
                            End If
                        End If

                        ' Always "0"; it fills the Inclusive column.
                        Dim invoiceamount As String = "0"

                        ' Credit types are flipped to negative before GST and totals are worked
                        ' out, so ex 100 / inc 110 becomes -100 / -110 and GST comes out as -10.
                        If invoicename.Contains("Credit") = True Then
                            Department.AmountExTax = CDbl(Department.AmountExTax) * -1
                            Department.AmountIncTax = CDbl(Department.AmountIncTax) * -1
                        End If

                        Dim formatOptions As New System.Globalization.NumberFormatInfo
                        formatOptions.NumberDecimalDigits = 2
                        formatOptions.NumberDecimalSeparator = "."

                        ' Example: 110 - 100 gives 10.
                        Department.GSTAmount = CDbl(Department.AmountIncTax) - CDbl(Department.AmountExTax)

                        Dim output As String = ""

                        ' Opens the tuple in the same order as the column list built below; any
                        ' change to one must be matched in the other. Text fields go through
                        ' remove_tags, then fix_sql. Address line breaks become spaces, and state
                        ' and postcode share one field, for example "NSW 2000".
                        output = "('','" & common.fix_sql(common.remove_tags(invoice.MailAddress.Replace(vbCrLf, " "), False)) & "'" & ",'" & common.fix_sql(common.remove_tags(invoice.MailSuburb, False)) & "','" & common.fix_sql(common.remove_tags(invoice.MailState, False)) & " " & common.fix_sql(common.remove_tags(invoice.MailPostcode, False)) & "','" & common.fix_sql(common.remove_tags(invoice.MailCountry, False)) & "','" & common.fix_sql(invoiceamount) & "','" & common.fix_sql(common.remove_tags(invoice.AccRecInvoiceNo, False)) & "','" & common.fix_sql(invoice.DateIssued) & "','" & common.fix_sql(common.remove_tags(Department.InvoiceDescription, False)) & "','" & common.fix_sql(Department.AccountNo) & "','" & common.fix_sql(Department.AmountExTax) & "','" & common.fix_sql(Department.AmountIncTax) & "'"

                        If AccountingLinkMain.newGenODBC = False Then
                            ' Matches the GSTAmount,SaleStatus columns, which are only listed for
                            ' the older ODBC driver; by position DeliveryStatus's "I" goes into
                            ' SaleStatus.
                            output += ",'" & common.fix_sql(CStr(Department.GSTAmount)) & "','" & common.fix_sql(DeliveryStatus) & "'"
                        End If
                        ' The CardID value is left without its closing quote; each optional part
                        ' below, and the TaxCode part, starts with "','" to close the previous
                        ' value. By position SaleStatus's "A" fills the DeliveryStatus column.
                        output += ",'" & common.fix_sql(PaymentTerm.Item("PaymentIsDue")) & "','" & common.fix_sql(PaymentTerm.Item("BalanceDueDays")) & "','" & common.fix_sql(common.remove_tags(invoice.OrderNo, False)) & "','" & common.fix_sql(common.remove_tags(salespersonName, False)) & "','" & common.fix_sql(Department.JobNo) & "','" & common.fix_sql(txCreditNumber) & "','" & common.fix_sql(txOrderNumber) & "','" & common.fix_sql(PercentMonthlyCharge) & "','" & common.fix_sql(SaleStatus) & "','" & common.fix_sql("CLI" & invoice.AccRecContactID)
                        If AccountingLinkMain.cb_cat_tracking.Checked = True Then
                            output += "','" & common.fix_sql(invoice.Category)
                        End If
                        If AccountingLinkMain.cb_multiple_currencies.Checked Then
                            output += "','" & common.fix_sql(invoice.Currency) & "','" & common.fix_sql(invoice.ExchangeRate)
                        End If
                        output += "','" & common.fix_sql(Department.TaxCode) & "')"
                        ' One tuple per department line that has an amount.
                        total.Add(output)

                        If AccountingLinkMain.V11 = False Then
                            ' Builds the non-V11 totals from the signed line amounts, so a
                            ' credit's totals come out negative.
                            invoice.AmountExTax += Convert.ToDouble(Department.AmountExTax)
                            invoice.AmountIncTax += Convert.ToDouble(Department.AmountIncTax)
                        End If


                    Next

                    ' Any department error puts the whole invoice in a pink error row and builds
                    ' no SQL, even if other lines were fine.
                    If ValidationError = True Then

                        'Still 'ERROR'
                        AccountingLinkMain.dgv_view_data.Rows.Add("Invalid " & invoicename, "Invalid " & invoicename & " - Validation error" + vbNewLine + ValidationReasons.TrimEnd(), False, False, invoice.AccRecInvoiceNo, parameterCollection, "E")
                        AccountingLinkMain.dgv_view_data.Rows(AccountingLinkMain.dgv_view_data.Rows.Count - 1).Cells(2).ReadOnly = True
                        AccountingLinkMain.dgv_view_data.Rows(AccountingLinkMain.dgv_view_data.Rows.Count - 1).Cells(3).ReadOnly = False
                        AccountingLinkMain.dgv_view_data.Rows(AccountingLinkMain.dgv_view_data.Rows.Count - 1).Cells(1).Style.BackColor = Color.LightPink
                        common.writeLogToTalreVo(invoice.AccRecInvoiceNo, "Invalid " & invoicename, "Downloaded", 3, "")

                    Else
                        Dim sql As String = ""

                        Dim tableName As String

                        ' The older ODBC driver imports into Import_Service_Sales, the newer one
                        ' into Import_Service_Sale_Invoices.
                        tableName = "Import_Service_Sales"

                        If AccountingLinkMain.newGenODBC = True Then
                            tableName = "Import_Service_Sale_Invoices"
                        End If

                        If total.Count > 0 Then 'This IF statement makes sure that a sale is not created if all the lines are blank

                            sql = "insert into " & tableName & " (CoLastName,AddressLine1,AddressLine2,AddressLine3,AddressLine4,Inclusive,InvoiceNumber,SaleDate,Description,AccountNumber,"
                            ' Only NZ on the older driver calls the ex-tax column "Amount"; every
                            ' other case uses "ExTaxAmount".
                            If AccountingLinkMain.globalCountry = "NZ" And AccountingLinkMain.newGenODBC = False Then
                                sql += "Amount"
                            Else
                                sql += "ExTaxAmount"
                            End If
                            sql += ",IncTaxAmount"
                            If AccountingLinkMain.newGenODBC = False Then
                                sql += ",GSTAmount,SaleStatus"
                            End If
                            sql += ",PaymentIsDue,BalanceDueDays,CustomersNumber,SalesPersonLastName,Job,DiscountDays,PercentDiscount,PercentMonthlyCharge,DeliveryStatus,CardID"
                            If AccountingLinkMain.cb_cat_tracking.Checked = True Then
                                sql += ",Category"
                            End If
                            If AccountingLinkMain.cb_multiple_currencies.Checked Then
                                sql += ",CurrencyCode,ExchangeRate"
                            End If
                            sql += ",TaxCode) values "
                            ' With two tuples the text ends "values ((...),(...))"; with one it
                            ' ends "values (...)" with no extra parentheses.
                            If total.Count > 1 Then
                                sql += "("
                            End If
                            Dim x2 As Integer = 0

                            For Each y As String In total

                                x2 += 1
                                sql += y
                                ' Puts a comma after every tuple except the last, for example
                                ' between the first and second of two.
                                If Not x2 = total.Count And total.Count > 1 Then
                                    sql += ","
                                End If
                            Next

                            If total.Count > 1 Then
                                sql += ")"
                            End If

                            ' A zero total adds no grid row and no SQL to run. It lowers the
                            ' loaded-invoice count shown on lbl_inv_loaded. Outside test mode the
                            ' invoice is also flagged through v11Flag.
                            If CDbl(invoice.AmountIncTax) = 0 Then

                                If AccountingLinkMain.cb_testmode.Checked = False Then

                                    warningMessage = warningMessage + " $0 amount not allowed." + vbNewLine
                                    Dim nvc = New NameValueCollection
                                    nvc = v11Flag("Invoices", invoice.AccRecInvoiceNo)
                                    If nvc.Item("Warning") <> "" Then
                                        warningMessage = warningMessage + nvc.Item("Warning") + vbNewLine
                                    End If
                                Else
                                    warningMessage = warningMessage + " Invoice has a $0 amount.  Test Mode Enabled - NOT flagged in talreVo." + vbNewLine
                                End If
                                AccountingLinkMain.xml_invoices_count -= 1
                                AccountingLinkMain.lbl_inv_loaded.Text = AccountingLinkMain.xml_invoices_count

                            Else

                                ' Builds the row text from the options tab. For positions 1 to 9
                                ' it finds each NumericUpDown set to that position and its
                                ' checkbox of the same name with "nud_" changed to "cb_". If that
                                ' box is ticked it adds the field named by the rest after
                                ' "cb_invoice_". For example, nud_invoice_date at 1 with
                                ' cb_invoice_date ticked puts "Issue Date: ..." first. Any
                                ' exception ends the loop and leaves the text built so far.
                                Dim txtDescription As String = ""

                                Try
                                    For i2 As Integer = 1 To 9
                                        For Each ctrl As Control In viewDataTabOptions.Controls
                                            If TypeOf ctrl Is NumericUpDown Then
                                                Dim nud As NumericUpDown = CType(ctrl, NumericUpDown)
                                                If nud.Value = i2 Then 'Compare with known array index
                                                    For Each ctrl2 As Control In viewDataTabOptions.Controls
                                                        If TypeOf ctrl2 Is CheckBox Then
                                                            Dim cb As CheckBox = CType(ctrl2, CheckBox)
                                                            If cb.Name = nud.Name.Replace("nud_", "cb_") Then
                                                                If cb.Checked = True Then
                                                                    Select Case cb.Name.Replace("cb_invoice_", "")
                                                                        Case "clientName"
                                                                            txtDescription &= common.remove_tags(invoice.AccRecContactName, False) & " "
                                                                        Case "totalInc"
                                                                            txtDescription += "Total (Inc Tax): $" + invoice.AmountIncTax + " "
                                                                        Case "totalEx"
                                                                            txtDescription += "Total (Ex Tax): $" + invoice.AmountExTax + " "
                                                                        Case "gst"
                                                                            txtDescription += "Tax: $" + CStr(CDbl(invoice.AmountIncTax) - CDbl(invoice.AmountExTax)) + " "
                                                                        Case "date"
                                                                            txtDescription += "Issue Date: " + invoice.DateIssued + " "
                                                                        Case "currency"
                                                                            If AccountingLinkMain.cb_multiple_currencies.Checked = True Then
                                                                                txtDescription += "Currency: " + invoice.Currency + " "
                                                                            End If
                                                                        Case "category"
                                                                            If Not invoice.Category = "" Then
                                                                                txtDescription += "Category: " + invoice.Category + " "
                                                                            End If
                                                                        Case "orderNumber"
                                                                            If Not invoice.OrderNo = "" Then
                                                                                txtDescription += "Order Number: " + invoice.OrderNo + " "
                                                                            End If
                                                                        Case "jobNo"
                                                                            If Not invoice.JobNo = "" Then
                                                                                txtDescription += "Job Number: " + invoice.JobNo + " "
                                                                            End If
                                                                        Case "dueDate"
                                                                            txtDescription += "Due Date: " + invoice.DateDue + " "
                                                                    End Select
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

                                ' The INSERT is only stored here, not run; later steps read it,
                                ' along with these other keys, from the row's parameter
                                ' collection.
                                parameterCollection.Add("SQL", sql)
                                parameterCollection.Add("JSON", invoice.json)
                                parameterCollection.Add("Name", invoice.AccRecContactName)
                                parameterCollection.Add("RecordNumber", invoice.AccRecInvoiceNo)
                                parameterCollection.Add("ContactID", "CLI" & invoice.AccRecContactID)
                                parameterCollection.Add("DateIssued", invoice.DateIssued)
                                parameterCollection.Add("AmountExTax", invoice.AmountExTax)
                                parameterCollection.Add("GST", CStr(CDbl(invoice.AmountIncTax) - CDbl(invoice.AmountExTax)))

                                ' A valid row starts ticked (cell 2 True) and carries the
                                ' department account list as its last value.
                                AccountingLinkMain.dgv_view_data.Rows.Add("Invoice", txtDescription, True, False, invoice.AccRecInvoiceNo, parameterCollection, "E", departmentList)

                                ' Dependents load at most once per client per run: the ID goes
                                ' into clientIDs before the retrieve, so a client whose retrieve
                                ' fails is not asked for again by later invoices.
                                If AccountingLinkMain.V11 = True And AccountingLinkMain.cb_load_dependents.Checked Then

                                    If Not AccountingLinkMain.clientIDs.Contains("CLI" & invoice.AccRecContactID) Then
                                        AccountingLinkMain.clientIDs.Add("CLI" & invoice.AccRecContactID)

                                        ' The retrieve call gets an empty CompanyID and the
                                        ' cleaned contact ID without its "CLI" prefix.
                                        Dim extras As IList(Of ExtraList) = New List(Of ExtraList)
                                        Dim extra = New ExtraList
                                        extra.key = "CompanyID"
                                        extra.value = ""
                                        extra.type = "Integer"
                                        extras.Add(extra)
                                        extra = New ExtraList
                                        extra.key = "AccRecContactID"
                                        extra.value = invoice.AccRecContactID
                                        extra.type = "String"
                                        extras.Add(extra)

                                        ' The response is treated as JSON text; an empty string
                                        ' means there is nothing to parse or process.
                                        Dim simRecordData = CType(common.getsimPROResponse(Nothing, False, "", "AccRecContactRetrieve", extras, False, False, False), String)

                                        Dim retrieved As IList(Of AccRecResult) = New List(Of AccRecResult)

                                        If Not simRecordData = "" Then

                                            Dim j As JObject = JObject.Parse(simRecordData)

                                            Try
                                                ' If the first child of "result" itself has values,
                                                ' "result" is taken as a list and each child becomes
                                                ' a client. Otherwise "result" is read as one
                                                ' client. Parse errors are swallowed, which can
                                                ' leave retrieved empty.
                                                If j("result").First.First.HasValues Then
                                                    For Each z As JToken In j("result").Children

                                                        Dim s As New Newtonsoft.Json.JsonSerializerSettings
                                                        s.NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore

                                                        Dim clientData As AccRecResult = Newtonsoft.Json.JsonConvert.DeserializeObject(Of AccRecResult)(z.ToString, s)
                                                        clientData.json = z.ToString

                                                        retrieved.Add(clientData)

                                                    Next

                                                Else
                                                    Dim s As New Newtonsoft.Json.JsonSerializerSettings
                                                    s.NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore

                                                    Dim clientData As AccRecResult = Newtonsoft.Json.JsonConvert.DeserializeObject(Of AccRecResult)(j("result").ToString, s)
                                                    clientData.json = j("result").ToString

                                                    retrieved.Add(clientData)

                                                End If

                                            Catch ex As Exception

                                            End Try

                                            ' An error response only logs a warning. Otherwise the
                                            ' data count, client count and progress bar maximum
                                            ' all grow by the number retrieved before those
                                            ' clients are processed.
                                            If common.parseError(simRecordData, False) Then
                                                'Unable to get Client
                                                AccountingLinkMain.txttoadd = "Dependent: Client with ID of " & invoice.AccRecContactID & " not found."
                                                common.writeLogToTalreVo("", "Warning", AccountingLinkMain.txttoadd, 3, "")

                                            Else
                                                datatotalcount += retrieved.Count

                                                AccountingLinkMain.xml_client_count += retrieved.Count
                                                AccountingLinkMain.ProgressBar1.Maximum = AccountingLinkMain.ProgressBar1.Maximum + retrieved.Count

                                                process_client_v11(retrieved)
                                            End If

                                        End If

                                    End If
                                End If

                            End If
                        End If

                        ' Runs for every invoice that passed the department checks, including ones
                        ' with no lines or a $0 total, then refreshes the label and lets the form
                        ' handle pending events before the next invoice.
                        common.writeLogToTalreVo(invoice.AccRecInvoiceNo, "Invoice", "Downloaded", 1, "")
                        update_label(True, TransTypeCounter)
                        System.Windows.Forms.Application.DoEvents()

                    End If 'passes validation

                End If

            Next

        End If

    End Sub

End Class
