' Runs the one-time link between MYOB cards and talreVo records as one click handler on the UI
' thread, with Application.DoEvents calls between steps so the form keeps repainting. Control
' passes through a confirmation dialog built from the option check boxes. Then, for each ticked
' card type, it runs an existence check in talreVo, reads MYOB over the shared m_objOdbcConn, and
' searches or creates each record to fill a NewCardInfo list. Only after every ticked type has
' been read does step 2 open MYOBConnectionUpdateIDs and push each list back into MYOB's import
' tables. Failed batches set write_errorfile, which calls LockMeDown once both steps finish, and
' the option boxes are cleared before the closing message.
Imports System.IO
Imports System.Security
Imports System.Security.Cryptography
Imports Newtonsoft.Json
Imports System.Data.Odbc
Imports System.Runtime.InteropServices
Imports MYOBenterprise.TaxCode

Partial Public Class AccountingLinkMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads the active MYOB cards for each ticked type and matches or creates each one in talreVo.
    ''' It then writes the IDs back into MYOB through its import tables in batches of 200. Any batch
    ''' that fails is written to text files in settingsPath for manual import.
    ''' </summary>
    Private Sub Initial_Import(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_initial_import.Click
        'the idea with this function is to get MYOB records and dump them into talreVo to establish a link between the two
        'it should be clear that if used incorrectly it will just double up the database, not good
        'code will only run if the client or supplier tables in talreVo are both empty (for that business) - prevents duplication
        If cb_talrevo_company.Enabled AndAlso cb_talrevo_company.Text = "" Then
            ' This check only blocks when the combo box is enabled and its text is empty; with the
            ' combo box disabled, the run goes ahead whatever its text is.
            MsgBox("Please select a talreVo company from the Main tab before doing an initial import")
            Exit Sub
        End If

        Dim initial_import_search_clients_exist As Boolean
        Dim initimp_result As DialogResult
        Dim thismsg As String
        Dim translist As New ArrayList()
        Dim translist_str As String = ""

        ' Collects the ticked types only for the wording of the warning. For example, ticking
        ' Clients and Employees gives "Clients or Employees". With none ticked the string is empty
        ' and every import block below is skipped, so the run only opens the write-back connection
        ' and reports that it finished.
        If cb_clients.Checked = True Then
            translist.Add("Clients")
        End If
        If cb_suppliers.Checked = True Then
            translist.Add("Suppliers")
        End If
        If cb_employees.Checked = True Then
            translist.Add("Employees")
        End If

        translist_str = String.Join(" or ", translist.ToArray())

        thismsg = ""
        ' The warning is built up piece by piece so it lists only the options in force, and the
        ' dialog below is the one point where the user can still stop the run.
        thismsg = "Please read the following carefully before proceeding." + vbNewLine + vbNewLine + "If used incorrectly, this process could cause duplication of records in talreVo." + vbNewLine + vbNewLine + "This Process Will:"
        thismsg = thismsg & vbNewLine & " - Copy all Active Cards from MYOB into talreVo."

        If cb_dosimPROMatch.Checked = True Then
            thismsg = thismsg & vbNewLine & "   - Query talreVo for each MYOB record to see if there is a record that matches by name, and will update the Card ID in MYOB if one is found.  Warning: This will severaly impact the time that it will take for this process to run"
        End If

        If cb_skipAlreadyMatched.Checked = True Then
            thismsg = thismsg & vbNewLine & "   - Ignore any records in MYOB that has an exisiting CardID that appears to have already being matched. ie starts with CLI (for Clients), SUP or CON (for Suppliers) or EMP (for employees)."
        End If

        ' The "only run if you have no" warning appears only when all three option boxes are
        ' clear. The "run even if" warning appears only with cb_skipRecordsCheck ticked, so at
        ' most one of the two is ever shown.
        If cb_dosimPROMatch.Checked = False And cb_skipAlreadyMatched.Checked = False And cb_skipRecordsCheck.Checked = False Then
            thismsg = thismsg & vbNewLine & vbNewLine & "Warning: This process will only run if you have no " & translist_str & " in talreVo."
        End If

        If cb_skipRecordsCheck.Checked = True Then
            thismsg = thismsg & vbNewLine & vbNewLine & "Warning: This process will run even if you have existing " & translist_str & " in talreVo."
        End If

        thismsg = thismsg & vbNewLine & vbNewLine & "Warning: This process will overwrite ALL CardIDs from active cards in MYOB.  Those not matched will be updated with the MYOB Card Record ID to ensure that they are unique." & vbNewLine & vbNewLine & "Do you wish to continue?"

        ' This is how I'm going to display the estimated time for completion
        totalTimeUpdateBGWorker = New ComponentModel.BackgroundWorker
        ' The timer and background worker that report estimated time are wired up and started
        ' before the confirmation dialog is shown.
        AddHandler totalTimeUpdateBGWorker.DoWork, AddressOf totalTimeUpdateBGWorker_DoWork
        AddHandler totalTimeUpdateBGWorker.RunWorkerCompleted, AddressOf totalTimeUpdateBGWorker_Completed
        AddHandler thisTimer.Tick, AddressOf thisTimer_Tick
        ' This must be True for the CancelAsync call at the end of the handler, because
        ' BackgroundWorker.CancelAsync raises InvalidOperationException when cancellation is not
        ' supported.
        totalTimeUpdateBGWorker.WorkerSupportsCancellation = True

        ' thisStopwatch starts here, before the dialog, so the elapsed time read at the end also
        ' counts the time the confirmation dialog stayed open.
        thisTimer.Start()
        thisStopwatch.Start()
        totalTimeUpdateBGWorker.RunWorkerAsync()

        ' With YesNo buttons the result is either Yes or No, and a No answer leaves the handler at
        ' the next step before any file is deleted or any record is read.
        initimp_result = MessageBox.Show(thismsg, "Initial Import Warning", MessageBoxButtons.YesNo, MessageBoxIcon.Hand)

        If initimp_result = DialogResult.No Then
            Exit Sub
        End If

        ' Clears form state left by an earlier run. import_string is printed in the closing
        ' message, and initial_import_progress collects the per-record failure lines written in
        ' step 1.
        import_string = ""
        initial_import_progress.Clear()
        initial_import_search_clients_exist = False
        lbl_estimatedTime.Text = ""

        ' Deletes the previous import log file
        Dim comp_selected As Integer
        Dim importLogCompanyName As String
        If cb_talrevo_company.Items.Count > 0 Then
            comp_selected = cb_talrevo_company.SelectedIndex
            importLogCompanyName = cb_talrevo_company.Items.Item(comp_selected).ToString
            ' The company name has spaces changed to underscores. For example, "North Side
            ' Plumbing" gives talreVo_to_MYOB_importlog_North_Side_Plumbing.txt. It reads the
            ' selected item, so an item must be selected whenever the list has entries.
            If System.IO.File.Exists(settingsPath & "\talreVo_to_MYOB_importlog_" & importLogCompanyName.Replace(" ", "_") & ".txt") = True Then System.IO.File.Delete(settingsPath & "\talreVo_to_MYOB_importlog_" & importLogCompanyName.Replace(" ", "_") & ".txt")
        ElseIf System.IO.File.Exists(settingsPath & "\talreVo_to_MYOB_importlog.txt") = True Then
            ' With no companies listed, the log name has no company suffix, which matches the name
            ' the closing message gives when the list is empty.
            System.IO.File.Delete(settingsPath & "\talreVo_to_MYOB_importlog.txt")
        End If

        ' The No answer has already left the handler, so this block always runs once the user
        ' confirms.
        If initimp_result = DialogResult.Yes Then

            ' All work below runs on the UI thread, so DoEvents is what lets the import panel, and
            ' later the labels and progress bar, repaint between steps.
            panel_import.Visible = True
            Application.DoEvents()

            Dim clientExist As String
            Dim supplierExist As String
            Dim employeeExist As String
            Dim thisconn_str As String

            ' Start the initial import process
            Dim clients_imported As Boolean
            Dim suppliers_imported As Boolean
            Dim employees_imported As Boolean

            ' Each flag becomes True only when its type passed the existence check and was read
            ' from MYOB without error. A False flag skips that type's talreVo loop, leaving its
            ' card list with only what the MYOB reader put in it.
            clients_imported = False
            suppliers_imported = False
            employees_imported = False

            ' Each card list is handed to its MYOB reader and also filled by the talreVo loops,
            ' and step 2 writes back every entry it holds. Customers, Suppliers and Employees
            ' start as empty lists, so a skipped type adds zero to the progress totals.
            Dim new_clientcardlist As Generic.IList(Of NewCardInfo) = New Generic.List(Of NewCardInfo)
            Dim new_suppliercardlist As Generic.IList(Of NewCardInfo) = New Generic.List(Of NewCardInfo)
            Dim new_employeecardlist As Generic.IList(Of NewCardInfo) = New Generic.List(Of NewCardInfo)
            Dim ClientCount As Integer = 0
            Dim SupplierCount As Integer = 0
            Dim EmployeeCount As Integer = 0
            Dim thisClient As MYOBCustomer
            Dim thisSupplier As MYOBSupplier
            Dim thisEmployee As MYOBEmployee
            Dim Customers As Generic.IList(Of MYOBCustomer) = New Generic.List(Of MYOBCustomer)
            Dim Suppliers As Generic.IList(Of MYOBSupplier) = New Generic.List(Of MYOBSupplier)
            Dim Employees As Generic.IList(Of MYOBEmployee) = New Generic.List(Of MYOBEmployee)
            Dim bulk_talreVo_ID As String
            Dim totalIDChangeCount As Integer
            Dim subtotalIDChangeCount As Integer
            Dim completed_percentage As Integer
            Dim elapsedTime As TimeSpan
            Dim build_sql_insert As String = ""
            Dim stopwatch As New System.Diagnostics.Stopwatch

            ' client_success is shared by all three types. It starts True for customers, is set
            ' back to True at the start of the supplier and employee blocks, and is cleared by any
            ' connection or read failure in the current block.
            Dim client_success As Boolean = True

            ' For example, with V11 True the URL becomes webaddress followed by
            ' "/api/?input=json"; otherwise the "/staff/interface/" path is used. Every create
            ' call in step 1 receives this same URL.
            Dim baseURL As String = webaddress
            If V11 = True Then
                baseURL &= "/api/"
            Else
                baseURL &= "/staff/interface/"
            End If
            Dim write_file_name As String
            Dim new_cardid As String
            Dim write_line As String

            new_cardid = ""
            baseURL &= "?input=json"

            '############################################################
            'Customer Import
            '############################################################

            If cb_clients.Checked = True Then
                'Check if clients from your talreVo database
                If cb_skipRecordsCheck.Checked = True Then
                    ' Skipping the check forces "no", so customers are imported whether or not
                    ' talreVo already has some.
                    clientExist = "no"
                Else
                    ' The check returns "no", "yes" or "unknown". Only "no" reads customers; any
                    ' other string falls through all three branches below, so the type is skipped
                    ' without a message.
                    clientExist = common.client_exist()
                End If

                If clientExist = "no" Then
                    ' myobCS("") gives the connection string used for reading. Step 2 writes back
                    ' through a different connection built from myobCS("recordID").
                    thisconn_str = myobCS("")
                    txttoadd = "Initial Import of Customers" & vbNewLine

                    ' The manual import file for this type is deleted up front, so a file left
                    ' after the run holds only this run's failed batches. If the delete fails, the
                    ' error is logged and the whole handler ends before any MYOB read.
                    write_file_name = "\myobClientIDUpdate.txt"
                    Try
                        ' Delete the existing export file before we start
                        If System.IO.File.Exists(settingsPath + write_file_name) = True Then System.IO.File.Delete(settingsPath + write_file_name)
                    Catch ex As Exception
                        txttoadd = "Problem accessing directory to write Export File. " & ex.Message
                        common.writeLogToTalreVo("", "Error", txttoadd, 0, "")
                        Exit Sub
                    End Try

                    ' Need to connect to the MYOB company
                    Try
                        ' m_objOdbcConn is one connection reused for all three types, so it is
                        ' opened here and closed again after the read. A failed open clears
                        ' client_success, which keeps this type's talreVo loop from running.
                        m_objOdbcConn.ConnectionString = thisconn_str
                        m_objOdbcConn.Open()
                    Catch ex As Exception
                        client_success = False
                        m_objOdbcConn.Close()
                    End Try


                    ' execute the connection to get the client information from MYOB and write it into talreVo
                    Try
                        lbl_import_status.Text = "Processing Customer information from MYOB...."
                        Application.DoEvents()
                        ' The reader uses the open connection and returns the customers to
                        ' process. If it throws, Customers keeps its empty list and
                        ' clients_imported ends up False.
                        Customers = getMYOBCLients(m_objOdbcConn, new_clientcardlist)
                        m_objOdbcConn.Close()
                    Catch ex As Exception
                        client_success = False
                        common.writeLogToTalreVo("", "Error getting Clients from MYOB", ex.Message, 0, "")
                        m_objOdbcConn.Close()

                    End Try

                    ' This flag now says whether the MYOB read succeeded. It decides whether the
                    ' talreVo loop below runs for customers.
                    clients_imported = client_success

                ElseIf clientExist = "yes" Then
                    MsgBox("Clients already exist in talreVo. Client import will terminate.", Title:="Client import")
                ElseIf clientExist = "unknown" Then
                    MsgBox("Can't determine if clients already exist in talreVo. Client import will terminate.", Title:="Client import")

                End If
            End If

            '############################################################
            'Supplier Import
            '############################################################

            If cb_suppliers.Checked = True Then
                'Check if suppliers from your talreVo database
                If cb_skipRecordsCheck.Checked = True Then
                    supplierExist = "no"
                Else
                    ' This gives the same three-way answer as the customer check. "yes" and
                    ' "unknown" only show a message and leave suppliers_imported False.
                    supplierExist = common.supplier_exist()
                End If

                If supplierExist = "no" Then

                    ' Reset so that a customer read failure does not also block suppliers.
                    client_success = True
                    thisconn_str = myobCS("")
                    txttoadd = "Initial Import of Suppliers" & vbNewLine

                    ' Suppliers have their own manual import file, so this delete leaves the
                    ' customer file untouched.
                    write_file_name = "\myobSupplierIDUpdate.txt"

                    Try
                        ' Delete the existing export file before we start
                        If System.IO.File.Exists(settingsPath + write_file_name) = True Then System.IO.File.Delete(settingsPath + write_file_name)
                    Catch ex As Exception
                        txttoadd = "Problem accessing directory to write Export File. " & ex.Message
                        common.writeLogToTalreVo("", "Error", txttoadd, 0, "")
                        Exit Sub
                    End Try

                    ' Need to connect to the MYOB company
                    Try
                        m_objOdbcConn.ConnectionString = thisconn_str
                        m_objOdbcConn.Open()
                    Catch ex As Exception
                        client_success = False
                        m_objOdbcConn.Close()
                    End Try

                    ' execute the connection to get the supplier information from MYOB and write it into talreVo
                    Try
                        lbl_import_status.Text = "Processing Supplier information from MYOB...."
                        Application.DoEvents()
                        ' If the open above failed, this read runs on a closed connection; any
                        ' exception lands in the catch and clears the supplier flag.
                        Suppliers = getMYOBSuppliers(m_objOdbcConn, new_suppliercardlist)
                        m_objOdbcConn.Close()
                    Catch ex As Exception
                        client_success = False
                        common.writeLogToTalreVo("", "Error getting Suppliers from MYOB", ex.Message, 0, "")
                        m_objOdbcConn.Close()
                    End Try

                    suppliers_imported = client_success
                ElseIf supplierExist = "yes" Then
                    MsgBox("Suppliers already exist in talreVo. Supplier import will terminate.", Title:="Supplier import")
                ElseIf supplierExist = "unknown" Then
                    MsgBox("Can't determine if suppliers already exist in talreVo. Supplier import will terminate.", Title:="Supplier import")
                End If
            End If
            '############################################################
            'Employee Import
            '############################################################

            If cb_employees.Checked = True Then
                'check if employees from your talreVo database
                If cb_skipRecordsCheck.Checked = True Then
                    employeeExist = "no"
                Else
                    ' Same three-way answer as the customer and supplier checks; only "no" goes on
                    ' to read employees.
                    employeeExist = common.employee_exist()
                End If

                If employeeExist = "no" Then

                    ' Reset so that a failure in an earlier type does not carry over to employees.
                    client_success = True
                    thisconn_str = myobCS("")
                    txttoadd = "Initial Import of Employees" & vbNewLine

                    write_file_name = "\myobEmployeeIDUpdate.txt"

                    Try
                        ' Delete the existing export file before we start
                        If System.IO.File.Exists(settingsPath + write_file_name) = True Then System.IO.File.Delete(settingsPath + write_file_name)
                    Catch ex As Exception
                        txttoadd = "Problem accessing directory to write Export File. " & ex.Message
                        common.writeLogToTalreVo("", "Error", txttoadd, 0, "")
                        Exit Sub
                    End Try

                    ' Need to connect to the MYOB company
                    Try
                        m_objOdbcConn.ConnectionString = thisconn_str
                        m_objOdbcConn.Open()
                    Catch ex As Exception
                        client_success = False
                        m_objOdbcConn.Close()
                    End Try

                    ' execute the connection to get the employee information from MYOB and write it into talreVo
                    Try
                        lbl_import_status.Text = "Processing Employee information from MYOB...."
                        Application.DoEvents()
                        ' On success Employees holds the cards to process; on failure it stays the
                        ' empty list it started as.
                        Employees = getMYOBEmployees(m_objOdbcConn, new_employeecardlist)
                        m_objOdbcConn.Close()
                    Catch ex As Exception
                        client_success = False
                        common.writeLogToTalreVo("", "Error getting Employees from MYOB", ex.Message, 0, "")
                        m_objOdbcConn.Close()
                    End Try

                    employees_imported = client_success

                ElseIf employeeExist = "yes" Then
                    MsgBox("Employees already exist in talreVo. Employee import will terminate.", Title:="Employee import")
                ElseIf employeeExist = "unknown" Then
                    MsgBox("Can't determine if Employees already exist in talreVo. Employee import will terminate.", Title:="Employee import")
                End If
            End If

            bulk_talreVo_ID = ""
            write_line = ""

            Try
                ' An extra close covers any read path that left the shared connection open;
                ' closing an already closed connection does no harm, and any error here is
                ' ignored.
                m_objOdbcConn.Close()
            Catch ex As Exception

            End Try

            ' Step 1 sizes the bar to every card read across the ticked types. The bar moves once
            ' per record in the three loops below, so all types share one 0-to-total scale and the
            ' step-1 percentage runs across them.
            totalIDChangeCount = Customers.Count + Suppliers.Count + Employees.Count
            ProgressBar2.Maximum = totalIDChangeCount
            ProgressBar2.Style = ProgressBarStyle.Blocks
            ProgressBar2.Value = 0
            ProgressBar2.Refresh()
            ' thisStopwatch is already running, so this Start call does not change it. The local
            ' stopwatch times only the talreVo phase.
            thisStopwatch.Start()
            stopwatch.Start()
            Dim record_found As Boolean = False

            If clients_imported = True Then
                For Each thisClient In Customers
                    ' clients_imported was already True to enter the loop and is reused as a
                    ' per-record "create this one" flag. It is set back to True at the top of each
                    ' pass and cleared only when a talreVo match is found. record_found is reset
                    ' alongside it, so it describes only the current customer.
                    clients_imported = True
                    record_found = False

                    Try
                        Try
                            ' The inner try ignores a value past the bar's Maximum, so a progress
                            ' error cannot send the record to the failure branch.
                            ProgressBar2.Value += 1
                        Catch ex As Exception

                        End Try
                        ' For example, record 37 of 150 gives 37 / 150 * 100 = 24.67, which CInt
                        ' rounds to 25. The divisor cannot be zero here, because the loop only
                        ' runs when at least one record was read.
                        completed_percentage = CInt((ProgressBar2.Value / totalIDChangeCount) * 100)
                        lbl_estimatedTime.Text = "Percentage Complete: (Step 1 of 2): " + completed_percentage.ToString("d0") + "%"
                        lbl_import_status.Text = "Inserting Customer " & thisClient.Name & " into talreVo" + vbNewLine + vbNewLine + "Record " & ProgressBar2.Value & " of " & totalIDChangeCount
                        Refresh()
                        Application.DoEvents()

                        'Checking whether the client is in the talreVo database
                        '------------------------------------------------------------------------
                        If cb_dosimPROMatch.Checked = True Then 'changed this from clientExist to cb_dosimPROMatch.Checked, 13.03.18 as this field was blank
                            ' The search runs only with cb_dosimPROMatch ticked, one talreVo query
                            ' per customer. When it is not ticked, every customer goes straight to
                            ' the create call below.
                            bulk_talreVo_ID = searchClient(thisClient)

                            ' A non-empty ID means talreVo already has this name. The insert is
                            ' skipped and the found ID is kept instead.
                            If Not String.IsNullOrEmpty(bulk_talreVo_ID) Then
                                clients_imported = False
                                record_found = True
                            End If

                        End If

                        '------------------------------------------------------------------------
                        If clients_imported = True Then
                            'if client is imported
                            bulk_talreVo_ID = doClientImportIntosimPRO(thisClient, baseURL, ClientCount)

                        End If

                    Catch ex As Exception
                        ' A failure in the search or in the create is logged against the
                        ' customer's name at level 3 and added as a "Failed" line in
                        ' initial_import_progress. The loop then carries on to the next customer.
                        txttoadd = ex.Message
                        common.writeLogToTalreVo(thisClient.Name, "MYOB Customer", txttoadd, 3, "")
                        initial_import_progress.AppendText(">> Customer: " & thisClient.Name & " - Failed <<" & vbNewLine)
                    End Try

                    ' This runs for every customer whether or not the steps above succeeded, so
                    ' each customer read from MYOB gets a NewCardInfo entry and is written back in
                    ' step 2. record_found tells addNewClientCardID whether the ID came from a
                    ' match or from a newly created talreVo record.
                    new_clientcardlist.Add(addNewClientCardID(thisClient, bulk_talreVo_ID, record_found)) '  send both client name and ID so the txt file is easier to read in future

                Next
            End If

            If suppliers_imported = True Then
                For Each thisSupplier In Suppliers
                    ' Same per-record reuse of the flag as in the customer loop: True means
                    ' create, and False means a match was found.
                    suppliers_imported = True
                    record_found = False

                    Try
                        Try
                            ProgressBar2.Value += 1
                        Catch ex As Exception

                        End Try
                        elapsedTime = stopwatch.Elapsed
                        completed_percentage = CInt((ProgressBar2.Value / totalIDChangeCount) * 100)
                        lbl_estimatedTime.Text = "Percentage Complete: (Step 1 of 2): " + completed_percentage.ToString("d0") + "%"
                        lbl_import_status.Text = "Inserting Supplier " & thisSupplier.Name & " into talreVo" + vbNewLine + vbNewLine + "Record " & ProgressBar2.Value & " of " & totalIDChangeCount
                        Refresh()
                        Application.DoEvents()

                        'Checking whether the supplier is in the talreVo database
                        '------------------------------------------------------------------------
                        If cb_dosimPROMatch.Checked = True Then 'changed this from supplierExist to cb_dosimPROMatch.Checked, 13.03.18 as this field was blank
                            ' A non-empty result means talreVo already holds this supplier. The
                            ' create call below is then skipped, and the found ID is what gets
                            ' written back.
                            bulk_talreVo_ID = searchSupplier(thisSupplier)

                            If Not String.IsNullOrEmpty(bulk_talreVo_ID) Then
                                suppliers_imported = False
                                record_found = True
                            End If

                        End If
                        '------------------------------------------------------------------------
                        If suppliers_imported = True Then
                            ' Creates the supplier in talreVo and keeps the returned ID for the
                            ' MYOB write-back.
                            bulk_talreVo_ID = doSupplierImportIntosimPRO(thisSupplier, baseURL, SupplierCount)
                        End If

                    Catch ex As Exception
                        ' Logged at level 3 against the supplier's name; the supplier still
                        ' reaches the card list below.
                        txttoadd = ex.Message
                        common.writeLogToTalreVo(thisSupplier.Name, "MYOB Supplier", txttoadd, 3, "")
                        initial_import_progress.AppendText(">> Supplier: " & thisSupplier.Name & " - Failed <<" & vbNewLine)
                    End Try

                    ' Runs for every supplier, success or failure, so the card list has one entry
                    ' per supplier read from MYOB in addition to any entries the reader added.
                    new_suppliercardlist.Add(addNewSupplierCardID(thisSupplier, bulk_talreVo_ID, record_found)) '  send both supplier name and ID so the txt file is easier to read in future

                Next
            End If

            If employees_imported = True Then
                For Each thisEmployee In Employees

                    ' Same per-record flag handling as for customers and suppliers.
                    employees_imported = True
                    record_found = False

                    Try
                        Try
                            ProgressBar2.Value += 1
                        Catch ex As Exception

                        End Try

                        completed_percentage = CInt((ProgressBar2.Value / totalIDChangeCount) * 100)
                        lbl_estimatedTime.Text = "Percentage Complete: (Step 1 of 2): " + completed_percentage.ToString("d0") + "%"
                        lbl_import_status.Text = "Inserting Employee '" & thisEmployee.Name & "' into talreVo" + vbNewLine + vbNewLine + "Record " & ProgressBar2.Value & " of " & totalIDChangeCount
                        Refresh()
                        Application.DoEvents()

                        'Checking whether the employee is in the talreVo database
                        '------------------------------------------------------------------------
                        If cb_dosimPROMatch.Checked = True Then
                            ' Runs only with cb_dosimPROMatch ticked. A non-empty ID marks a
                            ' match, which skips the create call.
                            bulk_talreVo_ID = searchEmployee(thisEmployee)

                            If Not String.IsNullOrEmpty(bulk_talreVo_ID) Then
                                employees_imported = False
                                record_found = True
                            End If

                        End If
                        '------------------------------------------------------------------------
                        If employees_imported = True Then
                            ' Creates the employee in talreVo and keeps the returned ID for step
                            ' 2.
                            bulk_talreVo_ID = doEmployeeImportIntosimPRO(thisEmployee, baseURL, EmployeeCount)

                        End If

                    Catch ex As Exception
                        ' Logged at level 3 against the employee's name and listed in
                        ' initial_import_progress.
                        txttoadd = ex.Message
                        common.writeLogToTalreVo(thisEmployee.Name, "MYOB Employee", txttoadd, 3, "")
                        initial_import_progress.AppendText(">> Employee: " & thisEmployee.Name & " - Failed <<" & vbNewLine)
                    End Try

                    ' Every employee read from MYOB is added to the card list, whether or not the
                    ' talreVo steps succeeded.
                    new_employeecardlist.Add(addNewEmployeeCardID(thisEmployee, bulk_talreVo_ID, record_found)) '  send both employee name and ID so the txt file is easier to read in future

                Next
            End If

            ' The local stopwatch is stopped and reset, so step 2 times from zero when it starts
            ' again.
            stopwatch.Stop()
            stopwatch.Reset()

            Try
                m_objOdbcConn.Close()
                ' The update connection is closed first because OdbcConnection only accepts a new
                ' ConnectionString while it is closed.
                MYOBConnectionUpdateIDs.Close()
            Catch ex As Exception
            End Try

            ' Write-back uses its own connection, built with the "recordID" variant of the
            ' connection string. An open failure is logged, and every batch below then fails into
            ' the manual import files.
            thisconn_str = myobCS("recordID")
            ' The "recordID" variant of the connection string is used only for the write-back into
            ' the MYOB import tables.
            MYOBConnectionUpdateIDs.ConnectionString = thisconn_str
            Try
                MYOBConnectionUpdateIDs.Open()
            Catch ex As Exception
                common.writeLogToTalreVo("", "Error", ex.Message, 0, "")
            End Try
            ' One command object is reused for every insert in step 2, and its Transaction is
            ' replaced before each execution.
            Dim commandCardUpdate As New OdbcCommand
            commandCardUpdate = MYOBConnectionUpdateIDs.CreateCommand

            ' Mass update of CardID in MYOB
            subtotalIDChangeCount = new_clientcardlist.Count + new_suppliercardlist.Count + new_employeecardlist.Count
            ' Step 2 restarts the bar on the sizes of the card lists. These include any entries
            ' the MYOB readers added, so this total can differ from the step-1 total.
            ProgressBar2.Maximum = subtotalIDChangeCount
            ProgressBar2.Style = ProgressBarStyle.Blocks
            ProgressBar2.Value = 0
            ProgressBar2.Refresh()
            stopwatch.Start()

            ' write_errorlist and write_errorlist2 collect manual import lines for the current
            ' type. rollbackCardUpdate holds the cards of the batch being built, and
            ' failed_CardUpdate holds a copy of each batch whose insert failed.
            Dim write_errorlist As New ArrayList()
            Dim write_errorlist2 As New ArrayList()
            Dim failure_count_max As Integer = 200    ' This is the number of records I am going to update before trying to commit
            Dim failure_count As Integer = 0
            Dim completed_cards_count As Integer = 0
            Dim BulkUpdateCardIDs As New ArrayList()
            Dim BulkUpdateRecordIDs As New ArrayList()
            Dim rollbackCardUpdate As New ArrayList()
            Dim failed_CardUpdate As New ArrayList()
            ' write_errorfile is never reset between types, so a failed batch in any type locks
            ' the program once the run ends.
            Dim write_errorfile As Boolean = False
            Dim CardIDsAdded As New ArrayList()
            Dim tbl_column_name As String

            If newGenODBC = True Then
                ' newGenODBC decides the name of the record ID column in the import tables, and
                ' both inserts of every batch use it.
                tbl_column_name = "CardRecordID"
            Else
                tbl_column_name = "RecordID"
            End If

            ' Adding new cards to client ID list and updating MYOB
            If new_clientcardlist.Count > 0 Then 'check if any as new conds have been found
                For Each thisRecord In new_clientcardlist
                    ' failure_count counts the cards in the current batch and is zeroed at each
                    ' flush. completed_cards_count counts the whole type and detects the last
                    ' card.
                    failure_count += 1
                    completed_cards_count += 1
                    rollbackCardUpdate.Add(thisRecord)
                    ' Each card adds one placeholder row: a CardID of "Record" followed by its
                    ' RecordID, keyed on that RecordID, so every active card gets a unique CardID
                    ' even when talreVo gave none. Single quotes are doubled so a quote inside an
                    ' ID stays inside the SQL literal; RecordID 57 gives ('Record57','57').
                    BulkUpdateCardIDs.Add("('Record" + Replace(thisRecord.RecordID, "'", "''") + "','" + Replace(thisRecord.RecordID, "'", "''") + "')")      ' add cards to updateCardID list for update on MYOB side ("UID','CardID')
                    ' Preparing the CardIDs import list
                    If Not String.IsNullOrEmpty(thisRecord.CardID) AndAlso Not CardIDsAdded.Contains(thisRecord.CardID) Then
                        ' The second list carries the CardID coming back from talreVo. It skips
                        ' empty IDs. CardIDsAdded is cleared only between card types, not between
                        ' batches, so each CardID is sent once per type and the first record
                        ' holding it wins.
                        CardIDsAdded.Add(thisRecord.CardID)
                        ' The second row carries the talreVo ID for the same record. For RecordID
                        ' 57 with CardID ABC it reads ('ABC','57').
                        BulkUpdateRecordIDs.Add("('" + Replace(thisRecord.CardID, "'", "''") + "','" + Replace(thisRecord.RecordID, "'", "''") + "')")
                    End If
                    ' A batch is flushed when it reaches 200 cards or at the last card of the
                    ' type. With 450 customers the flushes come after cards 200, 400 and 450,
                    ' giving batches of 200, 200 and 50.
                    If failure_count = failure_count_max Or completed_cards_count = new_clientcardlist.Count Then
                        failure_count = 0
                        Try
                            ' The bar moves by the full batch size even for a short last batch.
                            ' When that passes Maximum, the setter throws
                            ' ArgumentOutOfRangeException and the catch pins the bar to Maximum,
                            ' so 450 cards against a Maximum of 450 show 200, 400, then 450.
                            ProgressBar2.Value += failure_count_max
                        Catch ex As Exception
                            ProgressBar2.Value = ProgressBar2.Maximum
                        End Try
                        ' For example, with 200 of 450 done, 200 / 450 * 100 = 44.4, which CInt
                        ' rounds to 44.
                        completed_percentage = CInt((ProgressBar2.Value / subtotalIDChangeCount) * 100)
                        lbl_estimatedTime.Text = "Percentage Complete: (Step 2 of 2): " + completed_percentage.ToString("d0") + "%"
                        Refresh()
                        Application.DoEvents()

                        lbl_import_status.Text = "Updating Customer Card CardIDs in MYOB" + vbNewLine + vbNewLine + " Record " & ProgressBar2.Value & " of " & subtotalIDChangeCount
                        Refresh()
                        Application.DoEvents()
                        ' Update from our client object list
                        If BulkUpdateCardIDs.Count > 0 Then

                            Try
                                ' Builds one multi-row insert. With one row the text ends in
                                ' values ('Record57','57'). With more rows, they are joined by
                                ' commas inside an extra pair of brackets, as in values
                                ' (('Record57','57'),('Record58','58')).
                                build_sql_insert = "insert into Import_Customer_Cards (CardID, " & tbl_column_name & ") values "
                                Dim line_count As Integer = 0
                                If BulkUpdateCardIDs.Count > 1 Then build_sql_insert = build_sql_insert + "("
                                For Each thisline As String In BulkUpdateCardIDs
                                    line_count += 1
                                    build_sql_insert = build_sql_insert + thisline
                                    If Not line_count = BulkUpdateCardIDs.Count And BulkUpdateCardIDs.Count > 1 Then build_sql_insert = build_sql_insert + ","
                                Next
                                If BulkUpdateCardIDs.Count > 1 Then build_sql_insert = build_sql_insert + ")"

                                ' Each insert runs in its own transaction and commits only after
                                ' ExecuteNonQuery succeeds. The placeholder insert therefore stays
                                ' committed even when the talreVo ID insert for the same batch
                                ' fails.
                                Dim odbcTran As OdbcTransaction = MYOBConnectionUpdateIDs.BeginTransaction()
                                commandCardUpdate.Transaction = odbcTran
                                commandCardUpdate.CommandText = build_sql_insert
                                commandCardUpdate.ExecuteNonQuery()
                                odbcTran.Commit()

                            Catch ex As Exception
                                ' The batch is cloned because rollbackCardUpdate is cleared after
                                ' every flush; storing the list itself would leave an empty list
                                ' in failed_CardUpdate. A batch where both inserts fail is stored
                                ' twice.
                                failed_CardUpdate.Add(rollbackCardUpdate.Clone())
                                common.writeLogToTalreVo("", "Error", ex.Message, 0, "")

                            End Try

                        End If

                        ' Update from our potential company contact's array list from the client object
                        If BulkUpdateRecordIDs.Count > 0 Then
                            Try
                                ' Sends the talreVo IDs for the same batch after its placeholders
                                ' and keys them on the same record ID column. The only rows here
                                ' are cards with a non-empty CardID that has not yet been sent for
                                ' this type.
                                build_sql_insert = "insert into Import_Customer_Cards (CardID, " & tbl_column_name & ") values "
                                Dim line_count As Integer = 0
                                If BulkUpdateRecordIDs.Count > 1 Then build_sql_insert = build_sql_insert + "("
                                For Each thisline As String In BulkUpdateRecordIDs
                                    line_count += 1
                                    build_sql_insert = build_sql_insert + thisline
                                    If Not line_count = BulkUpdateRecordIDs.Count And BulkUpdateRecordIDs.Count > 1 Then build_sql_insert = build_sql_insert + ","
                                Next
                                If BulkUpdateRecordIDs.Count > 1 Then build_sql_insert = build_sql_insert + ")"

                                ' Like the placeholder insert, this one commits alone. A failure
                                ' here stores the whole batch again, including cards whose CardID
                                ' was sent in an earlier batch.
                                Dim odbcTran As OdbcTransaction = MYOBConnectionUpdateIDs.BeginTransaction()
                                commandCardUpdate.Transaction = odbcTran
                                commandCardUpdate.CommandText = build_sql_insert
                                commandCardUpdate.ExecuteNonQuery()
                                odbcTran.Commit()

                            Catch ex As Exception
                                common.writeLogToTalreVo("", "Error", ex.Message, 0, "")
                                failed_CardUpdate.Add(rollbackCardUpdate.Clone())

                            End Try
                        End If

                        ' clear the list
                        BulkUpdateRecordIDs.Clear()
                        ' The three batch lists are emptied together after each flush, so the next
                        ' batch starts empty. CardIDsAdded is kept until the type is finished.
                        BulkUpdateCardIDs.Clear()
                        rollbackCardUpdate.Clear()
                    End If
                Next  '  end of update card list
                ' Each failed batch is expanded into one log line per card, showing its name and
                ' talreVo CardID. It also gives two manual import lines per card: RecordID with
                ' its placeholder in write_errorlist2, and RecordID with its CardID in
                ' write_errorlist. A card with no CardID gives "57, ".
                If failed_CardUpdate.Count > 0 Then
                    write_errorfile = True

                    Dim rollback_record As ArrayList
                    Dim error_card_client As NewCardInfo
                    ' The message names settingsPath so the user knows where the manual import
                    ' files are, and it is written to the talreVo log once for the whole type.
                    Dim errortoadd As String = "Failed Client Card Update.  Manual Import Files have been created in " + settingsPath + "." & vbNewLine & "The following Cards where not updated in MYOB: "

                    For Each rollback_record In failed_CardUpdate
                        For Each error_card_client In rollback_record
                            errortoadd = errortoadd & vbNewLine & "     :- " & error_card_client.Name & " (" & error_card_client.CardID & ")"
                            write_errorlist.Add(error_card_client.RecordID & ", " & error_card_client.CardID)
                            write_errorlist2.Add(error_card_client.RecordID & ", " & "Record" & error_card_client.RecordID)

                        Next
                    Next
                    common.writeLogToTalreVo("", "Error", errortoadd, 0, "")
                End If

                ' write_file_name still holds the name last set while reading MYOB, so it is set
                ' again for customers. The placeholder lines go into the file before the CardID
                ' lines, the same order as the two inserts.
                write_file_name = "\myobClientIDUpdate.txt"
                If write_errorlist2.Count > 0 Then
                    For Each thisline As String In write_errorlist2
                        If Not thisline Is Nothing Then common.write_excel(settingsPath, thisline, write_file_name)
                    Next
                End If

                If write_errorlist.Count > 0 Then
                    For Each thisline As String In write_errorlist
                        If Not thisline Is Nothing Then common.write_excel(settingsPath, thisline, write_file_name)
                    Next
                End If
            End If

            ' Resets all batch, failure and duplicate-tracking state before suppliers.
            ' write_errorfile, the command and the progress bar value carry over.
            BulkUpdateRecordIDs.Clear()
            BulkUpdateCardIDs.Clear()
            failure_count = 0
            completed_cards_count = 0
            failed_CardUpdate.Clear()
            write_errorlist.Clear()
            write_errorlist2.Clear()
            rollbackCardUpdate.Clear()
            CardIDsAdded.Clear()

            ' Adding new cards to supplier ID list and updating MYOB

            If new_suppliercardlist.Count > 0 Then 'check if any as new conds have been found
                For Each thisRecord In new_suppliercardlist
                    failure_count += 1
                    completed_cards_count += 1
                    rollbackCardUpdate.Add(thisRecord)
                    ' Same placeholder row as for customers, bound for Import_Supplier_Cards.
                    BulkUpdateCardIDs.Add("('Record" + Replace(thisRecord.RecordID, "'", "''") + "','" + Replace(thisRecord.RecordID, "'", "''") + "')")      ' add cards to updateCardID list for update on MYOB side ("UID','CardID')
                    ' Preparing the CardIDs import list
                    If Not String.IsNullOrEmpty(thisRecord.CardID) AndAlso Not CardIDsAdded.Contains(thisRecord.CardID) Then
                        CardIDsAdded.Add(thisRecord.CardID)
                        BulkUpdateRecordIDs.Add("('" + Replace(thisRecord.CardID, "'", "''") + "','" + Replace(thisRecord.RecordID, "'", "''") + "')")
                    End If
                    ' Same flush rule as for customers: every 200 cards, plus once at the last
                    ' supplier.
                    If failure_count = failure_count_max Or completed_cards_count = new_suppliercardlist.Count Then
                        failure_count = 0
                        Try
                            ' Here the empty catch leaves the bar where it was when the step would
                            ' pass Maximum. The bar is not reset between types, so it starts where
                            ' the customer batches left it.
                            ProgressBar2.Value += failure_count_max
                        Catch ex As Exception

                        End Try
                        completed_percentage = CInt((ProgressBar2.Value / subtotalIDChangeCount) * 100)
                        lbl_estimatedTime.Text = "Percentage Complete: (Step 2 of 2): " + completed_percentage.ToString("d0") + "%"
                        Refresh()
                        Application.DoEvents()

                        lbl_import_status.Text = "Updating Supplier Card CardIDs in MYOB" + vbNewLine + vbNewLine + " Record " & ProgressBar2.Value & " of " & subtotalIDChangeCount
                        Refresh()
                        Application.DoEvents()
                        If BulkUpdateCardIDs.Count > 0 Then
                            Try
                                ' Same single-row or bracketed multi-row statement as for
                                ' customers, aimed at the supplier import table.
                                build_sql_insert = "insert into Import_Supplier_Cards (CardID, " & tbl_column_name & ") values "
                                Dim line_count As Integer = 0
                                If BulkUpdateCardIDs.Count > 1 Then build_sql_insert = build_sql_insert + "("
                                For Each thisline As String In BulkUpdateCardIDs
                                    line_count += 1
                                    build_sql_insert = build_sql_insert + thisline
                                    If Not line_count = BulkUpdateCardIDs.Count And BulkUpdateCardIDs.Count > 1 Then build_sql_insert = build_sql_insert + ","
                                Next
                                If BulkUpdateCardIDs.Count > 1 Then build_sql_insert = build_sql_insert + ")"

                                Dim odbcTran As OdbcTransaction = MYOBConnectionUpdateIDs.BeginTransaction()
                                commandCardUpdate.Transaction = odbcTran
                                commandCardUpdate.CommandText = build_sql_insert
                                commandCardUpdate.ExecuteNonQuery()
                                odbcTran.Commit()

                            Catch ex As Exception
                                ' The clone keeps the failed batch's cards after
                                ' rollbackCardUpdate is cleared at the flush.
                                failed_CardUpdate.Add(rollbackCardUpdate.Clone())
                                common.writeLogToTalreVo("", "Error", ex.Message, 0, "")

                            End Try
                        End If
                        If BulkUpdateRecordIDs.Count > 0 Then
                            Try
                                build_sql_insert = "insert into Import_Supplier_Cards (CardID, " & tbl_column_name & ") values "
                                Dim line_count As Integer = 0
                                If BulkUpdateRecordIDs.Count > 1 Then build_sql_insert = build_sql_insert + "("
                                For Each thisline As String In BulkUpdateRecordIDs
                                    line_count += 1
                                    build_sql_insert = build_sql_insert + thisline
                                    If Not line_count = BulkUpdateRecordIDs.Count And BulkUpdateRecordIDs.Count > 1 Then build_sql_insert = build_sql_insert + ","
                                Next
                                If BulkUpdateRecordIDs.Count > 1 Then build_sql_insert = build_sql_insert + ")"

                                Dim odbcTran As OdbcTransaction = MYOBConnectionUpdateIDs.BeginTransaction()
                                commandCardUpdate.Transaction = odbcTran
                                commandCardUpdate.CommandText = build_sql_insert
                                commandCardUpdate.ExecuteNonQuery()
                                odbcTran.Commit()

                            Catch ex As Exception
                                common.writeLogToTalreVo("", "Error", ex.Message, 0, "")
                                failed_CardUpdate.Add(rollbackCardUpdate.Clone())

                            End Try
                        End If
                        BulkUpdateRecordIDs.Clear()
                        BulkUpdateCardIDs.Clear()
                        rollbackCardUpdate.Clear()
                    End If
                Next  '  end of update card list
                ' Expands failed supplier batches into log lines and manual import lines, exactly
                ' as for customers.
                If failed_CardUpdate.Count > 0 Then
                    write_errorfile = True

                    Dim rollback_record As ArrayList
                    Dim error_card_supplier As NewCardInfo
                    Dim errortoadd As String = "Failed Supplier Card Update.  Manual Import Files have been created in " + settingsPath + "." & vbNewLine & "The following Cards where not updated in MYOB: "

                    For Each rollback_record In failed_CardUpdate
                        For Each error_card_supplier In rollback_record
                            errortoadd = errortoadd & vbNewLine & "     :- " & error_card_supplier.Name & " (" & error_card_supplier.CardID & ")"
                            write_errorlist.Add(error_card_supplier.RecordID & ", " & error_card_supplier.CardID)
                            write_errorlist2.Add(error_card_supplier.RecordID & ", " & "Record" & error_card_supplier.RecordID)

                        Next
                    Next
                    common.writeLogToTalreVo("", "Error", errortoadd, 0, "")
                End If
                ' Reset to the supplier file name; it was deleted at the start of the supplier
                ' read, so it holds only this run's failed batches.
                write_file_name = "\myobSupplierIDUpdate.txt"

                If write_errorlist2.Count > 0 Then
                    For Each thisline As String In write_errorlist2
                        If Not thisline Is Nothing Then common.write_excel(settingsPath, thisline, write_file_name)
                    Next
                End If

                If write_errorlist.Count > 0 Then
                    For Each thisline As String In write_errorlist
                        If Not thisline Is Nothing Then common.write_excel(settingsPath, thisline, write_file_name)
                    Next
                End If
            End If

            ' Clears the supplier state before employees, so duplicate tracking and failure lists
            ' start empty.
            BulkUpdateRecordIDs.Clear()
            BulkUpdateCardIDs.Clear()
            failure_count = 0
            completed_cards_count = 0
            failed_CardUpdate.Clear()
            write_errorlist.Clear()
            write_errorlist2.Clear()
            rollbackCardUpdate.Clear()
            CardIDsAdded.Clear()
            Dim odbc_error As New ArrayList()
            odbc_error.Add("Error 4826")
            ' Adding new cards to employee ID list and updating MYOB

            If new_employeecardlist.Count > 0 Then 'check if any as new conds have been found
                For Each thisRecord In new_employeecardlist
                    failure_count += 1
                    completed_cards_count += 1
                    rollbackCardUpdate.Add(thisRecord)
                    ' Same placeholder row as for the other types, bound for
                    ' Import_Employee_Cards.
                    BulkUpdateCardIDs.Add("('Record" + Replace(thisRecord.RecordID, "'", "''") + "','" + Replace(thisRecord.RecordID, "'", "''") + "')")      ' add cards to updateCardID list for update on MYOB side ("UID','CardID')
                    ' Preparing the CardIDs import list
                    If Not String.IsNullOrEmpty(thisRecord.CardID) AndAlso Not CardIDsAdded.Contains(thisRecord.CardID) Then
                        CardIDsAdded.Add(thisRecord.CardID)
                        BulkUpdateRecordIDs.Add("('" + Replace(thisRecord.CardID, "'", "''") + "','" + Replace(thisRecord.RecordID, "'", "''") + "')")
                    End If
                    ' Flushes every 200 employees and once at the last one.
                    If failure_count = failure_count_max Or completed_cards_count = new_employeecardlist.Count Then
                        failure_count = 0
                        Try
                            ' An overshoot is ignored here as well, leaving the bar unchanged.
                            ProgressBar2.Value += failure_count_max
                        Catch ex As Exception

                        End Try
                        completed_percentage = CInt((ProgressBar2.Value / subtotalIDChangeCount) * 100)
                        lbl_estimatedTime.Text = "Percentage Complete: (Step 2 of 2): " + completed_percentage.ToString("d0") + "%"
                        Refresh()
                        Application.DoEvents()

                        lbl_import_status.Text = "Updating Employee Card CardIDs in MYOB" + vbNewLine + vbNewLine + " Record " & ProgressBar2.Value & " of " & subtotalIDChangeCount
                        Refresh()
                        Application.DoEvents()
                        If BulkUpdateCardIDs.Count > 0 Then
                            Try
                                ' Same statement shape as for the other types, aimed at the
                                ' employee import table.
                                build_sql_insert = "insert into Import_Employee_Cards (CardID, " & tbl_column_name & ") values "
                                Dim line_count As Integer = 0
                                If BulkUpdateCardIDs.Count > 1 Then build_sql_insert = build_sql_insert + "("
                                For Each thisline As String In BulkUpdateCardIDs
                                    line_count += 1
                                    build_sql_insert = build_sql_insert + thisline
                                    If Not line_count = BulkUpdateCardIDs.Count And BulkUpdateCardIDs.Count > 1 Then build_sql_insert = build_sql_insert + ","
                                Next
                                If BulkUpdateCardIDs.Count > 1 Then build_sql_insert = build_sql_insert + ")"

                                Dim odbcTran As OdbcTransaction = MYOBConnectionUpdateIDs.BeginTransaction()
                                commandCardUpdate.Transaction = odbcTran
                                commandCardUpdate.CommandText = build_sql_insert
                                commandCardUpdate.ExecuteNonQuery()
                                odbcTran.Commit()

                            Catch ex As OdbcException
                                ' Both catch branches do the same work: the batch is stored as
                                ' failed, the error is logged, and Cancel is called on the shared
                                ' command before it is reused.
                                failed_CardUpdate.Add(rollbackCardUpdate.Clone())
                                common.writeLogToTalreVo("", "Error", ex.Message, 0, "")
                                commandCardUpdate.Cancel()

                            Catch ex As Exception
                                failed_CardUpdate.Add(rollbackCardUpdate.Clone())
                                common.writeLogToTalreVo("", "Error", ex.Message, 0, "")
                                commandCardUpdate.Cancel()

                            End Try

                        End If

                        If BulkUpdateRecordIDs.Count > 0 Then
                            Try
                                build_sql_insert = "insert into Import_Employee_Cards (CardID, " & tbl_column_name & ") values "
                                Dim line_count As Integer = 0
                                If BulkUpdateRecordIDs.Count > 1 Then build_sql_insert = build_sql_insert + "("
                                For Each thisline As String In BulkUpdateRecordIDs
                                    line_count += 1
                                    build_sql_insert = build_sql_insert + thisline
                                    If Not line_count = BulkUpdateRecordIDs.Count And BulkUpdateRecordIDs.Count > 1 Then build_sql_insert = build_sql_insert + ","
                                Next
                                If BulkUpdateRecordIDs.Count > 1 Then build_sql_insert = build_sql_insert + ")"

                                Dim odbcTran As OdbcTransaction = MYOBConnectionUpdateIDs.BeginTransaction()
                                commandCardUpdate.Transaction = odbcTran
                                commandCardUpdate.CommandText = build_sql_insert
                                commandCardUpdate.ExecuteNonQuery()
                                odbcTran.Commit()

                            Catch ex As Exception
                                common.writeLogToTalreVo("", "Error", ex.Message, 0, "")
                                failed_CardUpdate.Add(rollbackCardUpdate.Clone())

                            End Try
                        End If
                        BulkUpdateRecordIDs.Clear()
                        BulkUpdateCardIDs.Clear()
                        rollbackCardUpdate.Clear()
                    End If
                Next  '  end of update card list
                ' Expands failed employee batches into log lines and manual import lines, as for
                ' the other types.
                If failed_CardUpdate.Count > 0 Then
                    write_errorfile = True

                    Dim rollback_record As ArrayList
                    Dim error_card_employee As NewCardInfo
                    Dim errortoadd As String = "Failed Employee Card Update.  Manual Import Files have been created in " + settingsPath + "." & vbNewLine & "The following Cards where not updated in MYOB: "

                    For Each rollback_record In failed_CardUpdate
                        For Each error_card_employee In rollback_record
                            errortoadd = errortoadd & vbNewLine & "     :- " & error_card_employee.Name & " (" & error_card_employee.CardID & ")"
                            write_errorlist.Add(error_card_employee.RecordID & ", " & error_card_employee.CardID)
                            write_errorlist2.Add(error_card_employee.RecordID & ", " & "Record" & error_card_employee.RecordID)

                        Next
                    Next
                    common.writeLogToTalreVo("", "Error", errortoadd, 0, "")
                End If
                ' Reset to the employee file name before the manual import lines are written.
                write_file_name = "\myobEmployeeIDUpdate.txt"

                If write_errorlist2.Count > 0 Then
                    For Each thisline As String In write_errorlist2
                        If Not thisline Is Nothing Then common.write_excel(settingsPath, thisline, write_file_name)
                    Next
                End If

                If write_errorlist.Count > 0 Then
                    For Each thisline As String In write_errorlist
                        If Not thisline Is Nothing Then common.write_excel(settingsPath, thisline, write_file_name)
                    Next
                End If
            End If

            ' Reporting on how long the script took to execute
            thisStopwatch.Stop()
            elapsedTime = thisStopwatch.Elapsed
            ' Cards left for the manual import files lock the program until button7 confirms their import.
            If write_errorfile Then LockMeDown(True)

        End If
        ' The panel's visibility follows the lockdown flag, so it stays on screen only while that
        ' flag is set. The update connection is closed whether or not it ever opened.
        panel_import.Visible = lockdown
        MYOBConnectionUpdateIDs.Close()
        ' CancelAsync only asks the time worker to stop. The three option boxes are then cleared,
        ' so each run has to opt in to them again.
        totalTimeUpdateBGWorker.CancelAsync()
        lbl_estimatedTime.Text = ""
        cb_skipRecordsCheck.Checked = False
        cb_skipAlreadyMatched.Checked = False
        cb_dosimPROMatch.Checked = False

        ' give the user a notifications of Import completion and location of the log file
        If cb_talrevo_company.Items.Count > 0 Then
            ' The log name here is built from the combo box text with spaces turned into
            ' underscores, the same way as the file deleted at the start.
            MsgBox("Initial import finished." + vbNewLine + import_string + vbNewLine + "Import log 'talreVo_to_MYOB_importlog_" + cb_talrevo_company.Text.Replace(" ", "_") + ".txt' can be found in " + settingsPath + ".")
        Else
            MsgBox("Initial import finished." + vbNewLine + import_string + vbNewLine + "Import log 'talreVo_to_MYOB_importlog.txt' can be found in " + settingsPath + ".")
        End If

    End Sub

End Class
