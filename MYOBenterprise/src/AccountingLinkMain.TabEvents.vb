Imports System.Net
Imports System.Net.Security
Imports System.Security.Cryptography.X509Certificates
Imports IniParser
Imports System.Text
Imports System.Xml
Imports System.Collections.Specialized
Imports System.Xml.XPath
Imports System.IO
Imports System.Management
Imports Microsoft.Win32
Imports System.ComponentModel
Imports Newtonsoft.Json.Linq

Partial Public Class AccountingLinkMain
    Inherits System.Windows.Forms.Form

#Region "Load Data Page Events"

    ''' <summary>
    ''' Runs the whole load in a fixed order. It restores the search options, then may run a login
    ''' check against the remote service, then clears the ID lists and error labels, downloads each
    ''' checked record type, parses the downloads when V11 is False, and finally copies the per-type
    ''' counts into the labels. All of this runs on the UI thread; the DoEvents calls are what keep
    ''' the form responsive along the way.
    ''' </summary>
    Private Sub btn_load_data_Click(sender As System.Object, e As System.EventArgs) Handles btn_load_data.Click
        If debug = True Then common.write_debug("----------------------------") 'for debig
        If debug = True Then common.write_debug("Load Data Initiated")
        ' Cleared at the start so that a stop pressed during an earlier load does not clear the
        ' grid at the end of this one. The flag is only tested after all downloading and
        ' processing are done.
        stopme = False
        Call show_loading_panel()

        Call uncheckallsearch()

        'load search options from ini
        Dim SavingControlNumeric As Control
        Dim SavingControlCheckbox As Control
        ' Each NumericUpDown on the options form takes its value from the "NUD" ini section, keyed
        ' by the control's Name. An empty entry leaves the control as it is, and any non-empty
        ' entry has to convert with CDec.
        For Each SavingControlNumeric In viewDataTabOptions.Controls
            If TypeOf SavingControlNumeric Is NumericUpDown Then
                Dim u As NumericUpDown
                u = SavingControlNumeric
                Dim readfromini As Object = common.iniLoad("NUD", u.Name)
                If readfromini <> "" Then u.Value = CDec(readfromini)
            End If
        Next
        ' Checkboxes are read from the same "NUD" section and use the same name-keyed scheme, so
        ' each control name has to be unique across both kinds. CBool accepts the "True"/"False"
        ' text that a Boolean produces.
        For Each SavingControlCheckbox In viewDataTabOptions.Controls
            If TypeOf SavingControlCheckbox Is CheckBox Then
                Dim u As CheckBox
                u = SavingControlCheckbox
                Dim readfromini As Object = common.iniLoad("NUD", u.Name)
                If readfromini <> "" Then u.Checked = CBool(readfromini)
            End If
        Next

        'check for bad https
        'test https to application talreVo
        If V11 = False Then
            Try
                ' ServicePointManager holds one callback for the whole process. Setting
                ' ValidateCertificate here therefore governs every later HTTPS request the program
                ' makes, not just this check.
                ServicePointManager.ServerCertificateValidationCallback = _
                                New RemoteCertificateValidationCallback(AddressOf ValidateCertificate)
                ' Builds a Details root element. Inside it is a Login element with User, Pass and,
                ' for some setups, CompanyID, followed by a RequestCompanies element whose Search
                ' is empty. This is a company-list request used purely to test the credentials.
                Dim Mstream As New MemoryStream()
                Dim XMLWriter As XmlWriter = XmlWriter.Create(Mstream)
                XMLWriter.WriteStartElement("Details")
                XMLWriter.WriteStartElement("Login")
                XMLWriter.WriteElementString("User", talrevo_user)
                XMLWriter.WriteElementString("Pass", talrevo_pass)
                ' CompanyID is sent only when set_for is "L" or "S". For any other value, the
                ' login carries just the user and password.
                If set_for = "L" Or set_for = "S" Then
                    XMLWriter.WriteElementString("CompanyID", simprolite_ID)
                End If
                XMLWriter.WriteEndElement()
                XMLWriter.WriteStartElement("RequestCompanies")
                XMLWriter.WriteElementString("Search", "")
                XMLWriter.WriteEndElement()
                XMLWriter.WriteEndElement()
                ' Close flushes the writer's buffered output into Mstream. If the stream were
                ' handed over before this point, the request could be truncated or empty.
                XMLWriter.Close()
                Dim response As String = common.getsimPROResponse(Mstream, False, "", "", Nothing, True, False, False)
                ' Drops any text before the first "<" so that the checks below look at the XML
                ' body. If the response has no "<", IndexOf returns -1 and Substring throws; the
                ' Catch below then reports the error and ends the load.
                response = response.Substring(response.IndexOf("<"))
                ' Failure is detected only by substring matches on known server messages. A
                ' response containing neither phrase is treated as a passed check and loading
                ' continues.
                If InStr(response, "No companies returned.") <> 0 Then
                    MsgBox("No companies returned. Please call Examplesoft support.")  'could be a connection issue with talreVo as well
                    txttoadd = "No companies returned."
                    common.writeLogToTalreVo("", "Error", txttoadd, 0, "")
                    If debug = True Then common.write_debug("No companies returned. Please call Examplesoft support.") 'for debig
                    Call hide_loading_panel()
                    Exit Sub
                End If
                If InStr(response, "Account details specified are incorrect") <> 0 Then
                    MsgBox("Incorrect username/password specified." & vbNewLine & "Please go to the Setup tab and re-type your talreVo username and password, then save your settings.")  'could be a connection issue with talreVo as well
                    txttoadd = "Account details specified are incorrect"
                    common.writeLogToTalreVo("", "Error", txttoadd, 0, "")
                    If debug = True Then common.write_debug("Communications check with talreVo Failed - Incorrect username/password specified.") 'for debig
                    Call hide_loading_panel()
                    Exit Sub
                End If
            Catch ex As Exception
                MsgBox(ex.Message)
                Call hide_loading_panel()
                Exit Sub
            End Try
        End If
        ' This line is reached both after a passed check and when V11 skipped the check entirely.
        If debug = True Then common.write_debug("Communications check with talreVo Successful") 'for debig

        'disable buttons
        Call common.disable_buttons()

        ' All ID lists are emptied before any download, so entries gathered by an earlier load are
        ' not mixed with this one.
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

        ' Error labels go back to white so that highlighting from a previous run does not carry
        ' over.
        lbl_clients_error.BackColor = Color.White
        lbl_coninv_error.BackColor = Color.White
        lbl_emp_error.BackColor = Color.White
        lbl_inv_error.BackColor = Color.White
        lbl_supinv_error.BackColor = Color.White
        lbl_sup_error.BackColor = Color.White
        lbl_jobs_error.BackColor = Color.White
        lbl_invpay_error.BackColor = Color.White
        lbl_inventory_error.BackColor = Color.White

        'check if company been completed on main by
        If company_ID = "Multiples" Then
            MsgBox("You must choose a talreVo company on the main page first.")
            txttoadd = "Warning: You must choose a talreVo company on the main page first."
            common.writeLogToTalreVo("", "Warning", txttoadd, 2, "")
            btn_post_data.Enabled = True
            btn_load_data.Enabled = True
            btn_search_data.Enabled = True
            btn_exit.Enabled = True
            panel_please_wait.Visible = False
            Label12.Visible = False : Label13.Visible = False
            Exit Sub
        End If

        ' DoEvents lets the form repaint and handle pending clicks between long synchronous steps.
        ' It is also the only way a click on the stop button can set stopme while this handler is
        ' still running.
        Application.DoEvents()

        '#################################################################################################################

        Call clear_grid()
        lbl_action.Text = "Downloading Information from talreVo"
        Application.DoEvents()
        If debug = True Then common.write_debug("Getting Information from talreVo") 'for debug

        ' Get the info from talreVo 
        If cb_clients.Checked Then
            If debug = True Then common.write_debug("  Clients") 'for debug
            common.get_xml_from_talreVo("Clients", "export", False, False, "", "", False, False, False, False, False, False)
        End If
        If cb_suppliers.Checked Then
            If debug = True Then common.write_debug("  Suppliers") 'for debug
            common.get_xml_from_talreVo("Suppliers", "export", False, False, "", "", False, False, False, False, False, False)
        End If
        If cb_contractors.Checked Then
            If debug = True Then common.write_debug("  Contractors") 'for debug
            common.get_xml_from_talreVo("Contractors", "export", False, False, "", "", False, False, False, False, False, False)
        End If
        If cb_employees.Checked Then
            If debug = True Then common.write_debug("  Employees") 'for debug
            common.get_xml_from_talreVo("Employees", "export", False, False, "", "", False, False, False, False, False, False)
        End If
        If cb_jobs.Checked Then
            If debug = True Then common.write_debug("  Jobs") 'for debug
            common.get_xml_from_talreVo("Jobs", "export", False, False, "", "", False, False, False, False, False, False)
        End If
        If cb_invoices.Checked Then
            If debug = True Then common.write_debug("  Invoices") 'for debug
            common.get_xml_from_talreVo("Invoices", "export", False, False, "", "", False, False, False, False, False, False)
        End If
        If cb_payments.Checked Then
            If debug = True Then common.write_debug("  Payments") 'for debug
            common.get_xml_from_talreVo("Payments", "export", False, False, "", "", False, False, False, False, False, False)
        End If
        If cb_sup_inv.Checked Then
            If debug = True Then common.write_debug("  Supplier Invoices") 'for debug
            common.get_xml_from_talreVo("Supplier Invoices", "export", False, False, "", "", False, False, False, False, False, False)
        End If
        If cb_con_inv.Checked Then
            If debug = True Then common.write_debug("  Contractor Invoices") 'for debug
            common.get_xml_from_talreVo("Contractor Invoices", "export", False, False, "", "", False, False, False, False, False, False)
        End If
        If cb_inventory.Checked Then
            If debug = True Then common.write_debug("  Inventory Journals") 'for debug
            common.get_xml_from_talreVo("Inventory Journals", "export", False, False, "", "", False, False, False, False, False, False)
        End If

        ' Search_Data.datatotalcount is read only after every download has run. It sets both the
        ' logged total and the progress bar maximum, and it is set back to zero once processing
        ' ends so the next load does not add onto it.
        txttoadd = "Total of " & Search_Data.datatotalcount & " records found"
        common.writeLogToTalreVo("", "Info", txttoadd, 9, "")
        ProgressBar1.Maximum = Search_Data.datatotalcount
        lbl_data_found.Visible = True

        '#################################################################################################################

        If V11 = False Then
            If cb_clients.Checked And xml_client <> "" Then
                lbl_action.Text = "Processing Clients"
                Application.DoEvents()
                common.process_xml("Clients", xml_client, False, False, False)
            End If
            If cb_suppliers.Checked And xml_supplier <> "" Then
                lbl_action.Text = "Processing Suppliers"
                Application.DoEvents()
                common.process_xml("Suppliers", xml_supplier, False, False, False)
            End If
            If cb_contractors.Checked And xml_contractor <> "" Then
                lbl_action.Text = "Processing Contractors"
                Application.DoEvents()
                common.process_xml("Contractors", xml_contractor, False, False, False)
            End If
            If cb_employees.Checked And xml_employee <> "" Then
                lbl_action.Text = "Processing Employees"
                Application.DoEvents()
                common.process_xml("Employees", xml_employee, False, False, False)
            End If
            If cb_jobs.Checked And xml_jobs <> "" Then
                lbl_action.Text = "Processing Jobs"
                Application.DoEvents()
                common.process_xml("Jobs", xml_jobs, False, False, False)
            End If
            If cb_invoices.Checked And xml_invoices <> "" Then
                lbl_action.Text = "Processing Invoices"
                Application.DoEvents()
                common.process_xml("Invoices", xml_invoices, False, False, False)
            End If
            If cb_payments.Checked And xml_payments <> "" Then
                lbl_action.Text = "Processing Payments"
                Application.DoEvents()
                common.process_xml("Payments", xml_payments, False, False, False)
            End If
            If cb_sup_inv.Checked And xml_supinv <> "" Then
                lbl_action.Text = "Processing Supplier Invoices"
                Application.DoEvents()
                common.process_xml("Supplier Invoices", xml_supinv, False, False, False)
            End If
            If cb_con_inv.Checked And xml_coninv <> "" Then
                lbl_action.Text = "Processing Contractor Invoices"
                Application.DoEvents()
                common.process_xml("Contractor Invoices", xml_coninv, False, False, False)
            End If

            If cb_inventory.Checked And xml_journal <> "" Then
                lbl_action.Text = "Processing Inventory Journals"
                Application.DoEvents()
                common.process_xml("Inventory Journals", xml_journal, False, False, False)
            End If
        End If
        Search_Data.datatotalcount = 0

        '#################################################################################################################

        Dim rowcount_loaded As Integer = dgv_view_data.Rows.Count

        'COUNT THE HARD WAY
        Call count_datagrid(False)
        'count from the xml counts
        client_count = xml_client_count
        supplier_count = xml_supplier_count + xml_contractor_count
        employee_count = xml_employee_count
        invoice_count = xml_invoices_count
        payment_count = xml_payments_count
        supplierInv_count = xml_supinv_count
        contractorInv_count = xml_coninv_count
        job_count = xml_jobs_count
        inventory_count = xml_journal_count


        lbl_clients_loaded.Text = xml_client_count
        lbl_sup_loaded.Text = xml_supplier_count + xml_contractor_count
        lbl_emp_loaded.Text = xml_employee_count
        lbl_inv_loaded.Text = xml_invoices_count
        lbl_invpay_loaded.Text = xml_payments_count
        lbl_supinv_loaded.Text = xml_supinv_count
        lbl_coninv_loaded.Text = xml_coninv_count
        lbl_job_loaded.Text = xml_jobs_count
        lbl_inventory_loaded.Text = xml_journal_count

        'set globals
        Data_Exists = "Yes"
        btn_post_data.Enabled = True

        '#################################################################################################################

        If stopme = True Then
            Call clear_grid()
        End If
        Call common.enable_buttons()
        Call hide_loading_panel()
    End Sub

    ''' <summary>
    ''' Column 5 of the current row holds a NameValueCollection, and its "JSON" entry is the raw
    ''' record text. When V11 is False the text is reindented as XML. If it does not parse, a line
    ''' break goes between touching tags, then any break directly before a closing tag is removed
    ''' again. For an element a that holds an element b, this leaves the opening tag of a on its own
    ''' line, with b's closing tag and a's closing tag joined on the last line.
    ''' </summary>
    Private Sub ShowXMLFromTalreVoToolStripMenuItem1_Click(sender As System.Object, e As System.EventArgs) Handles ShowXMLFromTalreVoToolStripMenuItem1.Click, btn_show_xml_data.Click
        Dim rowIndex As Integer = dgv_view_data.CurrentCell.RowIndex
        Dim datagridcellTYPE As DataGridViewCell = dgv_view_data.Item(0, dgv_view_data.CurrentCell.RowIndex)
        Dim datagridcellVALUE As DataGridViewCell = dgv_view_data.Item(5, dgv_view_data.CurrentCell.RowIndex)
        Dim myNameValuecollection As New NameValueCollection
        ' The cell value is assigned straight to the collection variable, replacing the empty one
        ' created on the line above. This works only while the cell actually holds a
        ' NameValueCollection.
        myNameValuecollection = datagridcellVALUE.Value
        Dim myXML As String = myNameValuecollection.Item("JSON")
        If V11 = False Then
            Try
                Dim sb As StringBuilder = New StringBuilder()
                Dim sw As StringWriter = New StringWriter(sb)
                Dim xtw As XmlTextWriter = New XmlTextWriter(sw)
                ' Indented formatting puts each element on its own line with nesting shown by
                ' indentation. That is what makes the parsed path more readable than the
                ' string-replace fallback.
                xtw.Formatting = Formatting.Indented
                Dim xdoc As New XmlDocument()
                xdoc.LoadXml(myXML)
                xdoc.WriteTo(xtw)
                xtw.Flush()
                myXML = sw.ToString()
                sw.Close()
            Catch ex As Exception
                Try
                    myXML = myXML.Replace("><", ">" & vbNewLine & "<")
                    myXML = myXML.Replace(">" & vbNewLine & "</", "><")
                Catch ex2 As Exception

                End Try
            End Try

        End If

        ' ViewData is the form's default instance and is shown modelessly. Repeated clicks reuse
        ' the same window and replace its label and text.
        ViewData.Label1.Text = "Data Imported From talreVo"
        ViewData.TextBox1.Text = myXML
        ViewData.Show()
    End Sub
#End Region

#Region "Setup Page Events"
    ''' <summary>
    ''' Settings are saved before closing. doClose is set before Close so that it already holds True
    ''' when the closing events run.
    ''' </summary>
    Private Sub btn_exit_settings_Click(sender As System.Object, e As System.EventArgs)
        save_talrevoMYOBsettings(True)
        doClose = True
        Me.Close()
    End Sub

    ' TalreVo LIVE SERVER

    Private Sub txt_talrevo_server_TextChanged(sender As Object, e As System.EventArgs) Handles txt_talrevo_server.TextChanged
        ' These handlers copy each edit into a field on every keystroke. They keep the value in
        ' memory only and write nothing to the ini.
        Host = txt_talrevo_server.Text
    End Sub

    ' MYOB settings
    Private Sub txt_myob_username_TextChanged(sender As Object, e As System.EventArgs) Handles txt_myob_username.TextChanged
        myob_username = txt_myob_username.Text
    End Sub

    Private Sub txt_myob_password_TextChanged(sender As Object, e As System.EventArgs) Handles txt_myob_password.TextChanged
        myob_password = txt_myob_password.Text
    End Sub

    Private Sub txt_location_of_data_file_TextChanged(sender As Object, e As System.EventArgs) Handles txt_location_of_data_file.TextChanged
        myob_datafile = txt_location_of_data_file.Text
    End Sub
    Private Sub txt_location_of_program_file_TextChanged(sender As Object, e As System.EventArgs) Handles txt_location_of_program_file.TextChanged
        myob_exe = txt_location_of_program_file.Text
    End Sub

#End Region

#Region "Load Data Page Events"

    Private Sub lbl_inventory_loaded_TextChanged(sender As Object, e As System.EventArgs) Handles lbl_clients_loaded.TextChanged, lbl_emp_loaded.TextChanged, lbl_sup_loaded.TextChanged, lbl_inv_loaded.TextChanged, lbl_invpay_loaded.TextChanged, lbl_supinv_loaded.TextChanged, lbl_coninv_loaded.TextChanged, lbl_inventory_loaded.TextChanged, lbl_job_loaded.TextChanged
    End Sub

    ''' <summary>
    ''' Reads the "SQL" entry from the same column-5 collection that the XML view uses, and shows it
    ''' as stored, with no reformatting.
    ''' </summary>
    Private Sub ShowSQLStatementToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles ShowSQLStatementToolStripMenuItem.Click
        Dim rowIndex As Integer = dgv_view_data.CurrentCell.RowIndex
        Dim datagridcellTYPE As DataGridViewCell = dgv_view_data.Item(0, dgv_view_data.CurrentCell.RowIndex)
        Dim datagridcellVALUE As DataGridViewCell = dgv_view_data.Item(5, dgv_view_data.CurrentCell.RowIndex)
        Dim myNameValuecollection As New NameValueCollection
        myNameValuecollection = datagridcellVALUE.Value
        Dim myXML As String = myNameValuecollection.Item("SQL")

        ViewData.Label1.Text = "SQL to insert into MYOB"
        ViewData.TextBox1.Text = myXML
        ViewData.Show()
    End Sub

#End Region

#Region "Settings Tab"

    ''' <summary>
    ''' Shows or hides the proxy fields and their labels, then writes the on/off flag, server, user
    ''' name and password to the PROXY section. The port is not written here; it is saved only by
    ''' its own TextChanged handler.
    ''' </summary>
    Private Sub cb_proxy_CheckedChanged(sender As Object, e As System.EventArgs) Handles cb_proxy.CheckedChanged
        Dim proxystring As String
        If cb_proxy.Checked = True Then
            txt_proxy.Visible = True
            txt_proxyport.Visible = True
            txt_proxyPass.Visible = True
            txt_proxyUN.Visible = True
            Label2.Visible = True
            Label3.Visible = True
            Label4.Visible = True
            Label6.Visible = True
            proxystring = "true"
            common.writeLogToTalreVo("", "Info", "Proxy Settings Turned On", 9, "")
        Else
            txt_proxy.Visible = False
            txt_proxyport.Visible = False
            txt_proxyPass.Visible = False
            txt_proxyUN.Visible = False
            Label2.Visible = False
            Label3.Visible = False
            Label4.Visible = False
            Label6.Visible = False
            proxystring = "false"
            common.writeLogToTalreVo("", "Info", "Proxy Settings Turned Off", 9, "")
        End If
        common.iniSave("PROXY", "ON", proxystring)
        common.iniSave("PROXY", "SERVER", txt_proxy.Text)
        common.iniSave("PROXY", "UN", txt_proxyUN.Text)
        ' The password is stored encrypted with Crypto.Encrypt and a key fixed in the code.
        ' Whatever reads PROXY/PASS back has to decrypt it with that same key.
        common.iniSave("PROXY", "PASS", Crypto.Encrypt(txt_proxyPass.Text, "YOUR_ENCRYPTION_KEY"))
    End Sub

    ''' <summary>
    ''' Every keystroke in a proxy field rewrites its ini entry. The file therefore always holds the
    ''' current text, whether or not the proxy checkbox is on.
    ''' </summary>
    Private Sub txt_proxy_TextChanged(sender As Object, e As System.EventArgs) Handles txt_proxy.TextChanged
        common.iniSave("PROXY", "SERVER", txt_proxy.Text)
    End Sub

    Private Sub txt_proxyUN_TextChanged(sender As Object, e As System.EventArgs) Handles txt_proxyUN.TextChanged
        common.iniSave("PROXY", "UN", txt_proxyUN.Text)
    End Sub

    ''' <summary>
    ''' The password is encrypted again on every keystroke, so the ini never holds it as plain text.
    ''' </summary>
    Private Sub txt_proxyPass_TextChanged(sender As Object, e As System.EventArgs) Handles txt_proxyPass.TextChanged
        common.iniSave("PROXY", "PASS", Crypto.Encrypt(txt_proxyPass.Text, "YOUR_ENCRYPTION_KEY"))
    End Sub

    Private Sub txt_proxyport_TextChanged(sender As Object, e As System.EventArgs) Handles txt_proxyport.TextChanged
        common.iniSave("PROXY", "PORT", txt_proxyport.Text)
    End Sub


#End Region

#Region "History Tab"
    ''' <summary>
    ''' The panel is made visible before the fix starts so that it is on screen while
    ''' fix_inventory_journals runs.
    ''' </summary>
    Private Sub fix_inventory_Click(sender As System.Object, e As System.EventArgs) Handles fix_inventory.Click
        panel_gjfix.Visible = True
        fix_inventory_journals()
    End Sub

    ''' <summary>
    ''' When text is appended, the caret moves to the end of the box. Scrolling to the caret keeps
    ''' the newest history lines in view.
    ''' </summary>
    Private Sub txt_history_TextChanged(sender As Object, e As System.EventArgs) Handles txt_history.TextChanged
        txt_history.ScrollToCaret()
    End Sub
#End Region

#Region "Post Data Page Events"
    ''' <summary>
    ''' Stop only sets a flag, and the running work has to test stopme for it to take effect.
    ''' Disabling the button prevents repeated clicks while that happens.
    ''' </summary>
    Private Sub btn_stop_Click(sender As System.Object, e As System.EventArgs) Handles btn_stop.Click
        stopme = True
        btn_stop.Enabled = False

    End Sub



#End Region

#Region "Main Tab"

    ''' <summary>
    ''' Ticks or unticks the column-3 checkbox of every row whose column-0 type matches the selected
    ''' view, skipping read-only cells. Later radio tests override earlier ones. Invoices also cover
    ''' "Credit", suppliers also cover "Contractor", and supplier invoices also cover "Supplier
    ''' Credit". If no radio button matches, every editable row is changed.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBox1.CheckedChanged
        Dim type1 As String = ""
        Dim type2 As String = ""
        If rb_vd_clients.Checked = True Then type1 = "Client"
        If rb_vd_contractor_inv.Checked = True Then type1 = "Contractor Invoice"
        If rb_vd_employees.Checked = True Then type1 = "Employee"
        If rb_vd_invoice_payment.Checked = True Then type1 = "Payment"
        If rb_vd_invoices.Checked = True Then
            type1 = "Invoice"
            type2 = "Credit"
        End If
        If rb_vd_suppliers.Checked = True Then
            type1 = "Supplier"
            type2 = "Contractor"
        End If
        If rb_vd_supplier_invoice.Checked = True Then
            type1 = "Supplier Invoice"
            type2 = "Supplier Credit"
        End If
        If rb_vd_jobs.Checked = True Then type1 = "Job"
        ' With the Suppliers view and CheckBox1 cleared, a row typed "Contractor" gets "False"
        ' through the type2 test. A row typed "Job" is left unchanged.
        If CheckBox1.Checked = False Then
            For i As Integer = 0 To dgv_view_data.RowCount - 1
                If type1 <> "" Then
                    If dgv_view_data.Item(0, i).Value = type1 And dgv_view_data.Item(3, i).ReadOnly = False Then
                        dgv_view_data.Item(3, i).Value = "False"
                    End If
                    If type2 <> "" Then
                        If dgv_view_data.Item(0, i).Value = type2 And dgv_view_data.Item(3, i).ReadOnly = False Then
                            dgv_view_data.Item(3, i).Value = "False"
                        End If
                    End If
                Else
                    If dgv_view_data.Item(3, i).ReadOnly = False Then
                        dgv_view_data.Item(3, i).Value = "False"
                    End If
                End If
            Next
        End If
        If CheckBox1.Checked = True Then
            For i As Integer = 0 To dgv_view_data.RowCount - 1
                If type1 <> "" Then
                    If dgv_view_data.Item(0, i).Value = type1 And dgv_view_data.Item(3, i).ReadOnly = False Then
                        dgv_view_data.Item(3, i).Value = "True"
                    End If
                    If type2 <> "" Then
                        If dgv_view_data.Item(0, i).Value = type2 And dgv_view_data.Item(3, i).ReadOnly = False Then
                            dgv_view_data.Item(3, i).Value = "True"
                        End If
                    End If
                Else
                    If dgv_view_data.Item(3, i).ReadOnly = False Then
                        dgv_view_data.Item(3, i).Value = "True"
                    End If
                End If
            Next
        End If
        ' Update and Refresh repaint the grid straight away so the new checkbox values show before
        ' the handler returns.
        dgv_view_data.Update()
        dgv_view_data.Refresh()
    End Sub

#End Region

    ''' <summary>
    ''' Refuses to run while the company list is enabled but empty. It then asks for a Yes/No
    ''' confirmation naming the ticked types before any update starts.
    ''' </summary>
    Private Sub Button4_Click(sender As System.Object, e As System.EventArgs) Handles btn_update_talrevo.Click
        If cb_talrevo_company.Enabled AndAlso cb_talrevo_company.Text = "" Then
            MsgBox("Please select a talreVo company from the Main tab before doing a talreVo update")
            Exit Sub
        End If
        Dim result As DialogResult
        ' The type list is built from the ticked checkboxes. With Clients and Suppliers ticked,
        ' the text reads "all of the CLIENT, SUPPLIER information from MYOB".
        Dim message As String = "WARNING!!" & vbNewLine & "This will update all of the "
        If cb_clients.Checked Then
            message &= "CLIENT"
        End If
        If cb_suppliers.Checked Then
            If InStr(message, "CLIENT") <> 0 Then
                message &= ", SUPPLIER"
            Else
                message &= "SUPPLIER"
            End If
        End If
        If cb_employees.Checked Then
            If (InStr(message, "CLIENT") And InStr(message, "SUPPLIER")) <> 0 Then
                message &= ", and EMPLOYEE"
            ElseIf InStr(message, "CLIENT") = 0 Or InStr(message, "SUPPLIER") = 0 Then
                message &= " and EMPLOYEE"
            Else
                message &= " EMPLOYEE"
            End If
        End If
        message &= " information from MYOB into talreVo.  This will overwrite any existing information in the existing cards." & vbNewLine
        message &= "Do you want to continue?"
        ' MsgBox returns a MsgBoxResult. Comparing it with DialogResult still works because Yes
        ' and No have the same numeric values in both enumerations.
        result = MsgBox(message, MsgBoxStyle.YesNo, "talreVo Update Warning")
        If result = DialogResult.No Then
            Exit Sub
        End If
        ' The summary string and the progress box are cleared before the run, so the final message
        ' reports only this update.
        import_string = ""
        initial_import_progress.Clear()
        If result = DialogResult.Yes Then
            panel_import.Visible = True
            Application.DoEvents()
            If cb_clients.Checked Then
                update_clients_from_myob()
            End If
            Application.DoEvents()
            If cb_suppliers.Checked Then
            End If
            Application.DoEvents()
            If cb_employees.Checked Then
            End If
        End If
        panel_import.Visible = False
        ' The log name shown to the user is built from the same expression used in
        ' update_clients_from_myob. If one changes, the other must change with it, or the message
        ' will point to the wrong file.
        If cb_talrevo_company.Items.Count > 0 Then
            MsgBox("Update finished." & vbNewLine & import_string & vbNewLine & "Update log 'talreVo_to_MYOB_updatelog" & cb_talrevo_company.SelectedText.Replace(" ", "_") & ".txt' can be found in " & settingsPath & ".")
        Else
            MsgBox("Update finished." & vbNewLine & import_string & vbNewLine & "Update log 'talreVo_to_MYOB_updatelog.txt' can be found in " & settingsPath & ".")
        End If
    End Sub

    ''' <summary>
    ''' Sends each active MYOB customer that talreVo holds under the same name back to talreVo as an
    ''' update of that client, and writes each outcome to the update log in settingsPath.
    ''' </summary>
    Public Sub update_clients_from_myob()
        ' Reads active customers from the accounting database over ODBC, looks each one up by name
        ' in the remote service, and sends a matching one as an update. Each outcome goes to the
        ' progress box and to a text log that keeps growing across runs.
        Dim updated As Integer = 0
        Dim cardIDs As IList(Of NewCardInfo) = New List(Of NewCardInfo)
        ' SelectedText is the highlighted part of the combo box's edit text, not the selected
        ' item. With nothing highlighted, the name falls back to the plain log file name.
        Dim logName As String = settingsPath & "\talreVo_to_MYOB_updatelog" & If(cb_talrevo_company.Items.Count > 0, cb_talrevo_company.SelectedText.Replace(" ", "_"), "") & ".txt"
        Dim Customers As IList(Of MYOBCustomer)
        Try
            ' The connection is closed in Finally whether or not the read succeeds. On failure the
            ' error is logged and the method returns, so Customers is only used after a successful
            ' read.
            m_objOdbcConn.ConnectionString = myobCS("")
            m_objOdbcConn.Open()
            Customers = getMYOBCLients(m_objOdbcConn, cardIDs)
        Catch ex As Exception
            common.writeLogToTalreVo("", "Error getting Clients from MYOB", ex.Message, 0, "")
            Exit Sub
        Finally
            m_objOdbcConn.Close()
        End Try
        ' An empty ID from searchClient means no match, and that customer is only logged. The
        ' update counter is passed to the import call; this loop never changes it itself.
        For Each thisClient As MYOBCustomer In Customers
            Dim line As String = thisClient.Name
            Try
                Dim talreVoID As String = searchClient(thisClient)
                If talreVoID = "" Then
                    line &= " - not found in talreVo"
                Else
                    doClientImportIntosimPRO(thisClient, webaddress & "/api/?input=json", updated, talreVoID)
                    line &= " - updated"
                End If
            Catch ex As Exception
                line &= " - failed: " & ex.Message
            End Try
            lbl_import_status.Text = "Updating Customer " & thisClient.Name
            initial_import_progress.AppendText(line & vbNewLine)
            ' AppendAllText creates the log file if it is missing and otherwise adds to the end.
            ' Lines from earlier runs therefore stay in the file.
            File.AppendAllText(logName, line & vbNewLine)
            Application.DoEvents()
        Next
        ' Adds a line such as "5 Clients updated in talreVo" to the summary that the calling
        ' handler shows.
        import_string &= updated & " Clients updated in talreVo" & vbNewLine
    End Sub

    Private Sub btn_viewDataOptions_Click(sender As System.Object, e As System.EventArgs) Handles btn_viewDataOptions.Click
        viewDataTabOptions.Show()
    End Sub

    ''' <summary>
    ''' Opens the file picker starting at the root of drive C and showing only .txt files. The
    ''' chosen name is taken in the FileOk handler rather than after ShowDialog returns.
    ''' </summary>
    Private Sub Button4_Click_1(sender As System.Object, e As System.EventArgs) Handles Button4.Click

        With OpenFileDialog4
            .InitialDirectory = "C:\"
            .Title = "Please select your MYOB Export File"
            .Filter = "MYOB Export File (*.txt)|*.txt"
            If .ShowDialog() = DialogResult.OK Then
            End If
        End With
    End Sub

    ''' <summary>
    ''' FileOk fires when the user confirms a file, so the text box receives the full path of the
    ''' selected export file.
    ''' </summary>
    Private Sub OpenFileDialog4_FileOk(sender As System.Object, e As System.ComponentModel.CancelEventArgs) Handles OpenFileDialog4.FileOk
        Dim sFileName As String = OpenFileDialog4.FileName
        txt_exportFileName.Text = sFileName
    End Sub

End Class
