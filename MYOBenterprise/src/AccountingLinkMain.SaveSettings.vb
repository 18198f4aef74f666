' Saves and restores the link's settings between the form's controls and an INI file held in
' parsedData. save_talrevoMYOBsettings copies the form fields into shared fields, encrypts the
' passwords, and writes them to global sections, to a section named after the host, and to a
' per-company section named host_company. read_talrevo_MYOB_settings reads the same keys back into
' the controls, using the per-company section when it exists and the LINK section when it does
' not. Both methods must build the section and key names the same way, or saved options will not
' reload.
Imports System.Security.Cryptography
Imports System.Data.OleDb
Imports Newtonsoft.Json
Imports System.reflection
Imports IniParser
Imports System.Net.Mail
Imports System.Globalization
Imports System.Management

Partial Public Class AccountingLinkMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Nothing reaches disk until the single SaveFile call at the end, so every iniSave before it
    ''' only changes parsedData. The saveMYOB flag controls only the per-company copy of the MYOB
    ''' values; the global MYOB section is written either way.
    ''' </summary>
    Public Sub save_talrevoMYOBsettings(Optional ByVal saveMYOB As Boolean = True)
        Dim enc_myob_pass As String = ""
        Dim enc_talrevo_pass As String = ""
        Dim enc_hold_talrevo_pass As String = ""

        ' The shared fields are set from the form before any saving, so the rest of the class sees
        ' the new values even if encryption or saving fails below.
        myob_exe = txt_location_of_program_file.Text
        myob_datafile = txt_location_of_data_file.Text

        myob_username = txt_myob_username.Text
        myob_password = txt_myob_password.Text

        talrevo_user = txt_talrevo_username.Text
        talrevo_pass = txt_talrevo_password.Text

        Host = txt_talrevo_server.Text
        talreVoVersionType = cb_talrevo_version.SelectedIndex
        ' A SelectedIndex of -1 means no item is chosen in the combo box, so the first version is
        ' selected and stored instead.
        If talreVoVersionType = -1 Then
            talreVoVersionType = 0
            cb_talrevo_version.SelectedIndex = talreVoVersionType
        End If

        ' If one Encrypt call throws, the calls after it do not run and their locals stay empty
        ' strings. The guards below then treat an empty string as Nothing, so that password is not
        ' written and the value already in parsedData stays.
        Try
            enc_myob_pass = Crypto.Encrypt(myob_password, "YOUR_ENCRYPTION_KEY")
            enc_talrevo_pass = Crypto.Encrypt(talrevo_pass, "YOUR_ENCRYPTION_KEY")
            enc_hold_talrevo_pass = Crypto.Encrypt(hold_talrevo_pass, "YOUR_ENCRYPTION_KEY")
        Catch ex As Exception
            MsgBox("Problem Encrypting Password: " + ex.Message)
        End Try

        Try
            'save vals

            If Not (LargeRevision = Nothing) And Not (SmallRevision = Nothing) Then
                ' The link version is written only when both revision parts are set.
                common.iniSave("VERSION", "LINK", LargeRevision + "." + SmallRevision)
            End If

            If Not talreVoVersionType = Nothing Then common.iniSave("VERSION", "TYPE", talreVoVersionType)


            ' These four sections share the key from getHostKey, so one host's username, encrypted
            ' password, server and version type can be found under the same key in each section.
            If Not talrevo_user = Nothing Then common.iniSave("USERNAMES", common.getHostKey(), talrevo_user)
            If Not enc_talrevo_pass = Nothing Then common.iniSave("PASSWORDS", common.getHostKey(), enc_talrevo_pass)
            If Not Host = Nothing Then common.iniSave("HOSTS", common.getHostKey(), Host)
            If Not talreVoVersionType = Nothing Then common.iniSave("TYPES", common.getHostKey(), talreVoVersionType)

            ' Each guard skips a blank value, so clearing a field on the form does not clear the
            ' stored key; the old value stays in the file.
            If Not myob_exe = Nothing Then common.iniSave("MYOB", "MYOB_EXE", myob_exe)
            If Not myob_datafile = Nothing Then common.iniSave("MYOB", "MYOB_DATAFILE", myob_datafile)
            If Not myob_username = Nothing Then common.iniSave("MYOB", "MYOB_UN", myob_username)
            If Not enc_myob_pass = Nothing Then common.iniSave("MYOB", "MYOB_PASS", enc_myob_pass)

            If Not myob_company_name = Nothing Then common.iniSave("MYOB", "MYOB_COMPANY_NAME", myob_company_name)

            ' Per-company options go to a section named host, underscore, company, so "server1"
            ' and "3" give "server1_3". read_talrevo_MYOB_settings looks for the same name, so both
            ' places must build it the same way.
            If Not String.IsNullOrEmpty(Host) And Not String.IsNullOrEmpty(selectedCompany) Then
                ' Each key is named after the control it came from, and read_talrevo_MYOB_settings
                ' reads the same key back into the same control. Checkbox values are passed as
                ' Booleans and text boxes as strings.
                common.iniSave(Host + "_" + selectedCompany, "cb_clients", cb_clients.Checked)
                common.iniSave(Host + "_" + selectedCompany, "cb_suppliers", cb_suppliers.Checked)
                common.iniSave(Host + "_" + selectedCompany, "cb_employees", cb_employees.Checked)
                common.iniSave(Host + "_" + selectedCompany, "cb_contractors", cb_contractors.Checked)
                common.iniSave(Host + "_" + selectedCompany, "cb_invoices", cb_invoices.Checked)
                common.iniSave(Host + "_" + selectedCompany, "cb_payments", cb_payments.Checked)
                common.iniSave(Host + "_" + selectedCompany, "cb_sup_inv", cb_sup_inv.Checked)
                common.iniSave(Host + "_" + selectedCompany, "cb_con_inv", cb_con_inv.Checked)
                common.iniSave(Host + "_" + selectedCompany, "cb_jobs", cb_jobs.Checked)
                common.iniSave(Host + "_" + selectedCompany, "cb_multiple_currencies", cb_multiple_currencies.Checked)
                common.iniSave(Host + "_" + selectedCompany, "cb_inventory", cb_inventory.Checked)
                common.iniSave(Host + "_" + selectedCompany, "cb_tracking", cb_tracking.Checked)
                common.iniSave(Host + "_" + selectedCompany, "cb_cat_tracking", cb_cat_tracking.Checked)
                common.iniSave(Host + "_" + selectedCompany, "cb_individual", cb_individual.Checked)
                common.iniSave(Host + "_" + selectedCompany, "cb_flagondup", cb_flagondup.Checked)
                common.iniSave(Host + "_" + selectedCompany, "cb_load_dependents", cb_load_dependents.Checked)
                common.iniSave(Host + "_" + selectedCompany, "cb_manualPayments", cb_manualPayments.Checked)
                common.iniSave(Host + "_" + selectedCompany, "cb_allow_2011", cb_allow_2011.Checked)
                common.iniSave(Host + "_" + selectedCompany, "cb_skipblanks", cb_skipblanks.Checked)
                common.iniSave(Host + "_" + selectedCompany, "tb_financeChargeCategory", tb_financeChargeCategory.Text)
                common.iniSave(Host + "_" + selectedCompany, "tb_taxInc", tb_taxInc.Text)

                common.iniSave(Host + "_" + selectedCompany, "tb_taxFree", tb_taxFree.Text)

                common.iniSave(Host + "_" + selectedCompany, "tb_taxIncPurchase", tb_taxIncPurchase.Text)
                common.iniSave(Host + "_" + selectedCompany, "tb_taxFreePurchase", tb_taxFreePurchase.Text)
                common.iniSave(Host + "_" + selectedCompany, "cb_invoice_salesperson", cb_invoice_salesperson.Checked)
            End If


            ' The section named after the host itself keeps a second copy of the version type,
            ' username and encrypted password, apart from the host-keyed sections above.
            If Not String.IsNullOrEmpty(Host) Then
                If Not talreVoVersionType = Nothing Then common.iniSave(Host, "TYPE", talreVoVersionType)
                If Not talrevo_user = Nothing Then common.iniSave(Host, "UN", talrevo_user)
                If Not enc_talrevo_pass = Nothing Then common.iniSave(Host, "PASS", enc_talrevo_pass)
            End If

            ' This block needs both a host and a selected company because its section name joins
            ' the two; without either, the per-company MYOB keys are not written.
            If saveMYOB = True And Not String.IsNullOrEmpty(Host) And Not String.IsNullOrEmpty(selectedCompany) Then

                ' If any per-company write throws, all five MYOB values are written again to the
                ' global MYOB section without the blank-value guards. Any error in that retry is
                ' ignored, so the outer catch and its log are not reached from here.
                Try
                    If Not myob_username = Nothing Then common.iniSave(Host + "_" + selectedCompany, "MYOB_UN", myob_username)
                    If Not enc_myob_pass = Nothing Then common.iniSave(Host + "_" + selectedCompany, "MYOB_PASS", enc_myob_pass)
                    If Not myob_datafile = Nothing Then common.iniSave(Host + "_" + selectedCompany, "MYOB_DATAFILE", myob_datafile)
                    If Not myob_exe = Nothing Then common.iniSave(Host + "_" + selectedCompany, "MYOB_EXE", myob_exe)
                    If Not myob_company_name = Nothing Then common.iniSave(Host + "_" + selectedCompany, "MYOB_COMPANY_NAME", myob_company_name)
                Catch ex As Exception
                    'fall back for old configs
                    Try
                        common.iniSave("MYOB", "MYOB_UN", myob_username)
                        common.iniSave("MYOB", "MYOB_PASS", enc_myob_pass)
                        common.iniSave("MYOB", "MYOB_DATAFILE", myob_datafile)
                        common.iniSave("MYOB", "MYOB_EXE", myob_exe)
                        common.iniSave("MYOB", "MYOB_COMPANY_NAME", myob_company_name)
                    Catch ex2 As Exception

                    End Try
                End Try
            End If
            ' The file path joins settingsPath and settingsFileName with a backslash. An exception
            ' in any earlier iniSave jumps to the catch and skips this line, so none of that
            ' call's changes are saved.
            parser.SaveFile(settingsPath + "\" + settingsFileName, parsedData)
        Catch ex As Exception
            ' A save error is both shown to the user and sent to the log, while read errors are
            ' only logged.
            MsgBox("" + ex.Message)
            Dim StrFunctionName As String = "Error Saving Settings: " & ex.Message
            common.writeLogToTalreVo("", "Error", StrFunctionName, 0, "")
        End Try
    End Sub


    ''' <summary>
    ''' Declared with no return type, so it returns Object, and every path reaches the final Return
    ''' True, including after an error. check reloads the version type, initial skips restoring the
    ''' option controls, and withMYOB also fills the MYOB fields.
    ''' </summary>
    Public Function read_talrevo_MYOB_settings(Optional ByVal check As Boolean = True, Optional ByVal initial As Boolean = False, Optional ByVal withMYOB As Boolean = False)
        Dim vals As List(Of String)

        Try
            If check = True Then
                talreVoVersionType = common.iniLoad("VERSION", "TYPE")

                ' The index set here is replaced later by the fourth value from getsimPROSettings
                ' when the method gets that far.
                cb_talrevo_version.SelectedIndex = talreVoVersionType
            End If
            ' The host is found in two steps: LOGIN's HOSTID gives a key, and that key looks up
            ' the server name in the HOSTS section.
            HostID = common.iniLoad("LOGIN", "HOSTID")
            Host = common.iniLoad("HOSTS", HostID)
            txt_talrevo_server.Text = Host

            If initial = False Then
                ' The per-company section written by save_talrevoMYOBsettings takes priority. When
                ' it exists, its values are loaded and the GoTo skips the LINK defaults below.
                If parsedData.Sections.ContainsSection(Host + "_" + selectedCompany) Then
                    cb_clients.Checked = common.iniLoad(Host + "_" + selectedCompany, "cb_clients")
                    ' Each radio button is enabled by the same stored flag as its matching
                    ' checkbox, so a type that is not selected for linking cannot be chosen in
                    ' that group.
                    rb_vd_clients.Enabled = common.iniLoad(Host + "_" + selectedCompany, "cb_clients")
                    cb_suppliers.Checked = common.iniLoad(Host + "_" + selectedCompany, "cb_suppliers")
                    rb_vd_suppliers.Enabled = common.iniLoad(Host + "_" + selectedCompany, "cb_suppliers")
                    cb_employees.Checked = common.iniLoad(Host + "_" + selectedCompany, "cb_employees")
                    rb_vd_employees.Enabled = common.iniLoad(Host + "_" + selectedCompany, "cb_employees")
                    cb_contractors.Checked = common.iniLoad(Host + "_" + selectedCompany, "cb_contractors")
                    cb_invoices.Checked = common.iniLoad(Host + "_" + selectedCompany, "cb_invoices")
                    rb_vd_invoices.Enabled = common.iniLoad(Host + "_" + selectedCompany, "cb_invoices")
                    cb_payments.Checked = common.iniLoad(Host + "_" + selectedCompany, "cb_payments")
                    rb_vd_invoice_payment.Enabled = common.iniLoad(Host + "_" + selectedCompany, "cb_payments")
                    cb_sup_inv.Checked = common.iniLoad(Host + "_" + selectedCompany, "cb_sup_inv")
                    rb_vd_supplier_invoice.Enabled = common.iniLoad(Host + "_" + selectedCompany, "cb_sup_inv")
                    cb_con_inv.Checked = common.iniLoad(Host + "_" + selectedCompany, "cb_con_inv")
                    rb_vd_contractor_inv.Enabled = common.iniLoad(Host + "_" + selectedCompany, "cb_con_inv")
                    cb_jobs.Checked = common.iniLoad(Host + "_" + selectedCompany, "cb_jobs")
                    rb_vd_jobs.Enabled = common.iniLoad(Host + "_" + selectedCompany, "cb_jobs")
                    cb_multiple_currencies.Checked = common.iniLoad(Host + "_" + selectedCompany, "cb_multiple_currencies")
                    cb_tracking.Checked = common.iniLoad(Host + "_" + selectedCompany, "cb_tracking")
                    cb_cat_tracking.Checked = common.iniLoad(Host + "_" + selectedCompany, "cb_cat_tracking")
                    cb_skipblanks.Checked = common.iniLoad(Host + "_" + selectedCompany, "cb_skipblanks")
                    cb_flagondup.Checked = common.iniLoad(Host + "_" + selectedCompany, "cb_flagondup")
                    cb_load_dependents.Checked = common.iniLoad(Host + "_" + selectedCompany, "cb_load_dependents")
                    cb_manualPayments.Checked = common.iniLoad(Host + "_" + selectedCompany, "cb_manualPayments")
                    cb_allow_2011.Checked = common.iniLoad(Host + "_" + selectedCompany, "cb_allow_2011")
                    cb_individual.Checked = common.iniLoad(Host + "_" + selectedCompany, "cb_individual")
                    cb_inventory.Checked = common.iniLoad(Host + "_" + selectedCompany, "cb_inventory")
                    ' The one inventory flag sets both the checkbox and the visibility of the five
                    ' inventory labels.
                    lbljournals.Visible = common.iniLoad(Host + "_" + selectedCompany, "cb_inventory")
                    lbl_inventory_error.Visible = common.iniLoad(Host + "_" + selectedCompany, "cb_inventory")
                    lbl_inventory_loaded.Visible = common.iniLoad(Host + "_" + selectedCompany, "cb_inventory")
                    lbl_inventory_count.Visible = common.iniLoad(Host + "_" + selectedCompany, "cb_inventory")
                    lbl_inventory_count_text.Visible = common.iniLoad(Host + "_" + selectedCompany, "cb_inventory")

                    tb_financeChargeCategory.Text = common.iniLoad(Host + "_" + selectedCompany, "tb_financeChargeCategory")
                    tb_taxInc.Text = common.iniLoad(Host + "_" + selectedCompany, "tb_taxInc")
                    tb_taxFree.Text = common.iniLoad(Host + "_" + selectedCompany, "tb_taxFree")
                    tb_taxIncPurchase.Text = common.iniLoad(Host + "_" + selectedCompany, "tb_taxIncPurchase")
                    tb_taxFreePurchase.Text = common.iniLoad(Host + "_" + selectedCompany, "tb_taxFreePurchase")

                    cb_invoice_salesperson.Checked = common.iniLoad(Host + "_" + selectedCompany, "cb_invoice_salesperson")

                    ' The stored date is parsed with Australian culture, so a value written as
                    ' day/month/year reads as day before month.
                    Dim cultureInfo As New System.Globalization.CultureInfo("en-AU")

                    Try
                        ' A missing key or unparseable text throws into the catch, which sets the
                        ' picker to the current time instead.
                        dp_jobs.Value = DateTime.Parse(common.iniLoad(Host + "_" + selectedCompany, "dp_jobs"), cultureInfo.DateTimeFormat)
                    Catch ex As Exception
                        dp_jobs.Value = Now()
                    End Try


                    GoTo ConTime
                End If

                ' The LINK section is used only when initial is False and no host_company section
                ' exists, so it acts as the shared default for companies with no saved options.
                cb_clients.Checked = common.iniLoad("LINK", "cb_clients")
                rb_vd_clients.Enabled = common.iniLoad("LINK", "cb_clients")
                cb_suppliers.Checked = common.iniLoad("LINK", "cb_suppliers")
                rb_vd_suppliers.Enabled = common.iniLoad("LINK", "cb_suppliers")
                cb_employees.Checked = common.iniLoad("LINK", "cb_employees")
                rb_vd_employees.Enabled = common.iniLoad("LINK", "cb_employees")
                cb_contractors.Checked = common.iniLoad("LINK", "cb_contractors")
                cb_invoices.Checked = common.iniLoad("LINK", "cb_invoices")
                rb_vd_invoices.Enabled = common.iniLoad("LINK", "cb_invoices")
                cb_payments.Checked = common.iniLoad("LINK", "cb_payments")
                rb_vd_invoice_payment.Enabled = common.iniLoad("LINK", "cb_payments")
                cb_sup_inv.Checked = common.iniLoad("LINK", "cb_sup_inv")
                rb_vd_supplier_invoice.Enabled = common.iniLoad("LINK", "cb_sup_inv")
                cb_con_inv.Checked = common.iniLoad("LINK", "cb_con_inv")
                rb_vd_contractor_inv.Enabled = common.iniLoad("LINK", "cb_con_inv")
                cb_jobs.Checked = common.iniLoad("LINK", "cb_jobs")
                rb_vd_jobs.Enabled = common.iniLoad("LINK", "cb_jobs")
                cb_multiple_currencies.Checked = common.iniLoad("LINK", "cb_multiple_currencies")
                cb_tracking.Checked = common.iniLoad("LINK", "cb_tracking")
                cb_cat_tracking.Checked = common.iniLoad("LINK", "cb_cat_tracking")
                cb_skipblanks.Checked = common.iniLoad("LINK", "cb_skipblanks")
                cb_flagondup.Checked = common.iniLoad("LINK", "cb_flagondup")
                cb_load_dependents.Checked = common.iniLoad("LINK", "cb_load_dependents")
                cb_manualPayments.Checked = common.iniLoad("LINK", "cb_manualPayments")
                cb_allow_2011.Checked = common.iniLoad("LINK", "cb_allow_2011")
                cb_individual.Checked = common.iniLoad("LINK", "cb_individual")
                cb_inventory.Checked = common.iniLoad("LINK", "cb_inventory")
                lbljournals.Visible = common.iniLoad("LINK", "cb_inventory")
                lbl_inventory_error.Visible = common.iniLoad("LINK", "cb_inventory")
                lbl_inventory_loaded.Visible = common.iniLoad("LINK", "cb_inventory")
                lbl_inventory_count.Visible = common.iniLoad("LINK", "cb_inventory")
                lbl_inventory_count_text.Visible = common.iniLoad("LINK", "cb_inventory")

                tb_financeChargeCategory.Text = common.iniLoad("LINK", "tb_financeChargeCategory")
                tb_taxInc.Text = common.iniLoad("LINK", "tb_taxInc")
                tb_taxFree.Text = common.iniLoad("LINK", "tb_taxFree")
                tb_taxIncPurchase.Text = common.iniLoad("LINK", "tb_taxIncPurchase")
                tb_taxFreePurchase.Text = common.iniLoad("LINK", "tb_taxFreePurchase")

                cb_invoice_salesperson.Checked = common.iniLoad("LINK", "cb_invoice_salesperson")
            End If


ConTime:
            ' This runs on every path, including when initial is True, so the finance charge
            ' field's visibility follows whatever the tracking checkboxes hold at this point.
            If cb_tracking.Checked Or cb_cat_tracking.Checked Then
                tb_financeChargeCategory.Visible = True
                lbl_financeChargeCategory.Visible = True
            Else
                tb_financeChargeCategory.Visible = False
                lbl_financeChargeCategory.Visible = False
            End If

            ' The list is read by position: index 0 is the username, 1 the password, 3 the version
            ' index, and index 2 is not used here. A shorter list throws out of range into the
            ' catch, which also skips the MYOB fields below.
            vals = common.getsimPROSettings()

            txt_talrevo_username.Text = vals(0)
            txt_talrevo_password.Text = vals(1)

            ' This replaces the version index set earlier from the VERSION section.
            cb_talrevo_version.SelectedIndex = vals(3)

            If withMYOB Then

                ' The MYOB values come back per host and company in the order program file, data
                ' file, username, password and company name, which is the order the five controls
                ' are filled in.
                Dim myobVals As List(Of String) = common.getMyobSettings(Host, selectedCompany)

                txt_location_of_program_file.Text = myobVals(0)
                txt_location_of_data_file.Text = myobVals(1)
                txt_myob_username.Text = myobVals(2)
                txt_myob_password.Text = myobVals(3)
                lbl_myob_company_name.Text = myobVals(4)
            End If

        Catch ex As Exception
            ' Read errors are logged only. Controls filled before the failure keep their new
            ' values, and the rest keep their old ones.
            Dim StrFunctionName As String = "Error reading saved settings: " & ex.Message
            common.writeLogToTalreVo("", "Error", StrFunctionName, 0, "")
        End Try


        ' Callers always get True, so the return value cannot tell them whether the read worked.
        Return True

    End Function

End Class
