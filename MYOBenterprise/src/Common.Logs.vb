Imports System.Collections.Generic
Imports System.Xml
Imports System.IO
Imports System.Linq
Imports IniParser
Imports System.Net
Imports System.Net.Security
Imports System.Security
Imports System.Security.Permissions
Imports System.Security.Cryptography.X509Certificates
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Management
Partial Public Class Common

    ''' <summary>
    ''' Builds an XML request in memory and returns the raw XML reply as text, or "" on any failure.
    ''' The request has a Details root, then a Login element with User and Pass, then an element
    ''' named after type that holds the search term. Setting ServerCertificateValidationCallback is
    ''' process-wide, so ValidateCertificate also judges every later HTTPS request in the
    ''' application, not only this one.
    ''' </summary>
    Public Function getXMLOnly(type As String, thisName As String)
        Dim line As String = ""
        Try
            System.Net.ServicePointManager.ServerCertificateValidationCallback = AddressOf ValidateCertificate

            ' DoEvents lets the form repaint, so the new status text shows before the blocking
            ' request starts.
            AccountingLinkMain.lbl_action.Text = "Loading " & type & " from talreVo"
            System.Windows.Forms.Application.DoEvents()

            Dim mem As New MemoryStream
            Dim resp As String
            Dim writer As XmlWriter = XmlWriter.Create(mem)

            writer.WriteStartElement("Details")
            writer.WriteStartElement("Login")

            writer.WriteElementString("User", AccountingLinkMain.txt_talrevo_username.Text)
            writer.WriteElementString("Pass", AccountingLinkMain.txt_talrevo_password.Text)
            ' CompanyID goes in one of two places: inside Login when set_for is "L" or "S", or
            ' inside the type element when set_for is "E". When set_for is any other value it is
            ' left out.
            If AccountingLinkMain.set_for = "L" Or AccountingLinkMain.set_for = "S" Then
                writer.WriteElementString("CompanyID", AccountingLinkMain.txt_talrevo_server.Text)
            End If
            writer.WriteEndElement()

            writer.WriteStartElement(type)
            ' fix_sql doubles each single quote in the search text. For example, O'Neil is sent as
            ' O''Neil.
            writer.WriteElementString("Search", fix_sql(thisName))
            If AccountingLinkMain.set_for = "E" Then
                writer.WriteElementString("CompanyID", AccountingLinkMain.company_ID)
            End If
            writer.WriteEndElement()

            writer.WriteEndElement()

            ' Close flushes the writer into mem, so the stream holds the whole document before it
            ' is handed to the request call below.
            writer.Close()

            resp = getsimPROResponse(mem, False, "", "", Nothing, True, False, False)

            ' Drops anything before the first "<". If there is no "<", IndexOf gives -1, Substring
            ' throws, and the Catch returns "".
            resp = resp.Substring(resp.IndexOf("<"))

            ' If the reply's third line already holds the closing tag for type, the element is
            ' treated as having no results and "" is returned. A reply with fewer than three lines
            ' throws when indexed and also ends in the Catch.
            Dim resp_split() As String = Split(resp, vbCrLf)
            If InStr(resp_split(2), "</" & type & ">") Then
                Return ""
            End If

            line = resp

        Catch ex As Exception
            Return ""
        End Try
        Return line
    End Function

    ''' <summary>
    ''' Appends one line to debug.txt in the settings folder. The file is created if it does not
    ''' exist. The function always returns True.
    ''' </summary>
    Function write_debug(line As String)
        Dim logfile As New StreamWriter(AccountingLinkMain.settingsPath & "\debug.txt", True)
        logfile.WriteLine(line)
        logfile.Close()
        Return True
    End Function

    Function write_importlog(line As String)
        ' When companies are listed, the log name gets the selected company with spaces turned
        ' into underscores. For example, "North Branch" adds the suffix "_North_Branch". With an
        ' empty list, the shared log file without a suffix is used.
        If AccountingLinkMain.cb_talrevo_company.Items.Count > 0 Then
            Dim thisIndex As Integer = AccountingLinkMain.cb_talrevo_company.SelectedIndex
            Dim thisCompany As String = AccountingLinkMain.cb_talrevo_company.Items(thisIndex).ToString()
            Dim logfile As New StreamWriter(AccountingLinkMain.settingsPath & "\talreVo_to_MYOB_importlog_" & thisCompany.Replace(" ", "_") & ".txt", True)
            logfile.WriteLine(line)
            logfile.Close()
        Else
            Dim logfile As New StreamWriter(AccountingLinkMain.settingsPath & "\talreVo_to_MYOB_importlog.txt", True)
            logfile.WriteLine(line)
            logfile.Close()
        End If
        Return True
    End Function

    ''' <summary>
    ''' Turns the entity codes produced by replace_chars back into characters, and turns "&lt;br
    ''' /&gt;" into a space. Passing specialonly as True skips that step and only strips unwanted
    ''' characters. A Nothing input is returned as Nothing.
    ''' </summary>
    Function remove_tags(line As String, Optional specialonly As Boolean = False)
        Try
            If Not line Is Nothing Then
                If specialonly = False Then
                    line = line.Replace("&#039;", "'")
                    line = line.Replace("&quot;", Chr(34))
                    line = line.Replace("&amp;", "&")
                    line = line.Replace("&lt;", "<")
                    line = line.Replace("&gt;", ">")
                    line = line.Replace("&#96;", "`")
                    line = line.Replace("&#35;", "#")
                    line = line.Replace("&#37;", "%")
                    line = line.Replace("&#94;", "^")
                    line = line.Replace("&#33;", "!")
                    line = line.Replace("&#45;", "-")
                    line = line.Replace("&#44;", ",")
                    line = line.Replace("&#47;", "/")
                    line = line.Replace("&#61;", "=")
                    line = line.Replace("&#64;", "@")
                    line = line.Replace("&#63;", "?")
                    line = line.Replace("<br />", " ")
                End If

                'remove invisible characters
                For x = 0 To 9
                    line = line.Replace(Chr(x), "")
                Next
                For x = 11 To 12
                    line = line.Replace(Chr(x), "")
                Next
                For x = 14 To 31
                    line = line.Replace(Chr(x), "")
                Next

                line = line.Replace(Chr(127), "")
                ' Chr maps codes 128 to 255 through the current ANSI code page, so the characters
                ' removed here depend on the machine's code page.
                For x = 128 To 255
                    line = line.Replace(Chr(x), "")
                Next

                ' Pipes are turned into hyphens, so a cleaned value can never contain a "|".
                line = line.Replace("|", "-")
            End If
        Catch ex As Exception

        End Try

        Return line
    End Function

    ''' <summary>
    ''' Escapes text for use inside a single-quoted SQL literal by doubling each quote. Nothing
    ''' passes through unchanged, and any error returns the input as it was.
    ''' </summary>
    Function fix_sql(sql As String)
        Dim ret As String = sql
        Try
            If Not ret Is Nothing Then
                ret = ret.Replace("'", "''")
            End If
        Catch ex As Exception

        End Try
        Return ret
    End Function

    ''' <summary>
    ''' Encodes punctuation as HTML entities, which remove_tags turns back into characters. The
    ''' Replace calls run in sequence, so each one works on the output of the one before it.
    ''' </summary>
    Function replace_chars(line As String)
        line = line.Replace("'", "&#039;")
        line = line.Replace(Chr(34), "&quot;")
        line = line.Replace("&", "&amp;")
        line = line.Replace("<", "&lt;")
        line = line.Replace(">", "&gt;")
        line = line.Replace("`", "&#96;")
        line = line.Replace("#", "&#35;")
        line = line.Replace("%", "&#37;")
        line = line.Replace("^", "&#94;")
        line = line.Replace("!", "&#33;")
        line = line.Replace("-", "&#45;")
        line = line.Replace(",", "&#44;")
        line = line.Replace("/", "&#47;")
        line = line.Replace("=", "&#61;")
        line = line.Replace("@", "&#64;")
        line = line.Replace("?", "&#63;")
        Return line
    End Function

    ''' <summary>
    ''' BaseDirectory ends with a path separator, so removing the last character gives the folder
    ''' path without the trailing separator.
    ''' </summary>
    Function get_path()
        Dim path As String = System.AppDomain.CurrentDomain.BaseDirectory()
        Return path.Substring(0, path.Length - 1)
    End Function

    ''' <summary>
    ''' Shows only the history lines whose second " :: " field, once trimmed, matches one of the
    ''' tags for the chosen filter. For example, "time :: [error] :: text" gives "[error]", which
    ''' filter 4 keeps. Filter 0 shows the unfiltered box and skips the rebuild.
    ''' </summary>
    Sub filterLogs()
        ' The full history text is saved before filtering, so the filter always works from the
        ' complete log and never from a filtered result.
        AccountingLinkMain.holdLog = AccountingLinkMain.txt_history.Text

        Dim txt_arr As New ArrayList
        Dim t_show As Boolean = True
        Select Case AccountingLinkMain.cb_history_filter.SelectedIndex
            Case 0 'all
                AccountingLinkMain.txt_history.Visible = True
                AccountingLinkMain.txt_filtered.Visible = False
                t_show = False
            Case 1 'transaction_success
                AccountingLinkMain.txt_filtered.Visible = True
                AccountingLinkMain.txt_history.Visible = False
                txt_arr.Add("[tran_success]")
                txt_arr.Add("[tran_ver_success]")
                txt_arr.Add("[tran_flag_success]")
            Case 2 'transaction_failed
                AccountingLinkMain.txt_filtered.Visible = True
                AccountingLinkMain.txt_history.Visible = False
                txt_arr.Add("[tran_fail]")
                txt_arr.Add("[tran_ver_fail]")
                txt_arr.Add("[tran_flag_fail]")
            Case 3 'validation warning
                AccountingLinkMain.txt_filtered.Visible = True
                AccountingLinkMain.txt_history.Visible = False
                txt_arr.Add("[warning]")
            Case 4 'app error
                AccountingLinkMain.txt_filtered.Visible = True
                AccountingLinkMain.txt_history.Visible = False
                txt_arr.Add("[error]")
                txt_arr.Add("[app_warning]")
            Case 5 'app info
                AccountingLinkMain.txt_filtered.Visible = True
                AccountingLinkMain.txt_history.Visible = False
                txt_arr.Add("[app_info]")
        End Select

        Try
            If t_show Then
                Dim return_str As String = ""
                AccountingLinkMain.txt_filtered.Clear()
                ' Lines are split on line feed alone, so a line keeps any carriage return before
                ' the break. Lines with no " :: " separator never match a tag.
                Dim logs() As String = AccountingLinkMain.holdLog.Split(Chr(10))
                For Each line In logs
                    Dim columns As String() = line.Split(New String() {" :: "}, StringSplitOptions.None)
                    If columns.Length > 1 Then
                        If txt_arr.Contains(columns(1).Trim()) Then
                            return_str &= line & vbCrLf
                        End If
                    End If
                Next

                AccountingLinkMain.txt_filtered.AppendText(return_str)
            End If
        Catch ex As Exception

        End Try

    End Sub

    Sub filterALLLogFiles()
        For Each f As String In Directory.GetFiles(AccountingLinkMain.Log_file_Dir, "*.log")
        Next
    End Sub

    ''' <summary>
    ''' Does a case-sensitive substring search through the saved history. An empty search box shows
    ''' the full history. IndexOf("") returns 0, so the hidden filtered box then receives every
    ''' line.
    ''' </summary>
    Sub filterLogsText()
        AccountingLinkMain.holdLog = AccountingLinkMain.txt_history.Text
        If Not AccountingLinkMain.TextBox1.Text = "" Then
            AccountingLinkMain.txt_history.Visible = False
            AccountingLinkMain.txt_filtered.Visible = True
        Else
            AccountingLinkMain.txt_history.Visible = True
            AccountingLinkMain.txt_filtered.Visible = False
        End If

        Dim return_str As String = ""
        AccountingLinkMain.txt_filtered.Clear()
        Dim logs() As String = AccountingLinkMain.holdLog.Split(Chr(10))
        For Each line In logs
            If line.IndexOf(AccountingLinkMain.TextBox1.Text) >= 0 Then
                return_str &= line & vbCrLf
            End If
        Next

        AccountingLinkMain.txt_filtered.AppendText(return_str)
    End Sub

    ''' <summary>
    ''' Builds a year-month-day stamp with a zero-padded month and day. For example, month 3 and day
    ''' 5 become "03" and "05". The Replace calls below leave this format unchanged.
    ''' </summary>
    Function getLogFileName()
        Dim logFileName As String
        Dim month = Now.Month.ToString
        If month.Length = 1 Then
            month = "0" + month
        End If
        Dim day = Now.Day().ToString
        If day.Length = 1 Then
            day = "0" + day
        End If
        Dim year = Now.Year().ToString
        Dim tempString As String = year + "-" + month + "-" + day


        tempString = tempString.Replace("/", "-")
        tempString = tempString.Replace(":", "-")


        logFileName = tempString

        Return logFileName
    End Function

    ''' <summary>
    ''' Loads only the file Logs\&lt;stamp&gt;.log for the current day. If that file is absent, the
    ''' history box and date label keep their old contents.
    ''' </summary>
    Sub openLogFile()

        Dim tempString As String = getLogFileName()

        'check if log file for that day exists
        If File.Exists(AccountingLinkMain.settingsPath & "\Logs\" & tempString & ".log") Then
            AccountingLinkMain.txt_history.Clear()
            Dim mostRecent As String = AccountingLinkMain.settingsPath & "\Logs\" & tempString & ".log"
            mostRecent = System.IO.Path.GetFileName(mostRecent)
            Try
                ' Removing the last 4 characters strips ".log", leaving the stamp for CDate to
                ' parse. If parsing fails, the raw file name is shown instead.
                AccountingLinkMain.lbl_logDate.Text = FormatDateTime(CDate(mostRecent.Substring(0, mostRecent.Length - 4)), DateFormat.ShortDate)
            Catch ex As Exception
                AccountingLinkMain.lbl_logDate.Text = mostRecent
            End Try

            'check if log file for that day exists
            AccountingLinkMain.cb_history_filter.SelectedIndex = 0
            If File.Exists(AccountingLinkMain.settingsPath & "\Logs\" & tempString & ".log") Then
                Dim MyFile As System.IO.StreamReader
                MyFile = System.IO.File.OpenText(AccountingLinkMain.settingsPath & "\Logs\" & tempString & ".log")
                AccountingLinkMain.txt_history.AppendText(MyFile.ReadToEnd)
                MyFile.Close()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Replaces only the first occurrence. For example, text "a-b-c" with search "-" and replace
    ''' "+" finds pos 1 and returns "a+b-c". If search is not found, the text comes back unchanged.
    ''' </summary>
    Function ReplaceFirst(ByVal text As String, ByVal search As String, ByVal replace As String) As String
        Dim pos As Integer = text.IndexOf(search)
        If pos < 0 Then
            Return text
        Else
            Return text.Substring(0, pos) & replace & text.Substring(pos + search.Length)
        End If
    End Function

    ''' <summary>
    ''' Fills cb_hosts and hostKeys in parallel from the HOSTS section. Item i of cb_hosts pairs
    ''' with key i of hostKeys, and getHostKey relies on that pairing. theHost ends up holding the
    ''' last host listed.
    ''' </summary>
    Sub fillMultiHostDropdown()
        AccountingLinkMain.hostKeys.Clear()
        AccountingLinkMain.cb_hosts.Items.Clear()

        Dim theHost As String = ""
        If AccountingLinkMain.parsedData.Sections.ContainsSection("HOSTS") Then
            For Each keyData As KeyData In AccountingLinkMain.parsedData.Item("HOSTS")
                AccountingLinkMain.cb_hosts.Items.Add(keyData.Value)
                AccountingLinkMain.hostKeys.Add(keyData.KeyName)
                theHost = keyData.Value
            Next
        End If
        AccountingLinkMain.isMultiHost = AccountingLinkMain.cb_hosts.Items.Count > 1
        Dim savedHostID As String = AccountingLinkMain.parsedData.Item("LOGIN").Item("HOSTID")
        AccountingLinkMain.cb_hosts.SelectedIndex = 0

        ' Selects the host saved as HOSTID in LOGIN. If that key is not listed, IndexOf gives -1
        ' and the selection is cleared.
        AccountingLinkMain.cb_hosts.SelectedIndex = AccountingLinkMain.hostKeys.IndexOf(savedHostID)

        ' With more than one host the user picks from the dropdown. With one host or none, the
        ' dropdown is hidden and a label shows theHost instead.
        If AccountingLinkMain.cb_hosts.Items.Count > 1 Then
            AccountingLinkMain.cb_hosts.Enabled = True
            AccountingLinkMain.cb_hosts.Visible = True
            AccountingLinkMain.lbl_talrevo_host_address.Visible = False
        Else
            AccountingLinkMain.cb_hosts.Enabled = False
            AccountingLinkMain.cb_hosts.Visible = False
            AccountingLinkMain.lbl_talrevo_host_address.Visible = True
            AccountingLinkMain.lbl_talrevo_host_address.Text = theHost
        End If
    End Sub

    ''' <summary>
    ''' Turns off the buttons that start data, save or connection work, so they cannot be clicked
    ''' while an operation is running. enable_buttons turns them back on.
    ''' </summary>
    Function disable_buttons()
        AccountingLinkMain.btn_post_data.Enabled = False
        AccountingLinkMain.btn_load_data.Enabled = False
        AccountingLinkMain.btn_search_data.Enabled = False
        AccountingLinkMain.btn_exit.Enabled = False
        AccountingLinkMain.btn_setup_exit.Enabled = False
        AccountingLinkMain.btn_save_settings.Enabled = False
        AccountingLinkMain.btn_test_connection.Enabled = False
        Return True
    End Function

    Function enable_buttons()
        ' The post button stays off while Data_Exists is "No". Every other button disabled above
        ' is turned back on without a condition.
        If Not AccountingLinkMain.Data_Exists = "No" Then
            AccountingLinkMain.btn_post_data.Enabled = True
        End If
        AccountingLinkMain.btn_load_data.Enabled = True
        AccountingLinkMain.btn_search_data.Enabled = True
        AccountingLinkMain.btn_exit.Enabled = True
        AccountingLinkMain.btn_setup_exit.Enabled = True
        AccountingLinkMain.btn_save_settings.Enabled = True
        AccountingLinkMain.btn_test_connection.Enabled = True
        Return True
    End Function

    ''' <summary>
    ''' Returns True only when VERSION/RUNONCE parses as false, for example "False" or "0". A true
    ''' value, a missing key or an unparseable value returns False.
    ''' </summary>
    Function checkRunOnce()
        Try
            Dim RUNONCE As String = AccountingLinkMain.parsedData.Item("VERSION").Item("RUNONCE").ToString
            Return Not CBool(RUNONCE)
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Creates the section and key when they are missing, sets the value, and writes the whole
    ''' settings file at once, so every call saves to disk. Errors are swallowed: if SaveFile fails,
    ''' the in-memory value is still changed but the file is not.
    ''' </summary>
    Sub iniSave(section As String, keyVal As String, val As String)
        Try

            If Not AccountingLinkMain.parsedData.Sections.ContainsSection(section.ToString) Then
                AccountingLinkMain.parsedData.Sections.AddSection(section.ToString)
            End If

            If Not AccountingLinkMain.parsedData.Item(section.ToString).ContainsKey(keyVal.ToString) Then
                AccountingLinkMain.parsedData.Item(section.ToString).AddKey(keyVal.ToString)
            End If

            AccountingLinkMain.parsedData.Item(section.ToString).Item(keyVal.ToString) = val

            AccountingLinkMain.parser.SaveFile(AccountingLinkMain.settingsPath & "\" & AccountingLinkMain.settingsFileName, AccountingLinkMain.parsedData)

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Reloads parsedData from disk on every call, which discards in-memory changes that were never
    ''' saved. If the requested section lacks the key, or the section is missing, the same key is
    ''' read from LINK instead. Otherwise the result is "".
    ''' </summary>
    Function iniLoad(section As String, keyVal As String)
        Dim line As String = ""
        Try

            AccountingLinkMain.parsedData = AccountingLinkMain.parser.LoadFile(AccountingLinkMain.settingsPath & "\" & AccountingLinkMain.settingsFileName)

            If AccountingLinkMain.parsedData.Sections.ContainsSection(section) Then
                If AccountingLinkMain.parsedData.Item(section).ContainsKey(keyVal) Then
                    line = AccountingLinkMain.parsedData.Item(section).Item(keyVal)
                    Return line
                Else
                    If AccountingLinkMain.parsedData.Item("LINK").ContainsKey(keyVal) Then
                        line = AccountingLinkMain.parsedData.Item("LINK").Item(keyVal)
                    Else
                        line = ""
                    End If
                    Return line
                End If
            Else
                If AccountingLinkMain.parsedData.Item("LINK").ContainsKey(keyVal) Then
                    line = AccountingLinkMain.parsedData.Item("LINK").Item(keyVal)
                Else
                    line = ""
                End If
                Return line
            End If
        Catch ex As Exception

        End Try
        Return line
    End Function

    ''' <summary>
    ''' Reads the user, password, host and type for the current host key. Each read reloads the
    ''' settings file. The list is returned in that order, with the stored password passed through
    ''' Crypto.Decrypt.
    ''' </summary>
    Function getsimPROSettings()
        Dim line As New List(Of String)
        AccountingLinkMain.talrevo_user = iniLoad("USERNAMES", getHostKey())
        AccountingLinkMain.Password = iniLoad("PASSWORDS", getHostKey())
        AccountingLinkMain.Host = iniLoad("HOSTS", getHostKey())
        AccountingLinkMain.talreVoVersionType = iniLoad("TYPES", getHostKey())
        AccountingLinkMain.talrevo_pass = Crypto.Decrypt(AccountingLinkMain.Password, "YOUR_ENCRYPTION_KEY")
        line.Add(AccountingLinkMain.talrevo_user)
        line.Add(AccountingLinkMain.talrevo_pass)
        line.Add(AccountingLinkMain.Host)
        line.Add(AccountingLinkMain.talreVoVersionType)
        Return line
    End Function

    ''' <summary>
    ''' Uses the section named host_company, for example "2_7" for host "2" and company "7". Without
    ''' that section it falls back to the shared section. The result lists the executable, data
    ''' file, user, decrypted password and company name, in that order.
    ''' </summary>
    Function getMyobSettings(host As String, selectedCompany As String)
        If AccountingLinkMain.parsedData.Sections.ContainsSection(host + "_" + selectedCompany) Then
            AccountingLinkMain.myob_exe = iniLoad(host + "_" + selectedCompany, "MYOB_EXE")
            AccountingLinkMain.myob_datafile = iniLoad(host + "_" + selectedCompany, "MYOB_DATAFILE")
            AccountingLinkMain.myob_username = iniLoad(host + "_" + selectedCompany, "MYOB_UN")
            ' Password is a shared field that getsimPROSettings also writes, so whichever of the
            ' two ran last decides its contents.
            AccountingLinkMain.Password = iniLoad(host + "_" + selectedCompany, "MYOB_PASS")
            AccountingLinkMain.myob_company_name = iniLoad(host + "_" + selectedCompany, "MYOB_COMPANY_NAME")
        Else
            AccountingLinkMain.myob_exe = iniLoad("MYOB", "MYOB_EXE")
            AccountingLinkMain.myob_datafile = iniLoad("MYOB", "MYOB_DATAFILE")
            AccountingLinkMain.myob_username = iniLoad("MYOB", "MYOB_UN")
            AccountingLinkMain.Password = iniLoad("MYOB", "MYOB_PASS")
            AccountingLinkMain.myob_company_name = iniLoad("MYOB", "MYOB_COMPANY_NAME")
        End If

        Dim line As New List(Of String)
        line.Add(AccountingLinkMain.myob_exe)
        line.Add(AccountingLinkMain.myob_datafile)
        line.Add(AccountingLinkMain.myob_username)
        AccountingLinkMain.myob_password = Crypto.Decrypt(AccountingLinkMain.Password, "YOUR_ENCRYPTION_KEY")
        line.Add(AccountingLinkMain.myob_password)
        line.Add(AccountingLinkMain.myob_company_name)
        Return line
    End Function

    ''' <summary>
    ''' With a single host the key is always 0. Otherwise it is the hostKeys entry at the dropdown's
    ''' selected index, which relies on the parallel lists built by fillMultiHostDropdown.
    ''' </summary>
    Function getHostKey()
        Dim thekey As Integer = 0
        If AccountingLinkMain.isMultiHost Then
            thekey = AccountingLinkMain.hostKeys.Item(AccountingLinkMain.cb_hosts.SelectedIndex)
        End If

        Return thekey
    End Function

End Class
