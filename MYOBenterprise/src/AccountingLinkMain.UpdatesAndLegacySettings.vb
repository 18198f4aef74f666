Imports System.IO
Imports System.Text
Imports System.Net
Imports System.Xml
Imports System.Data.SqlClient
Imports Microsoft.Win32
Imports MYOBenterprise.Support_Class
Imports System.Threading

Partial Public Class AccountingLinkMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads the saved settings from the current user's registry key, copies each value into a form
    ''' field and its matching control, then deletes that registry subtree and calls
    ''' save_talrevoMYOBsettings(False); all reads must finish before the deletion. If the key is
    ''' absent, OpenSubKey returns Nothing and the first GetValue throws, so the whole load is
    ''' skipped and only a log entry is written. The function returns True whether or not loading
    ''' succeeded.
    ''' </summary>
    Public Function loadRegistrySettings()

        Try
            regKey = Registry.CurrentUser.OpenSubKey("Software\talreVo_MYOB_AL", False)
            '=========================================================
            'Get talreVo Version Type from Registry (Enterprise or Lite)
            talreVoVersionType = regKey.GetValue("talreVo_Version")
            selectedCompany = talreVoVersionType

            ' The stored number doubles as the combo index: 0 loads the E_ prefixed credentials
            ' and any other index loads the L_ ones; a value outside the list's range throws and
            ' ends the load in the Catch.
            cb_talrevo_version.SelectedIndex = talreVoVersionType
            '=========================================================

            'Get Saved Settings & write to form:
            If cb_talrevo_version.SelectedIndex = 0 Then 'talreVo Enterprise:
                talrevo_user = regKey.GetValue("E_User_Id")
                txt_talrevo_username.Text = talrevo_user

                Password = regKey.GetValue("E_Pass")
                ' Passwords are stored encrypted and are decrypted here before they are shown in
                ' the password box; the same happens for the Lite and MYOB passwords below.
                talrevo_pass = Crypto.Decrypt(Password, "YOUR_ENCRYPTION_KEY")
                txt_talrevo_password.Text = talrevo_pass

                Host = regKey.GetValue("E_Host_IP")
                txt_talrevo_server.Text = Host

            Else 'talreVo Lite:
                talrevo_user = regKey.GetValue("L_User_Id")
                txt_talrevo_username.Text = talrevo_user

                Password = regKey.GetValue("L_Pass")
                talrevo_pass = Crypto.Decrypt(Password, "YOUR_ENCRYPTION_KEY")
                txt_talrevo_password.Text = talrevo_pass

                Host = regKey.GetValue("L_Host_IP")
                txt_talrevo_server.Text = Host

            End If

            myob_exe = regKey.GetValue("myob_exe")
            txt_location_of_program_file.Text = myob_exe

            myob_datafile = regKey.GetValue("myob_datafile")
            txt_location_of_data_file.Text = myob_datafile

            myob_username = regKey.GetValue("myob_username")
            txt_myob_username.Text = myob_username

            Password = regKey.GetValue("myob_enc_password")
            myob_password = Crypto.Decrypt(Password, "YOUR_ENCRYPTION_KEY")
            txt_myob_password.Text = myob_password

            myob_company_name = regKey.GetValue("myob_company_name")
            ' A missing registry value compares equal to "" in VB, so both a blank and an absent
            ' company name show "Not Selected".
            If myob_company_name = "" Then
                lbl_myob_company_name.Text = "Not Selected"
            Else
                lbl_myob_company_name.Text = myob_company_name
            End If

            '========================================================================================
            Clients = regKey.GetValue("Clients")
            ' Each module flag counts as enabled only when the stored text is exactly "on";
            ' anything else, including a missing value, unchecks the box and disables its matching
            ' radio button.
            If Clients = "on" Then
                cb_clients.Checked = True
                rb_vd_clients.Enabled = True
            Else
                cb_clients.Checked = False
                rb_vd_clients.Enabled = False
            End If

            Suppliers = regKey.GetValue("Suppliers")
            If Suppliers = "on" Then
                cb_suppliers.Checked = True
                rb_vd_suppliers.Enabled = True
            Else
                cb_suppliers.Checked = False
                rb_vd_suppliers.Enabled = False
            End If

            Employees = regKey.GetValue("Employees")
            If Employees = "on" Then
                cb_employees.Checked = True
                rb_vd_employees.Enabled = True
            Else
                cb_employees.Checked = False
                rb_vd_employees.Enabled = False
            End If

            Invoices = regKey.GetValue("Invoices")
            If Invoices = "on" Then
                cb_invoices.Checked = True
                rb_vd_invoices.Enabled = True
            Else
                cb_invoices.Checked = False
                rb_vd_invoices.Enabled = False
            End If

            Payments = regKey.GetValue("Payments")
            If Payments = "on" Then
                cb_payments.Checked = True
                rb_vd_invoice_payment.Enabled = True
            Else
                cb_payments.Checked = False
                rb_vd_invoice_payment.Enabled = False
            End If

            SupplierInv = regKey.GetValue("SupplierInv")
            If SupplierInv = "on" Then
                cb_sup_inv.Checked = True
                rb_vd_supplier_invoice.Enabled = True
            Else
                cb_sup_inv.Checked = False
                rb_vd_supplier_invoice.Enabled = False
            End If

            Receipts = regKey.GetValue("Receipts")
            If Receipts = "on" Then
                cb_con_inv.Checked = True
                rb_vd_contractor_inv.Enabled = True
            Else
                cb_con_inv.Checked = False
                rb_vd_contractor_inv.Enabled = False
            End If

            Jobs = regKey.GetValue("Jobs")
            If Jobs = "on" Then
                cb_jobs.Checked = True
                rb_vd_jobs.Enabled = True
            Else
                cb_jobs.Checked = False
                rb_vd_jobs.Enabled = False
            End If

            Contractors = regKey.GetValue("Contractors")
            ' From here on, the flags only set a checkbox and do not enable or disable any radio
            ' button.
            If Contractors = "on" Then
                cb_contractors.Checked = True
            Else
                cb_contractors.Checked = False
            End If

            combine_payments = regKey.GetValue("Combine_Pays")
            If combine_payments = "on" Then
                cb_combine.Checked = True
            Else
                cb_combine.Checked = False
            End If

            multi_currency = regKey.GetValue("MultiCurr")
            If multi_currency = "on" Then
                cb_multiple_currencies.Checked = True
            Else
                cb_multiple_currencies.Checked = False
            End If

            Dim cbtrack As String = regKey.GetValue("cb_tracking")
            If cbtrack = "on" Then
                cb_tracking.Checked = True
            Else
                cb_tracking.Checked = False
            End If

            Dim inventory As String = regKey.GetValue("Inventory")
            ' Inventory is the one flag stored as "yes" rather than "on"; it also shows or hides
            ' the five inventory labels together.
            If inventory = "yes" Then
                cb_inventory.Checked = True
                lbljournals.Visible = True
                lbl_inventory_error.Visible = True
                lbl_inventory_loaded.Visible = True
                lbl_inventory_count.Visible = True
                lbl_inventory_count_text.Visible = True
            Else
                cb_inventory.Checked = False
                lbljournals.Visible = False
                lbl_inventory_error.Visible = False
                lbl_inventory_loaded.Visible = False
                lbl_inventory_count.Visible = False
                lbl_inventory_count_text.Visible = False
            End If

            individual = regKey.GetValue("cb_individual")
            If individual = "on" Then
                cb_individual.Checked = True
            Else
                cb_individual.Checked = False
            End If

            blank = regKey.GetValue("cb_skipblanks")
            If blank = "on" Then
                cb_skipblanks.Checked = True
            Else
                cb_skipblanks.Checked = False
            End If

            Dim flag As String = regKey.GetValue("cb_flagondup")
            If flag = "on" Then
                cb_flagondup.Checked = True
            Else
                cb_flagondup.Checked = False
            End If

            ' Read last, so it is captured before the subtree below is removed.
            tempSelectedCompany = regKey.GetValue("Selected_Company")

            ' The delete comes only after every value has been read into a field, because
            ' save_talrevoMYOBsettings is then called with those fields as they now stand.
            Registry.CurrentUser.DeleteSubKeyTree("Software\talreVo_MYOB_AL")
            save_talrevoMYOBsettings(False)

            regKey.Close()

        Catch ex As Exception
            Dim Errstring As String = "Error reading saved settings from the Registry: " & ex.Message
            common.writeLogToTalreVo("", "Error", Errstring, 0, "")
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Posts the current link type and revision to the update server as a small XML document and
    ''' reads its reply. It returns True only when the reply contains "&lt;Status&gt;Update" and the
    ''' user answers Yes; an "Ok" status, any other reply, a No answer or any exception returns
    ''' False. On an update reply, it also fills LargeRevision_toupgrade and
    ''' SmallRevision_toupgrade, which Auto_Update relies on.
    ''' </summary>
    Function autoupdate_required()

        'is there an update available ?'
        Try
            System.Net.ServicePointManager.ServerCertificateValidationCallback = AddressOf ValidateCertificate

            Dim strRequest As String
            'Create an in-memory XML document
            Dim ms As New MemoryStream()
            ' The writer targets the MemoryStream, so the finished request is read back from ms
            ' only after xmlOut.Close flushes it.
            Dim xmlOut As XmlWriter = XmlWriter.Create(ms)

            'Build the XML document
            xmlOut.WriteStartElement("Tasks")
            xmlOut.WriteStartElement("CheckVersion")
            xmlOut.WriteElementString("Type", accountingLinkType)
            xmlOut.WriteElementString("LargeRevision", LargeRevision)
            xmlOut.WriteElementString("SmallRevision", SmallRevision)
            xmlOut.WriteEndElement()
            xmlOut.WriteEndElement()
            xmlOut.Close()

            strRequest = ""
            strRequest = Encoding.ASCII.GetString(ms.ToArray())
            Dim uri = "https://www.valvitra.com.au/update/accountsUpdatev11.php"
            ' XmlWriter writes a UTF-8 byte order mark, and decoding those three bytes as ASCII
            ' gives three question marks, which are removed here so the body starts at the XML
            ' declaration.
            strRequest = strRequest.Replace("???", "")

            'TimeOut = 110 sec

            Dim httpRequest = CType(WebRequest.Create(uri), HttpWebRequest)
            Dim postData As String = strRequest
            Dim byteData As Byte() = UTF8Encoding.ASCII.GetBytes(postData)

            ' The timeout is in milliseconds, so 110000 allows 110 seconds for the request.
            httpRequest.Timeout = 110000

            If cb_proxy.Checked = True Then
                Dim proxy As WebProxy
                If txt_proxyport.Text <> "" Then
                    ' A non-numeric port fails this conversion and throws, so the check ends in
                    ' the Catch and is only logged.
                    proxy = New WebProxy(txt_proxy.Text, CType(txt_proxyport.Text, Integer))
                Else
                    ' With no port given, the proxy is built from the address alone, and the True
                    ' argument bypasses it for local addresses.
                    proxy = New WebProxy(txt_proxy.Text, True)
                End If
                ' Credentials are attached only when both the user name and the password boxes are
                ' filled.
                If txt_proxyUN.Text <> "" And txt_proxyPass.Text <> "" Then
                    proxy.Credentials = New NetworkCredential(txt_proxyUN.Text, txt_proxyPass.Text)
                End If
                httpRequest.Proxy = proxy
            End If

            httpRequest.Method = "POST"
            httpRequest.ContentType = "text/xml"
            ' The body is pure ASCII, so its character count equals its byte count and can be used
            ' as the content length.
            httpRequest.ContentLength = postData.Length

            Dim postreqstream As Stream = httpRequest.GetRequestStream()
            postreqstream.Write(byteData, 0, byteData.Length)
            postreqstream.Close()

            Dim httpResponse As WebResponse = httpRequest.GetResponse()
            Dim httpResponseStream As New StreamReader(httpResponse.GetResponseStream(), Encoding.ASCII)

            Dim tbResponse As String = httpResponseStream.ReadToEnd()
            httpResponse.Close()
            ' Anything before the first "<" is dropped before the XML is parsed; a reply with no
            ' "<" gives IndexOf -1, which makes Substring throw, and that ends in the Catch.
            tbResponse = tbResponse.Substring(tbResponse.IndexOf("<"))

            ' InStr returns the 1-based position, or 0 when the text is absent, so any match
            ' counts as True here.
            If InStr(tbResponse, "<Status>Ok") Then
                Return False
            End If
            If InStr(tbResponse, "<Status>Update") Then
                Dim doc As New XmlDocument()
                doc.LoadXml(tbResponse)

                Dim rNodeList As XmlNodeList = doc.GetElementsByTagName("CheckVersion")
                ' If the reply holds several CheckVersion elements, the values from the last one
                ' that has each child are the ones kept.
                For C = 0 To rNodeList.Count - 1
                    If Not rNodeList.Item(C).SelectSingleNode("./LargeRevision") Is Nothing Then
                        LargeRevision_toupgrade = rNodeList.Item(C).SelectSingleNode("./LargeRevision").InnerText
                    End If
                    If Not rNodeList.Item(C).SelectSingleNode("./SmallRevision") Is Nothing Then
                        SmallRevision_toupgrade = rNodeList.Item(C).SelectSingleNode("./SmallRevision").InnerText
                    End If

                Next

                ' The form is brought forward so the Yes/No prompt appears on top of other
                ' windows.
                Activate()
                Me.BringToFront()

                Dim result As DialogResult = MessageBox.Show("An update to version " & LargeRevision_toupgrade & "." & SmallRevision_toupgrade _
                 & " is available." & vbCrLf & "Do you wish to upgrade?", "A new update is Available", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation)
                If (result = DialogResult.Yes) Then
                    Return True
                Else
                    Return False
                End If
            End If
        Catch ex As Exception
            ' Any failure in building, sending or parsing lands here and is only logged, and the
            ' method then falls through to Return False.
            txttoadd = "Error communicating with www.valvitra.com.au : " & vbCrLf _
           & ex.Message & vbCrLf _
           & "Make sure you are connected to the Internet."

            common.writeLogToTalreVo("", "Error", txttoadd, 0, "")

        End Try

        Return False

    End Function
    ''' <summary>
    ''' Downloads the offered executable and replaces the running one, but only when the offered
    ''' revision is newer. It renames the current exe to .old, reads the whole download into memory,
    ''' writes it as the new exe and exits the application. If the download fails, it puts the old
    ''' file back.
    ''' </summary>
    Private Sub Auto_Update()

        ' Both target revisions must be non-blank, which in practice means autoupdate_required has
        ' already seen an update reply.
        If (Trim(LargeRevision_toupgrade) <> "" And Trim(SmallRevision_toupgrade) <> "") Then
            ' An update is newer when its large revision is higher, or when the large revisions
            ' are equal and its small revision is higher; for example, with current 3.4, an offer
            ' of 3.5 or 4.0 proceeds, while 3.4 does nothing.
            If (LargeRevision_toupgrade > LargeRevision) Or (LargeRevision_toupgrade = LargeRevision And SmallRevision_toupgrade > SmallRevision) Then
                ' Buttons stay disabled through the download; on success the application exits,
                ' and on failure the Catch below re-enables them.
                common.disable_buttons()

                Dim bytesRead, belowBandwidth As Integer
                Dim remoteFilename As String
                Dim remoteStream As Stream
                Dim readStream As System.IO.FileStream
                Dim httpRequest As System.Net.HttpWebRequest
                Dim httpResponse As HttpWebResponse

                Try
                    ' Any earlier .old is deleted first because File.Move throws when the
                    ' destination already exists; a failure in this block is only a warning, and
                    ' the download is still tried.
                    If File.Exists(path & "\MYOBenterprise.old") Then
                        File.Delete(path & "\MYOBenterprise.old")
                    End If
                    If File.Exists(path & "\MYOBenterprise.exe") Then
                        File.Move(path & "\MYOBenterprise.exe", path & "\MYOBenterprise.old")
                    End If
                Catch ex As Exception
                    txttoadd = "Warning: Problem trying to remove old enterprise files: " & ex.Message & vbCrLf
                    common.writeLogToTalreVo("", "Warning", txttoadd, 8, "")

                End Try

                Try
                    ' The download URL is built from the link type and the two target revision
                    ' numbers, one path segment each.
                    remoteFilename = "https://www.valvitra.com.au/update/" & accountingLinkType & "/" & LargeRevision_toupgrade & "/" & SmallRevision_toupgrade & "/MYOBenterprise.exe"

                    httpRequest = HttpWebRequest.Create(remoteFilename)
                    httpResponse = httpRequest.GetResponse()
                    ' Get the responses remote stream
                    remoteStream = httpResponse.GetResponseStream()
                    ' Create a buffer to receive bytes in 
                    Dim buffer(2000000) As [Byte]
                    ' belowBandwidth holds the room left in the buffer, so each Read is limited to
                    ' the unused tail starting at bytesRead.
                    belowBandwidth = buffer.Length

                    bytesRead = 0

                    While belowBandwidth > 0
                        'Returns the number of bytes read from the response stream and write the buffer array starting at position 0 and maximum defined to be read
                        Dim read As Int32 = remoteStream.Read(buffer, bytesRead, belowBandwidth)

                        ' If the bytes read = 0 then we've reached the end, break
                        If (read = 0) Then
                            ' End of stream reached
                            Exit While
                        End If

                        ' Read greater than zero?  Get some more!
                        bytesRead += read
                        ' Example: the buffer starts at 2000001 bytes; once it is full, it grows
                        ' to 4000002 and belowBandwidth becomes 2000001 again, so reading
                        ' continues until Read returns 0.
                        belowBandwidth -= read
                        ' A full buffer is doubled, so a larger file is read to its end.
                        If belowBandwidth = 0 Then
                            ReDim Preserve buffer(buffer.Length * 2 - 1)
                            belowBandwidth = buffer.Length - bytesRead
                        End If
                    End While

                    ' Create a stream we cam write to a file on disk
                    Dim path As Object
                    path = common.get_path()
                    ' Only the first bytesRead bytes are written, so the unused tail of the buffer
                    ' never reaches the file.
                    readStream = New FileStream(path & "\MYOBenterprise.exe", FileMode.OpenOrCreate, FileAccess.Write)
                    readStream.Write(buffer, 0, bytesRead)
                    remoteStream.Close()
                    readStream.Close()

                    Activate()
                    Me.BringToFront()

                    MsgBox("The Accounting link has been updated." _
                        & vbNewLine _
                        & vbNewLine & "Press OK and then restart the Accounting Link." _
                        , MsgBoxStyle.OkOnly, "Update Successful")

                    ' The process exits after the message, so the new executable only runs once
                    ' the user starts it again.
                    Application.Exit()


                Catch ex As Exception
                    txttoadd = "Error updating to latest version: " & ex.Message & vbCrLf
                    common.writeLogToTalreVo("", "Error", txttoadd, 0, "")
                    ' The program renamed above is put back when no new one was written.
                    If Not File.Exists(path & "\MYOBenterprise.exe") And File.Exists(path & "\MYOBenterprise.old") Then File.Move(path & "\MYOBenterprise.old", path & "\MYOBenterprise.exe")
                    ' Buttons are re-enabled only on this failure path, since a successful update
                    ' has already exited.
                    common.enable_buttons()

                End Try


            End If

        End If


    End Sub
    ''' <summary>
    ''' Deletes four named files from the program_files folder if they exist. Every deletion sits in
    ''' one Try, so the first failure skips the remaining files, shows the message, logs it, and
    ''' still returns True.
    ''' </summary>
    Function clean_program_files()
        Try
            If File.Exists(program_files & "\burgercranker.ini") Then
                File.Delete(program_files & "\burgercranker.ini")
            End If
            If File.Exists(program_files & "\multicompany.ini") Then
                File.Delete(program_files & "\multicompany.ini")
            End If
            If File.Exists(program_files & "\MYOBbender.exe") Then
                File.Delete(program_files & "\MYOBbender.exe")
            End If
            If File.Exists(program_files & "\talrevo.ico") Then
                File.Delete(program_files & "\talrevo.ico")
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
            Dim Errstring As String = "Error Removing Old Program Files: " + ex.Message
            common.writeLogToTalreVo("", "Error", Errstring, 0, "")
        End Try

        Return True
    End Function


    ''' <summary>
    ''' Removes leftover .old executables and links.ini from program_files in the same all-or-stop
    ''' way as clean_program_files, and always returns True.
    ''' </summary>
    Function clean_old_files()
        Try
            If File.Exists(program_files & "\MYOBbender.old") Then
                File.Delete(program_files & "\MYOBbender.old")
            End If
            If File.Exists(program_files & "\MYOBenterprise.old") Then
                File.Delete(program_files & "\MYOBenterprise.old")
            End If
            If File.Exists(program_files & "\links.ini") Then
                File.Delete(program_files & "\links.ini")
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
            Dim Errstring As String = "Error Removing Old Enterpise Files: " + ex.Message
            common.writeLogToTalreVo("", "Error", Errstring, 0, "")
        End Try

        Return True
    End Function
    Function check_exe_name()
        Try

            If File.Exists(path & "\MYOBbender.exe") Then
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Renames burgercranker.ini to burgercranker.old; any existing .old is deleted first because
    ''' File.Move will not overwrite its destination. Errors are shown, logged with a request to
    ''' contact support, and the function still returns True.
    ''' </summary>
    Function rename_ini_old()

        Try
            If File.Exists(path & "\burgercranker.old") Then
                File.Delete(path & "\burgercranker.old")
            End If
            If File.Exists(path & "\burgercranker.ini") Then
                File.Move(path & "\burgercranker.ini", path & "\burgercranker.old")
            End If
        Catch ex As Exception
            MsgBox("Error renaming old Settings File: " & ex.Message & " - Please contact Support")
            Dim Errstring As String = "Error renaming old Settings File: " + ex.Message & " - Please contact Support"
            common.writeLogToTalreVo("", "Error", Errstring, 0, "")
        End Try

        Return True
    End Function
    ''' <summary>
    ''' Same rename as rename_ini_old but for multicompany.ini; here an error is only shown in a
    ''' message box and not logged.
    ''' </summary>
    Function rename_multicompany_old()

        Try
            If File.Exists(path & "\multicompany.old") Then
                File.Delete(path & "\multicompany.old")
            End If
            If File.Exists(path & "\multicompany.ini") Then
                File.Move(path & "\multicompany.ini", path & "\multicompany.old")
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

        Return True

    End Function
    ''' <summary>
    ''' Walks the user through first-time setup with a version dialog, input boxes and file pickers,
    ''' filling both the form controls and the matching fields. It then saves with
    ''' save_talrevoMYOBsettings(True) and sets set_for and webaddress from the chosen version.
    ''' </summary>
    Function run_setup_wizard()


        'Change the Form display to minimum default:
        selectedCompany = 0
        Activate()
        Me.BringToFront()
        ' selected_talrevo_version changes only when the dialog returns OK; otherwise it keeps
        ' whatever value it already had.
        If Dialogboxform.ShowDialog = Windows.Forms.DialogResult.OK Then
            selected_talrevo_version = Dialogboxform.cb_initial_talrevo_version.SelectedIndex
            cb_talrevo_version.SelectedIndex = selected_talrevo_version
        End If

        Dim myo_password As String
        Dim talrevo_password As String
        Dim myo_username As String
        Dim talrevo_username As String

        Dim pos As Integer
        Dim newS As String
        Dim talrevoHostString As String
        Dim talrevo_lite_user_id As String
        Dim talrevo_streamline_admin_ID As String

        ' Version index 0 asks for a server host; indexes 1 to 3 ask for a lite ID; 4 and above
        ' ask for a Streamline admin ID. All three answers go into Host and the server box.
        If selected_talrevo_version = 0 Then
            talrevoHostString = InputBox("Enter the hostname or IP address for your talreVo Installation:", "Enter the hostname or IP address", "", -1, -1)
            talrevoHostString = talrevoHostString.Replace("http://", "")
            talrevoHostString = talrevoHostString.Replace("https://", "")

            pos = talrevoHostString.IndexOf("/")
            If pos >= 0 Then
                newS = talrevoHostString.Substring(pos)
                talrevoHostString = talrevoHostString.Replace(newS, "")
            End If
            txt_talrevo_server.Text = talrevoHostString
            Host = talrevoHostString
        Else
            If selected_talrevo_version < 4 Then
                talrevo_lite_user_id = InputBox("Enter your talreVo lite ID:", "Enter your talreVo lite ID", "", -1, -1)
                Host = talrevo_lite_user_id
                txt_talrevo_server.Text = Host
            Else
                talrevo_streamline_admin_ID = InputBox("Enter your talreVo Streamline Admin ID:", "Enter your talreVo Streamline Admin ID", "", -1, -1)
                Host = talrevo_streamline_admin_ID
                txt_talrevo_server.Text = Host
            End If

        End If

        Activate()
        Me.BringToFront()
        talrevo_username = InputBox("Please enter your talreVo username (The username you use to log into talreVo):", "Please enter your talreVo username", "", -1, -1)
        txt_talrevo_username.Text = talrevo_username
        talrevo_user = talrevo_username

        Activate()
        Me.BringToFront()
        talrevo_password = InputBox("Please enter your talreVo password (The Password you use to log into talreVo):", "Please enter your talreVo password", "", -1, -1)
        txt_talrevo_password.Text = talrevo_password
        talrevo_pass = talrevo_password

        Activate()
        Me.BringToFront()
        With OpenFileDialog2
            .InitialDirectory = "C:\"
            .Title = "Please locate your .myo company fie"
            ' The .myox filter is offered only when cb_allow_2011 is checked.
            If cb_allow_2011.Checked Then
                .Filter = "MYOB Company Files (*.myo)|*.myo|MYOB 2011/2012 Company Files (*.myox)|*.myox"
            Else
                .Filter = "MYOB Company Files (*.myo)|*.myo"
            End If
            If .ShowDialog() = DialogResult.OK Then
            End If
        End With

        Activate()
        Me.BringToFront()
        With OpenFileDialog3
            .InitialDirectory = "C:\"
            .Title = "Please locate your MYOB Executable file"
            .Filter = "MYOB Excutable (*.exe)|*.exe"
            If .ShowDialog() = DialogResult.OK Then
            End If
        End With

        Activate()
        Me.BringToFront()
        myo_username = InputBox("Please enter your MYOB username:", "Please enter your MYOB username", "", -1, -1)
        txt_myob_username.Text = myo_username
        myob_username = myo_username

        Activate()
        Me.BringToFront()
        myo_password = InputBox("Please enter your MYOB password:", "Please enter your MYOB password", "", -1, -1)
        txt_myob_password.Text = myo_password
        myob_password = myo_password

        ' The RUNONCE entry is written as "false" before the settings are saved.
        common.iniSave("VERSION", "RUNONCE", "false")
        save_talrevoMYOBsettings(True)

        txt_myob_username.Text = myo_username
        txt_myob_password.Text = myo_password

        ' Index 0 sets set_for to "E" and builds webaddress from Host; indexes 1 to 3 set "S" and
        ' take the Streamline address and the ID from the server box; index 4 or above changes
        ' neither value here.
        If cb_talrevo_version.SelectedIndex = 0 Then 'talreVo Enterprise:
            Dim setfor As String = "Setting talreVo version to Enterprise"
            common.writeLogToTalreVo("", "Info", setfor, 9, "")
            set_for = "E"
            webaddress = "https://" + Host

        ElseIf cb_talrevo_version.SelectedIndex < 4 Then 'Lite
            Dim setfor As String = "Setting talreVo version to Streamline"
            common.writeLogToTalreVo("", "Info", setfor, 9, "")
            set_for = "S"
            webaddress = simPROstreamline_webaddress
            simprolite_ID = txt_talrevo_server.Text

        End If

        Return True
    End Function

    Function check_dependant_files()
        Return True
    End Function

End Class
