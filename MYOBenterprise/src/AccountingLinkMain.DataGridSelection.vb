' Keeps the per-type selection counts for the dgv_view_data grid in step with the ticks in the
' grid, and handles the mouse clicks that select rows or flip the tick-all check boxes.
' count_datagrid walks every row once and starts all counters and index strings again from zero.
' It reads each row's type from column 0, the Select tick from column 2, a second tick from column
' 3 and a reference number from column 4, then writes the "x of y" labels. Header clicks on column
' 2 and the Tick All button flip CheckBox11 and the button text, and so does uncheckallsearch. The
' untick path and uncheckallsearch recount through toggle_selectall_selectindivdual, and the show
' and hide functions switch the please-wait panel.
Imports System.Data.OleDb
Imports Newtonsoft.Json
Partial Public Class AccountingLinkMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' For each type, the number of rows whose Select tick equals the value passed to
    ''' count_datagrid; payment_count counts distinct reference numbers instead.
    ''' </summary>
    Public client_count, supplier_count, employee_count, invoice_count, payment_count, credit_count,
        supplierInv_count, contractorInv_count, receipt_count, job_count, inventory_count As Integer

    ''' <summary>
    ''' For each type, every row whose tick is either True or False; count_datagrid sets these again
    ''' from zero on each call.
    ''' </summary>
    Public U_client_count, U_supplier_count, U_employee_count, U_invoice_count, U_payment_count, U_credit_count,
    U_supplierInv_count, U_contractorInv_count, U_receipt_count, U_job_count, U_inventory_count As Integer
    ''' <summary>
    ''' The plain counters and count_indexes take rows whose tick equals trueorfalse, and the U_
    ''' counters take both tick states, so passing False counts the unticked rows instead. It always
    ''' returns True.
    ''' </summary>
    Function count_datagrid(Optional ByVal trueorfalse As Boolean = True) 'if count for true set or false

        Dim cbstate2 As Boolean
        Dim name_t As String
        Dim total_t, u_t, name_count_t As Integer

        ' cbstate2 holds the opposite tick value, so each type below has a matching branch and a
        ' non-matching branch.
        If trueorfalse = True Then
            cbstate2 = False

        Else
            cbstate2 = True
        End If

        name_t = ""

        total_t = 0
        u_t = 0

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
        U_inventory_count = 0

        client_count = 0
        supplier_count = 0
        employee_count = 0
        invoice_count = 0
        payment_count = 0
        credit_count = 0
        supplierInv_count = 0
        contractorInv_count = 0
        receipt_count = 0
        job_count = 0
        inventory_count = 0
        ' count_indexes gathers row indexes as a comma-led string; for example, rows 0 and 3 give
        ' ",0,3". inv_indexes, supInv_indexes and supPO_indexes are only cleared here and are not
        ' filled by this method.
        count_indexes = ""
        inv_indexes = ""
        supInv_indexes = ""
        supPO_indexes = ""
        neexport_count = 0


        name_count_t = 0
        name_t = ""
        ' headercount counts non-Inventory rows less repeated payment rows, and it becomes the
        ' second number of lbl_selected_all.
        Dim headercount = 0
        display_payment_count = 0
        For Each row As DataGridViewRow In dgv_view_data.Rows

            'data column
            Dim dgvcb As dgvcbcell = TryCast(row.Cells(2), dgvcbcell)
            ' Columns 2 and 3 must hold dgvcbcell cells, because TryCast gives Nothing for any
            ' other cell type and reading Value would then throw.
            Dim dgvcbuseall As dgvcbcell = TryCast(row.Cells(3), dgvcbcell)
            Dim dgvcell As DataGridViewCell = row.Cells(0)
            Dim dgvcellname As DataGridViewCell = row.Cells(1)
            Dim dgvcellrefnum As DataGridViewCell = row.Cells(4)

            'count the headers
            If dgvcell.Value.ToString.Contains("Inventory") = False Then
                headercount += 1
            End If

            'count the selected
            If dgvcb.Value = True And dgvcell.Value.ToString.Contains("Inventory") = False Then
                ' This counts ticked rows whatever trueorfalse is, so lbl_selected_all always
                ' shows the ticked rows.
                total_t += 1
            End If
            If dgvcbuseall.Value = True Then
                neexport_count += 1
            End If

            'Client AND Job
            If dgvcell.Value = "Client" And dgvcb.Value = trueorfalse Then

                ' Client, Supplier, Contractor, Employee, Deposit, Progress Claim, Payment,
                ' Credit, Contractor Invoice and Job rows add their index here; Invoice, supplier
                ' invoice and supplier credit rows do not.
                count_indexes = count_indexes & "," & row.Index
                client_count += 1
                U_client_count += 1

            ElseIf dgvcell.Value = "Client" And dgvcb.Value = cbstate2 Then
                U_client_count += 1
            End If

            'Supplier and Contractor are now called [Supplier] in the select all
            If (dgvcell.Value = "Supplier" Or dgvcell.Value = "Contractor") And dgvcb.Value = trueorfalse Then

                ' The test is exact equality, so "Contractor Invoice" and "Supplier Invoice" rows
                ' do not land in the supplier counts.
                count_indexes = count_indexes & "," & row.Index
                supplier_count += 1
                U_supplier_count += 1

            ElseIf (dgvcell.Value = "Supplier" Or dgvcell.Value = "Contractor") And dgvcb.Value = cbstate2 Then
                U_supplier_count += 1
            End If

            'employee
            If dgvcell.Value = "Employee" And dgvcb.Value = trueorfalse Then

                count_indexes = count_indexes & "," & row.Index
                employee_count += 1
                U_employee_count += 1

            ElseIf dgvcell.Value = "Employee" And dgvcb.Value = cbstate2 Then
                U_employee_count += 1
            End If

            'invoice
            If dgvcell.Value = "Invoice" And dgvcb.Value = trueorfalse Then
                invoice_count += 1
                U_invoice_count += 1

            ElseIf dgvcell.Value = "Invoice" And dgvcb.Value = cbstate2 Then
                U_invoice_count += 1
            End If

            'deposit (combined with invoice)
            If (dgvcell.Value = "Deposit" Or dgvcell.Value = "Progress Claim") And dgvcb.Value = trueorfalse Then

                ' Deposit and Progress Claim rows feed the same invoice counters as Invoice rows.
                count_indexes = count_indexes & "," & row.Index
                invoice_count += 1
                U_invoice_count += 1

            ElseIf (dgvcell.Value = "Deposit" Or dgvcell.Value = "Progress Claim") And dgvcb.Value = cbstate2 Then
                U_invoice_count += 1
            End If

            'payment
            If dgvcell.Value = "Payment" And dgvcb.Value = trueorfalse Then

                count_indexes = count_indexes & "," & row.Index
                ' U_payment_count includes repeated reference numbers, but the payments label uses
                ' display_payment_count as its total.
                U_payment_count += 1

                Dim tmp_pay As String = dgvcellrefnum.Value
                ' name_t holds the reference numbers seen so far, joined by spaces. Padding both
                ' sides makes the match whole-word: " 100 200 " contains " 100 " but not " 10 ". A
                ' repeat removes the row from headercount and, if it is ticked, from total_t.
                If InStr(name_t & " ", " " & tmp_pay & " ") <> 0 Then
                    headercount -= 1
                    If dgvcb.Value = True Then
                        total_t -= 1
                    End If
                Else
                    ' Only the first row for each reference number raises payment_count, and only
                    ' when that row's tick matches. For example, ticked refs 100, 100 and 200 give
                    ' payment_count 2, display_payment_count 2 and U_payment_count 3.
                    name_t = name_t + " " + tmp_pay
                    'payment_count
                    payment_count += 1
                    display_payment_count += 1
                End If

            ElseIf dgvcell.Value = "Payment" And dgvcb.Value = cbstate2 Then

                U_payment_count += 1
                ' This runs the same duplicate check, so display_payment_count ends as the number
                ' of distinct reference numbers across all payment rows in either tick state.
                Dim tmp_pay As String = dgvcellrefnum.Value
                If InStr(name_t & " ", " " & tmp_pay & " ") <> 0 Then
                    headercount -= 1
                    If dgvcb.Value = True Then
                        total_t -= 1
                    End If
                Else
                    name_t = name_t + " " + tmp_pay
                    display_payment_count += 1
                End If
            End If

            'credit
            If dgvcell.Value = "Credit" And dgvcb.Value = trueorfalse Then

                count_indexes = count_indexes & "," & row.Index
                credit_count += 1
                U_credit_count += 1

            ElseIf dgvcell.Value = "Credit" And dgvcb.Value = cbstate2 Then
                U_credit_count += 1
            End If

            'SUPPLIER Invoice and Credit
            If (dgvcell.Value = "Supplier Invoice" Or dgvcell.Value = "Invalid Supplier Invoice" Or dgvcell.Value = "Invalid Supplier Credit" Or dgvcell.Value = "Supplier Credit") And dgvcb.Value = trueorfalse Then
                supplierInv_count += 1
                U_supplierInv_count += 1

            ElseIf (dgvcell.Value = "Supplier Invoice" Or dgvcell.Value = "Invalid Supplier Invoice" Or dgvcell.Value = "Invalid Supplier Credit" Or dgvcell.Value = "Supplier Credit") And dgvcb.Value = cbstate2 Then
                U_supplierInv_count += 1
            End If

            'Contractor invoice
            If dgvcell.Value = "Contractor Invoice" And dgvcb.Value = trueorfalse Then

                count_indexes = count_indexes & "," & row.Index
                contractorInv_count += 1
                U_contractorInv_count += 1

            ElseIf dgvcell.Value = "Contractor Invoice" And dgvcb.Value = cbstate2 Then
                U_contractorInv_count += 1
            End If

            'job
            If dgvcell.Value = "Job" And dgvcb.Value = trueorfalse Then

                count_indexes = count_indexes & "," & row.Index
                job_count += 1
                U_job_count += 1

            ElseIf dgvcell.Value = "Job" And dgvcb.Value = cbstate2 Then
                U_job_count += 1
            End If

            'inventory
            If dgvcell.Value.ToString.Contains("Inventory") Then
                ' Inventory rows match by Contains and are counted whatever their tick, so both
                ' inventory counters end equal. These rows stay out of headercount and total_t.
                inventory_count += 1
                U_inventory_count += 1
            End If


            ' Pending window messages are processed after each row, so the form stays responsive,
            ' and other handlers may run while the count is still under way.
            Application.DoEvents()
        Next

        ' Payments show distinct reference numbers on both sides of the label, and inventory shows
        ' only its total.
        lbl_selected_all.Text = total_t & " of " & headercount
        lbl_selected_clients.Text = client_count & " of " & U_client_count
        lbl_selected_sup.Text = supplier_count & " of " & U_supplier_count
        lbl_selected_inv.Text = invoice_count & " of " & U_invoice_count
        lbl_selected_supinv.Text = supplierInv_count & " of " & U_supplierInv_count
        lbl_selected_coninv.Text = contractorInv_count & " of " & U_contractorInv_count
        lbl_selected_jobs.Text = job_count & " of " & U_job_count
        lbl_selected_payments.Text = payment_count & " of " & display_payment_count
        lbl_selected_emp.Text = employee_count & " of " & U_employee_count
        lbl_inventory_count.Text = U_inventory_count

        Return True
    End Function
    ''' <summary>
    ''' A right click clears the selection and moves the current cell to the name column of the
    ''' clicked row. On columns 0, 1 or 4 it also selects all five cells of that row. A left click
    ''' on the header of column 2 or 3 toggles CheckBox11 or CheckBox1.
    ''' </summary>
    Private Sub dgv_view_data_CellMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles dgv_view_data.CellMouseDown
        Select Case e.Button
            Case Windows.Forms.MouseButtons.Right
                For Each cell As DataGridViewCell In dgv_view_data.SelectedCells
                    cell.Selected = False
                Next
                ' A RowIndex of -1 means the header row, and this guard keeps Rows(-1) from being
                ' read.
                If e.RowIndex >= 0 Then
                    dgv_view_data.CurrentCell = dgv_view_data.Rows(e.RowIndex).Cells(1) 'set data name as the current cell
                End If
                If (e.ColumnIndex = 0 Or e.ColumnIndex = 1 Or e.ColumnIndex = 4) And e.RowIndex >= 0 Then
                    dgv_view_data.Rows(e.RowIndex).Cells(0).Selected = True
                    dgv_view_data.Rows(e.RowIndex).Cells(1).Selected = True
                    dgv_view_data.Rows(e.RowIndex).Cells(2).Selected = True
                    dgv_view_data.Rows(e.RowIndex).Cells(3).Selected = True
                    dgv_view_data.Rows(e.RowIndex).Cells(4).Selected = True

                End If
                Exit Select

            Case Windows.Forms.MouseButtons.Left

                ' Unticking through the header sets the button to "Tick All" and recounts; ticking
                ' only changes CheckBox11 and the button text here.
                If e.RowIndex = -1 And e.ColumnIndex = 2 Then
                    If CheckBox11.Checked Then
                        CheckBox11.Checked = False
                        btn_toggle_select.Text = "Tick All"
                        toggle_selectall_selectindivdual(False)
                        'untick all 
                    Else

                        CheckBox11.Checked = True
                        btn_toggle_select.Text = "Un-Tick All"
                        'tick all
                    End If
                End If

                If e.RowIndex = -1 And e.ColumnIndex = 3 Then

                    If CheckBox1.Checked Then
                        CheckBox1.Checked = False
                        'untick all 
                    Else
                        CheckBox1.Checked = True
                        'tick all
                    End If
                End If

                Exit Select

        End Select
    End Sub
    ''' <summary>
    ''' The Tick All / Un-Tick All button does what a left click on the Select column's header does.
    ''' </summary>
    Private Sub btn_toggle_select_Click(sender As Object, e As EventArgs) Handles btn_toggle_select.Click
        ' Column 2 with row -1 is the Select header, and the button itself goes on as sender.
        dgv_view_data_CellMouseDown(sender, New DataGridViewCellMouseEventArgs(2, -1, 0, 0, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)))
    End Sub
    Function uncheckallsearch()

        ' Only controls placed directly on tabViewData are visited, so radio buttons inside nested
        ' containers keep their state.
        For Each search_radio As Control In tabViewData.Controls
            If (TypeOf search_radio Is RadioButton) Then
                Dim rb As RadioButton = CType(search_radio, RadioButton)
                rb.Checked = False
            End If
        Next
        ' This restores the same tick-all state as the header's tick path and then recounts the
        ' labels.
        CheckBox11.Checked = True
        btn_toggle_select.Text = "Un-Tick All"
        toggle_selectall_selectindivdual(True)

        Return True
    End Function


    ''' <summary>
    ''' Shows the please-wait panel and its two labels, and hides lbl_data_found; it always returns
    ''' True.
    ''' </summary>
    Function show_loading_panel()

        panel_please_wait.Visible = True
        Label12.Visible = True
        Label13.Visible = True
        lbl_data_found.Visible = False


        Return True

    End Function
    ''' <summary>
    ''' Hides the same controls; lbl_data_found is hidden by both this and show_loading_panel.
    ''' </summary>
    Function hide_loading_panel()

        panel_please_wait.Visible = False
        Label12.Visible = False
        Label13.Visible = False
        lbl_data_found.Visible = False

        Return True

    End Function
    ''' <summary>
    ''' Called with True once every row is ticked and with False when the ticks are changed by hand
    ''' (the header untick or a single row). Either way the "selected of total" labels are counted
    ''' again, so they follow the ticks.
    ''' </summary>
    Public Sub toggle_selectall_selectindivdual(ByVal selectAll As Boolean)
        ' It always recounts with True whichever value arrives, so the first number of each label
        ' counts ticked rows.
        count_datagrid(True)
    End Sub

End Class
