Imports System.Windows.Forms
Imports MYOBenterprise

<Collection("gui")>
Public Class ProgramStartTests

    ''' <summary>
    ''' The saved talreVo password must decrypt with this key, and the legacy registry password is
    ''' encrypted with it, so both tests depend on the program using the same key.
    ''' </summary>
    Private Const Key As String = "YOUR_ENCRYPTION_KEY"

    Private Shared Function settingsFile(gui As Gui) As String
        ' The file is read fresh on every call, so it reflects whatever the last Run wrote.
        Return File.ReadAllText(Path.Combine(gui.SettingsFolder, "myobSettings.ini"))
    End Function

    <Fact>
    Public Sub MainFormIsCreatedWithItsFiveTabsAndTheirControlsPlaced()
        ' A new Gui starts with no settings of its own, unlike SetupTests.startedGui, so the
        ' first-start wizard runs (see the next test).
        Dim gui As New Gui()
        gui.Run(Sub()
                    ' The form is only constructed, not shown, so this checks the tab and control
                    ' layout without running any start-up logic.
                    Dim form As New AccountingLinkMain()
                    Assert.Equal(5, form.DataTab.TabPages.Count)
                    Assert.All(form.DataTab.TabPages.Cast(Of TabPage)(), Sub(page) Assert.NotEqual("", page.Text))
                    Assert.Same(form.tabViewData, form.dgv_view_data.Parent)
                    Assert.Same(form.tabHistory, form.txt_history.Parent)
                    Assert.Same(form.tabSetup, form.panel_import.Parent)
                    Assert.Same(form.ContextMenuStrip1, form.dgv_view_data.ContextMenuStrip)
                    Assert.Equal(6, form.cb_history_filter.Items.Count)
                End Sub)
    End Sub

    <Fact>
    Public Sub FirstStartCreatesTheSettingsAndSavesTheWizardsAnswers()
        Dim gui As New Gui()
        Dim passwordMasked As Boolean
        gui.Answers("Select talreVo Edition") = Gui.Ok
        gui.Answers("Enter the hostname") = Gui.Type("https://localhost/staff/")
        gui.Answers("Please enter your talreVo username") = Gui.Type("apiuser")
        gui.Answers("Please enter your talreVo password") = Sub(f)
                                                                 ' Masking is checked before typing, on the same
                                                                 ' dialog that Gui.Type then answers.
                                                                 passwordMasked = f.Controls.OfType(Of TextBox)().First().PasswordChar = "*"c
                                                                 Gui.Type("apipass")(f)
                                                             End Sub
        gui.Answers("Please enter your MYOB username") = Gui.Type("Administrator")
        gui.Answers("Please enter your MYOB password") = Gui.Type("myobpass")
        gui.Run(Sub()
                    mainForm().Show()
                    Assert.Equal("localhost", mainForm().txt_talrevo_server.Text)
                    ' On first start, the Advanced tab is left out of the tabs.
                    Assert.False(mainForm().DataTab.TabPages.Contains(mainForm().tabAdvanced))
                End Sub)

        Dim ini = settingsFile(gui)
        For Each section In {"[PROXY]", "[VERSION]", "[MYOB]", "[LOGIN]", "[LINK]", "[NUD]", "[DEBUG]"}
            Assert.Contains(section, ini)
        Next
        Assert.Contains("RUNONCE = false", ini)
        ' The \s+ allows any spaces or line breaks between the section header and its first entry,
        ' which has index 0.
        Assert.Matches("\[HOSTS\]\s+0 = localhost", ini)
        Assert.Matches("\[USERNAMES\]\s+0 = apiuser", ini)
        Assert.Contains("MYOB_UN = Administrator", ini)
        ' The password is stored encrypted. The first token after "0 = " in [PASSWORDS] is taken
        ' and must decrypt to the typed password.
        Assert.Equal("apipass", Crypto.Decrypt(Text.RegularExpressions.Regex.Match(ini, "\[PASSWORDS\]\s+0 = (\S+)").Groups(1).Value, Key))
        Assert.True(passwordMasked)
    End Sub

    <Fact>
    Public Sub ClosingSavesTheSettingsAndTheNextStartReadsThemBack()
        Dim gui As New Gui()
        gui.Answers("Enter the hostname") = Gui.Type("localhost")
        gui.Answers("Please enter your talreVo username") = Gui.Type("apiuser")
        gui.Answers("Please enter your talreVo password") = Gui.Type("apipass")
        gui.Answers("Please enter your MYOB password") = Gui.Type("myobpass")
        gui.Run(Sub()
                    mainForm().Show()
                    mainForm().txt_myob_username.Text = "ChangedAdmin"
                    ' Closing the form is what writes the changed MYOB user name to the settings
                    ' file.
                    mainForm().Close()
                End Sub)
        Assert.Contains("MYOB_UN = ChangedAdmin", settingsFile(gui))

        ' Seen is cleared so the check after the second Run covers only that run.
        gui.Seen.Clear()
        gui.Run(Sub()
                    mainForm().Show()
                    Assert.Equal("localhost", mainForm().txt_talrevo_server.Text)
                    Assert.Equal("apiuser", mainForm().txt_talrevo_username.Text)
                    Assert.Equal("apipass", mainForm().txt_talrevo_password.Text)
                    Assert.Equal("ChangedAdmin", mainForm().txt_myob_username.Text)
                    Assert.Equal("myobpass", mainForm().txt_myob_password.Text)
                End Sub)
        ' Settings saved by the first run keep the second start from showing the edition wizard.
        Assert.DoesNotContain(gui.Seen, Function(title) title.StartsWith("Select talreVo Edition"))
    End Sub

    <Fact>
    Public Sub LegacySettingsFileIsMigrated()
        Dim gui = SetupTests.startedGui()
        gui.Run(Sub() mainForm().Show())
        ' The program folder comes from the program's own get_path, so the legacy file is placed
        ' where the program looks for it at the next start.
        Dim programFolder As String = New Common().get_path()
        Directory.CreateDirectory(programFolder)
        Dim legacy = programFolder & "/burgercranker.ini"
        ' Jobs "on", Contractors "on" and Invoices "off" should give True, True, False in the
        ' checks below.
        File.WriteAllLines(legacy, {"talreVo_Version=Enterprise", "UserId=legacyuser", "Password=legacypass", "Host=localhost", "myob_username=LegacyAdmin", "Clients=on", "Inventory=yes", "Jobs=on", "Contractors=on", "Invoices=off"})
        gui.Run(Sub()
                    mainForm().Show()
                    Assert.Equal({True, True, False}, {mainForm().cb_jobs.Checked, mainForm().cb_contractors.Checked, mainForm().cb_invoices.Checked})
                End Sub)

        Dim ini = settingsFile(gui)
        Assert.Matches("\[USERNAMES\]\s+0 = legacyuser", ini)
        Assert.Contains("MYOB_UN = LegacyAdmin", ini)
        ' After migration the legacy file is renamed to .old rather than deleted.
        Assert.False(File.Exists(legacy))
        Assert.True(File.Exists(programFolder & "/burgercranker.old"))
    End Sub

    <Fact>
    Public Sub AcceptedUpdateReplacesTheProgramAndAFailedDownloadPutsItBack()
        Dim gui = SetupTests.startedGui()
        gui.Run(Sub() mainForm().Show())
        Dim programFolder As String = New Common().get_path()
        Directory.CreateDirectory(programFolder)
        Dim program = programFolder & "/MYOBenterprise.exe"
        ' The update is expected to install exactly this program build, which the byte comparison
        ' below checks.
        Dim served = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "MYOBenterprise", "src", "bin", "Debug", "net48", "MYOBenterprise.exe")
        Try
            ' The marker text makes it visible whether the installed program was restored or
            ' replaced.
            File.WriteAllText(program, "installed")
            ' A release that the update server does not hold fails to download after the program was renamed.
            gui.Answers("A new update is Available") = Sub(f)
                                                           ' Setting the revision inside the answer, before Yes
                                                           ' is returned, changes which release the update then
                                                           ' tries to fetch.
                                                           mainForm().SmallRevision_toupgrade = "8"
                                                           f.DialogResult = DialogResult.Yes
                                                       End Sub
            gui.Run(Sub() mainForm().Show())
            ' After the failed download, the renamed program is back under its own name with its
            ' old content.
            Assert.Equal("installed", File.ReadAllText(program))

            gui.Answers("A new update is Available") = Sub(f) f.DialogResult = DialogResult.Yes
            gui.Answers("Update Successful") = Gui.Ok
            gui.Run(Sub() mainForm().Show())
            Assert.Equal(File.ReadAllBytes(served), File.ReadAllBytes(program))
            ' A successful update keeps the previous program as MYOBenterprise.old.
            Assert.Equal("installed", File.ReadAllText(programFolder & "/MYOBenterprise.old"))
        Finally
            ' File.Delete does not throw for a missing file, so the cleanup works whichever branch
            ' the test reached.
            File.Delete(program)
            File.Delete(programFolder & "/MYOBenterprise.old")
        End Try
    End Sub

    <Fact>
    Public Sub LegacyRegistrySettingsAreMigrated()
        Dim gui = SetupTests.startedGui()
        ' The legacy key is created under the current user before the program starts, so the start
        ' finds and migrates it.
        Using legacy = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\talreVo_MYOB_AL")
            legacy.SetValue("talreVo_Version", "0")
            legacy.SetValue("E_User_Id", "reguser")
            legacy.SetValue("E_Pass", Crypto.Encrypt("regpass", Key))
            legacy.SetValue("E_Host_IP", "localhost")
            ' "off" and "on" should become the unchecked and checked states asserted below.
            legacy.SetValue("cb_skipblanks", "off")
            legacy.SetValue("cb_flagondup", "on")
        End Using
        Try
            gui.Run(Sub()
                        mainForm().Show()
                        Assert.Equal({"reguser", "regpass"}, {mainForm().txt_talrevo_username.Text, mainForm().txt_talrevo_password.Text})
                        Assert.Equal({False, True}, {mainForm().cb_skipblanks.Checked, mainForm().cb_flagondup.Checked})
                    End Sub)
            ' Migration removes the legacy key once it has been read.
            Assert.Null(Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\talreVo_MYOB_AL"))
        Finally
            ' DeleteSubKeyTree with throwOnMissingSubKey set to False cleans up whether or not the
            ' migration already removed the key.
            Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree("Software\talreVo_MYOB_AL", False)
        End Try
    End Sub

End Class
