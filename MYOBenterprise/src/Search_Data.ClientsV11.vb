' Turns downloaded client records into rows of a review grid, and separately asks the remote
' service to flag a single record. process_client_v11 walks the clients once. For each one it
' prefixes the card ID in V11 mode, adds the ID to the shared AccountingLinkMain.clientIDs list,
' and runs the two addresses, the payment terms and the tax number through helpers. It then builds
' matching column and value lists for an insert into Import_Customer_Cards, and form checkboxes on
' AccountingLinkMain decide which columns appear. Helper warnings are collected and shown under
' the client name in the grid, while the SQL and raw JSON travel with the row. v11Flag shares no
' state with that loop: it posts one record to a "FlagList" command and returns a Flagged/Warning
' pair for the caller to report.
Partial Public Class Search_Data
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns a NameValueCollection with "Flagged" ("1" or "0") and "Warning" text. Both keep
    ''' their defaults ("0" and empty) when the reply is empty, or when it holds neither the success
    ''' text nor an error that parseError reports. The last character of type is dropped when
    ''' building the message, so "Clients" with record "42" gives "Client: 42 ...".
    ''' </summary>
    Function v11Flag(ByVal type As String, ByVal record As String)
        Dim returnThis As New Specialized.NameValueCollection
        ' The integer 0 is stored as the string "0", which matches the "0"/"1" strings assigned
        ' later.
        returnThis.Add("Flagged", 0)
        returnThis.Add("Warning", "")
        Dim postData As IList(Of ExtraList)
        Dim tempExtra As ExtraList

        postData = New List(Of ExtraList)

        Dim TranslateCommand As Object
        TranslateCommand = AccountingLinkMain.v11TranslateCommands(type)

        tempExtra = New ExtraList
        tempExtra.key = "CompanyID"
        tempExtra.value = ""
        tempExtra.type = "Integer"
        postData.Add(tempExtra)

        tempExtra = New ExtraList
        ' Job records are keyed by number (base plus "Nos") and every other type by ID (base plus
        ' "IDs"). The record itself is sent as an Array-typed entry.
        If type.Contains("Job") = True Then
            tempExtra.key = TranslateCommand & "Nos"
        Else
            tempExtra.key = TranslateCommand & "IDs"
        End If
        tempExtra.value = record
        tempExtra.type = "Array"
        postData.Add(tempExtra)

        ' "FlagList" is appended only after the key above has been built from the untouched base
        ' name, so these steps must stay in this order.
        TranslateCommand = TranslateCommand & "FlagList"
        Dim response As String = common.getsimPROResponse(Nothing, False, "", TranslateCommand, postData, False, False, False)
        If response <> "" Then
            ' Success is found by a plain substring search for {"result":true, not by parsing
            ' JSON, so the reply must contain exactly that text with no space after the colon.
            If InStr(response, "{""result"":true") > 0 Then
                returnThis("Flagged") = "1"
                returnThis("Warning") = type.Substring(0, type.Length - 1) & ": " & record & " Flagged in talreVo"
            ElseIf common.parseError(response, False) Then
                returnThis("Flagged") = "0"
                returnThis("Warning") = type.Substring(0, type.Length - 1) & ": " & record & " NOT Flagged in talreVo"
            End If
        End If

        Return returnThis
    End Function
    ''' <summary>
    ''' Converts each downloaded client into one pending grid row. Items are changed in place (card
    ''' ID prefix and reformatted TaxNumber), so the caller's list holds the modified values
    ''' afterwards. count numbers the rows for the progress label.
    ''' </summary>
    Public Sub process_client_v11(ByVal clientData As IList(Of AccRecResult))

        If AccountingLinkMain.debug Then common.write_debug("Start Process Client")

        Dim count As Integer = 0
        Dim clientTermsDays, clientIsDue As String
        Dim addressResultDebtor, addressResult2, termResults As Specialized.NameValueCollection
        Dim isIndividual As String
        Dim extraNotes As String
        Dim item As AccRecResult
        Dim clientName As String

        If clientData.Count > 0 Then
            For Each item In clientData
                Dim rowInfo As New Specialized.NameValueCollection

                ' In V11 mode the contact ID gets a "CLI" prefix, so 105 becomes "CLI105". This
                ' prefixed value is what goes into clientIDs, the CardID column, the grid row and
                ' the log.
                If AccountingLinkMain.V11 = True Then
                    item.AccRecContactID = "CLI" & item.AccRecContactID
                End If

                AccountingLinkMain.clientIDs.Add(item.AccRecContactID)

                extraNotes = ""
                count = count + 1
                addressResultDebtor = New Specialized.NameValueCollection
                ' The mailing address feeds the Address1 columns and the site address the Address2
                ' columns. Their warnings are appended with no separator, unlike the tax warning,
                ' which ends with a line break.
                addressResultDebtor = myobAddressFormat(item.MailAddress, "Mailing")
                If addressResultDebtor("warning") <> "" Then extraNotes = extraNotes & addressResultDebtor("warning")

                addressResult2 = New Specialized.NameValueCollection
                addressResult2 = myobAddressFormat(item.HomeAddress, "Site")
                If addressResult2("warning") <> "" Then extraNotes = extraNotes & addressResult2("warning")

                termResults = New Specialized.NameValueCollection
                ' Payment terms are reduced to two strings, BalanceDueDays and PaymentIsDue, which
                ' later become optional columns.
                termResults = getPaymentTerms(item.PaymentTerm, item.PaymentTermType)
                clientTermsDays = termResults("BalanceDueDays")
                clientIsDue = termResults("PaymentIsDue")

                'format the tax code(ABN)
                Dim tempTax As New Specialized.NameValueCollection
                ' TaxNumber is overwritten with the formatted value, so the ABN/TaxIDNumber column
                ' further down uses the formatted form.
                tempTax = formatABN(item.TaxNumber)
                item.TaxNumber = tempTax("newValue")
                If tempTax("warning") <> "" Then extraNotes = extraNotes & tempTax("warning") & vbCrLf

                'see if they're wanting to change a company card into an individual card(if checkbox checked)
                isIndividual = "N"
                Dim isBool As Boolean = False
                ' A card is treated as an individual only when both names are set, the contact
                ' name is exactly "Last, First" and cb_individual is checked. For example,
                ' FirstName "F" and LastName "L" require the contact name "L, F". Otherwise the
                ' whole contact name goes into CoLastName as a company card, and isBool carries
                ' the decision.
                If item.FirstName <> "" And item.LastName <> "" Then

                    If item.AccRecContactName = item.LastName & ", " & item.FirstName Then
                        If AccountingLinkMain.cb_individual.Checked = True Then
                            isBool = True
                            If AccountingLinkMain.debug Then common.write_debug("Individual Designation set to true for " & item.AccRecContactName)
                        End If
                    End If

                End If


                ' The value is formatted with "F" (two decimals by default) and converted back to
                ' Decimal, so 1500 becomes "1500.00" and then 1500.00.
                Dim creditLimit As Decimal = String.Format("{0:F}", item.CreditLimit)
                ' skip_blanks works in reverse. When True (the default), every optional column is
                ' written even if empty. When cb_skipblanks is checked it becomes False, and a
                ' column is then written only if its value is non-empty. Headers and values are
                ' built in lockstep, each followed by listSep.
                Dim skip_blanks As Boolean = True, listSep As String = ", ", SQL As String = "insert into Import_Customer_Cards ("
                Dim columnHeaders As String = "", columnValues As String = "", rowData_insert As String = ")"

                If AccountingLinkMain.cb_skipblanks.Checked = True Then
                    skip_blanks = False
                End If

                ' The name columns are written whatever the blank setting, so neither list can end
                ' up empty.
                If isBool Then
                    columnHeaders = columnHeaders & "FirstName" & listSep
                    columnValues = columnValues & "'" & common.fix_sql(common.remove_tags(item.FirstName, False)) & "'" & listSep
                    columnHeaders = columnHeaders & "CoLastName" & listSep
                    columnValues = columnValues & "'" & common.fix_sql(common.remove_tags(item.LastName, False)) & "'" & listSep
                Else
                    columnHeaders = columnHeaders & "CoLastName" & listSep
                    columnValues = columnValues & "'" & common.fix_sql(common.remove_tags(item.AccRecContactName, False)) & "'" & listSep
                End If

                ' Every optional field follows this pattern: the value is quoted and passed
                ' through fix_sql, and most values also through remove_tags. Phone, mobile and fax
                ' numbers and the site postcode skip remove_tags.
                If skip_blanks = True Or (skip_blanks = False And addressResultDebtor("Address1") <> "") Then
                    columnHeaders = columnHeaders & "Address1AddressLine1" & listSep
                    columnValues = columnValues & "'" & common.fix_sql(common.remove_tags(addressResultDebtor("Address1"), False)) & "'" & listSep
                End If
                If skip_blanks = True Or (skip_blanks = False And item.MailSuburb <> "") Then
                    columnHeaders = columnHeaders & "Address1City" & listSep
                    columnValues = columnValues & "'" & common.fix_sql(common.remove_tags(item.MailSuburb, False)) & "'" & listSep
                End If
                If skip_blanks = True Or (skip_blanks = False And item.MailState <> "") Then
                    columnHeaders = columnHeaders & "Address1State" & listSep
                    columnValues = columnValues & "'" & common.fix_sql(common.remove_tags(item.MailState, False)) & "'" & listSep
                End If
                If skip_blanks = True Or (skip_blanks = False And item.MailPostcode <> "") Then
                    columnHeaders = columnHeaders & "Address1PostCode" & listSep
                    columnValues = columnValues & "'" & common.fix_sql(common.remove_tags(item.MailPostcode, False)) & "'" & listSep
                End If
                If skip_blanks = True Or (skip_blanks = False And item.MailCountry <> "") Then
                    columnHeaders = columnHeaders & "Address1Country" & listSep
                    columnValues = columnValues & "'" & common.fix_sql(common.remove_tags(item.MailCountry, False)) & "'" & listSep
                End If

                If skip_blanks = True Or (skip_blanks = False And item.Phone1 <> "") Then
                    columnHeaders = columnHeaders & "Address1Phone1" & listSep
                    columnValues = columnValues & "'" & common.fix_sql(item.Phone1) & "'" & listSep
                End If
                If skip_blanks = True Or (skip_blanks = False And item.Phone2 <> "") Then
                    columnHeaders = columnHeaders & "Address1Phone2" & listSep
                    columnValues = columnValues & "'" & common.fix_sql(item.Phone2) & "'" & listSep
                End If
                If skip_blanks = True Or (skip_blanks = False And item.Mobile <> "") Then
                    columnHeaders = columnHeaders & "Address1Phone3" & listSep
                    columnValues = columnValues & "'" & common.fix_sql(item.Mobile) & "'" & listSep
                End If
                If skip_blanks = True Or (skip_blanks = False And item.Fax <> "") Then
                    columnHeaders = columnHeaders & "Address1Fax" & listSep
                    columnValues = columnValues & "'" & common.fix_sql(item.Fax) & "'" & listSep
                End If

                If skip_blanks = True Or (skip_blanks = False And item.Email <> "") Then
                    columnHeaders = columnHeaders & "Address1Email" & listSep
                    columnValues = columnValues & "'" & common.fix_sql(common.remove_tags(item.Email, False)) & "'" & listSep
                End If
                If skip_blanks = True Or (skip_blanks = False And item.Website <> "") Then
                    columnHeaders = columnHeaders & "Address1Website" & listSep
                    columnValues = columnValues & "'" & common.fix_sql(common.remove_tags(item.Website, False)) & "'" & listSep
                End If
                If skip_blanks = True Or (skip_blanks = False And addressResult2("Address1") <> "") Then
                    columnHeaders = columnHeaders & "Address2AddressLine1" & listSep
                    columnValues = columnValues & "'" & common.fix_sql(common.remove_tags(addressResult2("Address1"), False)) & "'" & listSep
                End If
                If skip_blanks = True Or (skip_blanks = False And item.HomeSuburb <> "") Then
                    columnHeaders = columnHeaders & "Address2City" & listSep
                    columnValues = columnValues & "'" & common.fix_sql(common.remove_tags(item.HomeSuburb, False)) & "'" & listSep
                End If
                If skip_blanks = True Or (skip_blanks = False And item.HomeState <> "") Then
                    columnHeaders = columnHeaders & "Address2State" & listSep
                    columnValues = columnValues & "'" & common.fix_sql(common.remove_tags(item.HomeState, False)) & "'" & listSep
                End If

                If skip_blanks = True Or (skip_blanks = False And item.HomePostcode <> "") Then
                    columnHeaders = columnHeaders & "Address2PostCode" & listSep
                    columnValues = columnValues & "'" & common.fix_sql(item.HomePostcode) & "'" & listSep
                End If
                If skip_blanks = True Or (skip_blanks = False And item.Notes <> "") Then
                    columnHeaders = columnHeaders & "Notes" & listSep
                    ' Notes go through replace_enters before tag removal and quoting.
                    columnValues = columnValues & "'" & common.fix_sql(common.remove_tags(replace_enters(item.Notes), False)) & "'" & listSep
                End If
                If skip_blanks = True Or (skip_blanks = False And item.TaxNumber <> "") Then
                    ' The tax number goes to TaxIDNumber when globalCountry is "NZ" and to ABN for
                    ' any other country.
                    If AccountingLinkMain.globalCountry = "NZ" Then
                        columnHeaders = columnHeaders & "TaxIDNumber" & listSep
                        columnValues = columnValues & "'" & common.fix_sql(item.TaxNumber) & "'" & listSep
                    Else
                        columnHeaders = columnHeaders & "ABN" & listSep
                        columnValues = columnValues & "'" & common.fix_sql(item.TaxNumber) & "'" & listSep
                    End If

                End If


                ' CardID is always written, even when blanks are skipped.
                columnHeaders = columnHeaders & "CardID" & listSep
                columnValues = columnValues & "'" & common.fix_sql(item.AccRecContactID) & "'" & listSep
                If skip_blanks = True Or (skip_blanks = False And clientIsDue <> "") Then
                    columnHeaders = columnHeaders & "PaymentIsDue" & listSep
                    columnValues = columnValues & "'" & common.fix_sql(clientIsDue) & "'" & listSep
                End If
                If skip_blanks = True Or (skip_blanks = False And clientTermsDays <> "") Then
                    columnHeaders = columnHeaders & "BalanceDueDays" & listSep
                    columnValues = columnValues & "'" & common.fix_sql(clientTermsDays) & "'" & listSep
                End If

                If skip_blanks = True Or (skip_blanks = False And addressResultDebtor("Address2") <> "") Then
                    columnHeaders = columnHeaders & "Address1AddressLine2" & listSep
                    columnValues = columnValues & "'" & common.fix_sql(common.remove_tags(addressResultDebtor("Address2"), False)) & "'" & listSep
                End If
                If skip_blanks = True Or (skip_blanks = False And addressResultDebtor("Address3") <> "") Then
                    columnHeaders = columnHeaders & "Address1AddressLine3" & listSep
                    columnValues = columnValues & "'" & common.fix_sql(common.remove_tags(addressResultDebtor("Address3"), False)) & "'" & listSep
                End If
                If skip_blanks = True Or (skip_blanks = False And addressResultDebtor("Address4") <> "") Then
                    columnHeaders = columnHeaders & "Address1AddressLine4" & listSep
                    columnValues = columnValues & "'" & common.fix_sql(common.remove_tags(addressResultDebtor("Address4"), False)) & "'" & listSep
                End If
                If skip_blanks = True Or (skip_blanks = False And addressResult2("Address2") <> "") Then
                    columnHeaders = columnHeaders & "Address2AddressLine2" & listSep
                    columnValues = columnValues & "'" & common.fix_sql(common.remove_tags(addressResult2("Address2"), False)) & "'" & listSep
                End If
                If skip_blanks = True Or (skip_blanks = False And addressResult2("Address3") <> "") Then
                    columnHeaders = columnHeaders & "Address2AddressLine3" & listSep
                    columnValues = columnValues & "'" & common.fix_sql(common.remove_tags(addressResult2("Address3"), False)) & "'" & listSep
                End If
                If skip_blanks = True Or (skip_blanks = False And addressResult2("Address4") <> "") Then
                    columnHeaders = columnHeaders & "Address2AddressLine4" & listSep
                    columnValues = columnValues & "'" & common.fix_sql(common.remove_tags(addressResult2("Address4"), False)) & "'" & listSep
                End If

                ' CurrencyCode is considered only when multiple currencies is enabled, and even
                ' then it still follows the blank rule.
                If AccountingLinkMain.cb_multiple_currencies.Checked Then
                    If skip_blanks = True Or (skip_blanks = False And item.Currency <> "") Then
                        columnHeaders = columnHeaders & "CurrencyCode" & listSep
                        columnValues = columnValues & "'" & common.fix_sql(common.remove_tags(item.Currency, False)) & "'" & listSep
                    End If
                End If


                ' CreditLimit ignores the blank setting: zero or negative limits are always left
                ' out.
                If creditLimit > 0 Then
                    columnHeaders = columnHeaders & "CreditLimit" & listSep
                    columnValues = columnValues & "'" & common.fix_sql(common.remove_tags(creditLimit, False)) & "'" & listSep
                End If

                ' These lines remove the trailing ", ", whose two characters match the length of
                ' listSep. The name and CardID columns guarantee both lists are non-empty here.
                ' Result: insert into Import_Customer_Cards (CoLastName, ..., CardID) values
                ' ('Name', ..., 'CLI105').
                columnHeaders = columnHeaders.Substring(0, columnHeaders.Length - 2)
                columnValues = columnValues.Substring(0, columnValues.Length - 2)
                SQL = SQL & columnHeaders & ") values (" & columnValues & rowData_insert

                ' The displayed name has its tags removed and, when any helper returned a warning,
                ' shows the collected warnings on the lines below it.
                clientName = common.remove_tags(item.AccRecContactName, False)

                If extraNotes <> "" Then
                    clientName = clientName & vbCrLf & extraNotes
                End If
                ' rowInfo travels with the grid row, so later processing gets the SQL, the
                ' original JSON and the individual flag, stored as "True" or "False". Name keeps
                ' the unstripped contact name.
                rowInfo.Add("SQL", SQL)
                rowInfo.Add("JSON", item.json)
                rowInfo.Add("isIndividual", isBool)
                rowInfo.Add("Name", item.AccRecContactName)
                rowInfo.Add("RecordNumber", item.AccRecContactID)

                ' Each client adds one row to the shared grid on AccountingLinkMain, followed by a
                ' "Downloaded" log entry with the stripped name and ID.
                AccountingLinkMain.dgv_view_data.Rows.Add("Client", clientName, True, False, item.AccRecContactID, rowInfo, "A")
                common.writeLogToTalreVo(common.remove_tags(item.AccRecContactName, False) & " - " & item.AccRecContactID, "Client", "Downloaded", 1, "")
                update_label(True, count)
                ' DoEvents lets the form repaint and handle input between clients, so the grid and
                ' progress label update during a long list. It also means other UI handlers can
                ' run partway through the loop.
                Application.DoEvents()
            Next
        End If

    End Sub

End Class
