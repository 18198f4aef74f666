Imports System.Xml
Imports System.Xml.XPath
Imports System.Net
Imports System.IO
Imports System.Data.Odbc
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports IniParser
Imports IniParser.Model

Partial Public Class Common
    ''' <summary>
    ''' Hands the raw server response to the Search_Data handler that matches the type label
    ''' exactly, then refreshes the UI. When search or datesearch is set, the grid is cleared first
    ''' and counted afterwards. When any of the three flags is set, the search form is hidden and
    ''' the history tab is shown. A type that matches no case is silently not processed, but the UI
    ''' steps still run.
    ''' </summary>
    Public Sub process_xml(ByVal type As String, ByVal server_response As String, Optional ByVal search As Boolean = False, Optional ByVal datesearch As Boolean = False, Optional ByVal multisearch As Boolean = False)
        If AccountingLinkMain.debug = True Then
            write_debug("XML Processing Started")
        End If
        Dim response_to_write As String = ""
        'clears response datagrid view
        If search = True Or datesearch = True Then
            ' The grid is cleared before the handler runs because the Search_Data handlers add
            ' rows to it. Skipping this would leave rows from an earlier search mixed in with the
            ' new ones and throw off the count done later.
            AccountingLinkMain.dgv_view_data.Rows.Clear()
        End If

        If multisearch = False Then
            response_to_write = response_to_write & type.ToUpper & " DOWLOADED:" & vbCrLf
        End If

        Try
            Dim response() As String = Split(server_response, vbCrLf)
            Dim type_a As String
            type_a = type.Replace(" ", "")

            If type = "Invoices" Then
                type_a = "ClientInvoices"
            End If

            If type = "Payments" Then
                type_a = "ClientPayments"
            End If

            AccountingLinkMain.lbl_action.Text = "Processing " & type & ""
            ' Pumps the message loop so the label repaints before the handler runs on the UI
            ' thread; without it the old text stays on screen until processing ends.
            Application.DoEvents()

            ' "Contractor Invoices" shares the supplier-invoice handler with "Supplier Invoices",
            ' and "Invoices" means client invoices. Callers must pass these exact labels,
            ' including the spaces, or nothing is processed.
            Select Case type
                Case "Clients"
                    Search_Data.process_clients2(server_response)
                Case "Suppliers"
                    Search_Data.process_suppliers2(server_response)
                Case "Employees"
                    Search_Data.process_employees2(server_response)
                Case "Contractors"
                    Search_Data.process_contractors2(server_response)
                Case "Jobs"
                    Search_Data.process_jobs2(server_response)
                Case "Invoices"
                    Search_Data.process_client_invoices2(server_response)
                Case "Payments"
                    Search_Data.process_payments2(server_response)
                Case "Supplier Invoices"
                    Search_Data.process_supplier_invoices2(server_response)
                Case "Contractor Invoices"
                    Search_Data.process_supplier_invoices2(server_response)
                Case "Inventory Journals"
                    Search_Data.process_inventory_journals2(server_response)
            End Select

            If search = True Or datesearch = True Then
                ' Counted only after the handler has filled the grid, so the figure reflects the
                ' new rows.
                AccountingLinkMain.count_datagrid(True)
            End If
        Catch ex As Exception
            ' The exception is only logged, not rethrown, so the caller cannot tell that
            ' processing failed. The tab switch below still runs afterwards.
            AccountingLinkMain.txttoadd = "Error Processing XML: " & ex.Message
            writeLogToTalreVo("", "Error", AccountingLinkMain.txttoadd, 0, "")
        End Try

        ' Unlike the grid clearing above, this also fires for multisearch. A multi-type search
        ' therefore keeps the rows from every type and ends on the history tab each time.
        If search = True Or datesearch = True Or multisearch = True Then
            Search_Data.Hide()
            Search_Data.clear_all()
            AccountingLinkMain.DataTab.SelectedIndex = 1
            AccountingLinkMain.tabHistory.Show()
            AccountingLinkMain.tabHistory.Refresh()
            Application.DoEvents()
        End If
    End Sub

    ''' <summary>
    ''' The response must be a JSON object with an "error" member; otherwise the Item lookup yields
    ''' Nothing and ToString throws, which propagates to the caller. There is no As clause, so the
    ''' Boolean result comes back as Object. For example,
    ''' {"error":{"faultCode":5,"faultString":"Bad"}} logs " (talreVo Error Code: 5) : Bad | Host:
    ''' &lt;server box text&gt;" and returns True.
    ''' </summary>
    Public Function parseError(ByVal response As String, Optional ByVal isTest As Boolean = False)
        Dim json As JObject = JObject.Parse(response)
        Dim errors As IList(Of ErrorResult) = New List(Of ErrorResult)
        Dim settings As New JsonSerializerSettings
        ' With nulls ignored, a JSON null leaves the property at its class default (0 or "")
        ' instead of overwriting it with Nothing.
        settings.NullValueHandling = NullValueHandling.Ignore
        Dim errorResult As ErrorResult = JsonConvert.DeserializeObject(Of ErrorResult)(json.Item("error").ToString, settings)
        If errorResult IsNot Nothing Then
            errors.Add(errorResult)
            ' The list only ever holds the single deserialized error, so the loop runs once. True
            ' is returned whenever an error object was deserialized, even if nothing was logged
            ' for it.
            If errors.Count > 0 Then
                For Each errorX As ErrorResult In errors
                    If errorX IsNot Nothing Then
                        If errorX.faultString IsNot Nothing Then
                            Dim errorCode As Integer = errorX.faultCode
                            Dim errorStr As String = errorX.faultString
                            ' Reset first so the log line does not append to whatever an earlier
                            ' operation left in the shared txttoadd.
                            AccountingLinkMain.txttoadd = ""
                            If isTest = True Then
                                ' In test mode the failure is also appended to the test output
                                ' box, and the log line gets a "Test Failed" prefix.
                                AccountingLinkMain.txt_test.Text = AccountingLinkMain.txt_test.Text & "FAILED" & " " & "(talreVo Error Code: " & errorCode & ") : " & errorStr & vbNewLine
                                AccountingLinkMain.txttoadd = "talreVo Test Failed: "
                            End If
                            AccountingLinkMain.txttoadd = AccountingLinkMain.txttoadd & " (talreVo Error Code: " & errorCode & ") : " & errorStr & " | Host: " & AccountingLinkMain.txt_talrevo_server.Text
                            writeLogToTalreVo("", "Error", AccountingLinkMain.txttoadd, 0, "")
                        End If
                    End If
                Next
                Return True
            End If
        End If

        Return False
    End Function

    ''' <summary>
    ''' Returns the string "yes", "no" or "unknown" as Object. When V11 is set it asks for a JSON
    ''' customer count; otherwise it sends an XML client search and inspects the reply text.
    ''' "unknown" means the answer could not be obtained: an empty JSON response or any exception.
    ''' </summary>
    Public Function client_exist()
        Try
            If AccountingLinkMain.V11 = True Then
                Dim tmpList As IList(Of ExtraList) = New List(Of ExtraList)
                Dim tmp As New ExtraList
                tmp.key = "CompanyID"
                tmp.value = ""
                tmp.type = "Integer"
                tmpList.Add(tmp)
                ' An empty string from the request is treated as "unknown" rather than "no".
                Dim response As String = getsimPROResponse(Nothing, False, "", "CustomerTotalCount", tmpList, False, False, False)
                If response <> "" Then
                    Dim json As JObject = JObject.Parse(response)
                    Dim total As Object
                    Dim jsonResults As JToken = json.Item("result")
                    Dim result As New CountResult
                    Dim settings As New JsonSerializerSettings
                    settings = New JsonSerializerSettings()
                    settings.NullValueHandling = NullValueHandling.Ignore
                    result = JsonConvert.DeserializeObject(Of CountResult)(jsonResults.ToString, settings)
                    total = result.TotalCount
                    ' A count of zero is logged as "unable to determine" but still returns "no",
                    ' not "unknown".
                    If total > 0 Then
                        writeLogToTalreVo("", "Info", "Total Clients Found in talreVo: " & total, 0, "")
                    Else
                        writeLogToTalreVo("", "Info", "Unable to determine how many Clients in talreVo", 0, "")
                    End If
                    If total > 0 Then
                        Return "yes"
                    Else
                        Return "no"
                    End If
                Else
                    Return "unknown"
                End If
            Else

                ' Replaces the process-wide ServicePointManager callback, so it also governs every
                ' later HTTPS request in the application, not only this one.
                System.Net.ServicePointManager.ServerCertificateValidationCallback = New System.Net.Security.RemoteCertificateValidationCallback(AddressOf ValidateCertificate)
                Dim ms As New MemoryStream
                ' Builds
                ' <Details><Login><User/><Pass/></Login><RequestClients><Search/></RequestClients></Details>.
                ' CompanyID goes into Login when set_for is "L" or "S", into RequestClients when
                ' it is "E", and is left out for any other value.
                Dim writer As XmlWriter = XmlWriter.Create(ms)
                writer.WriteStartElement("Details")
                writer.WriteStartElement("Login")
                writer.WriteElementString("User", AccountingLinkMain.talrevo_user)
                writer.WriteElementString("Pass", AccountingLinkMain.talrevo_pass)
                If AccountingLinkMain.set_for = "L" Or AccountingLinkMain.set_for = "S" Then
                    writer.WriteElementString("CompanyID", AccountingLinkMain.simprolite_ID)
                End If
                writer.WriteEndElement()
                writer.WriteStartElement("RequestClients")
                writer.WriteElementString("Search", "")
                If AccountingLinkMain.set_for = "E" Then
                    writer.WriteElementString("CompanyID", AccountingLinkMain.company_ID)
                End If
                writer.WriteEndElement()
                writer.WriteEndElement()
                ' Closing flushes the writer so the memory stream holds the complete document
                ' before it is sent.
                writer.Close()


                ' The reply is then cut at its first "<". If it contains no "<", IndexOf gives -1,
                ' Substring throws, and the catch returns "unknown".
                Dim server_response As String = getsimPROResponse(ms, False, "", "", Nothing, True, False, False)
                'GET RID OF ALL CHARACTERS BEFORE FIRST OCCURENCE OF "<"
                server_response = server_response.Substring(server_response.IndexOf("<"))
                ' Only this exact server message means "no". Any other reply, including an
                ' unrelated error page that contains a "<", counts as "yes".
                If InStr(server_response, "No clients found matching search criteria") <> 0 Then
                    Return "no"
                Else
                    Return "yes"
                End If
            End If
        Catch ex As Exception
            AccountingLinkMain.txttoadd = "Error checking if Clients Exist in talreVo: " & ex.Message
            writeLogToTalreVo("", "Error", AccountingLinkMain.txttoadd, 0, "")
            Return "unknown"
        End Try
    End Function

    ''' <summary>
    ''' Same three-way result and two request paths as client_exist, except that the XML request has
    ''' no Search element.
    ''' </summary>
    Public Function supplier_exist()
        Try
            If AccountingLinkMain.V11 = True Then
                Dim tmpList As IList(Of ExtraList) = New List(Of ExtraList)
                Dim tmp As New ExtraList
                tmp.key = "CompanyID"
                tmp.value = ""
                tmp.type = "Integer"
                tmpList.Add(tmp)
                Dim response As String = getsimPROResponse(Nothing, False, "", "SupplierTotalCount", tmpList, False, False, False)
                If response <> "" Then
                    Dim json As JObject = JObject.Parse(response)
                    Dim total As Object
                    Dim jsonResults As JToken = json.Item("result")
                    Dim result As New CountResult
                    Dim settings As New JsonSerializerSettings
                    settings = New JsonSerializerSettings()
                    settings.NullValueHandling = NullValueHandling.Ignore
                    result = JsonConvert.DeserializeObject(Of CountResult)(jsonResults.ToString, settings)
                    total = result.TotalCount
                    If total > 0 Then
                        writeLogToTalreVo("", "Info", "Total Suppliers Found in talreVo: " & total, 0, "")
                    Else
                        writeLogToTalreVo("", "Info", "Unable to determine how many Suppliers in talreVo", 0, "")
                    End If
                    If total > 0 Then
                        Return "yes"
                    Else
                        Return "no"
                    End If
                Else
                    Return "unknown"
                End If
            Else

                System.Net.ServicePointManager.ServerCertificateValidationCallback = New System.Net.Security.RemoteCertificateValidationCallback(AddressOf ValidateCertificate)
                Dim ms As New MemoryStream
                Dim writer As XmlWriter = XmlWriter.Create(ms)
                writer.WriteStartElement("Details")
                writer.WriteStartElement("Login")
                writer.WriteElementString("User", AccountingLinkMain.talrevo_user)
                writer.WriteElementString("Pass", AccountingLinkMain.talrevo_pass)
                If AccountingLinkMain.set_for = "L" Or AccountingLinkMain.set_for = "S" Then
                    writer.WriteElementString("CompanyID", AccountingLinkMain.simprolite_ID)
                End If
                writer.WriteEndElement()
                writer.WriteStartElement("RequestSuppliers")
                If AccountingLinkMain.set_for = "E" Then
                    writer.WriteElementString("CompanyID", AccountingLinkMain.company_ID)
                End If
                writer.WriteEndElement()
                writer.WriteEndElement()
                writer.Close()
                Dim server_response As String = getsimPROResponse(ms, False, "", "", Nothing, True, False, False)
                'GET RID OF ALL CHARACTERS BEFORE FIRST OCCURENCE OF "<"
                server_response = server_response.Substring(server_response.IndexOf("<"))
                ' The test here is the reverse of client_exist: only a reply containing a
                ' <CompanyName> tag gives "yes", and anything else gives "no".
                If InStr(server_response, "<CompanyName>") <> 0 Then
                    Return "yes"
                Else
                    Return "no"
                End If
            End If
        Catch ex As Exception
            AccountingLinkMain.txttoadd = "Error checking if Suppliers Exist in talreVo: " & ex.Message
            writeLogToTalreVo("", "Error", AccountingLinkMain.txttoadd, 0, "")
            Return "unknown"
        End Try
    End Function

    ''' <summary>
    ''' Same structure as the other checks, but the thresholds are higher. The JSON path needs a
    ''' total above 2, and the XML path needs at least two Employee elements. For example, a total
    ''' of 2 is logged as "Total Employees Found in talreVo: 2" yet returns "no".
    ''' </summary>
    Public Function employee_exist()
        Try
            If AccountingLinkMain.V11 = True Then
                Dim tmpList As IList(Of ExtraList) = New List(Of ExtraList)
                Dim tmp As New ExtraList
                tmp.key = "CompanyID"
                tmp.value = ""
                tmp.type = "Integer"
                tmpList.Add(tmp)
                Dim response As String = getsimPROResponse(Nothing, False, "", "EmployeeTotalCount", tmpList, False, False, False)
                If response <> "" Then
                    Dim json As JObject = JObject.Parse(response)
                    Dim total As Object
                    Dim jsonResults As JToken = json.Item("result")
                    Dim result As New CountResult
                    Dim settings As New JsonSerializerSettings
                    settings = New JsonSerializerSettings()
                    settings.NullValueHandling = NullValueHandling.Ignore
                    result = JsonConvert.DeserializeObject(Of CountResult)(jsonResults.ToString, settings)
                    total = result.TotalCount
                    If total > 0 Then
                        writeLogToTalreVo("", "Info", "Total Employees Found in talreVo: " & total, 0, "")
                    Else
                        writeLogToTalreVo("", "Info", "Unable to determine how many Employees in talreVo", 0, "")
                    End If
                    If total > 2 Then
                        Return "yes"
                    Else
                        Return "no"
                    End If
                Else
                    Return "unknown"
                End If
            Else
                System.Net.ServicePointManager.ServerCertificateValidationCallback = New System.Net.Security.RemoteCertificateValidationCallback(AddressOf ValidateCertificate)
                Dim ms As New MemoryStream
                Dim writer As XmlWriter = XmlWriter.Create(ms)
                writer.WriteStartElement("Details")
                writer.WriteStartElement("Login")
                writer.WriteElementString("User", AccountingLinkMain.talrevo_user)
                writer.WriteElementString("Pass", AccountingLinkMain.talrevo_pass)
                If AccountingLinkMain.set_for = "L" Or AccountingLinkMain.set_for = "S" Then
                    writer.WriteElementString("CompanyID", AccountingLinkMain.simprolite_ID)
                End If
                writer.WriteEndElement()
                writer.WriteStartElement("RequestEmployees")
                If AccountingLinkMain.set_for = "E" Then
                    writer.WriteElementString("CompanyID", AccountingLinkMain.company_ID)
                End If
                writer.WriteEndElement()
                writer.WriteEndElement()
                writer.Close()

                Dim server_response As String = getsimPROResponse(ms, False, "", "", Nothing, True, False, False)
                ' Escapes ampersands that stand between spaces so LoadXml accepts them. Any other
                ' bare "&" still makes LoadXml throw, which ends in "unknown".
                server_response = Replace(server_response, " & ", " &amp; ")
                Dim doc = New XmlDocument()
                ' With no resolver, the document does not fetch external DTDs or entities while it
                ' loads.
                doc.XmlResolver = Nothing
                doc.LoadXml(server_response)
                ' GetElementsByTagName matches Employee elements at any depth, not only direct
                ' children of the root.
                Dim objXMLList As XmlNodeList = doc.GetElementsByTagName("Employee")

                If objXMLList.Count > 1 Then
                    Return "yes"
                Else
                    Return "no"
                End If
            End If
        Catch ex As Exception
            AccountingLinkMain.txttoadd = "Error checking if Employees Exist in talreVo: " & ex.Message
            writeLogToTalreVo("", "Error", AccountingLinkMain.txttoadd, 0, "")
            Return "unknown"
        End Try
    End Function

End Class

Public Class CompaniesResult
    ''' <summary>
    ''' Both properties start as "" so a missing field in the source data leaves an empty string
    ''' instead of Nothing.
    ''' </summary>
    Public Property CompanyID As String = ""
    Public Property CompanyName As String = ""
End Class
Public Class ErrorResult
    ''' <summary>
    ''' XmlIgnore only affects XmlSerializer. Newtonsoft.Json, which parseError uses, still fills
    ''' faultCode and faultString from the JSON.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore>
    Public Property faultCode As Integer = 0
    <System.Xml.Serialization.XmlIgnore>
    Public Property faultString As String = ""
    Public Property ErrorType As String = ""
    Public Property Message As String = ""
    Public Property json As String = ""
End Class
Public Class VersionResult
    ''' <summary>
    ''' These properties have no initializer, so they stay Nothing when the source data omits them,
    ''' unlike the other result classes here.
    ''' </summary>
    Public Property VersionNumber As String
    Public Property Country As String
End Class
