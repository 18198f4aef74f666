Imports System.Windows.Forms
Imports MYOBenterprise

' Posting to MYOB (issue 9: J34 Post for the nine types, J35 Stop, J36 Fix inventory journals) from the started
' program against a private talreVo stand-in and a private MYOB data file (CardTests), as posts add sales,
' payments, bills and journals to it. A posted record is flagged in talreVo, so the next Load leaves it out.
<Collection("gui")>
Public Class PostingTests

    ''' <summary>"type record" of each grid row.</summary>
    Private Shared Function rows() As List(Of String)
        ' Cell 0 holds the row's type and cell 4 its record, giving entries such as "Invoice 1001"
        ' that the tests compare against.
        Return mainForm().dgv_view_data.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(0).Value) & " " & CStr(r.Cells(4).Value)).ToList()
    End Function

    ''' <summary>Ticks only the kinds named (Setup check boxes) and presses Load on the Main tab.</summary>
    Private Shared Sub load(kinds As String)
        Dim f = mainForm()
        ' Every kind box is set, not only the named ones, so boxes left ticked by an earlier step
        ' are cleared; a box is ticked when its Name equals one of the space-separated words.
        For Each cb In {f.cb_clients, f.cb_suppliers, f.cb_contractors, f.cb_employees, f.cb_jobs, f.cb_invoices, f.cb_payments, f.cb_sup_inv, f.cb_con_inv, f.cb_inventory}
            cb.Checked = kinds.Split(" "c).Contains(cb.Name)
        Next
        ' dp_jobs gets a fixed value so every run loads with the same setting instead of one that
        ' depends on the day the test runs.
        f.dp_jobs.Value = New Date(2024, 1, 1)
        f.DataTab.SelectedTab = f.tabMain
        f.btn_load_data.PerformClick()
    End Sub

    ''' <summary>
    ''' Collects what one post produced: the History text right after posting, the rows a second
    ''' Load still brings back, the two error labels as text, and the Gui for reading its settings
    ''' folder afterwards.
    ''' </summary>
    Private Class Posted
        Public Log As String
        Public Left As List(Of String)
        Public Errors As String
        Public Gui As Gui
    End Class

    ''' <summary>
    ''' Loads the kinds into the program (company Harbour Plumbing, the given data file), runs before, posts with
    ''' Ctrl+S on the Main tab, then loads again: Left holds the rows the second Load brings back.
    ''' </summary>
    Private Shared Function post(db As String, talreVo As TalrevoInstance, kinds As String, Optional before As Action = Nothing) As Posted
        ' Passing the talreVo host starts the program pointed at that instance.
        Dim result As New Posted With {.Gui = SetupTests.startedGui(talreVo.Host)}
        result.Gui.Run(Sub()
                           mainForm().Show()
                           mainForm().cb_talrevo_company.SelectedIndex = 0
                           mainForm().txt_myob_username.Text = "Administrator"
                           mainForm().txt_location_of_data_file.Text = db
                           load(kinds)
                           ' before runs after the first Load and before the post, so it can
                           ' change the loaded grid or options that the post then reads.
                           If before IsNot Nothing Then before()
                           press(Keys.Control Or Keys.S)
                           ' The log is taken right after posting, before the second Load adds its
                           ' own lines.
                           result.Log = mainForm().txt_history.Text
                           ' Each label gives its text followed by " red" when its back colour is
                           ' red, joined by a space: "0 2 red" means the clients label reads 0 and
                           ' the invoice label reads 2 on red.
                           result.Errors = String.Join(" ", {mainForm().lbl_clients_error, mainForm().lbl_inv_error}.Select(Function(l) l.Text & If(l.BackColor = Drawing.Color.Red, " red", "")))
                           ' Posted rows are flagged, so the second Load leaves them out; what it
                           ' brings back is every row that was not flagged.
                           load(kinds)
                           result.Left = rows()
                       End Sub)
        Return result
    End Function

    ''' <summary>
    ''' Makes a new data file, starts a talreVo instance that is disposed when body ends, and drops
    ''' the data file in Finally, so it goes even when body throws or the instance fails to start.
    ''' </summary>
    Private Shared Sub withDataFile(body As Action(Of String, TalrevoInstance), Optional v10 As Boolean = False)
        Dim db = CardTests.newDataFile()
        Try
            Using talreVo As New TalrevoInstance(v10)
                body(db, talreVo)
            End Using
        Finally
            CardTests.dropDataFile(db)
        End Try
    End Sub

    Private Shared Function sql(db As String, text As String) As String
        ' Trims the result and turns line feeds into spaces, so rows of several lines compare as
        ' one string; tabs between columns stay, which is why PostClients replaces them too.
        Return CardTests.sql(db, text).Trim().Replace(vbLf, " ")
    End Function

    <Fact>
    Public Sub PostClients()
        withDataFile(Sub(db, talreVo)
                         Dim p = post(db, talreVo, "cb_clients")
                         Assert.Contains(":: Client ::  (Bayside Cafe - CLI101) :: Exported into MYOB", p.Log)
                         Assert.Equal("CLI101 Bayside Cafe CLI102 Nguyen, Anna CLI103 O'Brien Builders", sql(db, "select CardIdentification, Name from Customers where CardRecordID > 100 order by 1").Replace(vbTab, " "))
                         Assert.Empty(p.Left)
                     End Sub)
    End Sub

    <Fact>
    Public Sub PostSuppliersAndContractors()
        withDataFile(Sub(db, talreVo)
                         Dim p = post(db, talreVo, "cb_suppliers cb_contractors")
                         ' Contractors are posted as supplier cards, so both kinds appear in the
                         ' Suppliers table.
                         Assert.Equal("CON301 CON302 SUP201 SUP202", sql(db, "select group_concat(CardIdentification order by 1 separator ' ') from Suppliers where CardRecordID > 100"))
                         Assert.Empty(p.Left)
                     End Sub)
    End Sub

    <Fact>
    Public Sub PostEmployees()
        withDataFile(Sub(db, talreVo)
                         Dim p = post(db, talreVo, "cb_employees")
                         Assert.Equal("EMP401 Sam Carter EMP402 Mia Rossi", sql(db, "select group_concat(CardIdentification, ' ', Name order by 1 separator ' ') from Employees where CardRecordID > 100"))
                         Assert.Empty(p.Left)
                     End Sub)
    End Sub

    <Fact>
    Public Sub PostJobs()
        withDataFile(Sub(db, talreVo)
                         Dim p = post(db, talreVo, "cb_jobs")
                         Assert.Equal("100 200 501 502", sql(db, "select group_concat(JobNumber order by 1 separator ' ') from Jobs"))
                         Assert.Empty(p.Left)
                     End Sub)
    End Sub

    <Fact>
    Public Sub PostInvoicesWithTheirLines()
        withDataFile(Sub(db, talreVo)
                         Dim p = post(db, talreVo, "cb_clients cb_invoices")
                         Assert.Contains(":: Invoice ::  (1001) ::  [Verified OK]", p.Log)
                         ' Sales stores the invoice number padded with zeros to eight digits: 1001
                         ' becomes 00001001.
                         Assert.Equal("00001001 00001002", sql(db, "select group_concat(InvoiceNumber order by 1 separator ' ') from Sales"))
                         ' Invoice 1001 is posted with two lines into the service sales import
                         ' table.
                         Assert.Equal("2", sql(db, "select count(*) from Import_Service_Sales where InvoiceNumber = '1001'"))
                         ' Invoice 1002 is a credit, posted with negative amounts: -50 before tax
                         ' and -55 with tax.
                         Assert.Equal("-50 -55", sql(db, "select concat(ExTaxAmount, ' ', IncTaxAmount) from Import_Service_Sales where InvoiceNumber = '1002'"))
                         Assert.Empty(p.Left)
                     End Sub)
    End Sub

    <Fact>
    Public Sub PostPaymentsOfTwoInvoicesAndAFinanceCharge()
        withDataFile(Sub(db, talreVo)
                         ' Invoices 1001, 1003 and 1004 are in MYOB already.
                         CardTests.sql(db, "INSERT INTO Sales (InvoiceNumber) VALUES ('00001001'), ('00001003'), ('00001004')")
                         Dim p = post(db, talreVo, "cb_clients cb_payments")
                         ' A payment with a finance charge makes the program create and post a
                         ' finance charge invoice named FC followed by the payment number.
                         Assert.Contains(":: Invoice ::  (FC2001) :: Created Finance Charge Invoice for Payment 2001", p.Log)
                         Assert.Equal("CR2001 CR2002", sql(db, "select group_concat(CustomerPaymentNumber order by 1 separator ' ') from CustomerPayments where CustomerPaymentNumber like 'CR%'"))
                         ' Payment CR2002 is split over two invoices already in the file: 120 to
                         ' 1003 and 80 to 1004.
                         Assert.Equal("1003 120 1004 80", sql(db, "select group_concat(InvoiceNumber, ' ', AmountApplied order by 1 separator ' ') from Import_Receive_Payments where TransactionID = 'CR2002'"))
                         Assert.Equal("1", sql(db, "select count(*) from Sales where InvoiceNumber = 'FC2001'"))
                         Assert.Empty(p.Left)
                     End Sub)
    End Sub

    <Fact>
    Public Sub PostSupplierInvoicesAndCredits()
        withDataFile(Sub(db, talreVo)
                         Dim p = post(db, talreVo, "cb_suppliers cb_sup_inv")
                         ' The supplier credit PS-8850 goes in as a purchase with a negative total
                         ' of -40.
                         Assert.Equal("PS-8841 SUP201 200 PS-8850 SUP201 -40", sql(db, "select group_concat(SupplierInvoiceNumber, ' ', CardIdentification, ' ', TotalLines order by 1 separator ' ') from Purchases P join Suppliers S using (CardRecordID)"))
                         Assert.Empty(p.Left)
                     End Sub)
    End Sub

    <Fact>
    Public Sub PostContractorInvoices()
        withDataFile(Sub(db, talreVo)
                         Dim p = post(db, talreVo, "cb_contractors cb_con_inv")
                         ' Contractor invoices go into the same Purchases table as supplier
                         ' invoices.
                         Assert.Equal("DM-112 CON301 600", sql(db, "select group_concat(SupplierInvoiceNumber, ' ', CardIdentification, ' ', TotalLines) from Purchases P join Suppliers S using (CardRecordID)"))
                         ' TR-45 fails the program's checks (no payment terms) and stays.
                         Assert.Equal({"Invalid Contractor Invoice TR-45"}, p.Left)
                     End Sub)
    End Sub

    <Fact>
    Public Sub PostInventoryJournalsKeepsTheirNumbers()
        withDataFile(Sub(db, talreVo)
                         Dim p = post(db, talreVo, "cb_inventory")
                         ' Lines are ordered by line id, so each journal's two lines appear
                         ' together, balancing each other: 85.5 and -85.5 for IJ000042, -120 and
                         ' 120 for IJ000043.
                         Assert.Equal("IJ000042 11300 85.5 IJ000042 51900 -85.5 IJ000043 11300 -120 IJ000043 51900 120", sql(db, "select group_concat(GeneralJournalNumber, ' ', AccountNumber, ' ', TaxExclusiveAmount order by GeneralJournalLineID separator ' ') from GeneralJournals join GeneralJournalLines using (GeneralJournalID)"))
                         ' The posted journal numbers are saved in the JOURNALS setting, each
                         ' followed by a pipe.
                         Assert.Contains("JOURNALS = IJ000042|IJ000043|", File.ReadAllText(Path.Combine(p.Gui.SettingsFolder, "myobSettings.ini")))
                         Assert.Empty(p.Left)
                     End Sub)
    End Sub

    <Fact>
    Public Sub DuplicateInvoiceStaysUnflaggedAndASkippedOneIsFlaggedWithoutExport()
        withDataFile(Sub(db, talreVo)
                         ' Invoice 1001 is in MYOB already ("Flag on duplicate" is off); 1002 is marked Skip Export.
                         CardTests.sql(db, "INSERT INTO Sales (InvoiceNumber) VALUES ('00001001')")
                         Dim p = post(db, talreVo, "cb_invoices", Sub()
                                                                      ' With flagging on duplicates turned off, the
                                                                      ' duplicate invoice is logged but left unflagged, so
                                                                      ' the second Load brings it back.
                                                                      mainForm().cb_flagondup.Checked = False
                                                                      ' Cell 3 of the row for 1002 is the Skip Export
                                                                      ' cell; ticking it makes the post flag the row
                                                                      ' without sending it.
                                                                      mainForm().dgv_view_data.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells(4).Value) = "1002").Cells(3).Value = True
                                                                  End Sub)
                         Assert.Contains(":: Invoice ::  (1001) :: [Duplicate Record found in MYOB]", p.Log)
                         Assert.Contains(":: Invoice ::  (1002) :: Skipping", p.Log)
                         ' Neither invoice reaches the import table: 1001 as a duplicate, 1002 as
                         ' skipped.
                         Assert.Equal("0", sql(db, "select count(*) from Import_Service_Sales"))
                         ' Only 1001 comes back: 1002 was flagged even though it was never
                         ' exported.
                         Assert.Equal({"Invoice 1001"}, p.Left)
                     End Sub)
    End Sub

    <Fact>
    Public Sub RowsMyobRefusesRaiseTheErrorCounterAndStayUnflagged()
        withDataFile(Sub(db, talreVo)
                         ' The invoices' customers are not in the data file.
                         Dim p = post(db, talreVo, "cb_invoices")
                         Assert.Contains(":: Invoice ::  (1001) :: Error Posting: Customer not found. Sale invoice not imported.", p.Log)
                         ' No client errors, and both refused invoices raise the invoice error
                         ' counter to 2 and turn its label red.
                         Assert.Equal("0 2 red", p.Errors)
                         Assert.Equal("0", sql(db, "select count(*) from Sales"))
                         ' Sorted first, because the order in which Load returns the rows does not
                         ' matter here.
                         Assert.Equal({"Invoice 1001", "Invoice 1002"}, p.Left.OrderBy(Function(r) r))
                     End Sub)
    End Sub

    <Fact>
    Public Sub StopEndsThePostAfterTheCurrentRow()
        withDataFile(Sub(db, talreVo)
                         Dim p = post(db, talreVo, "cb_clients cb_invoices",
                                      Sub() AddHandler mainForm().txt_history.TextChanged, Sub()
                                                                                                ' Runs on every change of the history text; once
                                                                                                ' Stop is enabled and the first client has been
                                                                                                ' exported, Ctrl+C stops the post, which finishes
                                                                                                ' the current row and sends nothing more.
                                                                                                If mainForm().btn_stop.Enabled AndAlso mainForm().txt_history.Text.Contains("Exported into MYOB") Then press(Keys.Control Or Keys.C)
                                                                                            End Sub)
                         ' Only the first client was exported before the stop took effect.
                         Assert.Equal("1", sql(db, "select count(*) from Customers where CardRecordID > 100"))
                         Assert.DoesNotContain("Finished sending Invoices", p.Log)
                         ' Five rows were loaded, three clients and two invoices, as the posts of
                         ' clients and invoices show; one was exported, so four come back.
                         Assert.Equal(4, p.Left.Count)
                     End Sub)
    End Sub

    <Fact>
    Public Sub PostWithNoDataLoadedSaysSo()
        Using talreVo As New TalrevoInstance()
            Dim gui = SetupTests.startedGui(talreVo.Host)
            gui.Run(Sub()
                        mainForm().Show()
                        ' Setting Data_Exists to "No" makes the post show its message instead of
                        ' sending anything.
                        mainForm().Data_Exists = "No"
                        mainForm().DataTab.SelectedTab = mainForm().tabMain
                        press(Keys.Control Or Keys.S)
                    End Sub)
            Assert.Contains(gui.Seen, Function(t) t.StartsWith("There is no Data to Post"))
        End Using
    End Sub

    <Fact>
    Public Sub V10PostFlagsThroughTheV10Requests()
        withDataFile(Sub(db, talreVo)
                         ' The same post as PostInvoicesWithTheirLines against a v10 instance; an
                         ' empty Left shows the rows were flagged through the v10 requests.
                         Dim p = post(db, talreVo, "cb_clients cb_invoices")
                         Assert.Contains(":: Invoice ::  (1001) ::  [Verified OK]", p.Log)
                         Assert.Equal("00001001 00001002", sql(db, "select group_concat(InvoiceNumber order by 1 separator ' ') from Sales"))
                         Assert.Empty(p.Left)
                     End Sub, v10:=True)
    End Sub

    <Fact>
    Public Sub FixInventoryJournalsReversesAJournalPostedWithTheWrongSign()
        ' Fixing (test mode) reads the journals of the date range from talreVo as v10 XML.
        withDataFile(Sub(db, talreVo)
                         ' IJ000042 and IJ000043 (a whole amount) went to MYOB with their inventory lines at the talreVo amount.
                         CardTests.sql(db, "INSERT INTO Import_General_Journals (JournalNumber, Memo, AccountNumber, DebitExTaxAmount, CreditExTaxAmount) VALUES ('IJ000042', 'Stock written off - damaged pipe', '11300', '', '85.50'), ('IJ000042', 'Stock written off - damaged pipe', '51900', '85.50', ''), ('IJ000043', 'Stock take adjustment', '11300', '120', ''), ('IJ000043', 'Stock take adjustment', '51900', '', '120')")
                         Dim gui = SetupTests.startedGui(talreVo.Host)
                         gui.Run(Sub()
                                     mainForm().Show()
                                     mainForm().cb_talrevo_company.SelectedIndex = 0
                                     mainForm().txt_myob_username.Text = "Administrator"
                                     mainForm().txt_location_of_data_file.Text = db
                                     mainForm().DataTab.SelectedTab = mainForm().tabMain
                                     ' Pressed on the Main tab before the dates are set, so that
                                     ' fixing runs in test mode.
                                     press(Keys.Control Or Keys.Alt Or Keys.T)
                                     mainForm().fix_inventory_date.Value = New Date(2024, 3, 1)
                                     mainForm().fix_inventory_date2.Value = New Date(2024, 3, 31)
                                     mainForm().fix_inventory.PerformClick()
                                     Assert.Contains(":: Inventory Journal ::  (IJ000042) :: Fixed", mainForm().txt_history.Text)
                                     Assert.Contains(":: Inventory Journal ::  (IJ000043) :: Fixed", mainForm().txt_history.Text)
                                     ' A second click must log "Already Fixed" and add no more
                                     ' lines, as the line list below confirms.
                                     mainForm().fix_inventory.PerformClick()
                                     Assert.Contains(":: Inventory Journal ::  (IJ000042) :: Already Fixed", mainForm().txt_history.Text)
                                 End Sub)
                         ' Lines in id order: each journal's original lines (ids 1 and 2) come
                         ' first; for IJ000042 a reversal journal 3 cancels the posted lines
                         ' (11300 -85.5 reversed to 85.5), then journal 1 gets its lines again
                         ' with the sign taken from talreVo; IJ000043 is done the same way with
                         ' reversal journal 4. The list holds exactly twelve lines, so the second
                         ' click added nothing.
                         Assert.Equal("1 Stock written off - damaged pipe 11300 -85.5 / 1 Stock written off - damaged pipe 51900 85.5 / 2 Stock take adjustment 11300 120 / 2 Stock take adjustment 51900 -120 / 3 Reversal for Journal IJ000042 11300 85.5 / 3 Reversal for Journal IJ000042 51900 -85.5 / 1 Stock written off - damaged pipe 11300 85.5 / 1 Stock written off - damaged pipe 51900 -85.5 / 4 Reversal for Journal IJ000043 11300 -120 / 4 Reversal for Journal IJ000043 51900 120 / 2 Stock take adjustment 11300 -120 / 2 Stock take adjustment 51900 120",
                                      sql(db, "select group_concat(GeneralJournalID, ' ', Memo, ' ', AccountNumber, ' ', TaxExclusiveAmount order by GeneralJournalLineID separator ' / ') from GeneralJournals join GeneralJournalLines using (GeneralJournalID)"))
                     End Sub, v10:=True)
    End Sub

End Class
