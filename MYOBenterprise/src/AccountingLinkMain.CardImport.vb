Imports System
Imports System.Collections.Generic
Imports System.IO
Imports System.Net
Imports System.Xml
Imports System.Windows

Imports System.Linq
Imports System.Text
Imports System.Runtime.Serialization.Json
Imports IniParser
Imports Microsoft.Win32
Imports Newtonsoft
Imports Newtonsoft.Json
Imports System.Drawing

Imports System.Net.Security


Partial Public Class AccountingLinkMain
    Inherits System.Windows.Forms.Form

#Region "V11 Serialization"


    ''' <summary>
    ''' Inserts one supplier remotely and returns its new card ID, or an empty string when the
    ''' insert fails. When V11 is set, the supplier is sent as a JSON body with method
    ''' SupplierInsert, posted to v11WebAddress. Otherwise it is sent as an XML Tasks document
    ''' through common.getsimPROResponse. totalSuppliersExported is passed ByRef and goes up by one
    ''' only on a success path, so a caller looping over suppliers gets a running count. No return
    ''' type is declared, so the result comes back as an Object holding a String. Network and parse
    ''' exceptions are not caught here and reach the caller.
    ''' </summary>
    Public Function doSupplierImportIntosimPRO(ByVal thisSupplier As MYOBSupplier, ByVal v11WebAddress As String, ByRef totalSuppliersExported As Integer)
        Dim newCardID As String = ""
        Dim response As String = ""
        Dim requestToSend As String = ""

        If V11 Then
            Dim stringWriter As New StringWriter()
            Dim sb As New StringBuilder()
            Dim writer As JsonWriter = New JsonTextWriter(stringWriter)
            writer.Formatting = Newtonsoft.Json.Formatting.Indented
            writer.WriteStartObject()
            writer.WritePropertyName("method")
            writer.WriteValue("SupplierInsert")
            writer.WritePropertyName("params")
            writer.WriteStartObject()
            writer.WritePropertyName("CompanyID")
            ' CInt turns company_ID into a JSON number, so a non-numeric company_ID throws before
            ' any request is built or sent.
            writer.WriteValue(CInt(company_ID))
            writer.WritePropertyName("SupplierDetails")
            writer.WriteStartObject()
            writer.WritePropertyName("SupplierName")
            writer.WriteValue(thisSupplier.Name)

            ' Without Address1, the mail, home, phone, fax, email and website properties are left
            ' out of the JSON entirely rather than sent as nulls.
            If Not thisSupplier.Address1 Is Nothing Then
                'If home address exists, write in home address fields
                writer.WritePropertyName("MailAddress")
                ' The mail set and the home set carry the same FormattedAddress and Address1
                ' values, so both addresses end up identical on the remote record.
                writer.WriteValue(thisSupplier.FormattedAddress)
                writer.WritePropertyName("MailSuburb")
                writer.WriteValue(thisSupplier.Address1.City)
                writer.WritePropertyName("MailState")
                writer.WriteValue(thisSupplier.Address1.State)
                writer.WritePropertyName("MailPostcode")
                writer.WriteValue(thisSupplier.Address1.PostCode)
                writer.WritePropertyName("MailCountry")
                writer.WriteValue(thisSupplier.Address1.Country)

                writer.WritePropertyName("HomeAddress")
                writer.WriteValue(thisSupplier.FormattedAddress)
                writer.WritePropertyName("HomeSuburb")
                writer.WriteValue(thisSupplier.Address1.City)
                writer.WritePropertyName("HomeState")
                writer.WriteValue(thisSupplier.Address1.State)
                writer.WritePropertyName("HomePostcode")
                writer.WriteValue(thisSupplier.Address1.PostCode)
                writer.WritePropertyName("HomeCountry")
                writer.WriteValue(thisSupplier.Address1.Country)

                writer.WritePropertyName("Phone1")
                writer.WriteValue(thisSupplier.Address1.Phone1)
                writer.WritePropertyName("Fax")
                writer.WriteValue(thisSupplier.Address1.Fax)
                writer.WritePropertyName("Email")
                writer.WriteValue(thisSupplier.Address1.Email)
                writer.WritePropertyName("Website")
                writer.WriteValue(thisSupplier.Address1.WWW)
            End If

            ' Tax number and bank details are written whether or not an address exists. A Nothing
            ' value here is written by the JSON writer as null.
            writer.WritePropertyName("TaxNumber")
            writer.WriteValue(thisSupplier.ABN)

            writer.WritePropertyName("AccountName")
            writer.WriteValue(thisSupplier.BankAccountName)
            writer.WritePropertyName("BSB")
            writer.WriteValue(thisSupplier.BSB)
            writer.WritePropertyName("AccountNo")
            writer.WriteValue(thisSupplier.BankAccountNumber)

            writer.WriteEndObject()
            writer.WriteEndObject()
            ' WriteEnd closes the outermost object, so the body has the shape {"method": ...,
            ' "params": {"CompanyID": ..., "SupplierDetails": {...}}}.
            writer.WriteEnd()
            Dim output As String = stringWriter.GetStringBuilder().ToString()
            stringWriter.Close()

            writer.Flush()
            requestToSend = output


            ' The request credentials come from the user name and password text boxes on the form,
            ' not from the talrevo_user and talrevo_pass fields that the XML path sends.
            Dim myReq As WebRequest = WebRequest.Create(v11WebAddress)
            Dim credential As New System.Net.NetworkCredential
            credential.UserName = txt_talrevo_username.Text
            credential.Password = txt_talrevo_password.Text
            myReq.Credentials = credential
            myReq.Method = "POST"
            If V11 Then
                myReq.ContentType = "application/json"
            Else
                myReq.ContentType = "text/xml"
            End If

            Dim data As Array
            If V11 Then
                ' The UTF-8 byte count, not the string length, becomes ContentLength below. For
                ' example, a name with one accented letter needs two bytes for that letter.
                data = Encoding.UTF8.GetBytes(requestToSend)
            Else
                data = Encoding.ASCII.GetBytes(requestToSend)
            End If
            ' Timeout is in milliseconds, so getting the request stream or the response waits up
            ' to 110 seconds before throwing.
            myReq.Timeout = 110000

            If cb_proxy.Checked = True Then
                ' Create an instance of the WebProxy class, and pass it the address of the server.
                Dim myProxy As WebProxy
                ' With a port, the proxy is built from host and port, and a non-numeric port makes
                ' CInt throw. Without a port, txt_proxy alone is the address and local addresses
                ' bypass the proxy.
                If txt_proxyport.Text <> "" Then
                    myProxy = New WebProxy(txt_proxy.Text, CInt(txt_proxyport.Text))
                Else
                    myProxy = New WebProxy(txt_proxy.Text, True)
                End If

                ' If a user name and password are required, set the appropriate fields of the proxy.
                If (txt_proxyUN.Text <> "") And (txt_proxyPass.Text <> "") Then
                    myProxy.Credentials = New NetworkCredential(txt_proxyUN.Text, txt_proxyPass.Text)
                End If

                ' Set the proxy to be used for the current request.
                myReq.Proxy = myProxy
            End If

            ' Write the data to the Request Stream.
            myReq.ContentLength = data.Length
            ' The whole body is written in one call, and closing the stream completes it before
            ' GetResponse asks for the reply.
            Dim newStream As Stream = myReq.GetRequestStream()
            newStream.Write(data, 0, data.Length)
            newStream.Close()

            'read the response
            Dim myResp As WebResponse = myReq.GetResponse()
            ' The reply is decoded as UTF-8 whatever charset the server declares.
            Dim streamReader = New StreamReader(myResp.GetResponseStream(), Encoding.UTF8)
            response = streamReader.ReadToEnd()
            myResp.Close()
            ' An empty reply counts as a failure: it is logged as an error, the count is unchanged
            ' and "" is returned.
            If response <> "" Then
                ' JObject.Parse throws on a reply that is not a JSON object, such as an HTML error
                ' page, and that exception leaves this method.
                Dim jsonObj As Linq.JObject = Linq.JObject.Parse(response)
                Dim jsonToken As Linq.JToken = jsonObj.Item("result")

                ' Success needs a "result" member that is present and not null. Its text becomes
                ' the ID with a SUP prefix, so a result of 57 gives "SUP57". A reply without a
                ' usable result is logged with its full text.
                If jsonToken IsNot Nothing AndAlso jsonToken.Type <> Linq.JTokenType.Null Then
                    newCardID = "SUP" & jsonToken.ToString
                    totalSuppliersExported = totalSuppliersExported + 1
                Else
                    txttoadd = "Error getting response from talreVo: " + response
                    ' Failures on this path are logged at level 0 with no card name. The XML path
                    ' below instead logs at level 3 under the supplier's name and also writes to
                    ' the progress box.
                    common.writeLogToTalreVo("", "Error", txttoadd, 0, "")
                End If
            Else
                txttoadd = "Error getting response from talreVo: No Response Returned"
                common.writeLogToTalreVo("", "Error", txttoadd, 0, "")
            End If
        Else
            ' ServicePointManager.ServerCertificateValidationCallback is process-wide, so this
            ' assignment affects every later HTTPS request in the program, not just this one.
            System.Net.ServicePointManager.ServerCertificateValidationCallback = AddressOf ValidateCertificate

            'OLD CODE
            'Build xml string
            Dim ms As New MemoryStream
            ' The XML document is built in memory. writer.Close below flushes it into ms, which
            ' must happen before ms is handed to getsimPROResponse.
            Dim writer As XmlWriter = XmlWriter.Create(ms)
            writer.WriteStartElement("Tasks")
            writer.WriteStartElement("Login")
            writer.WriteElementString("User", talrevo_user)
            writer.WriteElementString("Pass", talrevo_pass)
            ' set_for decides where CompanyID goes. "L" or "S" puts simprolite_ID inside Login,
            ' "E" puts company_ID inside InsertSupplier, and any other value sends no CompanyID at
            ' all.
            If set_for = "L" Or set_for = "S" Then
                writer.WriteElementString("CompanyID", simprolite_ID)
            End If
            writer.WriteEndElement()

            writer.WriteStartElement("InsertSupplier")
            If set_for = "E" Then
                writer.WriteElementString("CompanyID", company_ID)
            End If
            ' The supplier's name is sent in the CompanyName element.
            writer.WriteElementString("CompanyName", thisSupplier.Name)

            If Not thisSupplier.Address1 Is Nothing Then
                'If home address exists, write in home address fields
                writer.WriteElementString("MailAddress", thisSupplier.FormattedAddress)
                writer.WriteElementString("MailSuburb", thisSupplier.Address1.City)
                writer.WriteElementString("MailState", thisSupplier.Address1.State)
                writer.WriteElementString("MailPostCode", thisSupplier.Address1.PostCode)

                writer.WriteElementString("HomeAddress", thisSupplier.FormattedAddress)
                writer.WriteElementString("HomeSuburb", thisSupplier.Address1.City)
                writer.WriteElementString("HomeState", thisSupplier.Address1.State)
                writer.WriteElementString("HomePostCode", thisSupplier.Address1.PostCode)
                ' Unlike the JSON path, the XML path has a single Country element, adds Mobile
                ' taken from Phone3 and sends no website.
                writer.WriteElementString("Country", thisSupplier.Address1.Country)

                writer.WriteElementString("Phone1", thisSupplier.Address1.Phone1)
                writer.WriteElementString("Mobile", thisSupplier.Address1.Phone3)
                writer.WriteElementString("Fax", thisSupplier.Address1.Fax)
                writer.WriteElementString("Email", thisSupplier.Address1.Email)
            End If

            'write in bank account details
            writer.WriteElementString("ABN", thisSupplier.ABN)
            writer.WriteElementString("AccountName", thisSupplier.BankAccountName)
            writer.WriteElementString("BSB", thisSupplier.BSB)
            writer.WriteElementString("AccountNo", thisSupplier.BankAccountNumber)

            writer.WriteEndElement()
            writer.WriteEndElement()

            writer.Close()

            response = common.getsimPROResponse(ms, False, "", "", Nothing, True, False, False)
            ' Everything before the first "<" is dropped so LoadXml receives text that starts with
            ' markup. A reply containing no "<" makes IndexOf return -1, and Substring then
            ' throws.
            response = response.Substring(response.IndexOf("<"))

            response = common.remove_tags(response, True)
            ' Only an ampersand with a space on each side is escaped. For example, "Smith & Sons"
            ' becomes "Smith &amp; Sons", while "Smith&Sons" is left as it is and LoadXml would
            ' reject it.
            response = Replace(response, " & ", " &amp; ")

            Dim responseDoc As New XmlDocument
            responseDoc.LoadXml(response)
            Dim xnList As Xml.XmlNodeList = responseDoc.GetElementsByTagName("Errors")
            ' Any Errors element marks the insert as failed, whatever else the reply holds.
            If xnList.Count > 0 Then
                'has error message(s)
                Dim xnCurrent As Xml.XmlNode = xnList.Item(0)
                ' The "//Error" path searches the whole document, not only the nodes under
                ' xnCurrent.
                Dim xnErrorList As Xml.XmlNodeList = xnCurrent.SelectNodes("//Error")
                Dim results As Integer = 0
                Dim errormessage As String = ""
                ' Each pass overwrites errormessage, so only the last Message is reported. Errors
                ' "A" then "B" give "B".
                While results < xnErrorList.Count
                    Dim thisID As Xml.XmlNode
                    If Not xnErrorList(results).SelectSingleNode("./Message") Is Nothing Then
                        thisID = xnErrorList(results).SelectSingleNode("./Message")
                        errormessage = thisID.InnerText
                    End If
                    results = results + 1
                End While
                lbl_import_status.Text = "ERROR: Import of Supplier " & thisSupplier.Name & " Not Successful"
                ' DoEvents lets the status label repaint while the import runs on the UI thread.
                Application.DoEvents()

                errormessage = "ERROR: Supplier: " & thisSupplier.Name & " - Not Successful. " & errormessage & ""
                initial_import_progress.AppendText(errormessage & vbNewLine)
                txttoadd = "Initial Import: " & errormessage
                ' The failure goes to the remote log at level 3 under the supplier's name and is
                ' also written to the local import log.
                common.writeLogToTalreVo(thisSupplier.Name, "MYOB Supplier", txttoadd, 3, "")
                common.write_importlog(errormessage)
            Else
                ' With no Errors element, the reply must contain InsertSupplier. Without it,
                ' Item(0) is Nothing and the SelectNodes call throws.
                xnList = responseDoc.GetElementsByTagName("InsertSupplier")
                Dim xnCurrent As Xml.XmlNode = xnList.Item(0)
                Dim xnStatusList As Xml.XmlNodeList = xnCurrent.SelectNodes("//Status")
                Dim status As Integer = 0
                ' The last Status that holds an ID wins, and the XML path adds no prefix to it. If
                ' no Status has an ID, newCardID stays "" but the count below still rises.
                While status < xnStatusList.Count
                    Dim SupplierID As Xml.XmlNode
                    If Not xnStatusList(status).SelectSingleNode("./ID") Is Nothing Then
                        SupplierID = xnStatusList(status).SelectSingleNode("./ID")
                        newCardID = SupplierID.InnerText
                    End If
                    status = status + 1
                End While

                totalSuppliersExported = totalSuppliersExported + 1
            End If
        End If

        Return newCardID
    End Function

    ''' <summary>
    ''' Inserts one employee remotely and returns its new card ID, or "" on failure, in the same two
    ''' ways as doSupplierImportIntosimPRO. When V11 is set it posts EmployeeInsert as JSON;
    ''' otherwise it sends an InsertEmployee element in an XML Tasks document. JSON IDs get an EMP
    ''' prefix, so a result of 8 gives "EMP8". totalEmployeesExported rises by one only on a success
    ''' path. Employees carry a tax file number and optional dates, and the two paths send different
    ''' address fields.
    ''' </summary>
    Public Function doEmployeeImportIntosimPRO(ByVal thisEmployee As MYOBEmployee, ByVal v11WebAddress As String, ByRef totalEmployeesExported As Integer)
        Dim newCardID As String = ""
        Dim response As String = ""
        Dim requestToSend As String = ""

        If V11 Then
            Dim stringWriter As New StringWriter()
            Dim sb As New StringBuilder()
            Dim writer As JsonWriter = New JsonTextWriter(stringWriter)
            writer.Formatting = Newtonsoft.Json.Formatting.Indented
            writer.WriteStartObject()
            writer.WritePropertyName("method")
            writer.WriteValue("EmployeeInsert")
            writer.WritePropertyName("params")
            writer.WriteStartObject()
            writer.WritePropertyName("CompanyID")
            writer.WriteValue(CInt(company_ID))
            writer.WritePropertyName("EmployeeDetails")
            writer.WriteStartObject()
            writer.WritePropertyName("EmployeeName")
            writer.WriteValue(thisEmployee.Name)

            ' For an employee, the JSON body carries only home address fields, with no mail
            ' address and no website.
            If Not thisEmployee.Address1 Is Nothing Then
                'If home address exists, write in home address fields

                writer.WritePropertyName("HomeAddress")
                writer.WriteValue(thisEmployee.FormattedAddress)
                writer.WritePropertyName("HomeSuburb")
                writer.WriteValue(thisEmployee.Address1.City)
                writer.WritePropertyName("HomeState")
                writer.WriteValue(thisEmployee.Address1.State)
                writer.WritePropertyName("HomePostcode")
                writer.WriteValue(thisEmployee.Address1.PostCode)
                writer.WritePropertyName("HomeCountry")
                writer.WriteValue(thisEmployee.Address1.Country)

                writer.WritePropertyName("Phone1")
                writer.WriteValue(thisEmployee.Address1.Phone1)
                writer.WritePropertyName("Fax")
                writer.WriteValue(thisEmployee.Address1.Fax)
                writer.WritePropertyName("Email")
                writer.WriteValue(thisEmployee.Address1.Email)
            End If

            writer.WritePropertyName("TaxFileNo")
            writer.WriteValue(thisEmployee.TaxFileNumber)
            writer.WritePropertyName("AccountName")
            writer.WriteValue(thisEmployee.BankAccountName)
            writer.WritePropertyName("BSB")
            writer.WriteValue(thisEmployee.BSB)
            writer.WritePropertyName("AccountNo")
            writer.WriteValue(thisEmployee.BankAccountNumber)

            ' In Visual Basic a Nothing string compares equal to "", so a missing or empty
            ' StartDate leaves DateOfCommencement out of the body. Any other date text is sent as
            ' given, without reformatting.
            If Not thisEmployee.StartDate = "" Then
                writer.WritePropertyName("DateOfCommencement")
                writer.WriteValue(thisEmployee.StartDate)
            End If
            If Not thisEmployee.DateofBirth = "" Then
                writer.WritePropertyName("DateOfBirth")
                writer.WriteValue(thisEmployee.DateofBirth)
            End If

            writer.WriteEndObject()
            writer.WriteEndObject()
            writer.WriteEnd()
            Dim output As String = stringWriter.GetStringBuilder().ToString()
            stringWriter.Close()

            writer.Flush()
            requestToSend = output

            Dim myReq As WebRequest = WebRequest.Create(v11WebAddress)
            Dim credential As New System.Net.NetworkCredential
            credential.UserName = txt_talrevo_username.Text
            credential.Password = txt_talrevo_password.Text
            myReq.Credentials = credential
            myReq.Method = "POST"
            If V11 Then
                myReq.ContentType = "application/json"
            Else
                myReq.ContentType = "text/xml"
            End If

            Dim data As Array
            If V11 Then
                data = Encoding.UTF8.GetBytes(requestToSend)
            Else
                data = Encoding.ASCII.GetBytes(requestToSend)
            End If
            ' The same 110-second limit as the supplier path applies to both the request stream
            ' and the response.
            myReq.Timeout = 110000

            If cb_proxy.Checked = True Then
                ' Create an instance of the WebProxy class, and pass it the address of the server.
                Dim myProxy As WebProxy
                If txt_proxyport.Text <> "" Then
                    myProxy = New WebProxy(txt_proxy.Text, CInt(txt_proxyport.Text))
                Else
                    myProxy = New WebProxy(txt_proxy.Text, True)
                End If

                ' If a user name and password are required, set the appropriate fields of the proxy.
                If (txt_proxyUN.Text <> "") And (txt_proxyPass.Text <> "") Then
                    myProxy.Credentials = New NetworkCredential(txt_proxyUN.Text, txt_proxyPass.Text)
                End If

                ' Set the proxy to be used for the current request.
                myReq.Proxy = myProxy
            End If


            ' Write the data to the Request Stream.
            myReq.ContentLength = data.Length
            Dim newStream As Stream = myReq.GetRequestStream()
            newStream.Write(data, 0, data.Length)
            newStream.Close()


            'read the response
            Dim myResp As WebResponse = myReq.GetResponse()
            Dim streamReader = New StreamReader(myResp.GetResponseStream(), Encoding.UTF8)
            response = streamReader.ReadToEnd()
            myResp.Close()
            If response <> "" Then
                Dim jsonObj As Linq.JObject = Linq.JObject.Parse(response)
                Dim jsonToken As Linq.JToken = jsonObj.Item("result")

                ' As for suppliers, a non-null result is required. Otherwise the count stays
                ' unchanged, "" is returned and the reply text is logged at level 0.
                If jsonToken IsNot Nothing AndAlso jsonToken.Type <> Linq.JTokenType.Null Then
                    newCardID = "EMP" & jsonToken.ToString
                    totalEmployeesExported = totalEmployeesExported + 1
                Else
                    txttoadd = "Error getting response from talreVo: " + response
                    common.writeLogToTalreVo("", "Error", txttoadd, 0, "")
                End If
            Else
                txttoadd = "Error getting response from talreVo: No Response Returned"
                common.writeLogToTalreVo("", "Error", txttoadd, 0, "")
            End If
        Else
            ' This assigns the same process-wide certificate callback as the supplier path.
            System.Net.ServicePointManager.ServerCertificateValidationCallback = AddressOf ValidateCertificate

            'OLD CODE

            'Build xml string
            Dim ms As New MemoryStream
            Dim writer As XmlWriter = XmlWriter.Create(ms)
            writer.WriteStartElement("Tasks")
            writer.WriteStartElement("Login")
            writer.WriteElementString("User", talrevo_user)
            writer.WriteElementString("Pass", talrevo_pass)
            ' The same set_for rule as for suppliers decides whether CompanyID goes in Login, in
            ' InsertEmployee, or nowhere.
            If set_for = "L" Or set_for = "S" Then
                writer.WriteElementString("CompanyID", simprolite_ID)
            End If
            writer.WriteEndElement()

            writer.WriteStartElement("InsertEmployee")
            If set_for = "E" Then
                writer.WriteElementString("CompanyID", company_ID)
            End If
            ' The employee's name is sent in the CompanyName element.
            writer.WriteElementString("CompanyName", thisEmployee.Name)

            ' The XML employee path sends only mail address fields, while the JSON employee path
            ' sends only home address fields.
            If Not thisEmployee.Address1 Is Nothing Then
                'If home address exists, write in home address fields
                writer.WriteElementString("MailAddress", thisEmployee.FormattedAddress)
                writer.WriteElementString("MailSuburb", thisEmployee.Address1.City)
                writer.WriteElementString("MailState", thisEmployee.Address1.State)
                writer.WriteElementString("MailPostCode", thisEmployee.Address1.PostCode)
                writer.WriteElementString("Country", thisEmployee.Address1.Country)

                writer.WriteElementString("Phone1", thisEmployee.Address1.Phone1)
                writer.WriteElementString("Mobile", thisEmployee.Address1.Phone3)
                writer.WriteElementString("Fax", thisEmployee.Address1.Fax)
                writer.WriteElementString("Email", thisEmployee.Address1.Email)
            End If

            'write in bank account details
            writer.WriteElementString("TaxFileNo", thisEmployee.TaxFileNumber)
            writer.WriteElementString("AccountName", thisEmployee.BankAccountName)
            writer.WriteElementString("BSB", thisEmployee.BSB)
            writer.WriteElementString("AccountNo", thisEmployee.BankAccountNumber)

            ' DOC and DOB are the XML names for the commencement date and the date of birth. Each
            ' is left out when empty or Nothing.
            If Not thisEmployee.StartDate = "" Then
                writer.WriteElementString("DOC", thisEmployee.StartDate)
            End If
            If Not thisEmployee.DateofBirth = "" Then
                writer.WriteElementString("DOB", thisEmployee.DateofBirth)
            End If

            writer.WriteEndElement()
            writer.WriteEndElement()

            writer.Close()

            ' Response handling from here matches the supplier path. Text before the first "<" is
            ' cut, " & " is escaped, and an Errors element means failure.
            response = common.getsimPROResponse(ms, False, "", "", Nothing, True, False, False)
            response = response.Substring(response.IndexOf("<"))

            response = common.remove_tags(response, True)
            response = Replace(response, " & ", " &amp; ")

            Dim responseDoc As New XmlDocument
            responseDoc.LoadXml(response)
            Dim xnList As Xml.XmlNodeList = responseDoc.GetElementsByTagName("Errors")
            If xnList.Count > 0 Then
                'has error message(s)
                Dim xnCurrent As Xml.XmlNode = xnList.Item(0)
                Dim xnErrorList As Xml.XmlNodeList = xnCurrent.SelectNodes("//Error")
                Dim results As Integer = 0
                Dim errormessage As String = ""
                ' Only the last Message found survives the loop and appears in the reported error.
                While results < xnErrorList.Count
                    Dim thisID As Xml.XmlNode
                    If Not xnErrorList(results).SelectSingleNode("./Message") Is Nothing Then
                        thisID = xnErrorList(results).SelectSingleNode("./Message")
                        errormessage = thisID.InnerText
                    End If
                    results = results + 1
                End While
                lbl_import_status.Text = "ERROR: Import of Employee " & thisEmployee.Name & " Not Successful"
                Application.DoEvents()

                errormessage = "ERROR: Employee: " & thisEmployee.Name & " - Not Successful. " & errormessage & ""
                initial_import_progress.AppendText(errormessage & vbNewLine)
                txttoadd = "Initial Import: " & errormessage
                common.writeLogToTalreVo(thisEmployee.Name, "MYOB Employee", txttoadd, 3, "")
                common.write_importlog(errormessage)
            Else
                ' Success requires an InsertEmployee element. The last Status ID found becomes the
                ' card ID without a prefix, and the count rises even if no ID was found.
                xnList = responseDoc.GetElementsByTagName("InsertEmployee")
                Dim xnCurrent As Xml.XmlNode = xnList.Item(0)
                Dim xnStatusList As Xml.XmlNodeList = xnCurrent.SelectNodes("//Status")
                Dim status As Integer = 0
                While status < xnStatusList.Count
                    Dim SupplierID As Xml.XmlNode
                    If Not xnStatusList(status).SelectSingleNode("./ID") Is Nothing Then
                        SupplierID = xnStatusList(status).SelectSingleNode("./ID")
                        newCardID = SupplierID.InnerText
                    End If
                    status = status + 1
                End While

                totalEmployeesExported = totalEmployeesExported + 1
            End If

        End If

        Return newCardID
    End Function

    ''' <summary>
    ''' Packs a record's RecordID, Name and old CardID, together with the new ID, into a
    ''' NewCardInfo. CardID is set only when thisID is non-empty, so a failed insert leaves it at
    ''' the type's default. With noOutput False, the outcome is also shown on the form and logged,
    ''' at level 1 for success and level 3 for failure. With noOutput True, nothing is shown or
    ''' logged. thisRecord is ByRef but is only read.
    ''' </summary>
    Public Function addNewClientCardID(ByRef thisRecord As MYOBCustomer, ByVal thisID As String, Optional ByVal noOutput As Boolean = False) As NewCardInfo
        'Accepts thisRecord, thisID and return the info in the NewCardInfo object

        Dim thisCard As New NewCardInfo
        thisCard.RecordID = thisRecord.RecordID
        thisCard.Name = thisRecord.Name
        thisCard.OldCardID = thisRecord.CardID

        If Not noOutput Then 'Avoid writing output when doing a replacement only
            If String.IsNullOrEmpty(thisID) = False Then
                thisCard.CardID = thisID
                lbl_import_status.Text = "Import of Client " & thisRecord.Name & " Successful"
                txttoadd = "Client: " & thisRecord.Name & " (CardID: " & thisID & ") - Successful"
                initial_import_progress.AppendText(txttoadd & vbNewLine)
                common.writeLogToTalreVo(thisRecord.Name, "MYOB Client", "Initial Import: " & txttoadd, 1, "")
                common.write_importlog(txttoadd)
            Else
                txttoadd = thisRecord.Name & " not imported into talreVo."
                initial_import_progress.AppendText(txttoadd & vbNewLine)
                common.writeLogToTalreVo(thisRecord.Name, "MYOB Client", "Initial Import: " & txttoadd, 3, "")
                common.write_importlog(txttoadd)
            End If
        Else
            If String.IsNullOrEmpty(thisID) = False Then
                thisCard.CardID = thisID
            End If
        End If

        Return thisCard
    End Function
    ''' <summary>
    ''' Works like addNewClientCardID with the same rules for suppliers. It declares no return type,
    ''' so the NewCardInfo comes back typed as Object.
    ''' </summary>
    Public Function addNewSupplierCardID(ByRef thisRecord As MYOBSupplier, ByVal thisID As String, Optional ByVal noOutput As Boolean = False)
        'Accepts thisRecord, thisID and return the info in the NewCardInfo object
        Dim thisCard As New NewCardInfo
        thisCard.RecordID = thisRecord.RecordID
        thisCard.Name = thisRecord.Name
        thisCard.OldCardID = thisRecord.CardID

        If Not noOutput Then 'Avoid writing output when doing a replacement only
            If String.IsNullOrEmpty(thisID) = False Then
                thisCard.CardID = thisID
                lbl_import_status.Text = "Import of Supplier " & thisRecord.Name & " Successful"
                txttoadd = "Supplier: " & thisRecord.Name & " (CardID: " & thisID & ") - Successful"
                initial_import_progress.AppendText(txttoadd & vbNewLine)
                common.writeLogToTalreVo(thisRecord.Name, "MYOB Supplier", "Initial Import: " & txttoadd, 1, "")
                common.write_importlog(txttoadd)
            Else
                txttoadd = thisRecord.Name & " not imported into talreVo."
                initial_import_progress.AppendText(txttoadd & vbNewLine)
                common.writeLogToTalreVo(thisRecord.Name, "MYOB Supplier", "Initial Import: " & txttoadd, 3, "")
                common.write_importlog(txttoadd)
            End If
        Else
            If String.IsNullOrEmpty(thisID) = False Then
                thisCard.CardID = thisID
            End If
        End If

        Return thisCard
    End Function
    ''' <summary>
    ''' Works like addNewClientCardID with the same rules for employees, and also returns its
    ''' NewCardInfo typed as Object.
    ''' </summary>
    Public Function addNewEmployeeCardID(ByRef thisRecord As MYOBEmployee, ByVal thisID As String, Optional ByVal noOutput As Boolean = False)
        'Accepts thisRecord, thisID and return the info in the NewCardInfo object
        Dim thisCard As New NewCardInfo
        thisCard.RecordID = thisRecord.RecordID
        thisCard.Name = thisRecord.Name
        thisCard.OldCardID = thisRecord.CardID

        If Not noOutput Then 'Avoid writing output when doing a replacement only
            If String.IsNullOrEmpty(thisID) = False Then
                thisCard.CardID = thisID
                lbl_import_status.Text = "Import of Employee " & thisRecord.Name & " Successful"
                txttoadd = "Employee: " & thisRecord.Name & " (CardID: " & thisID & ") - Successful"
                initial_import_progress.AppendText(txttoadd & vbNewLine)
                common.writeLogToTalreVo(thisRecord.Name, "MYOB Employee", "Initial Import: " & txttoadd, 1, "")
                common.write_importlog(txttoadd)
            Else
                txttoadd = thisRecord.Name & " not imported into talreVo."
                initial_import_progress.AppendText(txttoadd & vbNewLine)
                common.writeLogToTalreVo(thisRecord.Name, "MYOB Employee", "Initial Import: " & txttoadd, 3, "")
                common.write_importlog(txttoadd)
            End If
        Else
            If String.IsNullOrEmpty(thisID) = False Then
                thisCard.CardID = thisID
            End If
        End If

        Return thisCard
    End Function


    '######################

    Public Function searchClient(ByRef thisRecord As MYOBCustomer)
        ' Looks up a client by name when V11 is set and returns its contact ID. It returns "" when
        ' there is no exact match or when V11 is off. The first result whose AccRecContactName
        ' equals thisRecord.Name wins, so a search for "Smith" that returns "Smithers" and "Smith"
        ' accepts only "Smith". The ID is returned without any prefix, and the return type is
        ' Object.
        If V11 Then
            Dim searchResults As IList(Of AccRecResult)
            searchResults = common.get_xml_from_talreVo("Clients", thisRecord.Name, True, False, "", "", False, True, False, False, False, False)
            If searchResults.Count > 0 Then
                For Each searchResult In searchResults
                    'Search each result
                    If searchResult.AccRecContactName = thisRecord.Name Then
                        Return searchResult.AccRecContactID
                    End If
                    'Get only exact match
                Next
                ' Results that exist but contain no exact name match are treated the same as an
                ' empty result list.
                Return ""
            Else
                'no search result
                Return ""
            End If 'searchResults.count > 0
        End If

        Return ""
    End Function

    ''' <summary>
    ''' Uses the same rules as searchClient but compares AccPayContactName. It returns
    ''' AccPayContactID without the SUP prefix that the JSON insert path adds.
    ''' </summary>
    Public Function searchSupplier(ByRef thisRecord As MYOBSupplier)
        If V11 Then
            Dim searchResults As IList(Of AccPayResult)
            searchResults = common.get_xml_from_talreVo("Suppliers", thisRecord.Name, True, False, "", "", False, True, False, False, False, False)
            If searchResults.Count > 0 Then
                For Each searchResult In searchResults
                    'Search each result
                    If searchResult.AccPayContactName = thisRecord.Name Then
                        Return searchResult.AccPayContactID
                    End If
                    'Get only exact match
                Next
                Return ""
            Else
                'no search result
                Return ""
            End If 'searchResults.count > 0
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Uses the same rules as searchClient, but a match comes back prefixed with EMP. For example,
    ''' EmployeeID 8 gives "EMP8", the same form that doEmployeeImportIntosimPRO returns.
    ''' </summary>
    Public Function searchEmployee(ByRef thisRecord As MYOBEmployee)
        If V11 Then
            Dim searchResults As IList(Of EmployeeResult)
            searchResults = common.get_xml_from_talreVo("Employees", thisRecord.Name, True, False, "", "", False, True, False, False, False, False)
            If searchResults.Count > 0 Then
                For Each searchResult In searchResults
                    'Search each result
                    If searchResult.EmployeeName = thisRecord.Name Then
                        Return "EMP" & searchResult.EmployeeID
                    End If
                    'Get only exact match
                Next
                Return ""
            Else
                'no search result
                Return ""
            End If 'searchResults.count > 0
        End If
        Return ""
    End Function

#End Region

End Class
