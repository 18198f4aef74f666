Imports System.Windows.Forms
Imports MYOBenterprise

''' <summary>Logging, the History tab, printing, test and debug modes, keyboard shortcuts and closing (issue 11).</summary>
<Collection("gui")>
Public Class HistoryTests

    ''' <summary>The program's log file of today in the run's settings folder.</summary>
    Friend Shared Function todaysLog(gui As Gui) As String
        ' Builds the path the program's daily log is expected at: a Logs subfolder of the run's
        ' settings folder and a file named by today's date in year-month-day form with a .log
        ' extension, so a test can find it without knowing the start time.
        Return Path.Combine(gui.SettingsFolder, "Logs", Now.ToString("yyyy-MM-dd") & ".log")
    End Function

    ''' <summary>Answers the file dialog by typing the file name and pressing Open.</summary>
    Private Shared Function chooseFile(fileName As String) As Action(Of Form)
        ' The returned handler is stored in gui.Answers under the dialog's title and gets the
        ' dialog form when it shows; it takes the first combo box whose text is empty as the
        ' file-name field, so it relies on that box being empty when the dialog opens.
        Return Sub(f)
                   f.Controls.OfType(Of ComboBox)().First(Function(c) c.Text = "").Text = fileName
                   ' Clicking Open, rather than setting DialogResult, lets the dialog hand the
                   ' typed name back to the program as its chosen file, as a user's click would.
                   f.Controls.OfType(Of Button)().First(Function(b) b.Text = "Open").PerformClick()
                   f.Tag = Nothing ' Mono shows the same dialog window again next time: let it be answered again
               End Sub
    End Function

    ''' <summary>
    ''' A line written through writeLogToTalreVo must land at the end of the History box and in
    ''' today's log file, while write_debug must go only to debug.txt in the settings folder.
    ''' </summary>
    <Fact>
    Public Sub LogLinesGoToTheLogsFolderAndDebugLinesToTheSettingsFolder()
        Dim gui = SetupTests.startedGui()
        gui.Run(Sub()
                    mainForm().Show()
                    ' The last argument is the result code; the assertions show that code 1 is
                    ' written with the tag "[tran_success]" and the record in brackets as "(R1)".
                    mainForm().common.writeLogToTalreVo("R1", "Event", "a logged line", 1)
                    mainForm().common.write_debug("a debug line")
                    Assert.EndsWith(":: [tran_success]  :: Event ::  (R1) :: a logged line" & vbNewLine, mainForm().txt_history.Text)
                End Sub)
        ' The log is read after Run returns, when the form's work is over; it must also hold the
        ' startup line "Checking for Version 11", so startup logging goes to the same daily file.
        Dim log = File.ReadAllText(todaysLog(gui))
        Assert.Contains("Checking for Version 11", log)
        Assert.Contains(":: [tran_success]  :: Event ::  (R1) :: a logged line", log)
        ' debug.txt is compared in full, so nothing else may be written to it in this run; the
        ' debug line ends in Environment.NewLine while History box lines end in vbNewLine.
        Assert.Equal("a debug line" & Environment.NewLine, File.ReadAllText(Path.Combine(gui.SettingsFolder, "debug.txt")))
    End Sub

    ''' <summary>
    ''' Today's log button must load today's file exactly and set the date label; the past log
    ''' button opens a file dialog, loads the chosen file and labels it with that file's date;
    ''' cancelling the dialog leaves the box empty.
    ''' </summary>
    <Fact>
    Public Sub HistoryTabOpensTodaysLogAndAPastLog()
        Dim gui = SetupTests.startedGui()
        Dim pastLog = Path.Combine(gui.SettingsFolder, "Logs", "2020-01-02.log")
        gui.Answers("Locate Log File to Open") = chooseFile(pastLog)
        gui.Run(Sub()
                    mainForm().Show()
                    File.WriteAllText(pastLog, "01/02/2020 10:00:00 :: [app_info]  :: Event :: an old line" & vbNewLine)
                    mainForm().DataTab.SelectedTab = mainForm().tabHistory
                    ' Clearing first makes the equality below prove the button replaced the box's
                    ' text with the file's contents instead of appending to what was there.
                    mainForm().txt_history.Clear()
                    mainForm().btn_todaysLogs.PerformClick()
                    Assert.Equal(File.ReadAllText(todaysLog(gui)), mainForm().txt_history.Text)
                    Assert.Equal(FormatDateTime(Today, DateFormat.ShortDate), mainForm().lbl_logDate.Text)

                    mainForm().btn_pastLogs.PerformClick()
                    Assert.Equal("01/02/2020 10:00:00 :: [app_info]  :: Event :: an old line" & vbNewLine, mainForm().txt_history.Text)
                    ' Both sides use the culture's short date pattern, so the check holds in any
                    ' locale; the label's date must come from the past log, not from today.
                    Assert.Equal(FormatDateTime(#1/2/2020#, DateFormat.ShortDate), mainForm().lbl_logDate.Text)

                    ' Replacing the answer under the same title makes the next press cancel; the
                    ' program must then empty the box rather than keep the log that was shown.
                    gui.Answers("Locate Log File to Open") = Sub(f) f.DialogResult = DialogResult.Cancel
                    mainForm().btn_pastLogs.PerformClick()
                    Assert.Equal("", mainForm().txt_history.Text)
                End Sub)
    End Sub

    <Fact>
    Public Sub HistoryFiltersByTypeAndByTextAndClears()
        Dim gui = SetupTests.startedGui()
        gui.Run(Sub()
                    mainForm().Show()
                    mainForm().DataTab.SelectedTab = mainForm().tabHistory
                    mainForm().txt_history.Clear()
                    ' Writes eleven lines with result codes 0 to 10, each naming its record after
                    ' its code, so the filtered text shows which codes each filter type takes:
                    ' codes 1, 4 and 6 land under transaction success, and code 10 under none of
                    ' the five type filters.
                    For result = 0 To 10
                        mainForm().common.writeLogToTalreVo("R" & result, "Event", "line " & result, result)
                    Next
                    ' Pulls every "(Rn)" record name from the filtered box in order and joins them
                    ' with commas, so an empty box gives "".
                    Dim shown = Function() String.Join(",", Text.RegularExpressions.Regex.Matches(mainForm().txt_filtered.Text, "\((R\d+)\)").Cast(Of Text.RegularExpressions.Match)().Select(Function(m) m.Groups(1).Value))
                    ' all, transaction success, transaction failed, validation warning, app error, app info
                    Dim expected = {"", "R1,R4,R6", "R3,R5,R7", "R2", "R0,R8", "R9"}
                    ' Each assignment differs from the one before it, so the selection change runs
                    ' for each type; index 0 is left for last because it switches back to the full
                    ' history.
                    For index = 5 To 1 Step -1
                        mainForm().cb_history_filter.SelectedIndex = index
                        Assert.Equal(expected(index), shown())
                        Assert.True(mainForm().txt_filtered.Visible)
                    Next
                    ' Index 0, all lines, hides the filtered box and shows the full history box
                    ' again, which is why its expected entry is empty and never read.
                    mainForm().cb_history_filter.SelectedIndex = 0
                    Assert.True(mainForm().txt_history.Visible)
                    Assert.False(mainForm().txt_filtered.Visible)

                    mainForm().TextBox1.Text = "line 1"
                    mainForm().btn_filter.PerformClick()
                    Assert.Equal("R1,R10", shown())
                    Assert.True(mainForm().txt_filtered.Visible)
                    ' Button5 ends the text filter: the full history box is shown again and the
                    ' filtered box is emptied.
                    mainForm().Button5.PerformClick()
                    Assert.True(mainForm().txt_history.Visible)
                    Assert.Equal("", mainForm().txt_filtered.Text)
                End Sub)
    End Sub

    <Fact>
    Public Sub PrintingGivesAPdfAndThePreviewShowsTheLog()
        Dim pdfFolder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF")
        ' Counts the PDFs already there, or 0 when the folder does not exist yet, so the wait
        ' below detects a new file even when older ones are present.
        Dim before = If(Directory.Exists(pdfFolder), Directory.GetFiles(pdfFolder, "*.pdf").Length, 0)
        Dim pagesPrinted As Integer
        Dim gui = SetupTests.startedGui()
        gui.Answers("Print") = Gui.Ok
        gui.Run(Sub()
                    mainForm().Show()
                    ' The handler is added after start and counts pages of both the print and the
                    ' preview, since both render through PrintDocument1.
                    AddHandler mainForm().PrintDocument1.PrintPage, Sub() pagesPrinted += 1
                    mainForm().DataTab.SelectedTab = mainForm().tabHistory
                    mainForm().btn_printLogs.PerformClick()
                    ' Exactly one page: the short history of a fresh run fits on one printed page.
                    Assert.Equal(1, pagesPrinted)

                    ' The preview window has an empty title, so it is answered under "". The
                    ' handler waits until the preview has rendered a page before cancelling, so
                    ' closing cannot cut the rendering short.
                    gui.Answers("") = Sub(f)
                                          Gui.WaitFor(Function() pagesPrinted > 1)
                                          f.DialogResult = DialogResult.Cancel
                                      End Sub
                    mainForm().btn_printPreview.PerformClick()
                    Assert.True(pagesPrinted > 1)
                    Assert.Contains(gui.Seen, Function(title) title = "")
                End Sub)
        ' Polls until the count of PDFs rises above the earlier count instead of checking once.
        Gui.WaitFor(Function() Directory.Exists(pdfFolder) AndAlso Directory.GetFiles(pdfFolder, "*.pdf").Length > before)
        ' Every dialog title shown is recorded in Seen, so any print error message box would show
        ' up here.
        Assert.DoesNotContain(gui.Seen, Function(title) title.StartsWith("Print Error"))
    End Sub

    <Fact>
    Public Sub CtrlAltTTogglesTestMode()
        Dim gui = SetupTests.startedGui()
        gui.Run(Sub()
                    mainForm().Show()
                    Dim title = mainForm().Text
                    ' The Setup tab is selected because Control.Visible is false for any control
                    ' on a tab page that is not showing, which would fail the visibility checks
                    ' below.
                    mainForm().DataTab.SelectedTab = mainForm().tabSetup
                    press(Keys.Control Or Keys.Alt Or Keys.T)
                    Assert.Equal(title & " - TEST MODE", mainForm().Text)
                    Assert.True(mainForm().cb_testmode.Checked)
                    Assert.True(mainForm().cb_testmode.Visible)
                    Assert.True(mainForm().btn_matchIDs_wizard.Visible)
                    Assert.True(mainForm().cb_skipRecordsCheck.Visible)
                    ' The second press must undo all of it: the title gets its old text back and
                    ' the test mode box is unchecked.
                    press(Keys.Control Or Keys.Alt Or Keys.T)
                    Assert.Equal(title, mainForm().Text)
                    Assert.False(mainForm().cb_testmode.Checked)
                    Assert.False(mainForm().btn_matchIDs_wizard.Visible)
                End Sub)
    End Sub

    <Fact>
    Public Sub CtrlAltShiftDTogglesDebugModeAndSavesIt()
        Dim gui = SetupTests.startedGui()
        ' Rereads the settings file at each call, so each assertion sees the file as saved at that
        ' moment.
        Dim settings = Function() File.ReadAllText(Path.Combine(gui.SettingsFolder, "myobSettings.ini"))
        gui.Run(Sub()
                    mainForm().Show()
                    Dim title = mainForm().Text
                    press(Keys.Control Or Keys.Alt Or Keys.Shift Or Keys.D)
                    ' Turning debug on inserts the Advanced tab as the fifth page, at index 4.
                    Assert.Same(mainForm().tabAdvanced, mainForm().DataTab.TabPages(4))
                    Assert.Equal(title & " - DEBUG MODE", mainForm().Text)
                    Assert.Equal(Drawing.Color.PapayaWhip, mainForm().tabHistory.BackColor)
                    Assert.True(mainForm().debug)
                    ' Checked while the form is still open, so the toggle writes the setting at
                    ' once rather than only on closing.
                    Assert.Matches("\[DEBUG\]\s+ON = 1", settings())
                    press(Keys.Control Or Keys.Alt Or Keys.Shift Or Keys.D)
                    ' On the second press the Advanced tab is removed from the page collection,
                    ' not only hidden.
                    Assert.False(mainForm().DataTab.TabPages.Contains(mainForm().tabAdvanced))
                    Assert.Equal(title, mainForm().Text)
                    Assert.False(mainForm().debug)
                    Assert.Matches("\[DEBUG\]\s+ON = 0", settings())
                End Sub)
    End Sub

    <Fact>
    Public Sub CtrlKOnTheSetupTabShowsTheShortcutsOfEachTab()
        Dim gui = SetupTests.startedGui()
        gui.Run(Sub()
                    mainForm().Show()
                    mainForm().DataTab.SelectedTab = mainForm().tabSetup
                    press(Keys.Control Or Keys.K)
                    Dim shortcuts = MYOBenterprise.My.MyProject.Forms.keyBoardShortCuts
                    Assert.True(shortcuts.Visible)
                    ' Joins the key column (cell 0) of every row whose screen column (cell 1)
                    ' equals the given screen, in grid order, so each expected string also checks
                    ' the order of the rows.
                    Dim keysOf = Function(screen As String) String.Join(",", shortcuts.dgv_shortcuts.Rows.Cast(Of DataGridViewRow)().Where(Function(r) CStr(r.Cells(1).Value) = screen).Select(Function(r) CStr(r.Cells(0).Value)))
                    Assert.Equal("Ctrl F,Ctrl L,Ctrl S,Ctrl C", keysOf("Main :: Main Tab"))
                    Assert.Equal("Ctrl P,Ctrl Alt P,Ctrl T,Ctrl O", keysOf("Main :: History Tab"))
                    Assert.Equal("Ctrl C,Ctrl A,Ctrl S", keysOf("Main :: View Data Tab"))
                    ' Ctrl S and Ctrl T appear on several tabs, so a shortcut's action depends on
                    ' the selected tab, as the next test checks.
                    Assert.Equal("Ctrl S,Ctrl T,Ctrl K", keysOf("Main :: Setup Tab"))
                    shortcuts.btn_closeShortcut.PerformClick()
                    Assert.False(shortcuts.Visible)
                End Sub)
    End Sub

    <Fact>
    Public Sub ShortcutsActOnlyOnTheirOwnTab()
        Dim gui = SetupTests.startedGui()
        gui.Run(Sub()
                    mainForm().Show()
                    Dim tabs = {mainForm().tabMain, mainForm().tabViewData, mainForm().tabHistory, mainForm().tabSetup}
                    ' Each pass selects one tab and presses three shortcuts, each of which must
                    ' act only on its own tab: Ctrl+O opens the log dialog only on History, Ctrl+K
                    ' shows the shortcuts only on Setup, Ctrl+C sets stopme only on Main.
                    For Each page In tabs
                        mainForm().DataTab.SelectedTab = page
                        ' Clearing Seen makes the check count only a dialog opened by this pass's
                        ' Ctrl+O.
                        gui.Seen.Clear()
                        press(Keys.Control Or Keys.O)
                        Assert.Equal(page Is mainForm().tabHistory, gui.Seen.Contains("Locate Log File to Open"))
                        press(Keys.Control Or Keys.K)
                        Assert.Equal(page Is mainForm().tabSetup, MYOBenterprise.My.MyProject.Forms.keyBoardShortCuts.Visible)
                        ' Closing the shortcuts window each pass lets the next pass's Visible
                        ' check start from a closed window.
                        MYOBenterprise.My.MyProject.Forms.keyBoardShortCuts.Close()
                        ' Resetting stopme means a true value can only come from this pass's
                        ' Ctrl+C.
                        mainForm().stopme = False
                        press(Keys.Control Or Keys.C)
                        Assert.Equal(page Is mainForm().tabMain, mainForm().stopme)
                    Next
                End Sub)
    End Sub

    <Theory>
    <InlineData("btn_exit")>
    <InlineData("btn_setup_exit")>
    <InlineData("Alt+F4")>
    Public Sub EveryWayOfClosingSavesTheSettings(way As String)
        Dim gui = SetupTests.startedGui()
        gui.Run(Sub()
                    mainForm().Show()
                    ' A user name unique to each way of closing lets the settings check after Run
                    ' prove that this close, and not an earlier run, saved the file.
                    mainForm().txt_myob_username.Text = "Closed " & way
                    Select Case way
                        Case "btn_exit"
                            mainForm().btn_exit.PerformClick()
                        Case "btn_setup_exit"
                            mainForm().DataTab.SelectedTab = mainForm().tabSetup
                            mainForm().btn_setup_exit.PerformClick()
                        Case Else
                            mainForm().DataTab.SelectedTab = mainForm().tabHistory
                            ' Alt+F4 is pressed with the History tab selected, so closing works
                            ' from a tab that has no exit button of its own.
                            press(Keys.Alt Or Keys.F4)
                    End Select
                    Assert.False(mainForm().Visible)
                End Sub)
        ' The file is read only after Run returns, once closing has finished writing it.
        Assert.Contains("MYOB_UN = Closed " & way, File.ReadAllText(Path.Combine(gui.SettingsFolder, "myobSettings.ini")))
    End Sub

End Class
