' Handles host selection, default and per-company settings, log history views, the export grid, a
' customer matching report, an elapsed-time display and a few persisted option toggles for the
' main form. Changing the host re-reads settings, picks set_for and webaddress from the version
' combo, resets paging and company state, reloads the company's settings into the text boxes and
' clears the grid. The grid's columns are built once when the data tab becomes visible. The click
' handlers then address the two checkbox columns by index 2 and 3, so the column order set up
' there and the handlers must stay in step. The elapsed-time label depends on thisStopwatch and
' thisTimer, which are shared between the tick handler and the background worker's completion
' handler.
Imports System
Imports System.Data.Odbc
Imports System.ComponentModel
Imports System.Threading
Imports System.Text.RegularExpressions
Imports IniParser                               'parsing INI files
Imports System.IO

Partial Public Class AccountingLinkMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Buttons are disabled for the whole host switch and re-enabled only as the last step, after
    ''' the grid has been cleared.
    ''' </summary>
    Private Sub cb_hosts_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_hosts.SelectedIndexChanged
        common.disable_buttons()
        ' The new host key is stored under LOGIN/HOSTID before any settings are read.
        common.iniSave("LOGIN", "HOSTID", common.getHostKey())

        ' read_talrevo_MYOB_settings runs twice in this handler with different flags: here before
        ' the version and web address are chosen, and again below after the company state has been
        ' reset.
        read_talrevo_MYOB_settings(True, True, False)

        ' Index 0 sets set_for to "E" and builds webaddress from Host with an https prefix. Any
        ' other index sets "S", uses the fixed simPROstreamline_webaddress and takes simprolite_ID
        ' from the server text box.
        If cb_talrevo_version.SelectedIndex = 0 Then
            common.writeLogToTalreVo("", "Info", "Setting talreVo version to Enterprise", 9, "")
            set_for = "E"
            webaddress = "https://" + Host
        Else
            common.writeLogToTalreVo("", "Info", "Setting talreVo version to Streamline", 9, "")
            set_for = "S"
            webaddress = simPROstreamline_webaddress
            simprolite_ID = txt_talrevo_server.Text
        End If

        ' talreVoVersion is computed only after set_for and webaddress have been assigned for the
        ' chosen host.
        talreVoVersion = common.checkVersion("")

        lbl_myob_company_name.Text = myob_company_name
        ' This handler only ever makes cb_load_dependents visible. Switching to a host where V11
        ' is False leaves it as it was.
        If V11 = True Then 'If this is an MYOB Version 11 - and is setup to use Accounting files -  then allow the user the optino to download the dependent data (supplier, customers, etc) at the same time as the job data
            cb_load_dependents.Visible = True
        End If

        If debug Then
            common.write_debug("Populating the Search box with Valid Options")
        End If

        fill_searchbox()

        ' These values are reset on every host change so that data, company counts and paging from
        ' the previous host are not carried over. talrevo_changed is raised before the second
        ' settings read.
        Data_Exists = "No"

        company_count = 0
        first_page = 0
        talrevo_changed = True
        company_ID = common.get_company_id()
        ' The remembered company is read from the INI section named after the host itself.
        selectedCompany = common.iniLoad(Host, "SELECTED_COMPANY")
        read_talrevo_MYOB_settings(True, False, False)

        If cb_talrevo_company.Enabled Then 'this control is disabled when not talked to talrevo yet -- otherwish goes up one select too far
            ' Array.IndexOf returns -1 when the stored company is not in company_ID_Array, and
            ' assigning -1 clears the combo's selection.
            Dim compIndex As Integer = Array.IndexOf(company_ID_Array, selectedCompany)
            cb_talrevo_company.SelectedIndex = compIndex
        Else
            ' With the combo disabled, selectedCompany falls back to 0 so that the log line and
            ' settings lookup below still have a value.
            selectedCompany = 0
        End If

        ' The log line is best effort. An index outside company_ID_Array, for example when the
        ' array is empty, is swallowed and the handler carries on.
        Try
            common.writeLogToTalreVo("", "Events", "Company Changed to: " & company_ID_Array(selectedCompany), 9, "")
        Catch ex As Exception

        End Try

        ' The returned list is read by position: 0 is the program file location, 1 the data file,
        ' 2 the username and 3 the password. It must hold at least four entries.
        Dim reg As List(Of String) = common.getMyobSettings(Host, selectedCompany)
        txt_location_of_program_file.Text = reg(0)
        txt_location_of_data_file.Text = reg(1)
        txt_myob_username.Text = reg(2)
        txt_myob_password.Text = reg(3)
        ' The grid is cleared after the new settings are shown, so rows loaded for the previous
        ' host cannot be exported against the new one.
        clear_grid()
        common.enable_buttons()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles btn_edit_def_myob_settings.Click
        ' Show opens the settings form modelessly, so this handler returns straight away.
        editMYOBSettings.Show()
    End Sub

    Private Sub btn_load_def_myob_settings_Click(sender As Object, e As EventArgs) Handles btn_load_def_myob_settings.Click
        ' Uses the same four-entry layout as the host change handler, but passes an empty host and
        ' -1 in place of a company, so the values are not tied to the current selection.
        Dim reg As List(Of String) = common.getMyobSettings("", -1)
        txt_location_of_program_file.Text = reg(0)
        txt_location_of_data_file.Text = reg(1)
        txt_myob_username.Text = reg(2)
        txt_myob_password.Text = reg(3)
    End Sub

    Private Sub Button2_Click_1(sender As Object, e As EventArgs) Handles btn_setup_exit.Click
        ' Settings are saved first, and doClose is set before Close so that it is already True
        ' when the form's closing events run.
        save_talrevoMYOBsettings(True)
        doClose = True
        Me.Close()
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Process.Start(url_wiki_setup)
    End Sub

    Private Sub cb_history_filter_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_history_filter.SelectedIndexChanged
        common.filterLogs()
    End Sub

    Private Sub btn_filter_Click(sender As Object, e As EventArgs) Handles btn_filter.Click
        common.filterLogsText()
    End Sub

    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        ' Restores the unfiltered view: the full history box is shown again and the filtered box
        ' is hidden and emptied.
        txt_history.Visible = True
        txt_filtered.Visible = False
        txt_filtered.Clear()
    End Sub

    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles btn_todaysLogs.Click
        common.openLogFile()
    End Sub

    Private Sub DataTab_VisibleChanged(sender As Object, e As EventArgs) Handles DataTab.VisibleChanged
        ' VisibleChanged fires each time the tab is shown or hidden, so columns are added only
        ' while the grid has none. Without this check every visit would append another full set.
        If dgv_view_data.ColumnCount = 0 Then 'only add the columns if there arent' any already (otherwise it makes three lots -- usefull for debugging too  -)

            ' Add order sets the column indexes used elsewhere. 0 is the type, 1 the data text, 2
            ' the checkbox named NeverExport (header "Select"), 3 the checkbox named Sel (header
            ' "Skip Export"), 4 the record number, and 5 onward are hidden.
            Dim dataGridViewColumnPeg1 As New DataGridViewTextBoxColumn()
            dataGridViewColumnPeg1.CellTemplate = New DataGridViewTextBoxCell()
            dgv_view_data.Columns.Add(dataGridViewColumnPeg1)
            dataGridViewColumnPeg1.Name = "cbType"
            dataGridViewColumnPeg1.HeaderText = "Type"
            dataGridViewColumnPeg1.Width = 110
            dataGridViewColumnPeg1.DisplayIndex = 0

            Dim dataGridViewColumnPeg2 As New DataGridViewTextBoxColumn()
            dataGridViewColumnPeg2.CellTemplate = New DataGridViewTextBoxCell()
            dgv_view_data.Columns.Add(dataGridViewColumnPeg2)
            dataGridViewColumnPeg2.Name = "cbData"
            dataGridViewColumnPeg2.HeaderText = "Data from talreVo to export"
            dataGridViewColumnPeg2.Width = 414
            ' Fill makes this column take whatever width the other visible columns leave, so its
            ' Width acts only as a starting size.
            dataGridViewColumnPeg2.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            dataGridViewColumnPeg2.DisplayIndex = 1

            Dim datagridviewcheckboxcolumn As New System.Windows.Forms.DataGridViewCheckBoxColumn
            ' Both checkbox columns use dgvcbcell as the cell template because the click handlers
            ' cast cells in columns 2 and 3 to dgvcbcell. Any other cell type would make those
            ' CType calls fail.
            datagridviewcheckboxcolumn.CellTemplate = New dgvcbcell()
            dgv_view_data.Columns.Add(datagridviewcheckboxcolumn)
            datagridviewcheckboxcolumn.DisplayIndex = 2
            datagridviewcheckboxcolumn.HeaderText = "Select"
            datagridviewcheckboxcolumn.Name = "NeverExport"
            datagridviewcheckboxcolumn.MinimumWidth = 5
            datagridviewcheckboxcolumn.Width = 80
            datagridviewcheckboxcolumn.FalseValue = False
            datagridviewcheckboxcolumn.TrueValue = True

            Dim datagridviewcheckboxcolumn2 As New System.Windows.Forms.DataGridViewCheckBoxColumn
            datagridviewcheckboxcolumn2.CellTemplate = New dgvcbcell()
            dgv_view_data.Columns.Add(datagridviewcheckboxcolumn2)
            datagridviewcheckboxcolumn2.DisplayIndex = 3
            datagridviewcheckboxcolumn2.HeaderText = "Skip Export"
            datagridviewcheckboxcolumn2.Name = "Sel"
            datagridviewcheckboxcolumn2.MinimumWidth = 5
            datagridviewcheckboxcolumn2.Width = 80
            datagridviewcheckboxcolumn2.FalseValue = False
            datagridviewcheckboxcolumn2.TrueValue = True
            datagridviewcheckboxcolumn2.ToolTipText = "Will flag the data in talreVo so that it will not show next time you load new data form talreVo."

            Dim dataGridViewColumn11 As New DataGridViewTextBoxColumn()
            dataGridViewColumn11.CellTemplate = New DataGridViewTextBoxCell()
            dgv_view_data.Columns.Add(dataGridViewColumn11)
            dataGridViewColumn11.Name = "cbRecord"
            dataGridViewColumn11.HeaderText = "Record #"
            dataGridViewColumn11.Width = 100
            dataGridViewColumn11.DisplayIndex = 4

            ' Columns from index 5 onward are hidden and carry per-row values that are not shown
            ' to the user.
            Dim dataGridViewColumn12 As New DataGridViewTextBoxColumn()
            dataGridViewColumn12.CellTemplate = New DataGridViewTextBoxCell()
            dgv_view_data.Columns.Add(dataGridViewColumn12)
            dataGridViewColumn12.Name = "cbXmlData"
            dataGridViewColumn12.Width = 100
            dataGridViewColumn12.Visible = False
            dataGridViewColumn12.DisplayIndex = 5

            Dim dataGridViewColumn13 As New DataGridViewTextBoxColumn()
            dataGridViewColumn13.CellTemplate = New DataGridViewTextBoxCell()
            dgv_view_data.Columns.Add(dataGridViewColumn13)
            dataGridViewColumn13.Name = "cbSqlData"
            dataGridViewColumn13.Width = 100
            dataGridViewColumn13.Visible = False
            dataGridViewColumn13.DisplayIndex = 6

            Dim dataGridViewColumn1 As New DataGridViewTextBoxColumn()
            dataGridViewColumn1.CellTemplate = New DataGridViewTextBoxCell()
            dgv_view_data.Columns.Add(dataGridViewColumn1)
            dataGridViewColumn1.Name = "cbData1"
            dataGridViewColumn1.Width = 100
            dataGridViewColumn1.Visible = False
            dataGridViewColumn1.DisplayIndex = 7

            Dim dataGridViewColumn2 As New DataGridViewTextBoxColumn()
            dataGridViewColumn2.CellTemplate = New DataGridViewTextBoxCell()
            dgv_view_data.Columns.Add(dataGridViewColumn2)
            dataGridViewColumn2.Name = "cbData2"
            dataGridViewColumn2.Width = 100
            dataGridViewColumn2.Visible = False
            dataGridViewColumn2.DisplayIndex = 8


            Dim dataGridViewColumn3 As New DataGridViewTextBoxColumn()
            dataGridViewColumn3.CellTemplate = New DataGridViewTextBoxCell()
            dgv_view_data.Columns.Add(dataGridViewColumn3)
            dataGridViewColumn3.Name = "cbData3"
            dataGridViewColumn3.Width = 100
            dataGridViewColumn3.Visible = False
            dataGridViewColumn3.DisplayIndex = 9

            Dim dataGridViewColumn4 As New DataGridViewTextBoxColumn()
            dataGridViewColumn4.CellTemplate = New DataGridViewTextBoxCell()
            dgv_view_data.Columns.Add(dataGridViewColumn4)
            dataGridViewColumn4.Name = "cbData4"
            dataGridViewColumn4.Width = 100
            dataGridViewColumn4.Visible = False
            dataGridViewColumn4.DisplayIndex = 10

            Dim dataGridViewColumn5 As New DataGridViewTextBoxColumn()
            dataGridViewColumn5.CellTemplate = New DataGridViewTextBoxCell()
            dgv_view_data.Columns.Add(dataGridViewColumn5)
            dataGridViewColumn5.Name = "cbData1"
            dataGridViewColumn5.Width = 100
            dataGridViewColumn5.Visible = False
            dataGridViewColumn5.DisplayIndex = 11


            Dim dataGridViewColumn6 As New DataGridViewTextBoxColumn()
            dataGridViewColumn6.CellTemplate = New DataGridViewTextBoxCell()
            dgv_view_data.Columns.Add(dataGridViewColumn6)
            dataGridViewColumn6.Name = "cbData1"
            dataGridViewColumn6.Width = 100
            dataGridViewColumn6.Visible = False
            dataGridViewColumn6.DisplayIndex = 7

            Dim dataGridViewColumn7 As New DataGridViewTextBoxColumn()
            dataGridViewColumn7.CellTemplate = New DataGridViewTextBoxCell()
            dgv_view_data.Columns.Add(dataGridViewColumn7)
            dataGridViewColumn7.Name = "cbData1"
            dataGridViewColumn7.Width = 100
            dataGridViewColumn7.Visible = False
            dataGridViewColumn7.DisplayIndex = 12

            Dim dataGridViewColumn8 As New DataGridViewTextBoxColumn()
            dataGridViewColumn8.CellTemplate = New DataGridViewTextBoxCell()
            dgv_view_data.Columns.Add(dataGridViewColumn8)
            dataGridViewColumn8.Name = "cbData8"
            dataGridViewColumn8.Width = 100
            dataGridViewColumn8.Visible = False
            dataGridViewColumn8.DisplayIndex = 13

            Dim dataGridViewColumn9 As New DataGridViewTextBoxColumn()
            dataGridViewColumn9.CellTemplate = New DataGridViewTextBoxCell()
            dgv_view_data.Columns.Add(dataGridViewColumn9)
            dataGridViewColumn9.Name = "cbData9"
            dataGridViewColumn9.Width = 100
            dataGridViewColumn9.Visible = False
            dataGridViewColumn9.DisplayIndex = 14

            Dim dataGridViewColumn10 As New DataGridViewTextBoxColumn()
            dataGridViewColumn10.CellTemplate = New DataGridViewTextBoxCell()
            dgv_view_data.Columns.Add(dataGridViewColumn10)
            dataGridViewColumn10.Name = "cbOrder"
            dataGridViewColumn10.Width = 100
            dataGridViewColumn10.Visible = False
            ' Programmatic sort mode stops header clicks from sorting this column. It is ordered
            ' only when code sorts the grid by it.
            dataGridViewColumn10.SortMode = DataGridViewColumnSortMode.Programmatic
            dataGridViewColumn10.DisplayIndex = 15


        End If
        ' Forces a repaint so newly added columns appear straight away.
        dgv_view_data.Update()
        dgv_view_data.Refresh()
    End Sub

    Private Sub dp_jobs_ValueChanged(sender As Object, e As EventArgs) Handles dp_jobs.ValueChanged
        ' The date is saved under a section built from host and company, so each pair keeps its
        ' own value. For example, host "h1" with company 2 uses section "h1_2". ToShortDateString
        ' follows the current culture's date format.
        common.iniSave(Host & "_" & selectedCompany, "dp_jobs", dp_jobs.Value.ToShortDateString)
    End Sub

    Private Sub btn_compare_report_Click(sender As Object, e As EventArgs) Handles btn_compare_report.Click
        ' The connection string comes from myobCS("") and opens the report connection once for all
        ' the letter queries below.
        Dim thisMYOBConnectionStringReport As String = "" 'Temp string to hold the SQL result set connection string
        thisMYOBConnectionStringReport = myobCS("")
        MYOBConnectionReport.ConnectionString = thisMYOBConnectionStringReport
        MYOBConnectionReport.Open()

        ' Builds the character codes 97 to 122, for 'a' to 'z'. Each becomes one query, 26 in all,
        ' so customers whose last name starts with any other character never appear in the report.
        Dim myCounter As Integer = Asc("a")
        Dim finish As Integer = Asc("z")
        Dim myList As New ArrayList
        While myCounter <= finish
            myList.Add(myCounter)
            myCounter += 1
        End While

        For Each letter As Integer In myList

            Dim sql_text As String
            ' The code goes into the SQL as a number, for example 97 for 'a', and is compared
            ' against the first lowercased character of the last name. Only rows with IsInactive =
            ' 'N' are returned.
            sql_text = "select C.CardRecordID, C.CardIdentification, C.Name, C.LastName, C.FirstName, C.IsIndividual from Customers C where ascii(left(lower(lastname), 1)) = " & letter & " and C.IsInactive = 'N'"
            Dim command As New OdbcCommand(sql_text, MYOBConnectionReport)

            Dim dataAdapter1 As New OdbcDataAdapter
            dataAdapter1.SelectCommand = command
            Dim dtrs_2 As OdbcDataReader = command.ExecuteReader()

            ' A heading line is logged per letter before its rows are read, even when the letter
            ' has no customers.
            common.writeLogToTalreVo("", "Report", "Customers in MYOB with LastName starting with " & Chr(letter), 9, "")

            Dim thisLastName, thisFirstName, thisMYOBName, thisMYOBID, thisMYOBCardID As String
            Dim thisMYOBIsIndividual As Boolean
            ' Each customer is handled inside its own Try, so a failure such as GetString on a
            ' null column skips that customer silently and moves to the next row.
            While dtrs_2.Read
                Try
                    thisMYOBID = dtrs_2.GetString(0)
                    thisMYOBCardID = dtrs_2.GetString(1)
                    thisMYOBName = dtrs_2.GetString(2)
                    thisLastName = dtrs_2.GetString(3)
                    thisFirstName = dtrs_2.GetString(4)
                    thisMYOBIsIndividual = False
                    If dtrs_2.GetString(5) = "Y" Then thisMYOBIsIndividual = True

                    ' Only card IDs beginning with "CLI" are checked. Every other customer
                    ' produces no report line at all.
                    If Not String.IsNullOrEmpty(thisMYOBCardID) And thisMYOBCardID.StartsWith("CLI") Then
                        Dim cleanthisMYOBCardID As Integer = 0
                        Try
                            ' If the stripped text cannot convert to an integer, the empty Catch
                            ' leaves 0. That skips the ID lookup and falls through to the name
                            ' lookup.
                            cleanthisMYOBCardID = RegexObj.Replace(thisMYOBCardID, "") 'Gets just numbers - so it'll look like 'CLI000035' and convert it to 35
                        Catch ex As Exception

                        End Try

                        Dim tryName As Boolean = True
                        ' Every result that has a contact name writes its own MATCH line and
                        ' clears tryName. More than one result can therefore give more than one
                        ' line for the same customer.
                        If cleanthisMYOBCardID > 0 Then ' then we ahve a valid client ID
                            Dim thisJob As Collections.Generic.IList(Of AccRecResult) = New Collections.Generic.List(Of AccRecResult)
                            thisJob = common.get_xml_from_talreVo("Clients", cleanthisMYOBCardID, True, False, "", "", False, True, True, False, False, False)

                            ' The name lookup runs only when no result has a contact name.
                            If thisJob.Count > 0 Then 'Makes sure we actually got the customer
                                For Each item As AccRecResult In thisJob
                                    If Not String.IsNullOrEmpty(item.AccRecContactName) Then 'If the Contact name is empty, we haven't loaded contact
                                        txt_history.AppendText("   => MYOB: " & thisMYOBName & " :: IS MATCHED TO :: talreVo: " & item.AccRecContactName & " By MYOB Card ID: " & thisMYOBCardID & vbNewLine)
                                        ' The report runs on the UI thread, so Refresh and
                                        ' DoEvents after each line keep the history box repainting
                                        ' during the long loop. DoEvents also lets other queued UI
                                        ' events run mid-report.
                                        Refresh()
                                        Application.DoEvents()
                                        tryName = False
                                    End If
                                Next
                            End If
                        End If

                        ' This becomes True when the name lookup returns no result with a contact
                        ' name; the customer then gets a NO MATCH line.
                        Dim nonameexists As Boolean = False
                        If tryName Then
                            Dim thisJob2 As Collections.Generic.IList(Of AccRecResult) = New Collections.Generic.List(Of AccRecResult)
                            ' Searches by card name instead of ID. This call differs from the ID
                            ' lookup in the ninth argument, True there and False here.
                            thisJob2 = common.get_xml_from_talreVo("Clients", thisMYOBName, True, False, "", "", False, True, False, False, False, False)


                            ' Worked case: the ID lookup returns one result with an empty contact
                            ' name, so tryName stays True. The name lookup then returns nothing,
                            ' nonameexists becomes True and a NO MATCH line is written. When the
                            ' ID lookup matched, nonameexists stays False and no NO MATCH line
                            ' appears.
                            If thisJob2.Count > 0 Then 'Makes sure we actually got the customer
                                nonameexists = True
                                For Each item As AccRecResult In thisJob2
                                    If Not String.IsNullOrEmpty(item.AccRecContactName) Then 'If the Contact name is empty, we haven't loaded contact
                                        txt_history.AppendText("   => MYOB: " & thisMYOBName & " :: IS MATCHED TO :: talreVo: " & item.AccRecContactName & " By MYOB Card Name: " & thisMYOBName & vbNewLine)
                                        Refresh()
                                        Application.DoEvents()
                                        nonameexists = False
                                    End If
                                Next
                            Else
                                nonameexists = True
                            End If
                        End If

                        If nonameexists Then
                            txt_history.AppendText("   => NO MATCH FOUND FOR MYOB: " & thisMYOBName & vbNewLine)
                        End If

                    End If
                Catch ex As Exception
                End Try
            End While
        Next
        ' The connection is closed only after all 26 letters have been processed.
        MYOBConnectionReport.Close()
    End Sub


    ''' <summary>
    ''' The worker does no real work. It sleeps in 100 ms steps and ends only when cancellation is
    ''' requested, which keeps it busy until CancelAsync is called so that the completion handler
    ''' runs then.
    ''' </summary>
    Public Sub totalTimeUpdateBGWorker_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs)
        While True
            Thread.Sleep(100)
            If totalTimeUpdateBGWorker.CancellationPending Then Exit While
        End While
    End Sub

    Public Sub totalTimeUpdateBGWorker_Completed(sender As Object, e As RunWorkerCompletedEventArgs)
        ' Stopping the timer ends label updates. Resetting the stopwatch to zero means the next
        ' run starts counting from nothing.
        thisStopwatch.Stop()
        thisTimer.Stop()
        thisStopwatch.Reset()
    End Sub

    Public Sub thisTimer_Tick(sender As Object, e As EventArgs)
        Dim ts As TimeSpan = thisStopwatch.Elapsed
        ' Parts are joined without zero padding, so 1 hour, 5 minutes and 7 seconds shows as
        ' "1:5:7".
        lbl_totalTime.Text = "Elapsed Time: " & ts.Hours & ":" & ts.Minutes & ":" & ts.Seconds
    End Sub


    Private Sub Button2_Click_2(sender As Object, e As EventArgs) Handles btn_keyboardShortcuts.Click
        keyBoardShortCuts.Show()
    End Sub

    ''' <summary>
    ''' Committing as soon as the cell becomes dirty makes a checkbox change take effect on the
    ''' click itself, not when the user leaves the cell.
    ''' </summary>
    Private Sub dgv_view_data_CurrentCellDirtyStateChanged(sender As Object, e As EventArgs) Handles dgv_view_data.CurrentCellDirtyStateChanged
        If dgv_view_data.IsCurrentCellDirty Then
            dgv_view_data.CommitEdit(DataGridViewDataErrorContexts.Commit)
        End If
    End Sub

    Private Sub dgv_view_data_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgv_view_data.CellContentClick
        ' RowIndex >= 0 excludes the header row, which reports -1. Here column 2's checkbox value
        ' is set to match the cell's Selected state, then the select-all state is updated.
        If ((e.ColumnIndex = 2 And e.RowIndex >= 0)) Then
            If Not dgv_view_data.Rows(e.RowIndex).Cells(2).ReadOnly Then 'if not read only
                Dim datagridcheckbox7 As dgvcbcell = CType(dgv_view_data.Rows(e.RowIndex).Cells(e.ColumnIndex), dgvcbcell)
                If datagridcheckbox7.Selected Then
                    datagridcheckbox7.Value = True
                    datagridcheckbox7.Selected = True
                Else
                    datagridcheckbox7.Value = False
                    datagridcheckbox7.Selected = False
                End If

                ' toggle_selectall_selectindivdual(False) is called only for column 2, not for
                ' column 3.
                toggle_selectall_selectindivdual(False)
                ' EndEdit followed by BeginEdit(False) commits the new value and reopens the cell
                ' for editing without selecting its contents.
                dgv_view_data.EndEdit()
                dgv_view_data.BeginEdit(False)
            End If
        End If

        If ((e.ColumnIndex = 3 And e.RowIndex >= 0)) Then
            If Not dgv_view_data.Rows(e.RowIndex).Cells(3).ReadOnly Then 'if not read only
                Dim datagridcheckbox As dgvcbcell = CType(dgv_view_data.Rows(e.RowIndex).Cells(e.ColumnIndex), dgvcbcell)

                If datagridcheckbox.Selected Then
                    datagridcheckbox.Value = True
                    datagridcheckbox.Selected = True
                Else
                    datagridcheckbox.Value = False
                    datagridcheckbox.Selected = False
                End If
                dgv_view_data.EndEdit()
                dgv_view_data.BeginEdit(False)
            End If
        End If
    End Sub

    Private Sub dgv_view_data_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgv_view_data.CellClick
        If ((e.ColumnIndex = 2 And e.RowIndex >= 0)) Then
            'NEVER EXPORT
            If Not dgv_view_data.Rows(e.RowIndex).Cells(2).ReadOnly Then 'if not read only
                Dim datagridcheckbox7 As dgvcbcell = CType(dgv_view_data.Rows(e.RowIndex).Cells(e.ColumnIndex), dgvcbcell)
                ' Value is an Object compared late-bound with True. A cell whose value is still
                ' Nothing takes the Else branch, so the first click checks it. Value and Selected
                ' are always set together here.
                If datagridcheckbox7.Value = True Then
                    datagridcheckbox7.Value = False
                    datagridcheckbox7.Selected = False
                Else
                    datagridcheckbox7.Value = True
                    datagridcheckbox7.Selected = True
                End If

                toggle_selectall_selectindivdual(False)
                dgv_view_data.EndEdit()
                dgv_view_data.BeginEdit(False)
            End If
        End If
        If ((e.ColumnIndex = 3 And e.RowIndex >= 0)) Then
            'Select column
            If Not dgv_view_data.Rows(e.RowIndex).Cells(3).ReadOnly Then 'if not read only
                Dim datagridcheckbox As dgvcbcell = CType(dgv_view_data.Rows(e.RowIndex).Cells(e.ColumnIndex), dgvcbcell)

                If datagridcheckbox.Value = True Then
                    datagridcheckbox.Value = False
                    datagridcheckbox.Selected = False
                Else
                    datagridcheckbox.Value = True
                    datagridcheckbox.Selected = True
                End If
                dgv_view_data.EndEdit()
                dgv_view_data.BeginEdit(False)
            End If
        End If
        ' Clicking column 0, 1 or 4 highlights cells 0 to 4 of that row without changing either
        ' checkbox's Value.
        If ((e.ColumnIndex = 0 And e.RowIndex >= 0)) Then
            dgv_view_data.Rows(e.RowIndex).Cells(0).Selected = True
            dgv_view_data.Rows(e.RowIndex).Cells(1).Selected = True
            dgv_view_data.Rows(e.RowIndex).Cells(2).Selected = True
            dgv_view_data.Rows(e.RowIndex).Cells(3).Selected = True
            dgv_view_data.Rows(e.RowIndex).Cells(4).Selected = True
        End If

        If ((e.ColumnIndex = 1 And e.RowIndex >= 0)) Then
            dgv_view_data.Rows(e.RowIndex).Cells(0).Selected = True
            dgv_view_data.Rows(e.RowIndex).Cells(1).Selected = True
            dgv_view_data.Rows(e.RowIndex).Cells(2).Selected = True
            dgv_view_data.Rows(e.RowIndex).Cells(3).Selected = True
            dgv_view_data.Rows(e.RowIndex).Cells(4).Selected = True
        End If

        If ((e.ColumnIndex = 4 And e.RowIndex >= 0)) Then
            dgv_view_data.Rows(e.RowIndex).Cells(0).Selected = True
            dgv_view_data.Rows(e.RowIndex).Cells(1).Selected = True
            dgv_view_data.Rows(e.RowIndex).Cells(2).Selected = True
            dgv_view_data.Rows(e.RowIndex).Cells(3).Selected = True
            dgv_view_data.Rows(e.RowIndex).Cells(4).Selected = True
        End If

        ' count_datagrid runs after every cell click, including header clicks and clicks in any
        ' column.
        count_datagrid(True)
        dgv_view_data.Refresh()
    End Sub


    Private Sub sb_forceODBCVersion_SelectedIndexChanged(sender As Object, e As EventArgs) Handles sb_forceODBCVersion.SelectedIndexChanged
        ' The chosen driver name is stored under VERSION/ODBCForce and also copied into
        ' thisSupportedODBCDriverNameSaved for use during this session.
        common.iniSave("VERSION", "ODBCForce", sb_forceODBCVersion.SelectedItem)
        thisSupportedODBCDriverNameSaved = sb_forceODBCVersion.SelectedItem
    End Sub

    Private Sub cb_forceODBCVersion_CheckedChanged(sender As Object, e As EventArgs) Handles cb_forceODBCVersion.CheckedChanged
        ' The checked state is stored before the combo's selection is touched.
        common.iniSave("VERSION", "UseODBCForce", cb_forceODBCVersion.Checked)
        If cb_forceODBCVersion.Checked Then
            sb_forceODBCVersion.SelectedItem = sb_forceODBCVersion.SelectedItem
        Else
            sb_forceODBCVersion.SelectedItem = ""
        End If
    End Sub

    Private Sub CheckBox2_CheckedChanged_2(sender As Object, e As EventArgs) Handles cb_roaming.CheckedChanged
        common.iniSave("VERSION", "UseRoamingSettings", cb_roaming.Checked)
        ' When checked, settings use a subfolder of the roaming application-data folder, created
        ' if missing. Otherwise they use the same subfolder under local application data, which
        ' this handler does not create.
        If cb_roaming.Checked = True Then
            If Not System.IO.Directory.Exists(System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\talreVo") Then
                System.IO.Directory.CreateDirectory(System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\talreVo")
            End If
            settingsPath = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\talreVo"
        Else
            settingsPath = System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\talreVo"
        End If
    End Sub
End Class
