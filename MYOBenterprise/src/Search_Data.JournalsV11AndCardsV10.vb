' Turns downloaded records into import work. Inventory journals become two-line general journal
' inserts, queued as rows in the main form's data grid. Client, supplier and contractor XML
' responses are parsed into result objects and handed on to the v11 processors. v10Flag posts an
' XML flag request for a single record. Shared state lives on AccountingLinkMain: the grid, the
' txttoadd message buffer, and settings such as country, ODBC mode and login details. Each
' processor catches its own exceptions and logs them through common.writeLogToTalreVo instead of
' rethrowing.
Imports System.IO
Imports System.Collections.Specialized
Partial Public Class Search_Data
    Inherits System.Windows.Forms.Form

#Region "V11"
    ''' <summary>
    ''' Validates each inventory journal. A valid journal gets an insert for Import_General_Journals
    ''' with an inventory-account line and a cost-of-goods line, plus a grid row that carries the
    ''' SQL. An invalid journal gets a pink, unselected row instead. An empty list adds nothing.
    ''' </summary>
    Public Sub process_inventory_journals_v11(ByVal inventoryJournalData As IList(Of InventoryJournalResult))

        If AccountingLinkMain.debug Then
            common.write_debug("Start Process Inventory Journals")
        End If

        ' counter counts every journal seen, valid or not, but update_label is called only for
        ' valid ones, so the shown count can skip numbers.
        Dim counter As Integer

        ' One Try wraps the whole loop, so an exception on any journal stops every journal after
        ' it and logs a single error. Rows already added stay in the grid.
        Try

            'Loop through all the new inventory journals
            counter = 0

            If inventoryJournalData.Count > 0 Then
                For Each jRes As InventoryJournalResult In inventoryJournalData
                    ' vals stays empty for invalid journals; valid ones fill it with the SQL, JSON
                    ' and RecordNumber keys.
                    Dim vals As New NameValueCollection

                    Dim warnings As String = ""

                    ' In V11 mode the number is rebuilt from JournalNo, so 42 becomes "IJ000042".
                    ' This means the empty-number check below can only fail when V11 is off.
                    If AccountingLinkMain.V11 Then jRes.JournalNoString = "IJ" + jRes.JournalNo.ToString.PadLeft(6, "0"c)

                    counter = counter + 1

                    ' Every check runs whatever earlier checks found, so strErrors lists all of a
                    ' journal's problems one per line, and each problem is also logged on its own.
                    Dim blnErrors As Boolean = False
                    Dim strErrors As String = ""

                    If jRes.JournalNoString = "" Then
                        AccountingLinkMain.txttoadd = "Inventory Journal (" & jRes.JournalNoString & ") Journal Number is empty"
                        common.writeLogToTalreVo("", "Validation Error", AccountingLinkMain.txttoadd, 3, "")
                        blnErrors = True
                        strErrors = strErrors & AccountingLinkMain.txttoadd & vbNewLine
                    End If
                    If jRes.DateIssued = "" Then
                        AccountingLinkMain.txttoadd = "Inventory Journal (" & jRes.JournalNoString & ") Date Issued is empty"
                        common.writeLogToTalreVo("", "Validation Error", AccountingLinkMain.txttoadd, 3, "")
                        blnErrors = True
                        strErrors = strErrors & AccountingLinkMain.txttoadd & vbNewLine
                    End If
                    If jRes.InventoryAccountNo = "" Then
                        AccountingLinkMain.txttoadd = "Inventory Journal (" & jRes.JournalNoString & ") Inventory Account Number is empty"
                        common.writeLogToTalreVo("", "Validation Error", AccountingLinkMain.txttoadd, 3, "")
                        blnErrors = True
                        strErrors = strErrors & AccountingLinkMain.txttoadd & vbNewLine
                    End If
                    ' The separator check runs only on a non-empty value, so an empty account
                    ' produces one message, not two.
                    If Not jRes.InventoryAccountNo.Contains("-") And Not jRes.InventoryAccountNo = "" Then
                        AccountingLinkMain.txttoadd = "Inventory Journal Account Number (" & jRes.InventoryAccountNo & ") for Inventory Journal (" & jRes.JournalNoString & ") not valid.  Must contian '-' seperator."
                        common.writeLogToTalreVo("", "Validation Error", AccountingLinkMain.txttoadd, 3, "")
                        blnErrors = True
                        strErrors = strErrors & AccountingLinkMain.txttoadd & vbNewLine
                    End If
                    If jRes.AccountNo = "" Then
                        AccountingLinkMain.txttoadd = "Inventory Journal (" & jRes.JournalNoString & ") Cost of Goods Sold Account Number is empty"
                        common.writeLogToTalreVo("", "Validation Error", AccountingLinkMain.txttoadd, 3, "")
                        blnErrors = True
                        strErrors = strErrors & AccountingLinkMain.txttoadd & vbNewLine
                    End If
                    If Not jRes.AccountNo.Contains("-") And Not jRes.AccountNo = "" Then
                        AccountingLinkMain.txttoadd = "Cost of Goods Sold Account Number (" & jRes.AccountNo & ") for Inventory Journal (" & jRes.JournalNoString & ") not valid.  Must contian '-' seperator."
                        common.writeLogToTalreVo("", "Validation Error", AccountingLinkMain.txttoadd, 3, "")
                        blnErrors = True
                        strErrors = strErrors & AccountingLinkMain.txttoadd & vbNewLine
                    End If
                    If jRes.Amount = "" Then
                        AccountingLinkMain.txttoadd = "Inventory Journal (" & jRes.JournalNoString & ") Amount is empty"
                        common.writeLogToTalreVo("", "Validation Error", AccountingLinkMain.txttoadd, 3, "")
                        blnErrors = True
                        strErrors = strErrors & AccountingLinkMain.txttoadd & vbNewLine
                    End If

                    Dim amt As Double
                    Dim amttakeoff As Double

                    ' Invalid rows go in with the first flag False and a pink message cell; cells
                    ' 2 and 3 are locked read-only here as they are for valid rows.
                    If blnErrors = True Then
                        AccountingLinkMain.dgv_view_data.Rows.Add("Invalid Inventory Journal", "Invalid Inventory Journal - Validation Error" & vbNewLine & strErrors.TrimEnd(), False, False, jRes.JournalNoString, vals, "J")
                        AccountingLinkMain.dgv_view_data.Rows(AccountingLinkMain.dgv_view_data.Rows.Count - 1).Cells(2).ReadOnly = True
                        AccountingLinkMain.dgv_view_data.Rows(AccountingLinkMain.dgv_view_data.Rows.Count - 1).Cells(3).ReadOnly = True
                        AccountingLinkMain.dgv_view_data.Rows(AccountingLinkMain.dgv_view_data.Rows.Count - 1).Cells(1).Style.BackColor = Color.LightPink
                        common.writeLogToTalreVo(jRes.JournalNoString, "Invalid Inventory Journal Downloaded", CStr(3), 0, "")
                    Else
                        'Clean-up
                        jRes.Description = common.remove_tags(jRes.Description.Replace(vbNewLine, " "), False)
                        ' The description has already had its tags removed and its line breaks
                        ' turned into spaces; here it is cut to 255 characters.
                        If jRes.Description.Length > 255 Then
                            jRes.Description = jRes.Description.Substring(0, 255)
                        End If
                        ' Hyphens are needed to pass validation but are stripped before the
                        ' insert, so "1-1300" is stored as "11300".
                        jRes.AccountNo = jRes.AccountNo.Replace("-", "")
                        jRes.InventoryAccountNo = jRes.InventoryAccountNo.Replace("-", "")

                        ' amt converts the Amount string implicitly, and amttakeoff gets the
                        ' opposite sign: for "150" amttakeoff is -150, and for "-150" it is 150.
                        amt = jRes.Amount
                        amttakeoff = 0
                        If InStr(jRes.Amount, "-") <> 0 Then
                            amttakeoff = jRes.Amount.Replace("-", "")
                        Else
                            amttakeoff = "-" & CDbl(jRes.Amount)
                        End If

                        ' negative decides which side (debit or credit) each of the two journal
                        ' lines posts to.
                        Dim negative As Boolean = False
                        If jRes.Amount.Contains("-") Then negative = True

                        '******************
                        'Fix Date
                        Dim dRes As New NameValueCollection
                        ' formatDate returns the converted date under "newValue" and any message
                        ' under "warning". A warning does not block the journal; it is appended to
                        ' the grid row text.
                        dRes = formatDate(jRes.DateIssued, False)
                        jRes.DateIssued = dRes.Get("newValue")
                        If dRes.Get("warning") <> "" Then
                            warnings = warnings & dRes.Get("warning") & vbNewLine
                        End If

                        '******************
                        'Make SQL Statement

                        Dim strSQL As String = ""

                        strSQL = "insert into Import_General_Journals " &
                            "(JournalNumber," &
                            "JournalDate," &
                            "Memo," &
                            "AccountNumber," &
                            "DebitExTaxAmount," &
                            "DebitIncTaxAmount," &
                            "CreditExTaxAmount," &
                            "CreditIncTaxAmount, "
                        ' The tax reporting column name depends on settings: NZ uses GSTReporting;
                        ' otherwise newGenODBC picks BASReporting and the rest GSTBASReporting.
                        ' Both lines set this column to "A".
                        If AccountingLinkMain.globalCountry = "NZ" Then
                            strSQL = strSQL & "GSTReporting"
                        Else
                            If AccountingLinkMain.newGenODBC Then
                                strSQL = strSQL & "BASReporting"
                            Else
                                strSQL = strSQL & "GSTBASReporting"
                            End If
                        End If
                        strSQL = strSQL & ") values ("

                        'OUT
                        strSQL = strSQL & "("
                        ' The first line posts to the inventory account. For Amount "150" it has
                        ' ex-tax debit 0 and credit 150.00. For "-150" it has debit 150.00 (sign
                        ' stripped) and credit 0. The inc-tax columns are always "0".
                        strSQL += "'" & common.fix_sql(jRes.JournalNoString) & "',"
                        strSQL += "'" & common.fix_sql(jRes.DateIssued) & "',"
                        strSQL += "'" & common.fix_sql(jRes.Description) & "',"
                        strSQL += "'" & common.fix_sql(common.remove_tags(If(negative = True, jRes.InventoryAccountNo, jRes.InventoryAccountNo), False)) & "',"
                        strSQL += "'" & common.fix_sql(common.remove_tags(If(negative = True, (amt).ToString("F2").Replace("-", ""), "0"), False)) & "',"
                        strSQL += "'" & common.fix_sql(common.remove_tags(If(negative = True, "0", "0"), False)) & "',"
                        strSQL += "'" & common.fix_sql(common.remove_tags(If(negative = True, "0", (amt).ToString("F2")), False)) & "',"
                        strSQL += "'" & common.fix_sql(common.remove_tags(If(negative = True, "0", "0"), False)) & "',"
                        strSQL += "'" & common.fix_sql(common.remove_tags("A", False)) & "'"
                        strSQL = strSQL & "),"

                        'IN
                        strSQL = strSQL & "("
                        ' The second line posts to the cost of goods sold account on the opposite
                        ' side. For "150", debit is 150.00, taken from amttakeoff -150 with the
                        ' sign stripped. For "-150", credit is 150.00. Each journal therefore
                        ' balances.
                        strSQL += "'" & common.fix_sql(jRes.JournalNoString) & "',"
                        strSQL += "'" & common.fix_sql(jRes.DateIssued) & "',"
                        strSQL += "'" & common.fix_sql(jRes.Description) & "',"
                        strSQL += "'" & common.fix_sql(common.remove_tags(If(negative = True, jRes.AccountNo, jRes.AccountNo), False)) & "',"
                        strSQL += "'" & common.fix_sql(common.remove_tags(If(negative = True, "0", (amttakeoff).ToString("F2").Replace("-", "")), False)) & "',"
                        strSQL += "'" & common.fix_sql(common.remove_tags(If(negative = True, "0", "0"), False)) & "',"
                        strSQL += "'" & common.fix_sql(common.remove_tags(If(negative = True, amttakeoff.ToString("F2"), "0"), False)) & "',"
                        strSQL += "'" & common.fix_sql(common.remove_tags(If(negative = True, "0", "0"), False)) & "',"
                        strSQL += "'" & common.fix_sql(common.remove_tags("A", False)) & "'"
                        strSQL = strSQL & ")"

                        strSQL = strSQL & ")"

                        ' The SQL is not run here. It travels with the grid row inside vals,
                        ' together with jRes.json and the record number.
                        vals.Add("SQL", strSQL)
                        vals.Add("JSON", jRes.json)
                        vals.Add("RecordNumber", jRes.JournalNoString)

                        ' Valid rows go in with the first flag True, so they are preselected for
                        ' import. Any date warnings are shown in the row text.
                        AccountingLinkMain.dgv_view_data.Rows.Add("Inventory", common.remove_tags(jRes.JournalNoString, False) & " " & jRes.DateIssued & " " & jRes.Description & If(warnings <> "", vbNewLine & warnings.TrimEnd(), ""), True, False, jRes.JournalNoString, vals, "J")
                        AccountingLinkMain.dgv_view_data.Rows(AccountingLinkMain.dgv_view_data.Rows.Count - 1).Cells(2).ReadOnly = True
                        AccountingLinkMain.dgv_view_data.Rows(AccountingLinkMain.dgv_view_data.Rows.Count - 1).Cells(3).ReadOnly = True

                        common.writeLogToTalreVo(jRes.JournalNoString, "Inventory Journal", "Downloaded", 1, "")

                        update_label(True, counter)

                        ' DoEvents lets the form repaint and respond between journals during a
                        ' long batch.
                        System.Windows.Forms.Application.DoEvents()
                    End If

                Next
            End If

        Catch ex As Exception
            AccountingLinkMain.txttoadd = "Error processing Inventory Journals: " & ex.Message
            common.writeLogToTalreVo("", "Error", AccountingLinkMain.txttoadd, 0, "")
        End Try

    End Sub
#End Region

#Region "Flag Record in TalreVo"
    ''' <summary>
    ''' Flags one record of the given type in talreVo over the XML API. Returns a NameValueCollection
    ''' with "Flagged" set to "1" or "0" and a message under "Warning".
    ''' </summary>
    Public Function v10Flag(ByVal type As String, ByVal [record] As String) As Object

        'When using the v10 integration with talreVo, need to flag the Invoice, Credit Note, and Pay Run after downloaded to API
        Dim nvp As NameValueCollection = New NameValueCollection
        ' Because of these defaults, any reply that lacks the success marker is reported as not
        ' flagged.
        nvp.Add("Flagged", CStr(0))
        nvp.Add("Warning", "")

        Dim api As MemoryStream = New MemoryStream
        Dim oReturn As String

        ' The request is Details containing Login (User, Pass, optional CompanyID) followed by a
        ' Flag element named after type, holding the ID. For example, "Invoice" produces
        ' FlagInvoice.
        Dim xmlWriter As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(api)
        xmlWriter.WriteStartElement("Details")

        xmlWriter.WriteStartElement("Login")
        xmlWriter.WriteElementString("User", AccountingLinkMain.talrevo_user)
        xmlWriter.WriteElementString("Pass", AccountingLinkMain.talrevo_pass)
        ' CompanyID goes under Login when set_for is "L" or "S", and under the flag element when
        ' it is "E". Any other value sends no CompanyID.
        If AccountingLinkMain.set_for = "L" Or AccountingLinkMain.set_for = "S" Then xmlWriter.WriteElementString("CompanyID", AccountingLinkMain.simprolite_ID)
        xmlWriter.WriteEndElement()

        xmlWriter.WriteStartElement("Flag" & type)
        xmlWriter.WriteElementString("ID", [record])
        If AccountingLinkMain.set_for = "E" Then xmlWriter.WriteElementString("CompanyID", AccountingLinkMain.company_ID)
        xmlWriter.WriteEndElement()

        xmlWriter.WriteEndElement()

        ' Closing the writer flushes the XML into api before the stream is passed to
        ' common.getsimPROResponse.
        xmlWriter.Close()

        oReturn = common.getsimPROResponse(api, False, "", "", Nothing, True, False, False)

        ' Success is decided by a plain text search for the marker; the reply is not parsed as
        ' XML.
        If InStr(oReturn, "<Type>Flag Updated</Type>") <> 0 Then
            nvp.Set("Flagged", "1")
            nvp.Set("Warning", type & ": " & [record] & " Flagged in talreVo")
        Else
            nvp.Set("Flagged", "0")
            nvp.Set("Warning", type & ": " & [record] & " NOT Flagged in talreVo")
        End If

        Return nvp

    End Function
#End Region

#Region "Accounts Receivable (Client)"
    ''' <summary>
    ''' Parses a Clients XML response into AccRecResult objects and hands the whole list to
    ''' process_client_v11 in a single call.
    ''' </summary>
    Public Sub process_clients2(server_response As String)

        If AccountingLinkMain.debug Then
            common.write_debug("Start Process Clients")
        End If

        server_response = common.remove_tags(server_response, True)

        ' Only ampersands with a space on both sides are escaped, as in "Smith & Sons". "A&B" is
        ' left unchanged and still reaches LoadXml as a bare ampersand.
        server_response = Replace(server_response, " & ", " &amp; ")

        Try

            Dim vResult As New AccRecResult
            Dim xmlDoc As New Xml.XmlDocument
            ' With XmlResolver set to Nothing, LoadXml does not fetch external DTDs or entities.
            xmlDoc.XmlResolver = Nothing
            xmlDoc.LoadXml(server_response)

            ' Only the first Clients element is taken. If there is none, doc is Nothing and
            ' SelectNodes throws, which the Catch logs. "//Client" is an absolute path, so it
            ' matches Client elements anywhere in the document, not only under doc.
            Dim oNode As Xml.XmlNodeList = xmlDoc.GetElementsByTagName("Clients")
            Dim doc As Xml.XmlNode = oNode.Item(0)
            Dim results As IList(Of AccRecResult) = New List(Of AccRecResult)
            For Each Item As Xml.XmlNode In doc.SelectNodes("//Client")
                Dim serializer As New System.Xml.Serialization.XmlSerializer(vResult.GetType)
                ' Renaming the root tag lets the XmlSerializer for AccRecResult read the element.
                ' The replace matches only a bare "<Client>" tag with no attributes.
                Dim temp As String = Item.OuterXml.Replace("<Client>", "<AccRecResult>").Replace("</Client>", "</AccRecResult>")
                vResult = serializer.Deserialize(New IO.StringReader(temp))

                ' json receives the renamed XML text of the element.
                vResult.json = temp
                results.Add(vResult)
            Next

            ' One client that fails to deserialise aborts the loop before this call, so no client
            ' from the response gets processed.
            process_client_v11(results)

        Catch ex As Exception
            AccountingLinkMain.txttoadd = "Error Processing Clients: " & ex.Message
            common.writeLogToTalreVo("", "Error", AccountingLinkMain.txttoadd, 0, "")
        End Try

    End Sub
#End Region

#Region "Accounts Payable (Supplier)"
    ''' <summary>
    ''' Follows the same flow as process_clients2, but for Supplier elements deserialised as
    ''' AccPayResult.
    ''' </summary>
    Public Sub process_suppliers2(server_response As String)

        If AccountingLinkMain.debug Then
            common.write_debug("Start Process Suppliers")
        End If

        server_response = common.remove_tags(server_response, True)
        server_response = Replace(server_response, " & ", " &amp; ")

        Try

            Dim vResult As New AccPayResult
            Dim xmlDoc As New Xml.XmlDocument
            xmlDoc.XmlResolver = Nothing
            xmlDoc.LoadXml(server_response)

            Dim oNode As Xml.XmlNodeList = xmlDoc.GetElementsByTagName("Suppliers")
            Dim doc As Xml.XmlNode = oNode.Item(0)
            Dim results As IList(Of AccPayResult) = New List(Of AccPayResult)
            For Each Item As Xml.XmlNode In doc.SelectNodes("//Supplier")
                Dim serializer As New System.Xml.Serialization.XmlSerializer(vResult.GetType)
                Dim temp As String = Item.OuterXml.Replace("<Supplier>", "<AccPayResult>").Replace("</Supplier>", "</AccPayResult>")
                vResult = serializer.Deserialize(New IO.StringReader(temp))
                vResult.json = temp
                ' Type records the origin, because suppliers and contractors share AccPayResult
                ' and both lists go to process_suppliers_v11.
                vResult.Type = "Supplier"
                results.Add(vResult)
            Next

            process_suppliers_v11(results)

        Catch ex As Exception
            AccountingLinkMain.txttoadd = "Error Processing Suppliers: " & ex.Message
            common.writeLogToTalreVo("", "Error", AccountingLinkMain.txttoadd, 0, "")
        End Try

    End Sub

    ''' <summary>
    ''' The contractor counterpart of process_suppliers2; it differs only in the element names and
    ''' in setting Type to "Contractor".
    ''' </summary>
    Public Sub process_contractors2(server_response As String)

        If AccountingLinkMain.debug Then
            common.write_debug("Start Process Contractors")
        End If

        server_response = common.remove_tags(server_response, True)
        server_response = Replace(server_response, " & ", " &amp; ")

        Try

            Dim vResult As New AccPayResult
            Dim xmlDoc As New Xml.XmlDocument
            xmlDoc.XmlResolver = Nothing
            xmlDoc.LoadXml(server_response)

            Dim oNode As Xml.XmlNodeList = xmlDoc.GetElementsByTagName("Contractors")
            Dim doc As Xml.XmlNode = oNode.Item(0)
            Dim results As IList(Of AccPayResult) = New List(Of AccPayResult)
            For Each Item As Xml.XmlNode In doc.SelectNodes("//Contractor")
                Dim serializer As New System.Xml.Serialization.XmlSerializer(vResult.GetType)
                Dim temp As String = Item.OuterXml.Replace("<Contractor>", "<AccPayResult>").Replace("</Contractor>", "</AccPayResult>")
                vResult = serializer.Deserialize(New IO.StringReader(temp))

                vResult.json = temp
                vResult.Type = "Contractor"

                results.Add(vResult)
            Next

            ' Contractors reuse the supplier processor, which can tell the two apart only by the
            ' Type set above.
            process_suppliers_v11(results)

        Catch ex As Exception
            AccountingLinkMain.txttoadd = "Error Processing Contractors: " & ex.Message
            common.writeLogToTalreVo("", "Error", AccountingLinkMain.txttoadd, 0, "")
        End Try

    End Sub
#End Region

End Class
