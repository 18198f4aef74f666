' Turns a tab-delimited MYOB card export chosen by the user into tab-delimited files that link
' each MYOB Record ID to a card ID looked up by name, plus several small form handlers. Both card
' handlers follow the same path: they read the whole export and pick the Co./Last Name, First Name
' and Record ID columns from the header row or from numeric pickers. They then look each data row
' up through the common helpers and write the rows with common.write_excel to a file in the
' export's own folder, deleting any earlier copy first. The remaining handlers save text box and
' combo values to the INI, open a past log into txt_history, and lock or unlock the tabs through
' LockMeDown, which shares the form-level lockdown flag and the panel_import controls with the
' match wizard.
Imports System.IO
Imports System.Xml


Partial Public Class AccountingLinkMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every input control is disabled for the run so the columns and type can't change mid-file;
    ''' the enableControls label at the end restores them on every path, including an empty path and
    ''' a failed delete.
    ''' </summary>
    Private Sub Button6_Click_1(sender As System.Object, e As System.EventArgs) Handles Button6.Click
        Button6.Enabled = False
        Button4.Enabled = False
        txt_exportFileName.Enabled = False
        GroupBox1.Enabled = False
        cb_getFromHeaders.Enabled = False
        Label38.Visible = False
        Label39.Visible = False
        ProgressBar4.Visible = True
        nud_coLastName.Enabled = False
        nud_firstName.Enabled = False
        nud_recordID.Enabled = False

        Dim coConPos As Integer
        Dim firstNamePos As Integer
        Dim recordIDPos As Integer

        ' Checked.ToString gives "True" or "False", which VB converts back to Boolean on
        ' assignment, so each flag equals the radio button's Checked state.
        Dim exportClient As Boolean = rb_exportClient.Checked.ToString
        Dim exportSupplier As Boolean = rb_exportSupplier.Checked.ToString
        Dim exportEmployee As Boolean = rb_exportEmployee.Checked.ToString

        Dim MYOBFileLocation As String = txt_exportFileName.Text
        ' An empty path skips straight to the message box in the Else branch; nothing is read or
        ' deleted.
        If MYOBFileLocation <> "" Then
        Dim myob_dir As New DirectoryInfo(MYOBFileLocation)
        ' DirectoryInfo is built from the file path, so Parent is the folder holding the export,
        ' e.g. C:\Data\cards.txt gives C:\Data, and the output file goes there.
        Dim dir As String = myob_dir.Parent.FullName

        Dim lineLength As Integer

        Dim tofile() As String

        Dim tofileCards() As String

        ' Both arrays start with one slot: tofileCards(0) becomes the header row, while tofile(0)
        ' stays Nothing and is skipped when writing.
        ReDim tofile(0)
        ReDim tofileCards(0)

        ' The pickers hold 1-based column numbers, so a value of 3 becomes index 2; these are
        ' overwritten later only if the header scan finds the column names.
        coConPos = CInt(nud_coLastName.Value) - 1
        firstNamePos = CInt(nud_firstName.Value) - 1

        recordIDPos = CInt(nud_recordID.Value) - 1

        Dim requestString As String = ""
        Dim requestItem As String = ""
        ' If no radio button is checked, requestString and requestItem both stay empty.
        If exportClient Then
            requestString = "RequestClients"
            requestItem = "Client"
        ElseIf exportSupplier Then
            requestString = "RequestSuppliers"
            requestItem = "Supplier"
        ElseIf exportEmployee Then
            requestString = "RequestEmployees"
            requestItem = "Employee"
        End If

        '
        ' Delete Existing File
        '
        Dim fileN As String = "\myobExport.txt"

        ' The output file is deleted up front because rows are written one by one to it later, so
        ' a run never mixes with a previous run's rows.
        Try
            If File.Exists(dir & fileN) Then
                File.Delete(dir & fileN)
            End If

        Catch ex As Exception
            txttoadd = "Problem accessing directory to write Export File: " & ex.Message
            common.writeLogToTalreVo("", "Error", txttoadd, 0, "")
            ' On a failed delete the error is logged and the lookup and writing are skipped, but
            ' the controls are still re-enabled.
            GoTo enableControls
        End Try

        ' Header for the card rows; the Card ID column here later carries the "Record ID n" text,
        ' not a looked-up ID.
        tofileCards(0) = "Co./Last Name" & ControlChars.Tab & "First Name" & ControlChars.Tab & "Card ID" & ControlChars.Tab & "Record ID"

        '
        'Populate Card ID numbers
        '

            If File.Exists(MYOBFileLocation) Then

                ' The whole export is read into memory and the reader closed before any lookups,
                ' so the file is not held open during the slow per-row calls.
                Dim objReader As StreamReader
                objReader = File.OpenText(MYOBFileLocation)
                ' Splitting on LF alone leaves a trailing CR on each line; it is dropped before the
                ' line is split into its fields.
                Dim arrText() As String = objReader.ReadToEnd().Split(ControlChars.Lf)
                objReader.Close()
                ' lineLength counts only lines containing a tab, so the first such line is treated
                ' as the header whatever blank lines come before it.
                lineLength = 0
                For Each lineRecord As String In arrText
                    Application.DoEvents()
                    ' IndexOf > 0 skips lines without a tab and lines starting with one; such
                    ' lines are neither processed nor counted, e.g. the empty string after a final
                    ' LF.
                    If lineRecord.IndexOf(vbTab) > 0 Then
                        Dim lineRecordSplit() As String = lineRecord.Replace(ControlChars.Cr, "").Split(ControlChars.Tab)
                        ' The header row is only inspected when cb_getFromHeaders is checked;
                        ' otherwise it is just counted and skipped and the picker positions stand.
                        If lineLength = 0 Then
                            If cb_getFromHeaders.Checked Then
                                Dim lineCount As Integer = 0
                                ' Each cell is compared exactly; a name that appears twice leaves
                                ' the later column, and a name not found keeps the picker's
                                ' position.
                                For Each lineS As String In lineRecordSplit
                                    If lineS = "Co./Last Name" Then
                                        coConPos = lineCount
                                    End If
                                    If lineS = "First Name" Then
                                        firstNamePos = lineCount
                                    End If
                                    If lineS = "Record ID" Then
                                        recordIDPos = lineCount
                                    End If
                                    lineCount = lineCount + 1
                                Next
                            End If
                        Else

                            ' Names are cleaned with common.remove_tags before use both as lookup
                            ' keys and as output text.
                            Dim lastName As String = common.remove_tags(lineRecordSplit(coConPos).Replace(ControlChars.Cr, "").Replace(ControlChars.Lf, ""), False)
                            Dim firstNam As String = common.remove_tags(lineRecordSplit(firstNamePos).Replace(ControlChars.Cr, "").Replace(ControlChars.Lf, ""), False)
                            Dim recordID As String = common.remove_tags(lineRecordSplit(recordIDPos), False)
                            Dim mainSearch As Boolean = False
                            ' A combined "Last, First" key is used only for clients or employees
                            ' that have a first name, e.g. Smith and John give "Smith, John";
                            ' suppliers and rows without a first name search on the last name
                            ' alone.
                            If firstNam <> "" And (exportClient Or exportEmployee) Then
                                mainSearch = True
                            End If
                            Dim combinedNames As String = ""
                            If mainSearch Then
                                combinedNames = common.getXMLOnly(requestString, lastName & ", " & firstNam)
                            Else
                                combinedNames = common.getXMLOnly(requestString, lastName)
                            End If

                            ' An empty reply means no row at all is added for this card, in either
                            ' output list.
                            If combinedNames <> "" Then

                                Dim xmlDoc As New System.Xml.XmlDocument()
                                ' With no resolver, LoadXml does not fetch any external DTDs or
                                ' entities the reply refers to.
                                xmlDoc.XmlResolver = Nothing
                                xmlDoc.LoadXml(combinedNames)

                                Dim xmlnode As System.Xml.XmlNodeList
                                ' The container element is requestItem plus "s", e.g. "Clients",
                                ' and only the first one found is used.
                                xmlnode = xmlDoc.GetElementsByTagName(requestItem & "s")
                                Dim chldnodes As System.Xml.XmlNode
                                chldnodes = xmlnode.Item(0)

                                Dim xmlnodeSub As System.Xml.XmlNodeList
                                ' An XPath starting with // selects matching elements anywhere in
                                ' the document, not only below chldnodes.
                                xmlnodeSub = chldnodes.SelectNodes("//" & requestItem)

                                Dim xcounter As Integer = 0


                                Dim firstNamePos2 As String = ""
                                Dim lastNamePos As String = ""
                                Dim coConPos2 As String = ""
                                Dim ID_Num As String = ""


                                ' Every path through the body leaves with Exit Do, so only the
                                ' first matching element is read; with no elements or no ID child,
                                ' ID_Num stays "".
                                Do While xcounter < xmlnodeSub.Count

                                    If Not xmlnodeSub.Item(xcounter).SelectSingleNode("./FirstName") Is Nothing Then
                                        firstNamePos2 = xmlnodeSub.Item(xcounter).SelectSingleNode("./FirstName").InnerText
                                    End If
                                    If Not xmlnodeSub.Item(xcounter).SelectSingleNode("./LastName") Is Nothing Then
                                        lastNamePos = xmlnodeSub.Item(xcounter).SelectSingleNode("./LastName").InnerText
                                    End If
                                    If Not xmlnodeSub.Item(xcounter).SelectSingleNode("./CompanyName") Is Nothing Then
                                        coConPos2 = xmlnodeSub.Item(xcounter).SelectSingleNode("./CompanyName").InnerText
                                    End If
                                    If xmlnodeSub.Item(xcounter).SelectSingleNode("./ID") Is Nothing Then
                                        Exit Do
                                    End If
                                    ID_Num = xmlnodeSub.Item(xcounter).SelectSingleNode("./ID").InnerText
                                    Exit Do
                                Loop

                                ' Client/employee rows with a first name, and all employee rows,
                                ' carry the first name; other rows leave that column empty, hence
                                ' the two adjacent tabs.
                                If mainSearch Or exportEmployee Then
                                    ' ReDim Preserve grows the array by one, so the old Length is
                                    ' the index of the new last slot.
                                    ReDim Preserve tofile(tofile.Length)
                                    tofile(tofile.Length - 1) = lastName & ControlChars.Tab & firstNam & ControlChars.Tab & ID_Num & ControlChars.Tab & recordID
                                    ReDim Preserve tofileCards(tofileCards.Length)
                                    ' The card row's Card ID is literal text plus the record ID,
                                    ' e.g. record 12 gives "Record ID 12".
                                    tofileCards(tofileCards.Length - 1) = lastName & ControlChars.Tab & firstNam & ControlChars.Tab & "Record ID " & recordID & ControlChars.Tab & recordID
                                Else
                                    ReDim Preserve tofile(tofile.Length)
                                    tofile(tofile.Length - 1) = lastName & ControlChars.Tab & ControlChars.Tab & ID_Num & ControlChars.Tab & recordID
                                    ReDim Preserve tofileCards(tofileCards.Length)
                                    tofileCards(tofileCards.Length - 1) = lastName & ControlChars.Tab & ControlChars.Tab & "Record ID " & recordID & ControlChars.Tab & recordID
                                End If

                            End If
                        End If
                        ' Incremented for the header too, so every tab line after the first is
                        ' treated as data.
                        lineLength = lineLength + 1
                    End If

                Next
                ' All card rows, header first, are written before any lookup rows, and Nothing
                ' entries such as tofile(0) are skipped.
                For Each item As String In tofileCards
                    If Not item Is Nothing Then

                        common.write_excel(dir, item, fileN)

                    End If
                Next
                For Each item As String In tofile
                    If Not item Is Nothing Then

                        common.write_excel(dir, item, fileN)

                    End If
                Next

            End If
        Else
            MsgBox("Plesae select the file saved from a MYOB Export", MsgBoxStyle.OkOnly, "No File Selected")
        End If

' Reached by normal flow, after the empty-path message, and from the failed delete.
enableControls:
        Button6.Enabled = True
        Button4.Enabled = True
        txt_exportFileName.Enabled = True
        GroupBox1.Enabled = True
        cb_getFromHeaders.Enabled = True
        Label38.Visible = True
        Label39.Visible = True
        ProgressBar4.Visible = False
        ' The column pickers are re-enabled only when positions are entered by hand, matching the
        ' rule in CheckBox2_CheckedChanged.
        If cb_getFromHeaders.Checked = False Then
            nud_coLastName.Enabled = True
            nud_firstName.Enabled = True
            nud_recordID.Enabled = True
        End If

    End Sub


    ''' <summary>
    ''' Keeps the three column pickers disabled while positions come from the export's header row.
    ''' </summary>
    Private Sub CheckBox2_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles cb_getFromHeaders.CheckedChanged

        ' The sender is cast back to the checkbox, so the state read is that of the control that
        ' raised the event.
        Dim box As CheckBox = CType(sender, CheckBox)

        If box.Checked Then

            nud_coLastName.Enabled = False
            nud_firstName.Enabled = False
            nud_recordID.Enabled = False

        Else

            nud_coLastName.Enabled = True
            nud_firstName.Enabled = True
            nud_recordID.Enabled = True

        End If

    End Sub

    ''' <summary>
    ''' The selected index is stored under the VERSION section, keyed by the combo box's Name.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged_1(sender As System.Object, e As System.EventArgs) Handles cb_64bit_country.SelectedIndexChanged
        Dim box As ComboBox = CType(sender, ComboBox)

        common.iniSave("VERSION", box.Name, box.SelectedIndex)

    End Sub

    ''' <summary>
    ''' One handler serves five text boxes; each value is stored under its box's Name in a section
    ''' built from Host and selectedCompany, so every host/company pair keeps its own set.
    ''' </summary>
    Private Sub tb_financeChargeCategory_TextChanged(sender As System.Object, e As System.EventArgs) Handles tb_financeChargeCategory.TextChanged, tb_taxInc.TextChanged, tb_taxFree.TextChanged, tb_taxFreePurchase.TextChanged, tb_taxIncPurchase.TextChanged

        Dim box As TextBox = CType(sender, TextBox)

        common.iniSave(Host + "_" + selectedCompany, box.Name, box.Text)

    End Sub


    ''' <summary>
    ''' Unlocking needs a Yes answer; any other answer leaves the lock in place.
    ''' </summary>
    Private Sub Button7_Click(sender As System.Object, e As System.EventArgs) Handles button7.Click

        Dim button As MsgBoxResult

        button = MsgBox("Are you sure?", MsgBoxStyle.YesNo, "Are you sure?")

        If button = MsgBoxResult.Yes Then

            LockMeDown(False)

        End If


    End Sub


    ''' <summary>
    ''' Match wizard: instructions, matchIDWizard1 picks the card type, a file dialog picks the
    ''' export, matchIDWizard2 confirms header-derived columns, then each row is looked up and
    ''' myob&lt;type&gt;Import.txt is written next to the export.
    ''' </summary>
    Private Sub btn_matchIDs_wizard_Click(sender As System.Object, e As System.EventArgs) Handles btn_matchIDs_wizard.Click


        Dim radioText As String = ""


        Dim matchClients As Boolean
        Dim matchEmployees As Boolean
        Dim matchSuppliers As Boolean


        Activate()
        'Bring window to front
        BringToFront()

        MsgBox("Step 1. Export Clients, Supplier and/or Employee Cards out of MYOB (File > Export > Cards) using: Export File Format = Tab Delimited and First Record is = Header Record (should be default options).  Then 'Match All' to select all of the fields then 'Export' and save the file somewhere that you can easily find it again.")

        Activate()
        'Bring window to front
        BringToFront()


        ' Only a checked radio in matchIDWizard1's GroupBox1 sets radioText; if the dialog is not
        ' OK, radioText stays "" and none of the match flags is set.
        If matchIDWizard1.ShowDialog = DialogResult.OK Then

            Dim ctrl As Control

            For Each ctrl In matchIDWizard1.GroupBox1.Controls

                Dim radio As RadioButton = CType(ctrl, RadioButton)
                If radio.Checked Then

                    radioText = radio.Text

                End If


            Next

        End If

        matchClients = False
        matchSuppliers = False
        matchEmployees = False

        ' The radio text must be exactly "Client", "Supplier" or "Employee" to choose a card type;
        ' anything else leaves all three flags False.
        Select Case radioText
            Case "Client"
                matchClients = True
            Case "Supplier"
                matchSuppliers = True
            Case "Employee"
                matchEmployees = True

        End Select

        Activate()
        'Bring window to front
        BringToFront()

        OpenFileDialog5.InitialDirectory = "C:\"
        OpenFileDialog5.Title = "Please locate your MYOB Export File"
        OpenFileDialog5.Filter = "MYOB Export File (*.txt)|*.txt"

        Dim MYOBFileLocation As String = ""

        With OpenFileDialog5

            ' A cancelled dialog leaves the path empty, so the whole import block is skipped and
            ' only the panel state at the end is reset.
            If .ShowDialog = DialogResult.OK Then
                MYOBFileLocation = .FileName
            End If

        End With

        If MYOBFileLocation <> "" Then

            Dim objReader As StreamReader

            Dim myob_dir As New DirectoryInfo(MYOBFileLocation)
            Dim dir As String = myob_dir.Parent.FullName


            Dim fileN As String
            Dim lineLength As Integer
            Dim coConPos As Integer
            Dim firstNamePos As Integer
            Dim recordIDPos As Integer


            lineLength = 0
            coConPos = 0
            firstNamePos = 0
            recordIDPos = 0

            Dim tofileCards() As String
            Dim tofileClients() As String

            ReDim tofileClients(0)
            ReDim tofileCards(0)

            ' The output name is built from the radio text, e.g. "Supplier" gives
            ' \myobSupplierImport.txt.
            fileN = "\myob" & radioText & "Import.txt"

            '
            ' Delete Existing File
            '


            Try
                If File.Exists(dir & fileN) Then
                    File.Delete(dir & fileN)
                End If

            Catch ex As Exception
                txttoadd = "Problem accessing directory to write Export File: " & ex.Message
                common.writeLogToTalreVo("", "Error", txttoadd, 0, "")
                ' This exit happens before panel_import is shown, so no panel state needs
                ' restoring here.
                Exit Sub
            End Try


            '
            '   Link MYOB ID with talreVo
            '

            tofileCards(0) = "Card ID" & ControlChars.Tab & "Record ID"

            If File.Exists(MYOBFileLocation) Then
                objReader = File.OpenText(MYOBFileLocation)
                ' Split on LF only, as in Button6; here the full line is not stripped of CR before
                ' splitting.
                Dim arrText() As String = objReader.ReadToEnd().Split(ControlChars.Lf)
                objReader.Close()
                Dim lineCount As Integer = 0
                ProgressBar2.Maximum = 100
                ProgressBar2.Value = 0
                For Each lineRecord As String In arrText
                    Application.DoEvents()
                    If lineRecord.IndexOf(vbTab) > 0 Then

                        Dim lineRecordSplit() As String = lineRecord.Split(ControlChars.Tab)

                        ' Only the first tab line is scanned; lineCount is raised only here, so
                        ' later lines pass through this loop untouched.
                        If lineCount = 0 Then
                            Dim counter As Integer = 0
                            For Each item As String In lineRecordSplit
                                If item.ToString = "Co./Last Name" Then
                                    coConPos = counter
                                End If
                                If item.ToString = "First Name" Then
                                    firstNamePos = counter
                                End If
                                ' Only the Record ID cell is compared after remove_tags,
                                ' replace_enters and Trim; the two name cells are compared raw.
                                If Trim(Search_Data.replace_enters(common.remove_tags(item.ToString, False))) = "Record ID" Then
                                    recordIDPos = counter
                                End If
                                counter = counter + 1
                            Next
                            lineCount = lineCount + 1
                        End If

                    End If
                Next

                ' Positions are shown 1-based in the second wizard; a column not found in the
                ' header stays at index 0 and shows as column 1.
                matchIDWizard2.nud_coLastName.Value = coConPos + 1
                matchIDWizard2.nud_firstName.Value = firstNamePos + 1
                matchIDWizard2.nud_recordID.Value = recordIDPos + 1

                Activate()
                'Bring window to front
                BringToFront()

                ' If the second wizard is cancelled the header-derived positions are kept and the
                ' import still runs.
                If matchIDWizard2.ShowDialog() = DialogResult.OK Then
                    coConPos = CInt(matchIDWizard2.nud_coLastName.Value) - 1
                    firstNamePos = CInt(matchIDWizard2.nud_firstName.Value) - 1
                    recordIDPos = CInt(matchIDWizard2.nud_recordID.Value) - 1
                End If


                Dim requestString = ""
                Dim requestItem = ""
                If matchClients Then
                    requestString = "RequestClients"
                    requestItem = "Client"
                ElseIf matchSuppliers Then
                    requestString = "RequestSuppliers"
                    requestItem = "Supplier"
                ElseIf matchEmployees Then
                    requestString = "RequestEmployees"
                    requestItem = "Employee"
                End If

                lineLength = 0
                panel_import.Visible = True
                lbl_initial_import_lockdown.Visible = False
                lbl_initial_import_wait.Visible = False

                ' totalClients counts every split line, header and blank lines included, so the
                ' "Left" figure is total minus rows seen, e.g. 101 lines and the first data row
                ' give Left 100.
                Dim totalClients As Int16
                Dim completedClients As Int16

                totalClients = arrText.Length
                completedClients = 0

                For Each lineRecord As String In arrText

                    Application.DoEvents()

                    If lineRecord.IndexOf(vbTab) > 0 Then

                        Dim lineRecordSplit() As String = lineRecord.Split(ControlChars.Tab)

                        ' lineLength is 0 only on the header row, which is skipped here.
                        If lineLength > 0 Then

                            Dim lastName As String = common.remove_tags(lineRecordSplit(coConPos).Replace(ControlChars.Cr, "").Replace(ControlChars.Lf, ""), False)
                            Dim firstNam As String = common.remove_tags(lineRecordSplit(firstNamePos).Replace(ControlChars.Cr, "").Replace(ControlChars.Lf, ""), False)
                            ' The record ID is cleaned further with replace_enters and Trim
                            ' wherever it is written or shown.
                            Dim recordID As String = common.remove_tags(lineRecordSplit(recordIDPos), False)

                            Dim mainSearch As Boolean = False
                            If firstNam <> "" And (matchClients Or matchEmployees) Then
                                mainSearch = True
                            End If

                            Dim combinedNames As String = ""
                            Dim combinedNames1 As String = ""

                            If mainSearch Then
                                combinedNames1 = lastName & ", " & firstNam
                            Else
                                combinedNames1 = lastName
                            End If

                            Dim ID_Num As String = Nothing

                            ' With V11 set, typed lookups through get_xml_from_talreVo replace the
                            ' XML reply, and the first result's ID is prefixed by type.
                            If V11 Then

                                If matchClients Then
                                    Dim getClients As IList(Of AccRecResult) = New List(Of AccRecResult)
                                    getClients = common.get_xml_from_talreVo("Clients", combinedNames1, True, False, "", "", False, True, False, False, False, False)
                                    If getClients.Count > 0 Then
                                        Dim thisClient = New AccRecResult
                                        thisClient = getClients.Item(0)
                                        ID_Num = "CLI" & thisClient.AccRecContactID
                                    End If
                                End If
                                If matchSuppliers Then
                                    Dim getSuppliers As IList(Of AccPayResult) = New List(Of AccPayResult)
                                    getSuppliers = common.get_xml_from_talreVo("Suppliers", combinedNames1, True, False, "", "", False, True, False, False, False, False)
                                    If getSuppliers.Count > 0 Then
                                        Dim thisSupplier = New AccPayResult
                                        thisSupplier = getSuppliers.Item(0)
                                        ' A supplier result whose Type is exactly "Supplier" gets
                                        ' SUP, any other type gets CON, e.g. contact 42 becomes
                                        ' SUP42 or CON42.
                                        If thisSupplier.Type = "Supplier" Then
                                            ID_Num = "SUP" & thisSupplier.AccPayContactID
                                        Else
                                            ID_Num = "CON" & thisSupplier.AccPayContactID
                                        End If
                                    End If
                                End If
                                If matchEmployees Then
                                    Dim getEmployees As IList(Of EmployeeResult) = New List(Of EmployeeResult)
                                    getEmployees = common.get_xml_from_talreVo("Employees", combinedNames1, True, False, "", "", False, True, False, False, False, False)
                                    If getEmployees.Count > 0 Then
                                        Dim thisEmployee = New EmployeeResult
                                        thisEmployee = getEmployees.Item(0)
                                        ID_Num = "EMP" & thisEmployee.EmployeeID
                                    End If
                                End If

                            Else

                                ' Without V11 the ID is read from the first element of the XML
                                ' reply, as in Button6, and is left bare with no prefix.
                                combinedNames = common.getXMLOnly(requestString, combinedNames1)

                                If combinedNames <> "" Then

                                    Dim xmlDoc As New System.Xml.XmlDocument()
                                    xmlDoc.XmlResolver = Nothing
                                    xmlDoc.LoadXml(combinedNames)

                                    Dim xmlnode As System.Xml.XmlNodeList
                                    xmlnode = xmlDoc.GetElementsByTagName(requestItem & "s")
                                    Dim chldnodes As System.Xml.XmlNode
                                    chldnodes = xmlnode.Item(0)

                                    Dim xmlnodeSub As System.Xml.XmlNodeList
                                    xmlnodeSub = chldnodes.SelectNodes("//" & requestItem)

                                    Dim xcounter As Integer = 0


                                    Do While xcounter < xmlnodeSub.Count

                                        If xmlnodeSub.Item(xcounter).SelectSingleNode("./ID") Is Nothing Then
                                            Exit Do
                                        End If
                                        ID_Num = xmlnodeSub.Item(xcounter).SelectSingleNode("./ID").InnerText
                                        Exit Do
                                    Loop
                                End If
                            End If
                            lbl_import_status.Text = "Processing information for Client " & combinedNames1
                            ' The bar is a cycling activity indicator, not a percentage: it counts
                            ' rows and wraps to 0 on reaching 100.
                            ProgressBar2.Value = ProgressBar2.Value + 1

                            If ProgressBar2.Value = 100 Then
                                ProgressBar2.Value = 0
                            End If

                            ' Both Nothing and "" count as unmatched; only matched rows go to
                            ' tofileClients and are logged as Success at level 1, unmatched ones
                            ' as Fail at level 3.
                            If Not String.IsNullOrEmpty(ID_Num) Then
                                ReDim Preserve tofileClients(tofileClients.Length)
                                tofileClients(tofileClients.Length - 1) = ID_Num & ControlChars.Tab & Trim(Search_Data.replace_enters(common.remove_tags(recordID, False)))
                                Dim matchedText As String = "Client (Left: " & totalClients - lineLength & "): " & combinedNames1 & " (MYOB Record ID: " & Trim(Search_Data.replace_enters(common.remove_tags(recordID, False))) & ") matched with talreVo " & radioText & " ID " & ID_Num
                                initial_import_progress.AppendText(matchedText & ControlChars.CrLf)
                                txttoadd = matchedText
                                common.writeLogToTalreVo("", "Success", txttoadd, 1, "")
                            Else
                                Dim notMatchedText As String = "Client (Left: " & totalClients - lineLength & "): " & combinedNames1 & " (MYOB Record ID: " & Trim(Search_Data.replace_enters(common.remove_tags(recordID, False))) & ") not matched"
                                initial_import_progress.AppendText(notMatchedText & ControlChars.CrLf)
                                txttoadd = notMatchedText
                                common.writeLogToTalreVo("", "Fail", txttoadd, 3, "")
                            End If

                            ' Every data row, matched or not, gets a card row resetting its Card
                            ' ID to "ID" plus the record ID, e.g. record 12 gives ID12 with 12 in
                            ' the Record ID column.
                            ReDim Preserve tofileCards(tofileCards.Length)
                            tofileCards(tofileCards.Length - 1) = "ID" & Trim(Search_Data.replace_enters(common.remove_tags(recordID, False))) & ControlChars.Tab & Trim(Search_Data.replace_enters(common.remove_tags(recordID, False)))


                        End If

                        lineLength = lineLength + 1
                    End If


                Next

                Dim toFileCardCheck As Boolean = False
                Dim toFileCheck As Boolean = False

                ' Card rows are written before matched rows, so in the file each card is first
                ' reset to ID<n> and later given its real ID, the order the logged instructions
                ' describe.
                For Each item As String In tofileCards

                    If Not item Is Nothing Then
                        If common.write_excel(dir, item, fileN) Then
                            toFileCardCheck = True
                        End If
                    End If

                Next

                For Each item As String In tofileClients

                    If Not item Is Nothing Then
                        If common.write_excel(dir, item, fileN) Then
                            toFileCheck = True
                        End If
                    End If

                Next



                ' Needs at least one successful write in each group; the header counts for the
                ' card rows, so in practice the message depends on at least one card being matched
                ' and written.
                If toFileCardCheck And toFileCheck Then

                    Dim toSend As String = ""


                    MsgBox("MYOB Import Files have been created on the Desktop.  See History tab for more information on how to import these into MYOB.", MsgBoxStyle.OkOnly, "Import File Created")

                    toSend = toSend & " 'myob" & radioText & "Import.txt' has been created in same directory as initial export file that you selected" & ControlChars.CrLf
                    toSend = toSend & " - will reset all Card IDs to 'ID' and MYOB record number (eg ID12) to ensure that no duplicates are created." & ControlChars.CrLf
                    toSend = toSend & " - will then fill in the actual Card IDs from talreVo" & ControlChars.CrLf
                    toSend = toSend & ControlChars.CrLf
                    toSend = toSend & " - Make sure you choose the following options when importing into MYOB" & ControlChars.CrLf
                    toSend = toSend & "   - Import File Format: Tab Delimited" & ControlChars.CrLf
                    toSend = toSend & "   - First Record is: Header Record" & ControlChars.CrLf
                    toSend = toSend & "   - Duplicate Records: Update existing record" & ControlChars.CrLf
                    toSend = toSend & "   - Identify Record By: Record ID" & ControlChars.CrLf
                    toSend = toSend & ControlChars.CrLf
                    toSend = toSend & "---------------------------------------" & ControlChars.CrLf

                    ' The import instructions are logged as Info at level 9 only when both groups
                    ' were written.
                    common.writeLogToTalreVo("", "Info", toSend, 9, "")
                End If

            End If

        End If

        ' Panel state is restored on every path except the early exit after a failed delete.
        lbl_initial_import_wait.Visible = True
        panel_import.Visible = False

    End Sub


    Private Sub CheckBox2_CheckedChanged_1(sender As System.Object, e As System.EventArgs) Handles cb_skipRecordsCheck.CheckedChanged

    End Sub

    Private Sub Button1_Click_1(sender As System.Object, e As System.EventArgs) Handles btn_pastLogs.Click

        With OpenFileDialog6

            ' Browsing starts in the Logs folder under settingsPath.
            .InitialDirectory = settingsPath & "\Logs"
            .Title = "Locate Log File to Open"
            .Filter = "Log Files (*.log)|*.Log|Text Files (*.txt)|*.txt"


        End With

        ' The history box is cleared before the dialog, so cancelling leaves it empty.
        txt_history.Clear()

        If OpenFileDialog6.ShowDialog = DialogResult.OK Then

            Dim filePath As String = OpenFileDialog6.FileName.ToString

            'get file name
            Dim fileName As String = IO.Path.GetFileName(filePath)

            Try
                'Set label to log date

                lbl_logDate.Text = FormatDateTime(CType(fileName.Substring(0, (fileName.Length - 4)), Date), DateFormat.ShortDate)
            Catch ex As Exception
                lbl_logDate.Text = filePath

            End Try

            ' The history filter is reset to its first entry before the chosen log is loaded.
            cb_history_filter.SelectedIndex = 0

            If File.Exists(filePath) Then
                Dim objReader As StreamReader
                objReader = File.OpenText(filePath)
                txt_history.AppendText(objReader.ReadToEnd())
                objReader.Close()
            End If

        End If

    End Sub

    ''' <summary>
    ''' Show opens the hosts form without blocking this one.
    ''' </summary>
    Private Sub addBuilds_Click(sender As System.Object, e As System.EventArgs) Handles addBuilds.Click
        chooseTalrevoHosts.Show()

    End Sub

    ''' <summary>
    ''' True locks the program after an initial import until the Card IDs are imported into MYOB:
    ''' the Setup tab shows panel_import with the lock-down text and button7, and the other tabs are
    ''' disabled. False undoes it. The state is kept in the INI as VERSION/LOCKDOWN.
    ''' </summary>
    Public Sub LockMeDown(ByVal lockIt As Boolean)
        lockdown = lockIt
        panel_import.Visible = lockIt
        lbl_initial_import_lockdown.Visible = lockIt
        button7.Visible = lockIt
        For Each page As TabPage In DataTab.TabPages
            ' tabSetup is never disabled so that button7 on it stays reachable to unlock.
            If page IsNot tabSetup Then page.Enabled = Not lockIt
        Next
        If lockIt Then DataTab.SelectedTab = tabSetup
        ' Stored in lower case, "true" or "false", under VERSION/LOCKDOWN.
        common.iniSave("VERSION", "LOCKDOWN", lockIt.ToString.ToLower)
    End Sub

End Class
