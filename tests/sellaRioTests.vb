' 003 sellaRio against the talreVo stand-in started by stubs/start: https://localhost (v11 and v10)
' and https://localhost:8443 (v10 only), seed data in stubs/talrevo/data; flagging runs on a private
' instance. Company 3 has no records.
Public Class sellaRioTests
    ''' <summary>
    ''' Host with an explicit port. The header note says this server answers only v10, so tests that
    ''' pass it here exercise the v10 paths, while the default "localhost" exercises v11.
    ''' </summary>
    Private Const v10Host As String = "localhost:8443"

    ''' <summary>
    ''' Calls establishConnection before returning, so every test receives a connection whose
    ''' version has already been detected. The defaults pick company 1 and the right password; tests
    ''' override them to reach company 3, which has no records, or to make the login fail.
    ''' </summary>
    Private Function connect(Optional host As String = "localhost", Optional company As Integer = 1, Optional pass As String = "apipass") As connection
        Dim talreVo As New connection("apiuser", pass, host, userCompanyID:=company)
        talreVo.establishConnection()
        Return talreVo
    End Function

    ''' <summary>
    ''' Joins the chosen field of each row with commas, so a whole result list can be compared in
    ''' order against one expected string. For rows with ids 101 and 104 the result is "101,104",
    ''' and an empty list gives "".
    ''' </summary>
    Private Function ids(Of T)(rows As IEnumerable(Of T), field As Func(Of T, String)) As String
        Return String.Join(",", rows.Select(field))
    End Function

    <Fact>
    Public Sub EstablishConnectionFindsV11()
        Dim talreVo = connect()
        Assert.True(talreVo.v11)
        Assert.Equal("11.4.2", talreVo.version.VersionNumber)
        Assert.Equal("11", talreVo.versionBreakdown("gen"))
        ' After detecting v11, the connection rewrites its host field from the bare name to the
        ' full JSON endpoint, which is what later requests are posted to.
        Assert.Equal("https://localhost/api/?input=json", talreVo.host)
    End Sub

    <Fact>
    Public Sub EstablishConnectionFallsBackToV10()
        Dim talreVo = connect(v10Host)
        Assert.False(talreVo.v11)
        Assert.Equal("10.12.6", talreVo.version.VersionNumber)
        Assert.Equal("12", talreVo.versionBreakdown("major"))
        Assert.Equal("https://localhost:8443/staff/interface/", talreVo.host)
        ' The failed v11 attempt must not be recorded as an error; a successful fallback leaves
        ' the errors list empty.
        Assert.Empty(talreVo.errors)
    End Sub

    <Fact>
    Public Sub GetCompaniesListsTheCompaniesInBothVersions()
        ' Both hosts must give the same count and the same name-to-id mapping, so getCompanies has
        ' to build one dictionary shape whatever the version.
        For Each host In {"localhost", v10Host}
            Dim talreVo = connect(host)
            Dim control As New procedures(talreVo)
            control.getCompanies()
            Assert.Equal(3, talreVo.companies.Count)
            Assert.Equal("2", talreVo.companies("Ridge Electrical"))
        Next
    End Sub

    <Fact>
    Public Sub GetTransactionsReturnsRowsAndTheirTexts()
        Dim control As New procedures(connect())
        ' The % signs act as wildcards on both sides, so any name containing "bay" matches.
        Dim extras As New List(Of ExtraList) From {New ExtraList With {.key = "Search", .value = "%bay%", .type = "String"}}
        ' getTransactions returns a pair: element 0 holds the typed rows and element 1 holds the
        ' raw text of each row at the same index.
        Dim results = control.getTransactions(Of AccRecResult)("Client", "Search", extras)
        Assert.Equal("101,104", ids(Of AccRecResult)(results(0), Function(c) c.AccRecContactID))
        Assert.Contains("Bayview Motors", results(1)(1))
    End Sub

    <Fact>
    Public Sub GetNewRecordsOfEveryKindV11()
        Dim control As New procedures(connect())
        Assert.Equal("101,102,103", ids(control.getNewAccRecContacts(), Function(c) c.AccRecContactID))
        Assert.Equal("201,202,301,302", ids(control.getNewAccPayContacts(), Function(c) c.AccPayContactID))
        ' The default call returns four contacts. With includeSuppliers:=False only 301 and 302
        ' remain, so the flag drops 201 and 202.
        Assert.Equal("301,302", ids(control.getNewAccPayContacts(includeSuppliers:=False), Function(c) c.AccPayContactID))
        Assert.Equal("Sam Carter,Mia Rossi", ids(control.getNewEmployees(), Function(e) e.EmployeeName))
        Dim invoices = control.getNewClientInvoices()
        Assert.Equal("Invoice,Credit", ids(invoices, Function(i) i.Type))
        Assert.Equal("40", invoices(0).AmountTax)
        Assert.Equal(2, invoices(0).Departments.Count)
        Dim payments = control.getNewInvoicePayments()
        Assert.Equal("2001,2002", ids(payments, Function(p) p.AccRecPaymentNo))
        Assert.Equal("1003,1004", ids(payments(1).Invoices, Function(i) i.InvoiceNo))
        Assert.Equal("2.20", payments(0).FinanceFee(0).AmountIncTax)
        Dim payables = control.getNewAccPayInvoices()
        Assert.Equal("3001,3002,3003,3004", ids(payables, Function(i) i.AccPayReceiptID))
        Assert.Equal("Copper pipe", payables(0).Departments(0).Description)
        ' Mirrors the contacts case: includeSupplierInvoices:=False keeps only receipts 3003 and
        ' 3004.
        Assert.Equal("3003,3004", ids(control.getNewAccPayInvoices(includeSupplierInvoices:=False), Function(i) i.AccPayReceiptID))
        Dim jobs = control.getNewJobs()
        Assert.Equal("501,502", ids(jobs, Function(j) j.JobNo))
        Assert.Equal("Kitchen,Laundry", ids(jobs(0).Sections, Function(s) s.SectionName))
        Dim journals = control.getNewInventoryJournals()
        Assert.Equal("IJ000042:Credit:85.5,IJ000043:Debit:120", ids(journals, Function(j) j.JournalNoString & ":" & j.type & ":" & j.Amount))
    End Sub

    <Fact>
    Public Sub GetNewRecordsOfEveryKindV10()
        Dim control As New procedures(connect(v10Host))
        ' On v10 the same contacts come back with "CLI"-prefixed ids, and payables contacts carry
        ' a Supplier or Contractor Type. Ids therefore differ between versions.
        Assert.Equal("CLI101,CLI102,CLI103", ids(control.getNewAccRecContacts(), Function(c) c.AccRecContactID))
        Assert.Equal("201:Supplier,202:Supplier,301:Contractor,302:Contractor", ids(control.getNewAccPayContacts(), Function(c) c.AccPayContactID & ":" & c.Type))
        Assert.Equal("401,402", ids(control.getNewEmployees(), Function(e) e.EmployeeID))
        Dim invoices = control.getNewClientInvoices()
        Assert.Equal("1001:Invoice,1002:Credit", ids(invoices, Function(i) i.AccRecInvoiceNo & ":" & i.Type))
        Assert.Equal("50/55", invoices(1).Departments(0).AmountExTax & "/" & invoices(1).Departments(0).AmountIncTax)
        Dim payments = control.getNewInvoicePayments()
        Assert.Equal("1003,1004", ids(payments(1).Invoices, Function(i) i.InvoiceNo))
        Assert.Equal(1, payments(0).FinanceFeeBreakdown.Count)
        Dim payables = control.getNewAccPayInvoices()
        ' Only 3002 has a Type on v10. The others give an empty Type, hence entries such as
        ' "3001:" with a trailing colon.
        Assert.Equal("3001:,3002:SupplierCredit,3003:,3004:", ids(payables, Function(i) i.AccPayReceiptID & ":" & i.Type))
        Assert.Equal("40", payables(1).Departments(0).AmountExTax)
        Dim jobs = control.getNewJobs()
        Assert.Equal("Kitchen:2,Laundry:1", ids(jobs(0).Sections, Function(s) s.SectionName & ":" & s.Departments.Count))
        ' v10 gives plain journal numbers 42 and 43, where the v11 test reads the padded
        ' JournalNoString instead.
        Assert.Equal("42:Credit,43:Debit", ids(control.getNewInventoryJournals(), Function(j) j.JournalNo & ":" & j.type))
    End Sub

    <Fact>
    Public Sub SearchesFilterByNameWithWildcards()
        Dim control As New procedures(connect())
        ' Matching ignores case here: "nguyen, anna" finds contact 102. Yet "Nguyen" alone finds
        ' nothing, so without a % the whole name must match.
        Assert.Equal("102", ids(control.searchAccRecContacts("nguyen, anna"), Function(c) c.AccRecContactID))
        ' A trailing % matches by prefix, and the apostrophe has to pass through the request
        ' intact.
        Assert.Equal("103", ids(control.searchAccRecContacts("O'Brien%"), Function(c) c.AccRecContactID))
        Assert.Empty(control.searchAccRecContacts("Nguyen"))
        Assert.Equal("Tile Right", ids(control.searchPayRecContacts("%right"), Function(c) c.AccPayContactName))
        ' Called with no argument on v10, the search returns all four payables contacts, with the
        ' same Type labels as getNewAccPayContacts.
        Assert.Equal("201:Supplier,202:Supplier,301:Contractor,302:Contractor", ids(New procedures(connect(v10Host)).searchPayRecContacts(), Function(c) c.AccPayContactID & ":" & c.Type))
        Assert.Equal("Mia Rossi", ids(control.searchEmployeess("%ross%"), Function(e) e.EmployeeName))
        Assert.Equal(2, control.searchEmployeess().Count)
    End Sub

    ' The parsers read the v10 row text that getTransactions returns next to each row.
    Private Function v10Row(Of T)(control As procedures, type As String, index As Integer) As T
        ' Fetches the export for the given type, and the row is taken from element 0 at the
        ' requested index.
        Dim results = control.getTransactions(Of T)(type, "RetrieveExport")
        Dim row As T = results(0)(index)
        ' Uses late binding to set the row's json property to the raw text at the same index,
        ' which the parser methods read.
        CallByName(row, "json", CallType.Let, results(1)(index))
        Return row
    End Function

    <Fact>
    Public Sub SubRecordParsersReadV10Rows()
        Dim control As New procedures(connect(v10Host))
        Dim invoice = v10Row(Of InvoiceResult)(control, "Invoice", 0)
        Assert.Equal("Replace mixer tap,Mixer tap", ids(control.addDepartmentsToInvoice(invoice), Function(d) d.Description))
        Dim payable = v10Row(Of SupplierInvoiceResult)(control, "Contractor Invoice", 0)
        Assert.Equal("600", control.addDepartmentsToSupplierInvoice(payable)(0).AmountExTax)
        Dim job = v10Row(Of JobResult)(control, "Job", 1)
        ' Job index 1 is used here, and its first section's first department supplies the
        ' description.
        Assert.Equal("Bathroom:Clear and reline drain", ids(control.getJobSections(job), Function(s) s.SectionName & ":" & s.Departments(0).Description))
        Dim payment = v10Row(Of PaymentResult)(control, "Payment", 0)
        Assert.Equal("1001:501:440", ids(control.addInvoicesToPayment(payment), Function(i) i.InvoiceNo & ":" & i.JobNo & ":" & i.Amount))
        Dim fees As List(Of FinanceFeeBreakdown) = control.addFinanceFeeBreakdownToPayment(payment)
        Assert.Equal("Card fee", fees.Single().Category)
    End Sub

    <Fact>
    Public Sub EmptyResultsGiveEmptyLists()
        For Each host In {"localhost", v10Host}
            ' Company 3 has no records. Every getter, and the search on "%", must then return an
            ' empty list without throwing, on both hosts.
            Dim control As New procedures(connect(host, 3))
            Assert.Empty(control.getNewAccRecContacts())
            Assert.Empty(control.getNewAccPayContacts())
            Assert.Empty(control.getNewEmployees())
            Assert.Empty(control.getNewClientInvoices())
            Assert.Empty(control.getNewInvoicePayments())
            Assert.Empty(control.getNewAccPayInvoices())
            Assert.Empty(control.getNewJobs())
            Assert.Empty(control.getNewInventoryJournals())
            Assert.Empty(control.searchPayRecContacts("%"))
        Next
    End Sub

    <Fact>
    Public Sub WrongCredentialsAreRefused()
        ' Built directly, without establishConnection, using the v11 endpoint as host. v11 is set
        ' by hand so generateJson builds a v11 request.
        Dim probe As New connection("apiuser", "wrong", "https://localhost/api/?input=json")
        probe.v11 = True
        ' v11 refuses bad credentials with HTTP 401, which doPost surfaces as a WebException
        ' carrying the response.
        Dim ex = Assert.ThrowsAny(Of Net.WebException)(Function() probe.doPost(extra.generateJson(probe, "VersionRetrieve")))
        Assert.Equal(Net.HttpStatusCode.Unauthorized, CType(ex.Response, Net.HttpWebResponse).StatusCode)
        ' establishConnection falls back to v10, where the login is refused in the reply.
        Dim talreVo = connect(pass:="wrong")
        ' With the wrong password, establishConnection does not throw. It falls back, leaves v11
        ' false and records exactly one error.
        Assert.False(talreVo.v11)
        Assert.Equal("Account details specified are incorrect", talreVo.errors.Single().errorString)
        Dim control As New procedures(talreVo)
        ' A later getter returns an empty list and adds a second error, so errors accumulate
        ' across calls instead of being reset.
        Assert.Empty(control.getNewAccRecContacts())
        Assert.Equal(2, talreVo.errors.Count)
    End Sub

    <Fact>
    Public Sub ErrorObjectThrowsAndIsRecorded()
        Dim talreVo = connect()
        Dim extras As New List(Of ExtraList) From {New ExtraList With {.key = "AccRecContactID", .value = "999", .type = "String"}}
        ' Asks for contact id 999, which the seed data lacks. doPost still returns the reply text,
        ' with an error object inside, rather than throwing.
        Dim reply As String = talreVo.doPost(extra.generateJson(talreVo, "AccRecContactRetrieve", extras, "1"))
        ' parseJsonResponse both throws on the error object and appends it to the connection's
        ' errors, as the next line checks.
        Assert.Throws(Of InternalException)(Function() extra.parseJsonResponse(Of AccRecResult)(talreVo, reply))
        Assert.Equal("AccRecContact not found (404)", talreVo.errors.Single().errorString)
    End Sub

    <Fact>
    Public Sub FlaggingRemovesRecordsFromTheNextExport()
        ' v11 FlagList and v10 FlagClient, each on a private stand-in with fresh seed data.
        For Each v10Only In {False, True}
            ' Using disposes each instance after its pass, so each version starts from fresh seed
            ' data. v10Only selects which versions the instance answers.
            Using instance As New TalrevoInstance(v10Only)
                Dim talreVo = connect(instance.Host, 2)
                Dim control As New procedures(talreVo)
                Dim before = control.getNewAccRecContacts().Select(Function(c) c.AccRecContactID).ToList()
                ' At least two contacts are needed, so that a non-empty remainder is left to
                ' compare after flagging the first.
                Assert.True(before.Count > 1)
                Dim flag As New List(Of ExtraList)
                Dim reply As String
                If talreVo.v11 Then
                    ' v11 takes the ids under "PIDs" with type "Array" in a JSON request. Success
                    ' shows as a reply beginning with a true result.
                    flag.Add(New ExtraList With {.key = "PIDs", .value = before(0), .type = "Array"})
                    reply = talreVo.doPost(extra.generateJson(talreVo, "AccRecContactFlagList", flag, "2"))
                    Assert.StartsWith("{""result"":true", reply)
                Else
                    ' v10 flags one id at a time through an XML FlagClient request. No type is
                    ' given for the value.
                    flag.Add(New ExtraList With {.key = "ID", .value = before(0)})
                    reply = talreVo.doPost(extra.generateXML(talreVo, "FlagClient", flag, "2"))
                    Assert.Contains("<Type>Flag Updated</Type>", reply)
                End If
                ' The next export must return exactly the earlier ids minus the flagged one, in
                ' the same order.
                Assert.Equal(before.Skip(1), control.getNewAccRecContacts().Select(Function(c) c.AccRecContactID))
            End Using
        Next
    End Sub
End Class
