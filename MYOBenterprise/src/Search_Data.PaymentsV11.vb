Imports System.Windows.Forms
Imports System.Drawing
Imports MYOBenterprise.common

Partial Public Class Search_Data
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Turns each downloaded payment into a reviewable row on AccountingLinkMain.dgv_view_data. It
    ''' validates the payment, then builds one insert statement for receipts and, when there are
    ''' finance fees, a second one for a service sale, and attaches both to the row with the payment
    ''' objects. Invalid payments get a pink, unticked row instead. A missing default tax code sets
    ''' AccountingLinkMain.stopme and returns at once, so later payments are left unprocessed.
    ''' </summary>
    Sub process_payments_v11(paymentData As IList(Of PaymentResult))
        If AccountingLinkMain.debug Then common.write_debug("Start Process Payments")
        ' Passed to update_label. It advances only for payments that pass every validation,
        ' including payments with no invoices. Payments rejected by either validation step do not
        ' advance it.
        Dim ii As Integer = 0
        If paymentData.Count > 0 Then
            For Each r As PaymentResult In paymentData
                Dim results As Specialized.NameValueCollection
                ' nvc stays empty for invalid rows. For a valid payment it gains the SQL text and
                ' identifying values before it is stored in the grid row.
                Dim nvc As New Specialized.NameValueCollection
                ' Holds the sum of the invoice amounts only; the finance fee is reported
                ' separately and never added here.
                Dim total As Double = 0
                Dim data_to_insert As String
                Dim finance_data_to_insert As String
                Dim debug_data As String = ""
                ' collect_data holds one values tuple per invoice for the receipt insert, and
                ' collect_data1 holds one tuple per finance fee line for the sale insert.
                ' collect_invids keeps the invoice numbers in the same order, for display and
                ' dependent loading.
                Dim collect_data As New ArrayList
                Dim collect_data1 As New ArrayList
                Dim collect_invids As New ArrayList
                Dim collectedPayments As New Generic.List(Of MYOBPayment)
                ' All four checks run even after one fails, so the grid row lists every problem.
                ' errorString gathers them one per line, and each is also logged at level 3.
                Dim isError As Boolean = False
                Dim errorString As String = ""
                ' VB's string = treats Nothing as equal to "", so this catches both a missing and
                ' an empty account number.
                If r.AccountNo = "" Then
                    AccountingLinkMain.txttoadd = "Payment (" & r.AccRecPaymentNo & ") Account Number is empty"
                    common.writeLogToTalreVo("", "Validation Error", AccountingLinkMain.txttoadd, 3, "")
                    isError = True
                    errorString = errorString & AccountingLinkMain.txttoadd & vbCrLf
                End If
                ' The hyphen is required here even though it is removed before the statement is
                ' built, e.g. "1-1200" passes and is sent as "11200".
                If Not r.AccountNo.Contains("-") And r.AccountNo <> "" Then
                    AccountingLinkMain.txttoadd = "Payment (" & r.AccRecPaymentNo & ") Account Number (" & r.AccountNo & ") not valid.  Must contian '-' seperator."
                    common.writeLogToTalreVo("", "Validation Error", AccountingLinkMain.txttoadd, 3, "")
                    isError = True
                    errorString = errorString & AccountingLinkMain.txttoadd & vbCrLf
                End If
                If r.DateIssued = "" Then
                    AccountingLinkMain.txttoadd = "Payment (" & r.AccRecPaymentNo & ") Date Issued is empty"
                    common.writeLogToTalreVo("", "Validation Error", AccountingLinkMain.txttoadd, 3, "")
                    isError = True
                    errorString = errorString & AccountingLinkMain.txttoadd & vbCrLf
                End If
                If r.PaymentMethod = "" Then
                    AccountingLinkMain.txttoadd = "Payment (" & r.AccRecPaymentNo & ") Payment Method is empty"
                    common.writeLogToTalreVo("", "Validation Error", AccountingLinkMain.txttoadd, 3, "")
                    isError = True
                    errorString = errorString & AccountingLinkMain.txttoadd & vbCrLf
                End If
                ' Cell index 2 receives False and is made read-only so the row cannot be ticked,
                ' and index 3 stays editable. Index 1, holding the error text, is shaded pink, and
                ' the empty nvc means the row carries no statement.
                If isError Then
                    AccountingLinkMain.dgv_view_data.Rows.Add("Invalid Payment", "Invalid Payment - Validation Error" & vbCrLf & errorString.TrimEnd(), False, False, r.AccRecPaymentNo, nvc, "F")
                    AccountingLinkMain.dgv_view_data.Rows(AccountingLinkMain.dgv_view_data.Rows.Count - 1).Cells(2).ReadOnly = True
                    AccountingLinkMain.dgv_view_data.Rows(AccountingLinkMain.dgv_view_data.Rows.Count - 1).Cells(3).ReadOnly = False
                    AccountingLinkMain.dgv_view_data.Rows(AccountingLinkMain.dgv_view_data.Rows.Count - 1).Cells(1).Style.BackColor = Color.LightPink
                    common.writeLogToTalreVo(r.AccRecPaymentNo, "Invalid Payment", "Downloaded", 3, "")
                Else
                    ' Both texts go through replace_enters before merging, so the combined note is
                    ' what gets truncated and escaped below.
                    r.Notes = replace_enters(r.Notes)
                    r.PaymentDetails = replace_enters(r.PaymentDetails)
                    ' Details come first: details "Ref 7" and notes "paid late" give "Ref 7 paid
                    ' late". With no notes, the details alone are used.
                    If Not String.IsNullOrEmpty(r.PaymentDetails) Then
                        If Not String.IsNullOrEmpty(r.Notes) Then
                            r.Notes = r.PaymentDetails & " " & r.Notes
                        Else
                            r.Notes = r.PaymentDetails
                        End If
                    End If
                    ' Keeps at most 254 characters, so a 300-character merged note is cut to its
                    ' first 254. This happens before remove_tags and fix_sql, which later run on
                    ' the shortened text.
                    If r.Notes.Length > 254 Then
                        r.Notes = r.Notes.Substring(0, 254)
                    End If
                    ' Validation is done, so the hyphens are dropped here. Every later use of
                    ' r.AccountNo, including the AccountNo value stored with the row, is the
                    ' stripped form.
                    r.AccountNo = r.AccountNo.Replace("-", "")
                    results = New Specialized.NameValueCollection
                    ' formatDate returns a collection. Its "newValue" replaces the date in place,
                    ' so all tuples and payment objects below share the reformatted date, and any
                    ' "warning" text is appended to debug_data.
                    results = formatDate(r.DateIssued, False)
                    r.DateIssued = results("newValue")
                    If results("warning") <> "" Then debug_data = debug_data & results("warning") & vbCrLf
                    ' Each invoice the payment is applied to yields one receipt tuple, one payment
                    ' object and one entry in collect_invids. All of them share the payment's
                    ' account, date, method and notes.
                    For Each rv In r.Invoices
                        data_to_insert = ""
                        ' Value order must match the receipt column list built further down: empty
                        ' CoLastName, deposit account, date, invoice number, amount, method,
                        ' notes, "CLI" plus contact ID, then the transaction ID and memo appended
                        ' next.
                        data_to_insert = "('" & "','" & common.fix_sql(common.remove_tags(r.AccountNo, False)) & "','" & common.fix_sql(common.remove_tags(r.DateIssued, False)) & "','" & common.fix_sql(common.remove_tags(rv.InvoiceNo, False)) & "','" & common.fix_sql(rv.Amount) & "','" & common.fix_sql(common.remove_tags(r.PaymentMethod, False)) & "','" & common.fix_sql(common.remove_tags(r.Notes, False)) & "','CLI" & common.fix_sql(r.AccRecContactID) & "','"
                        ' Under V11 the transaction ID gets the literal "CR" before the payment
                        ' number. The finance fee code later removes "CR" from the payment number
                        ' to form its invoice number.
                        If AccountingLinkMain.V11 Then data_to_insert = data_to_insert & "CR"
                        ' The memo reads "<contact name>: Invoice <invoice no>: Job <job no>",
                        ' e.g. "Contact A: Invoice 1001: Job 55".
                        data_to_insert &= common.fix_sql(r.AccRecPaymentNo) & "','" & common.remove_tags(common.fix_sql(r.AccRecContactName), False) & ": Invoice " & common.remove_tags(common.fix_sql(rv.InvoiceNo), False) & ": Job " & common.fix_sql(rv.JobNo)
                        ' Currency and exchange rate are added only when multiple currencies is
                        ' ticked, matching the two extra columns the receipt column list gains
                        ' under the same checkbox.
                        If AccountingLinkMain.cb_multiple_currencies.Checked Then
                            data_to_insert &= "','" & common.fix_sql(common.remove_tags(r.Currency, False)) & "','" & common.fix_sql(r.ExchangeRate)
                        End If
                        ' Outside V11, eight card and bank values are added. They match the eight
                        ' columns in the column list: four card fields, the BSB or bank-and-branch
                        ' field, and three drawer fields.
                        If AccountingLinkMain.V11 = False Then
                            data_to_insert &= "','" & common.fix_sql(common.remove_tags(r.CardName, False)) & "','" & common.fix_sql(r.CardNo) & "','" & common.fix_sql(r.CardExpiry) & "','" & common.fix_sql(r.CardAuthNo) & "','" & common.fix_sql(r.BSB) & "','" & common.fix_sql(r.BankAccountNo) & "','" & common.fix_sql(r.BankAccountName) & "','" & common.fix_sql(r.ChequeNo)
                        End If
                        data_to_insert &= "')"
                        collect_data.Add(data_to_insert)
                        ' Alongside the SQL text, each invoice also gets a payment object carrying
                        ' the same values, collected in collectedPayments and attached to the grid
                        ' row. AmountApplied takes the raw amount, while the text fields go
                        ' through the same remove_tags and fix_sql calls as the tuple.
                        Dim pdata As New MYOBPayment
                        pdata.DepositAccount = common.fix_sql(common.remove_tags(r.AccountNo, False))
                        pdata.InvoiceNumber = common.fix_sql(common.remove_tags(rv.InvoiceNo, False))
                        pdata.ID = r.AccRecPaymentNo
                        pdata.ReceiptDate = common.fix_sql(common.remove_tags(r.DateIssued, False))
                        pdata.AmountApplied = rv.Amount
                        pdata.Memo = common.fix_sql(common.remove_tags(r.Notes, False))
                        pdata.PaymentMethod = common.fix_sql(common.remove_tags(r.PaymentMethod, False))
                        pdata.PaymentNotes = common.fix_sql(common.remove_tags(r.Notes, False))
                        pdata.CardID = "CLI" & r.AccRecContactID
                        collectedPayments.Add(pdata)
                        'update the invoice ids
                        collect_invids.Add(rv.InvoiceNo)
                        total = total + Convert.ToDouble(rv.Amount)
                    Next
                    finance_data_to_insert = ""
                    data_to_insert = ""
                    ' There are two fee models. Under V11 each entry in r.FinanceFee carries its
                    ' own account number and the fee total is recomputed here. Otherwise
                    ' r.FinanceFeeBreakdown is used with the single r.FinanceAccountNo and the
                    ' delivered r.FinanceFeeAmount.
                    If AccountingLinkMain.V11 Then
                        ' The reset makes the sum below reflect only this payment's fee lines.
                        ' With no fee lines it stays 0, and no fee sale or fee receipt is
                        ' produced.
                        r.FinanceFeeAmount = 0
                        If Not r.FinanceFee Is Nothing Then
                            If r.FinanceFee.Count > 0 Then
                                ' Reuses the flags for the fee checks; they are already clear here
                                ' because invalid payments never reach this branch.
                                isError = False
                                errorString = ""
                                For Each rv In r.FinanceFee
                                    ' Tax is derived, not read: inc 11.00 and ex 10.00 give 1.00,
                                    ' and the fee total grows by the inclusive 11.00.
                                    rv.TaxAmount = CDec(rv.AmountIncTax) - CDec(rv.AmountExTax)
                                    r.FinanceFeeAmount += CDec(rv.AmountIncTax)
                                    ' Fee account problems are collected rather than stopping at
                                    ' once, so every fee line is still turned into a tuple before
                                    ' the payment is rejected below.
                                    If rv.AccountNo = "" Then
                                        AccountingLinkMain.txttoadd = "Finance Charge Account Number is empty"
                                        common.writeLogToTalreVo("", "Validation Error", AccountingLinkMain.txttoadd, 3, "")
                                        isError = True
                                        errorString = errorString & AccountingLinkMain.txttoadd & vbCrLf
                                    End If
                                    If rv.AccountNo <> "" And Not rv.AccountNo.Contains("-") Then
                                        AccountingLinkMain.txttoadd = "Finance Charge Account Number (" & rv.AccountNo & ") is invalid.  Account number should have a '-' sperator in it."
                                        common.writeLogToTalreVo("", "Validation Error", AccountingLinkMain.txttoadd, 3, "")
                                        isError = True
                                        errorString = errorString & AccountingLinkMain.txttoadd & vbCrLf
                                    End If
                                    If rv.AccountNo <> "" And rv.AccountNo.Contains("-") Then rv.AccountNo.Replace("-", "")
                                    ' A blank code with non-zero tax, positive or negative, takes
                                    ' the default taxable code from tb_taxInc. A blank code with
                                    ' zero tax takes the tax-free code from tb_taxFree. An
                                    ' existing code is kept.
                                    If rv.TaxCode = "" And CDec(rv.TaxAmount) <> 0 Then
                                        If AccountingLinkMain.tb_taxInc.Text = "" Then
                                            'stop here
                                            AccountingLinkMain.txttoadd = "Cannot Continue.  A transaction using the Default Sales Tax Code has been found, but the Default Sales Tax Code has not being set on the setup page. "
                                            ' Whichever button is pressed, stopme is set and the
                                            ' method returns immediately. Rows already added for
                                            ' earlier payments stay in the grid, and later
                                            ' payments are not processed.
                                            MsgBox(AccountingLinkMain.txttoadd, MsgBoxStyle.OkCancel, "Cannot Continue, No Default Sales Tax Code")
                                            common.writeLogToTalreVo("", "Error", AccountingLinkMain.txttoadd, 0, "")
                                            AccountingLinkMain.stopme = True
                                            Exit Sub
                                        End If
                                        rv.TaxCode = AccountingLinkMain.tb_taxInc.Text
                                    ElseIf rv.TaxCode = "" Then
                                        If String.IsNullOrEmpty(AccountingLinkMain.tb_taxFree.Text) Then
                                            AccountingLinkMain.txttoadd = "Cannot Continue.  A transaction using the Default Sales Tax Free Tax Code has been found, but the Default Sales Tax Free Tax Code has not being set on the setup page. "
                                            MsgBox(AccountingLinkMain.txttoadd, MsgBoxStyle.OkCancel, "Cannot Continue, No Default Sales Tax Code")
                                            common.writeLogToTalreVo("", "Error", AccountingLinkMain.txttoadd, 0, "")
                                            AccountingLinkMain.stopme = True
                                            Exit Sub
                                        End If
                                        rv.TaxCode = AccountingLinkMain.tb_taxFree.Text
                                    End If
                                    ' Every fee line is booked to the same category, taken from
                                    ' tb_financeChargeCategory.
                                    rv.Category = AccountingLinkMain.tb_financeChargeCategory.Text
                                    finance_data_to_insert = ""
                                    ' Value order matches the sale column list: "CLI" card ID,
                                    ' Inclusive '1', then "FC" plus the payment number with "CR"
                                    ' removed ("CR57" gives "FC57"). Date, description, fee
                                    ' account with hyphens removed, category, and the ex-tax and
                                    ' inc-tax amounts follow.
                                    finance_data_to_insert = "('" & "CLI" & common.fix_sql(r.AccRecContactID) & "','1'" & ",'FC" & common.fix_sql(common.remove_tags(r.AccRecPaymentNo.Replace("CR", ""), False)) & "','" & common.fix_sql(r.DateIssued) & "','" & "Finance Charge on Payment " & common.fix_sql(r.AccRecPaymentNo) & "','" & common.fix_sql(rv.AccountNo.Replace("-", "")) & "','" & common.fix_sql(rv.Category) & "','" & common.fix_sql(rv.AmountExTax) & "','" & common.fix_sql(rv.AmountIncTax) & "'"
                                    ' When newGenODBC is off, the tuple also takes the derived tax
                                    ' amount and a literal 'I'. These match the GSTAmount and
                                    ' SaleStatus columns added under the same flag.
                                    If AccountingLinkMain.newGenODBC = False Then finance_data_to_insert &= ",'" & common.fix_sql(rv.TaxAmount) & "','I'"
                                    finance_data_to_insert &= ",'0','0'"
                                    If AccountingLinkMain.cb_multiple_currencies.Checked Then
                                        finance_data_to_insert &= ",'" & common.fix_sql(common.remove_tags(r.Currency, False)) & "','" & common.fix_sql(r.ExchangeRate) & "'"
                                    End If
                                    ' The tax code closes the tuple, matching TaxCode as the last
                                    ' column.
                                    finance_data_to_insert &= ",'" & common.fix_sql(rv.TaxCode) & "')"
                                    collect_data1.Add(finance_data_to_insert)
                                Next
                                ' A payment with a bad fee account is rejected whole and gets the
                                ' same pink, unticked row as other invalid payments. Continue For
                                ' then skips statement building, the counter increment and
                                ' dependent loading.
                                If isError Then
                                    AccountingLinkMain.dgv_view_data.Rows.Add("Invalid Payment", "Invalid Payment - Validation Error" & vbCrLf & errorString.TrimEnd(), False, False, r.AccRecPaymentNo, nvc, "F")
                                    AccountingLinkMain.dgv_view_data.Rows(AccountingLinkMain.dgv_view_data.Rows.Count - 1).Cells(2).ReadOnly = True
                                    AccountingLinkMain.dgv_view_data.Rows(AccountingLinkMain.dgv_view_data.Rows.Count - 1).Cells(3).ReadOnly = False
                                    AccountingLinkMain.dgv_view_data.Rows(AccountingLinkMain.dgv_view_data.Rows.Count - 1).Cells(1).Style.BackColor = Color.LightPink
                                    common.writeLogToTalreVo(r.AccRecPaymentNo, "Invalid Payment", "Downloaded", 3, "")
                                    Continue For
                                End If
                            End If
                        End If
                    Else
                        ' Runs only when there is a breakdown and a positive fee amount. A zero or
                        ' negative r.FinanceFeeAmount skips fee processing even if breakdown lines
                        ' exist.
                        If Not r.FinanceFeeBreakdown Is Nothing AndAlso (r.FinanceFeeBreakdown.Count > 0 And CDec(r.FinanceFeeAmount) > 0) Then
                            isError = False
                            errorString = ""
                            ' A single shared account number is checked once here, rather than per
                            ' line.
                            If r.FinanceAccountNo = "" Then
                                AccountingLinkMain.txttoadd = "Finance Charge Account Number is empty"
                                common.writeLogToTalreVo("", "Validation Error", AccountingLinkMain.txttoadd, 3, "")
                                isError = True
                                errorString = errorString & AccountingLinkMain.txttoadd & vbCrLf
                            End If
                            If r.FinanceAccountNo <> "" And Not r.FinanceAccountNo.Contains("-") Then
                                AccountingLinkMain.txttoadd = "Finance Charge Account Number (" & r.FinanceAccountNo & ") is invalid.  Account number should have a '-' sperator in it."
                                common.writeLogToTalreVo("", "Validation Error", AccountingLinkMain.txttoadd, 3, "")
                                isError = True
                                errorString = errorString & AccountingLinkMain.txttoadd & vbCrLf
                            End If
                            If r.FinanceAccountNo <> "" And r.FinanceAccountNo.Contains("-") Then r.FinanceAccountNo.Replace("-", "")
                            For Each rv In r.FinanceFeeBreakdown
                                ' Unlike the V11 branch, the taxable default applies only when tax
                                ' is above zero. A blank code with zero or negative tax gets the
                                ' tax-free code.
                                If rv.TaxCode = "" Then
                                    If CDec(rv.TaxAmount) > 0 Then
                                        If AccountingLinkMain.tb_taxInc.Text = "" Then
                                            'stop here
                                            AccountingLinkMain.txttoadd = "Cannot Continue.  A transaction using the Default Sales Tax Code has been found, but the Default Sales Tax Code has not being set on the setup page. "
                                            MsgBox(AccountingLinkMain.txttoadd, MsgBoxStyle.OkCancel, "Cannot Continue, No Default Sales Tax Code")
                                            common.writeLogToTalreVo("", "Error", AccountingLinkMain.txttoadd, 0, "")
                                            AccountingLinkMain.stopme = True
                                            Exit Sub
                                        End If
                                        rv.TaxCode = AccountingLinkMain.tb_taxInc.Text
                                    Else
                                        If String.IsNullOrEmpty(AccountingLinkMain.tb_taxFree.Text) Then
                                            AccountingLinkMain.txttoadd = "Cannot Continue.  A transaction using the Default Sales Tax Free Tax Code has been found, but the Default Sales Tax Free Tax Code has not being set on the setup page. "
                                            MsgBox(AccountingLinkMain.txttoadd, MsgBoxStyle.OkCancel, "Cannot Continue, No Default Sales Tax Free Code")
                                            common.writeLogToTalreVo("", "Error", AccountingLinkMain.txttoadd, 0, "")
                                            AccountingLinkMain.stopme = True
                                            Exit Sub
                                        End If
                                        rv.TaxCode = AccountingLinkMain.tb_taxFree.Text
                                    End If
                                End If
                                rv.Category = AccountingLinkMain.tb_financeChargeCategory.Text
                                finance_data_to_insert = ""
                                ' Same tuple layout as in the V11 branch, except that the account
                                ' comes from r.FinanceAccountNo with hyphens removed, so all
                                ' breakdown lines post to one account.
                                finance_data_to_insert = "('" & "CLI" & common.fix_sql(r.AccRecContactID) & "','1'" & ",'FC" & common.fix_sql(common.remove_tags(r.AccRecPaymentNo.Replace("CR", ""), False)) & "','" & common.fix_sql(r.DateIssued) & "','" & "Finance Charge on Payment " & common.fix_sql(r.AccRecPaymentNo) & "','" & common.fix_sql(r.FinanceAccountNo.Replace("-", "")) & "','" & common.fix_sql(rv.Category) & "','" & common.fix_sql(rv.AmountExTax) & "','" & common.fix_sql(rv.AmountIncTax) & "'"
                                If AccountingLinkMain.newGenODBC = False Then finance_data_to_insert &= ",'" & common.fix_sql(rv.TaxAmount) & "','I'"
                                finance_data_to_insert &= ",'0','0'"
                                If AccountingLinkMain.cb_multiple_currencies.Checked Then
                                    finance_data_to_insert &= ",'" & common.fix_sql(common.remove_tags(r.Currency, False)) & "','" & common.fix_sql(r.ExchangeRate) & "'"
                                End If
                                finance_data_to_insert &= ",'" & common.fix_sql(rv.TaxCode) & "')"
                                collect_data1.Add(finance_data_to_insert)
                            Next
                            ' Same rejection as in the V11 branch: a pink unticked row, no
                            ' statements, and the counter does not advance.
                            If isError Then
                                AccountingLinkMain.dgv_view_data.Rows.Add("Invalid Payment", "Invalid Payment - Validation Error" & vbCrLf & errorString.TrimEnd(), False, False, r.AccRecPaymentNo, nvc, "F")
                                AccountingLinkMain.dgv_view_data.Rows(AccountingLinkMain.dgv_view_data.Rows.Count - 1).Cells(2).ReadOnly = True
                                AccountingLinkMain.dgv_view_data.Rows(AccountingLinkMain.dgv_view_data.Rows.Count - 1).Cells(3).ReadOnly = False
                                AccountingLinkMain.dgv_view_data.Rows(AccountingLinkMain.dgv_view_data.Rows.Count - 1).Cells(1).Style.BackColor = Color.LightPink
                                common.writeLogToTalreVo(r.AccRecPaymentNo, "Invalid Payment", "Downloaded", 3, "")
                                Continue For
                            End If
                        End If
                    End If
                    data_to_insert = ""
                    ' A payment with no invoices builds no statement, no grid row and no log
                    ' entry, and any fee tuples are dropped. The counter below still advances.
                    If collect_data.Count > 0 Then
                        ' The column order here must match the tuple order built per invoice
                        ' above; CoLastName receives the empty first value.
                        data_to_insert = "insert into Import_Receive_Payments (CoLastName, DepositAccount, ReceiptDate, InvoiceNumber, AmountApplied, PaymentMethod, PaymentNotes, CardID, TransactionID, Memo"
                        If AccountingLinkMain.cb_multiple_currencies.Checked Then data_to_insert &= ", CurrencyCode, ExchangeRate"
                        If AccountingLinkMain.V11 = False Then
                            data_to_insert &= ", NameOnCard, CardNumber, ExpiryDate, AuthorisationCode"
                            ' For NZ the drawer bank column is DrawerBankandBranch, elsewhere
                            ' DrawerBSB. The tuple supplies r.BSB in that slot either way.
                            If AccountingLinkMain.globalCountry = "NZ" Then
                                data_to_insert &= ", DrawerBankandBranch"
                            Else
                                data_to_insert &= ", DrawerBSB"
                            End If
                            data_to_insert &= ", DrawerAccountNumber, DrawerAccountName, DrawerChequeNumber"
                        End If
                        data_to_insert &= ") values "
                        ' One invoice without a fee gives "values ('…')". Two invoices, or one
                        ' invoice plus a fee receipt appended with a leading comma, give "values
                        ' (('…'),('…'))". The matching closing parenthesis is added after the fee
                        ' receipt, under the same condition.
                        If collect_data.Count > 1 Or collect_data1.Count > 0 Then data_to_insert = data_to_insert & "("
                        Dim iii As Integer = 0
                        For Each rv As String In collect_data
                            iii = iii + 1
                            data_to_insert = data_to_insert & rv
                            ' A comma goes between tuples but not after the last, e.g. three
                            ' invoices give "(a),(b),(c)".
                            If iii <> collect_data.Count And collect_data.Count > 1 Then data_to_insert = data_to_insert & ","
                        Next
                        ' Fee tuples produce a sale insert. The receipt statement also gains a
                        ' tuple applying the fee total to the same "FC" invoice number that the
                        ' sale uses.
                        If collect_data1.Count > 0 Then
                            Dim tableToUser As String = "Import_Service_Sales"
                            ' newGenODBC selects Import_Service_Sale_Invoices, otherwise
                            ' Import_Service_Sales. The same flag decides whether the GST and
                            ' status columns appear.
                            If AccountingLinkMain.newGenODBC Then tableToUser = "Import_Service_Sale_Invoices"
                            finance_data_to_insert = "insert into " & tableToUser & " (CardID,Inclusive,InvoiceNumber,SaleDate,Description,AccountNumber,Category"
                            ' NZ with newGenODBC off names the ex-tax column Amount; all other
                            ' cases use ExTaxAmount. The tuple sends AmountExTax in that slot
                            ' either way.
                            If AccountingLinkMain.globalCountry = "NZ" And AccountingLinkMain.newGenODBC = False Then
                                finance_data_to_insert &= ",Amount"
                            Else
                                finance_data_to_insert &= ",ExTaxAmount"
                            End If
                            finance_data_to_insert &= ",IncTaxAmount"
                            If AccountingLinkMain.newGenODBC = False Then finance_data_to_insert &= ",GSTAmount,SaleStatus"
                            finance_data_to_insert &= ",PaymentIsDue,BalanceDueDays"
                            If AccountingLinkMain.cb_multiple_currencies.Checked Then
                                finance_data_to_insert &= ",CurrencyCode,ExchangeRate"
                            End If
                            finance_data_to_insert &= ",TaxCode) values "
                            ' Same wrapping rule as the receipt statement: outer parentheses and
                            ' commas appear only when there is more than one fee line.
                            If collect_data1.Count > 1 Then finance_data_to_insert = finance_data_to_insert & "("
                            Dim c_idx = 0
                            For Each rv As String In collect_data1
                                c_idx = c_idx + 1
                                finance_data_to_insert = finance_data_to_insert & rv
                                If c_idx <> collect_data1.Count And collect_data1.Count > 1 Then finance_data_to_insert = finance_data_to_insert & ","
                            Next
                            If collect_data1.Count > 1 Then finance_data_to_insert = finance_data_to_insert & ")"
                            ' The fee receipt repeats the payment's account, date, method and
                            ' notes but applies r.FinanceFeeAmount to "FC" plus the payment number
                            ' without "CR". Payment "CR57" gives invoice "FC57" and a memo ending
                            ' "Invoice 57F". Its transaction ID is r.AccRecPaymentNo as given.
                            data_to_insert = data_to_insert & ",('','" & common.fix_sql(common.remove_tags(r.AccountNo, False)) & "','" & common.fix_sql(common.remove_tags(r.DateIssued, False)) & "','FC" & common.fix_sql(common.remove_tags(r.AccRecPaymentNo.Replace("CR", ""), False)) & "','" & common.fix_sql(r.FinanceFeeAmount) & "','" & common.fix_sql(common.remove_tags(r.PaymentMethod, False)) & "','" & common.fix_sql(common.remove_tags(r.Notes, False)) & "','CLI" & common.fix_sql(r.AccRecContactID) & "','" & common.fix_sql(r.AccRecPaymentNo) & "','" & common.remove_tags(common.fix_sql(r.AccRecContactName), False) & ": Invoice " & common.fix_sql(common.remove_tags(r.AccRecPaymentNo.Replace("CR", ""), False)) & "F'"
                            If AccountingLinkMain.cb_multiple_currencies.Checked Then
                                data_to_insert &= ",'" & common.fix_sql(common.remove_tags(r.Currency, False)) & "','" & common.fix_sql(r.ExchangeRate) & "'"
                            End If
                            ' Outside V11, the eight card and bank columns are filled with empty
                            ' strings so the tuple has as many values as the column list.
                            If AccountingLinkMain.V11 = False Then
                                data_to_insert &= ",'','','','','','','',''"
                            End If
                            data_to_insert &= ")"
                            ' A matching payment object for the fee receipt is added, so
                            ' collectedPayments holds one object per invoice plus one for the fee,
                            ' like the receipt statement.
                            Dim pdata As New MYOBPayment
                            pdata.DepositAccount = common.fix_sql(common.remove_tags(r.AccountNo, False))
                            pdata.InvoiceNumber = common.fix_sql(common.remove_tags("FC" & common.fix_sql(common.remove_tags(r.AccRecPaymentNo.Replace("CR", ""), False)), False))
                            pdata.ID = r.AccRecPaymentNo
                            pdata.ReceiptDate = common.fix_sql(common.remove_tags(r.DateIssued, False))
                            pdata.AmountApplied = r.FinanceFeeAmount
                            pdata.Memo = common.remove_tags(common.fix_sql(r.AccRecContactName), False) & ": Invoice " & common.fix_sql(common.remove_tags(r.AccRecPaymentNo.Replace("CR", ""), False)) & "F"
                            pdata.PaymentMethod = common.fix_sql(common.remove_tags(r.PaymentMethod, False))
                            pdata.PaymentNotes = common.fix_sql(common.remove_tags(r.Notes, False))
                            pdata.CardID = "CLI" & r.AccRecContactID
                            collectedPayments.Add(pdata)
                        End If
                        If collect_data.Count > 1 Or collect_data1.Count > 0 Then data_to_insert = data_to_insert & ")"
                        ' display_data ends as the invoice numbers joined with ", ", e.g. "1001,
                        ' 1002". It stays "" when there are none and is stored as InvoiceNumbers.
                        Dim invoice_nums As String = ""
                        Dim display_data As Object = ""
                        Dim invct As Integer = 0
                        If collect_invids.Count > 0 Then
                            invoice_nums = invoice_nums & "For Invoice(s): "
                            For Each rv As String In collect_invids
                                invct = invct + 1
                                display_data = display_data + rv
                                If invct <> collect_invids.Count Then display_data = display_data + ", "
                            Next
                            invoice_nums += display_data & " "
                        End If
                        ' Produces the text shown in the grid, e.g. "For Invoice(s): 1001, 1002
                        ' Payment Amount: $120.5  Finance Fee: $11". The fee part appears only
                        ' when the fee is above zero.
                        invoice_nums &= "Payment Amount: $" & total
                        If Convert.ToDouble(CDec(r.FinanceFeeAmount)) > 0 Then invoice_nums &= "  Finance Fee: $" & r.FinanceFeeAmount
                        ' These values travel with the grid row in its collection cell: both
                        ' statements, the source JSON, the identifiers, the stripped account
                        ' number, the total and the fee details. financeSQL is "" when there are
                        ' no fee lines.
                        nvc.Add("SQL", data_to_insert)
                        nvc.Add("JSON", r.json)
                        nvc.Add("RecordNumber", r.AccRecPaymentNo)
                        nvc.Add("InvoiceNumbers", CStr(display_data))
                        nvc.Add("DateIssued", r.DateIssued)
                        nvc.Add("AccountNo", r.AccountNo)
                        nvc.Add("ContactID", r.AccRecContactID)
                        nvc.Add("PaymentTotal", CStr(total))
                        nvc.Add("Name", r.AccRecContactName)
                        nvc.Add("financeSQL", finance_data_to_insert)
                        nvc.Add("financeFee", r.FinanceFeeAmount)
                        nvc.Add("financeFeeAccountNo", r.FinanceAccountNo)
                        ' Valid payments are added ticked (third value True), with the payment
                        ' objects as the last value. The row is logged at level 1, rather than the
                        ' level 3 used for errors.
                        AccountingLinkMain.dgv_view_data.Rows.Add("Payment", invoice_nums, True, False, r.AccRecPaymentNo, nvc, "F", Nothing, collectedPayments)
                        common.writeLogToTalreVo(r.AccRecPaymentNo, "Payments", "Downloaded", 1, "")
                        ' Each invoice this payment touched is also fetched and processed, unless
                        ' invoiceIDs already holds its number. An invoice shared by several
                        ' payments is therefore fetched once while invoiceIDs keeps it.
                        If AccountingLinkMain.V11 = True And AccountingLinkMain.cb_load_dependents.Checked = True Then
                            For Each m As String In collect_invids
                                If AccountingLinkMain.invoiceIDs.Contains(m) = False Then
                                    AccountingLinkMain.invoiceIDs.Add(m)
                                    ' The request sends a CompanyID parameter with an empty value
                                    ' typed Integer, plus the invoice number as AccRecInvoiceID.
                                    Dim nvce As New List(Of ExtraList)
                                    Dim nv As New ExtraList
                                    nv.key = "CompanyID"
                                    nv.value = ""
                                    nv.type = "Integer"
                                    nvce.Add(nv)
                                    nv = New ExtraList
                                    nv.key = "AccRecInvoiceID"
                                    nv.value = m
                                    nv.type = "String"
                                    nvce.Add(nv)
                                    Dim strRes As String = common.getsimPROResponse(Nothing, False, "", "AccRecInvoiceRetrieve", nvce, False, False, False)
                                    Dim res As New Generic.List(Of InvoiceResult)
                                    ' A blank response means nothing is parsed, warned about or
                                    ' counted for this invoice.
                                    If strRes <> "" Then
                                        Dim jsonObjectFromTalrevo = Newtonsoft.Json.Linq.JObject.Parse(strRes)
                                        Try
                                            ' If the first child of "result" itself has a child
                                            ' with values, "result" is treated as several invoices
                                            ' and each child is deserialized. Otherwise "result"
                                            ' is taken as one invoice. Null JSON values are
                                            ' ignored, and each record keeps its raw JSON in
                                            ' rec.json.
                                            If jsonObjectFromTalrevo("result").First.First.HasValues Then
                                                For Each child As Newtonsoft.Json.Linq.JToken In jsonObjectFromTalrevo("result").Children()
                                                    Dim settings As New Newtonsoft.Json.JsonSerializerSettings()
                                                    settings.NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore
                                                    Dim rec As InvoiceResult = Newtonsoft.Json.JsonConvert.DeserializeObject(Of InvoiceResult)(child.ToString(), settings)
                                                    rec.json = child.ToString
                                                    res.Add(rec)
                                                Next
                                            Else
                                                Dim settings As New Newtonsoft.Json.JsonSerializerSettings()
                                                settings.NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore
                                                Dim rec As InvoiceResult = Newtonsoft.Json.JsonConvert.DeserializeObject(Of InvoiceResult)(jsonObjectFromTalrevo("result").ToString(), settings)
                                                rec.json = jsonObjectFromTalrevo("result").ToString
                                                res.Add(rec)
                                            End If
                                        Catch ex As Exception

                                        End Try
                                        ' An error response logs a not-found warning. Otherwise
                                        ' the total count, the invoice count and the progress bar
                                        ' maximum all grow by res.Count before res goes to
                                        ' process_client_invoices_v11. Any exception while reading
                                        ' the result was swallowed above, leaving res with
                                        ' whatever had been added before it.
                                        If common.parseError(strRes, False) Then
                                            AccountingLinkMain.txttoadd = "Dependent: Invoice with ID of " & m & " not found."
                                            common.writeLogToTalreVo("", "Warning", AccountingLinkMain.txttoadd, 3, "")
                                        Else
                                            datatotalcount += res.Count
                                            AccountingLinkMain.xml_invoices_count += res.Count
                                            AccountingLinkMain.ProgressBar1.Maximum = AccountingLinkMain.ProgressBar1.Maximum + res.Count
                                            process_client_invoices_v11(res)
                                        End If
                                    End If
                                End If
                            Next
                        End If
                        ' update_label receives the running counter, and DoEvents lets the form
                        ' repaint and handle input between payments.
                        update_label(True, ii)
                        Application.DoEvents()
                    End If
                    ii = ii + 1
                    total = 0
                End If
            Next
        End If
    End Sub

End Class
