Imports System.Diagnostics
Imports System.Windows.Forms
Imports MYOBenterprise

' The card jobs (issue 10: initial import, lock-down, update from MYOB, card-ID import file, match-ID
' wizard, comparison report) run from the started program against a private talreVo stand-in and a
' private MYOB data file (a database of the shared MYOB stand-in loaded with its schema and seed), as
' the initial import rewrites the Card IDs of every active card of the data file.
<Collection("gui")>
Public Class CardTests

    Private Shared ReadOnly stubs As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "stubs", "myob"))

    ''' <summary>Runs SQL as root on the MYOB stand-in's server (its socket, as stubs/myob/start) and returns the rows, tab-separated.</summary>
    Friend Shared Function sql(db As String, text As String) As String
        ' The socket sits in the directory named by MYOB_STANDIN_DIR when that variable is set,
        ' and in the fixed default directory otherwise, because If with two arguments returns the
        ' first one unless it is Nothing.
        Dim socket = Path.Combine(If(Environment.GetEnvironmentVariable("MYOB_STANDIN_DIR"), "/var/lib/myob-standin"), "mysqld.sock")
        ' -N leaves out the column-name header, so the returned text holds data rows only. An
        ' empty db argument opens no default database, which CREATE DATABASE and DROP DATABASE
        ' need.
        Dim p = Process.Start(New ProcessStartInfo("mariadb", "--no-defaults -N -u root --socket=" & socket & " " & db) With {.UseShellExecute = False, .RedirectStandardInput = True, .RedirectStandardOutput = True})
        p.StandardInput.Write(text)
        ' Closing standard input ends the script, so the client runs it and exits; without this,
        ' ReadToEnd below would wait forever.
        p.StandardInput.Close()
        ' Standard output is read to the end before WaitForExit so that a large result cannot fill
        ' the pipe and stall both processes.
        Dim rows = p.StandardOutput.ReadToEnd()
        p.WaitForExit()
        Return rows
    End Function

    ''' <summary>A new MYOB data file with the stand-in's schema and seed cards (2 active customers, suppliers and employees); dropped by the returned action.</summary>
    Friend Shared Function newDataFile() As String
        ' Twelve hex digits of a new GUID give every test its own database. The "N" format has no
        ' hyphens, so the name can be used unquoted in SQL.
        Dim db = "cards_" & Guid.NewGuid().ToString("N").Substring(0, 12)
        sql("", "CREATE DATABASE " & db & "; GRANT ALL ON " & db & ".* TO 'Administrator'@'localhost'; GRANT ALL ON " & db & ".* TO 'Administrator'@'127.0.0.1';")
        ' Schema and seed run in one session with a line feed between them, so the schema's last
        ' statement is kept apart from the seed's first.
        sql(db, File.ReadAllText(Path.Combine(stubs, "schema.sql")) & vbLf & File.ReadAllText(Path.Combine(stubs, "seed.sql")))
        Return db
    End Function

    ''' <summary>
    ''' IF EXISTS keeps the Finally blocks from failing when the database was never created or is
    ''' already gone.
    ''' </summary>
    Friend Shared Sub dropDataFile(db As String)
        sql("", "DROP DATABASE IF EXISTS " & db)
    End Sub

    ''' <summary>
    ''' Shows the program with the data file on the Setup tab and picks the talreVo company. The initial import is
    ''' enabled as a successful MYOB test (J17, SetupTests) leaves it: the test's background worker reports back only
    ''' to the first UI thread of the test process under Mono, and each Gui run has a new one.
    ''' </summary>
    Private Shared Sub startProgram(dataFile As String, company As Integer)
        mainForm().Show()
        ' The company is picked before the MYOB user name and data file are filled in, because
        ' changing the company reloads that company's settings (see the comment in the second
        ' test), which would clear values entered earlier.
        mainForm().cb_talrevo_company.SelectedIndex = company
        mainForm().DataTab.SelectedTab = mainForm().tabSetup
        mainForm().txt_myob_username.Text = "Administrator"
        mainForm().txt_location_of_data_file.Text = dataFile
        mainForm().btn_initial_import.Enabled = True
    End Sub

    ''' <summary>
    ''' Each answer closes the dialog by setting its DialogResult, as if that button had been
    ''' pressed.
    ''' </summary>
    Private Shared ReadOnly Yes As Action(Of Form) = Sub(f) f.DialogResult = DialogResult.Yes
    Private Shared ReadOnly No As Action(Of Form) = Sub(f) f.DialogResult = DialogResult.No

    ''' <summary>Answers a file dialog as a user would: opens the file's folder, and picks the file if the dialog lists it.</summary>
    Private Shared Function chooseFile(fileName As String) As Action(Of Form)
        Return Sub(f)
                   ' The editable combo box is the file-name field; the drop-down-list combos are
                   ' not. First throws if the dialog has no such control, so a dialog of another
                   ' shape fails the test at once.
                   Dim name = f.Controls.OfType(Of ComboBox)().First(Function(c) c.DropDownStyle <> ComboBoxStyle.DropDownList)
                   Dim open = f.Controls.OfType(Of Button)().First(Function(b) b.Text = "Open")
                   Dim list = f.Controls.OfType(Of ListView)().First()
                   ' Typing a folder into the name field and pressing Open moves the dialog into
                   ' that folder rather than accepting a file.
                   name.Text = Path.GetDirectoryName(fileName)
                   open.PerformClick()
                   ' The folder listing fills in asynchronously, so messages are pumped for up to
                   ' 5 seconds. If the folder stays empty, the loop simply ends at the timeout.
                   Dim until = DateTime.Now.AddSeconds(5)
                   While list.Items.Count = 0 AndAlso DateTime.Now < until
                       Application.DoEvents()
                   End While
                   ' Only the file name is compared with the listed items. If it is absent, the
                   ' dialog is cancelled, so the program sees that no file was chosen.
                   If list.Items.Cast(Of ListViewItem)().Any(Function(i) i.Text = Path.GetFileName(fileName)) Then
                       name.Text = fileName
                       open.PerformClick()
                   Else
                       f.DialogResult = DialogResult.Cancel
                   End If
               End Sub
    End Function

    ''' <summary>A tab-separated card export of MYOB (header record first) in a folder of its own.</summary>
    Private Shared Function exportFile(ParamArray rows As String()) As String
        ' Each export gets a folder of its own because the program writes its output files
        ' (myobExport.txt, myobSupplierImport.txt) next to the chosen export, and tests must not
        ' read each other's output.
        Dim folder = Path.Combine(Path.GetTempPath(), "cards_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Dim name = Path.Combine(folder, "cards.txt")
        ' Every record, the header included, ends with CRLF, and the fields are name, first name,
        ' card ID and record ID, separated by tabs.
        File.WriteAllText(name, "Co./Last Name" & vbTab & "First Name" & vbTab & "Card ID" & vbTab & "Record ID" & vbCrLf & String.Join(vbCrLf, rows) & vbCrLf)
        Return name
    End Function

    Private Shared Function cardIDs(db As String, ids As String) As String
        ' The three card tables are combined with UNION ALL, and the IDs of the listed records are
        ' joined by spaces in CardRecordID order. For example, "1,2,5" gives "*None CLI12 SUP7" in
        ' the second test. The ids list goes into the SQL as it stands, and Trim removes the
        ' client's closing newline.
        Return sql(db, "select group_concat(CardIdentification order by CardRecordID separator ' ') from (select CardRecordID, CardIdentification from Customers union all select CardRecordID, CardIdentification from Suppliers union all select CardRecordID, CardIdentification from Employees) c where CardRecordID in (" & ids & ")").Trim()
    End Function

    <Fact>
    Public Sub InitialImportInsertsTheActiveCardsIntoTalrevoAndWritesTheirIDsBackToMyob()
        Dim db = newDataFile()
        Try
            Using talreVo As New TalrevoInstance()
                ' Gui.Answers is keyed by dialog title and must be filled before Run, because the
                ' dialogs open while Run is executing.
                Dim gui = SetupTests.startedGui(talreVo.Host)
                gui.Answers("Initial Import Warning") = Yes
                gui.Answers("Match ID Wizard") = Gui.Ok
                ' The export holds one card with record ID 3, which has no talreVo match. The
                ' wizard's progress text at the end of Run reports exactly that.
                gui.Answers("Please locate your MYOB Export File") = chooseFile(exportFile("Nobody Here" & vbTab & vbTab & "*None" & vbTab & "3"))
                gui.Answers("Select talreVo product") = Sub(f) CType(f, matchIDWizard2).btn_ok.PerformClick()
                gui.Run(Sub()
                            ' Company index 2 starts with no cards in talreVo, unlike index 0,
                            ' which already holds clients and suppliers (see the next test), so
                            ' the import goes ahead for every kind.
                            startProgram(db, 2)
                            mainForm().cb_clients.Checked = True
                            mainForm().cb_suppliers.Checked = True
                            mainForm().cb_employees.Checked = True
                            mainForm().btn_initial_import.PerformClick()
                            ' A fully successful import leaves the program unlocked and hides the
                            ' import panel, in contrast with the failed write-back tests below.
                            Assert.False(mainForm().lockdown)
                            Assert.False(mainForm().panel_import.Visible)
                            ' The match-ID wizard (test mode) runs after the import in the same session.
                            press(Keys.Control Or Keys.Alt Or Keys.T)
                            mainForm().btn_matchIDs_wizard.PerformClick()
                            Assert.Contains("Nobody Here (MYOB Record ID: 3) not matched", mainForm().initial_import_progress.Text)
                        End Sub)
                ' gui.Seen collects the text of every dialog shown during Run, so messages can be
                ' checked after the session ends.
                Assert.Contains(gui.Seen, Function(t) t.Contains("Initial import finished."))
                ' New talreVo cards for the active cards (the seed's last client, supplier and employee are 116, 302
                ' and 402); the inactive ones get their record-ID placeholder.
                Assert.Equal("CLI117 CLI118 Record3 SUP303 SUP304 Record6 EMP403 EMP404 Record9", cardIDs(db, "1,2,3,4,5,6,7,8,9"))
                Dim importLog = File.ReadAllText(Path.Combine(gui.SettingsFolder, "talreVo_to_MYOB_importlog_Quiet_Trading.txt"))
                Assert.Contains("Client: Nguyen, Linh (CardID: CLI118) - Successful", importLog)
                Assert.Contains("Supplier: Brown, Sam (CardID: SUP304) - Successful", importLog)
                Assert.Contains("Employee: Raj Singh (CardID: EMP404) - Successful", importLog)
                ' No client ID update file exists, because every write-back to the data file
                ' succeeded; the file only appears when a write-back fails, as the later tests
                ' show.
                Assert.False(File.Exists(Path.Combine(gui.SettingsFolder, "myobClientIDUpdate.txt")))
            End Using
        Finally
            dropDataFile(db)
        End Try
    End Sub

    <Fact>
    Public Sub InitialImportNeedsACompanyAYesAndNoCardsInTalrevo()
        Dim db = newDataFile()
        Try
            Using talreVo As New TalrevoInstance()
                Dim gui = SetupTests.startedGui(talreVo.Host)
                gui.Run(Sub()
                            startProgram(db, 2)
                            mainForm().cb_clients.Checked = True
                            mainForm().cb_suppliers.Checked = True
                            mainForm().cb_employees.Checked = False
                            ' With no company selected, the import stops with a message before the
                            ' warning dialog is ever shown, which the next two assertions check.
                            mainForm().cb_talrevo_company.SelectedIndex = -1
                            mainForm().btn_initial_import.PerformClick()
                            Assert.Contains(gui.Seen, Function(t) t.EndsWith("Please select a talreVo company from the Main tab before doing an initial import"))
                            Assert.DoesNotContain(gui.Seen, Function(t) t.StartsWith("Initial Import Warning"))

                            mainForm().cb_talrevo_company.SelectedIndex = 2
                            ' Answering No to the warning ends the import, so "Initial import
                            ' finished." must not appear.
                            gui.Answers("Initial Import Warning") = No
                            mainForm().btn_initial_import.PerformClick()
                            Assert.Contains(gui.Seen, Function(t) t.StartsWith("Initial Import Warning"))
                            Assert.DoesNotContain(gui.Seen, Function(t) t.Contains("Initial import finished."))

                            ' Harbour Plumbing holds clients and suppliers already.
                            mainForm().cb_talrevo_company.SelectedIndex = 0
                            ' A company's own settings section holds no MYOB settings yet, so they are entered again.
                            mainForm().txt_myob_username.Text = "Administrator"
                            ' The data file name is entered again as well, since the company
                            ' change reset it.
                            mainForm().txt_location_of_data_file.Text = db
                            gui.Answers("Initial Import Warning") = Yes
                            mainForm().btn_initial_import.PerformClick()
                        End Sub)
                ' Each card kind stops on its own when talreVo already has cards of that kind, yet
                ' the import as a whole still reports that it finished.
                Assert.Contains("Client import: Clients already exist in talreVo. Client import will terminate.", gui.Seen)
                Assert.Contains("Supplier import: Suppliers already exist in talreVo. Supplier import will terminate.", gui.Seen)
                Assert.Contains(gui.Seen, Function(t) t.Contains("Initial import finished."))
                ' Because both kinds stopped, nothing was written back, and the seed's Card IDs
                ' are still in place.
                Assert.Equal("*None CLI12 SUP7", cardIDs(db, "1,2,5"))
            End Using
        Finally
            dropDataFile(db)
        End Try
    End Sub

    <Fact>
    Public Sub FailedWriteBackGoesToTheIDUpdateFileAndLocksTheProgramUntilConfirmed()
        Dim db = newDataFile()
        Try
            ' A data file whose supplier import table is missing refuses the suppliers' Card IDs.
            sql(db, "DROP TABLE Import_Supplier_Cards")
            Using talreVo As New TalrevoInstance()
                Dim gui = SetupTests.startedGui(talreVo.Host)
                gui.Answers("Initial Import Warning") = Yes
                ' "Are you sure?" is the confirmation shown when button7 releases the lockdown;
                ' answering Yes lets the unlock go through.
                gui.Answers("Are you sure?") = Yes
                ' The settings file is read again after each step, so the lock state is checked as
                ' saved to disk, where it outlasts a restart, and not only in memory.
                Dim ini = Path.Combine(gui.SettingsFolder, "myobSettings.ini")
                gui.Run(Sub()
                            startProgram(db, 2)
                            mainForm().cb_clients.Checked = True
                            mainForm().cb_suppliers.Checked = True
                            mainForm().cb_employees.Checked = False
                            mainForm().btn_initial_import.PerformClick()
                            ' A failed write-back sets the lockdown flag, shows button7 and
                            ' disables the Main tab until the user confirms.
                            Assert.True(mainForm().lockdown)
                            Assert.True(mainForm().button7.Visible)
                            Assert.False(mainForm().tabMain.Enabled)
                            Assert.Contains("LOCKDOWN = true", File.ReadAllText(ini))

                            ' Clicking button7 reverses every part of the lockdown, including the
                            ' saved LOCKDOWN value.
                            mainForm().button7.PerformClick()
                            Assert.False(mainForm().lockdown)
                            Assert.False(mainForm().panel_import.Visible)
                            Assert.True(mainForm().tabMain.Enabled)
                            Assert.Contains("LOCKDOWN = false", File.ReadAllText(ini))
                        End Sub)
                ' Both inserts of the batch failed, so it is written twice; the inactive supplier 6 has no talreVo ID.
                Assert.Equal({"6, Record6", "4, Record4", "5, Record5", "6, ", "4, SUP303", "5, SUP304"}, File.ReadAllLines(Path.Combine(gui.SettingsFolder, "myobSupplierIDUpdate.txt")).Distinct())
                ' The clients' IDs were written back, while suppliers 4 and 5 keep their seed IDs
                ' because the supplier write-back failed.
                Assert.Equal("CLI117 CLI118 *None SUP7", cardIDs(db, "1,2,4,5"))
            End Using
        Finally
            dropDataFile(db)
        End Try
    End Sub

    <Fact>
    Public Sub WriteBackThatCannotOpenTheDataFileLeavesTheCardsToTheIDUpdateFile()
        Dim db = newDataFile()
        Try
            Using talreVo As New TalrevoInstance()
                Dim gui = SetupTests.startedGui(talreVo.Host)
                gui.Answers("Initial Import Warning") = Yes
                gui.Run(Sub()
                            startProgram(db, 2)
                            mainForm().cb_clients.Checked = True
                            mainForm().cb_suppliers.Checked = False
                            mainForm().cb_employees.Checked = False
                            ' Once the cards go to talreVo, the data file named on the form can no longer be opened.
                            AddHandler mainForm().lbl_import_status.TextChanged, Sub() If mainForm().lbl_import_status.Text.StartsWith("Inserting") Then mainForm().txt_location_of_data_file.Text = "no_such_file"
                            mainForm().btn_initial_import.PerformClick()
                            ' The import still finishes (checked after Run), but the failed
                            ' write-back locks the program.
                            Assert.True(mainForm().lockdown)
                        End Sub)
                Assert.Contains(gui.Seen, Function(t) t.Contains("Initial import finished."))
                ' The client ID update file has the same shape as the supplier file in the
                ' previous test: placeholders, the inactive card 3 with no ID, then the new client
                ' IDs.
                Assert.Equal({"3, Record3", "1, Record1", "2, Record2", "3, ", "1, CLI117", "2, CLI118"}, File.ReadAllLines(Path.Combine(gui.SettingsFolder, "myobClientIDUpdate.txt")).Distinct())
            End Using
        Finally
            dropDataFile(db)
        End Try
    End Sub

    <Fact>
    Public Sub UpdateSendsTheMyobCustomersToTheirTalrevoClients()
        Dim db = newDataFile()
        Try
            ' The first MYOB customer takes the name of a talreVo client and a new suburb.
            sql(db, "UPDATE Customers SET Name = 'Bayside Cafe', LastName = 'Bayside Cafe' WHERE CardRecordID = 1; UPDATE Address SET City = 'Freshwater' WHERE CardRecordID = 1 AND Location = 1")
            Using talreVo As New TalrevoInstance()
                Dim gui = SetupTests.startedGui(talreVo.Host)
                gui.Answers("talreVo Update Warning") = Yes
                Dim found As IList(Of AccRecResult) = Nothing
                gui.Run(Sub()
                            ' Company 0 is the one whose talreVo clients include the name given to
                            ' customer 1 above.
                            startProgram(db, 0)
                            mainForm().cb_clients.Checked = True
                            mainForm().cb_suppliers.Checked = False
                            mainForm().cb_employees.Checked = False
                            mainForm().btn_update_talrevo.PerformClick()
                            ' The lookup runs inside Run, while the main form and its common
                            ' object still exist, and reads the client back from talreVo after the
                            ' update.
                            found = mainForm().common.get_xml_from_talreVo("Clients", "Bayside Cafe", True, False, "", "", False, True)
                        End Sub)
                Assert.Contains(gui.Seen, Function(t) t.StartsWith("talreVo Update Warning: WARNING!!" & vbNewLine & "This will update all of the CLIENT information"))
                Assert.Contains(gui.Seen, Function(t) t.Contains("Update finished." & vbNewLine & "1 Clients updated in talreVo"))
                ' Contact ID 101 is the talreVo client that was matched by name, and the suburb
                ' comes from the customer's Address row with Location 1.
                Assert.Equal("101 Freshwater", found.Single().AccRecContactID & " " & found.Single().MailSuburb)
                ' The update log has one line per MYOB customer in order; the second customer has
                ' no talreVo client of its name, so it is logged as not found.
                Assert.Equal({"Bayside Cafe - updated", "Nguyen, Linh - not found in talreVo"}, File.ReadAllLines(Path.Combine(gui.SettingsFolder, "talreVo_to_MYOB_updatelog.txt")))
            End Using
        Finally
            dropDataFile(db)
        End Try
    End Sub

    <Fact>
    Public Sub CreateWritesTheCardIDImportFileFromAnMyobExport()
        ' Three export rows: two that match talreVo clients and one, record 3, that matches none.
        Dim export = exportFile("Bayside Cafe" & vbTab & vbTab & "*None" & vbTab & "1", "Nguyen" & vbTab & "Anna" & vbTab & "*None" & vbTab & "2", "Nobody Here" & vbTab & vbTab & "*None" & vbTab & "3")
        ' The Create button searches talreVo in v10 XML only (getXMLOnly), so it runs against a v10 server.
        Using talreVo As New TalrevoInstance(v10Only:=True)
            Dim gui = SetupTests.startedGui(talreVo.Host)
            gui.Answers("Please select your MYOB Export File") = chooseFile(export)
            gui.Run(Sub()
                        mainForm().Show()
                        mainForm().cb_talrevo_company.SelectedIndex = 0
                        ' The Advanced tab is not among the tabs by default (see
                        ' ProgramStartTests), so the shortcut comes before that tab is selected.
                        press(Keys.Control Or Keys.Alt Or Keys.Shift Or Keys.D)
                        mainForm().DataTab.SelectedTab = mainForm().tabAdvanced
                        mainForm().Button6.PerformClick()
                        ' Button6 with no export chosen only reports the missing file, which shows
                        ' that the file name must be set first.
                        Assert.Contains(gui.Seen, Function(t) t = "No File Selected: Plesae select the file saved from a MYOB Export")
                        ' Button4 opens the file dialog, and the chooseFile answer fills
                        ' txt_exportFileName with the export's full path.
                        mainForm().Button4.PerformClick()
                        Assert.Equal(export, mainForm().txt_exportFileName.Text)
                        mainForm().rb_exportClient.Checked = True
                        mainForm().cb_getFromHeaders.Checked = True
                        mainForm().Button6.PerformClick()
                    End Sub)
            ' myobExport.txt first lists every record with a "Record ID n" placeholder, then each
            ' record again with its matched talreVo ID. The unmatched record 3 gets an empty Card
            ' ID.
            Assert.Equal({"Co./Last Name" & vbTab & "First Name" & vbTab & "Card ID" & vbTab & "Record ID",
                          "Bayside Cafe" & vbTab & vbTab & "Record ID 1" & vbTab & "1",
                          "Nguyen" & vbTab & "Anna" & vbTab & "Record ID 2" & vbTab & "2",
                          "Nobody Here" & vbTab & vbTab & "Record ID 3" & vbTab & "3",
                          "Bayside Cafe" & vbTab & vbTab & "CLI101" & vbTab & "1",
                          "Nguyen" & vbTab & "Anna" & vbTab & "CLI102" & vbTab & "2",
                          "Nobody Here" & vbTab & vbTab & vbTab & "3"}, File.ReadAllLines(Path.Combine(Path.GetDirectoryName(export), "myobExport.txt")))
        End Using
    End Sub

    <Fact>
    Public Sub MatchIDWizardWritesTheImportFileOfTheChosenCardKind()
        Dim export = exportFile("Pipeline Supplies" & vbTab & vbTab & "*None" & vbTab & "4", "Copper & Co" & vbTab & vbTab & "*None" & vbTab & "5", "Nobody Here" & vbTab & vbTab & "*None" & vbTab & "6")
        Using talreVo As New TalrevoInstance()
            Dim gui = SetupTests.startedGui(talreVo.Host)
            ' The first wizard form chooses the supplier kind, which decides that
            ' myobSupplierImport.txt is written.
            gui.Answers("Match ID Wizard") = Sub(f)
                                                  CType(f, matchIDWizard1).Supplier.Checked = True
                                                  f.DialogResult = DialogResult.OK
                                              End Sub
            gui.Answers("Please locate your MYOB Export File") = chooseFile(export)
            gui.Answers("Select talreVo product") = Sub(f) CType(f, matchIDWizard2).btn_ok.PerformClick()
            Dim progress As String = ""
            gui.Run(Sub()
                        mainForm().Show()
                        mainForm().cb_talrevo_company.SelectedIndex = 0
                        mainForm().DataTab.SelectedTab = mainForm().tabSetup
                        press(Keys.Control Or Keys.Alt Or Keys.T)
                        mainForm().btn_matchIDs_wizard.PerformClick()
                        ' The progress text is copied inside Run, because the form is gone once
                        ' Run returns.
                        progress = mainForm().initial_import_progress.Text
                    End Sub)
            Assert.Contains("Copper & Co (MYOB Record ID: 5) matched with talreVo Supplier ID SUP202", progress)
            Assert.Contains("Nobody Here (MYOB Record ID: 6) not matched", progress)
            Assert.Contains(gui.Seen, Function(t) t.StartsWith("Import File Created"))
            ' Like the Create button's output, the import file lists placeholders (ID4 to ID6) for
            ' all records first, then talreVo IDs for the matched records 4 and 5 only.
            Assert.Equal({"Card ID" & vbTab & "Record ID", "ID4" & vbTab & "4", "ID5" & vbTab & "5", "ID6" & vbTab & "6", "SUP201" & vbTab & "4", "SUP202" & vbTab & "5"},
                         File.ReadAllLines(Path.Combine(Path.GetDirectoryName(export), "myobSupplierImport.txt")))
        End Using
    End Sub

    <Fact>
    Public Sub ComparisonReportMatchesTheMyobCustomersToTalrevoClients()
        Dim db = newDataFile()
        Try
            ' One customer carries the Card ID of a talreVo client, the other a talreVo client's name under an unknown Card ID.
            sql(db, "UPDATE Customers SET CardIdentification = 'CLI101' WHERE CardRecordID = 1; UPDATE Customers SET Name = 'O''Brien Builders', LastName = 'O''Brien Builders', FirstName = '', CardIdentification = 'CLI999' WHERE CardRecordID = 2; UPDATE Customers SET Name = 'Nobody Here', LastName = 'Nobody Here', FirstName = '', CardIdentification = 'CLI998', IsInactive = 'N' WHERE CardRecordID = 3")
            Using talreVo As New TalrevoInstance()
                Dim gui = SetupTests.startedGui(talreVo.Host)
                Dim history As String = ""
                gui.Run(Sub()
                            startProgram(db, 0)
                            press(Keys.Control Or Keys.Alt Or Keys.T)
                            ' The history is cleared first so the assertions only see the report's
                            ' output.
                            mainForm().txt_history.Clear()
                            mainForm().btn_compare_report.PerformClick()
                            history = mainForm().txt_history.Text
                        End Sub)
                Assert.Contains("   => MYOB: Harbour View Cafe :: IS MATCHED TO :: talreVo: Bayside Cafe By MYOB Card ID: CLI101", history)
                Assert.Contains("   => MYOB: O'Brien Builders :: IS MATCHED TO :: talreVo: O'Brien Builders By MYOB Card Name: O'Brien Builders", history)
                Assert.Contains("   => NO MATCH FOUND FOR MYOB: Nobody Here", history)
                ' The report still writes this section heading, which shows that it ran through to
                ' that part.
                Assert.Contains("Customers in MYOB with LastName starting with z", history)
            End Using
        Finally
            dropDataFile(db)
        End Try
    End Sub

End Class
