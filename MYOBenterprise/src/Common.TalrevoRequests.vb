Imports System.IO
Imports System.Xml
Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Partial Public Class Common
    ''' <summary>
    ''' Tests the connection and reports the result in txt_test. It returns True unless a failure
    ''' branch sets it False. With V11 it asks the JSON API for a CompanySearch; otherwise it posts
    ''' an XML login and company request and parses the reply line by line. Either way, the
    ''' companies found fill company_Name and company_ID_Array by position, so those arrays must be
    ''' large enough for every company returned.
    ''' </summary>
    Function test_talrevo()
        test_talrevo = True
        AccountingLinkMain.txt_test.Text = "-----------------------------------------------" & vbNewLine.ToString
        AccountingLinkMain.txt_test.Text += "TESTING CONNECTION TO talreVo" & vbNewLine.ToString
        AccountingLinkMain.txt_test.Text += "Opening communications to talreVo..." & vbNewLine.ToString
        ' Lets the form repaint so the opening lines show before the blocking network call.
        Windows.Forms.Application.DoEvents()
        Try

            ' V11 chooses the JSON API; otherwise the XML interface is used. This must agree with
            ' the same flag in getsimPROResponse, which builds the URL and body from it.
            If AccountingLinkMain.V11 Then
                ' ServicePointManager.ServerCertificateValidationCallback is process-wide, so this
                ' affects every later HTTPS request, not only this test.
                System.Net.ServicePointManager.ServerCertificateValidationCallback = AddressOf ValidateCertificate
                ' No stream is passed because the JSON path builds its own body. isTest is True so
                ' a 401 reply is written to txt_test rather than shown in a message box.
                Dim result As String = getsimPROResponse(Nothing, False, "", "CompanySearch", Nothing, False, True, False)

                ' An empty string is what getsimPROResponse returns after any exception it caught
                ' and logged, so the test fails here without parsing.
                If result = "" Then
                    test_talrevo = False
                    Exit Try
                End If
                Dim parsedObject = JObject.Parse(result)
                ' If the reply has no "result" property, Item returns Nothing and Children throws;
                ' the general Catch below then reports the failure.
                Dim companyObject = parsedObject.Item("result").Children()

                Dim companies As IList(Of CompaniesResult)
                companies = New List(Of CompaniesResult)

                For Each datarow In companyObject
                    Dim myJsonSerializerSettings As JsonSerializerSettings
                    myJsonSerializerSettings = New JsonSerializerSettings
                    ' Ignoring nulls leaves a property at its default instead of failing when the
                    ' API sends null for it.
                    myJsonSerializerSettings.NullValueHandling = NullValueHandling.Ignore

                    Dim one_company As CompaniesResult = JsonConvert.DeserializeObject(Of CompaniesResult)(datarow.ToString, myJsonSerializerSettings)
                    companies.Add(one_company)
                Next

                ' Deserialization happens before this check, so a reply that parseError flags has
                ' still been walked; the list is discarded when the test fails here.
                If parseError(result, True) Then
                    test_talrevo = False
                    Exit Try
                Else
                    If companies.Count > 0 Then
                        Dim loopCount As Integer = 0

                        For Each company In companies
                            ' Name and ID share an index, so company_ID_Array(i) is always the ID
                            ' of company_Name(i).
                            AccountingLinkMain.company_Name(loopCount) = company.CompanyName
                            AccountingLinkMain.company_ID_Array(loopCount) = company.CompanyID
                            loopCount = loopCount + 1
                        Next

                        If loopCount = 1 Then
                            AccountingLinkMain.txt_test.Text += "SUCCESS - connected to " & remove_tags(companies(0).CompanyName, False) & vbNewLine
                            ' A result code of 9 tags the log line "[app_info]" in
                            ' writeLogToTalreVo.
                            writeLogToTalreVo("", "Info", "talreVo Test Success: " & remove_tags(remove_tags(companies(0).CompanyName, False), False), 9)
                            AccountingLinkMain.lbl_talrevo_company_name.Text = remove_tags(remove_tags(companies(0).CompanyName, False), False)
                        Else
                            AccountingLinkMain.txt_test.Text += "SUCCESS - Multiple companies found:" & vbNewLine
                            writeLogToTalreVo("", "Info", "talreVo Test Success: Multiple companies found", 9)
                            Dim short_loop As Int16 = 0
                            For Each company In companies
                                AccountingLinkMain.txt_test.Text += remove_tags(company.CompanyName, False) & ", "
                                AccountingLinkMain.txttoadd = short_loop.ToString & ": " & remove_tags(company.CompanyName, False) & vbNewLine
                            Next
                            ' Removes the trailing ", " after the last name, e.g. "A, B, " becomes
                            ' "A, B".
                            AccountingLinkMain.txt_test.Text = AccountingLinkMain.txt_test.Text.Substring(0, AccountingLinkMain.txt_test.Text.Length - 2)
                            AccountingLinkMain.txt_test.Text += vbNewLine
                        End If
                    End If
                End If

            Else
                System.Net.ServicePointManager.ServerCertificateValidationCallback = AddressOf ValidateCertificate
                Dim memstream As New MemoryStream
                ' The writer uses default settings and writes into memstream, which
                ' getsimPROResponse later reads as the request body.
                Dim myXML As XmlWriter = XmlWriter.Create(memstream)
                myXML.WriteStartElement("Details")

                myXML.WriteStartElement("Login")
                ' On this path the credentials travel inside the XML body; no HTTP credentials are
                ' set for it.
                myXML.WriteElementString("User", AccountingLinkMain.txt_talrevo_username.Text)
                myXML.WriteElementString("Pass", AccountingLinkMain.txt_talrevo_password.Text)

                ' For set_for "L" or "S" the CompanyID goes inside Login. For "E" it goes inside
                ' RequestCompanies, below. Any other value sends no CompanyID.
                If AccountingLinkMain.set_for = "L" Or AccountingLinkMain.set_for = "S" Then myXML.WriteElementString("CompanyID", AccountingLinkMain.simprolite_ID)

                myXML.WriteEndElement()
                myXML.WriteStartElement("RequestCompanies")
                myXML.WriteElementString("Search", "")
                If AccountingLinkMain.set_for = "E" Then myXML.WriteElementString("CompanyID", AccountingLinkMain.company_ID)
                myXML.WriteEndElement()

                myXML.WriteEndElement()

                ' Close flushes the buffered XML into memstream; reading the stream before this
                ' could give an incomplete document.
                myXML.Close()

                Dim result As String = getsimPROResponse(memstream)

                ' Drops anything before the first "<". An empty failure reply makes IndexOf return
                ' -1, so Substring throws and the general Catch reports it.
                result = result.Substring(result.IndexOf("<"))

                Dim company_count As Int16 = 0
                ' The checks below index fixed lines (strs(2), strs(4)), so they rely on the reply
                ' being split over at least that many lines. A shorter reply throws and is caught
                ' below.
                Dim strs As String() = Split(result, vbNewLine)

                '<?xml version="1.0" encoding="UTF-8"?><Response><Companies></Companies></Response>

                If InStr(strs(2), "</Companies>") <> 0 Then
                    AccountingLinkMain.txt_test.Text += "talreVo Test Failed: No companies returned." & vbNewLine
                    AccountingLinkMain.txttoadd = "talreVo Test Failed: No companies returned."
                    writeLogToTalreVo("", "Error", AccountingLinkMain.txttoadd)
                    test_talrevo = False
                    Exit Try

                End If

                If InStr(result, "Account details specified are incorrect") <> 0 Then
                    AccountingLinkMain.txt_test.Text += "Incorrect username/password specified." & vbNewLine & "Please re-type your talreVo username and password, then save your settings." & vbNewLine
                    AccountingLinkMain.txttoadd = "talreVo Test Failed: Incorrect username/password specified."
                    writeLogToTalreVo("", "Error", AccountingLinkMain.txttoadd)
                    test_talrevo = False
                    Exit Try

                End If

                If InStr(strs(2), "<Error>") <> 0 Then
                    ' Drops the first 11 and last 10 characters of the fifth line, removing
                    ' fixed-width markup around the error text before it is shown and logged.
                    Dim sysstr As String = strs(4).Substring(11)
                    AccountingLinkMain.txt_test.Text += "FAILED - " & sysstr.Substring(0, sysstr.Length - 10) & vbNewLine
                    AccountingLinkMain.txttoadd = "talreVo Test Failed: " & sysstr.Substring(0, sysstr.Length - 10)
                    writeLogToTalreVo("", "Error", AccountingLinkMain.txttoadd)
                    test_talrevo = False
                    Exit Try
                End If

                Dim counterInt As Int64 = 0
                Dim strline As String
                ' Walks the lines once. A "<Company>" line starts a record whose next line may
                ' hold the name; otherwise one more line is skipped. Scanning then continues to
                ' the line holding "</ID>", and the outer loop resumes from there.
                Do Until counterInt >= strs.Length
                    strline = strs(counterInt)
                    If InStr(strline, "<Company>") <> 0 Then
                        counterInt = counterInt + 1
                        If InStr(strs(counterInt), "</CompanyName>") <> 0 Then
                            ' The name sits between the first ">" and the next "<" found from
                            ' index 13, the length of "<CompanyName>". For
                            ' "<CompanyName>Acme</CompanyName>", ">" is at 12 and "<" at 17, so
                            ' Substring(13, 4) gives "Acme".
                            AccountingLinkMain.company_Name(company_count) = strs(counterInt).Substring(strs(counterInt).IndexOf(">") + 1, strs(counterInt).IndexOf("<", 13) - strs(counterInt).IndexOf(">") - 1)
                        Else
                            counterInt = counterInt + 1
                        End If
                        ' If no later line contains "</ID>", the index runs past the array and the
                        ' resulting exception ends the test in the general Catch.
                        Do
                            counterInt = counterInt + 1
                        Loop Until InStr(strs(counterInt), "</ID>") <> 0
                        ' The same slicing with the search starting at 5. For "<ID>42</ID>", ">"
                        ' is at 3 and "<" at 6, so Substring(4, 2) gives "42".
                        AccountingLinkMain.company_ID_Array(company_count) = strs(counterInt).Substring(strs(counterInt).IndexOf(">") + 1, strs(counterInt).IndexOf("<", 5) - strs(counterInt).IndexOf(">") - 1)

                        company_count += 1
                    Else
                        counterInt = counterInt + 1
                    End If
                Loop

                ' Exactly one company sets the name label; the multi-company branch below lists
                ' the names instead and leaves the label alone.
                If company_count = 1 Then
                    AccountingLinkMain.txt_test.Text += "SUCCESS - connected to " & remove_tags(AccountingLinkMain.company_Name(0), False) & vbNewLine
                    writeLogToTalreVo("", "Info", "talreVo Test Success: " & remove_tags(AccountingLinkMain.company_Name(0), False), 9)
                    AccountingLinkMain.lbl_talrevo_company_name.Text = remove_tags(AccountingLinkMain.company_Name(0), False)
                End If

                If company_count > 1 Then
                    AccountingLinkMain.txt_test.Text += "SUCCESS - Multiple companies found:" & vbNewLine
                    writeLogToTalreVo("", "Info", "talreVo Test Success: Multiple companies found", 9)
                    Dim short_loop As Int16
                    For short_loop = 0 To company_count - 1
                        AccountingLinkMain.txt_test.Text += remove_tags(AccountingLinkMain.company_Name(short_loop), False) & ", "
                        AccountingLinkMain.txttoadd = short_loop.ToString & ": " & remove_tags(AccountingLinkMain.company_Name(short_loop), False) & vbNewLine
                    Next
                    ' Trims the final ", " as in the JSON branch.
                    AccountingLinkMain.txt_test.Text = AccountingLinkMain.txt_test.Text.Substring(0, AccountingLinkMain.txt_test.Text.Length - 2)
                    AccountingLinkMain.txt_test.Text += vbNewLine
                End If
            End If
        Catch ex As WebException

            AccountingLinkMain.txt_test.Text += "FAILED " & ex.Message & vbNewLine
            AccountingLinkMain.txttoadd = "talreVo Test Failed: " & ex.Message & " Host: " & AccountingLinkMain.txt_talrevo_server.Text
            writeLogToTalreVo("", "Error", AccountingLinkMain.txttoadd)
            test_talrevo = False

        Catch ex As UriFormatException

            AccountingLinkMain.txt_test.Text += "FAILED " & ex.Message & vbNewLine
            AccountingLinkMain.txttoadd = "talreVo Test Failed: " & ex.Message & " Host: " & AccountingLinkMain.txt_talrevo_server.Text
            writeLogToTalreVo("", "Error", AccountingLinkMain.txttoadd)
            test_talrevo = False

        Catch ex As Exception

            AccountingLinkMain.txt_test.Text += "FAILED " & ex.Message & vbNewLine
            AccountingLinkMain.txttoadd = "talreVo Test Failed: " & ex.Message & " Host: " & AccountingLinkMain.txt_talrevo_server.Text
            writeLogToTalreVo("", "Error", AccountingLinkMain.txttoadd)
            test_talrevo = False

        End Try
    End Function
    ''' <summary>
    ''' Appends one timestamped line to the log file and, on the UI thread, to txt_history. result
    ''' selects the bracketed tag; values outside 0 to 10 add no tag. A failure to write shows a
    ''' message box instead of throwing, and the function always returns True.
    ''' </summary>
    Function writeLogToTalreVo(ByVal reference As String, ByVal type As String, ByVal message As String, Optional ByVal result As Integer = 0, Optional ByVal linenumber As String = "")
        Try

            Dim chk_filename As String = getLogFileName()

            ' The file name from getLogFileName is put under Log_file_Dir with a ".log" extension,
            ' so Log_file_Dir must end with a path separator.
            chk_filename = AccountingLinkMain.Log_file_Dir & chk_filename & ".log"

            'create string to write out
            Dim writeOut As String = ""
            ' prepend and writeOut are both empty here, so each case yields just its tag followed
            ' by a space.
            Dim prepend As String = ""
            Select Case result
                Case 0
                    writeOut = "[error] " & prepend & writeOut
                Case 1
                    writeOut = "[tran_success] " & prepend & writeOut
                Case 2
                    writeOut = "[warning] " & prepend & writeOut
                Case 3
                    writeOut = "[tran_fail] " & prepend & writeOut
                Case 4
                    writeOut = "[tran_ver_success] " & prepend & writeOut
                Case 5
                    writeOut = "[tran_ver_fail] " & prepend & writeOut
                Case 6
                    writeOut = "[tran_flag_success] " & prepend & writeOut
                Case 7
                    writeOut = "[tran_flag_fail] " & prepend & writeOut
                Case 8
                    writeOut = "[app_warning] " & prepend & writeOut
                Case 9
                    writeOut = "[app_info] " & prepend & writeOut
                Case 10
                    writeOut = "[debug] " & prepend & writeOut
            End Select
            ' With result 9 and type "Info", the line begins "<timestamp> :: [app_info]  :: Info
            ' :: " followed by the message.
            writeOut = Now & " :: " & writeOut & " :: " & type & " :: "

            If reference <> "" Then writeOut = writeOut & " (" & reference & ") :: "
            writeOut = writeOut & message

            ' txt_history is only touched when no invoke is required, so calls from other threads
            ' still reach the file but skip the on-screen history.
            If Not AccountingLinkMain.InvokeRequired Then AccountingLinkMain.txt_history.AppendText(writeOut & vbNewLine)

            ' True opens the file for appending, creating it if absent. The writer is closed at
            ' once, so each call opens and releases the file.
            Dim objWriter As New System.IO.StreamWriter(chk_filename, True)
            objWriter.WriteLine(writeOut)
            objWriter.Close()

        Catch e As Exception
            MsgBox("Warning: Unable to save the log file." & vbNewLine.ToString & e.Message)
        End Try

        Return True

    End Function
    ''' <summary>
    ''' Posts one request and returns the raw reply text, or "" after any exception. With V11 the
    ''' body is JSON built from procedure and optionals and sent with HTTP credentials. Otherwise
    ''' the body is the XML in rhonda, and the reply goes through remove_tags before being returned.
    ''' </summary>
    Public Function getsimPROResponse(ByVal rhonda As System.IO.MemoryStream, Optional ByVal useWeb2 As Boolean = False, Optional ByVal otherHost As String = "", Optional ByVal procedure As String = "", Optional ByVal optionals As IList(Of ExtraList) = Nothing, Optional ByVal sendCompanyID As Boolean = True, Optional ByVal isTest As Boolean = False, Optional ByVal supressErrors As Boolean = False)

        Try

            Dim sendData As Byte()
            Dim host As String
            host = AccountingLinkMain.webaddress

            If AccountingLinkMain.V11 Then host = host & "/api/" Else host = host & "/staff/interface/"

            ' otherHost replaces webaddress entirely and always uses https, keeping the same path
            ' suffix as the default host.
            If otherHost <> "" Then
                If AccountingLinkMain.V11 Then
                    host = "https://" & otherHost.ToString & "/api/"
                Else
                    host = "https://" & otherHost.ToString & "/staff/interface/"
                End If
            End If

            Dim sendString As String
            sendString = ""
            If AccountingLinkMain.V11 Then

                ' The query string is added after any otherHost substitution, so it applies to
                ' both hosts.
                host = host & "?input=json"

                Dim sb As New StringBuilder
                Dim sw As StringWriter
                Dim Writer As JsonWriter
                Dim json As String

                sw = New StringWriter()
                Writer = New JsonTextWriter(sw)
                Writer.Formatting = Newtonsoft.Json.Formatting.Indented

                ' The body has the shape {"method": procedure, "params": {...}}, with one property
                ' per entry in optionals.
                Writer.WriteStartObject()
                Writer.WritePropertyName("method")
                Writer.WriteValue(procedure)

                Writer.WritePropertyName("params")
                Writer.WriteStartObject()
                If Not optionals Is Nothing Then
                    For Each opt As ExtraList In optionals
                        ' A "CompanyID" entry ignores its own value and always sends company_ID
                        ' converted to an integer. CInt throws if company_ID is not numeric, and
                        ' the Catch then returns "".
                        If opt.key = "CompanyID" Then
                            Writer.WritePropertyName("CompanyID")
                            Writer.WriteValue(CInt(AccountingLinkMain.company_ID))
                        Else
                            ' The type string must match one of these names exactly; an entry with
                            ' any other type is left out of params.
                            Select Case opt.type
                                Case "Integer"
                                    Writer.WritePropertyName(opt.key)
                                    Writer.WriteValue(CInt(opt.value))
                                Case "String"
                                    Writer.WritePropertyName(opt.key)
                                    Writer.WriteValue(CStr(opt.value))
                                Case "Double"
                                    Writer.WritePropertyName(opt.key)
                                    Writer.WriteValue(CDbl(opt.value))
                                Case "Boolean"
                                    Writer.WritePropertyName(opt.key)
                                    Writer.WriteValue(CBool(opt.value))
                                Case "Array"
                                    Writer.WritePropertyName(opt.key)
                                    ' The value is split on "|" and each part is written as a JSON
                                    ' string, so "1|2|3" becomes ["1","2","3"].
                                    Dim arylist As String = opt.value.ToString()
                                    Dim listArr() As String
                                    listArr = arylist.Split("|"c)
                                    Writer.WriteStartArray()
                                    Dim xList As String
                                    For Each xList In listArr
                                        Writer.WriteValue(xList)
                                    Next
                                    Writer.WriteEndArray()
                            End Select

                        End If
                    Next
                End If
                Writer.WriteEndObject()

                ' Closes the outer object opened at the start; the params object was already
                ' closed just above.
                Writer.WriteEnd()
                json = sw.GetStringBuilder().ToString()
                sw.Close()
                Writer.Flush()

                sendString = json
                ' The string "10" is converted to the Integer parameter, giving the "[debug]" tag.
                If AccountingLinkMain.debug Then writeLogToTalreVo("", "", "Message Sent: " & sendString & vbNewLine, "10")

            Else

                Dim temp_body As String = ""

                ' ASCII decoding turns each non-ASCII byte into "?", so the UTF-8 byte order mark
                ' that XmlWriter writes by default appears as "???", which is removed here. Any
                ' other "???" in the body is removed too.
                temp_body = System.Text.Encoding.ASCII.GetString(rhonda.ToArray())
                temp_body = temp_body.Replace("???", "")

                ' The pattern masks the password before logging; Singleline lets ".*?" match
                ' across line breaks inside the Pass element.
                If AccountingLinkMain.debug Then write_debug("    XML Request: " & Regex.Replace(temp_body, "<Pass>.*?</Pass>", "<Pass>***</Pass>", RegexOptions.Singleline))
                sendString = temp_body

            End If

            Dim httpRequest As System.Net.WebRequest = System.Net.WebRequest.Create(host)

            ' Only the JSON API gets HTTP credentials; the XML path already carries User and Pass
            ' in its body.
            If AccountingLinkMain.V11 Then
                Dim talrevo_Credentials As New NetworkCredential
                talrevo_Credentials.UserName = AccountingLinkMain.txt_talrevo_username.Text
                talrevo_Credentials.Password = AccountingLinkMain.txt_talrevo_password.Text
                httpRequest.Credentials = talrevo_Credentials
            End If

            httpRequest.Method = "POST"
            If AccountingLinkMain.V11 Then
                httpRequest.ContentType = "application/json"
            Else
                httpRequest.ContentType = "text/xml"
            End If

            If AccountingLinkMain.V11 Then
                sendData = System.Text.Encoding.UTF8.GetBytes(sendString)
            Else
                ' ASCII encoding sends any non-ASCII character in the XML as "?".
                sendData = System.Text.Encoding.ASCII.GetBytes(sendString)
            End If


            httpRequest.Timeout = 1200000 '20 minutes

            If AccountingLinkMain.cb_proxy.Checked Then
                Dim talrevoProxy As WebProxy

                If AccountingLinkMain.txt_proxyport.Text <> "" Then
                    ' A non-numeric port makes CInt throw, which ends in the Catch below with an
                    ' empty return.
                    talrevoProxy = New System.Net.WebProxy(AccountingLinkMain.txt_proxy.Text, CInt(AccountingLinkMain.txt_proxyport.Text))
                Else
                    ' Without a port, the address string alone is used, and True bypasses the
                    ' proxy for local addresses.
                    talrevoProxy = New System.Net.WebProxy(AccountingLinkMain.txt_proxy.Text, True)
                End If

                ' Proxy credentials are attached only when both the user name and password boxes
                ' are filled.
                If AccountingLinkMain.txt_proxyUN.Text <> "" And AccountingLinkMain.txt_proxyPass.Text <> "" Then
                    Dim talreVoCreds As New NetworkCredential(AccountingLinkMain.txt_proxyUN.Text, AccountingLinkMain.txt_proxyPass.Text)
                    talrevoProxy.Credentials = talreVoCreds
                End If

                httpRequest.Proxy = talrevoProxy
            End If

            ' ContentLength must be set before GetRequestStream and must equal the number of bytes
            ' written next.
            httpRequest.ContentLength = sendData.Length

            Dim SendstreamData As System.IO.Stream = httpRequest.GetRequestStream()
            SendstreamData.Write(sendData, 0, sendData.Length)
            SendstreamData.Close()

            ' GetResponse throws WebException on HTTP error statuses such as 401; that is what the
            ' 401 test in the Catch relies on.
            Dim httpResponse As System.Net.WebResponse = httpRequest.GetResponse()

            'Read Response

            If AccountingLinkMain.V11 Then

                Dim reader As New StreamReader(httpResponse.GetResponseStream, System.Text.Encoding.UTF8)

                Dim output As String = reader.ReadToEnd()
                httpResponse.Close()
                Return output

            Else

                Dim reader As New StreamReader(httpResponse.GetResponseStream, System.Text.Encoding.ASCII)

                Dim output As String = reader.ReadToEnd()
                httpResponse.Close()
                output = remove_tags(output, True)
                Return output
            End If

        Catch ex As Exception

            ' supressErrors only skips the log line; the 401 notice below is still shown.
            If Not supressErrors Then
                AccountingLinkMain.txttoadd = "Error getting response from talreVo: " & ex.Message
                writeLogToTalreVo("", "Error", AccountingLinkMain.txttoadd)
            End If

            ' The 401 case is recognized from the exception message text. isTest sends the notice
            ' to txt_test instead of a modal message box.
            If ex.Message.IndexOf("(401) Unauthorized") >= 0 Then
                If isTest Then
                    AccountingLinkMain.txt_test.AppendText("talreVo Authentication Details are Invalid.  Please check your username and password." & vbCrLf)
                Else
                    MsgBox("talreVo Authentication Details are Invalid.  Please check your username and password.")
                End If

            End If

            ' Callers treat "" as failure, as test_talrevo does before parsing.
            Return ""

        End Try

    End Function
End Class
