' Manages the sync-options panel of the main form and the grid filters that go with it. Ticking or
' unticking a record-type checkbox saves its state to an ini section named from the host and the
' selected company, enables the matching view-data radio button and shows, hides or locks
' dependent controls. Each view-data radio button filters dgv_view_data by the type text in column
' 0, optionally sets the column 2 tick to match a per-type flag, scrolls to the first match and
' recounts through count_datagrid. A background worker opens the shared ODBC connection, reads the
' company name from DataFileInformation and leaves any error text in connection_error for later
' code to read.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.IO
Imports System.Linq
Imports System.Data.Odbc


Partial Public Class AccountingLinkMain

#Region "SETTINGS"

    ''' <summary>
    ''' One handler serves every option checkbox and branches on the control's Name string, so
    ''' renaming a checkbox in the designer drops it out of its Case without any error. Tracking,
    ''' category tracking and inventory exclude one another: ticking any one disables the other two,
    ''' and unticking it enables them again. Contractors and suppliers have no case of their own in
    ''' the unticked branch, because the checks after the Select handle them.
    ''' </summary>
    Private Sub SettingsCheckedChanged(sender As Object, e As EventArgs) Handles cb_con_inv.CheckedChanged, cb_contractors.CheckedChanged, cb_jobs.CheckedChanged, cb_sup_inv.CheckedChanged, _
        cb_payments.CheckedChanged, cb_invoices.CheckedChanged, cb_employees.CheckedChanged, cb_suppliers.CheckedChanged, cb_clients.CheckedChanged, _
        cb_multiple_currencies.CheckedChanged, cb_inventory.CheckedChanged, cb_individual.CheckedChanged, cb_skipblanks.CheckedChanged, cb_flagondup.CheckedChanged, _
        cb_tracking.CheckedChanged, cb_invoice_salesperson.CheckedChanged, cb_load_dependents.CheckedChanged, cb_allow_2011.CheckedChanged, _
        cb_cat_tracking.CheckedChanged, cb_manualPayments.CheckedChanged


        ' Every change is saved at once under section Host_selectedCompany, with the checkbox Name
        ' as the key. For example, host "SRV" and company "12" give section "SRV_12". Nothing is
        ' saved while either value is empty, so toggles made before a company is chosen only
        ' change the UI.
        Dim pressedCB As CheckBox = sender
        'save to ini
        If Not String.IsNullOrEmpty(Host) And Not String.IsNullOrEmpty(selectedCompany) Then common.iniSave(Host & "_" & selectedCompany, pressedCB.Name, pressedCB.Checked)

        If pressedCB.Checked Then
            Select Case pressedCB.Name
                ' The salesperson option appears only when both employees and invoices are ticked.
                ' Each of the two cases checks the other box, so the order of ticking does not
                ' matter.
                Case "cb_employees"
                    rb_vd_employees.Enabled = True
                    If cb_invoices.Checked = True Then
                        cb_invoice_salesperson.Visible = True
                    End If
                Case "cb_invoices"
                    rb_vd_invoices.Enabled = True
                    If cb_employees.Checked = True Then
                        cb_invoice_salesperson.Visible = True
                    End If
                Case "cb_payments"
                    rb_vd_invoice_payment.Enabled = True
                Case "cb_sup_inv"
                    rb_vd_supplier_invoice.Enabled = True
                Case "cb_con_inv"
                    rb_vd_contractor_inv.Enabled = True
                Case "cb_jobs"
                    rb_vd_jobs.Enabled = True
                    ' The jobs date picker is shown only when V11 is set, but the unticked branch
                    ' hides it in every case.
                    If V11 Then
                        dp_jobs.Visible = True
                    End If

                ' Both types share one view because the suppliers filter matches rows typed
                ' "Contractor" as well as "Supplier".
                Case "cb_contractors", "cb_suppliers"
                    rb_vd_suppliers.Enabled = True
                ' The finance-charge category field is shown for either tracking mode and hidden
                ' again when that mode is unticked.
                Case "cb_cat_tracking"
                    cb_inventory.Enabled = False
                    cb_tracking.Enabled = False



                    lbl_financeChargeCategory.Visible = True
                    tb_financeChargeCategory.Visible = True
                Case "cb_tracking"
                    cb_cat_tracking.Enabled = False
                    cb_inventory.Enabled = False
                    lbl_financeChargeCategory.Visible = True
                    tb_financeChargeCategory.Visible = True
                ' Inventory shows its status and count labels, and it locks out both tracking
                ' modes.
                Case "cb_inventory"
                    lbljournals.Visible = True
                    lbl_inventory_error.Visible = True
                    lbl_inventory_loaded.Visible = True
                    lbl_inventory_count.Visible = True
                    lbl_inventory_count_text.Visible = True
                    cb_tracking.Enabled = False
                    cb_cat_tracking.Enabled = False

                ' Has no effect beyond the ini save above.
                Case "cb_allow_2011"

                Case "cb_manualPayments"
                    ' Manual payments need an export directory. The folder dialog appears only
                    ' when no PaymentDIR is saved yet, so ticking the box again keeps a path that
                    ' is already stored.
                    If common.iniLoad(Host & "_" & selectedCompany, "PaymentDIR") = "" Then
                        With FolderBrowserDialog2
                            .Description = "Open Directory to Save Export File to"
                            .RootFolder = System.Environment.SpecialFolder.Personal
                            .ShowNewFolderButton = True
                            If .ShowDialog() = Windows.Forms.DialogResult.OK Then

                                If Not String.IsNullOrEmpty(Host) And Not String.IsNullOrEmpty(selectedCompany) Then
                                    common.iniSave(Host & "_" & selectedCompany, "PaymentDIR", .SelectedPath)
                                Else
                                    ' Setting Checked to False here raises this handler again
                                    ' through the unticked branch. With no company selected, that
                                    ' pass saves nothing, so only the UI is reverted.
                                    MessageBox.Show("Cannot Save as talreVo Comapany has not being selected", "No talreVo Company Selected", MessageBoxButtons.OK)
                                    pressedCB.Checked = False
                                End If
                            Else
                                ' Cancelling the dialog unticks the box. The re-raised event then
                                ' stores False for the checkbox and writes an empty PaymentDIR.
                                pressedCB.Checked = False
                            End If
                        End With
                    End If

            End Select
        Else
            ' The unticked branch undoes what the ticked branch did. Unticking employees hides
            ' only the salesperson option; its view filter is turned off by the checks at the end
            ' of this handler.
            Select Case pressedCB.Name
                Case "cb_employees"
                    cb_invoice_salesperson.Visible = False
                Case "cb_invoices"
                    rb_vd_invoices.Enabled = False
                    cb_invoice_salesperson.Visible = False
                Case "cb_payments"
                    rb_vd_invoice_payment.Enabled = False
                Case "cb_sup_inv"
                    rb_vd_supplier_invoice.Enabled = False
                Case "cb_con_inv"
                    rb_vd_contractor_inv.Enabled = False
                Case "cb_jobs"
                    rb_vd_jobs.Enabled = False
                    dp_jobs.Visible = False
                Case "cb_cat_tracking"
                    cb_inventory.Enabled = True
                    cb_tracking.Enabled = True
                    lbl_financeChargeCategory.Visible = False
                    tb_financeChargeCategory.Visible = False
                Case "cb_tracking"
                    cb_inventory.Enabled = True
                    cb_cat_tracking.Enabled = True
                    lbl_financeChargeCategory.Visible = False
                    tb_financeChargeCategory.Visible = False
                Case "cb_inventory"
                    lbljournals.Visible = False
                    lbl_inventory_error.Visible = False
                    lbl_inventory_loaded.Visible = False
                    lbl_inventory_count.Visible = False
                    lbl_inventory_count_text.Visible = False
                    cb_tracking.Enabled = True
                    cb_cat_tracking.Enabled = True
                Case "cb_allow_2011"

                ' Clearing PaymentDIR makes the next tick prompt for a folder again. Any exception
                ' from the save is swallowed, so the checkbox still ends up unticked.
                Case "cb_manualPayments"
                    If Not String.IsNullOrEmpty(Host) And Not String.IsNullOrEmpty(selectedCompany) Then
                        Try
                            common.iniSave(Host & "_" & selectedCompany, "PaymentDIR", "")
                        Catch ex As Exception

                        End Try
                    End If
            End Select
        End If
        ' The search box is rebuilt after every change, whichever branch ran, including the
        ' reverted manual-payments cases.
        fill_searchbox()

        ' Unticking employees, contractors or suppliers leaves the view filters to these checks,
        ' which disable each view filter only once none of its feeding record types is ticked.
        ' Contractors feed both the employees and the suppliers filter.
        If cb_employees.Checked = False And cb_contractors.Checked = False Then
            rb_vd_employees.Enabled = False
        End If
        If cb_suppliers.Checked = False And cb_contractors.Checked = False Then
            rb_vd_suppliers.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' The print buttons hand off to common. PrintPage passes its event args on so that common can
    ''' draw each page and decide whether more pages follow.
    ''' </summary>
    Private Sub Print(sender As Object, e As EventArgs) Handles btn_printLogs.Click
        common.doPrint()
    End Sub

    Private Sub Print_Preview(sender As Object, e As EventArgs) Handles btn_printPreview.Click
        common.doPrintPreview()
    End Sub

    Private Sub Print_Log(sender As Object, e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        common.doPrintLog(e)
    End Sub

#End Region

    ''' <summary>
    ''' CheckedChanged also fires when a radio button is unchecked, so each filter returns early
    ''' unless it has become the checked one. A company_ID of "Multiples" blocks filtering until a
    ''' single company is chosen. This filter shows only rows whose column 0 is "Client". When
    ''' flag_client is set, it ticks column 2 on those rows and unticks every other row, so the
    ''' ticked set equals the filter; otherwise it leaves the ticks alone. Unlike the other filters,
    ''' it does not change the btn_toggle_select text.
    ''' </summary>
    Private Sub RadioButton1_Clients(sender As Object, e As EventArgs) Handles rb_vd_clients.CheckedChanged
        If Not rb_vd_clients.Checked Then
            Exit Sub
        End If
        If company_ID = "Multiples" Then
            MsgBox("You must choose a talreVo company on the main page first.")
            Exit Sub
        End If

        Dim r As Integer = 0
        Dim fix_find_first_row = True
        Dim firstrow As Integer
        ' The current cell is cleared first so that none of the rows about to be hidden holds the
        ' grid's current cell.
        dgv_view_data.CurrentCell = Nothing
        If dgv_view_data.Rows.Count > 0 Then
            For r = 0 To dgv_view_data.Rows.Count - 1
                dgv_view_data.Rows(r).Visible = True
                If dgv_view_data.Item(0, r).Value <> "Client" Then
                    dgv_view_data.Rows(r).Visible = False
                    If flag_client Then
                        dgv_view_data.Rows(r).Cells(2).Value = False
                    End If
                Else
                    ' firstrow records the index of the first matching row only. It keeps its
                    ' default of 0 when nothing matches.
                    If fix_find_first_row Then
                        firstrow = r
                        fix_find_first_row = False
                    End If
                    If flag_client Then
                        dgv_view_data.Rows(r).Cells(2).Value = True
                    End If

                End If
            Next
        End If

        ' CheckBox11 mirrors the per-type tick flag, so it shows whether this view was ticked in
        ' full.
        If flag_client Then
            CheckBox11.Checked = True
        Else
            CheckBox11.Checked = False
        End If

        ' If matches sit at rows 3 and 7, firstrow is 3, so the grid scrolls row 3 to the top and
        ' selects it. When nothing matches, firstrow is 0 and the firstrow >= 1 test skips this
        ' block; a first match at row 0 skips it too and leaves the scroll position as it was.
        If dgv_view_data.Rows.Count >= firstrow AndAlso firstrow >= 1 AndAlso dgv_view_data.Rows(firstrow).Visible Then
            dgv_view_data.FirstDisplayedScrollingRowIndex = firstrow
            dgv_view_data.Rows(firstrow).Selected = True
        End If
        ' Every filter resets Button15's caption and colour and calls count_datagrid(True) to
        ' recount after the rows have changed.
        Me.Button15.Text = "Choose Selected Lines"
        Me.Button15.BackColor = Color.LightGoldenrodYellow
        count_datagrid(True)
    End Sub

    ''' <summary>
    ''' Shows "Contractor" and "Supplier" rows. Unlike the clients filter, it hides every row first
    ''' and then reveals the matches, with flag_sup deciding whether the column 2 ticks are
    ''' rewritten. It also sets the toggle button caption to match the flag.
    ''' </summary>
    Private Sub RadioButton2_Suppliers(sender As Object, e As EventArgs) Handles rb_vd_suppliers.CheckedChanged
        If Not rb_vd_suppliers.Checked Then
            Exit Sub
        End If
        If company_ID = "Multiples" Then
            MsgBox("You must choose a talreVo company on the main page first.")
            Exit Sub
        End If

        Dim r As Integer = 0
        Dim fix_find_first_row = True
        Dim firstrow As Integer
        dgv_view_data.CurrentCell = Nothing
        If dgv_view_data.Rows.Count > 0 Then
            For r = 0 To dgv_view_data.Rows.Count - 1
                dgv_view_data.Rows(r).Visible = False
                If dgv_view_data.Item(0, r).Value = "Contractor" Or dgv_view_data.Item(0, r).Value = "Supplier" Then
                    dgv_view_data.Rows(r).Visible = True
                    If fix_find_first_row Then
                        firstrow = r
                        fix_find_first_row = False
                    End If
                    If flag_sup Then
                        dgv_view_data.Rows(r).Cells(2).Value = True
                    End If
                Else
                    If flag_sup Then
                        Me.dgv_view_data.Rows(r).Cells(2).Value = False
                    End If
                End If
            Next
        End If

        If flag_sup Then
            Me.btn_toggle_select.Text = "Un-Tick All"
            CheckBox11.Checked = True
        Else
            Me.btn_toggle_select.Text = "Tick All"
            CheckBox11.Checked = False
        End If

        If dgv_view_data.Rows.Count >= firstrow AndAlso firstrow >= 1 AndAlso dgv_view_data.Rows(firstrow).Visible Then
            dgv_view_data.FirstDisplayedScrollingRowIndex = firstrow
            dgv_view_data.Rows(firstrow).Selected = True
        End If
        Me.Button15.Text = "Choose Selected Lines"
        Me.Button15.BackColor = Color.LightGoldenrodYellow
        count_datagrid(True)
    End Sub


    ''' <summary>
    ''' Shows only "Employee" rows, and uses flag_con to decide whether column 2 is ticked to match
    ''' the filter.
    ''' </summary>
    Private Sub RadioButton3_Employees(sender As Object, e As EventArgs) Handles rb_vd_employees.CheckedChanged
        If Not rb_vd_employees.Checked Then
            Exit Sub
        End If
        If company_ID = "Multiples" Then
            MsgBox("You must choose a talreVo company on the main page first.")
            Exit Sub
        End If
        Dim r As Integer = 0
        Dim fix_find_first_row = True
        Dim firstrow As Integer
        dgv_view_data.CurrentCell = Nothing
        If dgv_view_data.Rows.Count > 0 Then
            For r = 0 To dgv_view_data.Rows.Count - 1
                dgv_view_data.Rows(r).Visible = False
                If dgv_view_data.Item(0, r).Value = "Employee" Then
                    dgv_view_data.Rows(r).Visible = True
                    If fix_find_first_row Then
                        firstrow = r
                        fix_find_first_row = False
                    End If
                    If flag_con Then
                        dgv_view_data.Rows(r).Cells(2).Value = True
                    End If
                Else
                    If flag_con Then
                        dgv_view_data.Rows(r).Cells(2).Value = False
                    End If
                End If
            Next
        End If

        If flag_con Then
            btn_toggle_select.Text = "Un-Tick All"
            CheckBox11.Checked = True
        Else
            btn_toggle_select.Text = "Tick All"
            CheckBox11.Checked = False
        End If



        If dgv_view_data.Rows.Count >= firstrow AndAlso firstrow >= 1 AndAlso dgv_view_data.Rows(firstrow).Visible Then
            dgv_view_data.FirstDisplayedScrollingRowIndex = firstrow
            dgv_view_data.Rows(firstrow).Selected = True
        End If
        Me.Button15.Text = "Choose Selected Lines"
        Me.Button15.BackColor = Color.LightGoldenrodYellow
        count_datagrid(True)
    End Sub


    ''' <summary>
    ''' Treats invoices and credits as one view. Rows typed "Invoice" or "Credit" are shown, and
    ''' flag_invoice controls the ticks.
    ''' </summary>
    Private Sub RadioButton4_Invoices(sender As Object, e As EventArgs) Handles rb_vd_invoices.CheckedChanged
        If Not rb_vd_invoices.Checked Then
            Exit Sub
        End If
        If company_ID = "Multiples" Then
            MsgBox("You must choose a talreVo company on the main page first.")
            Exit Sub
        End If

        Dim r As Integer = 0
        Dim fix_find_first_row = True
        Dim firstrow As Integer
        dgv_view_data.CurrentCell = Nothing
        If dgv_view_data.Rows.Count > 0 Then
            For r = 0 To dgv_view_data.Rows.Count - 1
                dgv_view_data.Rows(r).Visible = False
                If dgv_view_data.Item(0, r).Value = "Invoice" Or dgv_view_data.Item(0, r).Value = "Credit" Then
                    dgv_view_data.Rows(r).Visible = True
                    If fix_find_first_row Then
                        firstrow = r
                        fix_find_first_row = False
                    End If
                    If flag_invoice Then
                        dgv_view_data.Rows(r).Cells(2).Value = True
                    End If
                Else
                    If flag_invoice Then
                        dgv_view_data.Rows(r).Cells(2).Value = False
                    End If
                End If
            Next
        End If

        If flag_invoice Then
            btn_toggle_select.Text = "Un-Tick All"
            CheckBox11.Checked = True
        Else
            btn_toggle_select.Text = "Tick All"
            CheckBox11.Checked = False
        End If

        If dgv_view_data.Rows.Count >= firstrow AndAlso firstrow >= 1 AndAlso dgv_view_data.Rows(firstrow).Visible Then
            dgv_view_data.FirstDisplayedScrollingRowIndex = firstrow
            dgv_view_data.Rows(firstrow).Selected = True
        End If
        Me.Button15.Text = "Choose Selected Lines"
        Me.Button15.BackColor = Color.LightGoldenrodYellow
        count_datagrid(True)
    End Sub


    ''' <summary>
    ''' Shows only "Payment" rows. It uses the show-then-hide loop, and flag_payment controls the
    ''' ticks.
    ''' </summary>
    Private Sub RadioButton5_Payments(sender As Object, e As EventArgs) Handles rb_vd_invoice_payment.CheckedChanged
        If Not rb_vd_invoice_payment.Checked Then
            Exit Sub
        End If
        If company_ID = "Multiples" Then
            MsgBox("You must choose a talreVo company on the main page first.")
            Exit Sub
        End If

        Dim r As Integer = 0
        Dim fix_find_first_row = True
        Dim firstrow As Integer
        dgv_view_data.CurrentCell = Nothing
        If dgv_view_data.Rows.Count > 0 Then
            For r = 0 To dgv_view_data.Rows.Count - 1
                dgv_view_data.Rows(r).Visible = True
                If dgv_view_data.Item(0, r).Value <> "Payment" Then
                    dgv_view_data.Rows(r).Visible = False
                    If flag_payment Then
                        dgv_view_data.Rows(r).Cells(2).Value = False
                    End If
                Else
                    If fix_find_first_row Then
                        firstrow = r
                        fix_find_first_row = False
                    End If
                    If flag_payment Then
                        dgv_view_data.Rows(r).Cells(2).Value = True
                    End If
                End If
            Next
        End If

        If flag_payment Then
            btn_toggle_select.Text = "Un-Tick All"
            CheckBox11.Checked = True
        Else
            btn_toggle_select.Text = "Tick All"
            CheckBox11.Checked = False
        End If

        If dgv_view_data.Rows.Count >= firstrow AndAlso firstrow >= 1 AndAlso dgv_view_data.Rows(firstrow).Visible Then
            dgv_view_data.FirstDisplayedScrollingRowIndex = firstrow
            dgv_view_data.Rows(firstrow).Selected = True
        End If
        Me.Button15.Text = "Choose Selected Lines"
        Me.Button15.BackColor = Color.LightGoldenrodYellow
        count_datagrid(True)
    End Sub

    ''' <summary>
    ''' Shows "Supplier Invoice" and "Supplier Credit" rows, and flag_supinv controls the ticks.
    ''' </summary>
    Private Sub RadioButton7_SupplierInv(sender As Object, e As EventArgs) Handles rb_vd_supplier_invoice.CheckedChanged
        If Not rb_vd_supplier_invoice.Checked Then
            Exit Sub
        End If
        If company_ID = "Multiples" Then
            MsgBox("You must choose a talreVo company on the main page first.")
            Exit Sub
        End If
        Dim fix_find_first_row = True
        Dim r As Integer = 0
        Dim firstrow As Integer
        dgv_view_data.CurrentCell = Nothing
        If dgv_view_data.Rows.Count > 0 Then
            For r = 0 To dgv_view_data.Rows.Count - 1
                dgv_view_data.Rows(r).Visible = False
                If dgv_view_data.Item(0, r).Value = "Supplier Invoice" Or dgv_view_data.Item(0, r).Value = "Supplier Credit" Then
                    dgv_view_data.Rows(r).Visible = True
                    If fix_find_first_row Then
                        firstrow = r
                        fix_find_first_row = False
                    End If
                    If flag_supinv Then
                        dgv_view_data.Rows(r).Cells(2).Value = True
                    End If
                Else
                    If flag_supinv Then
                        dgv_view_data.Rows(r).Cells(2).Value = False
                    End If

                End If
            Next
        End If

        If flag_supinv Then
            btn_toggle_select.Text = "Un-Tick All"
            CheckBox11.Checked = True
        Else
            btn_toggle_select.Text = "Tick All"
            CheckBox11.Checked = False
        End If

        If dgv_view_data.Rows.Count >= firstrow AndAlso firstrow >= 1 AndAlso dgv_view_data.Rows(firstrow).Visible Then
            dgv_view_data.FirstDisplayedScrollingRowIndex = firstrow
            dgv_view_data.Rows(firstrow).Selected = True
        End If
        Me.Button15.Text = "Choose Selected Lines"
        Me.Button15.BackColor = Color.LightGoldenrodYellow
        count_datagrid(True)
    End Sub

    ''' <summary>
    ''' Shows only "Contractor Invoice" rows. The column 0 text must match exactly, so a row typed
    ''' "Contractor" is hidden here.
    ''' </summary>
    Private Sub RadioButton19_ContractorInv(sender As Object, e As EventArgs) Handles rb_vd_contractor_inv.CheckedChanged
        If Not rb_vd_contractor_inv.Checked Then
            Exit Sub
        End If
        If company_ID = "Multiples" Then
            MsgBox("You must choose a talreVo company on the main page first.")
            Exit Sub
        End If
        Dim r As Integer = 0
        Dim fix_find_first_row = True
        Dim firstrow As Integer

        dgv_view_data.CurrentCell = Nothing
        If dgv_view_data.Rows.Count > 0 Then
            For r = 0 To dgv_view_data.Rows.Count - 1
                dgv_view_data.Rows(r).Visible = True
                If dgv_view_data.Item(0, r).Value <> "Contractor Invoice" Then
                    dgv_view_data.Rows(r).Visible = False
                    If flag_coninv Then
                        dgv_view_data.Rows(r).Cells(2).Value = False
                    End If
                Else
                    If fix_find_first_row Then
                        firstrow = r
                        fix_find_first_row = False
                    End If
                    If flag_coninv Then
                        dgv_view_data.Rows(r).Cells(2).Value = True
                    End If
                End If
            Next
        End If

        If flag_coninv Then
            btn_toggle_select.Text = "Un-Tick All"
            CheckBox11.Checked = True
        Else
            btn_toggle_select.Text = "Tick All"
            CheckBox11.Checked = False
        End If

        If dgv_view_data.Rows.Count >= firstrow AndAlso firstrow >= 1 AndAlso dgv_view_data.Rows(firstrow).Visible Then
            dgv_view_data.FirstDisplayedScrollingRowIndex = firstrow
            dgv_view_data.Rows(firstrow).Selected = True
        End If
        Me.Button15.Text = "Choose Selected Lines"
        Me.Button15.BackColor = Color.LightGoldenrodYellow
        count_datagrid(True)
    End Sub


    ''' <summary>
    ''' Shows only "Job" rows, and flag_job controls the ticks.
    ''' </summary>
    Private Sub RadioButton8_Jobs(sender As Object, e As EventArgs) Handles rb_vd_jobs.CheckedChanged
        If Not rb_vd_jobs.Checked Then
            Exit Sub
        End If
        If company_ID = "Multiples" Then
            MsgBox("You must choose a talreVo company on the main page first.")
            Exit Sub
        End If
        Dim r As Integer = 0
        Dim fix_find_first_row = True
        Dim firstrow As Integer
        dgv_view_data.CurrentCell = Nothing
        If dgv_view_data.Rows.Count > 0 Then
            For r = 0 To dgv_view_data.Rows.Count - 1
                dgv_view_data.Rows(r).Visible = True
                If dgv_view_data.Item(0, r).Value <> "Job" Then
                    dgv_view_data.Rows(r).Visible = False
                    If flag_job Then
                        dgv_view_data.Rows(r).Cells(2).Value = False
                    End If
                Else
                    If fix_find_first_row Then
                        firstrow = r
                        fix_find_first_row = False
                    End If
                    If flag_job Then
                        dgv_view_data.Rows(r).Cells(2).Value = True
                    End If
                End If
            Next
        End If


        If flag_job Then
            btn_toggle_select.Text = "Un-Tick All"
            CheckBox11.Checked = True
        Else
            btn_toggle_select.Text = "Tick All"
            CheckBox11.Checked = False
        End If

        If dgv_view_data.Rows.Count >= firstrow AndAlso firstrow >= 1 AndAlso dgv_view_data.Rows(firstrow).Visible Then
            dgv_view_data.FirstDisplayedScrollingRowIndex = firstrow
            dgv_view_data.Rows(firstrow).Selected = True
        End If
        Me.Button15.Text = "Choose Selected Lines"
        Me.Button15.BackColor = Color.LightGoldenrodYellow
        count_datagrid(True)
    End Sub


    ''' <summary>
    ''' Shows every row and always ticks column 2, with no flag involved. Because any non-empty grid
    ''' sets firstrow to 0 on the first pass, the scroll block below never runs for this view. It is
    ''' the only filter that enables Button15 and calls toggle_selectall_selectindivdual(True).
    ''' </summary>
    Private Sub All_Option_Selected(sender As Object, e As EventArgs) Handles rb_vd_all.CheckedChanged
        If Not rb_vd_all.Checked Then
            Exit Sub
        End If
        If company_ID = "Multiples" Then
            MsgBox("You must choose a talreVo company on the main page first.")
            Exit Sub
        End If
        Dim r As Integer = 0
        Dim fix_find_first_row = True
        Dim firstrow As Integer
        dgv_view_data.CurrentCell = Nothing
        If dgv_view_data.Rows.Count > 0 Then
            For r = 0 To dgv_view_data.Rows.Count - 1
                dgv_view_data.Rows(r).Visible = True
                dgv_view_data.Rows(r).Cells(2).Value = True

                If fix_find_first_row Then
                    firstrow = r
                    fix_find_first_row = False
                End If
            Next
        End If
        CheckBox11.Checked = True
        btn_toggle_select.Text = "Un-Tick All"
        toggle_selectall_selectindivdual(True)
        If dgv_view_data.Rows.Count >= firstrow AndAlso firstrow >= 1 AndAlso dgv_view_data.Rows(firstrow).Visible Then
            dgv_view_data.FirstDisplayedScrollingRowIndex = firstrow
            dgv_view_data.Rows(firstrow).Selected = True
        End If

        Me.Button15.Text = "Choose Selected Lines"
        Me.Button15.BackColor = Color.LightGoldenrodYellow
        Me.Button15.Enabled = True
        count_datagrid(True)
    End Sub



    ''' <summary>
    ''' Zeroes both sets of shared per-type counters: the plain counts and the U_ counts.
    ''' invoice_lines_count and inventory_count have no U_ partner. count_indexes is reset to an
    ''' empty string rather than a number.
    ''' </summary>
    Sub reset_counter_vars()
        client_count = 0
        supplier_count = 0
        employee_count = 0
        invoice_count = 0
        invoice_lines_count = 0
        payment_count = 0
        credit_count = 0
        supplierInv_count = 0
        contractorInv_count = 0
        receipt_count = 0
        job_count = 0
        inventory_count = 0

        U_client_count = 0
        U_supplier_count = 0
        U_employee_count = 0
        U_invoice_count = 0
        U_payment_count = 0
        U_credit_count = 0
        U_supplierInv_count = 0
        U_contractorInv_count = 0
        U_receipt_count = 0
        U_job_count = 0
        count_indexes = ""
    End Sub


    ''' <summary>
    ''' Writes a heading to txt_test and starts the connection test on a background worker, then
    ''' returns without waiting. The result of the test arrives later through connection_error and
    ''' myob_company_name. The function returns False only when creating or starting the worker
    ''' throws, and that case is also logged through common.writeLogToTalreVo. The return type is
    ''' undeclared, so the Boolean comes back as Object.
    ''' </summary>
    Public Function test_myob()
        Dim flag As Boolean = True
        txt_test.Text &= "-----------------------------------------------" & vbNewLine.ToString()
        txt_test.Text &= "TESTING CONNECTION TO MYOB" & vbNewLine.ToString()
        txttoadd = "TESTING CONNECTION TO MYOB" & vbNewLine.ToString() & "Opening communications to MYOB..." & vbNewLine.ToString()

        txt_test.Text &= "Attempting connection to " & myob_datafile & "..." & vbNewLine.ToString()
        ' Pumps messages so that the text box shows the new lines before the worker starts.
        Application.DoEvents()
        Try
            ' Because the worker is wired with Handles, assigning a new instance to the field
            ' moves the DoWork handler onto it. Each call therefore gets a fresh worker that is
            ' not busy.
            MYOBTest_worker = New BackgroundWorker
            MYOBTest_worker.WorkerReportsProgress = True
            MYOBTest_worker.WorkerSupportsCancellation = True
            MYOBTest_worker.RunWorkerAsync()
        Catch ex As Exception
            txt_test.Text &= "FAILED" & vbNewLine.ToString() & ex.Message.ToString() & vbNewLine.ToString()
            txttoadd = "MYOB Test Failed: " & ex.Message
            common.writeLogToTalreVo("", "Error", txttoadd, 0, "")
            flag = False
        End Try


        Return flag
    End Function

    ''' <summary>
    ''' Runs off the UI thread against the shared m_objOdbcConn, using the connection string from
    ''' myobCS(""). On success it stores the first CompanyName value and sets connection_error to an
    ''' empty string. Any exception stores its message in connection_error and closes the connection
    ''' instead.
    ''' </summary>
    Private Sub MYOBTest_worker_DoWork(sender As Object, e As DoWorkEventArgs) Handles MYOBTest_worker.DoWork
        Dim bCancel As Boolean = False
        Try
            Dim s As String = myobCS("")
            m_objOdbcConn.ConnectionString = s
            m_objOdbcConn.Open()
            Dim sqlquery As String = "select CompanyName from DataFileInformation"

            System.Windows.Forms.Application.DoEvents()

            Dim odbcCommand1 As New OdbcCommand(sqlquery, m_objOdbcConn)

            Dim adapt2 As New OdbcDataAdapter
            adapt2.SelectCommand = odbcCommand1

            Dim reader2 As OdbcDataReader
            reader2 = odbcCommand1.ExecuteReader()
            System.Windows.Forms.Application.DoEvents()
            ' The result of Read is not checked. An empty DataFileInformation table makes
            ' GetString throw, and its message ends up in connection_error.
            reader2.Read()
            System.Windows.Forms.Application.DoEvents()
            myob_company_name = reader2.GetString(0)
            reader2.Close()


            ' The connection is closed on both paths, so the next test can assign a new
            ' ConnectionString to the same shared object.
            m_objOdbcConn.Close()

            If bCancel = True Then
                connection_error = "Operation cancelled by user"
                MYOBTest_worker.CancelAsync()
            Else
                connection_error = ""
            End If
        Catch ex As Exception
            ' connection_error is the only channel for the failure, since the exception is caught
            ' here rather than reaching the worker's completion result.
            connection_error = ex.Message.ToString()
            m_objOdbcConn.Close()
            MYOBTest_worker.CancelAsync()
        End Try
    End Sub

    Private Sub MYOBTest_worker_ProgressChanged(sender As Object, e As ProgressChangedEventArgs) Handles MYOBTest_worker.ProgressChanged
    End Sub

End Class
