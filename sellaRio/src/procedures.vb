' Fetches accounting records from a remote server through a shared connection object, using either
' a JSON protocol or an older XML protocol as the connection's v11 flag selects. checkVersion
' should run first: it tries the JSON version call, falls back to XML, stores the version parts on
' the connection and settles v11 and the host. getTransactions turns a record type name into a
' request through the three translation dictionaries, posts it and returns typed rows paired by
' index with each row's raw text. The private process functions attach that text to each row and,
' under XML, parse nested departments, invoices and sections and make signs and totals consistent.
' The public getNew and search functions chain these two steps for each record type and rethrow
' any failure.
Imports System.IO
Imports System.Xml

Public Class procedures




    ''' <summary>
    ''' Maps each record type name that callers pass to getTransactions to the XML request command,
    ''' e.g. "Job" to "RequestJobs"; a type missing here makes getTransactions throw before posting.
    ''' </summary>
    Public v10TranslateCommand As New Dictionary(Of String, String)
    ''' <summary>
    ''' Maps the same type names to the JSON entity prefix, to which getTransactions appends
    ''' "Search" or "RetrieveExport" to form the command name.
    ''' </summary>
    Public v11TranslateCommand As New Dictionary(Of String, String)
    ''' <summary>
    ''' Maps each type name to the result element name that each XML row is renamed to before
    ''' deserializing, so the root element matches the class the serializer builds.
    ''' </summary>
    Public v10XMLTOObjectTransation As New Dictionary(Of String, String)


    Private _connection As connection
    ''' <summary>
    ''' The connection every method reads and writes: checkVersion changes its v11 flag, host and
    ''' version, getCompanies fills its companies, and getTransactions adds to its errors.
    ''' </summary>
    Public Property talrevoConnection As connection
        Get
            Return _connection
        End Get
        Set(value As connection)
            _connection = value
        End Set
    End Property
    ''' <summary>
    ''' Stores the connection and fills the three translation tables; all three must share the same
    ''' keys, because getTransactions looks the type up in each of them.
    ''' </summary>
    Public Sub New(ByRef thisTalreVoConnection As connection)
        talrevoConnection = thisTalreVoConnection
        v10TranslateCommand.Clear()
        v10TranslateCommand.Add("Client", "RequestClients")
        v10TranslateCommand.Add("Supplier", "RequestSuppliers")
        v10TranslateCommand.Add("Employee", "RequestEmployees")
        v10TranslateCommand.Add("Contractor", "RequestContractors")
        v10TranslateCommand.Add("Invoice", "RequestClientInvoices")
        v10TranslateCommand.Add("Payment", "RequestClientPayments")
        v10TranslateCommand.Add("Supplier Invoice", "RequestSupplierInvoices")
        v10TranslateCommand.Add("Contractor Invoice", "RequestContractorInvoices")
        v10TranslateCommand.Add("Job", "RequestJobs")
        v10TranslateCommand.Add("Inventory Journal", "RequestInventoryJournals")

        ' Supplier and Contractor share one JSON entity, and so do their invoices, so under v11
        ' one request returns both kinds and the getNew functions filter them by Type.
        v11TranslateCommand.Clear()
        v11TranslateCommand.Add("Client", "AccRecContact")
        v11TranslateCommand.Add("Supplier", "AccPayContact")
        v11TranslateCommand.Add("Employee", "Employee")
        v11TranslateCommand.Add("Contractor", "AccPayContact")
        v11TranslateCommand.Add("Invoice", "AccRecInvoice")
        v11TranslateCommand.Add("Payment", "AccRecPayment")
        v11TranslateCommand.Add("Supplier Invoice", "AccPayInvoice")
        v11TranslateCommand.Add("Contractor Invoice", "AccPayInvoice")
        v11TranslateCommand.Add("Job", "Job")
        v11TranslateCommand.Add("Inventory Journal", "InventoryJournal")

        ' Suppliers and contractors, and their invoices, also deserialize into one shared result
        ' class each.
        v10XMLTOObjectTransation.Clear()
        v10XMLTOObjectTransation.Add("Client", "AccRecResult")
        v10XMLTOObjectTransation.Add("Supplier", "AccPayResult")
        v10XMLTOObjectTransation.Add("Contractor", "AccPayResult")
        v10XMLTOObjectTransation.Add("Employee", "EmployeeResult")
        v10XMLTOObjectTransation.Add("Invoice", "InvoiceResult")
        v10XMLTOObjectTransation.Add("Payment", "PaymentResult")
        v10XMLTOObjectTransation.Add("Supplier Invoice", "SupplierInvoiceResult")
        v10XMLTOObjectTransation.Add("Contractor Invoice", "SupplierInvoiceResult")
        v10XMLTOObjectTransation.Add("Job", "JobResult")
        v10XMLTOObjectTransation.Add("Inventory Journal", "InventoryJournalResult")

    End Sub
    ''' <summary>
    ''' Works out which protocol the server speaks. It tries the JSON VersionRetrieve call, falls
    ''' back to the XML RequestVersion call, and if that also yields nothing uses the fixed default
    ''' "10.10.3". The version parts go into versionBreakdown, and the Finally block sets v11 from
    ''' the generation part.
    ''' </summary>
    Public Sub checkVersion()
        Try

            ' Seeds every version part with 0, so the parts a short version string does not reach
            ' stay 0.
            talrevoConnection.versionBreakdown.Add("gen", 0)
            talrevoConnection.versionBreakdown.Add("major", 0)
            talrevoConnection.versionBreakdown.Add("minor", 0)
            talrevoConnection.versionBreakdown.Add("bugfix", 0)
            talrevoConnection.versionBreakdown.Add("stage_type", 0)
            talrevoConnection.versionBreakdown.Add("stage_number", 0)
            Dim callVersionRetrieveJson As Boolean = False
            ' Keeps the caller's host so the XML attempt can start from it after the JSON attempt
            ' has rebuilt it.
            Dim tempUseHost As String = talrevoConnection.host
            Try
                ' The JSON attempt runs with v11 set, so buildHost and generateJson produce the
                ' JSON form.
                talrevoConnection.v11 = True
                talrevoConnection.host = talrevoConnection.buildHost
                Dim jsonRequest As String = generateJson(talrevoConnection, "VersionRetrieve", Nothing, Nothing)
                Dim jsonResponseText As String = talrevoConnection.doPost(jsonRequest)
                ' An empty reply is not an error here; it only means the server should be asked
                ' again over XML.
                If jsonResponseText = "" Then
                    callVersionRetrieveJson = True
                Else
                    ' Element 0 of the parsed response holds the typed rows; only the first
                    ' version row is used.
                    Dim versionResults As List(Of VersionResult) = parseJsonResponse(Of VersionResult)(talrevoConnection, jsonResponseText)(0)
                    talrevoConnection.version = versionResults.First()
                End If
            Catch exIc As InternalException
                Throw
            Catch ex As Exception
                ' Any other failure of the JSON attempt clears the errors it logged and falls back
                ' to XML, so a server that only speaks XML leaves no error entries behind.
                talrevoConnection.errors.Clear()
                callVersionRetrieveJson = True
            End Try
            If (callVersionRetrieveJson = True) Then
                talrevoConnection.v11 = False
                ' Restores the saved host before rebuilding it for XML, so the XML host is not
                ' built on top of the one made for the JSON attempt.
                talrevoConnection.host = tempUseHost
                talrevoConnection.host = talrevoConnection.buildHost
                Dim xmlRequest As String = generateXML(talrevoConnection, "RequestVersion", Nothing, Nothing)
                Dim xmlResponse As String = talrevoConnection.doPost(xmlRequest)

                ' An empty XML reply as well means neither protocol answered; the
                ' InternalException sends control to the default-version handler.
                If xmlResponse = "" Then
                    Throw New InternalException()
                End If
                ' handleXMLErrors returns False when the reply holds no Errors content, and only
                ' then is the version read.
                If (handleXMLErrors(talrevoConnection, "checkVersion", xmlResponse, "Errors") = False) Then
                    Dim versionNodeList As XmlNodeList = getXMLNodeList(xmlResponse, "Versions", "Version")
                    If (Not versionNodeList Is Nothing) Then
                        Dim versionNode As XmlNode = versionNodeList(0)
                        ' The serializer is built from the type of the version object already on
                        ' the connection, so that object must exist before this call.
                        Dim thisSerializer As New System.Xml.Serialization.XmlSerializer(talrevoConnection.version.GetType)
                        ' Renames the Version element to VersionResult so the root element matches
                        ' the class the serializer builds.
                        Dim versionNodeText As String = versionNode.OuterXml.Replace("<Version>", "<VersionResult>").Replace("</Version>", "</VersionResult>")
                        talrevoConnection.version = thisSerializer.Deserialize(New System.IO.StringReader(versionNodeText))
                    End If
                End If

            End If
            ' Reached when neither reply supplied a version number. In Visual Basic a Nothing
            ' string compares equal to "", so an unset number also takes the default.
            If talrevoConnection.version.VersionNumber = "" Then
                talrevoConnection.version.VersionNumber = "10.10.3"
                talrevoConnection.version.Country = ""
            End If
            ' Splits the version on dots. For example "11.2.5.0.1.3" fills all six parts in order:
            ' gen 11, major 2, minor 5, bugfix 0, stage_type 1, stage_number 3.
            Dim versionNumberArray As String() = Split(talrevoConnection.version.VersionNumber, ".")
            Try
                talrevoConnection.versionBreakdown.Item("gen") = versionNumberArray(0)
                talrevoConnection.versionBreakdown.Item("major") = versionNumberArray(1)
                talrevoConnection.versionBreakdown.Item("minor") = versionNumberArray(2)
                talrevoConnection.versionBreakdown.Item("bugfix") = versionNumberArray(3)
                talrevoConnection.versionBreakdown.Item("stage_type") = versionNumberArray(4)
                talrevoConnection.versionBreakdown.Item("stage_number") = versionNumberArray(5)
            Catch ex As Exception

            End Try
        Catch exIC As InternalException
            talrevoConnection.version.VersionNumber = "10.10.3"
            talrevoConnection.version.Country = ""
            talrevoConnection.versionBreakdown.Item("gen") = "10"
            talrevoConnection.versionBreakdown.Item("major") = "3"
            talrevoConnection.versionBreakdown.Item("minor") = "0"
        Catch ex As Exception
            Throw
        Finally
            ' Runs on every outcome. A gen of 11 or more forces v11 on; otherwise v11 keeps the
            ' value the earlier steps left, which is False after the XML fallback. The host is
            ' rebuilt once more after the flag is settled.
            If talrevoConnection.versionBreakdown.Item("gen") >= 11 Then
                talrevoConnection.v11 = True
            End If
            talrevoConnection.buildHost()
        End Try

    End Sub

    ''' <summary>
    ''' Fills the connection's companies, keyed by company name with the ID as value, using
    ''' CompanySearch under JSON or RequestCompanies under XML. An empty reply throws an
    ''' InternalException.
    ''' </summary>
    Public Sub getCompanies()
        Try
            If (talrevoConnection.v11 = True) Then
                Dim jsonRequest As String = generateJson(talrevoConnection, "CompanySearch", Nothing, Nothing)
                Dim jsonResponseText As String = talrevoConnection.doPost(jsonRequest)
                If jsonResponseText = "" Then
                    Throw New InternalException("No response received from talreVo")
                Else
                    Dim companiesList As List(Of CompaniesResult) = parseJsonResponse(Of CompaniesResult)(talrevoConnection, jsonResponseText)(0)
                    ' The old entries are cleared only after the reply has parsed, so a failed
                    ' call leaves the previous companies in place.
                    talrevoConnection.companies.Clear()
                    If companiesList.Count > 0 Then
                        For Each thisCompany As CompaniesResult In companiesList
                            talrevoConnection.companies.Add(thisCompany.CompanyName, thisCompany.CompanyID)
                        Next
                    End If
                End If
            Else
                Dim xmlRequest As String = generateXML(talrevoConnection, "RequestCompanies", Nothing, Nothing)
                Dim xmlResponse As String = talrevoConnection.doPost(xmlRequest)
                If xmlResponse = "" Then
                    Throw New InternalException("No response received from talreVo")
                Else
                    ' As in checkVersion, False means the reply carried no errors; only then are
                    ' the Company elements read.
                    If (handleXMLErrors(talrevoConnection, "checkVersion", xmlResponse, "Errors") = False) Then
                        Dim CompaniesNodeList As XmlNodeList = getXMLNodeList(xmlResponse, "Companies", "Company")
                        ' When no Company list comes back, the previous entries stay untouched.
                        If (Not CompaniesNodeList Is Nothing) Then
                            talrevoConnection.companies.Clear()
                            For i = 0 To CompaniesNodeList.Count - 1
                                Dim thisCompanyID As String = ""
                                Dim thisCompanyName As String = ""
                                ' A missing CompanyName or ID child leaves that value as "", and
                                ' the entry is still added.
                                If Not CompaniesNodeList(i).SelectSingleNode("./CompanyName") Is Nothing Then thisCompanyName = CompaniesNodeList(i).SelectSingleNode("./CompanyName").InnerText
                                If Not CompaniesNodeList(i).SelectSingleNode("./ID") Is Nothing Then thisCompanyID = CompaniesNodeList(i).SelectSingleNode("./ID").InnerText
                                talrevoConnection.companies.Add(thisCompanyName, thisCompanyID)
                            Next
                        End If
                    End If

                End If

            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Returns a two-item list: the typed rows, and at matching indexes the text of each row. The
    ''' process functions pair the two by position. Both lists are empty when no row comes back. An
    ''' unknown type throws KeyNotFoundException from the lookups below before any request is sent.
    ''' </summary>
    Public Function getTransactions(Of T)(ByVal type As String, Optional v11Function As String = "Search", Optional ByVal extraLists As IList(Of ExtraList) = Nothing) As Object
        ' Ensures the XML branch below always has a list it can add the default export filter to.
        If (extraLists Is Nothing) Then extraLists = New List(Of ExtraList)
        Dim v11Command As String = Me.v11TranslateCommand(type)
        Dim v10Command As String = Me.v10TranslateCommand(type)
        ' Builds the XML list and row element names from the type name. "Supplier Invoice" gives
        ' the list "SupplierInvoices" and the row "SupplierInvoice"; "Invoice" becomes the list
        ' "ClientInvoices" and keeps the row "Invoice".
        Dim TypeAdjustedForInvoice As String = type
        If (type = "Invoice") Then
            TypeAdjustedForInvoice = "ClientInvoice"
        End If
        Dim typeWithoutSpaces As String = TypeAdjustedForInvoice.Replace(" ", "") & "s"
        Dim singleWithoutSpaces As String = type.Replace(" ", "")
        ' The payment list and row carry a Client prefix. For "Inventory Journal" the list is
        ' "InventoryJournals" and the row element name is "InventoryJounal", exactly as written.
        If (type = "Payment") Then
            typeWithoutSpaces = "ClientPayments"
            singleWithoutSpaces = "ClientPayment"

        ElseIf (type = "Inventory Journal") Then
            singleWithoutSpaces = "InventoryJounal"

        End If

        ' The typed rows and their texts are built side by side so that index i in one list
        ' matches index i in the other.
        Dim returnedResults As IList(Of T) = New List(Of T)
        Dim results As IList(Of Object) = New List(Of Object)
        Dim jsonResults As IList(Of String) = New List(Of String)
        Try
            If (talrevoConnection.v11 = True) Then


                ' The JSON command is the entity prefix plus v11Function; for example "Client"
                ' with "RetrieveExport" gives "AccRecContactRetrieveExport". The connection's
                ' current companyID is sent with it.
                Dim jsonRequest As String = generateJson(talrevoConnection, v11Command & v11Function, extraLists, Me.talrevoConnection.companyID)
                Dim jsonResponseText As String = talrevoConnection.doPost(jsonRequest)
                If jsonResponseText = "" Then
                    Throw New InternalException("No response received from talreVo")
                End If
                ' A server timeout can arrive as ordinary reply text, so that text is checked for
                ' and turned into an exception instead of being parsed.
                If (jsonResponseText.Contains("Fatal error: Maximum execution time of 30 seconds exceeded")) Then
                    Throw New InternalException("Maximun Execution time of 30 seconds exceeded.")
                End If
                ' parseJsonResponse returns the typed rows at index 0 and the matching row texts
                ' at index 1.
                Dim resultReturn As List(Of Object) = parseJsonResponse(Of T)(talrevoConnection, jsonResponseText)
                returnedResults = resultReturn(0)
                jsonResults = resultReturn(1)
            Else
                ' The XML protocol ignores v11Function: with no filter it sends Search set to
                ' "export", and that is its only difference from a search. An empty list passed in
                ' by a caller gains this entry.
                If extraLists.Count = 0 Then
                    Dim exportList As New ExtraList
                    exportList.key = "Search"
                    exportList.value = "export"
                    extraLists.Add(exportList)
                End If
                Dim xmlRequest As String = generateXML(talrevoConnection, v10Command, extraLists, Me.talrevoConnection.companyID)
                Dim xmlResult As String = talrevoConnection.doPost(xmlRequest)
                If xmlResult = "" Then
                    Throw New InternalException("No response received from talreVo")
                End If
                ' The type name plus "s" is passed both as the procedure name and as the element
                ' that handleXMLErrors checks; rows are read only when it returns False.
                If (handleXMLErrors(talrevoConnection, typeWithoutSpaces, xmlResult, typeWithoutSpaces) = False) Then
                    Dim resultsNodeList As XmlNodeList = getXMLNodeList(xmlResult, typeWithoutSpaces, singleWithoutSpaces)
                    For Each resultNode As XmlNode In resultsNodeList
                        ' Creates T through its public parameterless constructor; a T without one
                        ' makes GetConstructor return Nothing, and the Invoke call then throws.
                        Dim thisReturnedResult As T = GetType(T).GetConstructor(New System.Type() {}).Invoke(New Object() {})
                        Dim thisSerializer As New System.Xml.Serialization.XmlSerializer(thisReturnedResult.GetType)


                        ' Renames the row element to the result class name, e.g. "<Invoice>" to
                        ' "<InvoiceResult>". Only exact tags without attributes are matched, and a
                        ' nested element with the same name is renamed too.
                        Dim resultNodeText As String = resultNode.OuterXml.Replace("<" & singleWithoutSpaces & ">", "<" & v10XMLTOObjectTransation(type) & ">").Replace("</" & singleWithoutSpaces & ">", "</" & v10XMLTOObjectTransation(type) & ">")
                        thisReturnedResult = thisSerializer.Deserialize(New System.IO.StringReader(resultNodeText))
                        returnedResults.Add(thisReturnedResult)
                        ' Under XML the row's stored text is this renamed XML, which the
                        ' addDepartments, addInvoices and getJobSections functions later load with
                        ' LoadXml.
                        jsonResults.Add(resultNodeText)
                    Next
                End If


            End If
            results.Add(returnedResults)
            results.Add(jsonResults)
            Return results


        Catch ex As Exception
            ' Logs the failure on the connection, e.g. procedure "getTransactionsJob", then
            ' rethrows, so the caller still sees the original exception.
            Dim thrownError As New thrownError
            thrownError.errorProcedure = "getTransactions" & type
            thrownError.errorString = "An error occured while posting to talreVo :: " & ex.Message
            thrownError.errorType = "internal"
            thrownError.stackTrace = ex.StackTrace
            talrevoConnection.errors.Add(thrownError)
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Builds an invoice's department lines from its stored XML text, so it works only on rows
    ''' fetched under XML. An empty list comes back when the text holds no Department element.
    ''' </summary>
    Public Function addDepartmentsToInvoice(ByVal thisInvoice As InvoiceResult) As List(Of InvoiceDepartmentResult)
        Try
            Dim xmlDert = New Xml.XmlDocument
            xmlDert.LoadXml(thisInvoice.json)
            Dim nodeasText As String = ""
            ' GetElementsByTagName searches the whole document, so Department elements at any
            ' depth are taken.
            Dim invoiceDeptNodes As XmlNodeList = xmlDert.GetElementsByTagName("Department")

            Dim theseDepartments As IList(Of InvoiceDepartmentResult) = New List(Of InvoiceDepartmentResult)
            For Each thisInvoiceDepartmentNode As XmlNode In invoiceDeptNodes
                Dim thisDepartment As New InvoiceDepartmentResult
                Dim thisSerializer As New System.Xml.Serialization.XmlSerializer(thisDepartment.GetType)
                ' Each Department element is renamed to the class name before deserializing, just
                ' as getTransactions renames rows.
                nodeasText = thisInvoiceDepartmentNode.OuterXml.Replace("<Department>", "<InvoiceDepartmentResult>").Replace("</Department>", "</InvoiceDepartmentResult>")
                thisDepartment = thisSerializer.Deserialize(New System.IO.StringReader(nodeasText))
                theseDepartments.Add(thisDepartment)
            Next
            Return theseDepartments
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Same steps as addDepartmentsToInvoice, producing supplier invoice department lines instead.
    ''' </summary>
    Public Function addDepartmentsToSupplierInvoice(ByVal thisInvoice As SupplierInvoiceResult) As List(Of SupplierInvoiceDepartmentResult)
        Try
            Dim xmlDert = New Xml.XmlDocument
            xmlDert.LoadXml(thisInvoice.json)
            Dim nodeasText As String = ""
            Dim invoiceDeptNodes As XmlNodeList = xmlDert.GetElementsByTagName("Department")

            Dim theseDepartments As IList(Of SupplierInvoiceDepartmentResult) = New List(Of SupplierInvoiceDepartmentResult)
            For Each thisInvoiceDepartmentNode As XmlNode In invoiceDeptNodes
                Dim thisDepartment As New SupplierInvoiceDepartmentResult
                Dim thisSerializer As New System.Xml.Serialization.XmlSerializer(thisDepartment.GetType)
                nodeasText = thisInvoiceDepartmentNode.OuterXml.Replace("<Department>", "<SupplierInvoiceDepartmentResult>").Replace("</Department>", "</SupplierInvoiceDepartmentResult>")
                thisDepartment = thisSerializer.Deserialize(New System.IO.StringReader(nodeasText))
                theseDepartments.Add(thisDepartment)
            Next
            Return theseDepartments
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Groups a job's Department elements into sections by their Section child text, in order of
    ''' first appearance. For example, departments in sections A, B, A give two sections: A with two
    ''' departments and B with one.
    ''' </summary>
    Public Function getJobSections(ByVal thisJob As JobResult) As List(Of JobSectionResult)

        Try
            Dim xmlDert = New Xml.XmlDocument
            xmlDert.LoadXml(thisJob.json)
            Dim nodeasText As String = ""
            Dim jobDeptNodes As XmlNodeList = xmlDert.GetElementsByTagName("Department")

            Dim depts As IList(Of JobSectionResult) = New List(Of JobSectionResult)
            For Each thisJobDeptNode As XmlNode In jobDeptNodes
                Dim thisDepartment As New JobDepartmentResult
                Dim thisSerializer As New System.Xml.Serialization.XmlSerializer(thisDepartment.GetType)
                nodeasText = thisJobDeptNode.OuterXml.Replace("<Department>", "<JobDepartmentResult>").Replace("</Department>", "</JobDepartmentResult>")
                thisDepartment = thisSerializer.Deserialize(New System.IO.StringReader(nodeasText))
                Dim thisSection As New JobSectionResult
                ' A department with no Section child keeps the section's default name; since
                ' Nothing equals "" in string comparison, such departments group with those whose
                ' section name is "".
                If Not thisJobDeptNode.SelectSingleNode("./Section") Is Nothing Then
                    thisSection.SectionName = thisJobDeptNode.SelectSingleNode("./Section").InnerText
                    If thisSection.SectionName Is Nothing Then thisSection.SectionName = ""
                End If
                ' Scans the sections built so far for one with this department's section name.
                If (depts.Count > 0) Then
                    Dim foundSection As Boolean = False
                    For Each sect As JobSectionResult In depts
                        Dim SectionNameOfDeptNode As String = ""
                        If (thisJobDeptNode.SelectSingleNode("./Section") Is Nothing) Then
                            SectionNameOfDeptNode = ""
                        Else
                            SectionNameOfDeptNode = thisJobDeptNode.SelectSingleNode("./Section").InnerText
                        End If
                        If (sect.SectionName = SectionNameOfDeptNode) Then
                            foundSection = True
                            ' The department joins the existing section's list, and the fresh
                            ' section object made above is dropped.
                            thisSection = sect
                            thisSection.Departments.Add(thisDepartment)
                            Exit For
                        End If
                    Next
                    ' First department seen for this name: it starts a new section with a one-item
                    ' list.
                    If (foundSection = False) Then
                        Dim newSect As New List(Of JobDepartmentResult)
                        newSect.Add(thisDepartment)
                        thisSection.Departments = newSect
                        depts.Add(thisSection)
                    End If
                Else
                    Dim newSect As New List(Of JobDepartmentResult)
                    newSect.Add(thisDepartment)
                    thisSection.Departments = newSect
                    depts.Add(thisSection)
                End If

            Next
            Return depts
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Reads the invoices a payment was applied to from the payment's stored XML text, renaming
    ''' each Invoice element to paymentInvoice before deserializing.
    ''' </summary>
    Public Function addInvoicesToPayment(ByVal thisPayment As PaymentResult) As List(Of paymentInvoice)
        Try
            Dim xmlDert = New Xml.XmlDocument
            xmlDert.LoadXml(thisPayment.json)
            Dim nodeasText As String = ""
            ' Any Invoice element in the payment text, at any depth, becomes an entry.
            Dim invoiceDeptNodes As XmlNodeList = xmlDert.GetElementsByTagName("Invoice")

            Dim theseInvoices As IList(Of paymentInvoice) = New List(Of paymentInvoice)
            For Each thisInvoiceDepartmentNode As XmlNode In invoiceDeptNodes
                Dim thisInvoice As New paymentInvoice
                Dim thisSerializer As New System.Xml.Serialization.XmlSerializer(thisInvoice.GetType)
                nodeasText = thisInvoiceDepartmentNode.OuterXml.Replace("<Invoice>", "<paymentInvoice>").Replace("</Invoice>", "</paymentInvoice>")
                thisInvoice = thisSerializer.Deserialize(New System.IO.StringReader(nodeasText))
                theseInvoices.Add(thisInvoice)
            Next
            Return theseInvoices
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Reads the payment's FinanceFeeBreakdown elements into a list. It is declared without a
    ''' return type, so callers receive the list typed as Object.
    ''' </summary>
    Public Function addFinanceFeeBreakdownToPayment(ByVal thisPayment As PaymentResult)
        Try
            Dim xmlDert = New Xml.XmlDocument
            xmlDert.LoadXml(thisPayment.json)
            Dim nodeasText As String = ""
            Dim invoiceDeptNodes As XmlNodeList = xmlDert.GetElementsByTagName("FinanceFeeBreakdown")

            Dim breakdowns As IList(Of FinanceFeeBreakdown) = New List(Of FinanceFeeBreakdown)
            For Each thisInvoiceDepartmentNode As XmlNode In invoiceDeptNodes
                Dim thisBreakdown As New FinanceFeeBreakdown
                Dim thisSerializer As New System.Xml.Serialization.XmlSerializer(thisBreakdown.GetType)
                ' No rename is needed here, because the element name is already the class name.
                nodeasText = thisInvoiceDepartmentNode.OuterXml
                thisBreakdown = thisSerializer.Deserialize(New System.IO.StringReader(nodeasText))
                breakdowns.Add(thisBreakdown)
            Next
            Return breakdowns
        Catch ex As Exception
            Throw
        End Try
    End Function


#Region "Process Transactions"
    ''' <summary>
    ''' Pairs each row with its text by position and returns the same row objects, changed in place.
    ''' The text list must have at least as many entries as there are rows, or the index lookup
    ''' throws.
    ''' </summary>
    Private Function processAccRecContacts(ByVal OriginalAccRecContacts As List(Of AccRecResult), ByVal returnedResult As List(Of String)) As List(Of AccRecResult)
        Dim AccRecContacts As IList(Of AccRecResult) = New List(Of AccRecResult)
        Try
            Dim rowCount As Integer = 0
            For Each thisCustomer As AccRecResult In OriginalAccRecContacts
                ' Stores the row's raw text (JSON or XML, depending on the protocol) on the row
                ' itself.
                thisCustomer.json = returnedResult(rowCount)
                AccRecContacts.Add(thisCustomer)
                rowCount += 1
            Next
            Return AccRecContacts
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Attaches each row's text and, under XML only, sets Type to the Type argument. XML fetches
    ''' suppliers and contractors in separate requests, so the caller knows which kind each batch
    ''' is; under JSON the Type sent by the server is left unchanged.
    ''' </summary>
    Private Function processAccPayContacts(ByVal OriginalAccPayContacts As List(Of AccPayResult), ByVal returnedResult As List(Of String), Optional Type As String = "Supplier") As List(Of AccPayResult)
        Dim AccPayContacts As IList(Of AccPayResult) = New List(Of AccPayResult)
        Try
            Dim rowCount As Integer = 0
            For Each thisSupplier As AccPayResult In OriginalAccPayContacts
                thisSupplier.json = returnedResult(rowCount)
                If (talrevoConnection.v11 = False) Then
                    thisSupplier.Type = Type
                End If

                AccPayContacts.Add(thisSupplier)
                rowCount += 1
            Next
            Return AccPayContacts
        Catch ex As Exception
            Throw
        End Try
    End Function
    Private Function processEmployees(ByVal OriginalEmployees As List(Of EmployeeResult), ByVal returnedResult As List(Of String)) As List(Of EmployeeResult)
        Dim Employees As IList(Of EmployeeResult) = New List(Of EmployeeResult)
        Try
            Dim rowCount As Integer = 0
            For Each thisEmployee As EmployeeResult In OriginalEmployees
                thisEmployee.json = returnedResult(rowCount)
                Employees.Add(thisEmployee)
                rowCount += 1
            Next
            Return Employees
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Attaches each invoice's text. Under XML it also rebuilds departments, the credit flag and
    ''' the totals from the stored XML; AmountTax is computed under both protocols.
    ''' </summary>
    Private Function processClientInvoices(ByVal OriginalInvoices As List(Of InvoiceResult), ByVal returnedResult As List(Of String)) As List(Of InvoiceResult)
        Dim Invoices As IList(Of InvoiceResult) = New List(Of InvoiceResult)

        Try
            Dim rowCount As Integer = 0
            For Each thisInvoice As InvoiceResult In OriginalInvoices
                thisInvoice.json = returnedResult(rowCount)

                ' Departments exist only in the XML text, so everything below is derived here and
                ' not read from the server.
                If (talrevoConnection.v11 = False) Then
                    thisInvoice.Departments = Me.addDepartmentsToInvoice(thisInvoice)
                    thisInvoice.Type = "Invoice"
                    Dim tempTotalAmountex As Double = 0
                    Dim tempTotalAmountInc As Double = 0
                    Dim departmentCount As Integer = 0
                    For Each invoiceDept As InvoiceDepartmentResult In thisInvoice.Departments
                        ' Any department whose Description contains "Credit" marks the whole
                        ' invoice as Credit. Department amounts are then stored as absolute
                        ' values, so the sign lives only in Type.
                        If (invoiceDept.Description.Contains("Credit")) Then thisInvoice.Type = "Credit"
                        thisInvoice.Departments.Item(departmentCount).AmountExTax = Math.Abs(CDbl(invoiceDept.AmountExTax))
                        thisInvoice.Departments.Item(departmentCount).AmountIncTax = Math.Abs(CDbl(invoiceDept.AmountIncTax))
                        tempTotalAmountex += thisInvoice.Departments.Item(departmentCount).AmountExTax
                        tempTotalAmountInc += thisInvoice.Departments.Item(departmentCount).AmountIncTax
                        departmentCount += 1
                    Next
                    ' Header totals are filled from the department sums only when the server left
                    ' them empty. For example, departments of -50/-55 and -20/-22 ex/inc tax give
                    ' 70 and 77.
                    If String.IsNullOrEmpty(thisInvoice.AmountExTax) Then thisInvoice.AmountExTax = tempTotalAmountex
                    If String.IsNullOrEmpty(thisInvoice.AmountIncTax) Then thisInvoice.AmountIncTax = tempTotalAmountInc
                End If
                ' The amount fields are tested with String.IsNullOrEmpty and then used in
                ' subtraction, so this relies on Visual Basic's implicit conversion; in the
                ' example above AmountTax is 77 minus 70, which is 7.
                thisInvoice.AmountTax = thisInvoice.AmountIncTax - thisInvoice.AmountExTax
                Invoices.Add(thisInvoice)
                rowCount += 1
            Next
            Return Invoices
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Attaches each payment's text and, under XML, parses the applied invoices and the finance fee
    ''' breakdown out of it.
    ''' </summary>
    Private Function processInvoicePayments(ByVal OriginalPayments As List(Of PaymentResult), ByVal returnedResult As List(Of String)) As List(Of PaymentResult)
        Dim Payments As IList(Of PaymentResult) = New List(Of PaymentResult)
        Try
            Dim rowCount As Integer = 0
            For Each thisPayment As PaymentResult In OriginalPayments
                thisPayment.json = returnedResult(rowCount)

                If (talrevoConnection.v11 = False) Then
                    'Need to parse the invoices for this payment
                    thisPayment.Invoices = Me.addInvoicesToPayment(thisPayment)
                    thisPayment.FinanceFeeBreakdown = Me.addFinanceFeeBreakdownToPayment(thisPayment)
                End If
                Payments.Add(thisPayment)
                rowCount += 1
            Next
            Return Payments
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Supplier and contractor counterpart of processClientInvoices. Credit is found from negative
    ''' amounts, not from descriptions, and the header totals include freight.
    ''' </summary>
    Private Function processAccPayInvoices(ByVal OriginalInvoices As List(Of SupplierInvoiceResult), ByVal returnedResult As List(Of String), Optional ByVal type As String = "Supplier") As List(Of SupplierInvoiceResult)
        Dim Invoices As IList(Of SupplierInvoiceResult) = New List(Of SupplierInvoiceResult)
        Try
            Dim rowCount As Integer = 0
            For Each thisInvoice As SupplierInvoiceResult In OriginalInvoices
                thisInvoice.json = returnedResult(rowCount)
                If (talrevoConnection.v11 = False) Then thisInvoice.Departments = Me.addDepartmentsToSupplierInvoice(thisInvoice)
                Dim thisInvoiceIsCredit As Boolean = False
                Dim tempTotalAmountex As Double = 0
                Dim tempTotalAmountInc As Double = 0
                If (talrevoConnection.v11 = False) Then
                    Dim departmentCount As Integer = 0
                    For Each invoiceDept As SupplierInvoiceDepartmentResult In thisInvoice.Departments
                        ' A single department with a negative ex-tax amount marks the invoice as a
                        ' credit; amounts are then stored unsigned, as for client invoices.
                        If (invoiceDept.AmountExTax < 0) Then thisInvoiceIsCredit = True

                        thisInvoice.Departments.Item(departmentCount).AmountExTax = Math.Abs(CDbl(invoiceDept.AmountExTax))
                        thisInvoice.Departments.Item(departmentCount).AmountIncTax = Math.Abs(CDbl(invoiceDept.AmountIncTax))
                        tempTotalAmountex += thisInvoice.Departments.Item(departmentCount).AmountExTax
                        tempTotalAmountInc += thisInvoice.Departments.Item(departmentCount).AmountIncTax
                        departmentCount += 1
                    Next
                    ' Totals are filled only when empty, and they add freight. For example, one
                    ' department of -100/-110 with freight 10/11 gives 110 ex and 121 inc tax.
                    If String.IsNullOrEmpty(thisInvoice.AmountExTax) Then thisInvoice.AmountExTax = tempTotalAmountex + thisInvoice.FreightAmountExTax
                    If String.IsNullOrEmpty(thisInvoice.AmountIncTax) Then thisInvoice.AmountIncTax = tempTotalAmountInc + thisInvoice.FreightAmountIncTax
                End If
                If (talrevoConnection.v11 = False) Then
                    ' A server-supplied Type is kept. Otherwise a credit becomes the type argument
                    ' plus "Credit", e.g. "SupplierCredit", and a non-credit keeps its empty Type.
                    If String.IsNullOrEmpty(thisInvoice.Type) Then
                        If thisInvoiceIsCredit Then thisInvoice.Type = type & "Credit"
                    End If
                End If
                ' In the example above this gives 121 minus 110, which is 11.
                thisInvoice.AmountTax = thisInvoice.AmountIncTax - thisInvoice.AmountExTax
                Invoices.Add(thisInvoice)
                rowCount += 1
            Next
            Return Invoices
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Attaches each job's text and, under XML, builds its sections from the Department elements in
    ''' that text.
    ''' </summary>
    Private Function processJobs(ByVal OriginalJobs As List(Of JobResult), ByVal returnedResult As List(Of String)) As List(Of JobResult)
        Dim Jobs As IList(Of JobResult) = New List(Of JobResult)
        Try
            Dim rowCount As Integer = 0
            For Each thisJob As JobResult In OriginalJobs
                thisJob.json = returnedResult(rowCount)

                If (talrevoConnection.v11 = False) Then
                    thisJob.Sections = Me.getJobSections(thisJob)
                End If
                Jobs.Add(thisJob)
                rowCount += 1
            Next

            Return Jobs
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Attaches each journal's text, fills whichever journal number form the protocol left empty,
    ''' and turns the signed Amount into an unsigned Amount plus a Credit or Debit type.
    ''' </summary>
    Private Function processInventoryJournals(ByVal OriginalJournals As List(Of InventoryJournalResult), ByVal returnedResult As List(Of String)) As List(Of InventoryJournalResult)
        Dim Journals As IList(Of InventoryJournalResult) = New List(Of InventoryJournalResult)
        Try
            Dim rowCount As Integer = 0
            For Each thisJournal As InventoryJournalResult In OriginalJournals
                thisJournal.json = returnedResult(rowCount)
                If (talrevoConnection.v11 = True) Then
                    ' JSON rows carry only the number: for example 42 becomes "IJ000042". Numbers
                    ' longer than six digits are not padded.
                    thisJournal.JournalNoString = "IJ" & thisJournal.JournalNo.ToString.PadLeft(6, "0")
                Else
                    ' XML rows carry the prefixed form: "IJ000042" becomes "000042", and its
                    ' leading zeros are kept or dropped by whatever conversion JournalNo applies.
                    thisJournal.JournalNo = thisJournal.JournalNoString.Replace("IJ", "")
                End If
                ' The sign decides the type: -12.5 gives Credit with Amount 12.5, and zero counts
                ' as Debit.
                If (thisJournal.Amount < 0) Then
                    thisJournal.type = "Credit"
                Else
                    thisJournal.type = "Debit"
                End If
                thisJournal.Amount = Math.Abs(CDbl(thisJournal.Amount))
                Journals.Add(thisJournal)
                rowCount += 1
            Next
            Return Journals
        Catch ex As Exception
            Throw
        End Try
    End Function
#End Region

#Region "Get New Transactions"
    ''' <summary>
    ''' Fetches client contacts with the RetrieveExport command under JSON, or the default export
    ''' search under XML, then attaches each row's text.
    ''' </summary>
    Public Function getNewAccRecContacts() As List(Of AccRecResult)
        Dim results As IList(Of Object) = New List(Of Object)
        Dim returnedResults As IList(Of AccRecResult) = New List(Of AccRecResult)
        Try
            results = Me.getTransactions(Of AccRecResult)("Client", "RetrieveExport")
            returnedResults = Me.processAccRecContacts(results(0), results(1))
        Catch ex As Exception
            Throw
        End Try
        Return returnedResults
    End Function
    ''' <summary>
    ''' Returns suppliers, contractors or both. XML needs one request per kind, each tagged with its
    ''' Type; JSON returns both kinds from one request, and they are filtered here by the Type the
    ''' server sent.
    ''' </summary>
    Public Function getNewAccPayContacts(Optional includeSuppliers As Boolean = True, Optional includeContractors As Boolean = True) As List(Of AccPayResult)
        Dim returnedResults As IList(Of AccPayResult) = New List(Of AccPayResult)
        Dim results As IList(Of Object) = New List(Of Object)
        Try
            ' Under XML the two batches are appended in order: suppliers first, then contractors.
            If Me.talrevoConnection.v11 = False Then
                If (includeSuppliers = True) Then
                    results = Me.getTransactions(Of AccPayResult)("Supplier", "RetrieveExport")
                    Dim returnedSuppliers As List(Of AccPayResult) = Me.processAccPayContacts(results(0), results(1))
                    For Each retSup As AccPayResult In returnedSuppliers
                        returnedResults.Add(retSup)
                    Next
                End If
                If (includeContractors = True) Then
                    results = Me.getTransactions(Of AccPayResult)("Contractor", "RetrieveExport")
                    Dim returnedContractors As List(Of AccPayResult) = Me.processAccPayContacts(results(0), results(1), "Contractor")
                    For Each retCon As AccPayResult In returnedContractors
                        returnedResults.Add(retCon)
                    Next
                End If
            Else
                ' The "Contractor" argument has no effect here, because processAccPayContacts sets
                ' Type only under XML.
                results = Me.getTransactions(Of AccPayResult)("Supplier", "RetrieveExport")
                Dim returnedContractors As List(Of AccPayResult) = Me.processAccPayContacts(results(0), results(1), "Contractor")
                For Each lr As AccPayResult In returnedContractors
                    ' A row is added once for each enabled flag whose word appears in its Type.
                    If (includeSuppliers = True) Then
                        If lr.Type.Contains("Supplier") Then returnedResults.Add(lr)
                    End If
                    If (includeContractors = True) Then
                        If lr.Type.Contains("Contractor") Then returnedResults.Add(lr)
                    End If
                Next
            End If
            Return returnedResults
        Catch ex As Exception
            Throw
        End Try

    End Function
    ''' <summary>
    ''' Fetches all employees for export and attaches each row's text.
    ''' </summary>
    Public Function getNewEmployees() As List(Of EmployeeResult)
        Dim results As IList(Of Object) = New List(Of Object)
        Dim returnedResults As IList(Of EmployeeResult) = New List(Of EmployeeResult)
        Try
            results = Me.getTransactions(Of EmployeeResult)("Employee", "RetrieveExport")
            returnedResults = Me.processEmployees(results(0), results(1))
        Catch ex As Exception
            Throw
        End Try
        Return returnedResults
    End Function
    ''' <summary>
    ''' Fetches client invoices for export; under XML their departments, credit type and totals are
    ''' rebuilt by processClientInvoices.
    ''' </summary>
    Public Function getNewClientInvoices() As List(Of InvoiceResult)
        Dim results As IList(Of Object) = New List(Of Object)
        Dim returnedResults As IList(Of InvoiceResult) = New List(Of InvoiceResult)
        Try
            results = Me.getTransactions(Of InvoiceResult)("Invoice", "RetrieveExport")
            returnedResults = Me.processClientInvoices(results(0), results(1))
        Catch ex As Exception
            Throw
        End Try
        Return returnedResults
    End Function
    ''' <summary>
    ''' Fetches client payments for export; under XML their applied invoices and fee breakdowns are
    ''' parsed as well.
    ''' </summary>
    Public Function getNewInvoicePayments() As List(Of PaymentResult)
        Dim results As IList(Of Object) = New List(Of Object)
        Dim returnedResults As IList(Of PaymentResult) = New List(Of PaymentResult)
        Try
            results = Me.getTransactions(Of PaymentResult)("Payment", "RetrieveExport")
            returnedResults = Me.processInvoicePayments(results(0), results(1))
        Catch ex As Exception
            Throw
        End Try
        Return returnedResults
    End Function
    ''' <summary>
    ''' Same split as getNewAccPayContacts: XML makes one request per kind and tags credits with the
    ''' matching prefix, while JSON makes one request and filters by the server's Type.
    ''' </summary>
    Public Function getNewAccPayInvoices(Optional includeSupplierInvoices As Boolean = True, Optional includeContractorInvoices As Boolean = True) As List(Of SupplierInvoiceResult)
        Dim returnedResults As IList(Of SupplierInvoiceResult) = New List(Of SupplierInvoiceResult)
        Dim results As IList(Of Object) = New List(Of Object)
        Try
            If (Me.talrevoConnection.v11 = False) Then
                If (includeSupplierInvoices = True) Then
                    results = Me.getTransactions(Of SupplierInvoiceResult)("Supplier Invoice", "RetrieveExport")
                    Dim returnedInvoices As List(Of SupplierInvoiceResult) = Me.processAccPayInvoices(results(0), results(1), "Supplier")
                    For Each retInv As SupplierInvoiceResult In returnedInvoices
                        returnedResults.Add(retInv)
                    Next
                End If
                If (includeContractorInvoices = True) Then
                    results = Me.getTransactions(Of SupplierInvoiceResult)("Contractor Invoice", "RetrieveExport")
                    Dim returnedInvoices As List(Of SupplierInvoiceResult) = Me.processAccPayInvoices(results(0), results(1), "Contractor")
                    For Each retInv As SupplierInvoiceResult In returnedInvoices
                        returnedResults.Add(retInv)
                    Next
                End If
            Else
                ' Under JSON, rows whose Type contains neither word are dropped even when both
                ' flags are set.
                results = Me.getTransactions(Of SupplierInvoiceResult)("Supplier Invoice", "RetrieveExport")
                Dim returnedInvoices As List(Of SupplierInvoiceResult) = Me.processAccPayInvoices(results(0), results(1), "Supplier")
                For Each lr As SupplierInvoiceResult In returnedInvoices
                    If (includeSupplierInvoices = True) Then
                        If lr.Type.Contains("Supplier") Then returnedResults.Add(lr)
                    End If
                    If (includeContractorInvoices = True) Then
                        If lr.Type.Contains("Contractor") Then returnedResults.Add(lr)
                    End If
                Next
            End If
        Catch ex As Exception
            Throw
        End Try
        Return returnedResults
    End Function
    ''' <summary>
    ''' Fetches jobs for export; under XML each job's sections are built from its departments.
    ''' </summary>
    Public Function getNewJobs() As List(Of JobResult)
        Dim results As IList(Of Object) = New List(Of Object)
        Dim returnedResults As IList(Of JobResult) = New List(Of JobResult)
        Try
            results = Me.getTransactions(Of JobResult)("Job", "RetrieveExport")
            returnedResults = Me.processJobs(results(0), results(1))
        Catch ex As Exception
            Throw
        End Try
        Return returnedResults
    End Function
    ''' <summary>
    ''' Fetches inventory journals for export, with number forms and Credit or Debit types
    ''' normalized.
    ''' </summary>
    Public Function getNewInventoryJournals() As List(Of InventoryJournalResult)
        Dim results As IList(Of Object) = New List(Of Object)
        Dim returnedResults As IList(Of InventoryJournalResult) = New List(Of InventoryJournalResult)
        Try
            results = Me.getTransactions(Of InventoryJournalResult)("Inventory Journal", "RetrieveExport")
            returnedResults = Me.processInventoryJournals(results(0), results(1))
        Catch ex As Exception
            Throw
        End Try
        Return returnedResults
    End Function

#End Region
#Region "Search Transactions"
    ''' <summary>
    ''' Searches clients by text. The Search entry is sent even when the text is empty, and because
    ''' the list is never empty the XML export default is not added.
    ''' </summary>
    Public Function searchAccRecContacts(Optional searchString As String = "") As List(Of AccRecResult)
        Dim results As IList(Of Object) = New List(Of Object)
        Dim returnedResults As IList(Of AccRecResult) = New List(Of AccRecResult)
        Try
            ' Each filter entry carries a key, a value and a type; here it is one String-typed
            ' Search entry.
            Dim thisExtraList As IList(Of ExtraList) = New List(Of ExtraList)
            Dim thisList As New ExtraList
            thisList.key = "Search"
            thisList.value = searchString
            thisList.type = "String"
            thisExtraList.Add(thisList)
            results = Me.getTransactions(Of AccRecResult)("Client", "Search", thisExtraList)
            returnedResults = Me.processAccRecContacts(results(0), results(1))
        Catch ex As Exception
            Throw
        End Try
        Return returnedResults
    End Function
    ''' <summary>
    ''' Searches suppliers and, under XML, contractors too, with the same one-entry Search filter
    ''' reused for both requests.
    ''' </summary>
    Public Function searchPayRecContacts(Optional searchString As String = "", Optional includeSuppliers As Boolean = True, Optional includeContractors As Boolean = True) As List(Of AccPayResult)
        Dim results As IList(Of Object) = New List(Of Object)
        Dim returnedResults As IList(Of AccPayResult) = New List(Of AccPayResult)
        Try
            Dim thisExtraList As IList(Of ExtraList) = New List(Of ExtraList)
            Dim thisList As New ExtraList
            thisList.key = "Search"
            thisList.value = searchString
            thisList.type = "String"
            thisExtraList.Add(thisList)
            ' Under v10 suppliers and contractors are two requests, as in getNewAccPayContacts.
            results = Me.getTransactions(Of AccPayResult)("Supplier", "Search", thisExtraList)
            returnedResults = Me.processAccPayContacts(results(0), results(1))
            ' Contractor rows are appended after the supplier rows and tagged Contractor; under
            ' JSON the single supplier request already covers both kinds.
            If Me.talrevoConnection.v11 = False And includeContractors = True Then
                results = Me.getTransactions(Of AccPayResult)("Contractor", "Search", thisExtraList)
                For Each retCon As AccPayResult In Me.processAccPayContacts(results(0), results(1), "Contractor")
                    returnedResults.Add(retCon)
                Next
            End If
        Catch ex As Exception
            Throw
        End Try
        Return returnedResults
    End Function
    ''' <summary>
    ''' Searches employees by text with the same one-entry Search filter used by the other search
    ''' functions.
    ''' </summary>
    Public Function searchEmployeess(Optional searchString As String = "") As List(Of EmployeeResult)
        Dim results As IList(Of Object) = New List(Of Object)
        Dim returnedResults As IList(Of EmployeeResult) = New List(Of EmployeeResult)
        Try
            Dim thisExtraList As IList(Of ExtraList) = New List(Of ExtraList)
            Dim thisList As New ExtraList
            thisList.key = "Search"
            thisList.value = searchString
            thisList.type = "String"
            thisExtraList.Add(thisList)
            results = Me.getTransactions(Of EmployeeResult)("Employee", "Search", thisExtraList)
            returnedResults = Me.processEmployees(results(0), results(1))
        Catch ex As Exception
            Throw
        End Try
        Return returnedResults
    End Function

#End Region


End Class
