Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Xml
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Net.Security
Imports System.Security.Cryptography.X509Certificates
Imports System.Data.Odbc
Imports System.Threading

Partial Public Class AccountingLinkMain
    Inherits System.Windows.Forms.Form

    Public Function getMYOBSuppliers(ByRef MYOBConnection As OdbcConnection, ByRef SupplierCardIDs As IList(Of NewCardInfo))
        Dim MYOBSuppliersList As IList(Of MYOBSupplier) = New List(Of MYOBSupplier)
        ' Holds every CardRecordID that an earlier pass has already handled. Each later pass
        ' checks Contains before building a card, so the order of the three queries decides which
        ' query's data a supplier gets. Contains is a linear scan of the ArrayList.
        Dim cardRecordIDList As ArrayList

        Dim adapter As OdbcDataAdapter
        Dim command As OdbcCommand
        Dim reader As OdbcDataReader

        Dim queryString As String = ""

        cardRecordIDList = New ArrayList()

        ' Pass 1 returns active suppliers together with address columns. The reader calls below
        ' depend on these column positions: 0 is CardRecordID, 1 is Name, 2 to 4 are the bank
        ' fields, 5 is IsInactive, 7 is IsIndividual, 8 and 9 are the last and first names, 10 to
        ' 23 are address and contact fields, and 25 is CardIdentification. Adding or reordering a
        ' column means renumbering every GetString call.
        queryString = "select S.CardRecordID, S.Name, S.BankAccountName, S.BSBCode, S.BankAccountNumber, S.IsInactive, S.ABN, S.IsIndividual, " +
                          "S.LastName, S.FirstName, A.StreetLine1, A.City, A.State, A.Postcode, A.Country, A.Phone1, A.Phone2, A.Phone3, A.Fax, " +
                          "A.Email, A.WWW, A.StreetLine2, A.StreetLine3, A.StreetLine4, A.CardRecordID, S.CardIdentification " +
                          "from Suppliers S LEFT OUTER JOIN Address A ON S.CardRecordID = A.CardRecordID " +
                          "where S.IsInactive = 'N' and (A.CardRecordID = NULL or A.location = 1)"


        command = New OdbcCommand(queryString, Me.m_objOdbcConn)
        adapter = New OdbcDataAdapter()
        adapter.SelectCommand = command

        reader = command.ExecuteReader()
        ' The Try/Finally closes the reader and disposes the command even if a GetString or an Add
        ' throws partway through the rows.
        Try
        While reader.Read() = True
            Dim newSupplier As MYOBSupplier
            newSupplier = New MYOBSupplier()
            newSupplier.RecordID = reader.GetString(0)
            ' The ID is recorded before the skip filter further down. A supplier that the filter
            ' drops here is still treated as handled, so passes 2 and 3 will not pick it up again.
            cardRecordIDList.Add(newSupplier.RecordID)
            newSupplier.CardID = reader.GetString(25)
            ' Flags keep their default of False unless the column reads exactly "Y". Any other
            ' value, such as "N", leaves them unset.
            If reader.GetString(7) = "Y" Then
                newSupplier.IsIndividual = True
            End If
            If newSupplier.IsIndividual Then
                newSupplier.LastName = reader.GetString(8)
                newSupplier.FirstName = reader.GetString(9)
                ' Individuals get a "Last, First" name. For example, LastName "Nguyen" and
                ' FirstName "An" give "Nguyen, An". Companies use the Name column unchanged.
                newSupplier.Name = reader.GetString(8) + ", " + reader.GetString(9)
            Else
                newSupplier.Name = reader.GetString(1)
            End If
            newSupplier.BankAccountName = reader.GetString(2)
            newSupplier.BSB = reader.GetString(3)
            newSupplier.BankAccountNumber = reader.GetString(4)
            If reader.GetString(5) = "Y" Then
                newSupplier.IsInactive = True
            End If

            newSupplier.Address1 = New MYOBAddress()
            newSupplier.Address1.StreetLine1 = reader.GetString(10)
            newSupplier.Address1.StreetLine2 = reader.GetString(21)
            newSupplier.Address1.StreetLine3 = reader.GetString(22)
            newSupplier.Address1.StreetLine4 = reader.GetString(23)

            newSupplier.Address1.City = reader.GetString(11)
            newSupplier.Address1.State = reader.GetString(12)
            newSupplier.Address1.PostCode = reader.GetString(13)
            newSupplier.Address1.Country = reader.GetString(14)
            newSupplier.Address1.Phone1 = reader.GetString(15)
            newSupplier.Address1.Phone2 = reader.GetString(16)
            newSupplier.Address1.Phone3 = reader.GetString(17)
            newSupplier.Address1.Fax = reader.GetString(18)
            newSupplier.Address1.Email = reader.GetString(19)
            newSupplier.Address1.WWW = reader.GetString(20)

            ' FormattedAddress joins the non-empty street lines with vbNewLine. A separator is
            ' added only when some text has already built up, so empty lines leave no gaps. For
            ' example, lines "", "Unit 3", "" and "12 High St" give "Unit 3", a newline, then "12
            ' High St".
            If String.IsNullOrEmpty(newSupplier.Address1.StreetLine1) = False Then
                newSupplier.FormattedAddress = newSupplier.FormattedAddress + newSupplier.Address1.StreetLine1
            End If

            If String.IsNullOrEmpty(newSupplier.Address1.StreetLine2) = False Then
                If String.IsNullOrEmpty(newSupplier.FormattedAddress) = False Then
                    newSupplier.FormattedAddress = newSupplier.FormattedAddress + vbNewLine
                End If
                newSupplier.FormattedAddress = newSupplier.FormattedAddress + newSupplier.Address1.StreetLine2
            End If

            If String.IsNullOrEmpty(newSupplier.Address1.StreetLine3) = False Then
                If String.IsNullOrEmpty(newSupplier.FormattedAddress) = False Then
                    newSupplier.FormattedAddress = newSupplier.FormattedAddress + vbNewLine
                End If
                newSupplier.FormattedAddress = newSupplier.FormattedAddress + newSupplier.Address1.StreetLine3
            End If

            If String.IsNullOrEmpty(newSupplier.Address1.StreetLine4) = False Then
                If String.IsNullOrEmpty(newSupplier.FormattedAddress) = False Then
                    newSupplier.FormattedAddress = newSupplier.FormattedAddress + vbNewLine
                End If
                newSupplier.FormattedAddress = newSupplier.FormattedAddress + newSupplier.Address1.StreetLine4
            End If

            ' Strips any trailing carriage-return characters from the joined address.
            newSupplier.FormattedAddress = newSupplier.FormattedAddress.TrimEnd(vbCr)

            ' With the checkbox clear, every supplier is kept. With it checked, a card ID that
            ' starts with "SUP" or "CON" is dropped, and the test is case-sensitive. For example,
            ' "SUP0042" is dropped, while "sup0042" and "ABC001" are kept.
            If (Me.cb_skipAlreadyMatched.Checked = False) Or ((Me.cb_skipAlreadyMatched.Checked = True) And (newSupplier.CardID.StartsWith("SUP") = False) And (newSupplier.CardID.StartsWith("CON") = False)) Then
                MYOBSuppliersList.Add(newSupplier)
            End If


        End While
        Finally
            reader.Close()
            command.Dispose()
        End Try

        ' Pass 2 has no address join. It picks up active suppliers that pass 1 did not return,
        ' such as those with no address row at location 1. These cards get no Address1 and no
        ' FormattedAddress. In this query, column 10 is CardIdentification.
        queryString = "select S.CardRecordID, S.Name, S.BankAccountName, S.BSBCode, S.BankAccountNumber, S.IsInactive, S.ABN, S.IsIndividual, S.LastName, S.FirstName, S.CardIdentification " +
                          "from Suppliers S where S.IsInactive = 'N'"

        command = New OdbcCommand(queryString, Me.m_objOdbcConn)
        adapter = New OdbcDataAdapter()
        adapter.SelectCommand = command

        reader = command.ExecuteReader()
        While reader.Read() = True
            Dim newSupplier As MYOBSupplier
            newSupplier = New MYOBSupplier()
            newSupplier.RecordID = reader.GetString(0)
            ' Suppliers already read in pass 1 are skipped, so no supplier appears twice in the
            ' returned list.
            If cardRecordIDList.Contains(newSupplier.RecordID) = False Then
                cardRecordIDList.Add(newSupplier.RecordID)
                newSupplier.CardID = reader.GetString(10)
                If reader.GetString(7) = "Y" Then
                    newSupplier.IsIndividual = True
                End If
                If newSupplier.IsIndividual Then
                    newSupplier.LastName = reader.GetString(8)
                    newSupplier.FirstName = reader.GetString(9)
                    newSupplier.Name = reader.GetString(8) + ", " + reader.GetString(9)
                Else
                    newSupplier.Name = reader.GetString(1)
                End If
                newSupplier.BankAccountName = reader.GetString(2)
                newSupplier.BSB = reader.GetString(3)
                newSupplier.BankAccountNumber = reader.GetString(4)
                If reader.GetString(5) = "Y" Then
                    newSupplier.IsInactive = True
                End If

                ' Same prefix filter as pass 1. The ID has already been recorded, so a dropped
                ' supplier does not reach pass 3.
                If (Me.cb_skipAlreadyMatched.Checked = False) Or ((Me.cb_skipAlreadyMatched.Checked = True) And (newSupplier.CardID.StartsWith("SUP") = False) And (newSupplier.CardID.StartsWith("CON") = False)) Then
                    MYOBSuppliersList.Add(newSupplier)
                End If

            End If

        End While
        reader.Close()

        ' Pass 3 reads every supplier with no IsInactive filter. Passes 1 and 2 have already
        ' recorded every active supplier, so only rows whose IsInactive is not 'N' get past the
        ' Contains check. The columns come in a different order here: 2 is CardIdentification, 3
        ' is FirstName, 4 is LastName and 5 is IsIndividual.
        queryString = "select S.CardRecordID, S.Name, S.CardIdentification, S.FirstName, S.LastName, S.IsIndividual " +
                          "from Suppliers S"

        command = New OdbcCommand(queryString, Me.m_objOdbcConn)
        adapter = New OdbcDataAdapter()
        adapter.SelectCommand = command

        reader = command.ExecuteReader()
        While reader.Read() = True
            Dim newSupplier As MYOBSupplier
            newSupplier = New MYOBSupplier()
            newSupplier.RecordID = reader.GetString(0)
            If cardRecordIDList.Contains(newSupplier.RecordID) = False Then
                cardRecordIDList.Add(newSupplier.RecordID)
                newSupplier.CardID = reader.GetString(2)

                If reader.GetString(5) = "Y" Then
                    newSupplier.IsIndividual = True
                End If
                If newSupplier.IsIndividual Then
                    newSupplier.LastName = reader.GetString(4)
                    newSupplier.FirstName = reader.GetString(3)
                    newSupplier.Name = reader.GetString(4) + ", " + reader.GetString(3)
                Else
                    newSupplier.Name = reader.GetString(1)
                End If

                ' Each remaining supplier is added to the caller's SupplierCardIDs. Its current
                ' card ID goes in OldCardID and CardID is set to "". These suppliers never enter
                ' the returned list, and the skip checkbox is not applied to them.
                Dim suppliercardinfo = New NewCardInfo
                suppliercardinfo.RecordID = newSupplier.RecordID
                suppliercardinfo.Name = newSupplier.Name
                suppliercardinfo.OldCardID = newSupplier.CardID
                suppliercardinfo.CardID = ""
                SupplierCardIDs.Add(suppliercardinfo)
            End If
        End While
        reader.Close()

        ' The return value holds only suppliers from passes 1 and 2. The function has no As
        ' clause, so callers receive it typed as Object.
        Return MYOBSuppliersList
    End Function

    ''' <summary>
    ''' Follows the same three-pass pattern as getMYOBSuppliers, with one shared record-ID list.
    ''' Pass 1 reads active employees with address data and pass 2 reads the remaining active ones;
    ''' both feed the returned list. Pass 3 adds all other employees to EmployeeCardIDs. Unlike the
    ''' supplier method, names are written "First Last", start date, date of birth and tax file
    ''' number are read, and only the "EMP" prefix is skipped.
    ''' </summary>
    Public Function getMYOBEmployees(ByRef MYOBConnection As OdbcConnection, ByRef EmployeeCardIDs As IList(Of NewCardInfo))
        Dim MYOBEmployeesList As IList(Of MYOBEmployee) = New List(Of MYOBEmployee)
        Dim cardRecordIDList As ArrayList

        Dim adapter As OdbcDataAdapter
        Dim command As OdbcCommand
        Dim reader As OdbcDataReader

        Dim queryString As String = ""

        cardRecordIDList = New ArrayList()

        queryString = "select E.Name, E.BSBCode, E.BankAccountNumber, E.BankAccountName, " +
                          "E.StartDate, E.TaxFileNumber, E.DateOfBirth, A.StreetLine1, A.City, " +
                          "A.State, A.Postcode, A.Country, A.Phone1, A.Phone2, A.Fax, " +
                          "A.Email, E.IsInactive, A.StreetLine2, A.StreetLine3, A.StreetLine4, " +
                          "E.IsIndividual, E.LastName, E.FirstName, E.CardRecordID, E.CardIdentification " +
                          "from Employees E LEFT OUTER JOIN Address A ON E.CardRecordID = A.CardRecordID " +
                          "where E.IsInactive = 'N' and (A.CardRecordID = NULL OR A.location = 1)"


        command = New OdbcCommand(queryString, Me.m_objOdbcConn)
        adapter = New OdbcDataAdapter()
        adapter.SelectCommand = command

        reader = command.ExecuteReader()
        While reader.Read() = True
            Dim newEmployee As MYOBEmployee
            newEmployee = New MYOBEmployee()
            ' In this query CardRecordID is column 23, not column 0 as in the supplier query.
            newEmployee.RecordID = reader.GetString(23)
            cardRecordIDList.Add(newEmployee.RecordID)

            newEmployee.CardID = reader.GetString(24)
            If (reader.GetString(20) = "Y") Then
                newEmployee.IsIndividual = True
            End If
            If newEmployee.IsIndividual Then
                newEmployee.LastName = reader.GetString(21)
                newEmployee.FirstName = reader.GetString(22)
                ' Employees are named "First Last". For example, FirstName "An" and LastName
                ' "Nguyen" give "An Nguyen".
                newEmployee.Name = newEmployee.FirstName + " " + newEmployee.LastName
            Else
                newEmployee.Name = reader.GetString(0)
            End If
            newEmployee.BankAccountName = reader.GetString(3)
            newEmployee.BSB = reader.GetString(1)
            newEmployee.BankAccountNumber = reader.GetString(2)
            If reader.GetString(16) = "Y" Then
                newEmployee.IsInactive = True
            End If

            newEmployee.Address1 = New MYOBAddress()
            newEmployee.Address1.StreetLine1 = reader.GetString(7)
            newEmployee.Address1.StreetLine2 = reader.GetString(17)
            newEmployee.Address1.StreetLine3 = reader.GetString(18)
            newEmployee.Address1.StreetLine4 = reader.GetString(19)

            newEmployee.Address1.City = reader.GetString(8)
            newEmployee.Address1.State = reader.GetString(9)
            newEmployee.Address1.PostCode = reader.GetString(10)
            newEmployee.Address1.Country = reader.GetString(11)
            newEmployee.Address1.Phone1 = reader.GetString(12)
            newEmployee.Address1.Phone2 = reader.GetString(13)
            newEmployee.Address1.Fax = reader.GetString(14)
            newEmployee.Address1.Email = reader.GetString(15)

            ' GetDate reads the column, ToString turns it into text in the current culture, and
            ' Search_Data.formatDate rewrites that text; the result is taken from its "newValue"
            ' key. The catch is empty. If GetDate throws, StartDate keeps its earlier value. If
            ' formatDate or the key lookup throws afterwards, StartDate keeps the unformatted
            ' ToString text. Either way, the row is still loaded.
            Try

                newEmployee.StartDate = reader.GetDate(4).ToString()
                Dim startvalues As New System.Collections.Specialized.NameValueCollection()
                startvalues = Search_Data.formatDate(newEmployee.StartDate, True)
                newEmployee.StartDate = startvalues.Item("newValue")
            Catch ex As Exception

            End Try

            Try

                ' Date of birth, column 6, goes through the same read, format and fall-back steps
                ' as the start date above.
                newEmployee.DateofBirth = reader.GetDate(6).ToString()
                Dim dobvalues As New System.Collections.Specialized.NameValueCollection()
                dobvalues = Search_Data.formatDate(newEmployee.DateofBirth, True)
                newEmployee.DateofBirth = dobvalues.Item("newValue")
            Catch ex As Exception

            End Try

            newEmployee.TaxFileNumber = reader.GetString(5)
            ' Builds the address the same way as for suppliers: non-empty street lines joined by
            ' vbNewLine, with no leading or doubled separators.
            If String.IsNullOrEmpty(newEmployee.Address1.StreetLine1) = False Then
                newEmployee.FormattedAddress = newEmployee.FormattedAddress + newEmployee.Address1.StreetLine1
            End If

            If String.IsNullOrEmpty(newEmployee.Address1.StreetLine2) = False Then
                If String.IsNullOrEmpty(newEmployee.FormattedAddress) = False Then
                    newEmployee.FormattedAddress = newEmployee.FormattedAddress + vbNewLine
                End If
                newEmployee.FormattedAddress = newEmployee.FormattedAddress + newEmployee.Address1.StreetLine2
            End If

            If String.IsNullOrEmpty(newEmployee.Address1.StreetLine3) = False Then
                If String.IsNullOrEmpty(newEmployee.FormattedAddress) = False Then
                    newEmployee.FormattedAddress = newEmployee.FormattedAddress + vbNewLine
                End If
                newEmployee.FormattedAddress = newEmployee.FormattedAddress + newEmployee.Address1.StreetLine3
            End If

            If String.IsNullOrEmpty(newEmployee.Address1.StreetLine4) = False Then
                If String.IsNullOrEmpty(newEmployee.FormattedAddress) = False Then
                    newEmployee.FormattedAddress = newEmployee.FormattedAddress + vbNewLine
                End If
                newEmployee.FormattedAddress = newEmployee.FormattedAddress + newEmployee.Address1.StreetLine4
            End If

            newEmployee.FormattedAddress = newEmployee.FormattedAddress.TrimEnd(vbCr)
            ' Only the "EMP" prefix is filtered when the box is checked. For example, "EMP007" is
            ' dropped and "E007" is kept. The record ID has already been recorded, so a dropped
            ' employee does not reach pass 3.
            If (Me.cb_skipAlreadyMatched.Checked = False) Or ((Me.cb_skipAlreadyMatched.Checked = True) And (newEmployee.CardID.StartsWith("EMP") = False)) Then
                MYOBEmployeesList.Add(newEmployee)
            End If


        End While
        reader.Close()

        ' Pass 2 has no address join. Its columns are: 0 to 6 as in pass 1, 7 is IsInactive, 8 is
        ' IsIndividual, 9 is LastName, 10 is FirstName, 11 is CardRecordID and 12 is
        ' CardIdentification. Employees added here get no Address1 or FormattedAddress.
        queryString = "select E.Name, E.BSBCode, E.BankAccountNumber, E.BankAccountName, " +
                          "E.StartDate, E.TaxFileNumber, E.DateOfBirth, " +
                          "E.IsInactive, E.IsIndividual, E.LastName, E.FirstName, E.CardRecordID, E.CardIdentification " +
                          "from Employees E where E.IsInactive = 'N'"

        command = New OdbcCommand(queryString, Me.m_objOdbcConn)
        adapter = New OdbcDataAdapter()
        adapter.SelectCommand = command

        reader = command.ExecuteReader()
        While reader.Read() = True
            Dim newEmployee As MYOBEmployee
            newEmployee = New MYOBEmployee()
            newEmployee.RecordID = reader.GetString(11)
            ' Skips employees already loaded in pass 1, so none is listed twice.
            If cardRecordIDList.Contains(newEmployee.RecordID) = False Then
                cardRecordIDList.Add(newEmployee.RecordID)
                newEmployee.CardID = reader.GetString(12)
                If reader.GetString(8) = "Y" Then
                    newEmployee.IsIndividual = True
                End If
                If newEmployee.IsIndividual Then
                    newEmployee.LastName = reader.GetString(9)
                    newEmployee.FirstName = reader.GetString(10)
                    newEmployee.Name = newEmployee.FirstName + " " + newEmployee.LastName
                Else
                    newEmployee.Name = reader.GetString(0)
                End If
                newEmployee.BankAccountName = reader.GetString(3)
                newEmployee.BSB = reader.GetString(1)
                newEmployee.BankAccountNumber = reader.GetString(2)
                If reader.GetString(7) = "Y" Then
                    newEmployee.IsInactive = True
                End If


                ' Same date handling as pass 1. A failed read or format leaves the field
                ' unformatted or unset, and the row is still added.
                Try

                    newEmployee.StartDate = reader.GetDate(4).ToString()
                    Dim startvalues As New System.Collections.Specialized.NameValueCollection()
                    startvalues = Search_Data.formatDate(newEmployee.StartDate, True)
                    newEmployee.StartDate = startvalues.Item("newValue")
                Catch ex As Exception

                End Try

                Try

                    newEmployee.DateofBirth = reader.GetDate(6).ToString()
                    Dim dobvalues As New System.Collections.Specialized.NameValueCollection()
                    dobvalues = Search_Data.formatDate(newEmployee.DateofBirth, True)
                    newEmployee.DateofBirth = dobvalues.Item("newValue")
                Catch ex As Exception

                End Try
                newEmployee.TaxFileNumber = reader.GetString(5)
                If (Me.cb_skipAlreadyMatched.Checked = False) Or ((Me.cb_skipAlreadyMatched.Checked = True) And (newEmployee.CardID.StartsWith("EMP") = False)) Then
                    MYOBEmployeesList.Add(newEmployee)
                End If


            End If
        End While
        reader.Close()

        ' Pass 3 reads every employee with no IsInactive filter, so only those not read by the two
        ' active-only passes get through. Column order: 0 is CardRecordID, 1 is Name, 2 is
        ' CardIdentification, 3 is FirstName, 4 is LastName and 5 is IsIndividual.
        queryString = "select E.CardRecordID, E.Name, E.CardIdentification, E.FirstName, E.LastName, E.IsIndividual " +
                          "from Employees E"

        command = New OdbcCommand(queryString, Me.m_objOdbcConn)
        adapter = New OdbcDataAdapter()
        adapter.SelectCommand = command

        reader = command.ExecuteReader()
        While reader.Read() = True
            Dim newEmployee As MYOBEmployee
            newEmployee = New MYOBEmployee()
            newEmployee.RecordID = reader.GetString(0)
            If cardRecordIDList.Contains(newEmployee.RecordID) = False Then
                cardRecordIDList.Add(newEmployee.RecordID)
                newEmployee.CardID = reader.GetString(2)
                If reader.GetString(5) = "Y" Then
                    newEmployee.IsIndividual = True
                End If
                If newEmployee.IsIndividual Then
                    newEmployee.LastName = reader.GetString(4)
                    newEmployee.FirstName = reader.GetString(3)
                    newEmployee.Name = newEmployee.FirstName + " " + newEmployee.LastName
                Else
                    newEmployee.Name = reader.GetString(1)
                End If

                ' Each remaining employee goes into the caller's EmployeeCardIDs, with its card ID
                ' in OldCardID and an empty CardID. It is not added to the returned list.
                Dim employeecardinfo = New NewCardInfo
                employeecardinfo.RecordID = newEmployee.RecordID
                employeecardinfo.Name = newEmployee.Name
                employeecardinfo.OldCardID = newEmployee.CardID
                employeecardinfo.CardID = ""
                EmployeeCardIDs.Add(employeecardinfo)
            End If

        End While
        reader.Close()

        Return MYOBEmployeesList
    End Function

    ''' <summary>
    ''' Sends one customer to a remote service and returns the new ID as text, or "" when the call
    ''' fails. When V11 is True, a JSON request is POSTed to v11WebAddress. Otherwise an XML task
    ''' document is passed to common.getsimPROResponse. totalCustomersExported is passed ByRef and
    ''' goes up by one per accepted customer. A non-empty updateID turns the JSON request into an
    ''' update; the XML branch does not read updateID.
    ''' </summary>
    Public Function doClientImportIntosimPRO(ByVal thisCustomer As MYOBCustomer, ByVal v11WebAddress As String, ByRef totalCustomersExported As Integer, Optional ByVal updateID As String = "")
        Dim customerRequest As WebRequest
        Dim webCredentials As NetworkCredential

        Dim returnValue As String = ""
        Dim responseXML As String = ""
        Dim XML As String = ""

        If V11 = True Then
            Dim sBuilder As StringBuilder = New StringBuilder()
            Dim sWriter As StringWriter = New StringWriter()
            Dim jsonWriter As JsonWriter = New JsonTextWriter(sWriter)

            ' Build a JSON string that represents a Customer record
            jsonWriter.Formatting = Newtonsoft.Json.Formatting.Indented
            jsonWriter.WriteStartObject()
            jsonWriter.WritePropertyName("method")
            ' The method is "CustomerInsert" when updateID is empty and "CustomerUpdate"
            ' otherwise, and CustomerID is written only for updates. Both company_ID and updateID
            ' go through CInt, so they must be integer text. For example, "12" becomes 12, while
            ' "abc" raises InvalidCastException before any request is sent.
            jsonWriter.WriteValue(If(updateID = "", "CustomerInsert", "CustomerUpdate"))
            jsonWriter.WritePropertyName("params")
            jsonWriter.WriteStartObject()
            jsonWriter.WritePropertyName("CompanyID")
            jsonWriter.WriteValue(CInt(company_ID))
            If updateID <> "" Then
                jsonWriter.WritePropertyName("CustomerID")
                jsonWriter.WriteValue(CInt(updateID))
            End If

            'Customer stuff
            jsonWriter.WritePropertyName("CustomerDetails")
            jsonWriter.WriteStartObject()
            ' Individuals send FirstName and LastName only. Companies send CompanyName from Name.
            If thisCustomer.IsIndividual = True Then
                jsonWriter.WritePropertyName("FirstName")
                jsonWriter.WriteValue(thisCustomer.FirstName)
                jsonWriter.WritePropertyName("LastName")
                jsonWriter.WriteValue(thisCustomer.LastName)
            Else
                jsonWriter.WritePropertyName("CompanyName")
                jsonWriter.WriteValue(thisCustomer.Name)
            End If
            ' Mail and contact fields are sent only when Address1 exists. Phone3 is sent under the
            ' name Mobile.
            If thisCustomer.Address1 IsNot Nothing Then

                jsonWriter.WritePropertyName("MailAddress")
                jsonWriter.WriteValue(thisCustomer.FormattedAddress)
                jsonWriter.WritePropertyName("MailSuburb")
                jsonWriter.WriteValue(thisCustomer.Address1.City)
                jsonWriter.WritePropertyName("MailState")
                jsonWriter.WriteValue(thisCustomer.Address1.State)
                jsonWriter.WritePropertyName("MailPostcode")
                jsonWriter.WriteValue(thisCustomer.Address1.PostCode)
                jsonWriter.WritePropertyName("MailCountry")
                jsonWriter.WriteValue(thisCustomer.Address1.Country)

                jsonWriter.WritePropertyName("Phone1")
                jsonWriter.WriteValue(thisCustomer.Address1.Phone1)
                jsonWriter.WritePropertyName("Phone2")
                jsonWriter.WriteValue(thisCustomer.Address1.Phone2)
                jsonWriter.WritePropertyName("Mobile")
                jsonWriter.WriteValue(thisCustomer.Address1.Phone3)

                jsonWriter.WritePropertyName("Fax")
                jsonWriter.WriteValue(thisCustomer.Address1.Fax)
                jsonWriter.WritePropertyName("Email")
                jsonWriter.WriteValue(thisCustomer.Address1.Email)
                jsonWriter.WritePropertyName("Website")
                jsonWriter.WriteValue(thisCustomer.Address1.WWW)

            End If

            ' Home fields come from Address2 and are written only when it is present.
            If thisCustomer.Address2 IsNot Nothing Then
                jsonWriter.WritePropertyName("HomeAddress")
                jsonWriter.WriteValue(thisCustomer.FormattedAddress2)
                jsonWriter.WritePropertyName("HomeSuburb")
                jsonWriter.WriteValue(thisCustomer.Address2.City)
                jsonWriter.WritePropertyName("HomeState")
                jsonWriter.WriteValue(thisCustomer.Address2.State)
                jsonWriter.WritePropertyName("HomePostcode")
                jsonWriter.WriteValue(thisCustomer.Address2.PostCode)
                jsonWriter.WritePropertyName("HomeCountry")
                jsonWriter.WriteValue(thisCustomer.Address2.Country)
            End If

            jsonWriter.WritePropertyName("TaxNumber")
            jsonWriter.WriteValue(thisCustomer.TaxFileNumber)

            jsonWriter.WritePropertyName("CreditLimit")
            ' CreditLimit is sent as text rather than as a JSON number.
            jsonWriter.WriteValue(thisCustomer.CreditLimit.ToString())

            'exported in talreVo support
            jsonWriter.WritePropertyName("Export")
            jsonWriter.WriteValue("1")

            ' The first WriteEndObject closes CustomerDetails and the second closes params.
            ' WriteEnd then closes the root object, giving {"method": ..., "params": {"CompanyID":
            ' n, "CustomerDetails": {...}}}.
            jsonWriter.WriteEndObject()
            jsonWriter.WriteEndObject()
            jsonWriter.WriteEnd()
            ' The finished JSON is taken straight from the StringWriter's underlying builder.
            Dim outString As String = sWriter.GetStringBuilder().ToString()
            sWriter.Close()
            jsonWriter.Flush()
            XML = outString
            ' Basic credentials come from the username and password text boxes on the form.
            customerRequest = WebRequest.Create(v11WebAddress)

            webCredentials = New NetworkCredential()
            webCredentials.UserName = txt_talrevo_username.Text
            webCredentials.Password = txt_talrevo_password.Text

            customerRequest.Credentials = webCredentials
            customerRequest.Method = "POST"

            If V11 = True Then
                customerRequest.ContentType = "application/json"
            Else
                customerRequest.ContentType = "text/xml"
            End If

            Dim postData As Array
            If V11 = True Then
                postData = Encoding.UTF8.GetBytes(XML)
            Else
                postData = Encoding.ASCII.GetBytes(XML)
            End If


            Dim requestStream As Stream

            ' 110000 ms is 110 seconds. It covers both GetRequestStream and GetResponse.
            customerRequest.Timeout = 110000

            ' With the proxy box checked and a port given, the port text goes through CInt and
            ' must be numeric. With a blank port, the proxy is built from the address alone with
            ' local bypass set to True. Proxy credentials are attached only when both the user and
            ' password boxes are non-empty.
            If cb_proxy.Checked = True Then
                Dim proxy As WebProxy
                If txt_proxyport.Text <> "" Then
                    proxy = New WebProxy(Me.txt_proxy.Text, CInt(Me.txt_proxyport.Text))
                Else
                    proxy = New WebProxy(Me.txt_proxy.Text, True)
                End If

                If (Me.txt_proxyUN.Text <> "") And (Me.txt_proxyPass.Text <> "") Then
                    proxy.Credentials = New NetworkCredential(Me.txt_proxyUN.Text, Me.txt_proxyPass.Text)
                End If

                customerRequest.Proxy = proxy
            End If

            ' ContentLength must be set before GetRequestStream opens the body. It is the UTF-8
            ' byte count, which can be larger than the character count; for example, "é" is one
            ' character but two bytes.
            customerRequest.ContentLength = postData.Length

            requestStream = customerRequest.GetRequestStream()

            requestStream.Write(postData, 0, postData.Length)
            requestStream.Close()

            Dim responseXMLreader As StreamReader

            ' Get the response to our web service request.
            Dim responseFromServer As WebResponse = customerRequest.GetResponse()

            ' Create a stream reader to read from the response stream.
            responseXMLreader = New StreamReader(responseFromServer.GetResponseStream(), System.Text.Encoding.UTF8)


            responseXML = responseXMLreader.ReadToEnd()
            responseXMLreader.Close()
            responseFromServer.Close()
            If responseXML <> "" Then
                ' JObject.Parse expects a JSON object. If "result" is present and not null, the
                ' return value is "CLI" plus its text; for example, a result of 1234 gives
                ' "CLI1234" and the counter goes up. Otherwise the raw body is logged, "" is
                ' returned and nothing is counted.
                Dim oJson As JObject = JObject.Parse(responseXML)
                Dim output = oJson("result")
                If output IsNot Nothing AndAlso output.Type <> JTokenType.Null Then
                    returnValue = "CLI" + output.ToString
                    totalCustomersExported += 1
                Else
                    txttoadd = "Error getting response from talreVo: " + responseXML
                    common.writeLogToTalreVo("", "Error", txttoadd, 0, "")
                End If
            Else
                ' An empty response body is logged as an error, and the return value stays "".
                txttoadd = "Error getting response from talreVo: No Response Returned"
                common.writeLogToTalreVo("", "Error", txttoadd, 0, "")
            End If
        Else
            ' This assigns the callback on ServicePointManager, which is process-wide. It applies
            ' to every later HTTPS request in the process, not only this one.
            ServicePointManager.ServerCertificateValidationCallback = New RemoteCertificateValidationCallback(AddressOf ValidateCertificate)
            Dim requestXMLStream As MemoryStream = New MemoryStream()
            Dim customerWriter As XmlWriter = XmlWriter.Create(requestXMLStream)

            ' The document's shape is Tasks, containing Login (User, Pass and an optional
            ' CompanyID) followed by InsertCustomer (the customer fields).
            customerWriter.WriteStartElement("Tasks")
            customerWriter.WriteStartElement("Login")
            customerWriter.WriteElementString("User", talrevo_user)
            customerWriter.WriteElementString("Pass", talrevo_pass)
            ' For set_for "L" or "S", the company ID goes inside Login. For "E", company_ID goes
            ' inside InsertCustomer instead. Any other value sends no company ID.
            If (set_for = "L") Or (set_for = "S") Then
                customerWriter.WriteElementString("CompanyID", simprolite_ID)
            End If
            customerWriter.WriteEndElement()

            customerWriter.WriteStartElement("InsertCustomer")
            If set_for = "E" Then
                customerWriter.WriteElementString("CompanyID", company_ID)
            End If
            ' Individuals send FirstName, LastName and CompanyName, with CompanyName taken from
            ' Name.
            If thisCustomer.IsIndividual = True Then
                customerWriter.WriteElementString("FirstName", thisCustomer.FirstName)
                customerWriter.WriteElementString("LastName", thisCustomer.LastName)
                customerWriter.WriteElementString("CompanyName", thisCustomer.Name)
            Else
                customerWriter.WriteElementString("CompanyName", thisCustomer.Name)
            End If
            ' Address1 fills both the Mail and the Home elements. If Address2 is also present, a
            ' second set of Home elements follows from Address2, so the document carries both
            ' sets.
            If thisCustomer.Address1 IsNot Nothing Then
                customerWriter.WriteElementString("MailAddress", thisCustomer.FormattedAddress)
                customerWriter.WriteElementString("MailSuburb", thisCustomer.Address1.City)
                customerWriter.WriteElementString("MailState", thisCustomer.Address1.State)
                customerWriter.WriteElementString("MailPostCode", thisCustomer.Address1.PostCode)
                customerWriter.WriteElementString("HomeAddress", thisCustomer.FormattedAddress)
                customerWriter.WriteElementString("HomeSuburb", thisCustomer.Address1.City)
                customerWriter.WriteElementString("HomeState", thisCustomer.Address1.State)
                customerWriter.WriteElementString("HomePostCode", thisCustomer.Address1.PostCode)
                customerWriter.WriteElementString("Country", thisCustomer.Address1.Country)
                customerWriter.WriteElementString("Phone1", thisCustomer.Address1.Phone1)
                customerWriter.WriteElementString("Phone2", thisCustomer.Address1.Phone2)
                customerWriter.WriteElementString("Mobile", thisCustomer.Address1.Phone3)
                customerWriter.WriteElementString("Fax", thisCustomer.Address1.Fax)
                customerWriter.WriteElementString("Email", thisCustomer.Address1.Email)
                customerWriter.WriteElementString("Website", thisCustomer.Address1.WWW)
            End If
            If thisCustomer.Address2 IsNot Nothing Then
                customerWriter.WriteElementString("HomeAddress", thisCustomer.FormattedAddress2)
                customerWriter.WriteElementString("HomeSuburb", thisCustomer.Address2.City)
                customerWriter.WriteElementString("HomeState", thisCustomer.Address2.State)
                customerWriter.WriteElementString("HomePostCode", thisCustomer.Address2.PostCode)
            End If
            ' The customer's TaxFileNumber is sent in the ABN element.
            customerWriter.WriteElementString("ABN", thisCustomer.TaxFileNumber)
            customerWriter.WriteEndElement()
            customerWriter.WriteEndElement()
            ' Closing the writer flushes the XML into requestXMLStream. This must happen before
            ' the stream is handed on, or the document would be incomplete.
            customerWriter.Close()

            ' The response is cleaned in steps. Everything before the first "<" is dropped, the
            ' text goes through common.remove_tags, and " & " is escaped so LoadXml accepts it;
            ' for example, "Smith & Co" becomes "Smith &amp; Co". An ampersand without a space on
            ' each side is left as it is.
            responseXML = CStr(common.getsimPROResponse(requestXMLStream, False, "", "", Nothing, True, False, False))
            responseXML = responseXML.Substring(responseXML.IndexOf("<"))
            responseXML = CStr(common.remove_tags(responseXML, True))
            responseXML = Replace(responseXML, " & ", " &amp; ")

            Dim responseDoc As XmlDocument = New XmlDocument()
            responseDoc.LoadXml(responseXML)
            ' An Errors element means the insert failed. "//Error" is an absolute XPath, so it
            ' searches the whole document rather than just errorsNode. The loop keeps the Message
            ' of the last Error that has one.
            Dim responseNodes As XmlNodeList = responseDoc.GetElementsByTagName("Errors")
            If responseNodes.Count > 0 Then
                Dim errorsNode As XmlNode = responseNodes.Item(0)
                Dim errorList As XmlNodeList = errorsNode.SelectNodes("//Error")
                Dim errorMessage As String = ""
                For errorIndex As Integer = 0 To errorList.Count - 1
                    If errorList(errorIndex).SelectSingleNode("./Message") IsNot Nothing Then
                        errorMessage = errorList(errorIndex).SelectSingleNode("./Message").InnerText
                    End If
                Next
                lbl_import_status.Text = "ERROR: Import of Customer " + thisCustomer.Name + " Not Successful"
                ' DoEvents lets the status label repaint during the import. The same error text
                ' then goes to the progress box, the remote log and the local import log.
                Application.DoEvents()
                Dim errorText As String = "ERROR: Customer: " + thisCustomer.Name + " - Not Successful. " + errorMessage
                initial_import_progress.AppendText(errorText + vbCrLf)
                txttoadd = "Initial Import: " + errorText
                common.writeLogToTalreVo(thisCustomer.Name, "MYOB Customer", txttoadd, 3, "")
                common.write_importlog(errorText)
            Else
                ' On success, "//Status" also searches the whole document, and the last Status
                ' with an ID gives the return value. The counter goes up even if no ID is found,
                ' in which case "" is returned.
                responseNodes = responseDoc.GetElementsByTagName("InsertCustomer")
                Dim insertNode As XmlNode = responseNodes.Item(0)
                Dim statusList As XmlNodeList = insertNode.SelectNodes("//Status")
                For statusIndex As Integer = 0 To statusList.Count - 1
                    If statusList(statusIndex).SelectSingleNode("./ID") IsNot Nothing Then
                        returnValue = statusList(statusIndex).SelectSingleNode("./ID").InnerText
                    End If
                Next
                totalCustomersExported += 1
            End If
        End If

        Return returnValue
    End Function

End Class
