Imports System.Net
Imports System.IO
Imports System.Xml
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Partial Public Class Common


#Region "TalreVo Functions"

    ''' <summary>
    ''' Returns different things by path. A typed result list when returnObject is True (JSON only).
    ''' The raw JSON or XML text when multisearch is True and records were found. Otherwise the
    ''' record count, 0 when nothing was found, or False after an error or an empty or error XML
    ''' response. Callers must handle every case; the nested call below assigns the result to an
    ''' Integer.
    ''' </summary>
    Public Function get_xml_from_talreVo(ByVal type As String, Optional ByVal searcher As String = "export", Optional ByVal search As Boolean = False, Optional ByVal datesearch As Boolean = False, Optional ByVal fromdate As String = "", Optional ByVal todate As String = "", Optional ByVal multisearch As Boolean = False, Optional ByVal returnObject As Boolean = False, Optional ByVal forceRetrieve As Boolean = False, Optional ByVal dependants As Boolean = False, Optional ByVal isMultiple As Boolean = False, Optional ByVal isRange As Boolean = False)
        ' Line counters are reset before any request is made, so they are zero even if the
        ' download then fails.
        If type = "Supplier Invoices" Then
            ' Only the exact type strings reset a counter, so "Contractor Invoices" and "Supplier
            ' Credits" leave both line counters as they were.
            AccountingLinkMain.supplierInv_lines_count = 0
        End If
        If type = "Invoices" Then
            AccountingLinkMain.invoice_lines_count = 0
        End If

        ' Built once here and extended later: the Invoices and Payments JSON branches append a
        ' success line, and the XML path appends "No ... found" or request-error text before
        ' logging it. Now.ToString uses the current culture, so the timestamp format follows the
        ' machine's regional settings.
        Dim txt_get_xml = "Loading " & type & " from talreVo @ " & Now.ToString

        ' The debug flag on the main form guards every write_debug call in this function; with it
        ' off, nothing is written to the debug output.
        If AccountingLinkMain.debug = True Then
            write_debug("  " + txt_get_xml)
        End If

        ' Both the JSON and the XML paths run inside this one Try. An exception from request
        ' building, parsing, grid sorting or a processing call ends in one of the three Catch
        ' blocks below, and the function then falls through to Return False.
        Try

            ' ServicePointManager is process-wide, so this callback applies to every later HTTPS
            ' request in the application, not only this one.
            ServicePointManager.ServerCertificateValidationCallback = AddressOf ValidateCertificate

            ' DoEvents lets the label repaint before the blocking request. It also runs any queued
            ' UI events, so form handlers can fire while this call is still in progress.
            AccountingLinkMain.lbl_action.Text = "Loading " & type & " from talreVo"
            Application.DoEvents()

            ' V11 selects the JSON command interface; the Else branch builds an XML request
            ' document instead.
            If AccountingLinkMain.V11 = True Then
                ' command has no As clause and is late bound. It holds the base name as a String
                ' and gains one suffix from the branch chosen below. outList keeps the parameters
                ' in the order they are added, starting with CompanyID.
                Dim command
                Dim outList As IList(Of ExtraList)
                outList = New List(Of ExtraList)
                ' Base command name. One suffix is appended below: RetrieveList, Search, Retrieve,
                ' SearchInvoice or RetrieveExport.
                command = AccountingLinkMain.v11TranslateCommands(type)

                ' extra is given a fresh ExtraList before each parameter is filled in, so later
                ' assignments do not change entries already added to outList.
                Dim extra As ExtraList
                extra = New ExtraList
                ' CompanyID is always the first parameter and is always sent with an empty value.
                extra.key = "CompanyID"
                extra.value = ""
                extra.type = "Integer"
                outList.Add(extra)

                ' retrieve is filled only in the range branch; in every other mode it stays empty
                ' and searcher supplies the value instead.
                Dim retrieve As String = ""

                ' searcher holds "from-to" IDs. "100-103" becomes "100|101|102|103". Only the
                ' first two parts are used. A non-numeric part throws on conversion to the general
                ' Catch. If from is greater than to, nothing is added and the command keeps its
                ' base name.
                If isRange Then
                    ' The "-" is converted to a single Char separator. A negative start such as
                    ' "-5-3" splits into an empty first part, and converting that empty part to
                    ' Integer throws.
                    Dim a = searcher.Split("-")
                    ' With fewer than two parts, e.g. searcher "100", nothing is added and the
                    ' grid is not cleared. The request then goes out with only CompanyID, plus
                    ' StartDate for Jobs, under the unsuffixed command name.
                    If a.Length >= 2 Then
                        Dim fromID As Integer = a(0)
                        Dim toID As Integer = a(1)
                        ' Both ends are inclusive: "5-5" gives "5|", which is trimmed to "5", so a
                        ' one-ID range works. Parts after the second, as in "1-3-9", are ignored.
                        For v As Integer = fromID To toID
                            retrieve = retrieve & v & "|"
                        Next
                        If Not retrieve = "" Then
                            ' Removes the trailing "|" left by the loop.
                            retrieve = retrieve.Substring(0, retrieve.Length - 1)
                            If dependants = False Then
                                ' Dependent loads append to rows already in the grid, so only
                                ' top-level calls clear it.
                                AccountingLinkMain.dgv_view_data.Rows.Clear()
                                ' count_datagrid(True) follows each Rows.Clear in this function,
                                ' so keep the two calls together when changing any branch.
                                AccountingLinkMain.count_datagrid(True)
                            End If
                            ' Contains("Invoices") also matches "Supplier Invoices" and
                            ' "Contractor Invoices", so in range and multiple modes they are
                            ' fetched by ID list. The single-search branch below treats them
                            ' differently.
                            If type.Contains("Invoices") Or type = "Jobs" Or type = "Inventory Journals" Or type = "Payments" Or forceRetrieve = True Then

                                ' Example: a Jobs range "7-9" adds a parameter named by the
                                ' translated command plus "IDs", with value "7|8|9" and type
                                ' "Array", and the command becomes the base name plus
                                ' "RetrieveList".
                                extra = New ExtraList
                                ' The ID-list key is the translated command name plus "IDs".
                                ' searcher, or the joined range, is sent as a "|"-separated array
                                ' value.
                                extra.key = AccountingLinkMain.v11TranslateCommands(type) & "IDs"
                                extra.value = retrieve
                                extra.type = "Array"
                                command = command & "RetrieveList"
                                outList.Add(extra)
                            Else
                                ' Other types send the joined IDs under the plain key "Search". A
                                ' Clients range "1-3" sends Search = "1|2|3" as a String, and the
                                ' command gains the suffix "Search".
                                extra = New ExtraList
                                extra.key = "Search"
                                extra.value = retrieve
                                extra.type = "String"
                                outList.Add(extra)
                                command = command & "Search"
                            End If
                        End If
                    End If
                ElseIf isMultiple Then
                    ' Multiple mode sends searcher unchanged, with no splitting or number check,
                    ' so any joining of several IDs into one value happens before the call.
                    If dependants = False Then
                        AccountingLinkMain.dgv_view_data.Rows.Clear()
                        AccountingLinkMain.count_datagrid(True)
                    End If
                    ' This uses the same type test as the range branch. The two branches differ
                    ' only in whether the value is searcher as given or the expanded range.
                    If type.Contains("Invoices") Or type = "Jobs" Or type = "Inventory Journals" Or type = "Payments" Or forceRetrieve = True Then
                        extra = New ExtraList
                        extra.key = AccountingLinkMain.v11TranslateCommands(type) & "IDs"
                        extra.value = searcher
                        extra.type = "Array"
                        command = command & "RetrieveList"
                        outList.Add(extra)
                    Else
                        extra = New ExtraList
                        extra.key = "Search"
                        extra.value = searcher
                        extra.type = "String"
                        outList.Add(extra)
                        command = command & "Search"
                    End If
                ElseIf search = True Then
                    If dependants = False Then
                        AccountingLinkMain.dgv_view_data.Rows.Clear()
                        AccountingLinkMain.count_datagrid(True)
                    End If
                    ' Only the exact type "Invoices" is retrieved by ID here. Supplier and
                    ' contractor invoices go to SearchInvoice by invoice number further down.
                    If type = "Invoices" Or type = "Inventory Journals" Or type = "Payments" Or forceRetrieve = True Then
                        ' Exact "Invoices", "Inventory Journals" and "Payments", or any type with
                        ' forceRetrieve, are fetched one at a time under a singular "ID" key sent
                        ' as a String. The nested invoice loads started from the Payments branch
                        ' come through here.
                        extra = New ExtraList
                        extra.key = AccountingLinkMain.v11TranslateCommands(type) & "ID"
                        extra.value = searcher
                        extra.type = "String"
                        command = command & "Retrieve"
                        outList.Add(extra)
                    ElseIf type = "Jobs" Then
                        ' Jobs are retrieved by number, sent as an Integer, under the translated
                        ' name plus "No".
                        extra = New ExtraList
                        extra.key = AccountingLinkMain.v11TranslateCommands(type) & "No"
                        extra.value = searcher
                        ' extra.value still holds searcher's text. The "Integer" label travels
                        ' with it, and no conversion happens in this function.
                        extra.type = "Integer"
                        command = command & "Retrieve"
                        outList.Add(extra)
                    ElseIf type = "Contractor Invoices" Or type = "Supplier Invoices" Or type = "Supplier Credits" Then
                        ' "Supplier Credits" joins supplier and contractor invoices here. Each is
                        ' searched by InvoiceNo under the suffix "SearchInvoice", and the
                        ' supplier/contractor split is left to the Type filter applied to the
                        ' results.
                        extra = New ExtraList
                        extra.key = "InvoiceNo"
                        extra.value = searcher
                        extra.type = "String"
                        command = command & "SearchInvoice"
                        outList.Add(extra)
                    Else
                        ' Every remaining type, such as Clients, Suppliers, Contractors or
                        ' Employees, uses a free-text Search parameter.
                        extra = New ExtraList
                        extra.key = "Search"
                        ' Wildcards are added only while the search options group is visible. For
                        ' "smith", Contains sends "%smith%", Ends with sends "%smith" and Starts
                        ' with sends "smith%". With the group hidden the text is sent unchanged.
                        If Search_Data.gb_searchOptions.Visible = True Then
                            ' The radio buttons are tested in the order Contains, Ends with,
                            ' Starts with. If the group is visible but none is checked, the text
                            ' goes out without wildcards.
                            If Search_Data.rb_contains.Checked Then
                                extra.value = "%" & searcher & "%"
                            ElseIf Search_Data.rb_endWith.Checked Then
                                extra.value = "%" & searcher
                            ElseIf Search_Data.rb_startsWith.Checked Then
                                extra.value = searcher & "%"
                            Else
                                extra.value = searcher
                            End If
                        Else
                            extra.value = searcher
                        End If
                        extra.type = "String"
                        outList.Add(extra)
                        command = command & "Search"
                    End If
                ElseIf datesearch = True Then
                    ' Unlike the other branches, a date search clears the grid even when
                    ' dependants is True.
                    AccountingLinkMain.dgv_view_data.Rows.Clear()
                    AccountingLinkMain.count_datagrid(True)
                    ' fromdate and todate are sent as the caller passed them, under the keys
                    ' StartDate and EndDate, with no parsing or format check here.
                    extra = New ExtraList
                    extra.key = "StartDate"
                    extra.value = fromdate
                    extra.type = "String"
                    outList.Add(extra)
                    extra = New ExtraList
                    extra.key = "EndDate"
                    extra.value = todate
                    extra.type = "String"
                    outList.Add(extra)
                    command = command & "Search"
                Else
                    ' The mode flags are tested in a fixed order: isRange, isMultiple, search,
                    ' then datesearch. The first one set wins. With none set, the request is a
                    ' plain export under the suffix "RetrieveExport".
                    command = command & "RetrieveExport"
                End If
                ' Every Jobs request also carries StartDate from dp_jobs, added after the branch
                ' parameters. A date search on Jobs therefore sends two StartDate entries.
                If type = "Jobs" Then
                    extra = New ExtraList
                    extra.key = "StartDate"
                    ' ToShortDateString follows the current culture, so this StartDate text
                    ' depends on the machine's regional settings, while fromdate and todate are
                    ' sent as given.
                    extra.value = AccountingLinkMain.dp_jobs.Value.ToShortDateString
                    extra.type = "String"
                    outList.Add(extra)
                End If

                ' Only one request is made, so this ends as the record count of that response or
                ' 0.
                Dim pageNumber As Integer = 0

                Dim response As String = ""
                ' One request method serves both paths. Here the stream argument is Nothing, the
                ' fourth and fifth arguments are command and outList, and the sixth is False. The
                ' XML path below passes its stream, an empty command, Nothing for the list and
                ' True.
                response = getsimPROResponse(Nothing, False, "", command, outList, False, False, False)
                ' An empty response skips parsing; the grid is still sorted and refreshed below,
                ' and 0 is returned.
                If Not response = "" Then
                    ' A response that is not a JSON object, or that has no "result" member, throws
                    ' here or at Children and lands in the general Catch.
                    Dim jsonObject As JObject = JObject.Parse(response)
                    ' jsonResults holds the children of "result": the records when it is a list,
                    ' or the properties of the single record when it is an object. Only the list
                    ' path loops over it; the single-object path reparses "result" as a whole.
                    Dim jsonResults As JEnumerable(Of JToken)
                    jsonResults = jsonObject("result").Children()
                    ' The type branches below share one pattern. Each builds a typed list and runs
                    ' parseError, then either returns the list or raw text, or updates the
                    ' counters and passes the list to a Search_Data processing method. A type
                    ' matched by no branch skips all of this and returns 0.
                    If type = "Clients" Then
                        Dim results As IList(Of AccRecResult)
                        results = New List(Of AccRecResult)
                        ' NullValueHandling.Ignore makes JSON nulls skip assignment, so those
                        ' fields keep the defaults of the result class instead of being set to
                        ' Nothing. This branch makes a new settings object for every record; the
                        ' other branches set the same option on one reused instance.
                        Dim serializer As Newtonsoft.Json.JsonSerializerSettings = New Newtonsoft.Json.JsonSerializerSettings
                        Try
                            ' The service returns "result" either as a list of records or as one
                            ' record object. On a list, First is the first record and First.First
                            ' is one of its properties, so HasValues is True. On a single object,
                            ' First.First is the value of its first property, which has no
                            ' children unless that value is itself a non-empty object or array. An
                            ' empty list makes First Nothing, which throws. The Catch then tries
                            ' the whole result as one record, that attempt also fails and is
                            ' swallowed, and the empty-result path below runs.
                            If jsonObject("result").First.First.HasValues = True Then
                                ' Without an As clause, result takes the element type of
                                ' jsonResults, which is JToken.
                                For Each result In jsonResults
                                    serializer = New Newtonsoft.Json.JsonSerializerSettings
                                    serializer.NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore
                                    Dim deserializedObject As AccRecResult
                                    ' Each record is turned back into text and parsed again by
                                    ' DeserializeObject. JToken.ToString gives indented JSON, and
                                    ' that same indented text is what goes into json.
                                    deserializedObject = JsonConvert.DeserializeObject(Of AccRecResult)(result.ToString, serializer)
                                    ' Keeps the raw JSON of each record alongside the deserialized
                                    ' fields.
                                    deserializedObject.json = result.ToString
                                    results.Add(deserializedObject)
                                Next
                            Else
                                serializer.NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore
                                Dim deserializedObject As AccRecResult
                                deserializedObject = JsonConvert.DeserializeObject(Of AccRecResult)(jsonObject("result").ToString, serializer)
                                deserializedObject.json = jsonObject("result").ToString
                                results.Add(deserializedObject)
                            End If
                        Catch ex As Exception
                            ' Fallback used whenever the loop or the single-record parse throws:
                            ' the whole "result" is parsed as one record. Records added before the
                            ' throw stay in the list, so a mid-loop failure can leave both the
                            ' earlier records and this one.
                            Try

                                serializer.NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore
                                Dim deserializedObject As AccRecResult
                                deserializedObject = JsonConvert.DeserializeObject(Of AccRecResult)(jsonObject("result").ToString, serializer)
                                deserializedObject.json = jsonObject("result").ToString
                                results.Add(deserializedObject)
                            Catch ex2 As Exception

                            End Try
                        End Try

                        ' parseError receives the raw response text for every parsed response,
                        ' including one that produced no records. It runs before any of the
                        ' returns below.
                        Dim ret As Boolean = Me.parseError(response, False)
                        ' returnObject and multisearch both return before the counters, grid and
                        ' final UI steps run. multisearch returns the raw response only when
                        ' records were found; otherwise the warning path runs.
                        If returnObject Then
                            ' The list can be empty here, because this return comes before the
                            ' count test. A caller asking for objects gets an empty list when
                            ' nothing matched, and no warning is logged.
                            Return results
                        Else
                            If results.Count > 0 Then
                                If multisearch Then
                                    ' The raw text goes back instead of the parsed list, so the
                                    ' counters, the progress bar and the grid are left to the
                                    ' caller.
                                    Return response
                                Else
                                    ' datatotalcount accumulates across calls, and the progress
                                    ' bar maximum follows it.
                                    Search_Data.datatotalcount += results.Count
                                    ' Example: a first call finding 10 clients and a second
                                    ' finding 5 make datatotalcount 15 and the progress bar
                                    ' maximum 15, unless the total is reset elsewhere between
                                    ' them.
                                    AccountingLinkMain.ProgressBar1.Maximum = Search_Data.datatotalcount
                                    If AccountingLinkMain.debug = True Then
                                        write_debug("    Number of " & type & " downloaded from talreVo " & results.Count)
                                    End If
                                    ' The xml_*_count fields are set from JSON results as well.
                                    AccountingLinkMain.xml_client_count = results.Count
                                    ' The processing call gets the parsed list after the counters
                                    ' are set. Any rows it adds land in a grid already cleared at
                                    ' the top of this call, unless dependants was True.
                                    Search_Data.process_client_v11(results)

                                    ' pageNumber starts at 0 and becomes the record count here. It
                                    ' is the Integer returned at the end of the JSON path.
                                    pageNumber = pageNumber + results.Count
                                End If
                            Else
                                ' Empty result: the message depends on the search mode and is sent
                                ' to the service as a warning. The stored XML for the type is
                                ' cleared.
                                If search = True Then
                                    ' Example: a search for "smith" on Clients logs "No Clients
                                    ' found matching 'smith'.", and a plain export with nothing
                                    ' new logs "No New Clients found.".
                                    AccountingLinkMain.txttoadd = "No " & type & " found matching '" & searcher & "'."
                                ElseIf datesearch = True Then
                                    AccountingLinkMain.txttoadd = "No " & type & " found from " & fromdate & " to " & todate & "."
                                Else
                                    AccountingLinkMain.txttoadd = "No New " & type & " found."
                                End If
                                AccountingLinkMain.xml_client = ""
                                AccountingLinkMain.xml_client_count = 0
                                ' This is logged with type "Warning" and level 2, while the error
                                ' entries in this function use "Error" and 0.
                                Me.writeLogToTalreVo("", "Warning", AccountingLinkMain.txttoadd, 2, "")
                                pageNumber = pageNumber + 0
                            End If
                        End If
                    ElseIf type = "Suppliers" Or type = "Contractors" Then
                        Dim results As IList(Of AccPayResult)
                        results = New List(Of AccPayResult)
                        Dim serializer As Newtonsoft.Json.JsonSerializerSettings = New Newtonsoft.Json.JsonSerializerSettings
                        Try
                            ' This is the same list-or-object test as the Clients branch, with the
                            ' same fallback when it throws.
                            If jsonObject("result").First.First.HasValues = True Then
                                For Each result In jsonResults
                                    serializer.NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore
                                    Dim deserializedObject As AccPayResult
                                    deserializedObject = JsonConvert.DeserializeObject(Of AccPayResult)(result.ToString, serializer)
                                    deserializedObject.json = result.ToString
                                    ' Only list responses are filtered by Type; a single-record
                                    ' response is added unfiltered. A record with no Type is
                                    ' skipped.
                                    If type.Contains("Suppliers") Then
                                        ' Example: with type "Suppliers", records whose Type
                                        ' contains "Supplier" are kept and all others are dropped.
                                        ' String.Contains is case-sensitive, so a Type of
                                        ' "supplier" in lower case fails the test.
                                        If deserializedObject.Type IsNot Nothing AndAlso deserializedObject.Type.Contains("Supplier") Then
                                            results.Add(deserializedObject)
                                        End If
                                    Else
                                        If deserializedObject.Type IsNot Nothing AndAlso deserializedObject.Type.Contains("Contractor") Then
                                            results.Add(deserializedObject)
                                        End If
                                    End If
                                Next
                            Else
                                serializer.NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore
                                Dim deserializedObject As AccPayResult
                                deserializedObject = JsonConvert.DeserializeObject(Of AccPayResult)(jsonObject("result").ToString, serializer)
                                deserializedObject.json = jsonObject("result").ToString
                                results.Add(deserializedObject)
                            End If
                        Catch ex As Exception
                            Try
                                serializer.NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore
                                Dim deserializedObject As AccPayResult
                                deserializedObject = JsonConvert.DeserializeObject(Of AccPayResult)(jsonObject("result").ToString, serializer)
                                deserializedObject.json = jsonObject("result").ToString
                                results.Add(deserializedObject)
                            Catch ex2 As Exception

                            End Try
                        End Try

                        Dim ret As Boolean = Me.parseError(response, False)
                        If returnObject Then
                            Return results
                        Else
                            If results.Count > 0 Then
                                If multisearch Then
                                    Return response
                                Else
                                    Search_Data.datatotalcount += results.Count
                                    AccountingLinkMain.ProgressBar1.Maximum = Search_Data.datatotalcount
                                    If AccountingLinkMain.debug = True Then
                                        write_debug("    Number of " & type & " downloaded from talreVo " & results.Count)
                                    End If
                                    ' Only "Suppliers" and "Contractors" reach this branch, so the
                                    ' Else side sets the contractor count.
                                    If type = "Suppliers" Then
                                        AccountingLinkMain.xml_supplier_count = results.Count
                                    Else
                                        AccountingLinkMain.xml_contractor_count = results.Count
                                    End If
                                    ' One processing method handles both suppliers and
                                    ' contractors. On list responses it receives only the records
                                    ' that passed the Type filter.
                                    Search_Data.process_suppliers_v11(results)

                                    pageNumber = pageNumber + results.Count
                                End If
                            Else
                                If search = True Then
                                    AccountingLinkMain.txttoadd = "No " & type & " found matching '" & searcher & "'."
                                ElseIf datesearch = True Then
                                    AccountingLinkMain.txttoadd = "No " & type & " found from " & fromdate & " to " & todate & "."
                                Else
                                    AccountingLinkMain.txttoadd = "No New " & type & " found."
                                End If
                                If type = "Suppliers" Then
                                    AccountingLinkMain.xml_supplier = ""
                                    AccountingLinkMain.xml_supplier_count = 0
                                Else
                                    AccountingLinkMain.xml_contractor = ""
                                    AccountingLinkMain.xml_contractor_count = 0
                                End If
                                Me.writeLogToTalreVo("", "Warning", AccountingLinkMain.txttoadd, 2, "")
                                pageNumber = pageNumber + 0
                            End If
                        End If
                    ElseIf type = "Employees" Then
                        ' Employees are not filtered by Type; every record that deserializes is
                        ' kept.
                        Dim results As IList(Of EmployeeResult)
                        results = New List(Of EmployeeResult)


                        Dim serializer As Newtonsoft.Json.JsonSerializerSettings = New Newtonsoft.Json.JsonSerializerSettings
                        Try
                            If jsonObject("result").First.First.HasValues = True Then
                                For Each result In jsonResults
                                    serializer.NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore
                                    Dim deserializedObject As EmployeeResult
                                    deserializedObject = JsonConvert.DeserializeObject(Of EmployeeResult)(result.ToString, serializer)
                                    deserializedObject.json = result.ToString
                                    results.Add(deserializedObject)
                                Next
                            Else
                                serializer.NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore
                                Dim deserializedObject As EmployeeResult
                                deserializedObject = JsonConvert.DeserializeObject(Of EmployeeResult)(jsonObject("result").ToString, serializer)
                                deserializedObject.json = jsonObject("result").ToString
                                results.Add(deserializedObject)
                            End If
                        Catch ex As Exception
                            Try

                                serializer.NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore
                                Dim deserializedObject As EmployeeResult
                                deserializedObject = JsonConvert.DeserializeObject(Of EmployeeResult)(jsonObject("result").ToString, serializer)
                                deserializedObject.json = jsonObject("result").ToString
                                results.Add(deserializedObject)
                            Catch ex2 As Exception

                            End Try
                        End Try

                        Dim ret As Boolean = Me.parseError(response, False)
                        If returnObject Then
                            Return results
                        Else
                            If results.Count > 0 Then
                                If multisearch Then
                                    Return response
                                Else
                                    Search_Data.datatotalcount += results.Count
                                    AccountingLinkMain.ProgressBar1.Maximum = Search_Data.datatotalcount
                                    If AccountingLinkMain.debug = True Then
                                        write_debug("    Number of " & type & " downloaded from talreVo " & results.Count)
                                    End If
                                    AccountingLinkMain.xml_employee_count = results.Count
                                    Search_Data.process_employees_v11(results)

                                    pageNumber = pageNumber + results.Count
                                End If
                            Else
                                If search = True Then
                                    AccountingLinkMain.txttoadd = "No " & type & " found matching '" & searcher & "'."
                                ElseIf datesearch = True Then
                                    AccountingLinkMain.txttoadd = "No " & type & " found from " & fromdate & " to " & todate & "."
                                Else
                                    AccountingLinkMain.txttoadd = "No New " & type & " found."
                                End If
                                AccountingLinkMain.xml_employee = ""
                                AccountingLinkMain.xml_employee_count = 0
                                Me.writeLogToTalreVo("", "Warning", AccountingLinkMain.txttoadd, 2, "")
                                pageNumber = pageNumber + 0
                            End If
                        End If
                    ElseIf type = "Jobs" Then
                        ' Jobs follow the Employees pattern with no Type filter. Every Jobs
                        ' request also carried the extra StartDate from dp_jobs, added before the
                        ' request was sent.
                        Dim results As IList(Of JobResult)
                        results = New List(Of JobResult)

                        Dim serializer As Newtonsoft.Json.JsonSerializerSettings = New Newtonsoft.Json.JsonSerializerSettings
                        Try
                            If jsonObject("result").First.First.HasValues = True Then
                                For Each result In jsonResults
                                    serializer.NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore
                                    Dim deserializedObject As JobResult
                                    deserializedObject = JsonConvert.DeserializeObject(Of JobResult)(result.ToString, serializer)
                                    deserializedObject.json = result.ToString
                                    results.Add(deserializedObject)
                                Next
                            Else
                                serializer.NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore
                                Dim deserializedObject As JobResult
                                deserializedObject = JsonConvert.DeserializeObject(Of JobResult)(jsonObject("result").ToString, serializer)
                                deserializedObject.json = jsonObject("result").ToString
                                results.Add(deserializedObject)
                            End If
                        Catch ex As Exception
                            Try

                                serializer.NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore
                                Dim deserializedObject As JobResult
                                deserializedObject = JsonConvert.DeserializeObject(Of JobResult)(jsonObject("result").ToString, serializer)
                                deserializedObject.json = jsonObject("result").ToString
                                results.Add(deserializedObject)
                            Catch ex2 As Exception

                            End Try
                        End Try


                        Dim ret As Boolean = Me.parseError(response, False)
                        If returnObject Then
                            Return results
                        Else
                            If results.Count > 0 Then
                                If multisearch Then
                                    Return response
                                Else
                                    Search_Data.datatotalcount += results.Count
                                    AccountingLinkMain.ProgressBar1.Maximum = Search_Data.datatotalcount
                                    If AccountingLinkMain.debug = True Then
                                        write_debug("    Number of " & type & " downloaded from talreVo " & results.Count)
                                    End If
                                    AccountingLinkMain.xml_jobs_count = results.Count
                                    Search_Data.process_jobs_v11(results)
                                    pageNumber = pageNumber + results.Count
                                End If
                            Else
                                If search = True Then
                                    AccountingLinkMain.txttoadd = "No " & type & " found matching '" & searcher & "'."
                                ElseIf datesearch = True Then
                                    AccountingLinkMain.txttoadd = "No " & type & " found from " & fromdate & " to " & todate & "."
                                Else
                                    AccountingLinkMain.txttoadd = "No New " & type & " found."
                                End If
                                AccountingLinkMain.xml_jobs = ""
                                AccountingLinkMain.xml_jobs_count = 0
                                Me.writeLogToTalreVo("", "Warning", AccountingLinkMain.txttoadd, 2, "")
                                pageNumber = pageNumber + 0
                            End If
                        End If
                    ElseIf type = "Invoices" Then
                        ' Only the exact type "Invoices" lands here, including the nested
                        ' dependent loads started from the Payments branch.
                        Dim results As IList(Of InvoiceResult)
                        results = New List(Of InvoiceResult)


                        Dim serializer As Newtonsoft.Json.JsonSerializerSettings = New Newtonsoft.Json.JsonSerializerSettings
                        Try
                            If jsonObject("result").First.First.HasValues = True Then

                                For Each result In jsonResults

                                    serializer.NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore
                                    Dim deserializedObject As InvoiceResult
                                    deserializedObject = JsonConvert.DeserializeObject(Of InvoiceResult)(result.ToString, serializer)
                                    deserializedObject.json = result.ToString
                                    results.Add(deserializedObject)
                                Next
                            Else
                                serializer.NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore
                                Dim deserializedObject As InvoiceResult
                                deserializedObject = JsonConvert.DeserializeObject(Of InvoiceResult)(jsonObject("result").ToString, serializer)
                                deserializedObject.json = jsonObject("result").ToString
                                results.Add(deserializedObject)
                            End If
                        Catch ex As Exception
                            Try
                                serializer.NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore
                                Dim deserializedObject As InvoiceResult
                                deserializedObject = JsonConvert.DeserializeObject(Of InvoiceResult)(jsonObject("result").ToString, serializer)
                                deserializedObject.json = jsonObject("result").ToString
                                results.Add(deserializedObject)
                            Catch ex2 As Exception

                            End Try
                        End Try

                        Dim ret As Boolean = Me.parseError(response, False)
                        If returnObject Then
                            Return results
                        Else
                            If results.Count > 0 Then
                                If multisearch Then
                                    Return response
                                Else
                                    Search_Data.datatotalcount += results.Count
                                    AccountingLinkMain.ProgressBar1.Maximum = Search_Data.datatotalcount
                                    ' Example: 3 invoices appends a new line, the tab text and " -
                                    ' Successfully downloaded 3 Invoices". The Payments branch
                                    ' does the same; the other JSON branches leave txt_get_xml
                                    ' unchanged.
                                    txt_get_xml = txt_get_xml & vbNewLine & AccountingLinkMain.tab & " - Successfully downloaded " & results.Count & " " & type & vbNewLine
                                    AccountingLinkMain.xml_invoices_count = results.Count
                                    If AccountingLinkMain.debug = True Then
                                        write_debug("    Number of " & type & " downloaded from talreVo " & results.Count)
                                    End If
                                    Search_Data.process_client_invoices_v11(results)
                                    pageNumber = pageNumber + results.Count
                                End If
                            Else
                                If search = True Then
                                    AccountingLinkMain.txttoadd = "No " & type & " found matching '" & searcher & "'."
                                ElseIf datesearch = True Then
                                    AccountingLinkMain.txttoadd = "No " & type & " found from " & fromdate & " to " & todate & "."
                                Else
                                    AccountingLinkMain.txttoadd = "No New " & type & " found."
                                End If
                                AccountingLinkMain.xml_invoices = ""
                                AccountingLinkMain.xml_invoices_count = 0
                                Me.writeLogToTalreVo("", "Warning", AccountingLinkMain.txttoadd, 2, "")
                                pageNumber = pageNumber + 0
                            End If
                        End If
                    ElseIf type = "Payments" Then
                        Dim results As IList(Of PaymentResult)
                        results = New List(Of PaymentResult)


                        Dim serializer As Newtonsoft.Json.JsonSerializerSettings = New Newtonsoft.Json.JsonSerializerSettings
                        Try
                            If jsonObject("result").First.First.HasValues = True Then
                                For Each result In jsonResults
                                    serializer.NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore
                                    Dim deserializedObject As PaymentResult
                                    deserializedObject = JsonConvert.DeserializeObject(Of PaymentResult)(result.ToString, serializer)
                                    deserializedObject.json = result.ToString
                                    results.Add(deserializedObject)
                                Next
                            Else
                                serializer.NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore
                                Dim deserializedObject As PaymentResult
                                deserializedObject = JsonConvert.DeserializeObject(Of PaymentResult)(jsonObject("result").ToString, serializer)
                                deserializedObject.json = jsonObject("result").ToString
                                results.Add(deserializedObject)
                            End If
                        Catch ex As Exception
                            Try

                                serializer.NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore
                                Dim deserializedObject As PaymentResult
                                deserializedObject = JsonConvert.DeserializeObject(Of PaymentResult)(jsonObject("result").ToString, serializer)
                                deserializedObject.json = jsonObject("result").ToString
                                results.Add(deserializedObject)
                            Catch ex2 As Exception

                            End Try
                        End Try


                        Dim ret As Boolean = Me.parseError(response, False)
                        If returnObject Then
                            Return results
                        Else
                            If results.Count > 0 Then
                                If multisearch Then
                                    Return response
                                Else
                                    Search_Data.datatotalcount += results.Count
                                    AccountingLinkMain.ProgressBar1.Maximum = Search_Data.datatotalcount
                                    txt_get_xml = txt_get_xml & vbNewLine & AccountingLinkMain.tab & " - Successfully downloaded " & results.Count & " " & type & vbNewLine
                                    AccountingLinkMain.xml_payments_count = results.Count
                                    If AccountingLinkMain.debug = True Then
                                        write_debug("    Number of " & type & " downloaded from talreVo " & results.Count)
                                    End If
                                    Search_Data.process_payments_v11(results)
                                    pageNumber = pageNumber + results.Count
                                    ' Runs after process_payments_v11, so it reads postinvoiceIDs
                                    ' as that call leaves it. Each ID is fetched through a nested
                                    ' call to this function with dependants True, so the payment
                                    ' rows already in the grid stay.
                                    If AccountingLinkMain.postinvoiceIDs.Count > 0 And AccountingLinkMain.cb_load_dependents.Checked = True Then
                                        ' The nested call passes returnObject and multisearch as
                                        ' False, so it can return only an Integer count or False,
                                        ' and False converts to 0 in num.
                                        Dim num As Integer
                                        ' The nested calls use type "Invoices", whose branch in
                                        ' this function has no dependent loop, so nesting stops
                                        ' one level down.
                                        For Each invoice_id As String In AccountingLinkMain.postinvoiceIDs
                                            ' Positional arguments: searcher is the ID, search
                                            ' True, forceRetrieve True and dependants True. This
                                            ' takes the "Retrieve" by-ID branch, skips clearing
                                            ' the grid and skips the final sort and refresh.
                                            ' Adding or reordering optional parameters in the
                                            ' signature would silently change this call.
                                            num = get_xml_from_talreVo("Invoices", invoice_id, True, False, "", "", False, False, True, True, False, False)
                                            ' Adds one per requested invoice regardless of what
                                            ' the nested call returned. The nested call has
                                            ' already added its own results.Count to
                                            ' datatotalcount. Each nested "Invoices" call also
                                            ' resets invoice_lines_count at the top of this
                                            ' function.
                                            AccountingLinkMain.invoice_count += 1
                                            ' Example: two invoice IDs, each found as one record
                                            ' by its nested call, raise datatotalcount by 1 in
                                            ' each nested call and by 1 here, 4 in all.
                                            ' invoice_count rises by 2.
                                            Search_Data.datatotalcount += 1
                                            ' update_label(True, 0) runs once per invoice ID,
                                            ' after both counters have changed.
                                            Search_Data.update_label(True, 0)
                                        Next
                                    End If
                                End If
                            Else
                                If search = True Then
                                    AccountingLinkMain.txttoadd = "No " & type & " found matching '" & searcher & "'."
                                ElseIf datesearch = True Then
                                    AccountingLinkMain.txttoadd = "No " & type & " found from " & fromdate & " to " & todate & "."
                                Else
                                    AccountingLinkMain.txttoadd = "No New " & type & " found."
                                End If
                                AccountingLinkMain.xml_payments = ""
                                AccountingLinkMain.xml_payments_count = 0
                                Me.writeLogToTalreVo("", "Warning", AccountingLinkMain.txttoadd, 2, "")
                                pageNumber = pageNumber + 0
                            End If
                        End If
                    ElseIf type = "Supplier Invoices" Or type = "Contractor Invoices" Or type = "Supplier Credits" Then
                        ' "Supplier Credits" also reaches this branch and is treated as a supplier
                        ' type in every check below, because each check uses Contains or
                        ' StartsWith with "Supplier".
                        Dim results As IList(Of SupplierInvoiceResult)
                        results = New List(Of SupplierInvoiceResult)


                        Dim serializer As Newtonsoft.Json.JsonSerializerSettings = New Newtonsoft.Json.JsonSerializerSettings
                        Try
                            If jsonObject("result").First.First.HasValues = True Then
                                For Each result In jsonResults
                                    serializer.NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore
                                    Dim deserializedObject As SupplierInvoiceResult
                                    deserializedObject = JsonConvert.DeserializeObject(Of SupplierInvoiceResult)(result.ToString, serializer)
                                    deserializedObject.json = result.ToString
                                    ' A record whose Type is Nothing makes Contains throw. Control
                                    ' then moves to the fallback Catch, and the records added
                                    ' before it stay in the list.
                                    If type.Contains("Supplier") Then
                                        If deserializedObject.Type.Contains("Supplier") Then
                                            results.Add(deserializedObject)
                                        End If
                                    Else
                                        If deserializedObject.Type.Contains("Contractor") Then
                                            results.Add(deserializedObject)
                                        End If
                                    End If
                                Next
                            Else
                                serializer.NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore
                                Dim deserializedObject As SupplierInvoiceResult
                                deserializedObject = JsonConvert.DeserializeObject(Of SupplierInvoiceResult)(jsonObject("result").ToString, serializer)
                                deserializedObject.json = jsonObject("result").ToString
                                ' Unlike the Suppliers branch, single-record responses are
                                ' filtered here too. A lone record of the other kind leaves the
                                ' list empty, and the warning path runs.
                                If type.Contains("Supplier") Then
                                    If deserializedObject.Type.Contains("Supplier") Then
                                        results.Add(deserializedObject)
                                    End If
                                Else
                                    If deserializedObject.Type.Contains("Contractor") Then
                                        results.Add(deserializedObject)
                                    End If
                                End If
                            End If
                        Catch ex As Exception
                            ' The fallback applies the same filter, so a whole "result" that does
                            ' not match still adds nothing. A throw here is swallowed.
                            Try
                                serializer.NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore
                                Dim deserializedObject As SupplierInvoiceResult
                                deserializedObject = JsonConvert.DeserializeObject(Of SupplierInvoiceResult)(jsonObject("result").ToString, serializer)
                                deserializedObject.json = jsonObject("result").ToString
                                If type.Contains("Supplier") Then
                                    If deserializedObject.Type.Contains("Supplier") Then
                                        results.Add(deserializedObject)
                                    End If
                                Else
                                    If deserializedObject.Type.Contains("Contractor") Then
                                        results.Add(deserializedObject)
                                    End If
                                End If
                            Catch ex2 As Exception
                            End Try
                        End Try


                        Dim ret As Boolean = Me.parseError(response, False)
                        If returnObject Then
                            Return results
                        Else
                            If results.Count > 0 Then
                                If multisearch Then
                                    Return response
                                Else
                                    Search_Data.datatotalcount += results.Count
                                    AccountingLinkMain.ProgressBar1.Maximum = Search_Data.datatotalcount
                                    If AccountingLinkMain.debug = True Then
                                        write_debug("    Number of " & type & " downloaded from talreVo " & results.Count)
                                    End If
                                    ' StartsWith("Supplier") sends both "Supplier Invoices" and
                                    ' "Supplier Credits" to xml_supinv_count; only "Contractor
                                    ' Invoices" uses xml_coninv_count.
                                    If type.StartsWith("Supplier") Then
                                        AccountingLinkMain.xml_supinv_count = results.Count
                                    Else
                                        AccountingLinkMain.xml_coninv_count = results.Count
                                    End If
                                    Search_Data.process_supplier_invoices_v11(results)
                                    pageNumber = pageNumber + results.Count
                                End If
                            Else
                                If search = True Then
                                    AccountingLinkMain.txttoadd = "No " & type & " found matching '" & searcher & "'."
                                ElseIf datesearch = True Then
                                    AccountingLinkMain.txttoadd = "No " & type & " found from " & fromdate & " to " & todate & "."
                                Else
                                    AccountingLinkMain.txttoadd = "No New " & type & " found."
                                End If
                                ' By the same test, an empty result for "Supplier Credits" clears
                                ' xml_supinv and its count.
                                If type.StartsWith("Supplier") Then
                                    AccountingLinkMain.xml_supinv = ""
                                    AccountingLinkMain.xml_supinv_count = 0
                                Else
                                    AccountingLinkMain.xml_coninv = ""
                                    AccountingLinkMain.xml_coninv_count = 0
                                End If
                                Me.writeLogToTalreVo("", "Warning", AccountingLinkMain.txttoadd, 2, "")
                                pageNumber = pageNumber + 0
                            End If

                        End If
                    ElseIf type = "Inventory Journals" Then
                        ' Inventory journals are not filtered by Type, like Employees and Jobs.
                        Dim results As IList(Of InventoryJournalResult)
                        results = New List(Of InventoryJournalResult)


                        Dim serializer As Newtonsoft.Json.JsonSerializerSettings = New Newtonsoft.Json.JsonSerializerSettings
                        Try
                            If jsonObject("result").First.First.HasValues = True Then

                                For Each result In jsonResults
                                    serializer.NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore
                                    Dim deserializedObject As InventoryJournalResult
                                    deserializedObject = JsonConvert.DeserializeObject(Of InventoryJournalResult)(result.ToString, serializer)
                                    deserializedObject.json = result.ToString
                                    results.Add(deserializedObject)
                                Next
                            Else
                                serializer.NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore
                                Dim deserializedObject As InventoryJournalResult
                                deserializedObject = JsonConvert.DeserializeObject(Of InventoryJournalResult)(jsonObject("result").ToString, serializer)
                                deserializedObject.json = jsonObject("result").ToString
                                results.Add(deserializedObject)
                            End If
                        Catch ex As Exception
                            Try
                                serializer.NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore
                                Dim deserializedObject As InventoryJournalResult
                                deserializedObject = JsonConvert.DeserializeObject(Of InventoryJournalResult)(jsonObject("result").ToString, serializer)
                                deserializedObject.json = jsonObject("result").ToString
                                results.Add(deserializedObject)
                            Catch ex2 As Exception

                            End Try
                        End Try

                        Dim ret As Boolean = Me.parseError(response, False)
                        If returnObject Then
                            Return results
                        Else
                            If results.Count > 0 Then
                                If multisearch Then
                                    Return response
                                Else
                                    Search_Data.datatotalcount += results.Count
                                    AccountingLinkMain.ProgressBar1.Maximum = Search_Data.datatotalcount
                                    If AccountingLinkMain.debug = True Then
                                        write_debug("    Number of " & type & " downloaded from talreVo " & results.Count)
                                    End If
                                    AccountingLinkMain.xml_journal_count = results.Count
                                    Search_Data.process_inventory_journals_v11(results)
                                    pageNumber = pageNumber + results.Count
                                End If
                            Else
                                If search = True Then
                                    AccountingLinkMain.txttoadd = "No " & type & " found matching '" & searcher & "'."
                                ElseIf datesearch = True Then
                                    AccountingLinkMain.txttoadd = "No " & type & " found from " & fromdate & " to " & todate & "."
                                Else
                                    AccountingLinkMain.txttoadd = "No New " & type & " found."
                                End If
                                AccountingLinkMain.xml_journal = ""
                                AccountingLinkMain.xml_journal_count = 0
                                Me.writeLogToTalreVo("", "Warning", AccountingLinkMain.txttoadd, 2, "")
                                pageNumber = pageNumber + 0
                            End If
                        End If
                    End If
                End If

                ' Only the top-level call finishes the UI. Nested dependent calls leave sorting
                ' and refresh to it.
                If dependants = False Then
                    If search Or datesearch Or multisearch Then
                        ' Runs only for search, date and multi-search modes; range and multiple-ID
                        ' loads leave the search form as it is.
                        Search_Data.Hide()
                        ' clear_all runs after Hide, so the search form is reset while it is not
                        ' shown.
                        Search_Data.clear_all()
                        ' This selects the tab at index 1, then shows and repaints the history tab
                        ' before the grid is sorted.
                        AccountingLinkMain.DataTab.SelectedIndex = 1
                        AccountingLinkMain.tabHistory.Show()
                        AccountingLinkMain.tabHistory.Refresh()
                        Application.DoEvents()
                    End If

                    ' Sorts by the sixteenth column. A grid with fewer columns throws
                    ' ArgumentOutOfRangeException to the general Catch, and the call returns
                    ' False.
                    AccountingLinkMain.dgv_view_data.Sort(AccountingLinkMain.dgv_view_data.Columns(15), System.ComponentModel.ListSortDirection.Ascending)
                    ' Sorting runs in every top-level call, including a plain export, after any
                    ' rows added by the processing methods and by nested invoice loads.
                    AccountingLinkMain.dgv_view_data.Columns(15).HeaderCell.SortGlyphDirection = SortOrder.Ascending

                    ' Update and then Refresh make the main form repaint at once instead of
                    ' waiting for the next pass of the message loop.
                    AccountingLinkMain.Update()
                    AccountingLinkMain.Refresh()
                End If

                ' Example: finding 12 clients returns 12. No records, an empty response or an
                ' unmatched type returns 0.
                Return pageNumber
            Else


                ' The request body is built in memory, and the stream is handed directly to the
                ' request call below.
                Dim objMem As MemoryStream
                objMem = New System.IO.MemoryStream()
                ' XmlWriter.Create with default settings writes an XML declaration. The document
                ' is <Details><Login>…</Login><request element>…</request element></Details>.
                Dim objXMmlWriter As XmlWriter = XmlWriter.Create(objMem)
                objXMmlWriter.WriteStartElement("Details")
                objXMmlWriter.WriteStartElement("Login")
                ' XmlWriter escapes characters such as "&" and "<" in element text, so credentials
                ' containing them still produce well-formed XML.
                objXMmlWriter.WriteElementString("User", AccountingLinkMain.txt_talrevo_username.Text)
                objXMmlWriter.WriteElementString("Pass", AccountingLinkMain.txt_talrevo_password.Text)
                ' Where CompanyID goes depends on set_for. "L" and "S" put the server text inside
                ' Login; "E" puts company_ID inside the request element.
                If AccountingLinkMain.set_for = "L" Or AccountingLinkMain.set_for = "S" Then
                    ' With set_for "L" or "S", the server box text is sent as CompanyID. Any
                    ' set_for other than these and "E" sends no CompanyID at all.
                    objXMmlWriter.WriteElementString("CompanyID", AccountingLinkMain.txt_talrevo_server.Text)
                End If
                objXMmlWriter.WriteEndElement()
                ' The request element name is looked up in xmlRequests by type. The element is
                ' closed by the second WriteEndElement below, and the third closes Details.
                objXMmlWriter.WriteStartElement(AccountingLinkMain.xmlRequests(type))
                ' Without a date search, Search carries searcher, which defaults to "export".
                If datesearch = True Then
                    objXMmlWriter.WriteElementString("StartDate", fromdate)
                    objXMmlWriter.WriteElementString("EndDate", todate)
                Else
                    objXMmlWriter.WriteElementString("Search", searcher)
                End If

                If AccountingLinkMain.set_for = "E" Then
                    ' With set_for "E", CompanyID is written after Search or the dates, as the
                    ' last child of the request element.
                    objXMmlWriter.WriteElementString("CompanyID", AccountingLinkMain.company_ID)
                End If
                objXMmlWriter.WriteEndElement()
                objXMmlWriter.WriteEndElement()
                ' Close flushes the writer so the bytes are in objMem before it is sent. With
                ' default settings it leaves the MemoryStream open.
                objXMmlWriter.Close()
                Dim xml_records As String
                ' The whole response comes back as one string. The steps below treat it first as
                ' text lines and then as an XmlDocument.
                xml_records = getsimPROResponse(objMem, False, "", "", Nothing, True, False, False)
                ' Saved before trimming and tag removal, so the stored copy is the response as
                ' received.
                save_xml_file(type, xml_records)

                ' Drops everything before the first "<". A response with no "<" makes IndexOf
                ' return -1, and Substring then throws to the general Catch.
                xml_records = xml_records.Substring(xml_records.IndexOf("<"))

                Dim stringread() As String
                ' vbNewLine is CR LF, so a response with bare LF line endings stays one element.
                ' stringread(2) then throws IndexOutOfRangeException, which the general Catch
                ' logs.
                stringread = Split(xml_records, vbNewLine)
                ' Maps the type to the plural element name, e.g. "Supplier Invoices" gives
                ' "SupplierInvoices". Invoices and Payments use the "Client" prefix instead.
                Dim s As String = type.Replace(" ", "")
                ' Example: "Payments" gives "ClientPayments", "Inventory Journals" gives
                ' "InventoryJournals", and "Clients" stays "Clients".
                If type = "Invoices" Then s = "ClientInvoices"
                If type = "Payments" Then s = "ClientPayments"
                ' A closing tag for the plural element on the third line means the list came back
                ' empty. stringread must hold at least four lines for this test and the ones
                ' below; fewer throws IndexOutOfRangeException, which the general Catch logs.
                If InStr(stringread(2), "</" & s & ">") Then
                    ' reading began from line 3 - line 1 contains encoding & 2 contains 2 lines of XML for talrevo version
                    If search = True Then
                        ' Example: a search for "smith" on Jobs appends " - No Jobs found matching
                        ' 'smith'." and a line break.
                        txt_get_xml = txt_get_xml & " - No " & type & " found matching '" & searcher & "'." & vbNewLine
                    ElseIf datesearch = True Then
                        txt_get_xml = txt_get_xml & " - No " & type & " found matching from " & fromdate & " to " & todate & "." & vbNewLine
                    Else
                        txt_get_xml = txt_get_xml & " - No new " & type & " found." & vbNewLine
                    End If
                    ' "Supplier Credits" has no Case here, so no field is cleared for it, but it
                    ' still reaches Return False after End Try.
                    Select Case type
                        Case "Clients"
                            AccountingLinkMain.xml_client = ""
                            ' Exit Try skips straight to "Return False" after End Try, so an empty
                            ' XML result returns False, not 0. The "No ... found" text added to
                            ' txt_get_xml is not logged in this branch.
                            Exit Try
                        Case "Suppliers"
                            AccountingLinkMain.xml_supplier = ""
                            Exit Try
                        Case "Employees"
                            AccountingLinkMain.xml_employee = ""
                            Exit Try
                        Case "Contractors"
                            AccountingLinkMain.xml_contractor = ""
                            Exit Try
                        Case "Jobs"
                            AccountingLinkMain.xml_jobs = ""
                            Exit Try
                        Case "Invoices"
                            AccountingLinkMain.xml_invoices = ""
                            Exit Try
                        Case "Payments"
                            AccountingLinkMain.xml_payments = ""
                            Exit Try
                        Case "Supplier Invoices"
                            AccountingLinkMain.xml_supinv = ""
                            Exit Try
                        Case "Contractor Invoices"
                            AccountingLinkMain.xml_coninv = ""
                            Exit Try
                        Case "Inventory Journals"
                            AccountingLinkMain.xml_journal = ""
                            Exit Try
                    End Select
                ElseIf InStr(stringread(3), "<ErrorType>InvalidRequest</ErrorType>") Then
                    txt_get_xml = txt_get_xml & "There was a problem with the request." & vbNewLine
                    AccountingLinkMain.txttoadd = txt_get_xml
                    ' The logged text holds the "Loading ..." line and the problem message
                    ' together.
                    Me.writeLogToTalreVo("", "Error", AccountingLinkMain.txttoadd, 0, "")
                ElseIf InStr(stringread(3), "<ErrorType>InvalidAccount</ErrorType>") Then
                    txt_get_xml = txt_get_xml & "The talreVo username and/or password are incorrect" & vbNewLine
                    AccountingLinkMain.txttoadd = txt_get_xml
                    Me.writeLogToTalreVo("", "Error", AccountingLinkMain.txttoadd, 0, "")
                Else
                    ' returns entire XML for multiple search
                    If multisearch Then Return xml_records

                    ' "Supplier Credits" has no Case here, so its response is not stored in any
                    ' field, though it is still parsed and counted below.
                    Select Case type
                        Case "Clients"
                            AccountingLinkMain.xml_client = xml_records
                        Case "Suppliers"
                            AccountingLinkMain.xml_supplier = xml_records
                        Case "Employees"
                            AccountingLinkMain.xml_employee = xml_records
                        Case "Jobs"
                            AccountingLinkMain.xml_jobs = xml_records
                        Case "Contractors"
                            AccountingLinkMain.xml_contractor = xml_records
                        Case "Invoices"
                            AccountingLinkMain.xml_invoices = xml_records
                        Case "Payments"
                            AccountingLinkMain.xml_payments = xml_records
                        Case "Supplier Invoices"
                            AccountingLinkMain.xml_supinv = xml_records
                        Case "Contractor Invoices"
                            AccountingLinkMain.xml_coninv = xml_records
                        Case "Inventory Journals"
                            AccountingLinkMain.xml_journal = xml_records
                    End Select

                    ' Each stored xml_* field keeps the response before tag removal and escaping.
                    xml_records = remove_tags(xml_records, True)
                    ' Escapes only an ampersand with a space on each side, e.g. "A & B" becomes "A
                    ' &amp; B". "A&B" is left as is, and LoadXml then throws the "parsing
                    ' EntityName" XmlException handled in the last Catch.
                    xml_records = Replace(xml_records, " & ", " &amp; ")
                    Dim xmlDoc As XmlDocument
                    xmlDoc = New XmlDocument()
                    ' LoadXml needs well-formed text with one root element. Any other parse
                    ' failure, such as an unclosed tag, also goes to the general Catch, but only
                    ' the EntityName wording gets the extra line dump.
                    xmlDoc.LoadXml(xml_records)
                    ' Element name per record is the plural tag minus its last letter. "Clients"
                    ' gives "Client", "ClientPayments" gives "ClientPayment", "ClientInvoices"
                    ' gives "ClientInvoice", which is then renamed "Invoice". "InventoryJournals"
                    ' is renamed to the tag "InventoryJounal", and that spelling must match the
                    ' response.
                    Dim type2 As String = s.Substring(0, s.Length - 1)
                    If type2 = "ClientInvoice" Then type2 = "Invoice"
                    If type2 = "InventoryJournal" Then type2 = "InventoryJounal"
                    ' GetElementsByTagName matches at any depth, so every element with that name
                    ' is counted, nested ones included.
                    Dim nodes As XmlNodeList = xmlDoc.GetElementsByTagName(type2)
                    ' InStr returns 0 when the text is absent. Any occurrence of "not found", even
                    ' inside a record's field text, sends the call to the zero-count branch.
                    If InStr(xml_records, "not found") = 0 Then
                        ' Within this function the XML path only stores the text and counts
                        ' records. It does not fill the grid, set the progress bar maximum or call
                        ' the process_* methods.
                        Search_Data.datatotalcount += nodes.Count
                        txt_get_xml = txt_get_xml & vbNewLine & AccountingLinkMain.tab & " - Successfully downloaded " & nodes.Count & " " & type & vbNewLine
                        Select Case type
                            Case "Clients"
                                AccountingLinkMain.xml_client_count = nodes.Count
                                If AccountingLinkMain.debug = True Then write_debug("    Number of Clients downloaded from talreVo " & nodes.Count)
                            Case "Suppliers"
                                AccountingLinkMain.xml_supplier_count = nodes.Count
                                If AccountingLinkMain.debug = True Then write_debug("    Number of Suppliers downloaded from talreVo " & nodes.Count)
                            Case "Employees"
                                AccountingLinkMain.xml_employee_count = nodes.Count
                                If AccountingLinkMain.debug = True Then write_debug("    Number of Employees downloaded from talreVo " & nodes.Count)
                            Case "Jobs"
                                AccountingLinkMain.xml_jobs_count = nodes.Count
                                If AccountingLinkMain.debug = True Then write_debug("    Number of Jobs downloaded from talreVo " & nodes.Count)
                            Case "Contractors"
                                AccountingLinkMain.xml_contractor_count = nodes.Count
                                If AccountingLinkMain.debug = True Then write_debug("    Number of Contractors downloaded from talreVo " & nodes.Count)
                            Case "Invoices"
                                AccountingLinkMain.xml_invoices_count = nodes.Count
                                If AccountingLinkMain.debug = True Then write_debug("    Number of Invoices downloaded from talreVo " & nodes.Count)
                            Case "Payments"
                                AccountingLinkMain.xml_payments_count = nodes.Count
                                If AccountingLinkMain.debug = True Then write_debug("    Number of Paymentslients downloaded from talreVo " & nodes.Count)
                            Case "Supplier Invoices"
                                AccountingLinkMain.xml_supinv_count = nodes.Count
                                If AccountingLinkMain.debug = True Then write_debug("    Number of Supplier Invoices downloaded from talreVo " & nodes.Count)
                            Case "Contractor Invoices"
                                AccountingLinkMain.xml_coninv_count = nodes.Count
                                If AccountingLinkMain.debug = True Then write_debug("    Number of Contractor Invoices downloaded from talreVo " & nodes.Count)
                            Case "Inventory Journals"
                                AccountingLinkMain.xml_journal_count = nodes.Count
                                If AccountingLinkMain.debug = True Then write_debug("    Number of Inventory Journals downloaded from talreVo " & nodes.Count)
                        End Select
                        Return nodes.Count
                    Else
                        ' The counts are set to 0, but the text stored in the xml_* field above is
                        ' kept.
                        Select Case type
                            Case "Clients"
                                If AccountingLinkMain.debug = True Then write_debug("    No Clients Found")
                                AccountingLinkMain.xml_client_count = 0
                            Case "Suppliers"
                                If AccountingLinkMain.debug = True Then write_debug("    No Suppliers Found")
                                AccountingLinkMain.xml_supplier_count = 0
                            Case "Employees"
                                If AccountingLinkMain.debug = True Then write_debug("    No Employees Found")
                                AccountingLinkMain.xml_employee_count = 0
                            Case "Jobs"
                                If AccountingLinkMain.debug = True Then write_debug("    No Jobs Found")
                                AccountingLinkMain.xml_jobs_count = 0
                            Case "Contractors"
                                If AccountingLinkMain.debug = True Then write_debug("    No Contractors Found")
                                AccountingLinkMain.xml_contractor_count = 0
                            Case "Invoices"
                                If AccountingLinkMain.debug = True Then write_debug("    No Invoices Found")
                                AccountingLinkMain.xml_invoices_count = 0
                            Case "Payments"
                                If AccountingLinkMain.debug = True Then write_debug("    No Payments Found")
                                AccountingLinkMain.xml_payments_count = 0
                            Case "Supplier Invoices"
                                If AccountingLinkMain.debug = True Then write_debug("    No Supplier Invoices Found")
                                AccountingLinkMain.xml_supinv_count = 0
                            Case "Contractor Invoices"
                                If AccountingLinkMain.debug = True Then write_debug("    No Contractor Invoices Found")
                                AccountingLinkMain.xml_coninv_count = 0
                            Case "Inventory Journals"
                                If AccountingLinkMain.debug = True Then write_debug("    No Inventory Journals Found")
                                AccountingLinkMain.xml_journal_count = 0
                        End Select

                        ' 0 is returned even when matching elements exist, because the "not found"
                        ' test is checked before the node count is used.
                        Return 0

                    End If
                End If
            End If

        Catch wex As System.Net.WebException
            ' Network failures from the request end here. The message is logged as an error, and
            ' the function then returns False.
            Dim st As New StackTrace(wex, True)

            AccountingLinkMain.txttoadd = "Error Getting XML from talreVo: " & wex.Message

            Me.writeLogToTalreVo("", "Error", AccountingLinkMain.txttoadd, 0, "")

        Catch wex As System.UriFormatException
            ' An address that cannot be parsed as a URI ends here and is logged with the same
            ' prefix as network errors.
            Dim st As New StackTrace(wex, True)

            AccountingLinkMain.txttoadd = "Error Getting XML from talreVo: " & wex.Message

            Me.writeLogToTalreVo("", "Error", AccountingLinkMain.txttoadd, 0, "")

        Catch vbex As System.Exception
            ' All other exceptions end here, including JSON and XML parse errors, missing response
            ' lines and failures inside the processing methods.
            Dim st As New StackTrace(vbex, True)

            AccountingLinkMain.txttoadd = "Error Getting XML from talreVo: " & vbex.Message

            Me.writeLogToTalreVo("", "Error", AccountingLinkMain.txttoadd, 0, "")
            ' Assumes the XmlException text "An error occurred while parsing EntityName. Line N,
            ' position M." The 49 characters before N are that fixed prefix. Any other wording
            ' makes the Substring or Integer conversion throw from inside this Catch, and that
            ' exception goes to the caller.
            If InStr(vbex.Message, "An error occurred while parsing EntityName") Then
                Dim idx = vbex.Message.IndexOf(",", 49)
                Dim line_num As Integer = vbex.Message.Substring(49, idx - 49)

                Dim char_int As Integer = vbex.Message.Substring(idx + 10, vbex.Message.Length - 1 - 10 - idx)
                Dim num1 = 0
                Dim num2 = 0
                num1 = line_num - 10
                If num1 < 0 Then
                    num1 = 0
                End If
                num2 = line_num + 10

                ' Reads the copy written under settingsPath as "xmllog" & type & ".txt". If that
                ' file is absent, only the general error above is logged.
                Dim fileName = AccountingLinkMain.settingsPath & "\xmllog" & type & ".txt"
                If File.Exists(fileName) Then
                    ' File.OpenText reads the file as UTF-8 text.
                    Dim reader As StreamReader = File.OpenText(fileName)
                    AccountingLinkMain.txttoadd = type & " not loaded.  An invalid character was found in the data from talreVo"
                    Me.writeLogToTalreVo("", "Error", AccountingLinkMain.txttoadd, 0, "")
                    Dim results As String = ""
                    Dim counter As Integer = 0
                    ' Peek returns -1 at the end of the file. Every line is read to move forward,
                    ' but only the lines inside the window are kept.
                    While reader.Peek() <> -1

                        If counter > num1 And counter < num2 Then

                            ' counter is 0-based and line_num is 1-based, hence the +1. Both
                            ' branches append the line the same way.
                            If counter + 1 = line_num Then
                                Dim res = reader.ReadLine()
                                Dim t(res.Length) As Char
                                t = res.ToCharArray()
                                results = results & res & vbNewLine
                            Else
                                results = results & reader.ReadLine() & vbNewLine
                            End If
                        Else
                            reader.ReadLine()
                        End If
                        counter = counter + 1
                    End While
                    ' The collected lines replace the earlier message and are logged as a second
                    ' error entry, after the "not loaded" entry.
                    AccountingLinkMain.txttoadd = results
                    Me.writeLogToTalreVo("", "Error", AccountingLinkMain.txttoadd, 0, "")
                    reader.Close()
                End If

            End If
        End Try

        ' Reached after any handled exception and after empty or error XML responses.
        Return False
    End Function

#End Region

End Class
