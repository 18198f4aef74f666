#Region " Option Statements "

Option Explicit On
Option Infer Off

#End Region

#Region " Imports "

Imports MYOBenterprise.CompanyID
Imports System.Net
Imports System.Net.Security
Imports System.Security.Cryptography.X509Certificates
Imports System.IO
Imports System.Xml
Imports System.Text
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Xml.Serialization
Imports System.IO.Compression
Imports Microsoft.VisualBasic
Imports MYOBenterprise.dLLtest
Imports System
Imports Newtonsoft
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

#End Region

Partial Public Class Common


#Region "Members"
    Private serialiser As New JsonSerializer()
    Dim thisJson As String

#End Region

#Region "Functions"

#End Region

#Region "Return Company Details"
    ''' <summary>
    ''' Returns the company ID to use against the remote service. The V11 flag picks the protocol: a
    ''' JSON "CompanySearch" call, or an XML Login/RequestCompanies document. Matching companies are
    ''' copied into AccountingLinkMain.company_Name and company_ID_Array starting at index 0. When
    ''' talrevo_changed is set, the company UI is rebuilt. A single company returns its ID. Several
    ''' companies return the sentinel "Multiples" so the caller can ask the user to pick one. When
    ''' talrevo_changed is not set, the stored company_ID is returned. Any exception is logged and
    ''' the method falls through to return "".
    ''' </summary>
    Public Function get_company_id() As Object

        Dim thisResponse As String = ""

        ' V11 is assigned by checkVersion in this class, so checkVersion must run first or this
        ' branch uses whatever value the flag already holds.
        If AccountingLinkMain.V11 = True Then
            Try
                'Changes in how to handle SSL cert issues
                Net.ServicePointManager.ServerCertificateValidationCallback = AddressOf ValidateCertificate

                ' No request stream is passed on this path, only the "CompanySearch" name. An
                ' empty reply skips all parsing and ends at the final Return "".
                thisResponse = getsimPROResponse(Nothing, False, "", "CompanySearch", Nothing, False, False, False)
                If thisResponse <> "" Then
                    ' The reply must hold a top-level "result" array. If that key is absent,
                    ' jo("result") is Nothing and Children() throws, which the general catch logs.
                    Dim jo As JObject = JObject.Parse(thisResponse)
                    Dim results As JEnumerable(Of JToken) = jo("result").Children()

                    Dim company_list As IList(Of CompaniesResult) = New List(Of CompaniesResult)

                    For Each result As JToken In results
                        Dim company_result As CompaniesResult

                        'Setting Json Parse to Ignore Nill fields
                        Dim jset As New JsonSerializerSettings()
                        ' With NullValueHandling.Ignore, null JSON values are skipped, so those
                        ' CompaniesResult properties keep their initial values instead of being
                        ' set to Nothing.
                        jset.NullValueHandling = NullValueHandling.Ignore
                        company_result = JsonConvert.DeserializeObject(Of CompaniesResult)(result.ToString(), jset)
                        company_list.Add(company_result)
                    Next result
                    If parseError(thisResponse, True) Then

                    End If
                    ' An empty "result" array returns "" without touching the company controls.
                    If company_list.Count > 0 Then
                        ' Names and IDs go into two parallel arrays at the same index. The arrays
                        ' must hold at least as many slots as companies returned, otherwise the
                        ' out-of-range exception is logged by the general catch.
                        Dim i As Integer = 0
                        For Each company As CompaniesResult In company_list
                            AccountingLinkMain.company_Name(i) = company.CompanyName
                            AccountingLinkMain.company_ID_Array(i) = company.CompanyID
                            i += 1
                        Next

                        ' When the company has not changed, the previously chosen company_ID is
                        ' returned and the arrays filled above are left for later use.
                        If AccountingLinkMain.talrevo_changed = True Then
                            AccountingLinkMain.cb_talrevo_company.Items.Clear()
                            AccountingLinkMain.cb_talrevo_company.Text = ""
                            ' Here i equals company_list.Count. With one company, the label shows
                            ' its name, the combo stays disabled and that ID comes back. With
                            ' three, the combo receives three names and "Multiples" is returned.
                            If i = 1 Then
                                AccountingLinkMain.lbl_talrevo_company_name.Text = company_list.Item(0).CompanyName
                                AccountingLinkMain.cb_talrevo_company.Enabled = False
                                Return AccountingLinkMain.company_ID_Array(0)
                            ElseIf i > 1 Then
                                AccountingLinkMain.lbl_talrevo_company_name.Text = "Please Select Company:"
                                AccountingLinkMain.cb_talrevo_company.Enabled = True
                                Dim j As Short = 0
                                For Each company As CompaniesResult In company_list
                                    AccountingLinkMain.cb_talrevo_company.Items.Add(company.CompanyName)
                                Next
                                ' Callers must compare against this exact string to know a
                                ' selection is still needed.
                                Return "Multiples" ' MultiComp

                            End If
                            AccountingLinkMain.talrevo_changed = False
                        Else
                            Return AccountingLinkMain.company_ID
                        End If

                    Else
                        Return ""
                    End If

                End If

            Catch ex As WebException
                'We are reading from the exception, so lets add extra stacktrace 
                'information into local variables.
                Dim st As StackTrace = New StackTrace(ex, True)
                AccountingLinkMain.txttoadd = "Error Getting Company ID: " & ex.Message
                writeLogToTalreVo("", "Error", AccountingLinkMain.txttoadd, 0, "")

            Catch ex As UriFormatException
                'We are reading from the exception, so lets add extra stacktrace 
                'information into local variables.
                Dim st As StackTrace = New StackTrace(ex, True)
                AccountingLinkMain.txttoadd = "Error Getting Company ID: " & ex.Message
                writeLogToTalreVo("", "Error", AccountingLinkMain.txttoadd, 0, "")
            Catch ex As Exception
                'We are reading from the exception, so lets add extra stacktrace 
                'information into local variables.
                Dim st As StackTrace = New StackTrace(ex, True)
                AccountingLinkMain.txttoadd = "Error Getting Company ID: " & ex.Message
                writeLogToTalreVo("", "Error", AccountingLinkMain.txttoadd, 0, "")
            End Try

        Else
            ' XML path for servers where V11 is False. The request is built in memory and handed
            ' to getsimPROResponse as a stream.
            Try
                'Changes in how to handle SSL cert issues
                Net.ServicePointManager.ServerCertificateValidationCallback = AddressOf ValidateCertificate

                Dim i As Short = 0

                'Create the XML to pass to write to talreVo
                Dim ms As New IO.MemoryStream()
                Dim requestWriter As XmlWriter
                requestWriter = XmlWriter.Create(ms)
                requestWriter.WriteStartElement("Details")
                requestWriter.WriteStartElement("Login")
                requestWriter.WriteElementString("User", AccountingLinkMain.txt_talrevo_username.Text)
                requestWriter.WriteElementString("Pass", AccountingLinkMain.txt_talrevo_password.Text)
                ' CompanyID is added inside Login only when set_for is "L" or "S". Any other value
                ' sends just user and password.
                If AccountingLinkMain.set_for = "L" Or AccountingLinkMain.set_for = "S" Then
                    requestWriter.WriteElementString("CompanyID", AccountingLinkMain.simprolite_ID)
                End If
                requestWriter.WriteEndElement()
                requestWriter.WriteStartElement("RequestCompanies")
                requestWriter.WriteElementString("Search", "")
                requestWriter.WriteEndElement()
                requestWriter.WriteEndElement()
                ' Closing the XmlWriter flushes its buffered output into ms. Without it, the
                ' stream handed on below could be incomplete.
                requestWriter.Close()

                Dim responseString As String = getsimPROResponse(ms, False, "", "", Nothing, True, False, False)
                ' Anything before the first "<" is discarded so LoadXml sees markup first. A reply
                ' with no "<" makes IndexOf return -1, and Substring then throws, which is caught
                ' and logged.
                responseString = responseString.Substring(responseString.IndexOf("<"))

                i = 0
                Dim response() As String
                ' The reply is split on CRLF only to inspect its third line. A reply with fewer
                ' than three lines throws here and is logged.
                response = Split(responseString, vbCrLf)

                ' Cleared on every XML call so an earlier failure does not remain flagged after a
                ' good response.
                AccountingLinkMain.CompanyIDErrorCheck = ""
                'Check for special errors that prevent us getting company name:
                If InStr(response(2), "</Companies>") <> 0 Then
                    AccountingLinkMain.txttoadd = "Error: Could not get a list of company names from talreVo. Please contact talreVo Support."
                    writeLogToTalreVo("", "Error", AccountingLinkMain.txttoadd, 0, "")
                    AccountingLinkMain.CompanyIDErrorCheck = "error"
                    Return "Multiples"
                End If
                'Parse XML response to get company ID's
                Dim xmldoc As New XmlDocument
                Dim nodeList As XmlNodeList
                xmldoc.LoadXml(responseString)
                nodeList = xmldoc.GetElementsByTagName("Companies")
                Dim Node As XmlNode
                ' Only the first Companies element is used. If there is none, Node is Nothing and
                ' the next call throws into the general catch.
                Node = nodeList.Item(0)
                Dim Vendors As XmlNodeList
                ' The leading "//" makes the XPath search the whole document, so Company elements
                ' are found even outside this Companies node.
                Vendors = Node.SelectNodes("//Company")
                ' i advances only when an ID exists. For A (name and ID), B (name only) and C
                ' (name and ID), B's name is written at index 1 and then overwritten by C, leaving
                ' two entries and i = 2.
                For index As Integer = 0 To Vendors.Count - 1
                    If Not Vendors.Item(index).SelectSingleNode("./CompanyName") Is Nothing Then

                        AccountingLinkMain.company_Name(i) = Vendors.Item(index).SelectSingleNode("./CompanyName").InnerText
                    End If
                    If Not Vendors.Item(index).SelectSingleNode("./ID") Is Nothing Then
                        AccountingLinkMain.company_ID_Array(i) = Vendors.Item(index).SelectSingleNode("./ID").InnerText
                        i += 1
                    End If
                Next

                If AccountingLinkMain.talrevo_changed = True Then
                    AccountingLinkMain.cb_talrevo_company.Items.Clear()
                    AccountingLinkMain.cb_talrevo_company.Text = ""
                    If i = 1 Then
                        AccountingLinkMain.lbl_talrevo_company_name.Text = AccountingLinkMain.company_Name(0)
                        AccountingLinkMain.cb_talrevo_company.Enabled = False
                        Return AccountingLinkMain.company_ID_Array(0)
                    ElseIf i > 1 Then
                        AccountingLinkMain.lbl_talrevo_company_name.Text = "Please Select Company:"
                        AccountingLinkMain.cb_talrevo_company.Enabled = True
                        ' Subtracting a Short keeps the bound a Short, so the loop runs over
                        ' indexes 0 through i - 1, matching the entries filled above.
                        For index As Short = 0 To i - CType(1, Short)
                            AccountingLinkMain.cb_talrevo_company.Items.Add(AccountingLinkMain.company_Name(index))
                        Next
                        Return "Multiples" ' MultiComp
                    End If
                    AccountingLinkMain.talrevo_changed = False
                Else
                    Return AccountingLinkMain.company_ID
                End If

            Catch ex As WebException
                'We are reading from the exception, so lets add extra stacktrace 
                'information into local variables.
                Dim st As StackTrace = New StackTrace(ex, True)
                AccountingLinkMain.txttoadd = "Error Getting Company ID: " & ex.Message
                writeLogToTalreVo("", "Error", AccountingLinkMain.txttoadd, 0, "")
            Catch ex As UriFormatException
                'We are reading from the exception, so lets add extra stacktrace 
                'information into local variables.
                Dim st As StackTrace = New StackTrace(ex, True)
                AccountingLinkMain.txttoadd = "Error Getting Company ID: " & ex.Message
                writeLogToTalreVo("", "Error", AccountingLinkMain.txttoadd, 0, "")
            Catch ex As Exception
                'We are reading from the exception, so lets add extra stacktrace 
                'information into local variables.
                Dim st As StackTrace = New StackTrace(ex, True)
                AccountingLinkMain.txttoadd = "Error Getting Company ID: " & ex.Message
                writeLogToTalreVo("", "Error", AccountingLinkMain.txttoadd, 0, "")
            End Try
        End If

        Return ""

    End Function
    ''' <summary>
    ''' Finds the server version and returns a NameValueCollection with keys gen, major, minor,
    ''' bugfix, stage_type and stage_number. A JSON "VersionRetrieve" call is tried first. An empty
    ''' reply falls back to an XML RequestVersion request. At the end V11 is set from gen alone, and
    ''' servers with gen 11 or above are also sent this program's version through
    ''' saveAccountingLinkVersion.
    ''' </summary>
    Public Function checkVersion(Optional ByVal host As String = "") As Object
        '' CHECKING WEBADDRESS FOR LATEST TALREVO VERSION.

        Dim version As String = "NA"
        Dim retrieved_ver_array As Object
        Dim verArray As New System.Collections.Specialized.NameValueCollection
        ' Each entry starts at 0, so any part missing from the returned version string reads as
        ' zero.
        verArray.Add("gen", 0)
        verArray.Add("major", 0)
        verArray.Add("minor", 0)
        verArray.Add("bugfix", 0)
        verArray.Add("stage_type", 0)
        verArray.Add("stage_number", 0)

        Dim webHost As String
        If host = "" Then
            webHost = AccountingLinkMain.webaddress.Replace("https://", "")
        Else
            webHost = host
        End If
        Try

            writeLogToTalreVo("", "Event", "Checking for Version 11", 9, "")
            Dim accounting_linkData As String
            Dim accounting_linkFlag As Object = "VersionRetrieve"
            Dim result As New VersionResult
            ' V11 is set True before the JSON attempt and is recomputed from the parsed version
            ' further down.
            AccountingLinkMain.V11 = True


            accounting_linkData = getsimPROResponse(Nothing, False, webHost, accounting_linkFlag, Nothing, False, False, True)
            ' A non-empty reply is treated as the JSON protocol. An empty one switches to the XML
            ' request in the Else branch.
            If accounting_linkData <> "" Then
                Dim jo As JObject = JObject.Parse(accounting_linkData)
                Dim token As JToken = jo("result")

                'Setting Json Parse to Ignore Nill fields
                Dim jset As New JsonSerializerSettings()
                jset.NullValueHandling = NullValueHandling.Ignore
                ' Only the "result" object is deserialized. If the key is missing, token is
                ' Nothing and the outer catch applies the fallback version.
                result = JsonConvert.DeserializeObject(Of VersionResult)(token.ToString(), jset)

                If parseError(accounting_linkData, False) Then
                End If
            Else
                ''' IT HAS JUST GONE TO A VERSION WHERE ITS NOT 11 ... SO GET VERSION NUMBER ANEW
                writeLogToTalreVo("", "Event", "Checking for Version 10", 9, "")
                ' Set False so the XML exchange below runs with the flag matching that protocol.
                AccountingLinkMain.V11 = False
                Dim ms As New IO.MemoryStream()
                Dim requestWriter As XmlWriter
                requestWriter = XmlWriter.Create(ms)

                'Create the XML.
                requestWriter.WriteStartElement("Details")
                requestWriter.WriteStartElement("Login")
                requestWriter.WriteElementString("User", AccountingLinkMain.txt_talrevo_username.Text)
                requestWriter.WriteElementString("Pass", AccountingLinkMain.txt_talrevo_password.Text)

                requestWriter.WriteEndElement()

                requestWriter.WriteStartElement("RequestVersion")
                requestWriter.WriteElementString("Search", "")
                requestWriter.WriteEndElement()
                requestWriter.WriteEndElement()
                requestWriter.Close()

                'Post to talreVo
                accounting_linkData = getsimPROResponse(ms, False, "", "", Nothing, True, False, False)

                Dim responseString As String = accounting_linkData
                ' Same trimming as in get_company_id. A reply without "<" throws and reaches the
                ' outer catch.
                responseString = responseString.Substring(responseString.IndexOf("<"))

                Dim xmldoc As New XmlDocument
                Dim nodeList As XmlNodeList
                xmldoc.LoadXml(responseString)
                nodeList = xmldoc.GetElementsByTagName("Versions")
                Dim Node As XmlNode
                Node = nodeList.Item(0)
                Dim Vendor As XmlNodeList
                Vendor = Node.SelectNodes("//Version")
                Dim VerNode As XmlNode
                ' Only the first Version element is read. If there is none, VerNode is Nothing and
                ' the next steps throw into the outer catch.
                VerNode = Vendor.Item(0)

                Dim serializer As XmlSerializer = New XmlSerializer(result.GetType)
                ' The element is renamed so its root matches the VersionResult type name the
                ' serializer reads. The plain-text Replace matches only tags without attributes.
                Dim resultString As String = VerNode.OuterXml.Replace("<Version>", "<VersionResult>").Replace("</Version>", "</VersionResult>")

                result = CType(serializer.Deserialize(New StringReader(resultString)), VersionResult)

            End If

            ' VB's = "" is also True when VersionNumber is Nothing, so a missing value gets this
            ' default version string and an empty Country.
            If result.VersionNumber = "" Then
                result.VersionNumber = "10.10.3"
                result.Country = ""
            End If
            ' Split gives at most six parts. For "11.2.5", gen, major and minor become 11, 2 and
            ' 5. Reading index 3 then throws, the empty catch swallows it, and the last three keys
            ' stay "0".
            retrieved_ver_array = Split(result.VersionNumber, ".")
            Try
                verArray("gen") = retrieved_ver_array(0)
                verArray("major") = retrieved_ver_array(1)
                verArray("minor") = retrieved_ver_array(2)
                verArray("bugfix") = retrieved_ver_array(3)
                verArray("stage_type") = retrieved_ver_array(4)
                verArray("stage_number") = retrieved_ver_array(5)
            Catch ex As Exception

            End Try
            Try
                ' Only gen and major are shown. A label failure is swallowed so the version result
                ' is still returned.
                AccountingLinkMain.lbl_talrevo_version.Text = "Current talreVo Version: " & verArray("gen") & "." & verArray("major")

            Catch ex As Exception

            End Try

        Catch ex As Exception
            ' Any failure in the fetch or parse sets gen 10, major 3 and minor 0, and the label
            ' shows "10.x". The remaining keys keep whatever they already held.
            verArray("gen") = "10"
            verArray("major") = "3"
            verArray("minor") = "0"
            AccountingLinkMain.lbl_talrevo_version.Text = "Current talreVo Version: 10.x"
        End Try
        ' V11 is decided purely by gen. Val turns non-numeric text into 0, so gen "11" gives True
        ' and the fallback "10" gives False.
        AccountingLinkMain.V11 = False

        If Val(verArray("gen")) >= 11 Then
            ' The host passed on is webHost, which has no scheme prefix.
            AccountingLinkMain.V11 = True
            ''' This bit of code is designed to announce / inform the talreVo api that the accounting link is connecting
            ''' it needs to publish details in a neutral way so the receiving end can decide what to do with it
            ''' also needs to have the company_id so the information can be requested.
            saveAccountingLinkVersion(webHost)

        Else
            ' These two controls are hidden only for servers below generation 11 and are not made
            ' visible again here.
            AccountingLinkMain.dp_jobs.Visible = False
            AccountingLinkMain.cb_load_dependents.Visible = False
        End If

        Return verArray

    End Function

    ''' <summary>
    ''' Builds a JSON request with method "VersionSaveAccountingLinkVersion" and params CompanyID,
    ''' PackageType and AccountingLinkVersion. It POSTs this with the user's network credentials,
    ''' optionally through the configured proxy, and reads the reply. Every exception is caught with
    ''' no action, so the method returns True whether or not the post succeeded.
    ''' </summary>
    Function saveAccountingLinkVersion(ByVal thisWebAddress As String)
        Dim ThisResult As String = ""
        Dim thisjsonreq As String = ""

        ' The caller must pass a bare host name, because the scheme and API path are added here.
        thisWebAddress = "https://" + thisWebAddress + "/api/?input=json"
        Try

            ' This function saves the accounting link version serverside
            ''''################################################
            Dim sw As New IO.StringWriter()
            Dim sbrq As StringBuilder = New StringBuilder()

            Dim jwrq As New JsonTextWriter(sw)
            jwrq.Formatting = Newtonsoft.Json.Formatting.Indented
            'open document and populate
            jwrq.WriteStartObject()
            jwrq.WritePropertyName("method")
            jwrq.WriteValue("VersionSaveAccountingLinkVersion")
            jwrq.WritePropertyName("params")
            jwrq.WriteStartObject()
            ' CompanyID is sent as an integer. A non-numeric company_ID such as "Multiples" or ""
            ' makes CType throw, so nothing is sent.
            jwrq.WritePropertyName("CompanyID") : jwrq.WriteValue(CType(AccountingLinkMain.company_ID, Integer))
            jwrq.WritePropertyName("PackageType") : jwrq.WriteValue(AccountingLinkMain.accountingLinkType)
            ' The version is the two revision values joined by a dot, so revisions 3 and 7 are
            ' sent as "3.7".
            jwrq.WritePropertyName("AccountingLinkVersion") : jwrq.WriteValue(AccountingLinkMain.LargeRevision & "." & AccountingLinkMain.SmallRevision)

            'close document
            jwrq.WriteEndObject()
            ' WriteEndObject closes params and WriteEnd closes the outer object, so the JSON is
            ' complete before it is read from the StringWriter.
            jwrq.WriteEnd()
            Dim jsonrq As String = sw.GetStringBuilder().ToString()
            sw.Close()
            jwrq.Flush()
            thisjsonreq = jsonrq
            ''''################################################
            Dim request As WebRequest = WebRequest.Create(thisWebAddress)
            Dim credentials As NetworkCredential = New Net.NetworkCredential
            credentials.UserName = AccountingLinkMain.txt_talrevo_username.Text
            credentials.Password = AccountingLinkMain.txt_talrevo_password.Text
            request.Credentials = credentials

            request.Method = "POST"
            ' The only caller shown sets V11 True just before calling, so that path sends
            ' application/json.
            If AccountingLinkMain.V11 = True Then
                request.ContentType = "application/json"
            Else
                request.ContentType = "text/xml"
            End If

            ' ContentLength is later set from this byte count rather than the string length, so
            ' multi-byte UTF-8 characters are counted correctly.
            Dim byteArray() As Byte = System.Text.Encoding.UTF8.GetBytes(thisjsonreq)

            ' The timeout is in milliseconds, so 110000 allows 110 seconds.
            request.Timeout = 110000
            If AccountingLinkMain.cb_proxy.Checked = True Then
                Dim proxy_address As WebProxy
                ' A port must be numeric, or CType throws. Without a port, the proxy is created
                ' with bypass-on-local set to True.
                If AccountingLinkMain.txt_proxyport.Text <> "" Then
                    proxy_address = New WebProxy(AccountingLinkMain.txt_proxy.Text, CType(AccountingLinkMain.txt_proxyport.Text, Integer))
                Else
                    proxy_address = New WebProxy(AccountingLinkMain.txt_proxy.Text, True)
                End If
                ' Proxy credentials are attached only when both the user name and the password are
                ' non-empty.
                If AccountingLinkMain.txt_proxyUN.Text <> "" And AccountingLinkMain.txt_proxyPass.Text <> "" Then
                    proxy_address.Credentials = New Net.NetworkCredential(AccountingLinkMain.txt_proxyUN.Text, AccountingLinkMain.txt_proxyPass.Text)
                End If

                request.Proxy = proxy_address
            End If
            request.ContentLength = byteArray.Length



            ' The body must be fully written and the stream closed before GetResponse, which sends
            ' the request.
            Dim dataStream As Stream = request.GetRequestStream()
            dataStream.Write(byteArray, 0, byteArray.Length)
            dataStream.Close()

            ' Using disposes the response and reader even if reading throws. The text is read into
            ' ThisResult but not inspected.
            Using response As WebResponse = request.GetResponse()
                Using reader As New StreamReader(response.GetResponseStream(), System.Text.Encoding.UTF8)
                    ThisResult = reader.ReadToEnd()
                End Using
            End Using


        Catch ex As Exception
        End Try

        Return True
    End Function
#End Region

End Class
