' Turns downloaded employee and job records into rows of the data grid. Each row carries a
' ready-built SQL insert for the import tables and the record's JSON. Both methods walk their list
' in order and clean or reformat fields through shared helpers (address, BSB, account number and
' date formatters, fix_sql and remove_tags). They then join column and value lists into an insert
' statement, add a grid row, log the download and refresh the progress label. Form state on
' AccountingLinkMain decides the output: the skip-blanks and individual checkboxes, the country
' and ODBC flags, and the V11 flag that picks which job fields are read.
Imports Newtonsoft.Json
Imports System.Management
Imports System.Text.RegularExpressions

Partial Public Class Search_Data
    Inherits Form

    'New V11
    Public Sub process_employees_v11(employeeData As IList(Of EmployeeResult))
        If AccountingLinkMain.debug = True Then
            common.write_debug("Start Process Employee")
        End If
        ' cnt counts records handled so far and is passed to update_label after each row, so the
        ' label shows running progress.
        Dim cnt As Integer = 0
        ' An empty list adds no rows and writes no log entries; only the debug line can appear.
        If employeeData.Count > 0 Then
            For Each employeeRecord As EmployeeResult In employeeData
                ' A new collection per employee, since it is stored on that employee's grid row
                ' and Add on an existing key appends rather than replaces.
                Dim virtualFields As New Collections.Specialized.NameValueCollection
                Dim invalidReason As String = ""
                cnt += 1

                ' The ID is recorded in the shared employeeIDs list before any formatting, so it
                ' is added even when a field later produces a warning.
                AccountingLinkMain.employeeIDs.Add(employeeRecord.EmployeeID)
                Dim homeAddress As New Collections.Specialized.NameValueCollection
                ' The formatter returns a collection holding Address1 to Address4 plus a warning
                ' entry; a non-empty warning is added to invalidReason but does not stop the row
                ' from being built.
                homeAddress = myobAddressFormat(employeeRecord.HomeAddress, "Site")
                If homeAddress.Item("warning") <> "" Then
                    invalidReason = invalidReason & homeAddress.Item("warning")
                End If

                Dim BSB As New Collections.Specialized.NameValueCollection
                ' Each formatter below follows the same contract: newValue replaces the record's
                ' field and a non-empty warning is appended to invalidReason with a line break, so
                ' several problems show as separate lines in the row description.
                BSB = formatBSB(employeeRecord.BSB)
                employeeRecord.BSB = BSB.Item("newValue")
                If BSB.Item("warning") <> "" Then
                    invalidReason = invalidReason & BSB.Item("warning") & vbNewLine
                End If

                Dim ACCNO As New Collections.Specialized.NameValueCollection
                ACCNO = formatAccountNo(employeeRecord.AccountNo)
                employeeRecord.AccountNo = ACCNO.Item("newValue")
                If ACCNO.Item("warning") <> "" Then
                    invalidReason = invalidReason & ACCNO.Item("warning") & vbNewLine
                End If

                Dim DOB As New Collections.Specialized.NameValueCollection
                DOB = formatDate(employeeRecord.DOB, False)
                employeeRecord.DOB = DOB.Item("newValue")
                If DOB.Item("warning") <> "" Then
                    invalidReason = invalidReason & DOB.Item("warning") & vbNewLine
                End If

                Dim DOC As New Collections.Specialized.NameValueCollection
                DOC = formatDate(employeeRecord.DOC, False)
                employeeRecord.DOC = DOC.Item("newValue")
                If DOC.Item("warning") <> "" Then
                    invalidReason = invalidReason & DOC.Item("warning") & vbNewLine
                End If

                'Set Individual Flag
                Dim isIndividual As Boolean = False
                ' FirstName and Lastname stay empty unless the name splits into exactly two parts.
                Dim FirstName As String = ""
                Dim Lastname As String = ""

                'Parse First and Last Name
                Try
                    ' Splits on single spaces: "Jane Smith" gives two parts, so with the
                    ' individual checkbox ticked it becomes FirstName Jane and CoLastName Smith.
                    ' "Mary Ann Smith" gives three parts, and a double space yields an empty
                    ' middle part, so both fall back to the whole name in CoLastName.
                    Dim names As String() = Split(employeeRecord.EmployeeName, " ")
                    If names.Length = 2 Then
                        If AccountingLinkMain.cb_individual.Checked Then
                            isIndividual = True
                        End If
                        FirstName = names(0)
                        Lastname = names(1)
                    End If
                Catch ex As Exception

                End Try

                Dim isValid As Boolean
                isValid = True

                ' Every field and value is followed by the delimiter; the trailing ", " is
                ' stripped once the lists are complete.
                Dim delimiter As String = ", "
                Dim insertField As String = "insert into Import_Employee_Cards ("
                Dim fields As String = ""
                Dim valuesField As String = ") values ("
                Dim values As String = ""
                Dim endString As String = ")"

                ' With skip blanks ticked, isValid becomes False and each address and contact
                ' column below is added only when its value is non-empty; otherwise every column
                ' is sent, empty ones as ''. The name columns, PayStubEmail and CardID are added
                ' regardless.
                If AccountingLinkMain.cb_skipblanks.Checked Then
                    isValid = False
                End If
                'Add Last Name Here
                If Not isIndividual Then
                    fields = fields & "CoLastName" & delimiter
                    ' Without the individual flag the whole cleaned name goes into CoLastName.
                    ' Every value here and below passes through remove_tags, then fix_sql, before
                    ' being wrapped in single quotes.
                    values = values & "'" & common.fix_sql(common.remove_tags(employeeRecord.EmployeeName, False)) & "'" & delimiter
                Else
                    fields = fields & "FirstName" & delimiter
                    values = values & "'" & common.fix_sql(common.remove_tags(FirstName, False)) & "'" & delimiter
                    fields = fields & "CoLastName" & delimiter
                    values = values & "'" & common.fix_sql(common.remove_tags(Lastname, False)) & "'" & delimiter
                End If

                'Add Site
                If isValid = True Or (isValid = False And Not homeAddress.Item("Address1") = "") Then
                    fields = fields & "Address1AddressLine1" & delimiter
                    values = values & "'" & common.fix_sql(common.remove_tags(homeAddress.Item("Address1"), False)) & "'" & delimiter
                End If
                If isValid = True Or (isValid = False And Not homeAddress.Item("Address2") = "") Then
                    fields = fields & "Address1AddressLine2" & delimiter
                    values = values & "'" & common.fix_sql(common.remove_tags(homeAddress.Item("Address2"), False)) & "'" & delimiter
                End If
                If isValid = True Or (isValid = False And Not homeAddress.Item("Address3") = "") Then
                    fields = fields & "Address1AddressLine3" & delimiter
                    values = values & "'" & common.fix_sql(common.remove_tags(homeAddress.Item("Address3"), False)) & "'" & delimiter
                End If
                If isValid = True Or (isValid = False And Not homeAddress.Item("Address4") = "") Then
                    fields = fields & "Address1AddressLine4" & delimiter
                    values = values & "'" & common.fix_sql(common.remove_tags(homeAddress.Item("Address4"), False)) & "'" & delimiter
                End If
                If isValid = True Or (isValid = False And Not employeeRecord.HomeSuburb = "") Then
                    fields = fields & "Address1City" & delimiter
                    values = values & "'" & common.fix_sql(common.remove_tags(employeeRecord.HomeSuburb, False)) & "'" & delimiter
                End If
                If isValid = True Or (isValid = False And Not employeeRecord.HomeState = "") Then
                    fields = fields & "Address1State" & delimiter
                    values = values & "'" & common.fix_sql(common.remove_tags(employeeRecord.HomeState, False)) & "'" & delimiter
                End If
                If isValid = True Or (isValid = False And Not employeeRecord.HomePostcode = "") Then
                    fields = fields & "Address1PostCode" & delimiter
                    values = values & "'" & common.fix_sql(common.remove_tags(employeeRecord.HomePostcode, False)) & "'" & delimiter
                End If
                If isValid = True Or (isValid = False And Not employeeRecord.HomeCountry = "") Then
                    fields = fields & "Address1Country" & delimiter
                    values = values & "'" & common.fix_sql(common.remove_tags(employeeRecord.HomeCountry, False)) & "'" & delimiter
                End If
                If isValid = True Or (isValid = False And Not employeeRecord.Phone1 = "") Then
                    fields = fields & "Address1Phone1" & delimiter
                    values = values & "'" & common.fix_sql(common.remove_tags(employeeRecord.Phone1, False)) & "'" & delimiter
                End If
                If isValid = True Or (isValid = False And Not employeeRecord.Fax = "") Then
                    fields = fields & "Address1Fax" & delimiter
                    values = values & "'" & common.fix_sql(common.remove_tags(employeeRecord.Fax, False)) & "'" & delimiter
                End If
                If isValid = True Or (isValid = False And Not employeeRecord.Email = "") Then
                    fields = fields & "Address1Email" & delimiter
                    values = values & "'" & common.fix_sql(common.remove_tags(employeeRecord.Email, False)) & "'" & delimiter
                End If

                'Add Logic To Match Paystub with Email For Australian Users
                If AccountingLinkMain.globalCountry = "Australia" And AccountingLinkMain.newGenODBC = True Then
                    ' PayStubEmail reuses the same email value, is added only for Australia with
                    ' newGenODBC set, and unlike Address1Email is added even when the email is
                    ' blank.
                    fields = fields & "PayStubEmail" & delimiter
                    values = values & "'" & common.fix_sql(common.remove_tags(employeeRecord.Email, False)) & "'" & delimiter
                End If

                ' CardID is always appended last, so both lists are non-empty before the trim
                ' below; EmployeeID 42 becomes 'EMP42', the same key used for the grid row.
                fields = fields & "CardID" & delimiter
                values = values & "'" & common.fix_sql("EMP" & employeeRecord.EmployeeID) & "'" & delimiter

                ' Removes the two characters of the final ", ": "CoLastName, CardID, " becomes
                ' "CoLastName, CardID".
                fields = fields.Substring(0, fields.Length - 2)
                values = values.Substring(0, values.Length - 2)

                Dim sqlValue As String = ""
                ' For example, insert into Import_Employee_Cards (CoLastName, CardID) values
                ' ('Acme', 'EMP42') when skip blanks leaves only those columns.
                sqlValue = insertField & fields & valuesField & values & endString


                ' The visible description is the cleaned name, followed by any collected warnings
                ' on the following lines.
                Dim description As String = common.remove_tags(employeeRecord.EmployeeName, False)
                If Not invalidReason = "" Then
                    description = description & vbNewLine & invalidReason
                End If
                ' The SQL, raw JSON, individual flag as the text True or False, name and record
                ' number travel with the grid row in virtualFields.
                virtualFields.Add("SQL", sqlValue)
                virtualFields.Add("JSON", employeeRecord.json)
                virtualFields.Add("isIndividual", CStr(isIndividual))
                virtualFields.Add("Name", employeeRecord.EmployeeName)
                virtualFields.Add("RecordNumber", employeeRecord.EmployeeID)
                ' Employee rows pass True as the third value, as valid job rows do, while invalid
                ' job rows pass False there; the final "C" argument is passed only for employees.
                AccountingLinkMain.dgv_view_data.Rows.Add("Employee", description, True, False, "EMP" & employeeRecord.EmployeeID, virtualFields, "C")
                common.writeLogToTalreVo(common.remove_tags(employeeRecord.EmployeeName, False) & " - EMP" & employeeRecord.EmployeeID, "Employee", "Downloaded", 1, "")
                ' DoEvents lets the form repaint and respond to input between records while the
                ' loop runs.
                update_label(True, cnt)
                Application.DoEvents()
            Next
        End If
    End Sub
    ''' <summary>
    ''' For each job, rejects it when IssuedDate is empty; otherwise maps stage, site, manager and
    ''' customer from either V11 or pre-V11 fields into one Import_Jobs insert stored on a grid row.
    ''' </summary>
    Public Sub process_jobs_v11(jobsData As IList(Of JobResult))
        If AccountingLinkMain.debug = True Then
            common.write_debug("Start Process Jobs")
        End If
        Dim cnt As Integer = 0
        If jobsData.Count > 0 Then
            For Each jobRecord As JobResult In jobsData
                Dim virtualFields As New Collections.Specialized.NameValueCollection
                Dim invalidReason As String = ""
                cnt += 1
                ' isInvalid and invalidReason2 gather blocking errors, which produce a rejected
                ' row with no SQL.
                Dim isInvalid As Boolean = False
                Dim invalidReason2 As String = ""
                'Set Job Numbers and Customer IDs to value Pre V11 to avoid errors
                If AccountingLinkMain.V11 = False Then
                    ' A non-numeric JobNo makes CInt raise an exception out of this method,
                    ' stopping the remaining jobs.
                    jobRecord.JobID = CInt(jobRecord.JobNo)
                End If

                ' An empty IssuedDate is the only check that marks a job invalid; the message is
                ' kept in txttoadd on AccountingLinkMain and logged with 3 where valid rows use 1.
                If jobRecord.IssuedDate = "" Then
                    AccountingLinkMain.txttoadd = CStr(jobRecord.JobID) & " Issued Date is empty"
                    common.writeLogToTalreVo("", "Validation Error", AccountingLinkMain.txttoadd, 3, "")
                    isInvalid = True
                    invalidReason2 = invalidReason2 & AccountingLinkMain.txttoadd & vbNewLine
                End If
                If isInvalid = True Then
                    ' Invalid jobs get a row with False as the third value, an empty virtualFields
                    ' and no SQL. The third cell is then locked read-only, the fourth left
                    ' editable and the description cell shaded light pink.
                    AccountingLinkMain.dgv_view_data.Rows.Add("Invalid Job", "Invalid Job - Validation Error" & vbNewLine & invalidReason2.TrimEnd, False, False, jobRecord.JobID, virtualFields, "")
                    AccountingLinkMain.dgv_view_data.Rows.Item(AccountingLinkMain.dgv_view_data.Rows.Count - 1).Cells(2).ReadOnly = True
                    AccountingLinkMain.dgv_view_data.Rows.Item(AccountingLinkMain.dgv_view_data.Rows.Count - 1).Cells(3).ReadOnly = False
                    AccountingLinkMain.dgv_view_data.Rows.Item(AccountingLinkMain.dgv_view_data.Rows.Count - 1).Cells(1).Style.BackColor = Drawing.Color.LightPink
                    common.writeLogToTalreVo(CStr(jobRecord.JobID), "Invalid Job", "Downloaded", 3, "")
                Else
                    Dim issueDate As New Collections.Specialized.NameValueCollection
                    ' Only reached with a non-empty IssuedDate; the formatted value replaces it
                    ' and is what goes into StartDate.
                    issueDate = formatDate(jobRecord.IssuedDate, False)
                    jobRecord.IssuedDate = issueDate.Item("newValue")
                    If issueDate.Item("warning") <> "" Then
                        invalidReason = invalidReason & issueDate.Item("warning") & vbNewLine
                    End If

                    ' Defaults to "0", so a stage ID outside 1 to 5 is sent as 0 percent complete.
                    Dim sqlJobStage As String = "0"
                    Dim sqlJobAddress As String = ""
                    Dim sqlJobLinkedCustomer As String = ""
                    'Described as JobName in TalreVo Help
                    'Viewed as JobDescription in AccountRight
                    Dim sqlJobActualName As String = ""
                    Dim sqlJobManager As String = ""
                    'Format Job Stage Data is Stored in depending on Prior 11 or Post V11
                    If AccountingLinkMain.V11 = True Then
                        'Set Job Status based on ID For V11
                        If jobRecord.Stage.StageID = "1" Or jobRecord.Stage.StageID = "2" Then
                            'Quote Set Not Started
                            sqlJobStage = "0"
                        ElseIf jobRecord.Stage.StageID = "3" Then
                            'Order Set 50 % (In Progress)
                            sqlJobStage = "50"
                        ElseIf jobRecord.Stage.StageID = "4" Or jobRecord.Stage.StageID = "5" Then
                            'Order Set 100 % (Completed)
                            sqlJobStage = "100"
                        End If
                        sqlJobAddress = jobRecord.Site.SiteName
                        ' A name over 25 characters is cut to its first 25, while a 25-character
                        ' name is kept whole. Site and SiteName must not be Nothing, since Length
                        ' is read directly.
                        If sqlJobAddress.Length > 25 Then
                            sqlJobAddress = sqlJobAddress.Substring(0, 25)
                        End If
                        sqlJobManager = jobRecord.ProjectManger
                        ' A manager value of "-1" is sent as an empty Manager.
                        If sqlJobManager = "-1" Then
                            sqlJobManager = ""
                        End If
                        ' A job with no Customer object gets an empty LinkedCustomer rather than
                        ' an error.
                        If Not jobRecord.Customer Is Nothing Then
                            sqlJobLinkedCustomer = jobRecord.Customer.CompanyName
                        Else
                            sqlJobLinkedCustomer = ""
                        End If
                    Else
                        'Set Job Status based on Stage for Pre V11
                        If jobRecord.v10Stage = "1" Or jobRecord.v10Stage = "2" Then
                            'Quote Set Not Started
                            sqlJobStage = "0"
                        ElseIf jobRecord.v10Stage = "3" Then
                            'Order Set 50 % (In Progress)
                            sqlJobStage = "50"
                        ElseIf jobRecord.v10Stage = "4" Or jobRecord.v10Stage = "5" Then
                            'Order Set 100 % (Completed)
                            sqlJobStage = "100"
                        End If
                        ' Pre-V11 records read site and company from the v10 fields, apply the
                        ' same 25-character cut to the site, and leave sqlJobManager empty.
                        sqlJobAddress = jobRecord.v10Site
                        If sqlJobAddress.Length > 25 Then
                            sqlJobAddress = sqlJobAddress.Substring(0, 25)
                        End If
                        sqlJobLinkedCustomer = jobRecord.v10CompanyName
                    End If
                    'Proccess And Validate Data On Import Set Up
                    If sqlJobManager.Length > 25 Then
                        sqlJobManager = sqlJobManager.Substring(0, 25)
                    End If
                    ' Description must not be Nothing. Over 255 characters it is cut to 255.
                    If jobRecord.Description.Length > 255 Then
                        jobRecord.Description = jobRecord.Description.Substring(0, 255)
                    End If
                    'Running Variables
                    Dim sqlStatement As String = ""
                    'Parse Data Into SQL Statement
                    sqlStatement = "insert into Import_Jobs (LinkedCustomer,JobNumber,JobName,Description,Contact,StartDate,Header,PercentComplete,InactiveJob, Manager) values "
                    sqlStatement = sqlStatement & "("
                    'Format Job Name
                    sqlStatement = sqlStatement & "'" & common.fix_sql(common.remove_tags(sqlJobLinkedCustomer, False)) & "'," 'LinkedCustomer
                    sqlStatement = sqlStatement & "'" & common.fix_sql(common.remove_tags(CStr(jobRecord.JobID), False)) & "'," 'JobNumber
                    ' JobName receives the truncated site name, not the job's description.
                    sqlStatement = sqlStatement & "'" & common.fix_sql(common.remove_tags(sqlJobAddress, False)) & "'," 'JobName
                    sqlStatement = sqlStatement & "'" & common.fix_sql(common.remove_tags(jobRecord.Description, False)) & "'," 'Description
                    sqlStatement = sqlStatement & "'" & common.fix_sql(common.remove_tags(jobRecord.SalesPerson, False)) & "'," 'Contact
                    sqlStatement = sqlStatement & "'" & common.fix_sql(common.remove_tags(jobRecord.IssuedDate, False)) & "'," 'StartDate
                    ' Header 'D' and InactiveJob 'N' are the same for every job.
                    sqlStatement = sqlStatement & "'D'," 'Header
                    ' Stage "3" arrives here as '50', and stages "4" or "5" as '100'.
                    sqlStatement = sqlStatement & "'" & common.fix_sql(common.remove_tags(sqlJobStage, False)) & "'," 'PercentComplete
                    sqlStatement = sqlStatement & "'N'," 'InactiveJob
                    sqlStatement = sqlStatement & "'" & common.fix_sql(common.remove_tags(sqlJobManager, False)) & "'" 'Manager
                    sqlStatement = sqlStatement & ")"
                    virtualFields.Add("SQL", sqlStatement)
                    virtualFields.Add("JSON", jobRecord.json)
                    virtualFields.Add("RecordNumber", CStr(jobRecord.JobID))
                    ' Valid job rows are keyed by the numeric JobID rather than a prefixed card
                    ' ID, and pass no final column value.
                    AccountingLinkMain.dgv_view_data.Rows.Add("Job", "Job " & CStr(jobRecord.JobID) & " for Client " & common.remove_tags(sqlJobLinkedCustomer, False), True, False, jobRecord.JobID, virtualFields)
                    common.writeLogToTalreVo(CStr(jobRecord.JobID), "Job", "Downloaded", 1, "")
                    ' Progress is refreshed only for valid jobs, so after an invalid job the label
                    ' waits until the next valid one, which passes the higher cnt.
                    update_label(True, cnt)
                    Application.DoEvents()
                End If
            Next
        End If
    End Sub
End Class
