Imports System.Windows.Forms
Imports MYOBenterprise

''' <summary>
''' Placing the class in xUnit's "gui" collection keeps its tests from running in parallel with each
''' other. They all drive the program's default form instances and its settings file, so running
''' them one after another keeps one test's windows and answers away from another's.
''' </summary>
<Collection("gui")>
Public Class SetupTests

    ''' <summary>
    ''' Seeded passwords are encrypted with this key, and saved ones are decrypted with it. The
    ''' password assertions therefore hold only when it is the key the program itself uses for its
    ''' settings file.
    ''' </summary>
    Private Const Key As String = "YOUR_ENCRYPTION_KEY"

    ''' <summary>
    ''' Returns the project's default instance of the host setup form. Every call in a run refers to
    ''' the same object, and that object is the one that becomes visible after addBuilds is clicked.
    ''' </summary>
    Private Shared Function hostSetup() As chooseTalrevoHosts
        Return MYOBenterprise.My.MyProject.Forms.chooseTalrevoHosts
    End Function

    ''' <summary>A first start whose wizard is answered with the talreVo and MYOB stand-ins' settings.</summary>
    Friend Shared Function startedGui(Optional host As String = "localhost") As Gui
        ' Each answer is an action applied to the window whose text it is keyed by. Setting the
        ' same key again in a test replaces the answer for later showings.
        Dim gui As New Gui()
        ' The hostname typed here becomes host 0, which the tests later read back as HOSTS 0 and
        ' as the first row of the host grid. Tests that start no talreVo instance keep the
        ' "localhost" default.
        gui.Answers("Enter the hostname") = Gui.Type(host)
        gui.Answers("Please enter your talreVo username") = Gui.Type("apiuser")
        gui.Answers("Please enter your talreVo password") = Gui.Type("apipass")
        gui.Answers("Please enter your MYOB username") = Gui.Type("Administrator")
        Return gui
    End Function

    ''' <summary>The value of a key in a section of the program's settings file.</summary>
    Private Shared Function setting(gui As Gui, section As String, name As String) As String
        ' The file is read afresh on every call, so an assertion sees what the program has written
        ' up to that moment rather than an earlier copy.
        Dim ini = File.ReadAllText(Path.Combine(gui.SettingsFolder, "myobSettings.ini"))
        ' The text between the section header and the next "[" is taken as the section. For
        ' example, with "[LOGIN]\r\nHOSTID = 1\r\n[HOSTS]...", IndexOf gives 0, and 0 + 5 + 2 = 7
        ' starts just past "]", leaving "\r\nHOSTID = 1\r\n".
        Dim inSection = ini.Substring(ini.IndexOf("[" & section & "]") + section.Length + 2).Split("["c)(0)
        ' Multiline mode anchors on a line beginning with the escaped key, followed by " = ". The
        ' lazy group stops before an optional \r at the line end. A key absent from the section
        ' matches nothing, so Groups(1).Value is "", which the tests use to check that an entry
        ' was removed or never written.
        Return Text.RegularExpressions.Regex.Match(inSection, "(?m)^" & Text.RegularExpressions.Regex.Escape(name) & " = (.*?)\r?$").Groups(1).Value
    End Function

    ''' <summary>Raises a control's own event as a user action would (OnCellClick, OnKeyDown, OnMouseUp ...).</summary>
    Private Shared Sub raise(control As Control, onEvent As String, args As EventArgs)
        ' The non-public instance method is looked up by the exact runtime type of args, so the
        ' arguments must be the type that On-method declares, such as KeyEventArgs for OnKeyDown.
        ' Invoking it raises the control's event through its normal path, so handlers run without
        ' real input from the system.
        control.GetType().GetMethod(onEvent, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance, Nothing, {args.GetType()}, Nothing).Invoke(control, {args})
    End Sub

    ''' <summary>Answers the same window with each text in turn.</summary>
    Private Shared Function typeInTurn(ParamArray texts As String()) As Action(Of Form)
        ' The queue is shared by every showing of the window, so the first showing gets the first
        ' text and the second gets the next. A showing beyond the last text makes Dequeue throw.
        Dim answers As New Queue(Of String)(texts)
        ' Gui.Type builds an answer for the current text, and that answer is applied at once to
        ' the window being shown.
        Return Sub(f) Gui.Type(answers.Dequeue())(f)
    End Function

    ''' <summary>Answers one of the program's file dialogs as a user would: types the file's name and presses Open.</summary>
    Private Shared Function pick(dialog As FileDialog, file As String) As Action(Of Form)
        ' Reads a private instance field from the dialog. The declaring type must be named because
        ' GetField with NonPublic does not return private fields declared on base classes. This is
        ' why "form" is read through CommonDialog but the box and button are read through
        ' FileDialog.
        Dim field = Function(type As Type, name As String) type.GetField(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(dialog)
        ' This runs when pick is called, before the dialog is shown, not inside the returned
        ' action.
        CType(field(GetType(CommonDialog), "form"), Form).Tag = Nothing ' the dialog keeps its window between showings
        ' When the dialog's window appears, the action fills its file-name box and clicks its Open
        ' button. The dialog then closes with that file chosen, just as if a user had typed and
        ' confirmed the name.
        Return Sub(f)
                   CType(field(GetType(FileDialog), "fileNameComboBox"), ComboBox).Text = file
                   CType(field(GetType(FileDialog), "openSaveButton"), Button).PerformClick()
               End Sub
    End Function

    ''' <summary>
    ''' Choosing this company makes company_ID "2", and per-company settings go to a section named
    ''' host_companyID. For a host "h" the section is "h_2", which later tests pass to setting.
    ''' </summary>
    Private Shared Function companyChosen() As String
        mainForm().cb_talrevo_company.SelectedItem = "Ridge Electrical"
        Return mainForm().Host & "_2"
    End Function

    <Fact>
    Public Sub TestConnectionReachesTheMyobDataFile()
        Using talreVo As New TalrevoInstance()
            Dim gui = startedGui(talreVo.Host)
            gui.Run(Sub()
                        mainForm().Show()
                        mainForm().DataTab.SelectedTab = mainForm().tabSetup
                        ' "myob" is given as the data file location that the test connection is
                        ' expected to reach.
                        mainForm().txt_location_of_data_file.Text = "myob"
                        mainForm().btn_test_connection.PerformClick()
                        ' The wait ends on either the success marker or the failure marker, so a
                        ' failed connection ends the wait instead of hanging. The asserts below
                        ' then show which outcome was reached.
                        Gui.WaitFor(Function() mainForm().txt_test.Text.Contains("Connected to") OrElse mainForm().txt_test.Text.Contains("FAILED"), 20, Function() mainForm().txt_test.Text)
                        Assert.Contains("SUCCESS - Multiple companies found", mainForm().txt_test.Text)
                        Assert.Contains("SUCCESSFUL" & vbNewLine & "Connected to Clearwater Plumbing Pty Ltd", mainForm().txt_test.Text)
                        ' The initial import button is enabled here after a successful test. The
                        ' failing test below leaves it disabled.
                        Assert.True(mainForm().btn_initial_import.Enabled)
                    End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub TestConnectionWithAWrongTalrevoPasswordSaysSoAndAWrongDataFileFails()
        Using talreVo As New TalrevoInstance()
            Dim gui = startedGui(talreVo.Host)
            gui.Run(Sub()
                        mainForm().Show()
                        mainForm().DataTab.SelectedTab = mainForm().tabSetup
                        mainForm().txt_talrevo_password.Text = "wrong"
                        mainForm().txt_location_of_data_file.Text = "no_such_file"
                        ' Ctrl+T goes through the form's own OnKeyDown, and its output is checked
                        ' in the same test box that the test connection button fills.
                        raise(mainForm(), "OnKeyDown", New KeyEventArgs(Keys.Control Or Keys.T))
                        ' The wait checks the same two markers as the button test, but the failure
                        ' is expected this time.
                        Gui.WaitFor(Function() mainForm().txt_test.Text.Contains("FAILED") OrElse mainForm().txt_test.Text.Contains("Connected to"), 20, Function() mainForm().txt_test.Text)
                        Assert.Contains("talreVo Authentication Details are Invalid.  Please check your username and password.", mainForm().txt_test.Text)
                        Assert.DoesNotContain("SUCCESSFUL", mainForm().txt_test.Text)
                        Assert.True(mainForm().talrevo_changed) ' the failed test is not taken as a connection
                        Assert.False(mainForm().btn_initial_import.Enabled)
                    End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub ChoosingAHostReadsItsVersionAndCompanies()
        ' The second instance is started with v10Only so that choosing it can be told apart from
        ' the first host by the V11 flag.
        Using talreVo As New TalrevoInstance(), v10 As New TalrevoInstance(v10Only:=True)
            Dim gui = startedGui(talreVo.Host)
            gui.Run(Sub()
                        mainForm().Show()
                        ' Host 1 is written straight into the settings through the program's own
                        ' iniSave. Its password is encrypted with Key, the same form the wizard
                        ' stores, and TYPES "0" is what an added host gets.
                        mainForm().common.iniSave("HOSTS", "1", v10.Host)
                        mainForm().common.iniSave("USERNAMES", "1", "apiuser")
                        mainForm().common.iniSave("PASSWORDS", "1", Crypto.Encrypt("apipass", Key))
                        mainForm().common.iniSave("TYPES", "1", "0")
                        ' Rebuilding the dropdown from the settings now finds two hosts, and the
                        ' list is enabled. V11 is still true for host 0, the full instance.
                        mainForm().common.fillMultiHostDropdown()
                        Assert.True(mainForm().cb_hosts.Enabled)
                        Assert.True(mainForm().V11)

                        ' Selecting the second entry switches to the v10 host. This saves HOSTID,
                        ' fills the server field and loads that host's three companies.
                        mainForm().cb_hosts.SelectedIndex = 1
                        Assert.False(mainForm().V11)
                        Assert.Equal("1", setting(gui, "LOGIN", "HOSTID"))
                        Assert.Equal(v10.Host, mainForm().txt_talrevo_server.Text)
                        Assert.Equal({"Harbour Plumbing Pty Ltd", "Ridge Electrical", "Quiet Trading"}, mainForm().cb_talrevo_company.Items.Cast(Of String)())
                        Assert.True(mainForm().btn_load_data.Enabled)

                        mainForm().DataTab.SelectedTab = mainForm().tabSetup
                        ' Opening the host setup and cancelling refills the host list, but the
                        ' chosen host and the saved HOSTID stay as they were.
                        mainForm().addBuilds.PerformClick()
                        hostSetup().btn_cancel.PerformClick()
                        Assert.Equal(1, mainForm().cb_hosts.SelectedIndex)
                        Assert.Equal("1", setting(gui, "LOGIN", "HOSTID"))
                    End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub ChoosingACompanySavesItAndAnEmptyChoiceIsRefused()
        Using talreVo As New TalrevoInstance()
            Dim gui = startedGui(talreVo.Host)
            gui.Run(Sub()
                        mainForm().Show()
                        ' Selecting the company saves it straight away. Unlike the per-company
                        ' options, SELECTED_COMPANY is stored in a section named just by the host.
                        mainForm().cb_talrevo_company.SelectedItem = "Ridge Electrical"
                        Assert.Equal("2", mainForm().company_ID)
                        Assert.Equal("2", setting(gui, talreVo.Host, "SELECTED_COMPANY"))
                        Assert.Equal("Settings for " & talreVo.Host & " Ridge Electrical", mainForm().lbl_selectedCompany.Text)
                        ' Reading the saved settings for the chosen company must not log an error
                        ' in today's history log.
                        Assert.DoesNotContain("Error reading saved settings", File.ReadAllText(HistoryTests.todaysLog(gui)))

                        ' Clearing the choice shows a refusal and writes nothing, so the saved
                        ' company stays "2".
                        mainForm().cb_talrevo_company.SelectedIndex = -1
                        Assert.Contains(gui.Seen, Function(title) title.EndsWith("You have to select a company."))
                        Assert.Equal("2", setting(gui, talreVo.Host, "SELECTED_COMPANY"))
                    End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub HostSetupOpensWithTheSavedHostsAndClosingRefillsTheHostList()
        Using talreVo As New TalrevoInstance()
            Dim gui = startedGui(talreVo.Host)
            gui.Run(Sub()
                        mainForm().Show()
                        mainForm().DataTab.SelectedTab = mainForm().tabSetup
                        mainForm().addBuilds.PerformClick()
                        Assert.True(hostSetup().Visible)
                        ' The grid has seven columns. Cell 0 holds the host's index, cell 1 its
                        ' address and cell 3 its edition, while columns 4, 5 and 6 act on a click
                        ' (edit, test, remove) in the tests below.
                        Assert.Equal(7, hostSetup().dgv_talreVoHosts.Columns.Count)
                        Assert.Equal({"0", talreVo.Host, "talreVo Enterprise"}, {hostSetup().dgv_talreVoHosts.Rows(0).Cells(0).Value, hostSetup().dgv_talreVoHosts.Rows(0).Cells(1).Value, hostSetup().dgv_talreVoHosts.Rows(0).Cells(3).Value})

                        ' Host 1 is added to the settings while the window is open. Cancelling
                        ' then refills the main host list from the settings, so the new host
                        ' appears without going through the wizard.
                        mainForm().common.iniSave("HOSTS", "1", "second.example")
                        mainForm().common.iniSave("TYPES", "1", "0")
                        hostSetup().btn_cancel.PerformClick()
                        Assert.False(hostSetup().Visible)
                        Assert.Equal({talreVo.Host, "second.example"}, mainForm().cb_hosts.Items.Cast(Of String)())
                        Assert.True(mainForm().cb_hosts.Enabled)
                    End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub AddingAHostAsksAgainForAUsedNameAndAnEmptyNameSavesNothing()
        Using talreVo As New TalrevoInstance()
            Dim gui = startedGui(talreVo.Host)
            gui.Run(Sub()
                        mainForm().Show()
                        mainForm().DataTab.SelectedTab = mainForm().tabSetup
                        mainForm().addBuilds.PerformClick()
                        ' The answers set here serve the add-host wizard. They replace the
                        ' first-start answers from startedGui.
                        gui.Answers("Select talreVo Edition") = Gui.Ok
                        ' The first hostname typed is already in use, so the wizard asks again.
                        ' The second hostname is a full address, which is saved as
                        ' "second.example" with its scheme and path removed.
                        gui.Answers("Enter the hostname") = typeInTurn(talreVo.Host, "https://second.example/staff/")
                        gui.Answers("Please enter your talreVo username") = Gui.Type("user2")
                        gui.Answers("Please enter your talreVo password") = Gui.Type("pass2")
                        ' Clearing the seen windows makes the count below include only the prompts
                        ' of this add.
                        gui.Seen.Clear()
                        MYOBenterprise.My.MyProject.Forms.Dialogboxform.Tag = Nothing ' the wizard's edition dialog, hidden, not closed
                        hostSetup().btnAddsimPROHost.PerformClick()
                        Assert.Equal(2, gui.Seen.Where(Function(title) title.StartsWith("Enter the hostname")).Count())
                        Assert.Equal("second.example", setting(gui, "HOSTS", "1"))
                        Assert.Equal("user2", setting(gui, "USERNAMES", "1"))
                        ' The new password is stored encrypted under the new host's index 1, like
                        ' the passwords seeded by other tests.
                        Assert.Equal("pass2", Crypto.Decrypt(setting(gui, "PASSWORDS", "1"), Key))
                        Assert.Equal("0", setting(gui, "TYPES", "1"))
                        Assert.Equal(2, hostSetup().dgv_talreVoHosts.Rows.Count)

                        ' An empty hostname ends the add without saving. HOSTS 2 is therefore
                        ' missing and reads as "" through setting, and the grid keeps two rows.
                        gui.Answers("Enter the hostname") = Gui.Type("")
                        MYOBenterprise.My.MyProject.Forms.Dialogboxform.Tag = Nothing
                        hostSetup().btnAddsimPROHost.PerformClick()
                        Assert.Equal(2, hostSetup().dgv_talreVoHosts.Rows.Count)
                        Assert.Equal("", setting(gui, "HOSTS", "2"))
                    End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub EditingAHostShowsItsPasswordAndSavesTheChanges()
        Using talreVo As New TalrevoInstance()
            Dim gui = startedGui(talreVo.Host)
            gui.Run(Sub()
                        mainForm().Show()
                        mainForm().DataTab.SelectedTab = mainForm().tabSetup
                        mainForm().addBuilds.PerformClick()
                        ' A click on column 4 of row 0 opens the edit window for host 0. The
                        ' window shows its stored password decrypted as plain text.
                        raise(hostSetup().dgv_talreVoHosts, "OnCellClick", New DataGridViewCellEventArgs(4, 0))
                        Dim edit = MYOBenterprise.My.MyProject.Forms.editHost
                        Assert.True(edit.Visible)
                        Assert.Equal({talreVo.Host, "apiuser", "apipass"}, {edit.txt_host.Text, edit.txt_username.Text, edit.txt_password.Text})
                        edit.txt_username.Text = "otheruser"
                        edit.txt_password.Text = "otherpass"
                        ' Saving writes the changed username and the encrypted password back under
                        ' the host's own index 0.
                        edit.btn_save.PerformClick()
                        Assert.Equal("otheruser", setting(gui, "USERNAMES", "0"))
                        Assert.Equal("otherpass", Crypto.Decrypt(setting(gui, "PASSWORDS", "0"), Key))
                    End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub TestingAHostPassesForGoodCredentialsOnlyAtItsOwnAddress()
        Using talreVo As New TalrevoInstance()
            Dim gui = startedGui(talreVo.Host)
            gui.Run(Sub()
                        mainForm().Show()
                        ' Row 1 has the right host but a wrong password. Row 2 has good
                        ' credentials at an address where no talreVo instance listens, so only row
                        ' 0 should pass.
                        mainForm().common.iniSave("HOSTS", "1", talreVo.Host)
                        mainForm().common.iniSave("USERNAMES", "1", "apiuser")
                        mainForm().common.iniSave("PASSWORDS", "1", Crypto.Encrypt("wrong", Key))
                        mainForm().common.iniSave("TYPES", "1", "0")
                        mainForm().common.iniSave("HOSTS", "2", "localhost:1")
                        mainForm().common.iniSave("USERNAMES", "2", "apiuser")
                        mainForm().common.iniSave("PASSWORDS", "2", Crypto.Encrypt("apipass", Key))
                        mainForm().common.iniSave("TYPES", "2", "0")
                        mainForm().DataTab.SelectedTab = mainForm().tabSetup
                        mainForm().addBuilds.PerformClick()
                        For row = 0 To 2
                            ' A click on column 5 tests the host in that row and puts the outcome
                            ' into the row's cell 2.
                            raise(hostSetup().dgv_talreVoHosts, "OnCellClick", New DataGridViewCellEventArgs(5, row))
                        Next
                        Assert.Equal({True, False, False}, hostSetup().dgv_talreVoHosts.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CBool(r.Cells(2).Value)))
                    End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub RemovingAHostAsksFirstAndTheFirstHostCannotBeRemoved()
        Using talreVo As New TalrevoInstance()
            Dim gui = startedGui(talreVo.Host)
            gui.Run(Sub()
                        mainForm().Show()
                        mainForm().common.iniSave("HOSTS", "1", "second.example")
                        mainForm().common.iniSave("USERNAMES", "1", "apiuser")
                        mainForm().common.iniSave("PASSWORDS", "1", Crypto.Encrypt("apipass", Key))
                        mainForm().common.iniSave("TYPES", "1", "0")
                        mainForm().DataTab.SelectedTab = mainForm().tabSetup
                        mainForm().addBuilds.PerformClick()
                        ' With no answer registered for the confirmation, the first click on
                        ' column 6 leaves the row in place.
                        raise(hostSetup().dgv_talreVoHosts, "OnCellClick", New DataGridViewCellEventArgs(6, 1))
                        Assert.Equal(2, hostSetup().dgv_talreVoHosts.Rows.Count)

                        ' Answering Yes to the confirmation lets the second click remove host 1.
                        ' Both its address and its password are cleared from the settings.
                        gui.Answers("Delete talreVo Host") = Sub(f) f.DialogResult = DialogResult.Yes
                        raise(hostSetup().dgv_talreVoHosts, "OnCellClick", New DataGridViewCellEventArgs(6, 1))
                        Assert.Equal(1, hostSetup().dgv_talreVoHosts.Rows.Count)
                        Assert.Equal("", setting(gui, "HOSTS", "1"))
                        Assert.Equal("", setting(gui, "PASSWORDS", "1"))

                        ' Host 0 is refused with a message and stays in the settings.
                        raise(hostSetup().dgv_talreVoHosts, "OnCellClick", New DataGridViewCellEventArgs(6, 0))
                        Assert.Contains(gui.Seen, Function(title) title.EndsWith("Unable to Remove this Host."))
                        Assert.Equal(talreVo.Host, setting(gui, "HOSTS", "0"))
                    End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub SaveAndCtrlSWriteTheConnectionSettings()
        Using talreVo As New TalrevoInstance()
            Dim gui = startedGui(talreVo.Host)
            gui.Run(Sub()
                        mainForm().Show()
                        mainForm().DataTab.SelectedTab = mainForm().tabSetup
                        ' Both saves below write to the chosen company's section, "host_2".
                        Dim section = companyChosen()
                        mainForm().txt_myob_username.Text = "Clerk"
                        mainForm().txt_talrevo_password.Text = "newpass"
                        mainForm().btn_save_settings.PerformClick()
                        Assert.Contains("Saved: Settings saved.", gui.Seen)
                        Assert.Equal("Clerk", setting(gui, section, "MYOB_UN"))
                        ' The talreVo password is saved with the host's entries under index 0, not
                        ' in the company section.
                        Assert.Equal("newpass", Crypto.Decrypt(setting(gui, "PASSWORDS", "0"), Key))

                        mainForm().txt_location_of_data_file.Text = "other"
                        ' Ctrl+S saves through the form's OnKeyDown. The changed data file
                        ' location reaching the company section shows the shortcut saves like the
                        ' button.
                        raise(mainForm(), "OnKeyDown", New KeyEventArgs(Keys.Control Or Keys.S))
                        Assert.Equal("other", setting(gui, section, "MYOB_DATAFILE"))
                    End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub BrowsingFillsTheMyobFileAndProgramPaths()
        Dim folder = Path.Combine(Path.GetTempPath(), "browse_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        ' Empty files are created because an OpenFileDialog by default refuses a name whose file
        ' does not exist.
        File.WriteAllText(Path.Combine(folder, "company.myo"), "")
        File.WriteAllText(Path.Combine(folder, "myob.exe"), "")
        Dim gui = startedGui()
        gui.Run(Sub()
                    mainForm().Show()
                    mainForm().DataTab.SelectedTab = mainForm().tabSetup
                    ' The answers are keyed by each dialog's title. pick clears the dialog's kept
                    ' window Tag now, so the answer is applied when Button11 and Button12 show
                    ' their dialogs.
                    gui.Answers("Please locate your .myo") = pick(mainForm().OpenFileDialog2, Path.Combine(folder, "company.myo"))
                    gui.Answers("Please locate your MYOB Executable") = pick(mainForm().OpenFileDialog3, Path.Combine(folder, "myob.exe"))
                    mainForm().Button11.PerformClick()
                    mainForm().Button12.PerformClick()
                    Assert.Equal(Path.Combine(folder, "company.myo"), mainForm().txt_location_of_data_file.Text)
                    Assert.Equal(Path.Combine(folder, "myob.exe"), mainForm().txt_location_of_program_file.Text)
                End Sub)
    End Sub

    <Fact>
    Public Sub SyncOptionsAreSavedPerCompanyWithTheInventoryWarningAndThePaymentsFolder()
        Using talreVo As New TalrevoInstance()
            Dim gui = startedGui(talreVo.Host)
            gui.Run(Sub()
                        mainForm().Show()
                        mainForm().DataTab.SelectedTab = mainForm().tabSetup
                        Dim section = companyChosen()
                        ' The option is saved as soon as the box changes, with no Save click, and
                        ' it enables the matching view-data option.
                        mainForm().cb_jobs.Checked = True
                        Assert.Equal("True", setting(gui, section, "cb_jobs"))
                        Assert.True(mainForm().rb_vd_jobs.Enabled)
                        mainForm().tb_taxInc.Text = "GSX"
                        Assert.Equal("GSX", setting(gui, section, "tb_taxInc"))

                        ' The click is raised rather than Checked being set, because the inventory
                        ' warning comes from the click. With no answer for it, the box stays
                        ' unchecked.
                        raise(mainForm().cb_inventory, "OnClick", EventArgs.Empty)
                        Assert.Contains(gui.Seen, Function(title) title.StartsWith("Inventory Tracking"))
                        Assert.False(mainForm().cb_inventory.Checked)
                        gui.Answers("Inventory Tracking") = Gui.Ok
                        ' Once the warning is answered with Ok, the box is checked and tracking is
                        ' disabled.
                        raise(mainForm().cb_inventory, "OnClick", EventArgs.Empty)
                        Assert.True(mainForm().cb_inventory.Checked)
                        Assert.False(mainForm().cb_tracking.Enabled)

                        ' Both boxes are cleared first, so checking suppliers by itself is what
                        ' enables its view-data option.
                        mainForm().cb_suppliers.Checked = False
                        mainForm().cb_contractors.Checked = False
                        mainForm().cb_suppliers.Checked = True
                        Assert.True(mainForm().rb_vd_suppliers.Enabled)

                        ' The folder dialog is preset to the settings folder. With no answer for
                        ' its window yet, checking manual payments is undone and no PaymentDIR is
                        ' written.
                        mainForm().FolderBrowserDialog2.SelectedPath = gui.SettingsFolder
                        mainForm().cb_manualPayments.Checked = True
                        Assert.False(mainForm().cb_manualPayments.Checked)
                        Assert.Equal("", setting(gui, section, "PaymentDIR"))
                        ' The dialog shows the same window again, which the answering marks as done.
                        CType(GetType(CommonDialog).GetField("form", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(mainForm().FolderBrowserDialog2), Form).Tag = Nothing
                        ' Clicking the dialog's OK button accepts the preset path, which is then
                        ' saved as PaymentDIR and the box stays checked.
                        gui.Answers("Browse For Folder") = Sub(f) CType(GetType(FolderBrowserDialog).GetField("okButton", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(mainForm().FolderBrowserDialog2), Button).PerformClick()
                        mainForm().cb_manualPayments.Checked = True
                        Assert.Equal(gui.SettingsFolder, setting(gui, section, "PaymentDIR"))
                    End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub DefaultMyobSettingsAreEditedAndLoadedIntoSetup()
        Dim gui = startedGui()
        gui.Run(Sub()
                    mainForm().Show()
                    mainForm().DataTab.SelectedTab = mainForm().tabSetup
                    mainForm().btn_edit_def_myob_settings.PerformClick()
                    Dim edit = MYOBenterprise.My.MyProject.Forms.editMYOBSettings
                    Assert.Equal("Administrator", edit.txt_myob_username.Text)
                    edit.txt_myob_username.Text = "Clerk"
                    edit.txt_myob_password.Text = "clerkpass"
                    edit.txt_location_of_data_file.Text = "clerkfile"
                    edit.btn_save.PerformClick()
                    Assert.Equal("Clerk", setting(gui, "MYOB", "MYOB_UN"))

                    mainForm().btn_load_def_myob_settings.PerformClick()
                    Assert.Equal({"Clerk", "clerkpass", "clerkfile"}, {mainForm().txt_myob_username.Text, mainForm().txt_myob_password.Text, mainForm().txt_location_of_data_file.Text})
                End Sub)
    End Sub

    <Fact>
    Public Sub ProxySettingsAreShownSavedAndUsedAfterARestart()
        ' Port 0 lets the system pick a free port, which is then typed into the proxy settings.
        Dim proxy As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        proxy.Start()
        Dim port = CType(proxy.LocalEndpoint, Net.IPEndPoint).Port.ToString()
        ' The background task accepts one connection, stops listening and returns the first line
        ' it receives. That line is the request the program sent through the proxy.
        Dim firstRequestLine = Threading.Tasks.Task.Run(Function()
                                                             Using client = proxy.AcceptTcpClient(), reader As New StreamReader(client.GetStream())
                                                                 proxy.Stop()
                                                                 Return reader.ReadLine()
                                                             End Using
                                                         End Function)
        Dim gui = startedGui()
        gui.Run(Sub()
                    mainForm().Show()
                    ' Like the other shortcuts, this key combination is raised through the form's
                    ' OnKeyDown before the advanced tab is used.
                    raise(mainForm(), "OnKeyDown", New KeyEventArgs(Keys.Control Or Keys.Alt Or Keys.Shift Or Keys.D))
                    mainForm().DataTab.SelectedTab = mainForm().tabAdvanced
                    mainForm().cb_proxy.Checked = True
                    Assert.True(mainForm().txt_proxy.Visible)
                    mainForm().txt_proxy.Text = "127.0.0.1"
                    mainForm().txt_proxyport.Text = port
                    mainForm().txt_proxyUN.Text = "proxyuser"
                    mainForm().txt_proxyPass.Text = "proxypass"
                    ' Each proxy field is saved as it changes, and ON is written in lower case.
                    ' The password is kept encrypted with the same key as the host passwords.
                    Assert.Equal({"true", "127.0.0.1", port}, {setting(gui, "PROXY", "ON"), setting(gui, "PROXY", "SERVER"), setting(gui, "PROXY", "PORT")})
                    Assert.Equal("proxypass", Crypto.Decrypt(setting(gui, "PROXY", "PASS"), Key))
                    ' Closing ends this run, so the next run starts the program afresh and must
                    ' load the proxy settings from the file.
                    mainForm().Close()
                End Sub)
        gui.Run(Sub()
                    mainForm().Show()
                    Assert.True(mainForm().cb_proxy.Checked)
                    Assert.Equal({"127.0.0.1", port, "proxyuser", "proxypass"}, {mainForm().txt_proxy.Text, mainForm().txt_proxyport.Text, mainForm().txt_proxyUN.Text, mainForm().txt_proxyPass.Text})
                    mainForm().cb_proxy.Checked = False
                    Assert.False(mainForm().txt_proxy.Visible)
                    ' Turning the proxy off hides its fields and saves ON as "false".
                    Assert.Equal("false", setting(gui, "PROXY", "ON"))
                End Sub)
        ' The wait allows 10 seconds. The first line being a CONNECT to port 443 shows that the
        ' program's HTTPS traffic went through the listener set as its proxy.
        Assert.True(firstRequestLine.Wait(TimeSpan.FromSeconds(10)))
        Assert.StartsWith("CONNECT www.valvitra.com.au:443", firstRequestLine.Result)
    End Sub

    <Fact>
    Public Sub ForcedOdbcDriverIsSavedUsedAndRestoredAndRoamingSettingsHold()
        Dim gui = startedGui()
        gui.Run(Sub()
                    mainForm().Show()
                    raise(mainForm(), "OnKeyDown", New KeyEventArgs(Keys.Control Or Keys.Alt Or Keys.Shift Or Keys.D))
                    mainForm().DataTab.SelectedTab = mainForm().tabAdvanced
                    mainForm().sb_forceODBCVersion.SelectedItem = "MYONZ0901"
                    mainForm().cb_forceODBCVersion.Checked = True
                    Assert.Equal({"MYONZ0901", "True"}, {setting(gui, "VERSION", "ODBCForce"), setting(gui, "VERSION", "UseODBCForce")})
                    ' The connection string built for the data file names the forced driver, and
                    ' globalCountry follows that driver.
                    Assert.StartsWith("Driver={MYONZ0901}", mainForm().myobCS(""))
                    Assert.Equal("NZ", mainForm().globalCountry)
                    mainForm().Close()
                End Sub)
        ' The current value is kept so the Finally block can restore it for other tests.
        Dim config = Environment.GetEnvironmentVariable("XDG_CONFIG_HOME")
        ' Under Mono, ApplicationData follows XDG_CONFIG_HOME, so roaming settings go to a
        ' "roaming" folder beside the test's settings folder.
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Path.Combine(Path.GetDirectoryName(gui.SettingsFolder), "roaming"))
        Try
            gui.Run(Sub()
                        mainForm().Show()
                        Assert.True(mainForm().cb_forceODBCVersion.Checked)
                        Assert.Equal("MYONZ0901", mainForm().sb_forceODBCVersion.SelectedItem)
                        mainForm().cb_roaming.Checked = True
                        Assert.Equal("True", setting(gui, "VERSION", "UseRoamingSettings"))
                        ' With roaming on, settingsPath is the ApplicationData folder joined with
                        ' "\talreVo".
                        Assert.Equal(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\talreVo", mainForm().settingsPath)
                        ' The forced driver is turned off while roaming is on, and the next run
                        ' finds it off.
                        mainForm().cb_forceODBCVersion.Checked = False
                        mainForm().Close()
                    End Sub)
            gui.Run(Sub()
                        mainForm().Show()
                        Assert.True(mainForm().cb_roaming.Checked)
                        Assert.False(mainForm().cb_forceODBCVersion.Checked)
                        ' Turning roaming off makes the next run read the local settings folder
                        ' again.
                        mainForm().cb_roaming.Checked = False
                        mainForm().Close()
                    End Sub)
            gui.Run(Sub()
                        mainForm().Show()
                        Assert.False(mainForm().cb_roaming.Checked)
                        ' The program joins its path with "\", but SettingsFolder uses "/", so the
                        ' separators are replaced before comparing.
                        Assert.Equal(gui.SettingsFolder, mainForm().settingsPath.Replace("\", "/"))
                        Assert.False(mainForm().cb_forceODBCVersion.Checked)
                    End Sub)
        Finally
            Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", config)
        End Try
    End Sub

    <Fact>
    Public Sub ViewDataColumnPositionsAreSavedAndAClashMovesTheOtherColumn()
        Dim gui = startedGui()
        gui.Run(Sub()
                    mainForm().Show()
                    mainForm().DataTab.SelectedTab = mainForm().tabSetup
                    mainForm().btn_viewDataOptions.PerformClick()
                    Dim options = MYOBenterprise.My.MyProject.Forms.viewDataTabOptions
                    ' Each number is a column position in the view-data tab, and the client name
                    ' column starts at position 1.
                    Assert.Equal(1D, options.nud_invoice_clientName.Value)
                    options.nud_invoice_totalInc.Value = 1
                    ' The clash check and the save run on the mouse-up, not on the value change.
                    ' Putting the total at position 1 moves the client name, which held 1, to 2,
                    ' and both positions are saved.
                    raise(options.nud_invoice_totalInc, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
                    Assert.Equal(2D, options.nud_invoice_clientName.Value)
                    Assert.Equal({"1", "2"}, {setting(gui, "NUD", "nud_invoice_totalInc"), setting(gui, "NUD", "nud_invoice_clientName")})
                    ' The supplier invoice total keeps its position 4 because the clash check
                    ' looked only at the invoice columns.
                    Assert.Equal(4D, options.nud_supinvoice_totalInc.Value)
                    ' Toggling whichever state the box has makes the check valid whatever value
                    ' the settings started with.
                    options.cb_invoice_gst.Checked = Not options.cb_invoice_gst.Checked
                    Assert.Equal(options.cb_invoice_gst.Checked.ToString(), setting(gui, "NUD", "cb_invoice_gst"))
                    options.Button1.PerformClick()
                    Assert.False(options.Visible)
                End Sub)
    End Sub

    <Fact>
    Public Sub HelpButtonsHandTheHelpPagesToTheSystem()
        ' Mono here starts no program for a web address (not even an xdg-open on the PATH), so Process.Start refuses it.
        Dim gui = startedGui()
        gui.Run(Sub()
                    mainForm().Show()
                    ' Matching the handler's name in the stack trace shows the exception came from
                    ' that button's own help handler.
                    Assert.Contains("Main_Help_Click", Assert.Throws(Of System.ComponentModel.Win32Exception)(Sub() mainForm().btn_main_help.PerformClick()).StackTrace)
                    mainForm().DataTab.SelectedTab = mainForm().tabSetup
                    ' Button3 on the setup tab is checked the same way, by the handler name in the
                    ' exception's stack trace.
                    Assert.Contains("Button3_Click", Assert.Throws(Of System.ComponentModel.Win32Exception)(Sub() mainForm().Button3.PerformClick()).StackTrace)
                End Sub)
    End Sub

End Class
