' Stand-in for the talreVo web service and its update/alert server (not the real service): a small
' HttpListener answering what 002 and 003 send (v11 JSON under /api/, v10 XML under /staff/interface/,
' /update/accountsUpdatev11.php and the update download), from the seed files in data/, kept in memory.
' Options: --port N (443), --http (plain http instead of https), --v10 (v10-only: /api/ answers 404),
' --data DIR (the seed files). Started by stubs/talrevo/start.
Module Server
    Private dataDir As String
    Private v10Only As Boolean
    Private service As JObject
    Private companies As JArray
    Private ReadOnly store As New Dictionary(Of String, JArray)
    ' v11 prefix -> seed file, key field (Retrieve, flags, new IDs), name field (Search), date field
    Private ReadOnly kinds As New Dictionary(Of String, String()) From {
        {"AccRecContact", {"clients", "AccRecContactID", "AccRecContactName", "DateIssued"}},
        {"AccPayContact", {"paycontacts", "AccPayContactID", "AccPayContactName", "DateIssued"}},
        {"Employee", {"employees", "EmployeeID", "EmployeeName", "DateIssued"}},
        {"AccRecInvoice", {"invoices", "AccRecInvoiceNo", "AccRecContactName", "DateIssued"}},
        {"AccRecPayment", {"payments", "AccRecPaymentNo", "AccRecContactName", "DateIssued"}},
        {"AccPayInvoice", {"payinvoices", "AccPayReceiptID", "AccPayContactName", "DateIssued"}},
        {"Job", {"jobs", "JobID", "Description", "IssuedDate"}},
        {"InventoryJournal", {"journals", "JournalNo", "Description", "DateIssued"}}}
    Private ReadOnly listFunctions As String() = {"RetrieveExport", "Search", "Retrieve", "RetrieveList", "SearchInvoice", "FlagList"}
    ' v10 list element -> v11 prefix, Type filter, row element
    Private ReadOnly v10Lists As New Dictionary(Of String, String()) From {
        {"Clients", {"AccRecContact", "", "Client"}}, {"Suppliers", {"AccPayContact", "Supplier", "Supplier"}},
        {"Contractors", {"AccPayContact", "Contractor", "Contractor"}}, {"Employees", {"Employee", "", "Employee"}},
        {"ClientInvoices", {"AccRecInvoice", "", "Invoice"}}, {"ClientPayments", {"AccRecPayment", "", "ClientPayment"}},
        {"SupplierInvoices", {"AccPayInvoice", "Supplier", "SupplierInvoice"}},
        {"ContractorInvoices", {"AccPayInvoice", "Contractor", "ContractorInvoice"}},
        {"Jobs", {"Job", "", "Job"}}, {"InventoryJournals", {"InventoryJournal", "", "InventoryJounal"}}}
    ' JSON property -> v10 XML element (the XmlElement names of the clients' result classes)
    Private ReadOnly xmlNames As New Dictionary(Of String, String) From {
        {"AccRecContactID", "ID"}, {"AccPayContactID", "ID"}, {"EmployeeID", "ID"}, {"AccRecContactName", "CompanyName"},
        {"AccPayContactName", "CompanyName"}, {"TaxNumber", "ABN"}, {"MailPostcode", "MailPostCode"},
        {"HomePostcode", "HomePostCode"}, {"HomeCountry", "Country"}, {"AccRecInvoiceNo", "InvoiceNo"},
        {"AccRecPaymentNo", "PaymentNo"}, {"SiteName", "LocationName"}, {"Salesperson", "SalesPerson"},
        {"FinanceFeeAmount", "FinanceFee"}, {"AccPayReceiptNo", "ReceiptID"}, {"AccPayInvoiceNo", "SupplierInvoiceNo"},
        {"FreightAmountIncTax", "FrieghtAmountIncTax"}, {"JournalNoString", "JournalNo"}, {"IssuedDate", "DateIssued"},
        {"ProjectType", "Type"}}
    Private ReadOnly insertPrefix As New Dictionary(Of String, String) From {{"AccRecContact", "CLI"}, {"AccPayContact", "SUP"}, {"Employee", "EMP"}}

    Private Class Fault
        Inherits Exception
        Public code As Integer
        Public Sub New(c As Integer, message As String)
            MyBase.New(message)
            code = c
        End Sub
    End Class

    Sub Main(args As String())
        Dim port As Integer = 443, scheme As String = "https"
        dataDir = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "data")
        For i = 0 To args.Length - 1
            Select Case args(i)
                Case "--v10" : v10Only = True
                Case "--http" : scheme = "http"
                Case "--port" : port = CInt(args(i + 1))
                Case "--data" : dataDir = args(i + 1)
            End Select
        Next
        service = ParseJson(File.ReadAllText(Path.Combine(dataDir, "service.json")))
        companies = ParseJson(File.ReadAllText(Path.Combine(dataDir, "companies.json")))
        For Each k In kinds
            store(k.Key) = ParseJson(File.ReadAllText(Path.Combine(dataDir, k.Value(0) & ".json")))
        Next
        Dim listener As New HttpListener
        listener.Prefixes.Add(scheme & "://*:" & port & "/")
        listener.Start()
        Console.WriteLine("talreVo stand-in listening on " & scheme & " port " & port & If(v10Only, " (v10 only)", ""))
        Do
            Dim ctx As HttpListenerContext = listener.GetContext()
            Try
                Handle(ctx)
            Catch ex As Exception
                Console.WriteLine(ex.ToString())
                Try
                    Reply(ctx, 500, "text/plain", ex.Message)
                Catch
                End Try
            End Try
        Loop
    End Sub

    ' Dates stay text, as the clients send and read them; leading comments (the seed files' headers) are skipped.
    Private Function ParseJson(text As String) As JToken
        Using rd As New JsonTextReader(New StringReader(text)) With {.DateParseHandling = DateParseHandling.None}
            Do While rd.Read() AndAlso rd.TokenType = JsonToken.Comment
            Loop
            Return JToken.ReadFrom(rd)
        End Using
    End Function

    Private Sub Handle(ctx As HttpListenerContext)
        Dim urlPath As String = ctx.Request.Url.AbsolutePath
        Dim body As String = New StreamReader(ctx.Request.InputStream, Encoding.UTF8).ReadToEnd()
        Console.WriteLine(ctx.Request.HttpMethod & " " & ctx.Request.Url.ToString())
        If urlPath.StartsWith("/api/") Then
            If v10Only Then
                Reply(ctx, 404, "text/plain", "Not Found")
            ElseIf Not BasicAuthOk(ctx.Request.Headers("Authorization")) Then
                ctx.Response.AddHeader("WWW-Authenticate", "Basic realm=""talreVo""")
                Reply(ctx, 401, "text/plain", "Unauthorized")
            Else
                Reply(ctx, 200, "application/json", Api(body))
            End If
        ElseIf urlPath.StartsWith("/staff/interface") Then
            Reply(ctx, 200, "text/xml", V10(body))
        ElseIf urlPath = "/update/accountsUpdatev11.php" Then
            Reply(ctx, 200, "text/xml", UpdateCheck(body))
        ElseIf urlPath.StartsWith("/update/") Then
            Dim parts As String() = urlPath.Split("/"c) ' /update/<type>/<large>/<small>/<file>
            Dim rel As JToken = If(parts.Length = 6, Release(parts(2)), Nothing)
            Dim file As String = If(rel Is Nothing, "", Path.Combine(dataDir, CStr(rel("File"))))
            If rel IsNot Nothing AndAlso CStr(rel("LargeRevision")) = parts(3) AndAlso CStr(rel("SmallRevision")) = parts(4) AndAlso IO.File.Exists(file) Then
                Dim bytes As Byte() = IO.File.ReadAllBytes(file)
                ctx.Response.ContentType = "application/octet-stream"
                ctx.Response.ContentLength64 = bytes.Length
                ctx.Response.OutputStream.Write(bytes, 0, bytes.Length)
                ctx.Response.Close()
            Else
                Reply(ctx, 404, "text/plain", "Not Found")
            End If
        Else
            Reply(ctx, 404, "text/plain", "Not Found")
        End If
    End Sub

    Private Sub Reply(ctx As HttpListenerContext, status As Integer, contentType As String, text As String)
        Dim bytes As Byte() = Encoding.UTF8.GetBytes(text)
        ctx.Response.StatusCode = status
        ctx.Response.ContentType = contentType
        ctx.Response.ContentLength64 = bytes.Length
        ctx.Response.OutputStream.Write(bytes, 0, bytes.Length)
        ctx.Response.Close()
    End Sub

    Private Function UserOk(user As String, pass As String) As Boolean
        Return service("Users").Any(Function(u) CStr(u("User")) = user AndAlso CStr(u("Pass")) = pass)
    End Function

    Private Function BasicAuthOk(header As String) As Boolean
        If header Is Nothing OrElse Not header.StartsWith("Basic ") Then Return False
        Dim pair As String = Encoding.UTF8.GetString(Convert.FromBase64String(header.Substring(6)))
        Dim colon As Integer = pair.IndexOf(":"c)
        Return colon > 0 AndAlso UserOk(pair.Substring(0, colon), pair.Substring(colon + 1))
    End Function

#Region "store"
    ' CompanyID 0 or none means the first company.
    Private Function CompanyOf(value As String) As Integer
        Dim id As Integer = 0
        Integer.TryParse(value, id)
        Return If(id = 0, CInt(companies(0)("CompanyID")), id)
    End Function

    Private Function Rows(kind As String, company As Integer, Optional type As String = "") As List(Of JObject)
        Return store(kind).Cast(Of JObject).Where(Function(r) CInt(r("CompanyID")) = company AndAlso (type = "" OrElse CStr(r("Type")).Contains(type))).ToList()
    End Function

    Private Function Digits(value As String) As String
        Return Regex.Replace(If(value, ""), "\D", "").TrimStart("0"c)
    End Function

    Private Function ById(kind As String, rs As List(Of JObject), ids As IEnumerable(Of String)) As List(Of JObject)
        Dim wanted As List(Of String) = ids.Select(Function(i) Digits(i)).ToList()
        Return rs.Where(Function(r) wanted.Contains(Digits(CStr(r(kinds(kind)(1)))))).ToList()
    End Function

    ' Name match: case-insensitive, % is a wildcard, '' stands for ', no % means exact, "" means all.
    Private Function ByName(kind As String, rs As List(Of JObject), pattern As String) As List(Of JObject)
        If pattern = "" Then Return rs
        Dim re As String = "^" & String.Join(".*", pattern.Replace("''", "'").Split("%"c).Select(Function(p) Regex.Escape(p))) & "$"
        Return rs.Where(Function(r) Regex.IsMatch(If(CStr(r(kinds(kind)(2))), ""), re, RegexOptions.IgnoreCase)).ToList()
    End Function

    Private Function ParseDate(value As String) As Date?
        Dim d As Date
        If Date.TryParseExact(value, {"dd/MM/yyyy", "d/M/yyyy", "yyyy-MM-dd", "yyyy-MM-ddTHH:mm:ss"}, Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, d) Then Return d
        If Date.TryParse(value, d) Then Return d
        Return Nothing
    End Function

    ' An unparseable or missing bound is ignored.
    Private Function ByDate(kind As String, rs As List(Of JObject), startDate As String, endDate As String) As List(Of JObject)
        Dim s As Date? = ParseDate(startDate), e As Date? = ParseDate(endDate)
        Return rs.Where(Function(r)
                            Dim d As Date? = ParseDate(CStr(r(kinds(kind)(3))))
                            Return (Not s.HasValue OrElse (d.HasValue AndAlso d.Value >= s.Value)) AndAlso (Not e.HasValue OrElse (d.HasValue AndAlso d.Value <= e.Value))
                        End Function).ToList()
    End Function

    Private Function Unexported(rs As List(Of JObject)) As List(Of JObject)
        Return rs.Where(Function(r) Not CBool(r("Exported"))).ToList()
    End Function

    ' Sets Exported on the listed records; False if any is missing.
    Private Function Flag(kind As String, rs As List(Of JObject), ids As List(Of String)) As Boolean
        Dim found As List(Of JObject) = ById(kind, rs, ids)
        For Each r In found
            r("Exported") = True
        Next
        Return found.Count > 0 AndAlso ids.All(Function(i) found.Any(Function(r) Digits(CStr(r(kinds(kind)(1)))) = Digits(i)))
    End Function

    ' Adds a card built from the details; returns its new number. Cards inserted come from MYOB, so they
    ' are already exported.
    Private Function Insert(kind As String, company As Integer, details As JObject, name As String, type As String) As Integer
        Dim idField As String = kinds(kind)(1)
        Dim newId As Integer = store(kind).Select(Function(r) CInt("0" & Digits(CStr(r(idField))))).DefaultIfEmpty(0).Max() + 1
        Dim rec As JObject = CType(details.DeepClone(), JObject)
        rec(idField) = newId.ToString()
        rec(kinds(kind)(2)) = name
        rec("CompanyID") = company
        rec("Exported") = True
        If type <> "" Then rec("Type") = type
        store(kind).Add(rec)
        Return newId
    End Function

    Private Function PersonName(details As JToken, nameKey As String) As String
        Dim name As String = CStr(details(nameKey))
        If String.IsNullOrEmpty(name) AndAlso Not String.IsNullOrEmpty(CStr(details("LastName"))) Then name = CStr(details("LastName")) & ", " & CStr(details("FirstName"))
        Return If(name, "")
    End Function

    Private Function Release(type As String) As JToken
        Return service("Releases").FirstOrDefault(Function(r) CStr(r("Type")) = type)
    End Function
#End Region

#Region "v11 JSON"
    Private Function Api(body As String) As String
        Dim result As JToken
        Try
            Dim req As JObject = ParseJson(body)
            Dim method As String = CStr(req("method"))
            Dim p As JObject = If(TryCast(req("params"), JObject), New JObject())
            Dim company As Integer = CompanyOf(CStr(p("CompanyID")))
            Select Case method
                Case "VersionRetrieve" : result = service("Version")("v11")
                Case "VersionSaveAccountingLinkVersion"
                    Console.WriteLine("AccountingLinkVersion " & CStr(p("PackageType")) & " " & CStr(p("AccountingLinkVersion")) & " for company " & company)
                    result = True
                Case "CompanySearch" : result = companies
                Case "CustomerTotalCount" : result = New JObject(New JProperty("TotalCount", Rows("AccRecContact", company).Count))
                Case "SupplierTotalCount" : result = New JObject(New JProperty("TotalCount", Rows("AccPayContact", company, "Supplier").Count))
                Case "EmployeeTotalCount" : result = New JObject(New JProperty("TotalCount", Rows("Employee", company).Count))
                Case "CustomerInsert"
                    result = Insert("AccRecContact", company, p("CustomerDetails"), PersonName(p("CustomerDetails"), "CompanyName"), "")
                Case "CustomerUpdate"
                    Dim client As JObject = ById("AccRecContact", Rows("AccRecContact", company), {CStr(p("CustomerID"))}).FirstOrDefault()
                    If client Is Nothing Then Throw New Fault(404, "Customer not found")
                    client.Merge(p("CustomerDetails"))
                    client("AccRecContactName") = PersonName(p("CustomerDetails"), "CompanyName")
                    result = CInt(client("AccRecContactID"))
                Case "SupplierInsert"
                    result = Insert("AccPayContact", company, p("SupplierDetails"), CStr(p("SupplierDetails")("SupplierName")), "Supplier")
                Case "EmployeeInsert"
                    result = Insert("Employee", company, p("EmployeeDetails"), CStr(p("EmployeeDetails")("EmployeeName")), "")
                Case Else
                    Dim kind As String = kinds.Keys.FirstOrDefault(Function(k) method.StartsWith(k) AndAlso listFunctions.Contains(method.Substring(k.Length)))
                    If kind Is Nothing Then Throw New Fault(-32601, "Unknown method " & method)
                    result = ListCall(kind, method.Substring(kind.Length), p, company)
            End Select
        Catch ex As Fault
            Return JsonReply(JValue.CreateNull(), New JObject(New JProperty("faultCode", ex.code), New JProperty("faultString", ex.Message)))
        Catch ex As JsonException
            Return JsonReply(JValue.CreateNull(), New JObject(New JProperty("faultCode", -32700), New JProperty("faultString", "Parse error: " & ex.Message)))
        End Try
        Return JsonReply(result, JValue.CreateNull())
    End Function

    Private Function JsonReply(result As JToken, err As JToken) As String
        Return New JObject(New JProperty("result", result), New JProperty("error", err)).ToString(Newtonsoft.Json.Formatting.None)
    End Function

    Private Function ListCall(kind As String, fn As String, p As JObject, company As Integer) As JToken
        Dim rs As List(Of JObject) = Rows(kind, company)
        ' ID params: a scalar ending in ID/No (Retrieve) or an array (RetrieveList, FlagList)
        Dim idParam As JProperty = p.Properties().FirstOrDefault(Function(x) x.Name <> "CompanyID" AndAlso x.Value.Type <> JTokenType.Array AndAlso (x.Name.EndsWith("ID") OrElse x.Name.EndsWith("No")))
        Dim idList As List(Of String) = p.Properties().Where(Function(x) x.Value.Type = JTokenType.Array).SelectMany(Function(x) x.Value.Select(Function(v) CStr(v))).ToList()
        Select Case fn
            Case "RetrieveExport"
                rs = ByDate(kind, Unexported(rs), CStr(p("StartDate")), "")
            Case "Search"
                rs = ByDate(kind, ByName(kind, rs, If(CStr(p("Search")), "")), CStr(p("StartDate")), CStr(p("EndDate")))
            Case "Retrieve"
                rs = ById(kind, rs, {If(idParam Is Nothing, "", CStr(idParam.Value))})
                If rs.Count = 0 Then Throw New Fault(404, kind & " not found")
            Case "RetrieveList"
                rs = ById(kind, rs, idList)
            Case "SearchInvoice"
                rs = rs.Where(Function(r) CStr(r("AccPayInvoiceNo")) = CStr(p("InvoiceNo"))).ToList()
            Case "FlagList"
                If Not Flag(kind, rs, idList) Then Throw New Fault(404, kind & " not found: " & String.Join(",", idList))
                Return True
        End Select
        Return New JArray(rs)
    End Function
#End Region

#Region "v10 XML"
    Private Const xmlHead As String = "<?xml version=""1.0"" encoding=""UTF-8""?>"

    Private Function Doc(lines As IEnumerable(Of String)) As String
        Return String.Join(vbCrLf, {xmlHead, "<Response>"}.Concat(lines).Concat({"</Response>"}))
    End Function

    ' ASCII only: markup escaped, line breaks and non-ASCII as character references.
    Private Function Esc(value As Object) As String
        Dim sb As New StringBuilder()
        For Each c As Char In Security.SecurityElement.Escape(If(CStr(value), ""))
            If AscW(c) < 32 OrElse AscW(c) > 126 Then sb.Append("&#" & AscW(c) & ";") Else sb.Append(c)
        Next
        Return sb.ToString()
    End Function

    Private Function El(name As String, value As Object) As String
        Return "<" & name & ">" & Esc(value) & "</" & name & ">"
    End Function

    Private Function ErrorDoc(errorType As String, message As String, listTag As String) As String
        Return Doc({"<Errors><Error>", "  " & El("ErrorType", errorType), "  " & El("Message", message), "</Error></Errors>", "<" & listTag & "></" & listTag & ">"})
    End Function

    Private Function V10(body As String) As String
        Dim x As New XmlDocument()
        x.LoadXml(body.Substring(Math.Max(0, body.IndexOf("<"))))
        Dim root As XmlElement = x.DocumentElement
        Dim proc As XmlElement = root.ChildNodes.OfType(Of XmlElement).FirstOrDefault(Function(e) e.Name <> "Login")
        Dim procName As String = If(proc Is Nothing, "", proc.Name)
        Dim stem As String = Regex.Replace(procName, "^(Request|Flag|Insert)", "")
        Dim listTag As String = If(procName = "RequestVersion" OrElse procName = "RequestCompanies" OrElse stem = "", "Errors", stem)
        If Not UserOk(root.SelectSingleNode("Login/User")?.InnerText, root.SelectSingleNode("Login/Pass")?.InnerText) Then
            Return ErrorDoc("InvalidAccount", "Account details specified are incorrect", listTag)
        End If
        If proc Is Nothing Then Return ErrorDoc("InvalidRequest", "No procedure", listTag)
        Dim arg = Function(n As String) proc.SelectSingleNode(n)?.InnerText
        Dim company As Integer = CompanyOf(If(arg("CompanyID"), root.SelectSingleNode("Login/CompanyID")?.InnerText))
        If procName = "RequestVersion" Then
            Dim v As JToken = service("Version")(If(v10Only, "v10", "v11"))
            Return Doc({"<Versions>", "<Version>", El("VersionNumber", v("VersionNumber")), El("Country", v("Country")), "</Version>", "</Versions>"})
        ElseIf procName = "RequestCompanies" Then
            If companies.Count = 0 Then Return Doc({"<Companies></Companies>", "<Message>No companies returned.</Message>"})
            Dim l As New List(Of String) From {"<Companies>"}
            For Each c In companies
                l.AddRange({"<Company>", El("CompanyName", c("CompanyName")), El("ID", c("CompanyID")), "</Company>"})
            Next
            l.Add("</Companies>")
            Return Doc(l)
        ElseIf procName.StartsWith("Request") AndAlso v10Lists.ContainsKey(stem) Then
            Dim t As String() = v10Lists(stem)
            Dim rs As List(Of JObject) = Rows(t(0), company, t(1))
            Dim search As String = arg("Search")
            ' A v10 search by number (invoices, payments, jobs, journals, supplier invoices) gives the record's number.
            Dim byNumber As List(Of JObject) = rs.Where(Function(r) (Digits(search) <> "" AndAlso Digits(CStr(r(kinds(t(0))(1)))) = Digits(search)) OrElse (search <> "" AndAlso CStr(r("AccPayInvoiceNo")) = search)).ToList()
            rs = If(search = "export", Unexported(rs), ByName(t(0), rs, If(search, "")).Union(byNumber).ToList())
            rs = ByDate(t(0), rs, arg("StartDate"), arg("EndDate"))
            If rs.Count = 0 Then
                Return Doc(If(stem = "Clients", {"<Clients></Clients>", "<Message>No clients found matching search criteria</Message>"}, {"<" & stem & "></" & stem & ">"}))
            End If
            Dim l As New List(Of String) From {"<" & stem & ">"}
            For Each r In rs
                l.Add("<" & t(2) & ">")
                RowXml(t(0), r, l)
                l.Add("</" & t(2) & ">")
            Next
            l.Add("</" & stem & ">")
            Return Doc(l)
        ElseIf procName.StartsWith("Flag") AndAlso v10Lists.ContainsKey(stem.Replace("Credit", "Invoice") & "s") Then
            Dim t As String() = v10Lists(stem.Replace("Credit", "Invoice") & "s")
            If Not Flag(t(0), Rows(t(0), company, t(1)), New List(Of String) From {arg("ID")}) Then Return ErrorDoc("InvalidRequest", stem & " not found", stem)
            Return Doc({"<" & procName & ">", "<Status>", El("ID", arg("ID")), "<Type>Flag Updated</Type>", "</Status>", "</" & procName & ">"})
        ElseIf procName = "InsertCustomer" OrElse procName = "InsertSupplier" OrElse procName = "InsertEmployee" Then
            Dim kind As String = If(procName = "InsertCustomer", "AccRecContact", If(procName = "InsertSupplier", "AccPayContact", "Employee"))
            Dim details As New JObject()
            For Each e In proc.ChildNodes.OfType(Of XmlElement).Where(Function(n) n.Name <> "CompanyID")
                Dim jsonName As String = xmlNames.Where(Function(m) m.Value = e.Name AndAlso m.Key <> "AccPayContactName" AndAlso Not m.Key.EndsWith("ID")).Select(Function(m) m.Key).FirstOrDefault()
                details(If(jsonName, e.Name)) = e.InnerText
            Next
            Dim newId As Integer = Insert(kind, company, details, PersonName(details, "AccRecContactName"), If(kind = "AccPayContact", "Supplier", ""))
            Return Doc({"<" & procName & ">", "<Status>", El("ID", insertPrefix(kind) & newId), "</Status>", "</" & procName & ">"})
        End If
        Return ErrorDoc("InvalidRequest", "Unknown procedure " & procName, listTag)
    End Function

    ' One element per line; Departments/Invoices/FinanceFee become repeated children, job sections are
    ' flattened into departments carrying their <Section>. v10 sends no supplier-invoice Type: a credit's
    ' department amounts go negative, which is how its clients tell a credit.
    Private Sub RowXml(kind As String, r As JObject, l As List(Of String), Optional negative As Boolean = False)
        For Each prop In r.Properties()
            Dim n As String = prop.Name
            If n = "CompanyID" OrElse n = "Exported" OrElse (kind = "InventoryJournal" AndAlso n = "JournalNo") Then Continue For
            If prop.Value.Type = JTokenType.Array Then
                For Each item In prop.Value
                    If n = "Sections" Then
                        For Each d In item("Departments")
                            l.Add("<Department>")
                            l.Add(El("Section", item("SectionName")))
                            RowXml(kind, d, l)
                            l.Add("</Department>")
                        Next
                    Else
                        Dim tag As String = If(n = "Invoices", "Invoice", If(n = "FinanceFee", "FinanceFeeBreakdown", "Department"))
                        l.Add("<" & tag & ">")
                        RowXml(kind, item, l, kind = "AccPayInvoice" AndAlso CStr(r("Type")).Contains("Credit"))
                        l.Add("</" & tag & ">")
                    End If
                Next
            ElseIf prop.Value.Type = JTokenType.Object Then
                If n = "Stage" Then l.Add(El("Stage", prop.Value("StageID")))
                If n = "Site" Then l.Add(El("LocationName", prop.Value("SiteName")))
                If n = "Customer" Then l.Add(El("CompanyName", prop.Value("CompanyName")))
            Else
                Dim tag As String = If(xmlNames.ContainsKey(n), xmlNames(n), n)
                If kind = "AccPayInvoice" AndAlso n = "Type" Then tag = "InvoiceType"
                Dim value As Object = If(negative AndAlso n.StartsWith("Amount"), -CDbl(prop.Value), prop.Value)
                ' A v10 client's ID is its MYOB card ID, "CLI" and the number (as InsertCustomer replies).
                l.Add(El(tag, If(kind = "AccRecContact" AndAlso n = "AccRecContactID", "CLI" & CStr(value), value)))
            End If
        Next
    End Sub
#End Region

#Region "update server"
    ' <Tasks><CheckVersion|GetAlertMessage><Type/><LargeRevision/><SmallRevision/></...></Tasks>
    Private Function UpdateCheck(body As String) As String
        Dim x As New XmlDocument()
        x.LoadXml(body.Substring(Math.Max(0, body.IndexOf("<"))))
        Dim task As XmlElement = x.DocumentElement.ChildNodes.OfType(Of XmlElement).First()
        Dim type As String = task.SelectSingleNode("Type")?.InnerText
        Dim large As String = task.SelectSingleNode("LargeRevision")?.InnerText
        Dim small As String = task.SelectSingleNode("SmallRevision")?.InnerText
        If task.Name = "GetAlertMessage" Then
            Dim alert As JToken = service("Alerts").FirstOrDefault(Function(a) CStr(a("Type")) = type AndAlso CStr(a("LargeRevision")) = large AndAlso CStr(a("SmallRevision")) = small)
            Return Doc({"<AlertMessage>", El("AlertMessage", If(alert Is Nothing, "", alert("AlertMessage"))), "</AlertMessage>"})
        End If
        Dim rel As JToken = Release(type)
        Dim newer As Boolean = rel IsNot Nothing AndAlso (Val(CStr(rel("LargeRevision"))) > Val(large) OrElse (Val(CStr(rel("LargeRevision"))) = Val(large) AndAlso Val(CStr(rel("SmallRevision"))) > Val(small)))
        If Not newer Then Return Doc({"<CheckVersion>", "<Status>Ok</Status>", "</CheckVersion>"})
        Return Doc({"<CheckVersion>", "<Status>Update</Status>", El("LargeRevision", rel("LargeRevision")), El("SmallRevision", rel("SmallRevision")), "</CheckVersion>"})
    End Function
#End Region
End Module
