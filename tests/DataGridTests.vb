Imports System.Reflection
Imports System.Windows.Forms
Imports MYOBenterprise

''' <summary>Loading and searching talreVo data into the View Data grid and working with its rows (J26-J33).</summary>
<Collection("gui")>
Public Class DataGridTests

    ''' <summary>
    ''' Returns the default Search_Data instance of the current UI thread. Gui.Run starts a new
    ''' thread for every run, so each test gets a fresh search window and never one left over from
    ''' an earlier test.
    ''' </summary>
    Private Shared Function searchForm() As Search_Data
        Return MYOBenterprise.My.MyProject.Forms.Search_Data
    End Function

    ''' <summary>
    ''' Starts the program against the talreVo stand-in given (its first start answered by
    ''' SetupTests.startedGui) with the MYOB stand-in's data file, chooses the company at that index of
    ''' the Main tab's list (-1: none) and runs body on the program's UI thread. The Gui's Seen lists
    ''' the windows shown.
    ''' </summary>
    Friend Shared Function runProgram(talreVo As TalrevoInstance, body As Action, Optional company As Integer = 0) As Gui
        ' The Gui is prepared for talreVo.Host before anything runs, so its Seen list collects the
        ' windows opened by every step below, including those opened inside body.
        Dim gui = SetupTests.startedGui(talreVo.Host)
        ' Everything in this lambda runs on the Gui's own STA thread. Run joins that thread and
        ' rethrows any exception from it, so a failed assertion inside body fails the calling
        ' test.
        gui.Run(Sub()
                    ' Showing the form first matters because Button.PerformClick only clicks a
                    ' button that can be selected, and that needs its form and tab page to be
                    ' visible.
                    mainForm().Show()
                    ' A company of -1 leaves the combo box untouched, so no talreVo company is
                    ' chosen; LoadSearchAndFilterAskForACompanyFirst depends on this.
                    If company >= 0 Then mainForm().cb_talrevo_company.SelectedIndex = company
                    ' Both sign-in fields are filled on every run, so each body starts from the
                    ' same Main-tab details whatever the chosen company is.
                    mainForm().txt_myob_username.Text = "Administrator"
                    mainForm().txt_location_of_data_file.Text = "myob"
                    ' body runs last, still on the UI thread, so it can read and change the forms
                    ' directly without invoking across threads.
                    body()
                End Sub)
        ' The Gui is returned only after Run has joined the UI thread and the forms are disposed,
        ' so callers can inspect Seen and SettingsFolder safely.
        Return gui
    End Function

    ''' <summary>Ticks the ten kinds on the Setup tab (and Load Dependents) and presses Load on the Main tab.</summary>
    Private Shared Sub loadAll()
        ' mainForm gives the default instance of the calling thread, so loadAll only works inside
        ' a runProgram body.
        Dim f = mainForm()
        ' Setting Checked raises CheckedChanged only when the value changes, so a box that is
        ' already ticked runs no handler here.
        For Each cb In {f.cb_clients, f.cb_suppliers, f.cb_contractors, f.cb_employees, f.cb_jobs, f.cb_invoices, f.cb_payments, f.cb_sup_inv, f.cb_con_inv, f.cb_inventory, f.cb_load_dependents}
            cb.Checked = True
        Next
        ' A fixed date keeps the load from depending on the picker's default, which is today's
        ' date.
        f.dp_jobs.Value = New Date(2024, 1, 1)
        ' The Load button sits on tabMain and cannot be clicked while another tab is shown, so
        ' every press in these tests selects tabMain first.
        f.DataTab.SelectedTab = f.tabMain
        f.btn_load_data.PerformClick()
    End Sub

    ''' <summary>"type record" of each grid row (only the shown ones when visibleOnly).</summary>
    Private Shared Function rows(Optional visibleOnly As Boolean = False) As List(Of String)
        ' Column 0 holds the kind and column 4 the record number, so a row reads like "Client
        ' CLI101". When visibleOnly is False the filter becomes r.Visible OrElse True, which keeps
        ' every row.
        Return mainForm().dgv_view_data.Rows.Cast(Of DataGridViewRow)().Where(Function(r) r.Visible OrElse Not visibleOnly).Select(Function(r) CStr(r.Cells(0).Value) & " " & CStr(r.Cells(4).Value)).ToList()
    End Function

    ''' <summary>
    ''' Returns "type record" for each row whose cell in the given column reads as the text "True";
    ''' a Nothing cell counts as unticked. The tests use column 2 for Select and column 3 for Skip
    ''' Export.
    ''' </summary>
    Private Shared Function ticked(column As Integer) As List(Of String)
        Return mainForm().dgv_view_data.Rows.Cast(Of DataGridViewRow)().Where(Function(r) CStr(r.Cells(column).Value) = "True").Select(Function(r) CStr(r.Cells(0).Value) & " " & CStr(r.Cells(4).Value)).ToList()
    End Function

    ''' <summary>Raises a grid event (OnCellClick, OnCellMouseDown) as the grid does on a click.</summary>
    Private Shared Sub raise(eventMethod As String, args As EventArgs)
        ' OnCellClick and OnCellMouseDown are protected on DataGridView, so they are found by
        ' reflection and invoked on the grid with args as their only argument. The grid then
        ' raises its public event and the form's handlers run.
        GetType(DataGridView).GetMethod(eventMethod, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(mainForm().dgv_view_data, {args})
    End Sub

    ''' <summary>The grid's CellMouseDown handler (Mono's grid raises none for a header cell).</summary>
    Private Shared Sub mouseDown(args As DataGridViewCellMouseEventArgs)
        ' The form's private handler is called directly with the grid as sender. A RowIndex of -1
        ' in args is the column-header row, so header clicks can be simulated even where the grid
        ' raises nothing for them.
        GetType(AccountingLinkMain).GetMethod("dgv_view_data_CellMouseDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(mainForm(), {mainForm().dgv_view_data, args})
    End Sub

    ''' <summary>
    ''' Returns the history text box, where the load writes the validation errors and dependant
    ''' lookups that the asserts search for.
    ''' </summary>
    Private Shared Function log() As String
        Return mainForm().txt_history.Text
    End Function

    ''' <summary>
    ''' Lists the 21 rows expected after loadAll, the same count the grid test sees under the All
    ''' filter. Client numbers have no CLI prefix because the load test strips it from the grid rows
    ''' before comparing.
    ''' </summary>
    Private Shared ReadOnly loaded As String() = {"Client 101", "Client 102", "Client 103", "Supplier SUP201", "Supplier SUP202", "Contractor CON301", "Contractor CON302",
        "Employee EMP401", "Employee EMP402", "Job 501", "Job 502", "Invoice 1001", "Invoice 1002", "Payment 2001", "Payment 2002", "Supplier Invoice PS-8841",
        "Supplier Credit PS-8850", "Contractor Invoice DM-112", "Invalid Contractor Invoice TR-45", "Inventory IJ000042", "Inventory IJ000043"}

    ''' <summary>
    ''' Each case runs once per talreVo mode, and the form's V11 flag must be the opposite of v10.
    ''' </summary>
    <Theory>
    <InlineData(False)>
    <InlineData(True)>
    Public Sub LoadBringsTheTenTickedKindsIntoTheGrid(v10 As Boolean)
        ' Using disposes the talreVo instance when the test ends, including when an assertion
        ' inside runProgram throws.
        Using talreVo As New TalrevoInstance(v10)
            Dim gui = runProgram(talreVo, Sub()
                                              loadAll()
                                              Assert.Equal(Not v10, mainForm().V11)
                                              ' Both sides are sorted, so the grid's row order
                                              ' does not matter. Replace("CLI", "") turns a row
                                              ' such as "Client CLI101" into "Client 101".
                                              Assert.Equal(loaded.OrderBy(Function(r) r), rows().Select(Function(r) r.Replace("CLI", "")).OrderBy(Function(r) r))
                                              ' Single also proves that exactly one row is marked
                                              ' Invalid, and that row is the TR-45 contractor
                                              ' invoice.
                                              Dim invalid = mainForm().dgv_view_data.Rows.Cast(Of DataGridViewRow)().Single(Function(r) CStr(r.Cells(0).Value).StartsWith("Invalid"))
                                              Assert.Contains("(TR-45) Payment Term is empty", CStr(invalid.Cells(1).Value))
                                              ' The invalid row's Select cell is read-only. The
                                              ' grid test relies on this when untick-all leaves
                                              ' such rows ticked.
                                              Assert.True(invalid.Cells(2).ReadOnly)
                                              ' The nine labels are compared in order. Clients
                                              ' show 3 and suppliers 4, because the supplier count
                                              ' covers the two suppliers and the two contractors,
                                              ' as the Supplier filter later shows; every other
                                              ' kind shows 2.
                                              Assert.Equal({"3", "4", "2", "2", "2", "2", "2", "2", "2"}, {mainForm().lbl_clients_loaded, mainForm().lbl_sup_loaded, mainForm().lbl_emp_loaded, mainForm().lbl_inv_loaded, mainForm().lbl_invpay_loaded, mainForm().lbl_supinv_loaded, mainForm().lbl_coninv_loaded, mainForm().lbl_job_loaded, mainForm().lbl_inventory_loaded}.Select(Function(l) l.Text))
                                              Assert.Equal("18 of 19", mainForm().lbl_selected_all.Text)
                                              Assert.Equal("Yes", mainForm().Data_Exists)
                                              Assert.True(mainForm().btn_post_data.Enabled)
                                              Assert.Contains("Validation Error :: (TR-45) Payment Term is empty", log())
                                              ' TR-45 failed validation, yet nothing may be logged
                                              ' as a processing error, so a validation failure is
                                              ' kept apart from processing failures.
                                              Assert.DoesNotContain("Error Processing", log())
                                              ' Only the non-v10 mode looks up dependants far
                                              ' enough to log the missing invoice 1003.
                                              If Not v10 Then Assert.Contains("Dependent: Invoice with ID of 1003 not found.", log())
                                          End Sub)
            ' This check runs after runProgram returns, once the UI thread is done, and reads
            ' xmllog<kind>.txt for each of the ten kinds from the run's own settings folder.
            If v10 Then
                For Each kind In {"Clients", "Suppliers", "Contractors", "Employees", "Jobs", "Invoices", "Payments", "Supplier Invoices", "Contractor Invoices", "Inventory Journals"}
                    Assert.Contains("<Response>", File.ReadAllText(Path.Combine(gui.SettingsFolder, "xmllog" & kind & ".txt")))
                Next
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Only invoices and supplier invoices are ticked, together with dependants and both tracking
    ''' boxes, so the category and job lookups can be seen on their own.
    ''' </summary>
    <Fact>
    Public Sub LoadLooksUpCategoriesAndJobsInMyobAndLoadsDependants()
        Using talreVo As New TalrevoInstance()
            runProgram(talreVo, Sub()
                                    Dim f = mainForm()
                                    For Each cb In {f.cb_clients, f.cb_suppliers, f.cb_contractors, f.cb_employees, f.cb_jobs, f.cb_payments, f.cb_con_inv, f.cb_inventory}
                                        cb.Checked = False
                                    Next
                                    For Each cb In {f.cb_invoices, f.cb_sup_inv, f.cb_load_dependents, f.cb_cat_tracking, f.cb_tracking}
                                        cb.Checked = True
                                    Next
                                    f.DataTab.SelectedTab = f.tabMain
                                    ' Ctrl+L goes through the main form's key handling and must
                                    ' load, as the asserts after it check.
                                    press(Keys.Control Or Keys.L)
                                    ' Service is a MYOB cost centre, Materials is not; job 100 is a MYOB job.
                                    Assert.Equal({"Client CLI101", "Client CLI102", "Invalid Supplier Credit PS-8850", "Invalid Supplier Invoice PS-8841", "Invoice 1001", "Invoice 1002"}, rows().OrderBy(Function(r) r))
                                    Assert.Contains("(PS-8841) Category [Cost Centre] 'Materials' not found in MYOB", log())
                                    ' Column 5 holds a NameValueCollection. Its SQL entry for
                                    ' invoice 1001 must quote job 100 and the Service cost centre,
                                    ' which shows both were resolved.
                                    Dim sql = CType(f.dgv_view_data.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells(4).Value) = "1001").Cells(5).Value, Specialized.NameValueCollection)("SQL")
                                    Assert.Contains("'100'", sql)
                                    Assert.Contains("'Service'", sql)
                                End Sub)
        End Using
    End Sub

    ''' <summary>
    ''' Only invoices are loaded and tb_taxInc is emptied, so invoice 1001's line with no tax code
    ''' has no default to fall back on.
    ''' </summary>
    <Fact>
    Public Sub LoadStopsAtABlankTaxCodeWithNoDefaultTaxCode()
        Using talreVo As New TalrevoInstance()
            Dim gui = runProgram(talreVo, Sub()
                                              Dim f = mainForm()
                                              For Each cb In {f.cb_clients, f.cb_suppliers, f.cb_contractors, f.cb_employees, f.cb_jobs, f.cb_payments, f.cb_sup_inv, f.cb_con_inv, f.cb_inventory, f.cb_load_dependents}
                                                  cb.Checked = False
                                              Next
                                              f.cb_invoices.Checked = True
                                              ' Invoice 1001's Materials line has no tax code and differing amounts.
                                              f.tb_taxInc.Text = ""
                                              f.DataTab.SelectedTab = f.tabMain
                                              f.btn_load_data.PerformClick()
                                              ' stopme being True shows the load was halted, so
                                              ' invoice 1001 never reaches the grid.
                                              Assert.True(f.stopme)
                                              Assert.DoesNotContain("Invoice 1001", rows())
                                          End Sub)
            ' The warning is matched by the start of its title in Seen, which is read after the
            ' run has finished.
            Assert.Contains(gui.Seen, Function(t) t.StartsWith("Cannot Continue, No Default Sales Tax Code"))
        End Using
    End Sub

    ''' <summary>
    ''' company:=-1 leaves no company chosen, so Load, Search and ticking the Clients filter must
    ''' each show the warning, which makes three matches in Seen.
    ''' </summary>
    <Fact>
    Public Sub LoadSearchAndFilterAskForACompanyFirst()
        Using talreVo As New TalrevoInstance()
            Dim gui = runProgram(talreVo, Sub()
                                              mainForm().DataTab.SelectedTab = mainForm().tabMain
                                              mainForm().btn_load_data.PerformClick()
                                              mainForm().btn_search_data.PerformClick()
                                              mainForm().rb_vd_clients.Checked = True
                                              ' Without a company the search window must stay
                                              ' closed and the grid empty.
                                              Assert.False(searchForm().Visible)
                                              Assert.Equal(0, mainForm().dgv_view_data.Rows.Count)
                                          End Sub, company:=-1)
            Assert.Equal(3, gui.Seen.Where(Function(t) t.Contains("You must choose a talreVo company on the main page first.")).Count)
        End Using
    End Sub

    ''' <summary>
    ''' The form's password is replaced with a wrong one, so the v10 load must add no rows and a
    ''' window must report the bad credentials.
    ''' </summary>
    <Fact>
    Public Sub V10LoadStopsOnWrongCredentials()
        Using talreVo As New TalrevoInstance(v10Only:=True)
            Dim gui = runProgram(talreVo, Sub()
                                              mainForm().talrevo_pass = "wrong"
                                              mainForm().DataTab.SelectedTab = mainForm().tabMain
                                              mainForm().btn_load_data.PerformClick()
                                              Assert.Equal(0, mainForm().dgv_view_data.Rows.Count)
                                          End Sub)
            Assert.Contains(gui.Seen, Function(t) t.Contains("Incorrect username/password specified."))
        End Using
    End Sub

    ''' <summary>
    ''' Each search stores the sorted record numbers shown in the grid under its kind and text, and
    ''' all of them are checked at the end. In non-v10 mode the results also include dependant rows
    ''' such as CLI101.
    ''' </summary>
    <Theory>
    <InlineData(False)>
    <InlineData(True)>
    Public Sub SearchFindsEachSearchTypesRecords(v10 As Boolean)
        Using talreVo As New TalrevoInstance(v10)
            runProgram(talreVo, Sub()
                                    loadAll()
                                    mainForm().fill_searchbox()
                                    ' Ctrl+F must open the search window, as checked next.
                                    press(Keys.Control Or Keys.F)
                                    Assert.True(searchForm().Visible)
                                    Dim found = New Dictionary(Of String, String)
                                    ' search opens the window again from the Main tab every time,
                                    ' because a search closes it and moves to the View Data tab,
                                    ' as the asserts after the loops confirm.
                                    Dim search = Sub(kind As String, text As String, fromDate As Date, toDate As Date)
                                                     mainForm().DataTab.SelectedTab = mainForm().tabMain
                                                     mainForm().btn_search_data.PerformClick()
                                                     searchForm().cb_search.SelectedItem = kind
                                                     searchForm().txt_search.Text = text
                                                     searchForm().dtp_date1.Value = fromDate
                                                     searchForm().dtp_date2.Value = toDate
                                                     ' Button3 runs the search with the chosen kind, text
                                                     ' and dates.
                                                     searchForm().Button3.PerformClick()
                                                     ' The key is kind & " " & text, so a date-range
                                                     ' search with empty text gives a key such as
                                                     ' "Invoice by Date Range ". The value keeps the part
                                                     ' after each row's last space, so "Client CLI101"
                                                     ' becomes "CLI101", and joins those parts sorted.
                                                     found(kind & " " & text) = String.Join(",", rows().Select(Function(r) r.Substring(r.LastIndexOf(" ") + 1)).OrderBy(Function(r) r))
                                                 End Sub
                                    ' Text searches pass today as both dates, and their results
                                    ' are checked by text only.
                                    Dim none = Date.Today
                                    ' In non-v10 mode Client by Name searches for "bay", but v10
                                    ' gets the full name. "*", "1001|1002" and "2001-2002" try the
                                    ' wildcard, list and range forms; the last two are checked
                                    ' only when not v10.
                                    For Each q In {({"Client by Name", If(v10, "Bayside Cafe", "bay")}), ({"Employee by Name", "Sam Carter"}), ({"Supplier by Name", "Copper & Co"}), ({"Contractor by Name", "Tile Right"}),
                                                    ({"Invoice by Number", "#1001"}), ({"Supplier Invoice by Number", "PS-8841"}), ({"Job Number", "502"}), ({"Contractor Invoice (Receipt) by Number", "DM-112"}),
                                                    ({"Inventory Journal by Number", "IJ000043"}), ({"Client by Name", "*"}), ({"Invoice by Number", "1001|1002"}), ({"Payment by Number", "2001-2002"}), ({"Supplier Credit by Number", "PS-8850"})}
                                        search(q(0), q(1), none, none)
                                    Next
                                    For Each kind In {"Invoice by Date Range", "Payment by Date Range", "Supplier Invoice by Date Range", "Job by Date Range", "Contractor Invoice (Receipt) by Date Range", "Inventory Journal by Date Range"}
                                        ' Each date-range kind searches from 1 March to 5 April
                                        ' 2024 with no text.
                                        search(kind, "", New Date(2024, 3, 1), New Date(2024, 4, 5))
                                    Next
                                    Dim dependants = If(v10, "", "CLI101,")
                                    ' In non-v10 mode "bay" also finds CLI104, a client that
                                    ' loadAll never brought into the grid.
                                    Assert.Equal(If(v10, "CLI101", "CLI101,CLI104"), found("Client by Name " & If(v10, "Bayside Cafe", "bay")))
                                    Assert.Equal("EMP401", found("Employee by Name Sam Carter"))
                                    Assert.Equal("SUP202", found("Supplier by Name Copper & Co"))
                                    Assert.Equal("CON302", found("Contractor by Name Tile Right"))
                                    Assert.Equal("1001" & If(v10, "", ",CLI101"), found("Invoice by Number #1001"))
                                    Assert.Equal("PS-8841" & If(v10, "", ",SUP201"), found("Supplier Invoice by Number PS-8841"))
                                    Assert.Equal("502", found("Job Number 502"))
                                    Assert.Equal(If(v10, "", "CON301,") & "DM-112", found("Contractor Invoice (Receipt) by Number DM-112"))
                                    Assert.Equal("IJ000043", found("Inventory Journal by Number IJ000043"))
                                    ' "*" finds all four clients in both modes, CLI104 included.
                                    Assert.Equal("CLI101,CLI102,CLI103,CLI104", found("Client by Name *"))
                                    Assert.Equal("1001,1002" & If(v10, "", ",CLI101,CLI102"), found("Invoice by Date Range "))
                                    Assert.Equal(If(v10, "", "1001,") & "2001" & If(v10, "", ",CLI101"), found("Payment by Date Range "))
                                    Assert.Equal("PS-8841,PS-8850" & If(v10, "", ",SUP201"), found("Supplier Invoice by Date Range "))
                                    Assert.Equal("501,502", found("Job by Date Range "))
                                    Assert.Equal(If(v10, "", "CON301,") & "DM-112,TR-45", found("Contractor Invoice (Receipt) by Date Range "))
                                    Assert.Equal("IJ000042,IJ000043", found("Inventory Journal by Date Range "))
                                    If Not v10 Then
                                        Assert.Equal("1001,1002,CLI101,CLI102", found("Invoice by Number 1001|1002"))
                                        Assert.Equal("1001,2001,2002,CLI101", found("Payment by Number 2001-2002"))
                                        Assert.Equal("PS-8850,SUP201", found("Supplier Credit by Number PS-8850"))
                                    End If
                                    ' After the last search the View Data tab, index 1, is
                                    ' selected and the search window is closed.
                                    Assert.Equal(1, mainForm().DataTab.SelectedIndex)
                                    Assert.False(searchForm().Visible)
                                    ' Enter in the text box searches; the exit button resets the Main counters.
                                    mainForm().DataTab.SelectedTab = mainForm().tabMain
                                    mainForm().btn_search_data.PerformClick()
                                    searchForm().cb_search.SelectedItem = "Job Number"
                                    searchForm().txt_search.Text = "501"
                                    ' OnKeyPress is protected, so it is invoked by reflection with
                                    ' Enter, Chr(13), which must run the search just as Button3
                                    ' does.
                                    GetType(Control).GetMethod("OnKeyPress", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(searchForm().txt_search, {New KeyPressEventArgs(Chr(13))})
                                    Assert.Equal({"Job 501"}, rows())
                                    ' After a search the Main job label shows only the found
                                    ' count, 1, and Post stays enabled.
                                    Assert.Equal("1", mainForm().lbl_job_loaded.Text)
                                    Assert.True(mainForm().btn_post_data.Enabled)
                                    mainForm().DataTab.SelectedTab = mainForm().tabMain
                                    mainForm().btn_search_data.PerformClick()
                                    ' Button19 leaves the search and resets the Main counters, so
                                    ' the job label reads 0 and Data_Exists reads No.
                                    searchForm().Button19.PerformClick()
                                    Assert.Equal("0", mainForm().lbl_job_loaded.Text)
                                    Assert.Equal("No", mainForm().Data_Exists)
                                End Sub)
        End Using
    End Sub
    ''' <summary>
    ''' The steps follow the J28 to J33 comments in order, and each depends on the Select and Skip
    ''' state the step before it leaves.
    ''' </summary>
    <Theory>
    <InlineData(False)>
    <InlineData(True)>
    Public Sub GridRowsAreFilteredTickedSkippedChosenAndShown(v10 As Boolean)
        Using talreVo As New TalrevoInstance(v10)
            runProgram(talreVo, Sub()
                                    Dim f = mainForm()
                                    loadAll()
                                    f.DataTab.SelectedTab = f.tabViewData
                                    ' J28 filter by type: Supplier shows suppliers and contractors.
                                    f.rb_vd_suppliers.Checked = True
                                    Assert.Equal({"Contractor CON301", "Contractor CON302", "Supplier SUP201", "Supplier SUP202"}, rows(True).OrderBy(Function(r) r))
                                    Assert.Equal("4 of 4", f.lbl_selected_sup.Text)
                                    ' ticked reads hidden rows too, so only four rows in the whole
                                    ' grid have a ticked Select cell at this point.
                                    Assert.Equal(4, ticked(2).Count)
                                    ' J29 untick all (CheckBox11) unticks only the filtered types; the header click and Tick All tick them again.
                                    f.CheckBox11.Checked = False
                                    Assert.Equal("0 of 4", f.lbl_selected_sup.Text)
                                    ' A left click on column 2's header, row -1, ticks every
                                    ' filtered row again.
                                    mouseDown(New DataGridViewCellMouseEventArgs(2, -1, 0, 0, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)))
                                    Assert.Equal("4 of 4", f.lbl_selected_sup.Text)
                                    Assert.Equal(4, ticked(2).Count)
                                    f.btn_toggle_select.PerformClick()
                                    Assert.Equal("0 of 4", f.lbl_selected_sup.Text)
                                    Assert.Equal("Tick All", f.btn_toggle_select.Text)
                                    f.btn_toggle_select.PerformClick()
                                    Assert.Equal("4 of 4", f.lbl_selected_sup.Text)
                                    ' All rows: every row shown and ticked; unticking skips read-only cells; Ctrl+A re-applies the tick state.
                                    f.rb_vd_all.Checked = True
                                    Assert.Equal(21, rows(True).Count)
                                    f.CheckBox11.Checked = False
                                    ' After untick-all only the three rows with read-only Select
                                    ' cells stay ticked. They appear in grid order, because ticked
                                    ' does not sort.
                                    Assert.Equal({"Invalid Contractor Invoice TR-45", "Inventory IJ000042", "Inventory IJ000043"}, ticked(2))
                                    f.CheckBox11.Checked = True
                                    ' With CheckBox11 ticked again, Ctrl+A ticks all 21 rows.
                                    press(Keys.Control Or Keys.A)
                                    Assert.Equal(21, ticked(2).Count)
                                    ' J31 a click on one row's Select cell flips it and recounts.
                                    Dim clientRow = f.dgv_view_data.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells(0).Value) = "Client").Index
                                    ' The click is raised through the grid, so the form's
                                    ' CellClick handler flips this client's cell and Clients drops
                                    ' from 3 of 3 to 2 of 3.
                                    raise("OnCellClick", New DataGridViewCellEventArgs(2, clientRow))
                                    Assert.False(CBool(f.dgv_view_data.Rows(clientRow).Cells(2).Value))
                                    Assert.Equal("2 of 3", f.lbl_selected_clients.Text)
                                    ' J30 Skip Export for all: CheckBox1, the header of column 3 and Ctrl+S.
                                    f.CheckBox1.Checked = True
                                    ' CheckBox1 marks Skip Export on 19 rows, which is every row
                                    ' except the two Inventory ones.
                                    Assert.Equal(19, ticked(3).Count)
                                    Assert.DoesNotContain(ticked(3), Function(r) r.StartsWith("Inventory"))
                                    ' A click on column 3's header clears every Skip mark while
                                    ' CheckBox1 stays ticked.
                                    mouseDown(New DataGridViewCellMouseEventArgs(3, -1, 0, 0, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)))
                                    Assert.Empty(ticked(3))
                                    f.rb_vd_invoices.Checked = True
                                    ' Under the Invoices filter only the two invoices end up
                                    ' marked Skip Export.
                                    f.CheckBox1.Checked = True
                                    Assert.Equal({"Invoice 1001", "Invoice 1002"}, ticked(3).OrderBy(Function(r) r))
                                    ' J32 choose the selected lines: Skip-marked rows become selected, the Main labels show the counts.
                                    f.rb_vd_all.Checked = True
                                    f.CheckBox11.Checked = False
                                    ' Button15 ticks Select on the Skip-marked invoices, keeps the
                                    ' three read-only rows ticked, and returns to Main with 2 of 2
                                    ' invoices and 0 of 3 clients.
                                    f.Button15.PerformClick()
                                    Assert.Equal({"Invalid Contractor Invoice TR-45", "Inventory IJ000042", "Inventory IJ000043", "Invoice 1001", "Invoice 1002"}, ticked(2).OrderBy(Function(r) r))
                                    Assert.Equal("2 of 2", f.lbl_inv_loaded.Text)
                                    Assert.Equal("0 of 3", f.lbl_clients_loaded.Text)
                                    Assert.Same(f.tabMain, f.DataTab.SelectedTab)
                                    ' J33 the row's talreVo data: right-click menu and (in test mode) the Show XML button.
                                    f.DataTab.SelectedTab = f.tabViewData
                                    Dim jobRow = f.dgv_view_data.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells(4).Value) = "502").Index
                                    ' The right mouse-down on job 502's row, sent through the
                                    ' form's handler, sets the row that the context menu item
                                    ' shows in ViewData.
                                    mouseDown(New DataGridViewCellMouseEventArgs(0, jobRow, 0, 0, New MouseEventArgs(MouseButtons.Right, 1, 0, 0, 0)))
                                    f.ShowXMLFromTalreVoToolStripMenuItem1.PerformClick()
                                    Dim view = MYOBenterprise.My.MyProject.Forms.ViewData
                                    Assert.True(view.Visible)
                                    Assert.Equal("Data Imported From talreVo", view.Label1.Text)
                                    Assert.Contains("Bathroom drain", view.TextBox1.Text)
                                    ' Ctrl+Alt+T switches on the test mode that the Show XML
                                    ' button needs.
                                    press(Keys.Control Or Keys.Alt Or Keys.T)
                                    Dim journalRow = f.dgv_view_data.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells(4).Value) = "IJ000042").Index
                                    ' Making a cell of the journal row current points the Show XML
                                    ' button at that row, so ViewData's text box must then hold
                                    ' the journal's data.
                                    f.dgv_view_data.CurrentCell = f.dgv_view_data.Rows(journalRow).Cells(1)
                                    f.btn_show_xml_data.PerformClick()
                                    Assert.Contains("Stock written off", view.TextBox1.Text)
                                End Sub)
        End Using
    End Sub
End Class
