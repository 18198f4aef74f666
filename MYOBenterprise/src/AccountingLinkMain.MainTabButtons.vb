Option Strict Off
Imports MYOBenterprise.SMExtend
Imports VB = Microsoft.VisualBasic
Imports System.Xml
Imports IniParser
Imports System.IO
Imports System.Threading
Imports System.Net.Security
Imports System.Security.Cryptography.X509Certificates
Imports System.Net
Imports Newtonsoft
Partial Public Class AccountingLinkMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True only after an alert message has been shown. Every other outcome returns False,
    ''' including a network or parse failure, which is logged instead of shown. With no As clause
    ''' the result is typed Object.
    ''' </summary>
    Function showAlertBox()
        Dim AlertMessage As String = ""
        Try

            ' The callback is assigned to the process-wide ServicePointManager, so it also governs
            ' every later HTTPS request the application makes, not only this one.
            ServicePointManager.ServerCertificateValidationCallback = New System.Net.Security.RemoteCertificateValidationCallback(AddressOf ValidateCertificate)

            Dim ms As New IO.MemoryStream

            ' XmlWriter.Create on a stream writes UTF-8 with a byte order mark by default. The
            ' request body is built in memory and then turned into a string below.
            Dim xmlw As XmlWriter = XmlWriter.Create(ms)
            ' The body has the shape Tasks > GetAlertMessage > Type, LargeRevision, SmallRevision,
            ' carrying the link type and the version copied from the splash screen.
            xmlw.WriteStartElement("Tasks")
            xmlw.WriteStartElement("GetAlertMessage")

            xmlw.WriteElementString("Type", accountingLinkType)
            xmlw.WriteElementString("LargeRevision", LargeRevision)
            xmlw.WriteElementString("SmallRevision", SmallRevision)
            xmlw.WriteEndElement()
            xmlw.WriteEndElement()
            xmlw.Close()

            Dim XMLString As String = ""

            ' ASCII decoding turns each of the three non-ASCII byte order mark bytes into a "?",
            ' which is why "???" is stripped from the string two lines below.
            XMLString = System.Text.Encoding.ASCII.GetString(ms.ToArray())

            Dim url As String = "https://updates.example/update/accountsUpdatev11.php"
            XMLString = XMLString.Replace("???", "")

            Dim request As HttpWebRequest
            request = WebRequest.Create(url)

            Dim post As String = XMLString
            Dim PostByteArray() As Byte = System.Text.Encoding.ASCII.GetBytes(post)

            ' The timeout is in milliseconds, so 110000 allows 110 seconds for the request.
            ' Because this runs from the form's Load event, the form is not yet usable while it
            ' waits.
            request.Timeout = 110000
            ' The proxy comes from the proxy text boxes, which are filled from the INI file during
            ' Load before this method is called.
            If cb_proxy.Checked Then
                Dim myProxy As WebProxy
                ' The port text goes through CInt, so a non-numeric value throws and ends in the
                ' catch block. With no port, the WebProxy overload that takes a bypass-on-local
                ' flag is used instead.
                If txt_proxyport.Text <> "" Then
                    myProxy = New WebProxy(txt_proxy.Text, CInt(txt_proxyport.Text))
                Else
                    myProxy = New WebProxy(txt_proxy.Text, True)
                End If
                ' Credentials are attached only when both a user name and a password are present.
                ' Either one alone is ignored.
                If txt_proxyUN.Text <> "" And txt_proxyPass.Text <> "" Then

                    myProxy.Credentials = New NetworkCredential(txt_proxyUN.Text, txt_proxyPass.Text)
                End If
                request.Proxy = myProxy
            End If

            request.Method = "POST"

            request.ContentType = "text/xml"

            ' Each ASCII character becomes exactly one byte, so the string length equals
            ' PostByteArray.Length, which is the count actually written.
            request.ContentLength = post.Length

            Dim requestStream As Stream = request.GetRequestStream()
            requestStream.Write(PostByteArray, 0, PostByteArray.Length)
            requestStream.Close()

            Dim response As WebResponse = request.GetResponse()

            Dim responseStream As StreamReader = New StreamReader((response.GetResponseStream), System.Text.Encoding.ASCII)

            Dim response_string As String = responseStream.ReadToEnd()
            responseStream.Close()
            response.Close()
            ' Anything before the first "<" is discarded so that LoadXml sees a document starting
            ' at markup. If the reply has no "<", IndexOf returns -1 and Substring throws, and the
            ' failure is logged as a communication error.
            response_string = response_string.Substring(response_string.IndexOf("<"))

            ' Interpret the returned XML data from the Web server

            Dim xmldoc As XmlDocument = New XmlDocument()
            xmldoc.LoadXml(response_string)

            Dim xmlnode As XmlNodeList
            ' A value is read only from an AlertMessage element that sits directly inside another
            ' AlertMessage element. When several are found, the last non-empty match overwrites
            ' the earlier ones.
            xmlnode = xmldoc.GetElementsByTagName("AlertMessage")
            Dim i As Integer = 0

            For i = 0 To xmlnode.Count - 1
                If Not xmlnode(i).SelectSingleNode("./AlertMessage") Is Nothing Then
                    AlertMessage = xmlnode(i).SelectSingleNode("./AlertMessage").InnerText
                End If
            Next

            ' An empty or missing message produces no dialog and no log entry.
            If AlertMessage <> "" Then
                Me.Activate()
                Me.BringToFront()
                ' The alert appears in a modal, top-most, read-only text box, so Load does not
                ' finish until the user closes it.
                Dim t As New Form1
                t.StartPosition = FormStartPosition.CenterParent
                t.FormBorderStyle = FormBorderStyle.FixedDialog
                t.Location = New System.Drawing.Point(0, 0)
                t.TextBox1.Text = AlertMessage
                t.TextBox1.ReadOnly = True
                t.TopMost = True
                t.ShowDialog()

                Return True
            End If

        Catch ex As Exception

            ' txttoadd is a shared form field, so this text stays in it after the method returns.
            txttoadd = "Error communicating with updates.example : " & vbNewLine & ex.Message & vbNewLine & "Make sure you are connected to the Internet."

            common.writeLogToTalreVo("", "Error", txttoadd, 0, "")
        End Try
        Return False
    End Function

    ''' <summary>
    ''' This runs only when the settings file does not exist. It fills the empty parsedData with
    ''' every section and key that Load and the settings code read, then writes the result to disk.
    ''' Load then reloads the same file.
    ''' </summary>
    Sub buildBlankIniFile()
        parsedData.Sections.AddSection("PROXY")
        ' All values are stored as text. Load compares PROXY ON with "true", VERSION LOCKDOWN with
        ' "true" and DEBUG ON with "1", so these defaults leave the proxy, the lock-down and debug
        ' output switched off.
        parsedData("PROXY").AddKey("ON", "false")
        parsedData("PROXY").AddKey("SERVER", "")
        parsedData("PROXY").AddKey("PORT", "")
        parsedData("PROXY").AddKey("UN", "")
        parsedData("PROXY").AddKey("PASS", "")

        parsedData.Sections.AddSection("VERSION")
        ' The current version is recorded as large.small, for example "10.5" when LargeRevision is
        ' "10" and SmallRevision is "5".
        parsedData("VERSION").AddKey("LINK", LargeRevision & "." & SmallRevision)
        parsedData("VERSION").AddKey("TYPE", "0")
        parsedData("VERSION").AddKey("RUNONCE", "true")
        parsedData("VERSION").AddKey("LOCKDOWN", "false")
        parsedData("VERSION").AddKey("cb_64bit_country", "false")
        parsedData("VERSION").AddKey("ODBCForce", "")
        parsedData("VERSION").AddKey("UseODBCForce", "false")
        parsedData.Sections.AddSection("MYOB")
        parsedData("MYOB").AddKey("MYOB_UN", "")
        parsedData("MYOB").AddKey("MYOB_PASS", "")
        parsedData("MYOB").AddKey("MYOB_DATAFILE", "")
        parsedData("MYOB").AddKey("MYOB_EXE", "")
        parsedData("MYOB").AddKey("MYOB_COMPANY_NAME")
        parsedData.Sections.AddSection("LOGIN")
        parsedData("LOGIN").AddKey("HOSTID", "0")
        parsedData.Sections.AddSection("LINK")
        ' The default selected company is "0", the same value Load assigns when it imports the
        ' legacy INI file.
        parsedData("LINK").AddKey("SELECTED_COMPANY", "0")
        parsedData("LINK").AddKey("cb_clients", "true")
        parsedData("LINK").AddKey("cb_suppliers", "true")
        parsedData("LINK").AddKey("cb_employees", "false")
        parsedData("LINK").AddKey("cb_contractors", "false")
        parsedData("LINK").AddKey("cb_invoices", "true")
        parsedData("LINK").AddKey("cb_payments", "true")
        parsedData("LINK").AddKey("cb_sup_inv", "false")
        parsedData("LINK").AddKey("cb_con_inv", "false")
        parsedData("LINK").AddKey("cb_jobs", "false")
        parsedData("LINK").AddKey("cb_multiple_currencies", "false")
        parsedData("LINK").AddKey("cb_inventory", "false")
        parsedData("LINK").AddKey("cb_tracking", "false")
        parsedData("LINK").AddKey("cb_cat_tracking", "false")
        parsedData("LINK").AddKey("cb_individual", "false")
        parsedData("LINK").AddKey("cb_flagondup", "false")
        parsedData("LINK").AddKey("cb_load_dependents", "false")
        parsedData("LINK").AddKey("cb_manualPayments", "false")
        parsedData("LINK").AddKey("cb_allow_2011", "false")
        parsedData("LINK").AddKey("cb_skipblanks", "true")
        parsedData("LINK").AddKey("tb_financeChargeCategory", "")
        ' These are the default tax codes for tax-inclusive and tax-free sales and purchases.
        parsedData("LINK").AddKey("tb_taxInc", "GST")
        parsedData("LINK").AddKey("tb_taxFree", "FRE")
        parsedData("LINK").AddKey("tb_taxIncPurchase", "NCG")
        parsedData("LINK").AddKey("tb_taxFreePurchase", "NCF")
        parsedData("LINK").AddKey("cb_invoice_salesperson", "false")

        parsedData.Sections.AddSection("NUD")
        ' Each cb_ key here is paired with a nud_ key giving a position number from 1 to 5. The
        ' supplier invoice fields are numbered 1 to 4 in the order they are listed, with totalEx
        ' last at 5.
        parsedData("NUD").AddKey("cb_invoice_clientName", "True")
        parsedData("NUD").AddKey("cb_invoice_totalInc", "True")
        parsedData("NUD").AddKey("nud_invoice_clientName", "1")
        parsedData("NUD").AddKey("nud_invoice_totalInc", "2")
        parsedData("NUD").AddKey("cb_supinvoice_clientName", "True")
        parsedData("NUD").AddKey("cb_supinvoice_supplierNumber", "True")
        parsedData("NUD").AddKey("cb_supinvoice_PONumber", "True")
        parsedData("NUD").AddKey("cb_supinvoice_totalInc", "True")
        parsedData("NUD").AddKey("nud_supinvoice_clientName", "1")
        parsedData("NUD").AddKey("nud_supinvoice_supplierNumber", "2")
        parsedData("NUD").AddKey("nud_supinvoice_PONumber", "3")
        parsedData("NUD").AddKey("nud_supinvoice_totalInc", "4")
        parsedData("NUD").AddKey("nud_supinvoice_totalEx", "5")

        parsedData.Sections.AddSection("DEBUG")
        parsedData("DEBUG").AddKey("ON", "0")

        parser.SaveFile(settingsPath & "\" & settingsFileName, parsedData)
    End Sub

    ''' <summary>
    ''' This resets the grid, the search form's counters, every loaded and error label and all XML
    ''' counts, then disables Post. It returns the text "done".
    ''' </summary>
    Function clear_grid()
        dgv_view_data.Rows.Clear()
        Search_Data.data_count = 0
        Search_Data.update_label(True, 0)
        ' DoEvents lets the search form's label repaint before the remaining resets run.
        Application.DoEvents()
        Search_Data.datatotalcount = 0

        ' With Option Strict Off, the integer 0 is converted to the text "0" for each label.
        lbl_clients_loaded.Text = 0
        lbl_sup_loaded.Text = 0
        lbl_emp_loaded.Text = 0
        lbl_inv_loaded.Text = 0
        lbl_invpay_loaded.Text = 0
        lbl_supinv_loaded.Text = 0
        lbl_coninv_loaded.Text = 0
        lbl_job_loaded.Text = 0
        lbl_inventory_loaded.Text = 0

        lbl_clients_error.Text = 0
        lbl_sup_error.Text = 0
        lbl_emp_error.Text = 0
        lbl_inv_error.Text = 0
        lbl_invpay_error.Text = 0
        lbl_supinv_error.Text = 0
        lbl_coninv_error.Text = 0
        lbl_jobs_error.Text = 0
        lbl_inventory_error.Text = 0

        ' Error labels go back to white, undoing any highlight set after a failed load.
        lbl_clients_error.BackColor = Color.White
        lbl_sup_error.BackColor = Color.White
        lbl_emp_error.BackColor = Color.White
        lbl_inv_error.BackColor = Color.White
        lbl_invpay_error.BackColor = Color.White
        lbl_supinv_error.BackColor = Color.White
        lbl_coninv_error.BackColor = Color.White
        lbl_jobs_error.BackColor = Color.White
        lbl_inventory_error.BackColor = Color.White

        xml_client_count = 0
        xml_supplier_count = 0
        xml_employee_count = 0
        xml_jobs_count = 0
        xml_contractor_count = 0
        xml_invoices_count = 0
        xml_payments_count = 0
        xml_supinv_count = 0
        xml_coninv_count = 0
        xml_journal_count = 0

        ' count_datagrid is called after the counts are zeroed, so the recount starts from the
        ' emptied grid.
        count_datagrid(True)

        btn_post_data.Enabled = False

        Return "done"

    End Function

    ''' <summary>
    ''' This ticks the column 2 box on every row whose column 3 value is "True", then recounts and
    ''' shows "selected of available" for each record type. The per-row Try means a row that fails
    ''' the comparison is skipped rather than stopping the loop.
    ''' </summary>
    Private Sub Choose_Selected(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button15.Click
        For i = 0 To dgv_view_data.Rows.Count - 1
            Try
                If dgv_view_data.Item(3, i).Value = "True" Then
                    dgv_view_data.Item(2, i).Value = "True"
                End If
            Catch ex As Exception

            End Try
        Next
        count_datagrid(True)
        lbl_clients_loaded.Text = client_count & " of " & U_client_count
        lbl_sup_loaded.Text = supplier_count & " of " & U_supplier_count
        lbl_emp_loaded.Text = employee_count & " of " & U_employee_count
        lbl_inv_loaded.Text = invoice_count & " of " & U_invoice_count
        lbl_invpay_loaded.Text = payment_count & " of " & display_payment_count
        Label17.Text = credit_count & " of " & U_credit_count
        lbl_supinv_loaded.Text = supplierInv_count & " of " & U_supplierInv_count
        lbl_job_loaded.Text = job_count & " of " & U_job_count
        lbl_coninv_loaded.Text = contractorInv_count & " of " & U_contractorInv_count
        ' Inventory has no separate selected count, so both sides of this label show
        ' U_inventory_count.
        lbl_inventory_loaded.Text = U_inventory_count & " of " & U_inventory_count

        ' Post checks Data_Exists for "No", so setting it to "Yes" here is what allows a post to
        ' go ahead.
        Data_Exists = "Yes"

        DataTab.SelectedIndex = 0

        tabMain.Show()

        tabMain.Select()

        tabMain.Focus()

    End Sub

    ''' <summary>
    ''' Posting goes one record type at a time in a fixed order: clients, suppliers, employees,
    ''' jobs, invoices, payments, supplier invoices, contractor invoices, then inventory journals.
    ''' Each step is skipped when its count is zero.
    ''' </summary>
    Private Sub Post(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_post_data.Click

        ' stopme is cleared at the start of each run. Every step checks it again before starting,
        ' so pressing Stop lets the current type finish but prevents the following types from
        ' posting.
        stopme = False
        btn_stop.Enabled = True
        btn_stop.Visible = True

        If Data_Exists = "No" Then
            MessageBox.Show("To load data either:" & vbCrLf & " - Use the 'load' button" & vbCrLf & " - or use the 'Search' button to search for data to post", "There is no Data to Post", MessageBoxButtons.OK, MessageBoxIcon.Warning)

        Else
            common.disable_buttons()

            ' With V11, the rows are sorted ascending on column 15 before any posting, so the
            ' order in which records are posted follows that column.
            If V11 Then
                dgv_view_data.Sort(dgv_view_data.Columns.Item(15), System.ComponentModel.ListSortDirection.Ascending)
            End If

            ' The condition uses And, not AndAlso, so both parts are always evaluated. Both are
            ' plain field reads, so this has no side effects.
            If client_count > 0 And stopme = False Then
                post_clients()
                lbl_clients_loaded.Text = "Done"
            End If

            If supplier_count > 0 And stopme = False Then
                post_suppliers()
                lbl_sup_loaded.Text = "Done"
            End If
            If employee_count > 0 And stopme = False Then
                post_employees()
                lbl_emp_loaded.Text = "Done"
            End If
            If job_count > 0 And stopme = False Then
                post_jobs()
                lbl_job_loaded.Text = "Done"

            End If

            If invoice_count > 0 And stopme = False Then

                post_invoices()
                lbl_inv_loaded.Text = "Done"

            End If

            If payment_count > 0 And stopme = False Then
                multi_post_payments()
                lbl_invpay_loaded.Text = "Done"

            End If
            If supplierInv_count > 0 And stopme = False Then
                post_supplierInv()
                lbl_supinv_loaded.Text = "Done"

            End If

            If contractorInv_count > 0 And stopme = False Then
                post_contractorInv()
                lbl_coninv_loaded.Text = "Done"

            End If
            ' Inventory journals are gated by the checkbox rather than by a count, so this step
            ' runs whenever the option is ticked and no stop was requested.
            If cb_inventory.Checked Then
                If stopme = False Then
                    post_inventory_journals()

                    lbl_inventory_loaded.Text = "Done"

                End If
            End If

            ' After posting, buttons are re-enabled, the history tab is shown and the history text
            ' is scrolled to its end so that the latest log lines are visible.
            common.enable_buttons()
            btn_stop.Visible = False

            tabSetup.Focus()
            DataTab.SelectedIndex = 2
            txt_history.SelectionStart = txt_history.TextLength
            txt_history.ScrollToCaret()


        End If


    End Sub

    Private Sub Search_Data_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' "Multiples" means no single talreVo company has been chosen, and the search form is not
        ' opened in that case.
        If company_ID = "Multiples" Then
            MsgBox("You must choose a talreVo company on the main page first.")
            common.enable_buttons()
        Else
            dgv_view_data.Rows.Clear()
            Search_Data.Show()
        End If

    End Sub

    Private Sub test_connection(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_test_connection.Click

        common.disable_buttons()

        ' The company ID is refreshed, and talrevo_changed is cleared, only when the talreVo test
        ' passes. The MYOB test below runs either way.
        If common.test_talrevo() Then
            talrevo_changed = False
            company_ID = common.get_company_id()

        End If

        test_myob()

        Application.DoEvents()
        common.enable_buttons()

    End Sub

    Private Sub Whereis_myofile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button11.Click
        ' Opening a .myox file is allowed only when cb_allow_2011 is ticked. The path is copied to
        ' the text box by the FileOk handler, not here.
        With OpenFileDialog2
            .InitialDirectory = "C:\"
            If cb_allow_2011.Checked = True Then
                .Filter = "MYOB Company Files (*.myo)|*.myo|MYOB 2011/2012 Company Files (*.myox)|*.myox"
            Else
                .Filter = "MYOB Company Files (*.myo)|*.myo"
            End If

            .ShowDialog()
        End With
    End Sub

    Private Sub OpenFileDialog2_FileOk(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles OpenFileDialog2.FileOk
        ' Despite its name, this variable holds the full path of the chosen file, not its folder.
        Dim folder As String = OpenFileDialog2.FileName
        txt_location_of_data_file.Text = folder
    End Sub

    Private Sub Whereis_exefile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button12.Click
        OpenFileDialog3.InitialDirectory = "C:\"
        ' Setting FileName to "*.exe" places that pattern in the dialog's file name box, so the
        ' listing shows executables.
        OpenFileDialog3.FileName = "*.exe"
        OpenFileDialog3.ShowDialog()

    End Sub

    Private Sub OpenFileDialog3_FileOk(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles OpenFileDialog3.FileOk
        Dim folder As String = OpenFileDialog3.FileName
        txt_location_of_program_file.Text = folder.ToString
    End Sub

    Private Sub Match_ID_click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        MsgBox("Sorry - I dont work any more.  See article 57 on help.talrevo.co for more information as to why", , "I am dont work")
    End Sub

    Private Sub Main_Help_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_main_help.Click
        ' The manual's URL is opened through the shell, which shows it in the default browser.
        Process.Start(url_wiki_manual)
    End Sub

    Private Sub btn_search_data_Click(sender As Object, e As EventArgs) Handles btn_search_data.Click
        If debug Then common.write_debug("-----------------------------")
        If debug Then common.write_debug("Search Button Clicked")

        ' Before search data can be shown, a single company must be chosen. Otherwise the main
        ' buttons are re-enabled and nothing else changes.
        If company_ID = "Multiples" Then
            MsgBox("You must choose a talreVo company on the main page first.")
            btn_post_data.Enabled = True
            btn_load_data.Enabled = True
            btn_search_data.Enabled = True
            btn_exit.Enabled = True
        Else
            ' The checks on the search form are cleared, and its first search type is selected,
            ' before the form is displayed.
            uncheckallsearch()

            Dim searchSender As Object = Nothing
            Dim searchArgs As EventArgs = Nothing

            Search_Data.cb_search.SelectedIndex = 0

            dgv_view_data.Rows.Clear()
            ' Both date pickers start on today's date, so a date range search covers one day until
            ' the user changes it.
            Search_Data.dtp_date1.Value = VB.Now
            Search_Data.dtp_date2.Value = VB.Now
            ' Show is not modal, so the ID lists below are cleared while the search form is
            ' already open and before any search can fill them.
            Search_Data.Show()
            invoiceIDs.Clear()
            clientIDs.Clear()
            employeeIDs.Clear()
            supplierIDs.Clear()
            contractorIDs.Clear()
            postinvoiceIDs.Clear()
            postclientIDs.Clear()
            postemployeeIDs.Clear()
            postsupplierIDs.Clear()
            postcontractorIDs.Clear()
            If debug Then common.write_debug("Search Data screen displayed")
            If debug Then common.write_debug("-----------------------------")
        End If
    End Sub

    ''' <summary>
    ''' This handler runs whenever the select-all box changes. It sets the select cell in column 2
    ''' to match the box, but only on rows of the record type picked by the radio buttons.
    ''' </summary>
    Private Sub Select_All_Button(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox11.CheckedChanged
        Dim current_type As String = ""
        Dim other_type As String = ""

        If rb_vd_clients.Checked = True Then
            current_type = "Client"
        End If
        If rb_vd_contractor_inv.Checked = True Then
            current_type = "Contractor Invoice"
        End If
        If rb_vd_employees.Checked = True Then
            current_type = "Employee"
        End If
        If rb_vd_invoice_payment.Checked = True Then
            current_type = "Payment"
        End If
        ' Some radio buttons also cover a paired type. For example, choosing Invoices changes both
        ' Invoice and Credit rows, and choosing Suppliers changes both Supplier and Contractor
        ' rows.
        If rb_vd_invoices.Checked = True Then
            current_type = "Invoice"
            other_type = "Credit"
        End If
        If rb_vd_suppliers.Checked = True Then
            current_type = "Supplier"
            other_type = "Contractor"
        End If
        If rb_vd_supplier_invoice.Checked = True Then
            current_type = "Supplier Invoice"
            other_type = "Supplier Credit"
        End If
        If rb_vd_jobs.Checked = True Then
            current_type = "Job"
        End If

        If CheckBox11.Checked = False Then
            For i As Int16 = 0 To dgv_view_data.RowCount - 1
                ' When no radio button matches, current_type stays empty and every row with an
                ' editable select cell is changed, whatever its type.
                If current_type <> "" Then
                    ' Rows whose select cell is read-only are never changed, so rows locked
                    ' elsewhere keep their current state.
                    If dgv_view_data.Item(0, i).Value = current_type And dgv_view_data.Item(2, i).ReadOnly = False Then
                        dgv_view_data.Item(2, i).Value = "False"
                    End If
                    If other_type <> "" Then
                        If dgv_view_data.Item(0, i).Value = other_type And dgv_view_data.Item(2, i).ReadOnly = False Then
                            dgv_view_data.Item(2, i).Value = "False"
                        End If
                    End If
                Else
                    If dgv_view_data.Item(2, i).ReadOnly = False Then
                        dgv_view_data.Item(2, i).Value = "False"
                    End If
                End If
            Next
        End If

        If CheckBox11.Checked = True Then
            For i As Int16 = 0 To dgv_view_data.RowCount - 1
                If current_type <> "" Then
                    If dgv_view_data.Item(0, i).Value = current_type And dgv_view_data.Item(2, i).ReadOnly = False Then
                        dgv_view_data.Item(2, i).Value = "True"
                    End If
                    If other_type <> "" Then
                        If dgv_view_data.Item(0, i).Value = other_type And dgv_view_data.Item(2, i).ReadOnly = False Then
                            dgv_view_data.Item(2, i).Value = "True"
                        End If
                    End If
                Else
                    If dgv_view_data.Item(2, i).ReadOnly = False Then
                        dgv_view_data.Item(2, i).Value = "True"
                    End If
                End If
            Next
        End If
        dgv_view_data.Update()
        dgv_view_data.Refresh()
        ' After the grid is redrawn, it is recounted so the loaded labels match the new selection.
        count_datagrid(True)
    End Sub

    ''' <summary>
    ''' This saves the settings and then sets doClose before calling Close. If doClose were set
    ''' later, the Closing handler would save the settings a second time.
    ''' </summary>
    Private Sub BurgerCranker_Close(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_exit.Click

        save_talrevoMYOBsettings(True)
        doClose = True
        Me.Close()

    End Sub

    ''' <summary>
    ''' The search form's options are rebuilt from the record types whose checkboxes are both ticked
    ''' and enabled, in a fixed order. The search button later selects index 0, which is the first
    ''' option added here.
    ''' </summary>
    Function fill_searchbox()
        Search_Data.cb_search.Items.Clear()
        If cb_clients.Checked And cb_clients.Enabled = True Then Search_Data.cb_search.Items.Add("Client by Name")
        If cb_employees.Checked And cb_employees.Enabled = True Then Search_Data.cb_search.Items.Add("Employee by Name")
        If cb_suppliers.Checked And cb_suppliers.Enabled = True Then Search_Data.cb_search.Items.Add("Supplier by Name")
        If cb_contractors.Checked And cb_contractors.Enabled = True Then Search_Data.cb_search.Items.Add("Contractor by Name")
        If cb_invoices.Checked And cb_invoices.Enabled = True Then
            Search_Data.cb_search.Items.Add("Invoice by Number")
            Search_Data.cb_search.Items.Add("Invoice by Date Range")
        End If
        If cb_payments.Checked And cb_payments.Enabled = True Then
            Search_Data.cb_search.Items.Add("Payment by Number")
            Search_Data.cb_search.Items.Add("Payment by Date Range")
        End If
        ' One supplier invoice checkbox adds four options, covering invoices and credits, each by
        ' number and by date range.
        If cb_sup_inv.Checked And cb_sup_inv.Enabled = True Then
            Search_Data.cb_search.Items.Add("Supplier Invoice by Number")
            Search_Data.cb_search.Items.Add("Supplier Invoice by Date Range")
            Search_Data.cb_search.Items.Add("Supplier Credit by Number")
            Search_Data.cb_search.Items.Add("Supplier Credit by Date Range")
        End If
        If cb_jobs.Checked And cb_jobs.Enabled = True Then
            Search_Data.cb_search.Items.Add("Job Number")
            Search_Data.cb_search.Items.Add("Job by Date Range")
        End If
        If cb_con_inv.Checked And cb_con_inv.Enabled = True Then
            Search_Data.cb_search.Items.Add("Contractor Invoice (Receipt) by Number")
            Search_Data.cb_search.Items.Add("Contractor Invoice (Receipt) by Date Range")
        End If
        If cb_inventory.Checked And cb_inventory.Enabled = True Then
            Search_Data.cb_search.Items.Add("Inventory Journal by Number")
            Search_Data.cb_search.Items.Add("Inventory Journal by Date Range")
        End If
        Return True
    End Function


End Class
