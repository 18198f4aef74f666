Imports System.Xml
Imports System.Security.Permissions
Imports Microsoft.Win32
Imports System.Collections.Generic
Imports System.IO
Imports System.Security
Imports System.Security.Cryptography
Imports System.Runtime.InteropServices
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Math


Partial Public Class AccountingLinkMain
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Maps a raw error response to a suggestion by testing substrings in a fixed order. A
    ''' customer-not-found match wins over the others, and the account messages are checked only
    ''' when neither earlier phrase is present. It returns an empty string when nothing matches, so
    ''' callers can test for "" to decide whether to show advice.
    ''' </summary>
    Public Function get_err_help(ByVal error_response As String)
        Dim return_message As String = ""
        If InStr(error_response, "Customer not found") <> 0 Then
            return_message = "MYOB Could not find the customer in the customer card file." & vbNewLine & tab & "You may need to post the customer as listed below into MYOB using the" & vbNewLine & tab & "Accounting Link search function on the 'Main' tab"
        ElseIf InStr(error_response, "Invalid Value") <> 0 Then
            ' Or on the two InStr positions is nonzero when either column name appears. An
            ' "Invalid Value" response that names any other column leaves the result empty and
            ' never reaches the later branches.
            If InStr(error_response, "column:AccountNumber") Or InStr(error_response, "column:DepositAccount") Then
                return_message = "The account number specified does not exist in MYOB." & vbNewLine & tab & "Please make sure that you have setup the accounts correctly" & vbNewLine & tab & "in talreVo to match the accounts that you have in MYOB."
            End If
        ElseIf InStr(error_response, "Account number not found in list of postable accounts") Or InStr(error_response, "First digit of Account Number must be 1,2,3,4,5,6,8, or 9") Then
            ' Reached for either of the two account messages, again through an Or of InStr
            ' positions, and both produce the same advice.
            return_message = "The account number specified either does not exist in MYOB" & vbNewLine & tab & "or is not a postable account." & vbNewLine & tab & "Please make sure that you have setup the accounts correctly in talreVo to " & vbNewLine & tab & " match the accounts that you have in MYOB." & vbNewLine & tab & "Also check that the account you have specified is not a header account (Bold in MYOB)"
        Else
            return_message = ""
        End If
        ' The prefix is added only for a match. So a response containing "Customer not found"
        ' becomes tab, "Suggested problem and fix: ", then the customer advice, while an unmatched
        ' response stays "".
        If return_message <> "" Then
            return_message = tab & "Suggested problem and fix: " & return_message
        End If
        Return return_message
    End Function


    Public Function errors(ByVal message As String, ByVal xml As String)
        Dim return_message As String = ""

        Return return_message
    End Function

    ''' <summary>
    ''' Masks the input box of the first prompt. GetWindow with 5 (GW_CHILD) fetches the first child
    ''' of the handle WndProc found, and EM_SETPASSWORDCHAR makes that edit control show
    ''' asteriskKeyCode in place of each typed character. This relies on the input box being that
    ''' first child.
    ''' </summary>
    Public Sub setPassword()
        Dim childhWnd As Int32 = GetWindow(windowHandle, 5)
        SendMessage(childhWnd, EM_SETPASSWORDCHAR, asteriskKeyCode, 0)
    End Sub
    ''' <summary>
    ''' Same as setPassword but for windowHandle2; each variant reads its own handle field, so
    ''' WndProc can mask several prompts found in one pass.
    ''' </summary>
    Public Sub setPassword2()
        Dim childhWnd As Int32 = GetWindow(windowHandle2, 5)
        SendMessage(childhWnd, EM_SETPASSWORDCHAR, asteriskKeyCode, 0)
    End Sub
    Public Sub setPassword3()
        Dim childhWnd As Int32 = GetWindow(windowHandle3, 5)
        SendMessage(childhWnd, EM_SETPASSWORDCHAR, asteriskKeyCode, 0)
    End Sub

    ''' <summary>
    ''' Runs for every message the form receives. After base handling it looks up the three prompt
    ''' windows by exact title and masks any that exist.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As Message)
        ' Exceptions from base processing are swallowed so that the masking below still runs for
        ' this message.
        Try
            MyBase.WndProc(m)
        Catch ex As Exception

        End Try

        ' Lookups happen only when the base handler left a result of 1. For any other result the
        ' handles keep their values, which are 0 after the resets below.
        If m.Result.ToInt32 = 1 Then
            windowHandle = FindWindow(Nothing, "Please enter your talreVo password")
            windowHandle2 = FindWindow(Nothing, "Please enter your MYOB password")
            windowHandle3 = FindWindow(Nothing, "Please enter your proxy password")
        End If

        ' Each handle is cleared right after masking, so a prompt is masked once per lookup and
        ' later messages do not resend EM_SETPASSWORDCHAR. A title that is not found yields 0,
        ' which skips the call.
        If windowHandle > 0 Then
            setPassword()
            windowHandle = 0
        End If
        If windowHandle2 > 0 Then
            setPassword2()
            windowHandle2 = 0
        End If

        If windowHandle3 > 0 Then
            setPassword3()
            windowHandle3 = 0
        End If
    End Sub


    ''' <summary>
    ''' Reads the legacy settings file line by line into form fields and controls. Each line is
    ''' tested against every key by substring, and the value is everything after the first '=', so
    ''' "Host=a=b" gives "a=b". Returns 1 after a full read, or 0 after an exception, which is shown
    ''' in a message box and logged. The reader is created before the Try, so a missing file throws
    ''' to the caller.
    ''' </summary>
    Public Function process_ini_file(Optional ByVal check As Boolean = True)
        Dim line As String
        Dim ini_reader As New System.IO.StreamReader(path & "\burgercranker.ini")
        txttoadd = "Warning: Retrieving settings from Old Settings file" & vbNewLine
        ' The warning is logged before any line is read, so it appears even when the read then
        ' fails.
        common.writeLogToTalreVo("", "Warning", txttoadd, 8, "")

        Try
            Do While ini_reader.Peek <> -1
                line = ini_reader.ReadLine()
                ' Plain UserId, Password and Host keys are read only from lines with no "E_" or
                ' "L_" anywhere, including in the value. Edition-prefixed keys are handled further
                ' down instead.
                If InStr(line, "E_") Or InStr(line, "L_") Then
                Else
                    If InStr(line, "UserId=") <> 0 Then
                        Dim found As Int16
                        found = line.IndexOf("=")
                        UserId = line.Substring(found + 1)
                        talrevo_user = UserId
                        ' Text boxes are updated as each line is read, so a later line for the
                        ' same setting overwrites the value from an earlier one.
                        txt_talrevo_username.Text = talrevo_user
                    End If
                    If InStr(line, "Password=") <> 0 Then
                        Dim found As Int16
                        found = line.IndexOf("=")
                        ' Plain Password values are used exactly as stored, whereas the prefixed
                        ' and encrypted password keys below pass through Decrypt.
                        Password = line.Substring(found + 1)
                        talrevo_pass = Password
                        txt_talrevo_password.Text = talrevo_pass
                    End If
                    If InStr(line, "Host=") <> 0 Then
                        Dim found As Int16
                        found = line.IndexOf("=")
                        Host = line.Substring(found + 1)
                        txt_talrevo_server.Text = Host
                    End If
                End If


                ' And with the Boolean check is nonzero only when the key is found and check is
                ' True. Passing False leaves the combo's current selection in charge of routing
                ' the credential lines.
                If InStr(line, "talreVo_Version=") And check = True Then
                    Dim found As Int16
                    found = line.IndexOf("=")
                    talreVoVersionType = line.Substring(found + 1)
                    ' "Enterprise" selects index 0 and "Lite" selects index 1; any other text is
                    ' passed to SelectedIndex as read.
                    If talreVoVersionType = "Enterprise" Then
                        talreVoVersionType = 0
                    ElseIf talreVoVersionType = "Lite" Then
                        talreVoVersionType = 1
                    End If
                    cb_talrevo_version.SelectedIndex = talreVoVersionType
                End If
                ' The branch is chosen line by line from the combo's current index, so the version
                ' line must come before the credential lines to route them. Lines read before it
                ' follow whatever was selected beforehand.
                If cb_talrevo_version.SelectedIndex = 0 Then
                    ' With index 0, the E_ values fill the visible fields and text boxes. The L_
                    ' values go into the hold_ fields, so the other edition's credentials are kept
                    ' without being shown.
                    If InStr(line, "E_User_Id=") <> 0 Then
                        Dim found As Int16
                        found = line.IndexOf("=")
                        UserId = line.Substring(found + 1)
                        talrevo_user = UserId
                        txt_talrevo_username.Text = talrevo_user
                    End If
                    If InStr(line, "E_Pass=") <> 0 Then
                        Dim found As Int16
                        found = line.IndexOf("=")
                        Password = line.Substring(found + 1)
                        ' Stored passwords pass through Decrypt with the fixed key; if Decrypt
                        ' throws, the Catch ends the read and the function returns 0.
                        talrevo_pass = Decrypt(Password, "YOUR_ENCRYPTION_KEY")
                        txt_talrevo_password.Text = talrevo_pass
                    End If
                    If InStr(line, "E_Host_IP=") <> 0 Then
                        Dim found As Int16
                        found = line.IndexOf("=")
                        Host = line.Substring(found + 1)
                        txt_talrevo_server.Text = Host
                    End If
                    If InStr(line, "L_User_Id=") <> 0 Then
                        Dim found As Int16
                        found = line.IndexOf("=")
                        UserId = line.Substring(found + 1)
                        ' UserId is overwritten here as well, so after the loop it holds whichever
                        ' user id line came last, not necessarily the one shown.
                        hold_talrevo_user = UserId

                    End If
                    If InStr(line, "L_Pass=") <> 0 Then
                        Dim found As Int16
                        found = line.IndexOf("=")
                        Password = line.Substring(found + 1)
                        hold_talrevo_pass = Decrypt(Password, "YOUR_ENCRYPTION_KEY")

                    End If
                    If InStr(line, "L_Host_IP=") <> 0 Then
                        Dim found As Int16
                        found = line.IndexOf("=")
                        hold_Host = line.Substring(found + 1)

                    End If
                Else
                    ' Any other index mirrors the block above: L_ values become the visible ones
                    ' and E_ values are held.
                    If InStr(line, "L_User_Id=") <> 0 Then
                        Dim found As Int16
                        found = line.IndexOf("=")
                        UserId = line.Substring(found + 1)
                        talrevo_user = UserId
                        txt_talrevo_username.Text = talrevo_user
                    End If
                    If InStr(line, "L_Pass=") <> 0 Then
                        Dim found As Int16
                        found = line.IndexOf("=")
                        Password = line.Substring(found + 1)
                        talrevo_pass = Decrypt(Password, "YOUR_ENCRYPTION_KEY")
                        txt_talrevo_password.Text = talrevo_pass
                    End If
                    If InStr(line, "L_Host_IP=") <> 0 Then
                        Dim found As Int16
                        found = line.IndexOf("=")
                        Host = line.Substring(found + 1)
                        txt_talrevo_server.Text = Host
                    End If
                    If InStr(line, "E_User_Id=") <> 0 Then
                        Dim found As Int16
                        found = line.IndexOf("=")
                        UserId = line.Substring(found + 1)
                        hold_talrevo_user = UserId

                    End If
                    If InStr(line, "E_Pass=") <> 0 Then
                        Dim found As Int16
                        found = line.IndexOf("=")
                        Password = line.Substring(found + 1)
                        hold_talrevo_pass = Decrypt(Password, "YOUR_ENCRYPTION_KEY")

                    End If
                    If InStr(line, "E_Host_IP=") <> 0 Then
                        Dim found As Int16
                        found = line.IndexOf("=")
                        hold_Host = line.Substring(found + 1)

                    End If
                End If

                ' The keys from here on apply whichever edition is selected.
                If InStr(line, "myob_exe=") <> 0 Then
                    Dim found As Int16
                    found = line.IndexOf("=")
                    myob_exe = line.Substring(found + 1)
                    txt_location_of_program_file.Text = myob_exe
                End If
                If InStr(line, "myob_datafile=") <> 0 Then
                    Dim found As Int16
                    found = line.IndexOf("=")
                    myob_datafile = line.Substring(found + 1)
                    txt_location_of_data_file.Text = myob_datafile

                End If
                If InStr(line, "myob_username=") <> 0 Then
                    Dim found As Int16
                    found = line.IndexOf("=")
                    myob_username = line.Substring(found + 1)
                    txt_myob_username.Text = myob_username

                End If
                If InStr(line, "myob_password=") <> 0 Then
                    Dim found As Int16
                    found = line.IndexOf("=")
                    myob_password = line.Substring(found + 1)
                    txt_myob_password.Text = myob_password

                End If
                ' The encrypted password decrypts into the same field and text box as
                ' "myob_password=", so whichever of the two lines comes later in the file wins.
                If InStr(line, "myob_enc_password=") <> 0 Then
                    Dim found As Int16
                    found = line.IndexOf("=")
                    Dim unencrypted_password As String

                    unencrypted_password = line.Substring(found + 1)
                    myob_password = Decrypt(unencrypted_password, "YOUR_ENCRYPTION_KEY")
                    txt_myob_password.Text = myob_password

                End If
                If InStr(line, "myob_company_name=") <> 0 Then
                    Dim found As Int16
                    found = line.IndexOf("=")
                    myob_company_name = line.Substring(found + 1)
                    ' An empty company value shows "Not Selected" in the label, while the field
                    ' itself keeps "".
                    If myob_company_name = "" Then
                        lbl_myob_company_name.Text = "Not Selected"
                    Else
                        lbl_myob_company_name.Text = myob_company_name
                    End If

                End If

                If InStr(line, "Clients=") <> 0 Then
                    Dim found As Int16
                    found = line.IndexOf("=")
                    Clients = line.Substring(found + 1)

                    ' Only the exact value "on" ticks the box and enables the matching view-data
                    ' option. Any other value, including an empty one, clears both. The module
                    ' flags that follow repeat this pattern.
                    If Clients = "on" Then
                        cb_clients.Checked = True
                        rb_vd_clients.Enabled = True
                    Else
                        cb_clients.Checked = False
                        rb_vd_clients.Enabled = False
                    End If
                End If
                If InStr(line, "Suppliers=") <> 0 Then
                    Dim found As Int16
                    found = line.IndexOf("=")
                    Suppliers = line.Substring(found + 1)

                    If Suppliers = "on" Then
                        cb_suppliers.Checked = True
                        rb_vd_suppliers.Enabled = True
                    Else
                        cb_suppliers.Checked = False
                        rb_vd_suppliers.Enabled = False
                    End If
                End If
                If InStr(line, "Employees=") <> 0 Then
                    Dim found As Int16
                    found = line.IndexOf("=")
                    Employees = line.Substring(found + 1)

                    If Employees = "on" Then
                        cb_employees.Checked = True
                        rb_vd_employees.Enabled = True
                    Else
                        cb_employees.Checked = False
                        rb_vd_employees.Enabled = False
                    End If
                End If
                If InStr(line, "Invoices=") <> 0 Then
                    Dim found As Int16
                    found = line.IndexOf("=")
                    Invoices = line.Substring(found + 1)

                    If Invoices = "on" Then
                        cb_invoices.Checked = True
                        rb_vd_invoices.Enabled = True
                    Else
                        cb_invoices.Checked = False
                        rb_vd_invoices.Enabled = False
                    End If
                End If
                If InStr(line, "Payments=") <> 0 Then
                    Dim found As Int16
                    found = line.IndexOf("=")
                    Payments = line.Substring(found + 1)

                    ' The Payments flag enables rb_vd_invoice_payment, so key names and view-data
                    ' controls do not always share a name.
                    If Payments = "on" Then
                        cb_payments.Checked = True
                        rb_vd_invoice_payment.Enabled = True
                    Else
                        cb_payments.Checked = False
                        rb_vd_invoice_payment.Enabled = False
                    End If
                End If

                If InStr(line, "SupplierInv=") <> 0 Then
                    Dim found As Int16
                    found = line.IndexOf("=")
                    SupplierInv = line.Substring(found + 1)

                    If SupplierInv = "on" Then
                        cb_sup_inv.Checked = True
                        rb_vd_supplier_invoice.Enabled = True
                    Else
                        cb_sup_inv.Checked = False
                        rb_vd_supplier_invoice.Enabled = False
                    End If
                End If

                If InStr(line, "Receipts=") <> 0 Then
                    Dim found As Int16
                    found = line.IndexOf("=")
                    Receipts = line.Substring(found + 1)

                    ' The Receipts flag drives the contractor invoice checkbox and its view-data
                    ' option.
                    If Receipts = "on" Then
                        cb_con_inv.Checked = True
                        rb_vd_contractor_inv.Enabled = True
                    Else
                        cb_con_inv.Checked = False
                        rb_vd_contractor_inv.Enabled = False
                    End If
                End If

                If InStr(line, "Jobs=") <> 0 Then
                    Dim found As Int16
                    found = line.IndexOf("=")
                    Jobs = line.Substring(found + 1)

                    If Jobs = "on" Then
                        cb_jobs.Checked = True
                        rb_vd_jobs.Enabled = True
                    Else
                        cb_jobs.Checked = False
                        rb_vd_jobs.Enabled = False
                    End If

                End If
                If InStr(line, "Contractors=") <> 0 Then
                    Dim found As Int16
                    found = line.IndexOf("=")
                    Contractors = line.Substring(found + 1)

                    ' Contractors, Combine_Pays and MultiCurr set only their checkbox; no
                    ' view-data option depends on them.
                    If Contractors = "on" Then
                        cb_contractors.Checked = True
                    Else
                        cb_contractors.Checked = False

                    End If

                End If
                If InStr(line, "Combine_Pays=") <> 0 Then
                    Dim found As Int16
                    found = line.IndexOf("=")
                    combine_payments = line.Substring(found + 1)

                    If combine_payments = "on" Then
                        cb_combine.Checked = True
                    Else
                        cb_combine.Checked = False

                    End If
                End If
                If InStr(line, "MultiCurr=") <> 0 Then
                    Dim found As Int16
                    found = line.IndexOf("=")
                    multi_currency = line.Substring(found + 1)

                    If multi_currency = "on" Then
                        cb_multiple_currencies.Checked = True
                    Else
                        cb_multiple_currencies.Checked = False
                    End If

                End If
                If InStr(line, "Inventory=") <> 0 Then
                    Dim found As Int16
                    found = line.IndexOf("=")
                    Dim temp As String
                    temp = line.Substring(found + 1)

                    ' Inventory is the one flag compared with "yes" rather than "on".
                    If temp = "yes" Then
                        cb_inventory.Checked = True
                    Else
                        cb_inventory.Checked = False

                    End If

                End If
            Loop
        Catch ex As Exception
            MsgBox(ex.Message.ToString)
            Dim ceO As String = "Error Reading Old Settings File: " & ex.Message.ToString
            common.writeLogToTalreVo("", "Error", ceO, 0, "")
            Return (0)
        End Try
        ' Reached only after the whole file has been read; the reader is closed here and 1 is
        ' returned.
        ini_reader.Close()
        Return (1)
    End Function

    'Check for keypress events
    Private Sub KeyDownIntercept(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        ' Alt+F4 sets doClose before calling the close handler and exits, so no other shortcut is
        ' examined for that key press.
        If (e.KeyCode = Keys.F4 And e.Modifiers = Keys.Alt) Then 'ALT+F4 Close Application
            e.Handled = True
            doClose = True
            BurgerCranker_Close(sender, e)
            Exit Sub
        End If
        ' The shortcuts below are filtered by the selected tab, so one key can do different
        ' things. For example, Ctrl+S posts on the main tab, shows selected items on the view data
        ' tab and saves settings on the setup tab.
        If (e.KeyCode = Keys.F And e.Control And Me.DataTab.SelectedTab Is tabMain) Then 'CTRL+f Find users - MAIN TAB
            Search_Data_Click(sender, e)
        End If
        If (e.KeyCode = Keys.L And e.Control And Me.DataTab.SelectedTab Is tabMain) Then 'CTRL+l Load data - MAIN TAB
            btn_load_data_Click(sender, e)
        End If
        If (e.KeyCode = Keys.S And e.Control And Me.DataTab.SelectedTab Is tabMain) Then 'CTRL+s Post Users to database - MAIN TAB
            Post(sender, e)
        End If
        ' Ctrl+C stops running processes on the main tab but chooses the selected items on the
        ' view data tab.
        If (e.KeyCode = Keys.C And e.Control And Me.DataTab.SelectedTab Is tabMain) Then 'CTRL+c Stop Running any current processes - MAIN TAB
            btn_stop_Click(sender, e)
        End If

        ' Not e.Alt keeps plain Ctrl+P, which prints, apart from Ctrl+Alt+P, which opens the
        ' preview.
        If (e.KeyCode = Keys.P And e.Control And Not e.Alt And Me.DataTab.SelectedTab Is tabHistory) Then ' CTRL + p print
            Print(sender, e)
        End If
        If (e.KeyCode = Keys.P And e.Control And e.Alt And Me.DataTab.SelectedTab Is tabHistory) Then ' CTRL + ALT + p print preview
            Print_Preview(sender, e)
        End If
        ' There is no Alt test here, so on the history tab Ctrl+Alt+T opens today's log and also
        ' toggles test mode below.
        If (e.KeyCode = Keys.T And e.Control And Me.DataTab.SelectedTab Is tabHistory) Then ' CTRL + t view today's log
            btn_todaysLogs.PerformClick()
        End If
        If (e.KeyCode = Keys.O And e.Control And Me.DataTab.SelectedTab Is tabHistory) Then ' CTRL + o view older log
            btn_pastLogs.PerformClick()
        End If
        ' ##################### select items DATAGRID - VIEW DATA ########################
        If (e.KeyCode = Keys.C And e.Control And Me.DataTab.SelectedTab Is tabViewData) Then ' CTRL + c view selected items
            Choose_Selected(sender, e)
        End If
        If (e.KeyCode = Keys.A And e.Control And Me.DataTab.SelectedTab Is tabViewData) Then ' CTRL + a select all items
            Select_All_Button(sender, e)
        End If
        If (e.KeyCode = Keys.S And e.Control And Me.DataTab.SelectedTab Is tabViewData) Then ' CTRL + s show selected items
            CheckBox1_CheckedChanged(sender, e)
        End If

        ' ##################### SHORT CUT TO SAVE SETTINGS ########################
        If (e.KeyCode = Keys.S And e.Control And Me.DataTab.SelectedTab Is tabSetup) Then ' CTRL + s save settings
            btn_save_settings.PerformClick()
        End If
        ' Not e.Alt keeps Ctrl+Alt+T on the setup tab for the test mode toggle only.
        If (e.KeyCode = Keys.T And e.Control And Not e.Alt And Me.DataTab.SelectedTab Is tabSetup) Then ' CTRL + T test settings
            btn_test_connection.PerformClick()
        End If
        If (e.KeyCode = Keys.K And e.Control And Me.DataTab.SelectedTab Is tabSetup) Then ' CTRL + K keyboard shortcuts
            btn_keyboardShortcuts.PerformClick()
        End If
        ' ##################### ENABLE TEST MODE ########################

        If (e.KeyCode = Keys.T And e.Alt And e.Control) Then ' CTRL + ALT + T toggle test mode
            ' The direction comes from cb_testmode.Checked, so each Ctrl+Alt+T flips every listed
            ' control between the two branches, on any tab.
            If cb_testmode.Checked = False Then
                cb_testmode.Visible = True
                cb_testmode.Checked = True
                Me.Text = "MYOB Accounting Link - Version " & LargeRevision & "." & SmallRevision & " - " & "TEST MODE"
                btn_matchIDs_wizard.Visible = True
                btn_compare_report.Visible = True
                lbl_test_history.Visible = True
                lbl_test_main.Visible = True
                lbl_test_setup.Visible = True
                lbl_test_viewdata.Visible = True
                Label14.Visible = True
                cb_enable_verbose.Visible = True ' show the verbose box
                lbl_installation_path.Visible = True
                btn_show_xml_data.Visible = True

                fix_inventory.Visible = True
                fix_inventory_date.Visible = True

                fix_inventory_date2.Visible = True
                Label15.Visible = True
                Label16.Visible = True
                cb_skipRecordsCheck.Visible = True
                cb_skipAlreadyMatched.Visible = True
                ' The extra match checkbox is shown only when V11 is set, while the off branch
                ' hides it in every case.
                If V11 = True Then
                    cb_dosimPROMatch.Visible = True
                End If
            Else
                cb_testmode.Checked = False
                cb_testmode.Visible = False
                lbl_test_history.Visible = False
                lbl_test_main.Visible = False
                lbl_test_setup.Visible = False
                lbl_test_viewdata.Visible = False
                btn_matchIDs_wizard.Visible = False
                btn_compare_report.Visible = False
                ' Turning test mode off also resets the four tab colours to white, undoing the
                ' colour debug mode sets. Turning it on leaves colours alone.
                tabMain.BackColor = System.Drawing.Color.White
                tabHistory.BackColor = System.Drawing.Color.White
                tabSetup.BackColor = System.Drawing.Color.White
                tabViewData.BackColor = System.Drawing.Color.White
                Me.Text = "MYOB Accounting Link - Version " & LargeRevision & "." & SmallRevision
                Label14.Visible = False
                lbl_installation_path.Visible = False
                cb_enable_verbose.Visible = False ' hide the verbose box
                btn_show_xml_data.Visible = False
                fix_inventory.Visible = False
                fix_inventory_date.Visible = False

                fix_inventory_date2.Visible = False
                Label15.Visible = False
                Label16.Visible = False
                cb_skipRecordsCheck.Visible = False
                cb_skipAlreadyMatched.Visible = False
                cb_dosimPROMatch.Visible = False
            End If
        End If
        If debug = True And e Is Nothing Then
            Return
        End If

        ' ##################### ENABLE DEBUG MODE ########################


        If (e.KeyCode = Keys.D And e.Alt And e.Control And e.Shift) Then ' CTRL + ALT + SHIFT + D toggle debug mode
            ' Debug mode is toggled by cb_debug.Checked and switches test mode on with it, so
            ' enabling debug also shows the test checkbox ticked.
            If cb_debug.Checked = False Then
                cb_testmode.Visible = True
                cb_testmode.Checked = True
                cb_debug.Visible = True
                cb_debug.Checked = True

                ' Inserting at index 4 needs at least four pages already in DataTab. The off
                ' branch removes whatever page sits at index 4, which is TempTab only while the
                ' page order is unchanged.
                DataTab.TabPages.Insert(4, TempTab)
                tabMain.BackColor = System.Drawing.Color.PapayaWhip
                tabHistory.BackColor = System.Drawing.Color.PapayaWhip
                tabSetup.BackColor = System.Drawing.Color.PapayaWhip
                tabViewData.BackColor = System.Drawing.Color.PapayaWhip
                tabAdvanced.BackColor = System.Drawing.Color.PapayaWhip
                Me.Text = "MYOB Accounting Link - Version " & LargeRevision & "." & SmallRevision & " - " & "DEBUG MODE"
                Label14.Visible = True
                lbl_installation_path.Visible = True
                btn_show_xml_data.Visible = True
                debug = True
                ' The state is also written out through iniSave, with "1" here and "0" when debug
                ' is turned off.
                common.iniSave("DEBUG", "ON", "1")
                ShowSQLStatementToolStripMenuItem.Visible = True
            Else
                cb_testmode.Checked = False
                cb_testmode.Visible = False
                cb_debug.Visible = False
                cb_debug.Checked = False

                tabMain.BackColor = System.Drawing.Color.White
                tabHistory.BackColor = System.Drawing.Color.White
                tabSetup.BackColor = System.Drawing.Color.White
                tabViewData.BackColor = System.Drawing.Color.White
                tabAdvanced.BackColor = System.Drawing.Color.White

                Me.Text = "MYOB Accounting Link - Version " & LargeRevision & "." & SmallRevision
                Label14.Visible = False
                lbl_installation_path.Visible = False
                btn_show_xml_data.Visible = False
                debug = False
                common.iniSave("DEBUG", "ON", "0")
                ShowSQLStatementToolStripMenuItem.Visible = False
                Try
                    ' RemoveAt throws when there is no page at index 4. The exception is ignored
                    ' so that turning debug off still completes.
                    DataTab.TabPages.RemoveAt(4)

                Catch ex As System.Exception

                End Try
            End If
        End If
    End Sub

    ' Get the current processor architecture information
    Function getWMIInfo()
        ' Returns the AddressWidth of the first processor WMI reports, for example 32 or 64. If no
        ' processor is listed, or the query fails and is logged, it returns "", so callers get
        ' either a number or an empty string.
        Try
            Dim searchProcessor As New System.Management.ManagementObjectSearcher("select * from Win32_Processor")
            For Each processor_Info In searchProcessor.Get()
                Return (processor_Info.GetPropertyValue("AddressWidth"))
            Next
        Catch ex As Exception
            Dim ceO As String = "Error reading the Address width of the Win32 Processor (via Management Object Searcher in winAPI): " & ex.Message
            common.writeLogToTalreVo("", "Error", ceO, 0, "")
            Return ""
        End Try
        Return ""
    End Function

End Class
