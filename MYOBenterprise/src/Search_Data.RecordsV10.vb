' Converts XML server responses for employees, client invoices, payments, supplier or contractor
' invoices, jobs and inventory journals into typed result lists, and also holds MYOB ODBC lookups
' and bank-detail formatters. Each process_*2 method follows the same path: an optional debug log,
' common.remove_tags, escaping of spaced ampersands, loading into an XmlDocument, renaming each
' record element to its result class name so XmlSerializer can read it, attaching nested lists,
' and then handing the list to the matching *_v11 routine. Any exception is caught, stored in
' AccountingLinkMain.txttoadd and written with writeLogToTalreVo, so callers get no return value
' or exception. checkCategoryExists and checkJobExists share AccountingLinkMain.m_objOdbcConn:
' each call sets its connection string, then opens and closes it.
Imports System.Xml

Partial Public Class Search_Data
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Turns an Employees response into EmployeeResult objects and passes the full list to
    ''' process_employees_v11; if any record fails, the whole batch is logged as an error and
    ''' nothing is passed on.
    ''' </summary>
    Public Sub process_employees2(ByVal server_response As String)
        If AccountingLinkMain.debug = True Then
            common.write_debug("Start Process Employees")
        End If
        server_response = common.remove_tags(server_response, True)
        ' Only ampersands with a space on each side are escaped, so "Smith & Co" becomes "Smith
        ' &amp; Co", while a bare "A&B" stays raw, makes LoadXml throw, and ends in the Catch.
        server_response = Replace(server_response, " & ", " &amp; ")

        Try
            Dim thisEmployeeResult As New EmployeeResult

            Dim doc As New Xml.XmlDocument
            doc.LoadXml(server_response)
            Dim nodelist As Xml.XmlNodeList = doc.GetElementsByTagName("Employees")
            ' XmlNodeList.Item returns Nothing when there is no Employees element, so the
            ' SelectNodes call below then throws and the error is logged instead.
            Dim parent As Xml.XmlNode = nodelist.Item(0)
            Dim employees As IList(Of EmployeeResult) = New List(Of EmployeeResult)

            ' The leading // makes this XPath search the whole document, so every Employee element
            ' is selected, not only the direct children of parent.
            Dim children As XmlNodeList = parent.SelectNodes("//Employee")
            For Each child As XmlNode In children
                Dim serializer As New System.Xml.Serialization.XmlSerializer(thisEmployeeResult.GetType())
                ' Renaming the root to the class name matches the root XmlSerializer expects by
                ' default, and stripping the EMP prefix turns <ID>EMP42</ID> into <ID>42</ID>;
                ' only tags written without attributes are matched by these plain string replaces.
                Dim json As String = child.OuterXml.Replace("<Employee>", "<EmployeeResult>").Replace("</Employee>", "</EmployeeResult>").Replace("<ID>EMP", "<ID>")

                ' Deserialize returns Object, which is converted implicitly to EmployeeResult
                ' here; the rewritten XML is then kept on the result.
                thisEmployeeResult = serializer.Deserialize(New System.IO.StringReader(json))
                thisEmployeeResult.json = json
                employees.Add(thisEmployeeResult)

            Next

            ' If no Employee elements exist, an empty list is still passed on.
            process_employees_v11(employees)
        Catch ex As Exception
            AccountingLinkMain.txttoadd = "Error Processing Employees: " & ex.Message
            common.writeLogToTalreVo("", "Error", AccountingLinkMain.txttoadd, 0, "")
        End Try

    End Sub

    ''' <summary>
    ''' Builds InvoiceResult objects from a ClientInvoices response, attaches each invoice's own
    ''' Department children as InvoiceDepartmentResult items, and passes the list to
    ''' process_client_invoices_v11.
    ''' </summary>
    Public Sub process_client_invoices2(ByVal server_response As String)
        If AccountingLinkMain.debug = True Then
            common.write_debug("Start Process Invoices")
        End If
        server_response = common.remove_tags(server_response, True)
        server_response = Replace(server_response, " & ", " &amp; ")

        Try
            Dim thisInvoiceResult As New InvoiceResult

            Dim doc As New Xml.XmlDocument
            doc.LoadXml(server_response)
            Dim nodelist As Xml.XmlNodeList = doc.GetElementsByTagName("ClientInvoices")
            Dim parent As Xml.XmlNode = nodelist.Item(0)
            Dim invoices As IList(Of InvoiceResult) = New List(Of InvoiceResult)

            ' Absolute XPath: every Invoice element anywhere in the document is read as a client
            ' invoice.
            Dim children As XmlNodeList = parent.SelectNodes("//Invoice")
            For Each child As XmlNode In children
                Dim serializer As New System.Xml.Serialization.XmlSerializer(thisInvoiceResult.GetType())
                Dim json As String = child.OuterXml.Replace("<Invoice>", "<InvoiceResult>").Replace("</Invoice>", "</InvoiceResult>")

                thisInvoiceResult = serializer.Deserialize(New System.IO.StringReader(json))
                thisInvoiceResult.json = json

                ' Get departments for this invoice (job)
                Dim departmentNodes As XmlNodeList = child.SelectNodes("./Department")
                ' A new list is created for each invoice, so an invoice without departments gets
                ' an empty list rather than Nothing.
                Dim departments As IList(Of InvoiceDepartmentResult) = New List(Of InvoiceDepartmentResult)
                For Each dept As XmlNode In departmentNodes
                    Dim thisDeptResult As New InvoiceDepartmentResult
                    Dim newSerializer As New System.Xml.Serialization.XmlSerializer(thisDeptResult.GetType())
                    ' The json variable is reused here only after the invoice's own XML has been
                    ' stored on thisInvoiceResult.json, so the invoice keeps its full record.
                    json = dept.OuterXml.Replace("<Department>", "<InvoiceDepartmentResult>").Replace("</Department>", "</InvoiceDepartmentResult>")
                    thisDeptResult = newSerializer.Deserialize(New System.IO.StringReader(json))
                    departments.Add(thisDeptResult)
                Next
                thisInvoiceResult.Departments = departments

                invoices.Add(thisInvoiceResult)

            Next
            process_client_invoices_v11(invoices)
        Catch ex As Exception
            AccountingLinkMain.txttoadd = "Error Processing Client Invoices: " & ex.Message
            common.writeLogToTalreVo("", "Error", AccountingLinkMain.txttoadd, 0, "")
        End Try

    End Sub

    ''' <summary>
    ''' Builds PaymentResult objects from a ClientPayments response, attaching each payment's direct
    ''' Invoice children as paymentInvoice items and its FinanceFeeBreakdown children, then passes
    ''' the list to process_payments_v11.
    ''' </summary>
    Public Sub process_payments2(ByVal server_response As String)
        If AccountingLinkMain.debug = True Then
            common.write_debug("Start Process Payments")
        End If
        server_response = common.remove_tags(server_response, True)
        server_response = Replace(server_response, " & ", " &amp; ")

        Try
            Dim thisPaymentResult As New PaymentResult

            Dim doc As New Xml.XmlDocument
            doc.LoadXml(server_response)
            Dim nodelist As Xml.XmlNodeList = doc.GetElementsByTagName("ClientPayments")
            Dim parent As Xml.XmlNode = nodelist.Item(0)
            Dim payments As IList(Of PaymentResult) = New List(Of PaymentResult)

            ' Every ClientPayment element in the document is selected, wherever it sits.
            Dim children As XmlNodeList = parent.SelectNodes("//ClientPayment")
            For Each child As XmlNode In children
                Dim serializer As New System.Xml.Serialization.XmlSerializer(thisPaymentResult.GetType())
                Dim json As String = child.OuterXml.Replace("<ClientPayment>", "<PaymentResult>").Replace("</ClientPayment>", "</PaymentResult>")

                thisPaymentResult = serializer.Deserialize(New System.IO.StringReader(json))
                thisPaymentResult.json = json


                ' The relative ./Invoice path limits this to invoices nested directly inside this
                ' payment.
                Dim InvoicesForPayment As XmlNodeList = child.SelectNodes("./Invoice")
                Dim paymentInvoices As IList(Of paymentInvoice) = New List(Of paymentInvoice)
                For Each inv As XmlNode In InvoicesForPayment
                    Dim pInvoice As New paymentInvoice
                    Dim newSerializer As New System.Xml.Serialization.XmlSerializer(pInvoice.GetType())
                    json = inv.OuterXml.Replace("<Invoice>", "<paymentInvoice>").Replace("</Invoice>", "</paymentInvoice>")
                    pInvoice = newSerializer.Deserialize(New System.IO.StringReader(json))
                    paymentInvoices.Add(pInvoice)
                Next
                thisPaymentResult.Invoices = paymentInvoices

                Dim FinanceFeeBreakdown As XmlNodeList = child.SelectNodes("./FinanceFeeBreakdown")
                Dim financeFees As IList(Of FinanceFeeBreakdown) = New List(Of FinanceFeeBreakdown)
                For Each fee As XmlNode In FinanceFeeBreakdown
                    Dim ffee As New FinanceFeeBreakdown
                    Dim newSerializer As New System.Xml.Serialization.XmlSerializer(ffee.GetType())
                    ' No rename is needed here because the element name already equals the
                    ' FinanceFeeBreakdown class name.
                    json = fee.OuterXml
                    ffee = newSerializer.Deserialize(New System.IO.StringReader(json))
                    financeFees.Add(ffee)
                Next
                thisPaymentResult.FinanceFeeBreakdown = financeFees


                payments.Add(thisPaymentResult)

            Next
            process_payments_v11(payments)
        Catch ex As Exception
            AccountingLinkMain.txttoadd = "Error Processing Invoice Payments: " & ex.Message
            common.writeLogToTalreVo("", "Error", AccountingLinkMain.txttoadd, 0, "")
        End Try

    End Sub

    ''' <summary>
    ''' Handles both supplier and contractor invoice responses through one path, labelling each
    ''' record's Type from the response kind and from whether its InvoiceType mentions Invoice.
    ''' </summary>
    Public Sub process_supplier_invoices2(ByVal server_response As String)
        If AccountingLinkMain.debug = True Then
            common.write_debug("Start Process Supplier Invoices and Credits")
        End If

        server_response = common.remove_tags(server_response, True)
        server_response = Replace(server_response, " & ", " &amp; ")
        ' Contractor invoices come as ContractorInvoices//ContractorInvoice and keep their kind.
        Dim kind As String = If(server_response.Contains("<ContractorInvoices>"), "Contractor", "Supplier")
        ' This substring replace also turns ContractorInvoices into SupplierInvoices, so the root
        ' and the records both fit the supplier lookups; any text content containing
        ' ContractorInvoice is rewritten too.
        server_response = server_response.Replace("ContractorInvoice", "SupplierInvoice")

        Try
            Dim thisInvoiceResult As New SupplierInvoiceResult

            Dim doc As New Xml.XmlDocument
            doc.LoadXml(server_response)
            Dim nodelist As Xml.XmlNodeList = doc.GetElementsByTagName("SupplierInvoices")
            Dim parent As Xml.XmlNode = nodelist.Item(0)
            Dim invoices As IList(Of SupplierInvoiceResult) = New List(Of SupplierInvoiceResult)

            Dim children As XmlNodeList = parent.SelectNodes("//SupplierInvoice")
            For Each child As XmlNode In children
                Dim serializer As New System.Xml.Serialization.XmlSerializer(thisInvoiceResult.GetType())
                Dim json As String = child.OuterXml.Replace("<SupplierInvoice>", "<SupplierInvoiceResult>").Replace("</SupplierInvoice>", "</SupplierInvoiceResult>")

                thisInvoiceResult = serializer.Deserialize(New System.IO.StringReader(json))
                thisInvoiceResult.json = json

                ' Get departments for this invoice (job)
                Dim departmentNodes As XmlNodeList = child.SelectNodes("./Department")
                Dim departments As IList(Of SupplierInvoiceDepartmentResult) = New List(Of SupplierInvoiceDepartmentResult)
                For Each dept As XmlNode In departmentNodes
                    Dim thisDeptResult As New SupplierInvoiceDepartmentResult
                    Dim newSerializer As New System.Xml.Serialization.XmlSerializer(thisDeptResult.GetType())
                    json = dept.OuterXml.Replace("<Department>", "<SupplierInvoiceDepartmentResult>").Replace("</Department>", "</SupplierInvoiceDepartmentResult>")
                    thisDeptResult = newSerializer.Deserialize(New System.IO.StringReader(json))
                    departments.Add(thisDeptResult)
                Next
                thisInvoiceResult.Departments = departments
                ' Contains is case-sensitive. For example, a contractor record with InvoiceType
                ' "Credit Note" becomes "Contractor Credit". If InvoiceType is Nothing, this
                ' throws and the whole batch goes to the Catch.
                If thisInvoiceResult.InvoiceType.Contains("Invoice") Then
                    thisInvoiceResult.Type = kind & " Invoice"
                Else
                    thisInvoiceResult.Type = kind & " Credit"
                End If

                invoices.Add(thisInvoiceResult)
            Next
            process_supplier_invoices_v11(invoices)

        Catch ex As Exception
            AccountingLinkMain.txttoadd = "Error Processing Supplier Invoices: " & ex.Message
            common.writeLogToTalreVo("", "Error", AccountingLinkMain.txttoadd, 0, "")
        End Try
    End Sub

    ''' <summary>
    ''' Builds JobResult objects from a Jobs response and groups each job's Department children into
    ''' JobSectionResult entries keyed by the department's Section text, then passes the list to
    ''' process_jobs_v11.
    ''' </summary>
    Public Sub process_jobs2(ByVal server_response As String)
        If AccountingLinkMain.debug = True Then
            common.write_debug("Start Process Jobs")
        End If


        server_response = common.remove_tags(server_response, True)
        server_response = Replace(server_response, " & ", " &amp; ")

        Try
            Dim thisJobResult As New JobResult

            Dim doc As New Xml.XmlDocument
            doc.LoadXml(server_response)
            Dim nodelist As Xml.XmlNodeList = doc.GetElementsByTagName("Jobs")
            Dim parent As Xml.XmlNode = nodelist.Item(0)
            Dim jobs As IList(Of JobResult) = New List(Of JobResult)

            Dim children As XmlNodeList = parent.SelectNodes("//Job")
            For Each child As XmlNode In children
                Dim serializer As New System.Xml.Serialization.XmlSerializer(thisJobResult.GetType())
                Dim json As String = child.OuterXml.Replace("<Job>", "<JobResult>").Replace("</Job>", "</JobResult>")

                thisJobResult = serializer.Deserialize(New System.IO.StringReader(json))
                thisJobResult.json = json


                ' Setup the Departments and Sections.
                Dim departmentNodes As XmlNodeList = child.SelectNodes("./Department")
                ' Each department is added to the section whose name equals its Section text;
                ' departments with Sections A, B, A give Sections [A(d1, d3), B(d2)].
                For Each dept As XmlNode In departmentNodes
                    Dim thisDeptResult As New JobDepartmentResult
                    Dim newSerializer As New System.Xml.Serialization.XmlSerializer(thisDeptResult.GetType())
                    json = dept.OuterXml.Replace("<Department>", "<JobDepartmentResult>").Replace("</Department>", "</JobDepartmentResult>")
                    thisDeptResult = newSerializer.Deserialize(New System.IO.StringReader(json))

                    Dim currentSectionName As String = ""
                    ' A fresh section object is prepared for every department, but it is only
                    ' added to the job when no existing section matches.
                    Dim currentSectionResult As New JobSectionResult
                    If dept.SelectSingleNode("./Section") IsNot Nothing Then
                        currentSectionResult.SectionName = dept.SelectSingleNode("./Section").InnerText
                        If currentSectionResult.SectionName Is Nothing Then
                            currentSectionResult.SectionName = ""
                        End If
                    End If
                    ' Sections is Nothing until the first department creates it in the Else branch
                    ' below, unless the deserialized job already had sections.
                    If thisJobResult.Sections IsNot Nothing Then
                        Dim sectionFound As Boolean = False
                        For Each jobsection As JobSectionResult In thisJobResult.Sections
                            Dim deptSectionName As String = ""
                            If dept.SelectSingleNode("./Section") Is Nothing Then
                                deptSectionName = ""
                            Else
                                deptSectionName = dept.SelectSingleNode("./Section").InnerText
                            End If
                            ' VB string = treats Nothing and "" as equal, so departments without a
                            ' Section element fall into one section together.
                            If jobsection.SectionName = deptSectionName Then
                                currentSectionResult = jobsection
                                ' Existing sections reached here were given a Departments list
                                ' when they were created, so Add has a list to append to.
                                currentSectionResult.Departments.Add(thisDeptResult)
                                sectionFound = True
                                Exit For
                            End If
                        Next
                        If Not sectionFound Then
                            Dim newDepts As IList(Of JobDepartmentResult) = New List(Of JobDepartmentResult)
                            newDepts.Add(thisDeptResult)
                            currentSectionResult.Departments = newDepts
                            thisJobResult.Sections.Add(currentSectionResult)
                        End If
                    Else
                        Dim newDepts As IList(Of JobDepartmentResult) = New List(Of JobDepartmentResult)
                        newDepts.Add(thisDeptResult)
                        currentSectionResult.Departments = newDepts

                        Dim newSections As IList(Of JobSectionResult) = New List(Of JobSectionResult)
                        newSections.Add(currentSectionResult)
                        thisJobResult.Sections = newSections
                    End If

                Next

                jobs.Add(thisJobResult)

            Next
            process_jobs_v11(jobs)
        Catch ex As Exception
            AccountingLinkMain.txttoadd = "Error Processing Invoice Payments: " & ex.Message
            common.writeLogToTalreVo("", "Error", AccountingLinkMain.txttoadd, 0, "")
        End Try
    End Sub

    ''' <summary>
    ''' Reads an InventoryJournals response into InventoryJournalResult objects for
    ''' process_inventory_journals_v11, but first logs any Error entries and stops if the response
    ''' contains an Errors element.
    ''' </summary>
    Public Sub process_inventory_journals2(ByVal server_response As String)
        If AccountingLinkMain.debug = True Then
            common.write_debug("Start Process Inventory Journals")
        End If


        server_response = common.remove_tags(server_response, True)
        server_response = Replace(server_response, " & ", " &amp; ")

        Try
            Dim thisJournalResult As New InventoryJournalResult
            Dim journals As IList(Of InventoryJournalResult) = New List(Of InventoryJournalResult)
            Dim thisError As New ErrorResult
            Dim errors As IList(Of ErrorResult) = New List(Of ErrorResult)

            Dim doc As New Xml.XmlDocument
            doc.LoadXml(server_response)
            Dim errorNodeList As Xml.XmlNodeList = doc.GetElementsByTagName("Errors")
            ' When an Errors element is present, every Error is logged at level 3 and the method
            ' returns without passing any journals from this response on.
            If errorNodeList.Count > 0 Then
                Dim errorParent As Xml.XmlNode = errorNodeList.Item(0)

                Dim errorChildren As XmlNodeList = errorParent.SelectNodes("//Error")
                For Each errChild As XmlNode In errorChildren
                    Dim newSerializer As New System.Xml.Serialization.XmlSerializer(thisError.GetType())
                    Dim errJson As String = errChild.OuterXml.Replace("<Error>", "<ErrorResult>").Replace("</Error>", "</ErrorResult>")
                    thisError = newSerializer.Deserialize(New System.IO.StringReader(errJson))
                    thisError.json = errJson
                    common.writeLogToTalreVo("", "Error", thisError.ErrorType & " :: " & thisError.Message, 3, "")
                Next
                Exit Sub

            End If

            Dim nodelist As Xml.XmlNodeList = doc.GetElementsByTagName("InventoryJournals")
            Dim parent As Xml.XmlNode = nodelist.Item(0)

            ' The element name InventoryJounal is matched exactly as spelled here and in the
            ' rename below.
            Dim children As XmlNodeList = parent.SelectNodes("//InventoryJounal")
            For Each child As XmlNode In children
                Dim serializer As New System.Xml.Serialization.XmlSerializer(thisJournalResult.GetType())
                Dim json As String = child.OuterXml.Replace("<InventoryJounal>", "<InventoryJournalResult>").Replace("</InventoryJounal>", "</InventoryJournalResult>")
                thisJournalResult = serializer.Deserialize(New System.IO.StringReader(json))
                thisJournalResult.json = json
                journals.Add(thisJournalResult)
            Next
            process_inventory_journals_v11(journals)
        Catch ex As Exception
            AccountingLinkMain.txttoadd = "Error Processing Inventory Journals: " & ex.Message
            common.writeLogToTalreVo("", "Error", AccountingLinkMain.txttoadd, 0, "")
        End Try
    End Sub

    ''' <summary>
    ''' Returns a Boolean, typed as Object because there is no As clause, saying whether a
    ''' CostCentres row has this identification; a query failure also returns False, so callers
    ''' cannot tell failure from absence.
    ''' </summary>
    Public Function checkCategoryExists(ByVal categoryName As String)
        Dim truncatedCategoryName As String = categoryName
        ' Only the first 15 characters are compared, so a 20-character name is looked up by its
        ' 15-character prefix.
        If categoryName.Length > 15 Then
            truncatedCategoryName = categoryName.Substring(0, 15)
        End If

        Dim cmd_string As String
        Dim exists As Boolean = False

        ' common.fix_sql is applied to the value before it is placed inside the quoted SQL
        ' literal.
        cmd_string = "select CostCentreIdentification from CostCentres WHERE CostCentreIdentification = '" & common.fix_sql(truncatedCategoryName) & "'"

        Dim connection_string As String = AccountingLinkMain.myobCS("")
        AccountingLinkMain.m_objOdbcConn.ConnectionString = connection_string
        Try
            AccountingLinkMain.m_objOdbcConn.Open()
            Dim cmd As New System.Data.Odbc.OdbcCommand(cmd_string, AccountingLinkMain.m_objOdbcConn)
            Dim adapter As New System.Data.Odbc.OdbcDataAdapter()

            adapter.SelectCommand = cmd
            Dim dr As System.Data.Odbc.OdbcDataReader = cmd.ExecuteReader()
            Dim i As Long = 0
            ' Any returned row marks the category as found; the row content itself is not read.
            Do While dr.Read()
                exists = True
            Loop

        Catch OdbcEx As Exception
            AccountingLinkMain.txttoadd = "Error getting MYOB category list: " & OdbcEx.Message
            common.writeLogToTalreVo("", "Error", AccountingLinkMain.txttoadd, 0, "")
            AccountingLinkMain.m_objOdbcConn.Close()
            Return False
        End Try
        AccountingLinkMain.m_objOdbcConn.Close()

        If exists = False Then
            Return False
        End If

        Return True
    End Function
    ''' <summary>
    ''' Looks up a job number in MYOB and, if it is missing, inserts it into Import_Jobs. It returns
    ''' True when the job already exists or the insert committed, and False when either the lookup
    ''' or the insert fails.
    ''' </summary>
    Public Function checkJobExists(ByVal jobName As String)
        Dim cmd_string As String
        Dim exists_command As String
        Dim exists As Boolean = False

        cmd_string = "select JobNumber from Jobs WHERE JobNumber = '" & common.fix_sql(jobName) & "'"

        Dim connection_string As String = AccountingLinkMain.myobCS("")
        AccountingLinkMain.m_objOdbcConn.ConnectionString = connection_string
        Try
            AccountingLinkMain.m_objOdbcConn.Open()
            Dim cmd As New System.Data.Odbc.OdbcCommand(cmd_string, AccountingLinkMain.m_objOdbcConn)
            Dim adapter As New System.Data.Odbc.OdbcDataAdapter()

            adapter.SelectCommand = cmd
            Dim dr As System.Data.Odbc.OdbcDataReader = cmd.ExecuteReader()
            Dim i As Long = 0
            Do While dr.Read()
                exists = True
            Loop

        Catch OdbcEx As Exception
            AccountingLinkMain.txttoadd = "Error getting MYOB jobs list: " & OdbcEx.Message
            common.writeLogToTalreVo("", "Error", AccountingLinkMain.txttoadd, 0, "")
            AccountingLinkMain.m_objOdbcConn.Close()
            ' A failed lookup returns here, so no insert is attempted.
            Return False
        End Try
        AccountingLinkMain.m_objOdbcConn.Close()

        If exists = False Then


            ' The new job row gets the fixed name talreVo Tracking and Header 'D'; only the job
            ' number comes from the caller.
            exists_command = "insert into Import_Jobs (JobNumber, JobName, Header) values ('" & common.fix_sql(jobName) & "', 'talreVo Tracking', 'D')"
            Try
                AccountingLinkMain.m_objOdbcConn.ConnectionString = connection_string
                Dim command = New System.Data.Odbc.OdbcCommand
                command = AccountingLinkMain.m_objOdbcConn.CreateCommand()
                AccountingLinkMain.m_objOdbcConn.Open()
                ' The insert runs inside a transaction that is committed right after
                ' ExecuteNonQuery; if it throws, Commit is skipped and the connection is closed in
                ' the Catch.
                Dim myTrans As System.Data.Odbc.OdbcTransaction = AccountingLinkMain.m_objOdbcConn.BeginTransaction
                command.Transaction = myTrans
                command.CommandText = exists_command
                command.ExecuteNonQuery()
                myTrans.Commit()
            Catch OdbcEx As Exception
                AccountingLinkMain.m_objOdbcConn.Close()
                AccountingLinkMain.txttoadd = "Error adding new job " + jobName + " to the job list: " & OdbcEx.Message
                common.writeLogToTalreVo("", "Error", AccountingLinkMain.txttoadd, 0, "")
                Return False
            End Try
            AccountingLinkMain.m_objOdbcConn.Close()
        End If

        Return True
    End Function

    ''' <summary>
    ''' Returns the string "Valid" regardless of accountNo.
    ''' </summary>
    Public Function validateAccountNumberInMYOB(ByVal accountNo As String)
        Try
            Return "Valid"
        Catch ex As Exception
            Return "Unknown"
        End Try

    End Function


    ''' <summary>
    ''' Returns a NameValueCollection with warning, oldValue and newValue. After dashes and spaces
    ''' are removed, values longer than 9 characters are cut to 9, and shorter non-numeric values
    ''' become "Invalid"; in both cases a warning is set.
    ''' </summary>
    Public Function formatAccountNo(ByVal thisString As String)
        Dim vals As System.Collections.Specialized.NameValueCollection = New System.Collections.Specialized.NameValueCollection()

        vals.Add("warning", "")
        vals.Add("oldValue", thisString)
        vals.Add("newValue", "")

        Try
            ' Empty input skips all checks, so newValue is "" and warning stays empty; Nothing
            ' also compares equal to "" here.
            If thisString <> "" Then

                thisString = thisString.Replace("-", "")
                thisString = thisString.Replace(" ", "")

                ' For example, "12-345 678901" becomes "12345678901" (11 characters) and is cut to
                ' "123456789". The warning shows the cut value, and the cut value is not checked
                ' with IsNumeric.
                If thisString.Length > 9 Then
                    thisString = thisString.Substring(0, 9)
                    vals("warning") = "WARNING - Bank Account number '" + thisString + "' is too long. Truncated to 9 numbers." & vbCrLf
                Else
                    ' IsNumeric accepts any numeric text, so a short value such as "1234" passes
                    ' without a warning.
                    If Not IsNumeric(thisString) Then
                        vals("warning") = "WARNING - Bank Account number '" + thisString + "' is invalid. Must be 9 numbers. Bank account number will not be imported." & vbCrLf
                        thisString = "Invalid"
                    End If
                End If
            End If
        Catch ex As Exception

        End Try

        vals("newValue") = thisString


        Return vals
    End Function

    ''' <summary>
    ''' Returns warning, oldValue and newValue, with warning always empty. Six-character input gets
    ''' a dash, and seven-character input has its spaces turned into dashes; other lengths come back
    ''' unchanged.
    ''' </summary>
    Public Function formatBSB(ByVal thisString As String)
        Dim vals As System.Collections.Specialized.NameValueCollection = New System.Collections.Specialized.NameValueCollection()
        Dim newvalue As String = ""

        vals.Add("warning", "")
        vals.Add("oldValue", thisString)
        vals.Add("newValue", "")



        If (AccountingLinkMain.globalCountry = "NZ") Then
            ' After a 7-character replace the length is still 7, so the 6-character branch below
            ' does not also apply.
            If thisString.Length = 7 Then
                thisString = thisString.Replace(" ", "-")

            End If
            If thisString.Length = 6 Then
                ' NZ split is 2 then 4, so "123456" becomes "12-3456".
                thisString = thisString.Substring(0, 2) + "-" + thisString.Substring(2, 4)

            End If
        Else
            If thisString.Length = 7 Then
                thisString = thisString.Replace(" ", "-")

            End If
            If thisString.Length = 6 Then
                ' The split here is 3 then 3, so "123456" becomes "123-456". This method has no
                ' Try, so Nothing input throws at the Length checks.
                thisString = thisString.Substring(0, 3) + "-" + thisString.Substring(3, 3)

            End If
        End If

        vals("newValue") = thisString
        Return vals
    End Function
End Class
