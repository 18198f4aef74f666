Imports System.IO.Ports
Imports IniParser
Imports Microsoft.Win32
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Partial Public Class AccountingLinkMain
    Inherits Form

    ''' <summary>
    ''' Returns the connection string for the accounting ODBC driver as an Object holding a String.
    ''' The driver is chosen once, by registry scan or default. The string then depends on the
    ''' driver name, matchID, cb_enable_verbose and whether myob_password is empty. The call sets
    ''' myob_datafile, myob_exe and newGenODBC. On a scan it also sets odbc_version and
    ''' globalCountry, and it may show a message box. An empty string means no connection string was
    ''' built.
    ''' </summary>
    Public Function myobCS(Optional ByVal matchID As String = "") As Object
        ' Both locals are assigned only after the driver has been settled, so the early
        ' empty-string return inside the registry block leaves them unset. No path reads either
        ' one before those assignments. Neither value ever goes into the DSN string built for the
        ' 2011 driver.
        Dim cardID As String
        ' key is read only by the MYONZ0801 and MYONZ0901 branches. The choice between key and
        ' cardID follows the driver name alone. globalCountry is written in this function but
        ' never read by it, so a country that does not match the driver name does not change which
        ' KEY value is sent.
        Dim key As String

        ' Both values are refreshed from the form on every call, so DATABASE and HOST_EXE_PATH
        ' always reflect the text boxes at the moment of the call. They are inserted into the
        ' string exactly as typed.
        myob_datafile = txt_location_of_data_file.Text
        ' These assignments come before every return, so even a call that ends with an empty
        ' string leaves myob_datafile and myob_exe matching the text boxes. myob_username and
        ' myob_password are not assigned anywhere in this function, so UID and PWD take whatever
        ' those fields hold at the time of the call.
        myob_exe = txt_location_of_program_file.Text

        ' Reset on every call, and only the 2011 DSN path sets it back to True. Its value always
        ' describes the string returned by the most recent call.
        newGenODBC = False

        ' A driver forced on the Advanced tab replaces the detection, with its country.
        If cb_forceODBCVersion.Checked And thisSupportedODBCDriverNameSaved <> "" Then
            ' This check runs on every call, before the odbc_version test. With
            ' cb_forceODBCVersion ticked and a saved name present, it overwrites whatever driver
            ' an earlier scan stored, and the registry block below is skipped for this call.
            ' Unticking the box later does not bring the scanned driver back, because odbc_version
            ' keeps the forced name until it is cleared. A forced name that none of the string
            ' blocks test leads to the empty string at the end.
            odbc_version = thisSupportedODBCDriverNameSaved
            ' The forced name makes odbc_version non-empty, so neither message box in this
            ' function can appear on this path. Forcing "MYOB_AccountRight_2011" takes the DSN
            ' branch and sets newGenODBC, just as a scan with cb_allow_2011 ticked does.
            globalCountry = SupportedODBCDrivers(odbc_version)
        End If

        ' Detection runs only while odbc_version is empty. odbc_version is not a local, so once a
        ' call sets it, later calls skip the registry and reuse the same driver and country.
        ' Clearing odbc_version forces a new scan.
        If odbc_version = "" Then
            ' The Finally part runs on every way out of this Try: the normal end, the early return
            ' of an empty string, the SecurityException handler and any exception that is not
            ' caught here.
            Try
                ' The key is opened read-only. Only SecurityException is caught below. Any other
                ' failure while reading the key leaves this function as an exception, and
                ' odbc_version stays empty.
                connectionRegKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\ODBC\ODBCINST.INI", False)
                ' When no drivers are registered the array is empty, the loop runs no passes,
                ' regString stays empty and every InStr test returns 0. odbc_version then stays
                ' empty, no message appears, and the default choice after the Try block decides
                ' the driver.
                Dim regArray As String() = connectionRegKey.GetSubKeyNames()
                ' Rebuilt on each scan and never stored. A driver installed after a successful
                ' scan is seen only once odbc_version has been cleared and a new scan runs.
                Dim regString As String = ""
                ' With a zero-length array the range 0 To -1 gives no iterations, so the loop
                ' needs no separate check for an empty driver list.
                Dim i As Integer
                ' Joins every installed driver name into one string, each followed by "|", for
                ' example "MYOAU0901|SQL Server|". All tests below search this string.
                For i = 0 To regArray.Length - 1
                    ' For subkeys {"MYOB_ODBC", "MYOAU1001"}, regString ends as
                    ' "MYOB_ODBC|MYOAU1001|". The tests below then set MYOB_ODBC with AU first and
                    ' MYOAU1001 with AU last, so MYOAU1001 is kept.
                    regString += (regArray(i)).ToString & "|"
                Next
                ' Each test that hits overwrites the result of the tests before it. The order of
                ' these blocks, not the order of the registry subkeys, decides the driver: the
                ' last matching name in this list is kept. With "MYOAU0901" and "MYONZ0801" both
                ' installed, the result is MYONZ0801 with country NZ.
                If InStr(regString, "MYOB_ODBC") <> 0 Then
                    ' Reached when InStr found the name. InStr returns the 1-based position of the
                    ' first occurrence and 0 when the name is absent, so each <> 0 test means the
                    ' name occurs anywhere in regString, including inside a longer subkey name.
                    odbc_version = "MYOB_ODBC"
                    globalCountry = "AU"
                End If
                ' This test must stay after the "MYOB_ODBC" test. InStr matches substrings, and
                ' the "|" separators do not prevent that, so "MYOB_ODBC" is also found inside
                ' "MYOB_ODBC_AU7". For example, subkeys {"SQL Server", "MYOB_ODBC_AU7"} give "SQL
                ' Server|MYOB_ODBC_AU7|". Both tests return 12, and only this later assignment
                ' leaves the AU7 name in odbc_version.
                If InStr(regString, "MYOB_ODBC_AU7") <> 0 Then
                    odbc_version = "MYOB_ODBC_AU7"
                    globalCountry = "AU"
                End If
                ' This overrides both MYOB_ODBC names. For subkeys {"MYOB_ODBC_AU7", "MYOAU0801"}
                ' the scan ends with MYOAU0801 and AU. All four AU tests up to here set the same
                ' country, so among them only the driver name changes.
                If InStr(regString, "MYOAU0801") <> 0 Then
                    odbc_version = "MYOAU0801"
                    globalCountry = "AU"
                End If
                ' With MYOAU0801 and MYOAU0901 both installed, this later test leaves MYOAU0901.
                If InStr(regString, "MYOAU0901") <> 0 Then
                    odbc_version = "MYOAU0901"
                    globalCountry = "AU"
                End If
                ' The NZ tests come after the AU 0801 and 0901 tests, so an NZ driver replaces
                ' those names together with the country. MYOAU1001 is tested later and replaces
                ' both the NZ name and the country; the 2011 driver replaces the NZ name but
                ' leaves the country as NZ.
                If InStr(regString, "MYONZ0801") <> 0 Then
                    odbc_version = "MYONZ0801"
                    globalCountry = "NZ"
                End If
                ' With both NZ drivers installed the 0901 name wins. For subkeys {"MYOAU0901",
                ' "MYONZ0901"} the tests set MYOAU0901 and AU first, then MYONZ0901 and NZ here.
                If InStr(regString, "MYONZ0901") <> 0 Then
                    odbc_version = "MYONZ0901"
                    globalCountry = "NZ"
                End If
                ' This match sets globalCountry to AU, replacing any country an earlier match set.
                If InStr(regString, "MYOAU1001") <> 0 Then
                    ' Example: subkeys {"MYONZ0901", "MYOAU1001"} end with MYOAU1001 and AU, even
                    ' though the NZ test matched first.
                    odbc_version = "MYOAU1001"
                    globalCountry = "AU"
                End If
                ' Tested last, so when it is allowed the 2011 driver wins over every older driver
                ' found above.
                If InStr(regString, "MYOB_AccountRight_2011") <> 0 Then
                    ' cb_allow_2011 is read only during a scan. After odbc_version has been set,
                    ' ticking or clearing it changes nothing until odbc_version is emptied again.
                    If cb_allow_2011.Checked = True Then
                        ' globalCountry is not assigned here. It keeps the country set by an
                        ' earlier match in this scan. If the 2011 driver is the only known name,
                        ' it keeps the value it held before the call. With subkeys
                        ' {"MYOB_AccountRight_2011"} and the box ticked, odbc_version becomes the
                        ' 2011 name and globalCountry is left untouched.
                        odbc_version = "MYOB_AccountRight_2011"
                    Else
                        ' Shown during each scan in which the 2011 driver is present and
                        ' cb_allow_2011 is unchecked. If no older driver was found, odbc_version
                        ' stays empty, so the scan and this message repeat on every call.
                        MsgBox("MYOB AccountRight 2011 ODBC Detected on your system.  Unfortunately due to bugs still present in the latest copy of the MYOB we are unable to link with it.  Contact our support team or your account manager for more information.  Click OK to continue.  Older supported versions of MYOB are still compatable if you have then installed.", vbOKOnly, "MYOB Account Right 2011 Not Supported")
                        ' With the 2011 driver refused and no older driver found, the function
                        ' returns an empty string at once and skips the default choice below. When
                        ' an older driver was found, only the message is shown and that driver is
                        ' used.
                        If odbc_version = "" Then
                            ' The Finally part still runs, so the registry key is closed before
                            ' the caller gets the empty string. newGenODBC stays False and
                            ' odbc_version stays empty, so the next call scans the registry again.
                            Return ""
                        End If
                    End If
                End If
            Catch regexp As System.Security.SecurityException
                ' txttoadd is not declared in this function, so the message text remains in that
                ' shared variable after the call returns.
                txttoadd = "You do not have the permissions required to read the registry." & vbNewLine & "Defaulting to ODBC version 9 (Premier 12.5 or Accounting 18.5) for Australia."
                ' MsgBox is modal. This call does not go on to log the warning, set the fallback
                ' driver or return until the user closes the box.
                MsgBox(txttoadd)
                ' The same text is logged as a warning, so the fallback can still be traced after
                ' the message box is closed.
                common.writeLogToTalreVo("", "Warning", txttoadd, 8, "")
                ' This fallback differs from the default choice below. A denied registry read
                ' always gives MYOAU0901 and AU, in 32-bit and 64-bit processes alike, and
                ' cb_64bit_country is not consulted. Since odbc_version is now set, later calls
                ' skip the registry, so the message box and the log entry do not come again while
                ' odbc_version stays set.
                odbc_version = "MYOAU0901"
                globalCountry = "AU"
            Finally
                ' connectionRegKey is a field rather than a local, so after Close it still refers
                ' to the closed key. Nothing later in this function reads it. The check skips
                ' Close whenever the field holds Nothing.
                If connectionRegKey IsNot Nothing Then
                    connectionRegKey.Close()
                End If
            End Try
        End If

        ' cardID goes into KEY for every driver except the NZ ones, which use key. Both are fixed
        ' strings set here, and neither depends on matchID.
        cardID = "YOUR_ODBC_DEVELOPER_KEY_AU"
        key = "YOUR_ODBC_DEVELOPER_KEY_NZ"

        ' Reached with odbc_version still empty when the registry lists none of the known driver
        ' names. The choice made here is stored in odbc_version, so later calls keep it without
        ' scanning again.
        If odbc_version = "" Then
            ' Only a 64-bit process consults cb_64bit_country. Index 1 gives MYONZ0901 and NZ. Any
            ' other index, including -1 when nothing is selected, gives MYOAU1001 and AU. A 32-bit
            ' process always gets MYOAU1001 and AU.
            If is64BitProcess = True Then
                ' The combo box is read only on the call that makes this choice. Changing it
                ' afterwards has no effect while odbc_version stays set.
                If cb_64bit_country.SelectedIndex = 1 Then
                    ' Example: a 64-bit process whose registry lists none of the known names, with
                    ' index 1 selected, gets MYONZ0901 and NZ. The Driver= string below then
                    ' carries key rather than cardID. MYONZ0801 is never chosen by this default.
                    odbc_version = "MYONZ0901"
                    globalCountry = "NZ"
                Else
                    ' This branch covers index 0, index -1 and every index above 1.
                    odbc_version = "MYOAU1001"
                    globalCountry = "AU"
                End If
            Else
                ' A 32-bit process therefore reaches an NZ driver only through the scan or the
                ' forced setting, never through this default.
                odbc_version = "MYOAU1001"
                globalCountry = "AU"
            End If
        End If

        ' The 2011 driver is reached through a DSN rather than a Driver= entry. Its string carries
        ' no KEY, IDENTIFY_BY, SUPPRESS_WARNINGS or HOST_EXE_PATH, so matchID and
        ' cb_enable_verbose have no effect on it. newGenODBC is set True only here, which lets
        ' callers tell which kind of string they received.
        If odbc_version = "MYOB_AccountRight_2011" Then
            ' A scan with cb_allow_2011 ticked brings the 2011 name here, and so can the forced
            ' driver setting at the top of the function. Every Driver= string and both
            ' empty-string returns leave newGenODBC False.
            newGenODBC = True
            ' PWD is left out entirely when the password is empty rather than sent with an empty
            ' value. Every branch below follows the same pattern.
            If myob_password <> "" Then
                ' Example: myob_username "Administrator", myob_password "pw" and data file
                ' "C:\x.myo" give "DSN=MYOB_AccountRight_2011; UID=Administrator; PWD=pw;
                ' DATABASE=C:\x.myo; ACCESS_TYPE=READ_WRITE;".
                Return "DSN=MYOB_AccountRight_2011; UID=" & myob_username & "; PWD=" & myob_password & "; DATABASE=" & myob_datafile & "; ACCESS_TYPE=READ_WRITE;"
            Else
                ' Example: with myob_username "Administrator", an empty password and data file
                ' "C:\x.myo", the result is "DSN=MYOB_AccountRight_2011; UID=Administrator;
                ' DATABASE=C:\x.myo; ACCESS_TYPE=READ_WRITE;".
                Return "DSN=MYOB_AccountRight_2011; UID=" & myob_username & "; DATABASE=" & myob_datafile & "; ACCESS_TYPE=READ_WRITE;"
            End If
        Else

            ' matchID picks the IDENTIFY_BY value. An empty string (the default) gives CARD_ID and
            ' "recordID" gives RECORD_ID. Any other string, whatever it says, gives CARD_NAME.
            If matchID = "" Then
                ' An unchecked cb_enable_verbose sends SUPPRESS_WARNINGS=TRUE, and a checked one
                ' sends FALSE. Apart from that flag, the two halves of each matchID block build
                ' the same strings for the same drivers.
                If cb_enable_verbose.Checked = False Then
                    ' cb_enable_verbose is read on every call, unlike cb_allow_2011 and
                    ' cb_64bit_country, which matter only on the call that chooses the driver. A
                    ' change to it takes effect on the next call. These ElseIf tests compare the
                    ' whole name with =, not with InStr, so unlike the scan their order gives no
                    ' precedence: at most one of them can match.
                    If odbc_version = "MYOB_ODBC" Then
                        ' In Visual Basic a String that is Nothing compares equal to "", so a
                        ' password field holding Nothing also drops PWD, just like an empty one. A
                        ' password of a single space is not empty, so it is sent as "PWD= ;".
                        If myob_password <> "" Then
                            ' In the CARD_ID strings KEY comes before IDENTIFY_BY; in the
                            ' RECORD_ID and CARD_NAME strings it comes after. All other pairs are
                            ' identical across every Driver= string. A change to a shared pair
                            ' therefore has to be repeated in each branch of all six blocks.
                            Return "Driver={MYOB_ODBC}; TYPE=MYOB; UID=" & myob_username & "; PWD=" & myob_password & "; DATABASE=" & myob_datafile & "; HOST_EXE_PATH=" & myob_exe & "; NETWORK_PROTOCOL=NONET; DRIVER_COMPLETION=DRIVER_NOPROMPT;ACCESS_TYPE=READ_WRITE;SUPPRESS_WARNINGS=TRUE; INSERT_TYPE= UPDATE_DUPLICATES; KEY=" & cardID & ";IDENTIFY_BY=CARD_ID;"
                        Else
                            ' This string equals the one above with "; PWD=" and the password
                            ' removed. It is therefore 6 characters plus the password length
                            ' shorter. A password "pw" makes the two differ by 8 characters.
                            Return "Driver={MYOB_ODBC}; TYPE=MYOB; UID=" & myob_username & "; DATABASE=" & myob_datafile & "; HOST_EXE_PATH=" & myob_exe & "; NETWORK_PROTOCOL=NONET; DRIVER_COMPLETION=DRIVER_NOPROMPT;ACCESS_TYPE=READ_WRITE;SUPPRESS_WARNINGS=TRUE; INSERT_TYPE= UPDATE_DUPLICATES; KEY=" & cardID & ";IDENTIFY_BY=CARD_ID;"
                        End If
                    ElseIf odbc_version = "MYOB_ODBC_AU7" Then
                        If myob_password <> "" Then
                            ' Pairs up to NETWORK_PROTOCOL are separated by "; ", while
                            ' DRIVER_COMPLETION, ACCESS_TYPE and SUPPRESS_WARNINGS are joined by
                            ' ";" with no space. The INSERT_TYPE value starts with a space. Every
                            ' Driver= string shares this spacing, and each one ends with a
                            ' semicolon.
                            Return "Driver={MYOB_ODBC_AU7}; TYPE=MYOB; UID=" & myob_username & "; PWD=" & myob_password & "; DATABASE=" & myob_datafile & "; HOST_EXE_PATH=" & myob_exe & "; NETWORK_PROTOCOL=NONET; DRIVER_COMPLETION=DRIVER_NOPROMPT;ACCESS_TYPE=READ_WRITE;SUPPRESS_WARNINGS=TRUE; INSERT_TYPE= UPDATE_DUPLICATES; KEY=" & cardID & ";IDENTIFY_BY=CARD_ID;"
                        Else
                            Return "Driver={MYOB_ODBC_AU7}; TYPE=MYOB; UID=" & myob_username & "; DATABASE=" & myob_datafile & "; HOST_EXE_PATH=" & myob_exe & "; NETWORK_PROTOCOL=NONET; DRIVER_COMPLETION=DRIVER_NOPROMPT;ACCESS_TYPE=READ_WRITE;SUPPRESS_WARNINGS=TRUE; INSERT_TYPE= UPDATE_DUPLICATES; KEY=" & cardID & ";IDENTIFY_BY=CARD_ID;"
                        End If
                    ElseIf odbc_version = "MYOAU0801" Then
                        ' The text inside Driver={...} is always the same name the ElseIf tested.
                        ' Supporting a further driver name needs both a scan test and a branch in
                        ' each matchID and verbose block. Without those branches the call falls
                        ' through to the empty string at the end.
                        If myob_password <> "" Then
                            Return "Driver={MYOAU0801}; TYPE=MYOB; UID=" & myob_username & "; PWD=" & myob_password & "; DATABASE=" & myob_datafile & "; HOST_EXE_PATH=" & myob_exe & "; NETWORK_PROTOCOL=NONET; DRIVER_COMPLETION=DRIVER_NOPROMPT;ACCESS_TYPE=READ_WRITE;SUPPRESS_WARNINGS=TRUE; INSERT_TYPE= UPDATE_DUPLICATES; KEY=" & cardID & ";IDENTIFY_BY=CARD_ID;"
                        Else
                            ' UID is present in every string even when myob_username is empty,
                            ' giving "UID=; DATABASE=" when there is no password. PWD is the only
                            ' pair that can be left out.
                            Return "Driver={MYOAU0801}; TYPE=MYOB; UID=" & myob_username & "; DATABASE=" & myob_datafile & "; HOST_EXE_PATH=" & myob_exe & "; NETWORK_PROTOCOL=NONET; DRIVER_COMPLETION=DRIVER_NOPROMPT;ACCESS_TYPE=READ_WRITE;SUPPRESS_WARNINGS=TRUE; INSERT_TYPE= UPDATE_DUPLICATES; KEY=" & cardID & ";IDENTIFY_BY=CARD_ID;"
                        End If
                    ElseIf odbc_version = "MYOAU0901" Then
                        If myob_password <> "" Then
                            Return "Driver={MYOAU0901}; TYPE=MYOB; UID=" & myob_username & "; PWD=" & myob_password & "; DATABASE=" & myob_datafile & "; HOST_EXE_PATH=" & myob_exe & "; NETWORK_PROTOCOL=NONET; DRIVER_COMPLETION=DRIVER_NOPROMPT;ACCESS_TYPE=READ_WRITE;SUPPRESS_WARNINGS=TRUE; INSERT_TYPE= UPDATE_DUPLICATES; KEY=" & cardID & ";IDENTIFY_BY=CARD_ID;"
                        Else
                            Return "Driver={MYOAU0901}; TYPE=MYOB; UID=" & myob_username & "; DATABASE=" & myob_datafile & "; HOST_EXE_PATH=" & myob_exe & "; NETWORK_PROTOCOL=NONET; DRIVER_COMPLETION=DRIVER_NOPROMPT;ACCESS_TYPE=READ_WRITE;SUPPRESS_WARNINGS=TRUE; INSERT_TYPE= UPDATE_DUPLICATES; KEY=" & cardID & ";IDENTIFY_BY=CARD_ID;"
                        End If
                    ElseIf odbc_version = "MYOAU1001" Then
                        If myob_password <> "" Then
                            Return "Driver={MYOAU1001}; TYPE=MYOB; UID=" & myob_username & "; PWD=" & myob_password & "; DATABASE=" & myob_datafile & "; HOST_EXE_PATH=" & myob_exe & "; NETWORK_PROTOCOL=NONET; DRIVER_COMPLETION=DRIVER_NOPROMPT;ACCESS_TYPE=READ_WRITE;SUPPRESS_WARNINGS=TRUE; INSERT_TYPE= UPDATE_DUPLICATES; KEY=" & cardID & ";IDENTIFY_BY=CARD_ID;"
                        Else
                            ' Example with matchID "", cb_enable_verbose unchecked, driver
                            ' MYOAU1001, myob_username "Administrator", an empty password, data
                            ' file "C:\x.myo" and program file "C:\m.exe": "Driver={MYOAU1001};
                            ' TYPE=MYOB; UID=Administrator; DATABASE=C:\x.myo;
                            ' HOST_EXE_PATH=C:\m.exe; NETWORK_PROTOCOL=NONET;
                            ' DRIVER_COMPLETION=DRIVER_NOPROMPT;ACCESS_TYPE=READ_WRITE;SUPPRESS_WARNINGS=TRUE;
                            ' INSERT_TYPE= UPDATE_DUPLICATES; KEY=", then cardID, then
                            ' ";IDENTIFY_BY=CARD_ID;".
                            Return "Driver={MYOAU1001}; TYPE=MYOB; UID=" & myob_username & "; DATABASE=" & myob_datafile & "; HOST_EXE_PATH=" & myob_exe & "; NETWORK_PROTOCOL=NONET; DRIVER_COMPLETION=DRIVER_NOPROMPT;ACCESS_TYPE=READ_WRITE;SUPPRESS_WARNINGS=TRUE; INSERT_TYPE= UPDATE_DUPLICATES; KEY=" & cardID & ";IDENTIFY_BY=CARD_ID;"
                        End If
                    ElseIf odbc_version = "MYONZ0801" Then
                        ' The two NZ drivers take key as their KEY value; every other driver takes
                        ' cardID. This split is the same in every matchID and verbose block below.
                        If myob_password <> "" Then
                            Return "Driver={MYONZ0801}; TYPE=MYOB; UID=" & myob_username & "; PWD=" & myob_password & "; DATABASE=" & myob_datafile & "; HOST_EXE_PATH=" & myob_exe & "; NETWORK_PROTOCOL=NONET; DRIVER_COMPLETION=DRIVER_NOPROMPT;ACCESS_TYPE=READ_WRITE;SUPPRESS_WARNINGS=TRUE; INSERT_TYPE= UPDATE_DUPLICATES; KEY=" & key & ";IDENTIFY_BY=CARD_ID;"
                        Else
                            Return "Driver={MYONZ0801}; TYPE=MYOB; UID=" & myob_username & "; DATABASE=" & myob_datafile & "; HOST_EXE_PATH=" & myob_exe & "; NETWORK_PROTOCOL=NONET; DRIVER_COMPLETION=DRIVER_NOPROMPT;ACCESS_TYPE=READ_WRITE;SUPPRESS_WARNINGS=TRUE; INSERT_TYPE= UPDATE_DUPLICATES; KEY=" & key & ";IDENTIFY_BY=CARD_ID;"
                        End If
                    ElseIf odbc_version = "MYONZ0901" Then
                        If myob_password <> "" Then
                            Return "Driver={MYONZ0901}; TYPE=MYOB; UID=" & myob_username & "; PWD=" & myob_password & "; DATABASE=" & myob_datafile & "; HOST_EXE_PATH=" & myob_exe & "; NETWORK_PROTOCOL=NONET; DRIVER_COMPLETION=DRIVER_NOPROMPT;ACCESS_TYPE=READ_WRITE;SUPPRESS_WARNINGS=TRUE; INSERT_TYPE= UPDATE_DUPLICATES; KEY=" & key & ";IDENTIFY_BY=CARD_ID;"
                        Else
                            ' The same inputs with driver MYONZ0901 give the same string with
                            ' MYONZ0901 in the braces and key in place of cardID. This is the
                            ' string a 64-bit process gets from the default choice with
                            ' cb_64bit_country at index 1, an empty matchID, an unchecked verbose
                            ' box and no password.
                            Return "Driver={MYONZ0901}; TYPE=MYOB; UID=" & myob_username & "; DATABASE=" & myob_datafile & "; HOST_EXE_PATH=" & myob_exe & "; NETWORK_PROTOCOL=NONET; DRIVER_COMPLETION=DRIVER_NOPROMPT;ACCESS_TYPE=READ_WRITE;SUPPRESS_WARNINGS=TRUE; INSERT_TYPE= UPDATE_DUPLICATES; KEY=" & key & ";IDENTIFY_BY=CARD_ID;"
                        End If
                    End If
                Else
                    ' Verbose half of the CARD_ID block. It uses the same drivers, keys and pair
                    ' order as above, with SUPPRESS_WARNINGS=FALSE.
                    If odbc_version = "MYOB_ODBC" Then
                        If myob_password <> "" Then
                            ' Example: matchID "", cb_enable_verbose ticked, driver MYOB_ODBC,
                            ' myob_username "Administrator" and password "pw" give a string
                            ' containing "UID=Administrator; PWD=pw; DATABASE=". It ends with
                            ' "SUPPRESS_WARNINGS=FALSE; INSERT_TYPE= UPDATE_DUPLICATES; KEY="
                            ' followed by cardID and ";IDENTIFY_BY=CARD_ID;".
                            Return "Driver={MYOB_ODBC}; TYPE=MYOB; UID=" & myob_username & "; PWD=" & myob_password & "; DATABASE=" & myob_datafile & "; HOST_EXE_PATH=" & myob_exe & "; NETWORK_PROTOCOL=NONET; DRIVER_COMPLETION=DRIVER_NOPROMPT;ACCESS_TYPE=READ_WRITE;SUPPRESS_WARNINGS=FALSE; INSERT_TYPE= UPDATE_DUPLICATES; KEY=" & cardID & ";IDENTIFY_BY=CARD_ID;"
                        Else
                            Return "Driver={MYOB_ODBC}; TYPE=MYOB; UID=" & myob_username & "; DATABASE=" & myob_datafile & "; HOST_EXE_PATH=" & myob_exe & "; NETWORK_PROTOCOL=NONET; DRIVER_COMPLETION=DRIVER_NOPROMPT;ACCESS_TYPE=READ_WRITE;SUPPRESS_WARNINGS=FALSE; INSERT_TYPE= UPDATE_DUPLICATES; KEY=" & cardID & ";IDENTIFY_BY=CARD_ID;"
                        End If
                    ElseIf odbc_version = "MYOB_ODBC_AU7" Then
                        If myob_password <> "" Then
                            Return "Driver={MYOB_ODBC_AU7}; TYPE=MYOB; UID=" & myob_username & "; PWD=" & myob_password & "; DATABASE=" & myob_datafile & "; HOST_EXE_PATH=" & myob_exe & "; NETWORK_PROTOCOL=NONET; DRIVER_COMPLETION=DRIVER_NOPROMPT;ACCESS_TYPE=READ_WRITE;SUPPRESS_WARNINGS=FALSE; INSERT_TYPE= UPDATE_DUPLICATES; KEY=" & cardID & ";IDENTIFY_BY=CARD_ID;"
                        Else
                            Return "Driver={MYOB_ODBC_AU7}; TYPE=MYOB; UID=" & myob_username & "; DATABASE=" & myob_datafile & "; HOST_EXE_PATH=" & myob_exe & "; NETWORK_PROTOCOL=NONET; DRIVER_COMPLETION=DRIVER_NOPROMPT;ACCESS_TYPE=READ_WRITE;SUPPRESS_WARNINGS=FALSE; INSERT_TYPE= UPDATE_DUPLICATES; KEY=" & cardID & ";IDENTIFY_BY=CARD_ID;"
                        End If
                    ElseIf odbc_version = "MYOAU0801" Then
                        If myob_password <> "" Then
                            Return "Driver={MYOAU0801}; TYPE=MYOB; UID=" & myob_username & "; PWD=" & myob_password & "; DATABASE=" & myob_datafile & "; HOST_EXE_PATH=" & myob_exe & "; NETWORK_PROTOCOL=NONET; DRIVER_COMPLETION=DRIVER_NOPROMPT;ACCESS_TYPE=READ_WRITE;SUPPRESS_WARNINGS=FALSE; INSERT_TYPE= UPDATE_DUPLICATES; KEY=" & cardID & ";IDENTIFY_BY=CARD_ID;"
                        Else
                            Return "Driver={MYOAU0801}; TYPE=MYOB; UID=" & myob_username & "; DATABASE=" & myob_datafile & "; HOST_EXE_PATH=" & myob_exe & "; NETWORK_PROTOCOL=NONET; DRIVER_COMPLETION=DRIVER_NOPROMPT;ACCESS_TYPE=READ_WRITE;SUPPRESS_WARNINGS=FALSE; INSERT_TYPE= UPDATE_DUPLICATES; KEY=" & cardID & ";IDENTIFY_BY=CARD_ID;"
                        End If
                    ElseIf odbc_version = "MYOAU0901" Then
                        If myob_password <> "" Then
                            Return "Driver={MYOAU0901}; TYPE=MYOB; UID=" & myob_username & "; PWD=" & myob_password & "; DATABASE=" & myob_datafile & "; HOST_EXE_PATH=" & myob_exe & "; NETWORK_PROTOCOL=NONET; DRIVER_COMPLETION=DRIVER_NOPROMPT;ACCESS_TYPE=READ_WRITE;SUPPRESS_WARNINGS=FALSE; INSERT_TYPE= UPDATE_DUPLICATES; KEY=" & cardID & ";IDENTIFY_BY=CARD_ID;"
                        Else
                            Return "Driver={MYOAU0901}; TYPE=MYOB; UID=" & myob_username & "; DATABASE=" & myob_datafile & "; HOST_EXE_PATH=" & myob_exe & "; NETWORK_PROTOCOL=NONET; DRIVER_COMPLETION=DRIVER_NOPROMPT;ACCESS_TYPE=READ_WRITE;SUPPRESS_WARNINGS=FALSE; INSERT_TYPE= UPDATE_DUPLICATES; KEY=" & cardID & ";IDENTIFY_BY=CARD_ID;"
                        End If
                    ElseIf odbc_version = "MYOAU1001" Then
                        If myob_password <> "" Then
                            ' This block produces the strings that a 32-bit process with no known
                            ' driver in the registry gets when matchID is empty and
                            ' cb_enable_verbose is ticked, because the default choice gives
                            ' MYOAU1001.
                            Return "Driver={MYOAU1001}; TYPE=MYOB; UID=" & myob_username & "; PWD=" & myob_password & "; DATABASE=" & myob_datafile & "; HOST_EXE_PATH=" & myob_exe & "; NETWORK_PROTOCOL=NONET; DRIVER_COMPLETION=DRIVER_NOPROMPT;ACCESS_TYPE=READ_WRITE;SUPPRESS_WARNINGS=FALSE; INSERT_TYPE= UPDATE_DUPLICATES; KEY=" & cardID & ";IDENTIFY_BY=CARD_ID;"
                        Else
                            Return "Driver={MYOAU1001}; TYPE=MYOB; UID=" & myob_username & "; DATABASE=" & myob_datafile & "; HOST_EXE_PATH=" & myob_exe & "; NETWORK_PROTOCOL=NONET; DRIVER_COMPLETION=DRIVER_NOPROMPT;ACCESS_TYPE=READ_WRITE;SUPPRESS_WARNINGS=FALSE; INSERT_TYPE= UPDATE_DUPLICATES; KEY=" & cardID & ";IDENTIFY_BY=CARD_ID;"
                        End If
                    ElseIf odbc_version = "MYOB_AccountRight_2011" Then
                        If myob_password <> "" Then
                            Return "Driver={MYOB_AccountRight_2011}; TYPE=MYOB; UID=" & myob_username & "; PWD=" & myob_password & "; DATABASE=" & myob_datafile & "; HOST_EXE_PATH=" & myob_exe & "; NETWORK_PROTOCOL=NONET; DRIVER_COMPLETION=DRIVER_NOPROMPT;ACCESS_TYPE=READ_WRITE;SUPPRESS_WARNINGS=FALSE; INSERT_TYPE= UPDATE_DUPLICATES; KEY=" & cardID & ";IDENTIFY_BY=CARD_ID;"
                        Else
                            Return "Driver={MYOB_AccountRight_2011}; TYPE=MYOB; UID=" & myob_username & "; DATABASE=" & myob_datafile & "; HOST_EXE_PATH=" & myob_exe & "; NETWORK_PROTOCOL=NONET; DRIVER_COMPLETION=DRIVER_NOPROMPT;ACCESS_TYPE=READ_WRITE;SUPPRESS_WARNINGS=FALSE; INSERT_TYPE= UPDATE_DUPLICATES; KEY=" & cardID & ";IDENTIFY_BY=CARD_ID;"
                        End If
                    ElseIf odbc_version = "MYONZ0801" Then
                        If myob_password <> "" Then
                            Return "Driver={MYONZ0801}; TYPE=MYOB; UID=" & myob_username & "; PWD=" & myob_password & "; DATABASE=" & myob_datafile & "; HOST_EXE_PATH=" & myob_exe & "; NETWORK_PROTOCOL=NONET; DRIVER_COMPLETION=DRIVER_NOPROMPT;ACCESS_TYPE=READ_WRITE;SUPPRESS_WARNINGS=FALSE; INSERT_TYPE= UPDATE_DUPLICATES; KEY=" & key & ";IDENTIFY_BY=CARD_ID;"
                        Else
                            Return "Driver={MYONZ0801}; TYPE=MYOB; UID=" & myob_username & "; DATABASE=" & myob_datafile & "; HOST_EXE_PATH=" & myob_exe & "; NETWORK_PROTOCOL=NONET; DRIVER_COMPLETION=DRIVER_NOPROMPT;ACCESS_TYPE=READ_WRITE;SUPPRESS_WARNINGS=FALSE; INSERT_TYPE= UPDATE_DUPLICATES; KEY=" & key & ";IDENTIFY_BY=CARD_ID;"
                        End If
                    ElseIf odbc_version = "MYONZ0901" Then
                        If myob_password <> "" Then
                            Return "Driver={MYONZ0901}; TYPE=MYOB; UID=" & myob_username & "; PWD=" & myob_password & "; DATABASE=" & myob_datafile & "; HOST_EXE_PATH=" & myob_exe & "; NETWORK_PROTOCOL=NONET; DRIVER_COMPLETION=DRIVER_NOPROMPT;ACCESS_TYPE=READ_WRITE;SUPPRESS_WARNINGS=FALSE; INSERT_TYPE= UPDATE_DUPLICATES; KEY=" & key & ";IDENTIFY_BY=CARD_ID;"
                        Else
                            Return "Driver={MYONZ0901}; TYPE=MYOB; UID=" & myob_username & "; DATABASE=" & myob_datafile & "; HOST_EXE_PATH=" & myob_exe & "; NETWORK_PROTOCOL=NONET; DRIVER_COMPLETION=DRIVER_NOPROMPT;ACCESS_TYPE=READ_WRITE;SUPPRESS_WARNINGS=FALSE; INSERT_TYPE= UPDATE_DUPLICATES; KEY=" & key & ";IDENTIFY_BY=CARD_ID;"
                        End If
                    End If
                End If
            ElseIf matchID = "recordID" Then
                ' RECORD_ID block. It uses the same drivers and the same cardID/key split as the
                ' CARD_ID block; only IDENTIFY_BY and its position change.
                If cb_enable_verbose.Checked = False Then
                    ' Example: myobCS("recordID") with driver MYOAU0901, an unchecked verbose box
                    ' and password "pw" returns a string ending "SUPPRESS_WARNINGS=TRUE;
                    ' INSERT_TYPE= UPDATE_DUPLICATES; IDENTIFY_BY=RECORD_ID; KEY=" followed by
                    ' cardID and ";". KEY is the last pair here, so its value is followed by a
                    ' single semicolon.
                    If odbc_version = "MYOB_ODBC" Then
                        If myob_password <> "" Then
                            Return "Driver={MYOB_ODBC}; TYPE=MYOB; UID=" & myob_username & "; PWD=" & myob_password & "; DATABASE=" & myob_datafile & "; HOST_EXE_PATH=" & myob_exe & "; NETWORK_PROTOCOL=NONET; DRIVER_COMPLETION=DRIVER_NOPROMPT;ACCESS_TYPE=READ_WRITE;SUPPRESS_WARNINGS=TRUE; INSERT_TYPE= UPDATE_DUPLICATES; IDENTIFY_BY=RECORD_ID; KEY=" & cardID & ";"
                        Else
                            Return "Driver={MYOB_ODBC}; TYPE=MYOB; UID=" & myob_username & "; DATABASE=" & myob_datafile & "; HOST_EXE_PATH=" & myob_exe & "; NETWORK_PROTOCOL=NONET; DRIVER_COMPLETION=DRIVER_NOPROMPT;ACCESS_TYPE=READ_WRITE;SUPPRESS_WARNINGS=TRUE; INSERT_TYPE= UPDATE_DUPLICATES; IDENTIFY_BY=RECORD_ID; KEY=" & cardID & ";"
                        End If
                    ElseIf odbc_version = "MYOB_ODBC_AU7" Then
                        If myob_password <> "" Then
                            Return "Driver={MYOB_ODBC_AU7}; TYPE=MYOB; UID=" & myob_username & "; PWD=" & myob_password & "; DATABASE=" & myob_datafile & "; HOST_EXE_PATH=" & myob_exe & "; NETWORK_PROTOCOL=NONET; DRIVER_COMPLETION=DRIVER_NOPROMPT;ACCESS_TYPE=READ_WRITE;SUPPRESS_WARNINGS=TRUE; INSERT_TYPE= UPDATE_DUPLICATES; IDENTIFY_BY=RECORD_ID; KEY=" & cardID & ";"
                        Else
                            Return "Driver={MYOB_ODBC_AU7}; TYPE=MYOB; UID=" & myob_username & "; DATABASE=" & myob_datafile & "; HOST_EXE_PATH=" & myob_exe & "; NETWORK_PROTOCOL=NONET; DRIVER_COMPLETION=DRIVER_NOPROMPT;ACCESS_TYPE=READ_WRITE;SUPPRESS_WARNINGS=TRUE; INSERT_TYPE= UPDATE_DUPLICATES; IDENTIFY_BY=RECORD_ID; KEY=" & cardID & ";"
                        End If
                    ElseIf odbc_version = "MYOAU0801" Then
                        If myob_password <> "" Then
                            Return "Driver={MYOAU0801}; TYPE=MYOB; UID=" & myob_username & "; PWD=" & myob_password & "; DATABASE=" & myob_datafile & "; HOST_EXE_PATH=" & myob_exe & "; NETWORK_PROTOCOL=NONET; DRIVER_COMPLETION=DRIVER_NOPROMPT;ACCESS_TYPE=READ_WRITE;SUPPRESS_WARNINGS=TRUE; INSERT_TYPE= UPDATE_DUPLICATES; IDENTIFY_BY=RECORD_ID; KEY=" & cardID & ";"
                        Else
                            Return "Driver={MYOAU0801}; TYPE=MYOB; UID=" & myob_username & "; DATABASE=" & myob_datafile & "; HOST_EXE_PATH=" & myob_exe & "; NETWORK_PROTOCOL=NONET; DRIVER_COMPLETION=DRIVER_NOPROMPT;ACCESS_TYPE=READ_WRITE;SUPPRESS_WARNINGS=TRUE; INSERT_TYPE= UPDATE_DUPLICATES; IDENTIFY_BY=RECORD_ID; KEY=" & cardID & ";"
                        End If
                    ElseIf odbc_version = "MYOAU0901" Then
                        If myob_password <> "" Then
                            Return "Driver={MYOAU0901}; TYPE=MYOB; UID=" & myob_username & "; PWD=" & myob_password & "; DATABASE=" & myob_datafile & "; HOST_EXE_PATH=" & myob_exe & "; NETWORK_PROTOCOL=NONET; DRIVER_COMPLETION=DRIVER_NOPROMPT;ACCESS_TYPE=READ_WRITE;SUPPRESS_WARNINGS=TRUE; INSERT_TYPE= UPDATE_DUPLICATES; IDENTIFY_BY=RECORD_ID; KEY=" & cardID & ";"
                        Else
                            ' This string is the same whether MYOAU0901 came from the scan, from
                            ' the forced setting or from the registry-permission fallback. The
                            ' function keeps no record of which path chose the driver.
                            Return "Driver={MYOAU0901}; TYPE=MYOB; UID=" & myob_username & "; DATABASE=" & myob_datafile & "; HOST_EXE_PATH=" & myob_exe & "; NETWORK_PROTOCOL=NONET; DRIVER_COMPLETION=DRIVER_NOPROMPT;ACCESS_TYPE=READ_WRITE;SUPPRESS_WARNINGS=TRUE; INSERT_TYPE= UPDATE_DUPLICATES; IDENTIFY_BY=RECORD_ID; KEY=" & cardID & ";"
                        End If
                    ElseIf odbc_version = "MYOAU1001" Then
                        If myob_password <> "" Then
                            Return "Driver={MYOAU1001}; TYPE=MYOB; UID=" & myob_username & "; PWD=" & myob_password & "; DATABASE=" & myob_datafile & "; HOST_EXE_PATH=" & myob_exe & "; NETWORK_PROTOCOL=NONET; DRIVER_COMPLETION=DRIVER_NOPROMPT;ACCESS_TYPE=READ_WRITE;SUPPRESS_WARNINGS=TRUE; INSERT_TYPE= UPDATE_DUPLICATES; IDENTIFY_BY=RECORD_ID; KEY=" & cardID & ";"
                        Else
                            Return "Driver={MYOAU1001}; TYPE=MYOB; UID=" & myob_username & "; DATABASE=" & myob_datafile & "; HOST_EXE_PATH=" & myob_exe & "; NETWORK_PROTOCOL=NONET; DRIVER_COMPLETION=DRIVER_NOPROMPT;ACCESS_TYPE=READ_WRITE;SUPPRESS_WARNINGS=TRUE; INSERT_TYPE= UPDATE_DUPLICATES; IDENTIFY_BY=RECORD_ID; KEY=" & cardID & ";"
                        End If
                    ElseIf odbc_version = "MYOB_AccountRight_2011" Then
                        If myob_password <> "" Then
                            Return "Driver={MYOB_AccountRight_2011}; TYPE=MYOB; UID=" & myob_username & "; PWD=" & myob_password & "; DATABASE=" & myob_datafile & "; HOST_EXE_PATH=" & myob_exe & "; NETWORK_PROTOCOL=NONET; DRIVER_COMPLETION=DRIVER_NOPROMPT;ACCESS_TYPE=READ_WRITE;SUPPRESS_WARNINGS=TRUE; INSERT_TYPE= UPDATE_DUPLICATES; IDENTIFY_BY=RECORD_ID; KEY=" & cardID & ";"
                        Else
                            Return "Driver={MYOB_AccountRight_2011}; TYPE=MYOB; UID=" & myob_username & "; DATABASE=" & myob_datafile & "; HOST_EXE_PATH=" & myob_exe & "; NETWORK_PROTOCOL=NONET; DRIVER_COMPLETION=DRIVER_NOPROMPT;ACCESS_TYPE=READ_WRITE;SUPPRESS_WARNINGS=TRUE; INSERT_TYPE= UPDATE_DUPLICATES; IDENTIFY_BY=RECORD_ID; KEY=" & cardID & ";"
                        End If
                    ElseIf odbc_version = "MYONZ0801" Then
                        If myob_password <> "" Then
                            Return "Driver={MYONZ0801}; TYPE=MYOB; UID=" & myob_username & "; PWD=" & myob_password & "; DATABASE=" & myob_datafile & "; HOST_EXE_PATH=" & myob_exe & "; NETWORK_PROTOCOL=NONET; DRIVER_COMPLETION=DRIVER_NOPROMPT;ACCESS_TYPE=READ_WRITE;SUPPRESS_WARNINGS=TRUE; INSERT_TYPE= UPDATE_DUPLICATES; IDENTIFY_BY=RECORD_ID; KEY=" & key & ";"
                        Else
                            Return "Driver={MYONZ0801}; TYPE=MYOB; UID=" & myob_username & "; DATABASE=" & myob_datafile & "; HOST_EXE_PATH=" & myob_exe & "; NETWORK_PROTOCOL=NONET; DRIVER_COMPLETION=DRIVER_NOPROMPT;ACCESS_TYPE=READ_WRITE;SUPPRESS_WARNINGS=TRUE; INSERT_TYPE= UPDATE_DUPLICATES; IDENTIFY_BY=RECORD_ID; KEY=" & key & ";"
                        End If
                    ElseIf odbc_version = "MYONZ0901" Then
                        If myob_password <> "" Then
                            Return "Driver={MYONZ0901}; TYPE=MYOB; UID=" & myob_username & "; PWD=" & myob_password & "; DATABASE=" & myob_datafile & "; HOST_EXE_PATH=" & myob_exe & "; NETWORK_PROTOCOL=NONET; DRIVER_COMPLETION=DRIVER_NOPROMPT;ACCESS_TYPE=READ_WRITE;SUPPRESS_WARNINGS=TRUE; INSERT_TYPE= UPDATE_DUPLICATES; IDENTIFY_BY=RECORD_ID; KEY=" & key & ";"
                        Else
                            Return "Driver={MYONZ0901}; TYPE=MYOB; UID=" & myob_username & "; DATABASE=" & myob_datafile & "; HOST_EXE_PATH=" & myob_exe & "; NETWORK_PROTOCOL=NONET; DRIVER_COMPLETION=DRIVER_NOPROMPT;ACCESS_TYPE=READ_WRITE;SUPPRESS_WARNINGS=TRUE; INSERT_TYPE= UPDATE_DUPLICATES; IDENTIFY_BY=RECORD_ID; KEY=" & key & ";"
                        End If
                    End If
                Else
                    ' Example: matchID "recordID", a ticked verbose box, driver MYONZ0801 and an
                    ' empty password give a string ending "SUPPRESS_WARNINGS=FALSE; INSERT_TYPE=
                    ' UPDATE_DUPLICATES; IDENTIFY_BY=RECORD_ID; KEY=" followed by key and ";".
                    If odbc_version = "MYOB_ODBC" Then
                        If myob_password <> "" Then
                            Return "Driver={MYOB_ODBC}; TYPE=MYOB; UID=" & myob_username & "; PWD=" & myob_password & "; DATABASE=" & myob_datafile & "; HOST_EXE_PATH=" & myob_exe & "; NETWORK_PROTOCOL=NONET; DRIVER_COMPLETION=DRIVER_NOPROMPT;ACCESS_TYPE=READ_WRITE;SUPPRESS_WARNINGS=FALSE; INSERT_TYPE= UPDATE_DUPLICATES; IDENTIFY_BY=RECORD_ID; KEY=" & cardID & ";"
                        Else
                            Return "Driver={MYOB_ODBC}; TYPE=MYOB; UID=" & myob_username & "; DATABASE=" & myob_datafile & "; HOST_EXE_PATH=" & myob_exe & "; NETWORK_PROTOCOL=NONET; DRIVER_COMPLETION=DRIVER_NOPROMPT;ACCESS_TYPE=READ_WRITE;SUPPRESS_WARNINGS=FALSE; INSERT_TYPE= UPDATE_DUPLICATES; IDENTIFY_BY=RECORD_ID; KEY=" & cardID & ";"
                        End If
                    ElseIf odbc_version = "MYOB_ODBC_AU7" Then
                        If myob_password <> "" Then
                            Return "Driver={MYOB_ODBC_AU7}; TYPE=MYOB; UID=" & myob_username & "; PWD=" & myob_password & "; DATABASE=" & myob_datafile & "; HOST_EXE_PATH=" & myob_exe & "; NETWORK_PROTOCOL=NONET; DRIVER_COMPLETION=DRIVER_NOPROMPT;ACCESS_TYPE=READ_WRITE;SUPPRESS_WARNINGS=FALSE; INSERT_TYPE= UPDATE_DUPLICATES; IDENTIFY_BY=RECORD_ID; KEY=" & cardID & ";"
                        Else
                            Return "Driver={MYOB_ODBC_AU7}; TYPE=MYOB; UID=" & myob_username & "; DATABASE=" & myob_datafile & "; HOST_EXE_PATH=" & myob_exe & "; NETWORK_PROTOCOL=NONET; DRIVER_COMPLETION=DRIVER_NOPROMPT;ACCESS_TYPE=READ_WRITE;SUPPRESS_WARNINGS=FALSE; INSERT_TYPE= UPDATE_DUPLICATES; IDENTIFY_BY=RECORD_ID; KEY=" & cardID & ";"
                        End If
                    ElseIf odbc_version = "MYOAU0801" Then
                        If myob_password <> "" Then
                            Return "Driver={MYOAU0801}; TYPE=MYOB; UID=" & myob_username & "; PWD=" & myob_password & "; DATABASE=" & myob_datafile & "; HOST_EXE_PATH=" & myob_exe & "; NETWORK_PROTOCOL=NONET; DRIVER_COMPLETION=DRIVER_NOPROMPT;ACCESS_TYPE=READ_WRITE;SUPPRESS_WARNINGS=FALSE; INSERT_TYPE= UPDATE_DUPLICATES; IDENTIFY_BY=RECORD_ID; KEY=" & cardID & ";"
                        Else
                            Return "Driver={MYOAU0801}; TYPE=MYOB; UID=" & myob_username & "; DATABASE=" & myob_datafile & "; HOST_EXE_PATH=" & myob_exe & "; NETWORK_PROTOCOL=NONET; DRIVER_COMPLETION=DRIVER_NOPROMPT;ACCESS_TYPE=READ_WRITE;SUPPRESS_WARNINGS=FALSE; INSERT_TYPE= UPDATE_DUPLICATES; IDENTIFY_BY=RECORD_ID; KEY=" & cardID & ";"
                        End If
                    ElseIf odbc_version = "MYOAU0901" Then
                        If myob_password <> "" Then
                            Return "Driver={MYOAU0901}; TYPE=MYOB; UID=" & myob_username & "; PWD=" & myob_password & "; DATABASE=" & myob_datafile & "; HOST_EXE_PATH=" & myob_exe & "; NETWORK_PROTOCOL=NONET; DRIVER_COMPLETION=DRIVER_NOPROMPT;ACCESS_TYPE=READ_WRITE;SUPPRESS_WARNINGS=FALSE; INSERT_TYPE= UPDATE_DUPLICATES; IDENTIFY_BY=RECORD_ID; KEY=" & cardID & ";"
                        Else
                            Return "Driver={MYOAU0901}; TYPE=MYOB; UID=" & myob_username & "; DATABASE=" & myob_datafile & "; HOST_EXE_PATH=" & myob_exe & "; NETWORK_PROTOCOL=NONET; DRIVER_COMPLETION=DRIVER_NOPROMPT;ACCESS_TYPE=READ_WRITE;SUPPRESS_WARNINGS=FALSE; INSERT_TYPE= UPDATE_DUPLICATES; IDENTIFY_BY=RECORD_ID; KEY=" & cardID & ";"
                        End If
                    ElseIf odbc_version = "MYOAU1001" Then
                        If myob_password <> "" Then
                            Return "Driver={MYOAU1001}; TYPE=MYOB; UID=" & myob_username & "; PWD=" & myob_password & "; DATABASE=" & myob_datafile & "; HOST_EXE_PATH=" & myob_exe & "; NETWORK_PROTOCOL=NONET; DRIVER_COMPLETION=DRIVER_NOPROMPT;ACCESS_TYPE=READ_WRITE;SUPPRESS_WARNINGS=FALSE; INSERT_TYPE= UPDATE_DUPLICATES; IDENTIFY_BY=RECORD_ID; KEY=" & cardID & ";"
                        Else
                            Return "Driver={MYOAU1001}; TYPE=MYOB; UID=" & myob_username & "; DATABASE=" & myob_datafile & "; HOST_EXE_PATH=" & myob_exe & "; NETWORK_PROTOCOL=NONET; DRIVER_COMPLETION=DRIVER_NOPROMPT;ACCESS_TYPE=READ_WRITE;SUPPRESS_WARNINGS=FALSE; INSERT_TYPE= UPDATE_DUPLICATES; IDENTIFY_BY=RECORD_ID; KEY=" & cardID & ";"
                        End If
                    ElseIf odbc_version = "MYOB_AccountRight_2011" Then
                        If myob_password <> "" Then
                            Return "Driver={MYOB_AccountRight_2011}; TYPE=MYOB; UID=" & myob_username & "; PWD=" & myob_password & "; DATABASE=" & myob_datafile & "; HOST_EXE_PATH=" & myob_exe & "; NETWORK_PROTOCOL=NONET; DRIVER_COMPLETION=DRIVER_NOPROMPT;ACCESS_TYPE=READ_WRITE;SUPPRESS_WARNINGS=FALSE; INSERT_TYPE= UPDATE_DUPLICATES; IDENTIFY_BY=RECORD_ID; KEY=" & cardID & ";"
                        Else
                            Return "Driver={MYOB_AccountRight_2011}; TYPE=MYOB; UID=" & myob_username & "; DATABASE=" & myob_datafile & "; HOST_EXE_PATH=" & myob_exe & "; NETWORK_PROTOCOL=NONET; DRIVER_COMPLETION=DRIVER_NOPROMPT;ACCESS_TYPE=READ_WRITE;SUPPRESS_WARNINGS=FALSE; INSERT_TYPE= UPDATE_DUPLICATES; IDENTIFY_BY=RECORD_ID; KEY=" & cardID & ";"
                        End If
                    ElseIf odbc_version = "MYONZ0801" Then
                        If myob_password <> "" Then
                            Return "Driver={MYONZ0801}; TYPE=MYOB; UID=" & myob_username & "; PWD=" & myob_password & "; DATABASE=" & myob_datafile & "; HOST_EXE_PATH=" & myob_exe & "; NETWORK_PROTOCOL=NONET; DRIVER_COMPLETION=DRIVER_NOPROMPT;ACCESS_TYPE=READ_WRITE;SUPPRESS_WARNINGS=FALSE; INSERT_TYPE= UPDATE_DUPLICATES; IDENTIFY_BY=RECORD_ID; KEY=" & key & ";"
                        Else
                            Return "Driver={MYONZ0801}; TYPE=MYOB; UID=" & myob_username & "; DATABASE=" & myob_datafile & "; HOST_EXE_PATH=" & myob_exe & "; NETWORK_PROTOCOL=NONET; DRIVER_COMPLETION=DRIVER_NOPROMPT;ACCESS_TYPE=READ_WRITE;SUPPRESS_WARNINGS=FALSE; INSERT_TYPE= UPDATE_DUPLICATES; IDENTIFY_BY=RECORD_ID; KEY=" & key & ";"
                        End If
                    ElseIf odbc_version = "MYONZ0901" Then
                        If myob_password <> "" Then
                            Return "Driver={MYONZ0901}; TYPE=MYOB; UID=" & myob_username & "; PWD=" & myob_password & "; DATABASE=" & myob_datafile & "; HOST_EXE_PATH=" & myob_exe & "; NETWORK_PROTOCOL=NONET; DRIVER_COMPLETION=DRIVER_NOPROMPT;ACCESS_TYPE=READ_WRITE;SUPPRESS_WARNINGS=FALSE; INSERT_TYPE= UPDATE_DUPLICATES; IDENTIFY_BY=RECORD_ID; KEY=" & key & ";"
                        Else
                            Return "Driver={MYONZ0901}; TYPE=MYOB; UID=" & myob_username & "; DATABASE=" & myob_datafile & "; HOST_EXE_PATH=" & myob_exe & "; NETWORK_PROTOCOL=NONET; DRIVER_COMPLETION=DRIVER_NOPROMPT;ACCESS_TYPE=READ_WRITE;SUPPRESS_WARNINGS=FALSE; INSERT_TYPE= UPDATE_DUPLICATES; IDENTIFY_BY=RECORD_ID; KEY=" & key & ";"
                        End If
                    End If
                End If
            Else
                ' Any matchID other than "" or "recordID" lands here and identifies records by
                ' CARD_NAME.
                If cb_enable_verbose.Checked = False Then
                    ' Example: myobCS("x") with driver MYONZ0801, an unchecked verbose box and an
                    ' empty password returns a string ending "SUPPRESS_WARNINGS=TRUE; INSERT_TYPE=
                    ' UPDATE_DUPLICATES; IDENTIFY_BY=CARD_NAME; KEY=" followed by key and ";". The
                    ' text of matchID never appears in any returned string; only the branch it
                    ' selects matters.
                    If odbc_version = "MYOB_ODBC" Then
                        If myob_password <> "" Then
                            Return "Driver={MYOB_ODBC}; TYPE=MYOB; UID=" & myob_username & "; PWD=" & myob_password & "; DATABASE=" & myob_datafile & "; HOST_EXE_PATH=" & myob_exe & "; NETWORK_PROTOCOL=NONET; DRIVER_COMPLETION=DRIVER_NOPROMPT;ACCESS_TYPE=READ_WRITE;SUPPRESS_WARNINGS=TRUE; INSERT_TYPE= UPDATE_DUPLICATES; IDENTIFY_BY=CARD_NAME; KEY=" & cardID & ";"
                        Else
                            Return "Driver={MYOB_ODBC}; TYPE=MYOB; UID=" & myob_username & "; DATABASE=" & myob_datafile & "; HOST_EXE_PATH=" & myob_exe & "; NETWORK_PROTOCOL=NONET; DRIVER_COMPLETION=DRIVER_NOPROMPT;ACCESS_TYPE=READ_WRITE;SUPPRESS_WARNINGS=TRUE; INSERT_TYPE= UPDATE_DUPLICATES; IDENTIFY_BY=CARD_NAME; KEY=" & cardID & ";"
                        End If
                    ElseIf odbc_version = "MYOB_ODBC_AU7" Then
                        If myob_password <> "" Then
                            Return "Driver={MYOB_ODBC_AU7}; TYPE=MYOB; UID=" & myob_username & "; PWD=" & myob_password & "; DATABASE=" & myob_datafile & "; HOST_EXE_PATH=" & myob_exe & "; NETWORK_PROTOCOL=NONET; DRIVER_COMPLETION=DRIVER_NOPROMPT;ACCESS_TYPE=READ_WRITE;SUPPRESS_WARNINGS=TRUE; INSERT_TYPE= UPDATE_DUPLICATES; IDENTIFY_BY=CARD_NAME; KEY=" & cardID & ";"
                        Else
                            Return "Driver={MYOB_ODBC_AU7}; TYPE=MYOB; UID=" & myob_username & "; DATABASE=" & myob_datafile & "; HOST_EXE_PATH=" & myob_exe & "; NETWORK_PROTOCOL=NONET; DRIVER_COMPLETION=DRIVER_NOPROMPT;ACCESS_TYPE=READ_WRITE;SUPPRESS_WARNINGS=TRUE; INSERT_TYPE= UPDATE_DUPLICATES; IDENTIFY_BY=CARD_NAME; KEY=" & cardID & ";"
                        End If
                    ElseIf odbc_version = "MYOAU0801" Then
                        If myob_password <> "" Then
                            Return "Driver={MYOAU0801}; TYPE=MYOB; UID=" & myob_username & "; PWD=" & myob_password & "; DATABASE=" & myob_datafile & "; HOST_EXE_PATH=" & myob_exe & "; NETWORK_PROTOCOL=NONET; DRIVER_COMPLETION=DRIVER_NOPROMPT;ACCESS_TYPE=READ_WRITE;SUPPRESS_WARNINGS=TRUE; INSERT_TYPE= UPDATE_DUPLICATES; IDENTIFY_BY=CARD_NAME; KEY=" & cardID & ";"
                        Else
                            Return "Driver={MYOAU0801}; TYPE=MYOB; UID=" & myob_username & "; DATABASE=" & myob_datafile & "; HOST_EXE_PATH=" & myob_exe & "; NETWORK_PROTOCOL=NONET; DRIVER_COMPLETION=DRIVER_NOPROMPT;ACCESS_TYPE=READ_WRITE;SUPPRESS_WARNINGS=TRUE; INSERT_TYPE= UPDATE_DUPLICATES; IDENTIFY_BY=CARD_NAME; KEY=" & cardID & ";"
                        End If
                    ElseIf odbc_version = "MYOAU0901" Then
                        If myob_password <> "" Then
                            Return "Driver={MYOAU0901}; TYPE=MYOB; UID=" & myob_username & "; PWD=" & myob_password & "; DATABASE=" & myob_datafile & "; HOST_EXE_PATH=" & myob_exe & "; NETWORK_PROTOCOL=NONET; DRIVER_COMPLETION=DRIVER_NOPROMPT;ACCESS_TYPE=READ_WRITE;SUPPRESS_WARNINGS=TRUE; INSERT_TYPE= UPDATE_DUPLICATES; IDENTIFY_BY=CARD_NAME; KEY=" & cardID & ";"
                        Else
                            Return "Driver={MYOAU0901}; TYPE=MYOB; UID=" & myob_username & "; DATABASE=" & myob_datafile & "; HOST_EXE_PATH=" & myob_exe & "; NETWORK_PROTOCOL=NONET; DRIVER_COMPLETION=DRIVER_NOPROMPT;ACCESS_TYPE=READ_WRITE;SUPPRESS_WARNINGS=TRUE; INSERT_TYPE= UPDATE_DUPLICATES; IDENTIFY_BY=CARD_NAME; KEY=" & cardID & ";"
                        End If
                    ElseIf odbc_version = "MYOAU1001" Then
                        If myob_password <> "" Then
                            Return "Driver={MYOAU1001}; TYPE=MYOB; UID=" & myob_username & "; PWD=" & myob_password & "; DATABASE=" & myob_datafile & "; HOST_EXE_PATH=" & myob_exe & "; NETWORK_PROTOCOL=NONET; DRIVER_COMPLETION=DRIVER_NOPROMPT;ACCESS_TYPE=READ_WRITE;SUPPRESS_WARNINGS=TRUE; INSERT_TYPE= UPDATE_DUPLICATES; IDENTIFY_BY=CARD_NAME; KEY=" & cardID & ";"
                        Else
                            Return "Driver={MYOAU1001}; TYPE=MYOB; UID=" & myob_username & "; DATABASE=" & myob_datafile & "; HOST_EXE_PATH=" & myob_exe & "; NETWORK_PROTOCOL=NONET; DRIVER_COMPLETION=DRIVER_NOPROMPT;ACCESS_TYPE=READ_WRITE;SUPPRESS_WARNINGS=TRUE; INSERT_TYPE= UPDATE_DUPLICATES; IDENTIFY_BY=CARD_NAME; KEY=" & cardID & ";"
                        End If
                    ElseIf odbc_version = "MYOB_AccountRight_2011" Then
                        If myob_password <> "" Then
                            Return "Driver={MYOB_AccountRight_2011}; TYPE=MYOB; UID=" & myob_username & "; PWD=" & myob_password & "; DATABASE=" & myob_datafile & "; HOST_EXE_PATH=" & myob_exe & "; NETWORK_PROTOCOL=NONET; DRIVER_COMPLETION=DRIVER_NOPROMPT;ACCESS_TYPE=READ_WRITE;SUPPRESS_WARNINGS=TRUE; INSERT_TYPE= UPDATE_DUPLICATES; IDENTIFY_BY=CARD_NAME; KEY=" & cardID & ";"
                        Else
                            Return "Driver={MYOB_AccountRight_2011}; TYPE=MYOB; UID=" & myob_username & "; DATABASE=" & myob_datafile & "; HOST_EXE_PATH=" & myob_exe & "; NETWORK_PROTOCOL=NONET; DRIVER_COMPLETION=DRIVER_NOPROMPT;ACCESS_TYPE=READ_WRITE;SUPPRESS_WARNINGS=TRUE; INSERT_TYPE= UPDATE_DUPLICATES; IDENTIFY_BY=CARD_NAME; KEY=" & cardID & ";"
                        End If
                    ElseIf odbc_version = "MYONZ0801" Then
                        If myob_password <> "" Then
                            Return "Driver={MYONZ0801}; TYPE=MYOB; UID=" & myob_username & "; PWD=" & myob_password & "; DATABASE=" & myob_datafile & "; HOST_EXE_PATH=" & myob_exe & "; NETWORK_PROTOCOL=NONET; DRIVER_COMPLETION=DRIVER_NOPROMPT;ACCESS_TYPE=READ_WRITE;SUPPRESS_WARNINGS=TRUE; INSERT_TYPE= UPDATE_DUPLICATES; IDENTIFY_BY=CARD_NAME; KEY=" & key & ";"
                        Else
                            Return "Driver={MYONZ0801}; TYPE=MYOB; UID=" & myob_username & "; DATABASE=" & myob_datafile & "; HOST_EXE_PATH=" & myob_exe & "; NETWORK_PROTOCOL=NONET; DRIVER_COMPLETION=DRIVER_NOPROMPT;ACCESS_TYPE=READ_WRITE;SUPPRESS_WARNINGS=TRUE; INSERT_TYPE= UPDATE_DUPLICATES; IDENTIFY_BY=CARD_NAME; KEY=" & key & ";"
                        End If
                    ElseIf odbc_version = "MYONZ0901" Then
                        If myob_password <> "" Then
                            Return "Driver={MYONZ0901}; TYPE=MYOB; UID=" & myob_username & "; PWD=" & myob_password & "; DATABASE=" & myob_datafile & "; HOST_EXE_PATH=" & myob_exe & "; NETWORK_PROTOCOL=NONET; DRIVER_COMPLETION=DRIVER_NOPROMPT;ACCESS_TYPE=READ_WRITE;SUPPRESS_WARNINGS=TRUE; INSERT_TYPE= UPDATE_DUPLICATES; IDENTIFY_BY=CARD_NAME; KEY=" & key & ";"
                        Else
                            Return "Driver={MYONZ0901}; TYPE=MYOB; UID=" & myob_username & "; DATABASE=" & myob_datafile & "; HOST_EXE_PATH=" & myob_exe & "; NETWORK_PROTOCOL=NONET; DRIVER_COMPLETION=DRIVER_NOPROMPT;ACCESS_TYPE=READ_WRITE;SUPPRESS_WARNINGS=TRUE; INSERT_TYPE= UPDATE_DUPLICATES; IDENTIFY_BY=CARD_NAME; KEY=" & key & ";"
                        End If
                    End If
                Else
                    ' Example: myobCS("name") with driver MYOAU1001, a ticked verbose box and
                    ' password "pw" returns a string ending "SUPPRESS_WARNINGS=FALSE; INSERT_TYPE=
                    ' UPDATE_DUPLICATES; IDENTIFY_BY=CARD_NAME; KEY=" followed by cardID and ";".
                    ' This is the last block, so a driver name missing from it falls through to
                    ' the final empty return.
                    If odbc_version = "MYOB_ODBC" Then
                        If myob_password <> "" Then
                            Return "Driver={MYOB_ODBC}; TYPE=MYOB; UID=" & myob_username & "; PWD=" & myob_password & "; DATABASE=" & myob_datafile & "; HOST_EXE_PATH=" & myob_exe & "; NETWORK_PROTOCOL=NONET; DRIVER_COMPLETION=DRIVER_NOPROMPT;ACCESS_TYPE=READ_WRITE;SUPPRESS_WARNINGS=FALSE; INSERT_TYPE= UPDATE_DUPLICATES; IDENTIFY_BY=CARD_NAME; KEY=" & cardID & ";"
                        Else
                            Return "Driver={MYOB_ODBC}; TYPE=MYOB; UID=" & myob_username & "; DATABASE=" & myob_datafile & "; HOST_EXE_PATH=" & myob_exe & "; NETWORK_PROTOCOL=NONET; DRIVER_COMPLETION=DRIVER_NOPROMPT;ACCESS_TYPE=READ_WRITE;SUPPRESS_WARNINGS=FALSE; INSERT_TYPE= UPDATE_DUPLICATES; IDENTIFY_BY=CARD_NAME; KEY=" & cardID & ";"
                        End If
                    ElseIf odbc_version = "MYOB_ODBC_AU7" Then
                        If myob_password <> "" Then
                            Return "Driver={MYOB_ODBC_AU7}; TYPE=MYOB; UID=" & myob_username & "; PWD=" & myob_password & "; DATABASE=" & myob_datafile & "; HOST_EXE_PATH=" & myob_exe & "; NETWORK_PROTOCOL=NONET; DRIVER_COMPLETION=DRIVER_NOPROMPT;ACCESS_TYPE=READ_WRITE;SUPPRESS_WARNINGS=FALSE; INSERT_TYPE= UPDATE_DUPLICATES; IDENTIFY_BY=CARD_NAME; KEY=" & cardID & ";"
                        Else
                            Return "Driver={MYOB_ODBC_AU7}; TYPE=MYOB; UID=" & myob_username & "; DATABASE=" & myob_datafile & "; HOST_EXE_PATH=" & myob_exe & "; NETWORK_PROTOCOL=NONET; DRIVER_COMPLETION=DRIVER_NOPROMPT;ACCESS_TYPE=READ_WRITE;SUPPRESS_WARNINGS=FALSE; INSERT_TYPE= UPDATE_DUPLICATES; IDENTIFY_BY=CARD_NAME; KEY=" & cardID & ";"
                        End If
                    ElseIf odbc_version = "MYOAU0801" Then
                        If myob_password <> "" Then
                            Return "Driver={MYOAU0801}; TYPE=MYOB; UID=" & myob_username & "; PWD=" & myob_password & "; DATABASE=" & myob_datafile & "; HOST_EXE_PATH=" & myob_exe & "; NETWORK_PROTOCOL=NONET; DRIVER_COMPLETION=DRIVER_NOPROMPT;ACCESS_TYPE=READ_WRITE;SUPPRESS_WARNINGS=FALSE; INSERT_TYPE= UPDATE_DUPLICATES; IDENTIFY_BY=CARD_NAME; KEY=" & cardID & ";"
                        Else
                            Return "Driver={MYOAU0801}; TYPE=MYOB; UID=" & myob_username & "; DATABASE=" & myob_datafile & "; HOST_EXE_PATH=" & myob_exe & "; NETWORK_PROTOCOL=NONET; DRIVER_COMPLETION=DRIVER_NOPROMPT;ACCESS_TYPE=READ_WRITE;SUPPRESS_WARNINGS=FALSE; INSERT_TYPE= UPDATE_DUPLICATES; IDENTIFY_BY=CARD_NAME; KEY=" & cardID & ";"
                        End If
                    ElseIf odbc_version = "MYOAU0901" Then
                        If myob_password <> "" Then
                            Return "Driver={MYOAU0901}; TYPE=MYOB; UID=" & myob_username & "; PWD=" & myob_password & "; DATABASE=" & myob_datafile & "; HOST_EXE_PATH=" & myob_exe & "; NETWORK_PROTOCOL=NONET; DRIVER_COMPLETION=DRIVER_NOPROMPT;ACCESS_TYPE=READ_WRITE;SUPPRESS_WARNINGS=FALSE; INSERT_TYPE= UPDATE_DUPLICATES; IDENTIFY_BY=CARD_NAME; KEY=" & cardID & ";"
                        Else
                            Return "Driver={MYOAU0901}; TYPE=MYOB; UID=" & myob_username & "; DATABASE=" & myob_datafile & "; HOST_EXE_PATH=" & myob_exe & "; NETWORK_PROTOCOL=NONET; DRIVER_COMPLETION=DRIVER_NOPROMPT;ACCESS_TYPE=READ_WRITE;SUPPRESS_WARNINGS=FALSE; INSERT_TYPE= UPDATE_DUPLICATES; IDENTIFY_BY=CARD_NAME; KEY=" & cardID & ";"
                        End If
                    ElseIf odbc_version = "MYOAU1001" Then
                        If myob_password <> "" Then
                            Return "Driver={MYOAU1001}; TYPE=MYOB; UID=" & myob_username & "; PWD=" & myob_password & "; DATABASE=" & myob_datafile & "; HOST_EXE_PATH=" & myob_exe & "; NETWORK_PROTOCOL=NONET; DRIVER_COMPLETION=DRIVER_NOPROMPT;ACCESS_TYPE=READ_WRITE;SUPPRESS_WARNINGS=FALSE; INSERT_TYPE= UPDATE_DUPLICATES; IDENTIFY_BY=CARD_NAME; KEY=" & cardID & ";"
                        Else
                            Return "Driver={MYOAU1001}; TYPE=MYOB; UID=" & myob_username & "; DATABASE=" & myob_datafile & "; HOST_EXE_PATH=" & myob_exe & "; NETWORK_PROTOCOL=NONET; DRIVER_COMPLETION=DRIVER_NOPROMPT;ACCESS_TYPE=READ_WRITE;SUPPRESS_WARNINGS=FALSE; INSERT_TYPE= UPDATE_DUPLICATES; IDENTIFY_BY=CARD_NAME; KEY=" & cardID & ";"
                        End If
                    ElseIf odbc_version = "MYOB_AccountRight_2011" Then
                        If myob_password <> "" Then
                            Return "Driver={MYOB_AccountRight_2011}; TYPE=MYOB; UID=" & myob_username & "; PWD=" & myob_password & "; DATABASE=" & myob_datafile & "; HOST_EXE_PATH=" & myob_exe & "; NETWORK_PROTOCOL=NONET; DRIVER_COMPLETION=DRIVER_NOPROMPT;ACCESS_TYPE=READ_WRITE;SUPPRESS_WARNINGS=FALSE; INSERT_TYPE= UPDATE_DUPLICATES; IDENTIFY_BY=CARD_NAME; KEY=" & cardID & ";"
                        Else
                            Return "Driver={MYOB_AccountRight_2011}; TYPE=MYOB; UID=" & myob_username & "; DATABASE=" & myob_datafile & "; HOST_EXE_PATH=" & myob_exe & "; NETWORK_PROTOCOL=NONET; DRIVER_COMPLETION=DRIVER_NOPROMPT;ACCESS_TYPE=READ_WRITE;SUPPRESS_WARNINGS=FALSE; INSERT_TYPE= UPDATE_DUPLICATES; IDENTIFY_BY=CARD_NAME; KEY=" & cardID & ";"
                        End If
                    ElseIf odbc_version = "MYONZ0801" Then
                        If myob_password <> "" Then
                            Return "Driver={MYONZ0801}; TYPE=MYOB; UID=" & myob_username & "; PWD=" & myob_password & "; DATABASE=" & myob_datafile & "; HOST_EXE_PATH=" & myob_exe & "; NETWORK_PROTOCOL=NONET; DRIVER_COMPLETION=DRIVER_NOPROMPT;ACCESS_TYPE=READ_WRITE;SUPPRESS_WARNINGS=FALSE; INSERT_TYPE= UPDATE_DUPLICATES; IDENTIFY_BY=CARD_NAME; KEY=" & key & ";"
                        Else
                            Return "Driver={MYONZ0801}; TYPE=MYOB; UID=" & myob_username & "; DATABASE=" & myob_datafile & "; HOST_EXE_PATH=" & myob_exe & "; NETWORK_PROTOCOL=NONET; DRIVER_COMPLETION=DRIVER_NOPROMPT;ACCESS_TYPE=READ_WRITE;SUPPRESS_WARNINGS=FALSE; INSERT_TYPE= UPDATE_DUPLICATES; IDENTIFY_BY=CARD_NAME; KEY=" & key & ";"
                        End If
                    ElseIf odbc_version = "MYONZ0901" Then
                        If myob_password <> "" Then
                            Return "Driver={MYONZ0901}; TYPE=MYOB; UID=" & myob_username & "; PWD=" & myob_password & "; DATABASE=" & myob_datafile & "; HOST_EXE_PATH=" & myob_exe & "; NETWORK_PROTOCOL=NONET; DRIVER_COMPLETION=DRIVER_NOPROMPT;ACCESS_TYPE=READ_WRITE;SUPPRESS_WARNINGS=FALSE; INSERT_TYPE= UPDATE_DUPLICATES; IDENTIFY_BY=CARD_NAME; KEY=" & key & ";"
                        Else
                            Return "Driver={MYONZ0901}; TYPE=MYOB; UID=" & myob_username & "; DATABASE=" & myob_datafile & "; HOST_EXE_PATH=" & myob_exe & "; NETWORK_PROTOCOL=NONET; DRIVER_COMPLETION=DRIVER_NOPROMPT;ACCESS_TYPE=READ_WRITE;SUPPRESS_WARNINGS=FALSE; INSERT_TYPE= UPDATE_DUPLICATES; IDENTIFY_BY=CARD_NAME; KEY=" & key & ";"
                        End If
                    End If
                End If
            End If
        End If

        ' Reached only when odbc_version holds a value that no branch above lists, for example one
        ' set elsewhere before this call. Callers then get an empty string, as they do when the
        ' 2011 driver is refused.
        Return ""
    End Function
End Class
