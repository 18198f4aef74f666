Partial Public Class Search_Data
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Walks each accounts-payable card in supplierData. A card whose category checkbox
    ''' (contractors or suppliers) is unchecked is dropped and the running counts are lowered. Every
    ''' other card becomes one INSERT into Import_Supplier_Cards, which is stored with its grid row
    ''' in dgv_view_data and not executed here. A card that uses the default purchase tax code when
    ''' none is set aborts the whole run.
    ''' </summary>
    Sub process_suppliers_v11(ByVal supplierData As IList(Of AccPayResult))
        If AccountingLinkMain.debug Then common.write_debug("Start Process Suppliers and Contractors")
        Dim total As Integer = 0
        ' An empty list skips the loop entirely, so no label update or grid row happens; a Nothing
        ' list would throw on Count before this guard helps.
        If supplierData.Count > 0 Then
            For Each result In supplierData
                Dim namevalue As New Collections.Specialized.NameValueCollection
                Dim accpaycardtype As String = result.Type
                Dim contactType As String = ""
                Dim purchaseDelivery As String = "A"
                ' The contractor test runs first and uses a substring match. A type containing
                ' "Contractor" is dropped whenever contractors are unchecked, whatever the
                ' supplier checkbox says.
                If Not AccountingLinkMain.cb_contractors.Checked And accpaycardtype.Contains("Contractor") Then
                    ' Both the per-type count and datatotalcount are lowered so the totals match
                    ' only the cards that reach the grid.
                    AccountingLinkMain.xml_contractor_count -= 1
                    datatotalcount -= 1
                ElseIf Not AccountingLinkMain.cb_suppliers.Checked And accpaycardtype.Contains("Supplier") Then
                    AccountingLinkMain.xml_supplier_count -= 1
                    datatotalcount -= 1
                Else
                    ' total counts only the cards actually turned into rows; it is passed to
                    ' update_label at the end of each iteration.
                    total += 1
                    ' Every "CON" and "SUP" anywhere in the ID is removed before the prefix is
                    ' re-added, so incoming IDs with or without a prefix end the same. For
                    ' example, "SUP123" and "123" both become "SUP123" for a Supplier. Replace
                    ' removes inner occurrences too, so "CONSUP5" becomes "5".
                    result.AccPayContactID = result.AccPayContactID.Replace("CON", "").Replace("SUP", "")
                    ' This test is exact equality, unlike the Contains tests above, so any type
                    ' other than exactly "Supplier" takes the CON branch. The bare ID without a
                    ' prefix is what gets recorded in supplierIDs or contractorIDs.
                    If accpaycardtype = "Supplier" Then
                        AccountingLinkMain.supplierIDs.Add(result.AccPayContactID)
                        result.AccPayContactID = "SUP" + result.AccPayContactID
                    Else
                        AccountingLinkMain.contractorIDs.Add(result.AccPayContactID)
                        result.AccPayContactID = "CON" + result.AccPayContactID
                    End If

                    Dim mailaddress As New Collections.Specialized.NameValueCollection
                    ' myobAddressFormat returns the address lines as Address1 to Address4 plus a
                    ' "warning" entry. Warnings pile up in contactType, which ends up in the grid
                    ' note; address warnings are appended without a trailing newline.
                    mailaddress = myobAddressFormat(result.MailAddress, "Mailing")
                    If Not mailaddress("warning") = "" Then contactType &= mailaddress("warning")
                    Dim siteaddress As New Collections.Specialized.NameValueCollection
                    siteaddress = myobAddressFormat(result.HomeAddress, "Site")
                    If Not siteaddress("warning") = "" Then contactType &= siteaddress("warning")
                    Dim pTerms As New Collections.Specialized.NameValueCollection
                    ' getPaymentTerms turns the term value and its type into the two strings later
                    ' written to the PaymentIsDue and BalanceDueDays columns.
                    pTerms = getPaymentTerms(result.PaymentTerm, result.PaymentTermType)
                    Dim BalanceDueDays = pTerms("BalanceDueDays")
                    Dim PaymentIsDue = pTerms("PaymentIsDue")
                    Dim ABN As New Collections.Specialized.NameValueCollection
                    ' The formatted ABN replaces result.TaxNumber, so the blank test and the value
                    ' written at the tax column both use the reformatted text rather than the raw
                    ' input.
                    ABN = formatABN(result.TaxNumber)
                    result.TaxNumber = ABN("newValue")
                    If Not ABN("warning") = "" Then contactType &= ABN("warning") & vbNewLine
                    Dim bsb As New Collections.Specialized.NameValueCollection
                    bsb = formatBSB(result.BSB)
                    result.BSB = bsb("newValue")
                    If Not bsb("warning") = "" Then contactType &= bsb("warning") & vbNewLine
                    Dim accountNo As New Collections.Specialized.NameValueCollection
                    ' The account-number formatter's newValue may be "Invalid", a value the
                    ' AccountNumber column test below refuses to write in either blanks mode.
                    accountNo = formatAccountNo(result.AccountNo)
                    result.AccountNo = accountNo("newValue")
                    If Not accountNo("warning") = "" Then contactType &= accountNo("warning") & vbNewLine
                    Dim indivudual As Object = "N"
                    Dim isIndividual As Boolean = False
                    Dim firstName As String = ""
                    Dim lastName As String = ""
                    Try
                        ' A name counts as "Last, First" only when a comma sits after the first
                        ' character and splitting on spaces yields exactly two parts. For example,
                        ' "Smith, John" gives a comma at 5, parts "Smith," and "John", so
                        ' firstName = "John" and lastName = "Smith". "Smith,John" (one part) and
                        ' "Van Dyke, Jo" (three parts) stay company names.
                        Dim delimiter = result.AccPayContactName.IndexOf(",")
                        If delimiter > 0 AndAlso Split(result.AccPayContactName, " ").Length = 2 Then
                            ' The names are split whatever this checkbox says, but they are used
                            ' only when isIndividual is set here.
                            If AccountingLinkMain.cb_individual.Checked Then
                                isIndividual = True
                            End If
                            ' Substring skips the comma and the one space assumed to follow it.
                            firstName = result.AccPayContactName.Substring(delimiter + 2)
                            lastName = result.AccPayContactName.Substring(0, delimiter)
                        End If
                    Catch ex As Exception
                    End Try
                    Dim shouldIncludeBlanks As Boolean = True
                    Dim delimit = ", "
                    ' The column list and value list are built in lockstep. Every branch appends a
                    ' name and its quoted value together, each followed by ", ", so positions
                    ' always line up.
                    Dim columns = "insert into Import_Supplier_Cards ("
                    Dim outString As String = ""
                    Dim values = ") values ("
                    Dim outValues As String = ""
                    Dim finish = ")"
                    ' With skip-blanks checked, each optional column is emitted only when its
                    ' value is non-empty. Unchecked, every optional column is written even if
                    ' empty. Each test below reduces to shouldIncludeBlanks Or value <> "".
                    If AccountingLinkMain.cb_skipblanks.Checked Then
                        shouldIncludeBlanks = False
                    End If
                    ' An individual's name goes into FirstName and CoLastName. A company's full
                    ' name goes into CoLastName alone. Either way CoLastName is always present.
                    If isIndividual Then
                        outString &= "FirstName" & delimit
                        outValues = outValues & "'" & common.fix_sql(common.remove_tags(firstName, False)) & "'" & delimit
                        outString &= "CoLastName" & delimit
                        outValues = outValues & "'" & common.fix_sql(common.remove_tags(lastName, False)) & "'" & delimit
                    Else
                        outString &= "CoLastName" & delimit
                        outValues = outValues & "'" & common.fix_sql(common.remove_tags(result.AccPayContactName, False)) & "'" & delimit
                    End If
                    ' The Address1 columns take the mailing address and mail suburb, state,
                    ' postcode and country. The Address2 columns further down take the site
                    ' address and home fields.
                    If shouldIncludeBlanks Or (Not shouldIncludeBlanks And Not mailaddress("Address1") = "") Then
                        outString &= "Address1AddressLine1" & delimit
                        outValues = outValues & "'" & common.fix_sql(common.remove_tags(mailaddress("Address1"), False)) & "'" & delimit
                    End If
                    If shouldIncludeBlanks Or (Not shouldIncludeBlanks And Not mailaddress("Address2") = "") Then
                        outString &= "Address1AddressLine2" & delimit
                        outValues = outValues & "'" & common.fix_sql(common.remove_tags(mailaddress("Address2"), False)) & "'" & delimit
                    End If
                    If shouldIncludeBlanks Or (Not shouldIncludeBlanks And Not mailaddress("Address3") = "") Then
                        outString &= "Address1AddressLine3" & delimit
                        outValues = outValues & "'" & common.fix_sql(common.remove_tags(mailaddress("Address3"), False)) & "'" & delimit
                    End If
                    If shouldIncludeBlanks Or (Not shouldIncludeBlanks And Not mailaddress("Address4") = "") Then
                        outString &= "Address1AddressLine4" & delimit
                        outValues = outValues & "'" & common.fix_sql(common.remove_tags(mailaddress("Address4"), False)) & "'" & delimit
                    End If
                    If shouldIncludeBlanks Or (Not shouldIncludeBlanks And Not result.MailSuburb = "") Then
                        outString &= "Address1City" & delimit
                        outValues = outValues & "'" & common.fix_sql(common.remove_tags(result.MailSuburb, False)) & "'" & delimit
                    End If
                    If shouldIncludeBlanks Or (Not shouldIncludeBlanks And Not result.MailState = "") Then
                        outString &= "Address1State" & delimit
                        outValues = outValues & "'" & common.fix_sql(common.remove_tags(result.MailState, False)) & "'" & delimit
                    End If
                    If shouldIncludeBlanks Or (Not shouldIncludeBlanks And Not result.MailPostcode = "") Then
                        outString &= "Address1PostCode" & delimit
                        ' Postcode, country, phone and fax go through fix_sql only, without
                        ' remove_tags, unlike the text fields around them.
                        outValues = outValues & "'" & common.fix_sql(result.MailPostcode) & "'" & delimit
                    End If
                    If shouldIncludeBlanks Or (Not shouldIncludeBlanks And Not result.MailCountry = "") Then
                        outString &= "Address1Country" & delimit
                        outValues = outValues & "'" & common.fix_sql(result.MailCountry) & "'" & delimit
                    End If
                    If shouldIncludeBlanks Or (Not shouldIncludeBlanks And Not result.Phone1 = "") Then
                        outString &= "Address1Phone1" & delimit
                        outValues = outValues & "'" & common.fix_sql(result.Phone1) & "'" & delimit
                    End If
                    If shouldIncludeBlanks Or (Not shouldIncludeBlanks And Not result.Fax = "") Then
                        outString &= "Address1Fax" & delimit
                        outValues = outValues & "'" & common.fix_sql(result.Fax) & "'" & delimit
                    End If
                    If shouldIncludeBlanks Or (Not shouldIncludeBlanks And Not result.Email = "") Then
                        outString &= "Address1Email" & delimit
                        outValues = outValues & "'" & common.fix_sql(common.remove_tags(result.Email, False)) & "'" & delimit
                    End If
                    If shouldIncludeBlanks Or (Not shouldIncludeBlanks And Not result.Website = "") Then
                        outString &= "Address1Website" & delimit
                        outValues = outValues & "'" & common.fix_sql(common.remove_tags(result.Website, False)) & "'" & delimit
                    End If

                    If shouldIncludeBlanks Or (Not shouldIncludeBlanks And Not siteaddress("Address1") = "") Then
                        outString &= "Address2AddressLine1" & delimit
                        outValues = outValues & "'" & common.fix_sql(common.remove_tags(siteaddress("Address1"), False)) & "'" & delimit
                    End If
                    If shouldIncludeBlanks Or (Not shouldIncludeBlanks And Not siteaddress("Address2") = "") Then
                        outString &= "Address2AddressLine2" & delimit
                        outValues = outValues & "'" & common.fix_sql(common.remove_tags(siteaddress("Address2"), False)) & "'" & delimit
                    End If
                    If shouldIncludeBlanks Or (Not shouldIncludeBlanks And Not siteaddress("Address3") = "") Then
                        outString &= "Address2AddressLine3" & delimit
                        outValues = outValues & "'" & common.fix_sql(common.remove_tags(siteaddress("Address3"), False)) & "'" & delimit
                    End If
                    If shouldIncludeBlanks Or (Not shouldIncludeBlanks And Not siteaddress("Address4") = "") Then
                        outString &= "Address2AddressLine4" & delimit
                        outValues = outValues & "'" & common.fix_sql(common.remove_tags(siteaddress("Address4"), False)) & "'" & delimit
                    End If
                    If shouldIncludeBlanks Or (Not shouldIncludeBlanks And Not result.HomeSuburb = "") Then
                        outString &= "Address2City" & delimit
                        outValues = outValues & "'" & common.fix_sql(common.remove_tags(result.HomeSuburb, False)) & "'" & delimit
                    End If
                    If shouldIncludeBlanks Or (Not shouldIncludeBlanks And Not result.HomeState = "") Then
                        outString &= "Address2State" & delimit
                        outValues = outValues & "'" & common.fix_sql(common.remove_tags(result.HomeState, False)) & "'" & delimit
                    End If
                    If shouldIncludeBlanks Or (Not shouldIncludeBlanks And Not result.HomePostcode = "") Then
                        outString &= "Address2PostCode" & delimit
                        outValues = outValues & "'" & common.fix_sql(result.HomePostcode) & "'" & delimit
                    End If

                    If shouldIncludeBlanks Or (Not shouldIncludeBlanks And Not result.Notes = "") Then
                        outString &= "Notes" & delimit
                        ' Line breaks are handled by replace_enters before tags are removed and
                        ' the value is escaped.
                        outValues = outValues & "'" & common.fix_sql(common.remove_tags(replace_enters(result.Notes), False)) & "'" & delimit
                    End If
                    If shouldIncludeBlanks Or (Not shouldIncludeBlanks And Not result.TaxNumber = "") Then
                        ' Only a globalCountry of exactly "NZ" writes TaxIDNumber. Any other
                        ' value, including empty, writes ABN. The BSB block below chooses
                        ' BankAndBranch or BSB by the same rule.
                        If AccountingLinkMain.globalCountry = "NZ" Then
                            outString &= "TaxIDNumber" & delimit
                            outValues = outValues & "'" & common.fix_sql(result.TaxNumber) & "'" & delimit
                        Else
                            outString &= "ABN" & delimit
                            outValues = outValues & "'" & common.fix_sql(result.TaxNumber) & "'" & delimit
                        End If
                    End If

                    ' CardID is written unconditionally with the prefixed ID. Together with
                    ' CoLastName, this guarantees both lists are non-empty when the trailing
                    ' separator is cut below.
                    outString &= "CardID" & delimit
                    outValues = outValues & "'" & common.fix_sql(result.AccPayContactID) & "'" & delimit

                    If shouldIncludeBlanks Or (Not shouldIncludeBlanks And Not PaymentIsDue = "") Then
                        outString &= "PaymentIsDue" & delimit
                        outValues = outValues & "'" & PaymentIsDue & "'" & delimit
                    End If
                    If shouldIncludeBlanks Or (Not shouldIncludeBlanks And Not BalanceDueDays = "") Then
                        outString &= "BalanceDueDays" & delimit
                        outValues = outValues & "'" & BalanceDueDays & "'" & delimit
                    End If
                    ' Blank handling here has an extra rule: "Invalid" is never written. An empty
                    ' number is still written when blanks are included.
                    If (shouldIncludeBlanks And Not result.AccountNo = "Invalid") Or (Not shouldIncludeBlanks And Not result.AccountNo = "" And Not result.AccountNo = "Invalid") Then
                        outString &= "AccountNumber" & delimit
                        outValues = outValues & "'" & common.fix_sql(common.remove_tags(result.AccountNo, False)) & "'" & delimit
                    End If
                    If shouldIncludeBlanks Or (Not shouldIncludeBlanks And Not result.AccountName = "") Then
                        outString &= "AccountName" & delimit
                        outValues = outValues & "'" & common.fix_sql(common.remove_tags(result.AccountName, False)) & "'" & delimit
                    End If
                    If shouldIncludeBlanks Or (Not shouldIncludeBlanks And Not result.BSB = "") Then
                        If AccountingLinkMain.globalCountry = "NZ" Then
                            outString &= "BankAndBranch" & delimit
                            outValues = outValues & "'" & common.fix_sql(common.remove_tags(result.BSB, False)) & "'" & delimit
                        Else
                            outString &= "BSB" & delimit
                            outValues = outValues & "'" & common.fix_sql(common.remove_tags(result.BSB, False)) & "'" & delimit
                        End If
                    End If
                    ' A Tax value of "1" marks a card using the default purchase tax code, which
                    ' must come from tb_taxIncPurchase.
                    If result.Tax = "1" Then
                        If AccountingLinkMain.tb_taxIncPurchase.Text = "" Then
                            AccountingLinkMain.txttoadd = "Cannot Continue.  A transaction using the Default Purchase Tax Code has been found, but the Default Purchase Tax Code has not being set on the setup page. "
                            MsgBox(AccountingLinkMain.txttoadd, MsgBoxStyle.OkCancel, "Cannot Continue, No Default Purchase Tax Code")
                            common.writeLogToTalreVo("", "Error", AccountingLinkMain.txttoadd, 0, "")
                            ' stopme is set and the method exits whichever message-box button is
                            ' pressed. Rows already added for earlier cards stay in the grid, and
                            ' later cards are not processed.
                            AccountingLinkMain.stopme = True
                            Exit Sub
                        Else
                            outString &= "TaxCode" & delimit
                            ' The tax code is written straight from the text box, not through
                            ' fix_sql or remove_tags.
                            outValues = outValues & "'" & AccountingLinkMain.tb_taxIncPurchase.Text & "'" & delimit
                        End If
                    End If
                    ' purchaseDelivery is always "A", so this column is written in both blanks
                    ' modes.
                    If shouldIncludeBlanks Or (Not shouldIncludeBlanks And Not purchaseDelivery = "") Then
                        outString &= "PurchaseDelivery" & delimit
                        outValues = outValues & "'" & purchaseDelivery & "'" & delimit
                    End If
                    ' CurrencyCode is written only when multiple currencies are enabled, and then
                    ' subject to the usual blank rule.
                    If AccountingLinkMain.cb_multiple_currencies.Checked Then
                        If shouldIncludeBlanks Or (Not shouldIncludeBlanks And Not result.Currency = "") Then
                            outString &= "CurrencyCode" & delimit
                            outValues = outValues & "'" & common.fix_sql(common.remove_tags(result.Currency, False)) & "'" & delimit
                        End If
                    End If

                    ' Drops the final ", " (two characters) left by the last appended column and
                    ' value.
                    outString = outString.Substring(0, outString.Length - 2)
                    outValues = outValues.Substring(0, outValues.Length - 2)

                    Dim sql = ""
                    sql = columns & outString & values & outValues & finish

                    ' The grid note is the cleaned name plus any collected warnings on following
                    ' lines. TrimEnd removes the newline left by the last warning.
                    Dim thenote As String = common.remove_tags(result.AccPayContactName, False)
                    If Not contactType = "" Then thenote &= vbNewLine & contactType.TrimEnd
                    ' The finished SQL travels with the row inside namevalue, together with the
                    ' JSON and identity fields. isIndividual is stored as the text "True" or
                    ' "False".
                    namevalue.Add("SQL", sql)
                    namevalue.Add("JSON", result.json)
                    namevalue.Add("isIndividual", isIndividual)
                    namevalue.Add("Name", result.AccPayContactName)
                    namevalue.Add("RecordNumber", result.AccPayContactID)
                    namevalue.Add("Type", accpaycardtype)
                    ' namevalue is placed in the row itself so the statement stays attached to the
                    ' card it was built from.
                    AccountingLinkMain.dgv_view_data.Rows.Add(accpaycardtype, thenote, True, False, result.AccPayContactID, namevalue, "B")
                    ' Logs one "Downloaded" entry per card, labelled with the cleaned name and
                    ' prefixed ID.
                    common.writeLogToTalreVo(common.remove_tags(result.AccPayContactName, False) & " - " & result.AccPayContactID, accpaycardtype, "Downloaded", 1, "")
                    update_label(True, total)
                    ' DoEvents lets the form repaint and handle input between cards, so the label
                    ' and grid update during long lists.
                    System.Windows.Forms.Application.DoEvents()
                End If
            Next
        End If

    End Sub
End Class
