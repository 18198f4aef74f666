' Runs the search form: it turns the user's chosen search type and text or date range into a
' download from talreVo, reports progress, and offers helpers that reshape values into
' NameValueCollections with fixed keys. Button3_Click resets counters and error labels that live
' on AccountingLinkMain and reloads advanced options from the ini store. It then dispatches on the
' selected search type to common.get_xml_from_talreVo, whose returned count becomes the progress
' bar maximum, and calls common.process_xml afterwards when V11 is off. update_label shares
' data_count, datatotalcount and thismod with the click handler to advance the count label and
' repaint the bar. show_search_text and show_search_daterange swap between the text box and the
' date pickers.
Partial Public Class Search_Data
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Maps a day count and term type to codes: zero days gives PaymentIsDue "0" with an empty
    ''' BalanceDueDays; positive days gives "4" for type "month" or "2" for type "invoice", each
    ''' carrying the days value. For example, days 30 with type "invoice" returns PaymentIsDue "2"
    ''' and BalanceDueDays "30". Negative days, or any other type string, leave both values empty.
    ''' </summary>
    Function getPaymentTerms(ByVal days As Integer, ByVal type As String)
        Dim result As New Specialized.NameValueCollection
        ' Both keys are added up front so callers can read them even when no branch below matches.
        result.Add("PaymentIsDue", "")
        result.Add("BalanceDueDays", "")
        If days = "0" Then
            result("PaymentIsDue") = "0"
            result("BalanceDueDays") = ""
        ElseIf days > "0" And type = "month" Then
            result("PaymentIsDue") = "4"
            result("BalanceDueDays") = days
        ElseIf days > "0" And type = "invoice" Then
            result("PaymentIsDue") = "2"
            result("BalanceDueDays") = days
        End If

        Return result
    End Function
    'Formats all ABNs
    Function formatABN(ByVal thisString As String)
        ' warning always stays empty here, and oldValue keeps the raw input so callers can compare
        ' it with newValue.
        Dim result As New Specialized.NameValueCollection
        result.Add("warning", "")
        result.Add("oldValue", thisString)
        result.Add("newValue", "")

        ' Spaces and hyphens are stripped only from input longer than 11 characters. For example,
        ' "12 345 678 901" (14 characters) becomes "12345678901", while an 11-character value is
        ' returned unchanged.
        If thisString.Length > 11 Then
            thisString = thisString.Replace(" ", "")
            thisString = thisString.Replace("-", "")
        End If

        Dim thisODBC = AccountingLinkMain.newGenODBC

        result("newValue") = thisString
        Return result
    End Function
    'Formats all addresses
    Function myobAddressFormat(ByVal address As String, ByVal type As String)
        ' Splits a multi-line address into at most four parts, Address1 to Address4; keys with no
        ' matching line stay empty strings.
        Dim result As New Specialized.NameValueCollection
        result.Add("warning", "")
        result.Add("Address1", "")
        result.Add("Address2", "")
        result.Add("Address3", "")
        result.Add("Address4", "")
        ' InStr returns 0 when vbNewLine is absent, and comparing with Nothing treats that as 0,
        ' so this branch runs only when at least one line break exists.
        If InStr(address, vbNewLine) <> Nothing Then
            Dim thisString = address
            ' linecount counts separators, so the split yields linecount + 1 pieces. For example,
            ' "A" & vbNewLine & "B" & vbNewLine & "C" has 2 separators and gives 3 pieces for
            ' Address1 to Address3.
            Dim linecount As Short = common.CharCount(thisString, vbNewLine, False)
            Dim thislist() As String = Split(thisString, vbNewLine)
            If linecount = 1 Then
                'when there is only one line, put it in address 2
                result("Address1") = thislist(0)
                result("Address2") = thislist(1)
            ElseIf linecount = 2 Then
                'when there are two lines, put last two sections in address 2 and 3
                result("Address1") = thislist(0)
                result("Address2") = thislist(1)
                result("Address3") = thislist(2)
            Else
                'when there are 3 or more lines, put last three sections in address 2 3 and 4
                result("Address1") = thislist(0)
                result("Address2") = thislist(1)
                result("Address3") = thislist(2)
                result("Address4") = thislist(3)
            End If
            ' More than 3 separators means more than four pieces; pieces after the fourth are
            ' dropped, and the warning names the address type passed in by the caller.
            If linecount > 3 Then
                result("warning") = "WARNING - Only the first 4 lines of the " & type & " Address will be Transfered" & vbNewLine
            End If
        Else
            ' Text with no line break goes entirely into Address1.
            result("Address1") = address
        End If
        Return result
    End Function

    ''' <summary>
    ''' Reformats a date string through a copy of the en-AU culture whose short date pattern depends
    ''' on forsimPRO. With the flag set, output is year-month-day; otherwise it is day-month-year,
    ''' always joined with hyphens.
    ''' </summary>
    Function formatDate(ByVal thisString As String, Optional ByVal forsimPRO As Boolean = False)
        ' Now is the fallback value that stays in place when parsing fails.
        Dim thisDate As DateTime = Now
        Dim DateInfo As New System.Globalization.CultureInfo("en-AU")
        ' The backslashes in the patterns below escape the hyphens so they are written as literal
        ' characters.
        DateInfo.DateTimeFormat.DateSeparator = "-"
        If forsimPRO Then
            DateInfo.DateTimeFormat.ShortDatePattern = "yyyy\-MM\-dd"
        Else
            DateInfo.DateTimeFormat.ShortDatePattern = "dd\-MM\-yyyy"
        End If

        ' An unparseable string leaves newValue as the current date and sets warning, so the
        ' result shows that parsing failed. An empty string gives the current date with no warning.
        Dim dateWarning As String = ""
        Try
            thisDate = DateTime.Parse(thisString, DateInfo)
        Catch e As Exception
            If thisString <> "" Then dateWarning = "WARNING - The date '" & thisString & "' could not be read" & vbNewLine
        End Try
        Dim result As New Specialized.NameValueCollection
        result.Add("warning", dateWarning)
        result.Add("oldValue", thisString)
        ' The "d" standard format uses the ShortDatePattern set above, so forsimPRO alone decides
        ' the output order.
        result.Add("newValue", thisDate.ToString("d", DateInfo.DateTimeFormat))
        Return result
    End Function

    ''' <summary>
    ''' Turns line breaks into spaces rather than deleting them, so words from adjacent lines stay
    ''' apart. CR and LF are replaced separately, so a CRLF pair becomes two spaces. VB strings have
    ''' no escapes, so "\n" and "\r" here match literal backslash text.
    ''' </summary>
    Function replace_enters(ByVal thistext As String)
        thistext = thistext.Replace(vbLf, " ")
        thistext = thistext.Replace(vbCr, " ")
        thistext = thistext.Replace("\n", " ")
        thistext = thistext.Replace("\r\n", " ")
        thistext = thistext.Replace("\r", " ")
        thistext = thistext.Replace(vbCr, " ")
        thistext = thistext.Replace(vbCrLf, " ")
        thistext = thistext.Replace(vbLf, " ")
        thistext = thistext.Replace(Environment.NewLine, " ")
        thistext = thistext.Replace(vbCrLf, " ")

        Return thistext
    End Function

    'Prevent ProgressBar1 increment on ever data item
    Function update_label(Optional ByVal update As Boolean = True, Optional ByVal count As Integer = 0)
        ' Any failure, such as CInt on non-numeric label text, is swallowed by the outer Catch so
        ' that progress display cannot interrupt the caller; the function always returns True.
        Try
            ' An empty label is treated as "0" so the CInt below has a number to convert.
            If AccountingLinkMain.lbl_data_found.Text = "" Then AccountingLinkMain.lbl_data_found.Text = "0"
            If thismod < 1 Then thismod = 1
            If thismod > 30 Then thismod = 30
            Dim numb_string As String = AccountingLinkMain.lbl_data_found.Text
            ' Cuts the text at "of" minus one character, which also drops the preceding space,
            ' leaving only the current count.
            If numb_string.IndexOf("of") > 0 Then numb_string = numb_string.Substring(0, numb_string.IndexOf("of") - 1)
            If CInt(numb_string) Mod thismod = 0 Then
                Try
                    ' ProgressBar.Value throws when data_count is outside Minimum..Maximum; the
                    ' Catch then pins the bar at Maximum instead.
                    AccountingLinkMain.ProgressBar1.Value = data_count
                Catch ex As Exception
                    AccountingLinkMain.ProgressBar1.Value = AccountingLinkMain.ProgressBar1.Maximum
                End Try
                ' DoEvents lets the form repaint during a long synchronous download, but only on
                ' every thismod-th item to keep the cost down.
                Application.DoEvents()
            End If
            If update Then
                ' A zero count writes a bare number; any other count appends " of " and
                ' datatotalcount.
                If count = 0 Then
                    data_count = data_count + 1
                    AccountingLinkMain.lbl_data_found.Text = data_count
                Else
                    data_count = data_count + 1
                    AccountingLinkMain.lbl_data_found.Text = data_count & " of " & datatotalcount
                End If
            End If
        Catch e As Exception

        End Try
        Return True
    End Function

    ''' <summary>
    ''' Sets up the form for a text search. The search note and options group are shown only when
    ''' AccountingLinkMain.V11 is set.
    ''' </summary>
    Function show_search_text(ByVal labeltext As String)
        Label32.Visible = True
        Label32.Text = "2) Enter " + labeltext + " to Search"
        txt_search.Visible = True
        dtp_date1.Visible = False
        dtp_date2.Visible = False
        Label33.Visible = False
        Label34.Visible = False
        If AccountingLinkMain.V11 Then
            lbl_searhNote.Visible = True
            gb_searchOptions.Visible = True
        Else
            lbl_searhNote.Visible = False
            gb_searchOptions.Visible = False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Sets up the form for a date-range search; the text box, search note and options group are
    ''' always hidden here.
    ''' </summary>
    Function show_search_daterange(ByVal labeltext As String)
        Label32.Visible = True
        Label32.Text = "2) Select From and to dates to Search for " + labeltext
        txt_search.Visible = False
        dtp_date1.Visible = True
        dtp_date2.Visible = True
        Label33.Visible = True
        Label34.Visible = True
        lbl_searhNote.Visible = False
        gb_searchOptions.Visible = False
        Return True
    End Function

    'Call function to download data
    Private Sub Button3_Click(sender As System.Object, e As System.EventArgs) Handles Button3.Click
        If AccountingLinkMain.debug Then common.write_debug("-----------------------------")
        If AccountingLinkMain.debug Then common.write_debug("Search Initiated")
        ' The button stays disabled for the whole run because DoEvents calls could otherwise let a
        ' second click start an overlapping search; the Finally block re-enables it even if an
        ' exception escapes.
        Button3.Enabled = False
        Try

        Dim query_search As String = txt_search.Text
        If AccountingLinkMain.debug Then common.write_debug("Searching for '" & query_search & "'")
        ' A lone "*" means match everything and is sent as an empty query.
        If query_search = "*" Then
            query_search = ""
        End If
        If query_search.Contains("#") Then
            ' Only the first "#" is removed; for example, "#123" becomes "123" and "1#2#3" becomes
            ' "12#3".
            query_search = query_search.Substring(0, query_search.IndexOf("#")) & query_search.Substring(query_search.IndexOf("#") + 1)
        End If
        ' data_count restarts at zero so that update_label counts from the beginning for this
        ' search.
        data_count = 0


        ' Error labels go back to white before each new search.
        AccountingLinkMain.lbl_clients_error.BackColor = Color.White
        AccountingLinkMain.lbl_coninv_error.BackColor = Color.White
        AccountingLinkMain.lbl_emp_error.BackColor = Color.White
        AccountingLinkMain.lbl_inv_error.BackColor = Color.White
        AccountingLinkMain.lbl_supinv_error.BackColor = Color.White
        AccountingLinkMain.lbl_sup_error.BackColor = Color.White
        AccountingLinkMain.lbl_jobs_error.BackColor = Color.White
        AccountingLinkMain.lbl_invpay_error.BackColor = Color.White
        AccountingLinkMain.lbl_inventory_error.BackColor = Color.White

        ' The pickers' display text is passed as-is, so its format follows the pickers' own
        ' settings.
        Dim dtp_from As String = dtp_date1.Text.ToString()
        Dim dtp_to As String = dtp_date2.Text.ToString()
        AccountingLinkMain.lbl_action.Text = "Downloading Information from talreVo"
        Application.DoEvents()



        ' These counters are zeroed before the download, so the loaded labels written after the
        ' Select show only values left by this run.
        datatotalcount = 0
        AccountingLinkMain.xml_client_count = 0
        AccountingLinkMain.xml_supplier_count = 0
        AccountingLinkMain.xml_employee_count = 0
        AccountingLinkMain.xml_jobs_count = 0
        AccountingLinkMain.xml_contractor_count = 0
        AccountingLinkMain.xml_invoices_count = 0
        AccountingLinkMain.xml_payments_count = 0
        AccountingLinkMain.xml_supinv_count = 0
        AccountingLinkMain.xml_coninv_count = 0
        AccountingLinkMain.xml_journal_count = 0

        Dim file_selection As String
        ' With nothing selected, the first item in the list is used as the search type.
        If cb_search.SelectedIndex = -1 Then
            file_selection = cb_search.Items.Item(0)
        Else
            file_selection = cb_search.Items.Item(cb_search.SelectedIndex)
        End If
        Dim id_count As Integer = 0

        'Get Advanced search options
        For Each thisOption As Control In viewDataTabOptions.Controls
            ' Restores advanced options on viewDataTabOptions from the ini "NUD" section; an empty
            ' stored value leaves the control's current value unchanged. CheckBoxes are read from
            ' the same section in the next loop.
            If TypeOf thisOption Is NumericUpDown Then
                Dim nUD As NumericUpDown = DirectCast(thisOption, NumericUpDown)
                Dim thisValue = common.iniLoad("NUD", nUD.Name)
                If thisValue <> "" Then nUD.Value = CDec(thisValue)
            End If
        Next
        For Each thisOption As Control In viewDataTabOptions.Controls
            If TypeOf thisOption Is CheckBox Then
                Dim nUD As CheckBox = DirectCast(thisOption, CheckBox)
                Dim thisValue = common.iniLoad("NUD", nUD.Name)
                If thisValue <> "" Then nUD.Checked = CBool(thisValue)
            End If
        Next

        Dim searchRangeTo As Boolean = False
        ' "|" in the query sets the range-to flag and "-" sets the range-from flag; the query
        ' itself still contains these characters when it is passed on. Only the Invoice, Payment,
        ' Job and Inventory Journal "by Number" cases forward the two flags.
        If query_search.Contains("|") Then
            searchRangeTo = True
        End If
        Dim searchRangeFrom As Boolean = False
        If query_search.Contains("-") Then
            searchRangeFrom = True
        End If
        If AccountingLinkMain.debug Then common.write_debug("Search Type: " & file_selection)

        ' Text and name searches pass the query with the first flag True; date-range searches pass
        ' an empty query with the picker texts and the second flag True. The CInt of the returned
        ' value becomes the progress maximum. Supplier Credit searches are processed under the
        ' "Supplier Invoices" name into xml_supinv. A selection that matches no case leaves
        ' id_count at 0, so posting stays disabled.
        Select Case file_selection
            Case "Client by Name"
                id_count = CInt(common.get_xml_from_talreVo("Clients", query_search, True, False, "", "", False, False, False, False, False, False))
                AccountingLinkMain.ProgressBar1.Maximum = id_count
                If Not AccountingLinkMain.V11 Then
                    common.process_xml("Clients", AccountingLinkMain.xml_client, True, False, False)
                End If
            Case "Employee by Name"
                id_count = CInt(common.get_xml_from_talreVo("Employees", query_search, True, False, "", "", False, False, False, False, False, False))
                AccountingLinkMain.ProgressBar1.Maximum = id_count
                If Not AccountingLinkMain.V11 Then
                    common.process_xml("Employees", AccountingLinkMain.xml_employee, True, False, False)
                End If
            Case "Supplier by Name"
                id_count = CInt(common.get_xml_from_talreVo("Suppliers", query_search, True, False, "", "", False, False, False, False, False, False))
                AccountingLinkMain.ProgressBar1.Maximum = id_count
                If Not AccountingLinkMain.V11 Then
                    common.process_xml("Suppliers", AccountingLinkMain.xml_supplier, True, False, False)
                End If
            Case "Contractor by Name"
                id_count = CInt(common.get_xml_from_talreVo("Contractors", query_search, True, False, "", "", False, False, False, False, False, False))
                AccountingLinkMain.ProgressBar1.Maximum = id_count
                If Not AccountingLinkMain.V11 Then
                    common.process_xml("Contractors", AccountingLinkMain.xml_contractor, True, False, False)
                End If
            Case "Invoice by Number"
                id_count = CInt(common.get_xml_from_talreVo("Invoices", query_search, True, False, "", "", False, False, False, False, searchRangeTo, searchRangeFrom))
                AccountingLinkMain.ProgressBar1.Maximum = id_count
                If Not AccountingLinkMain.V11 Then
                    common.process_xml("Invoices", AccountingLinkMain.xml_invoices, True, False, False)
                End If
            Case "Invoice by Date Range"
                id_count = CInt(common.get_xml_from_talreVo("Invoices", "", False, True, dtp_from, dtp_to, False, False, False, False, False, False))
                AccountingLinkMain.ProgressBar1.Maximum = id_count
                If Not AccountingLinkMain.V11 Then
                    common.process_xml("Invoices", AccountingLinkMain.xml_invoices, False, True, False)
                End If
            Case "Payment by Number"
                id_count = CInt(common.get_xml_from_talreVo("Payments", query_search, True, False, "", "", False, False, False, False, searchRangeTo, searchRangeFrom))
                AccountingLinkMain.ProgressBar1.Maximum = id_count
                If Not AccountingLinkMain.V11 Then
                    common.process_xml("Payments", AccountingLinkMain.xml_payments, True, False, False)
                End If
            Case "Payment by Date Range"
                id_count = CInt(common.get_xml_from_talreVo("Payments", "", False, True, dtp_from, dtp_to, False, False, False, False, False, False))
                AccountingLinkMain.ProgressBar1.Maximum = id_count
                If Not AccountingLinkMain.V11 Then
                    common.process_xml("Payments", AccountingLinkMain.xml_payments, False, True, False)
                End If
            Case "Supplier Invoice by Number"
                id_count = CInt(common.get_xml_from_talreVo("Supplier Invoices", query_search, True, False, "", "", False, False, False, False, False, False))
                AccountingLinkMain.ProgressBar1.Maximum = id_count
                If Not AccountingLinkMain.V11 Then
                    common.process_xml("Supplier Invoices", AccountingLinkMain.xml_supinv, True, False, False)
                End If
            Case "Supplier Invoice by Date Range"
                id_count = CInt(common.get_xml_from_talreVo("Supplier Invoices", "", False, True, dtp_from, dtp_to, False, False, False, False, False, False))
                AccountingLinkMain.ProgressBar1.Maximum = id_count
                If Not AccountingLinkMain.V11 Then
                    common.process_xml("Supplier Invoices", AccountingLinkMain.xml_supinv, False, True, False)
                End If
            Case "Supplier Credit by Number"
                id_count = CInt(common.get_xml_from_talreVo("Supplier Credits", query_search, True, False, "", "", False, False, False, False, False, False))
                AccountingLinkMain.ProgressBar1.Maximum = id_count
                If Not AccountingLinkMain.V11 Then
                    common.process_xml("Supplier Invoices", AccountingLinkMain.xml_supinv, True, False, False)
                End If
            Case "Supplier Credit by Date Range"
                id_count = CInt(common.get_xml_from_talreVo("Supplier Credits", "", False, True, dtp_from, dtp_to, False, False, False, False, False, False))
                AccountingLinkMain.ProgressBar1.Maximum = id_count
                If Not AccountingLinkMain.V11 Then
                    common.process_xml("Supplier Invoices", AccountingLinkMain.xml_supinv, False, True, False)
                End If
            Case "Job Number"
                id_count = CInt(common.get_xml_from_talreVo("Jobs", query_search, True, False, "", "", False, False, False, False, searchRangeTo, searchRangeFrom))
                AccountingLinkMain.ProgressBar1.Maximum = id_count
                If Not AccountingLinkMain.V11 Then
                    common.process_xml("Jobs", AccountingLinkMain.xml_jobs, True, False, False)
                End If
            Case "Job by Date Range"
                id_count = CInt(common.get_xml_from_talreVo("Jobs", "", False, True, dtp_from, dtp_to, False, False, False, False, False, False))
                AccountingLinkMain.ProgressBar1.Maximum = id_count
                If Not AccountingLinkMain.V11 Then
                    common.process_xml("Jobs", AccountingLinkMain.xml_jobs, False, True, False)
                End If
            Case "Contractor Invoice (Receipt) by Number"
                id_count = CInt(common.get_xml_from_talreVo("Contractor Invoices", query_search, True, False, "", "", False, False, False, False, False, False))
                AccountingLinkMain.ProgressBar1.Maximum = id_count
                If Not AccountingLinkMain.V11 Then
                    common.process_xml("Contractor Invoices", AccountingLinkMain.xml_coninv, True, False, False)
                End If
            Case "Contractor Invoice (Receipt) by Date Range"
                id_count = CInt(common.get_xml_from_talreVo("Contractor Invoices", "", False, True, dtp_from, dtp_to, False, False, False, False, False, False))
                AccountingLinkMain.ProgressBar1.Maximum = id_count
                If Not AccountingLinkMain.V11 Then
                    common.process_xml("Contractor Invoices", AccountingLinkMain.xml_coninv, False, True, False)
                End If
            Case "Inventory Journal by Number"
                id_count = CInt(common.get_xml_from_talreVo("Inventory Journals", query_search, True, False, "", "", False, False, False, False, searchRangeTo, searchRangeFrom))
                AccountingLinkMain.ProgressBar1.Maximum = id_count
                If Not AccountingLinkMain.V11 Then
                    common.process_xml("Inventory Journals", AccountingLinkMain.xml_journal, True, False, False)
                End If
            Case "Inventory Journal by Date Range"
                id_count = CInt(common.get_xml_from_talreVo("Inventory Journals", "", False, True, dtp_from, dtp_to, False, False, False, False, False, False))
                AccountingLinkMain.ProgressBar1.Maximum = id_count
                If Not AccountingLinkMain.V11 Then
                    common.process_xml("Inventory Journals", AccountingLinkMain.xml_journal, False, True, False)
                End If
        End Select
        AccountingLinkMain.count_datagrid(True)
        ' Posting is enabled only when the download reported at least one record.
        If id_count > 0 Then
            AccountingLinkMain.btn_post_data.Enabled = True
        Else
            AccountingLinkMain.btn_post_data.Enabled = False
        End If

        'Update the load data label
        Dim dview_count As Integer = AccountingLinkMain.dgv_view_data.Rows.Count
        ' Each loaded label shows the matching xml_*_count value left by the download and
        ' processing above.
        AccountingLinkMain.lbl_clients_loaded.Text = AccountingLinkMain.xml_client_count
        AccountingLinkMain.lbl_sup_loaded.Text = AccountingLinkMain.xml_supplier_count
        AccountingLinkMain.lbl_emp_loaded.Text = AccountingLinkMain.xml_employee_count
        AccountingLinkMain.lbl_inv_loaded.Text = AccountingLinkMain.xml_invoices_count
        AccountingLinkMain.lbl_invpay_loaded.Text = AccountingLinkMain.xml_payments_count
        AccountingLinkMain.lbl_supinv_loaded.Text = AccountingLinkMain.xml_supinv_count
        AccountingLinkMain.lbl_coninv_loaded.Text = AccountingLinkMain.xml_coninv_count
        AccountingLinkMain.lbl_job_loaded.Text = AccountingLinkMain.xml_jobs_count
        AccountingLinkMain.lbl_inventory_loaded.Text = AccountingLinkMain.xml_journal_count

        ' datatotalcount is left at 1 when a search completes normally; an exception skips this
        ' line, because the Finally block only re-enables the button.
        datatotalcount = 1
        Finally
            Button3.Enabled = True
        End Try
    End Sub

End Class
