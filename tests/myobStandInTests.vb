' The MYOB stand-in (stubs/myob, started by stubs/start) reached through the program's own connection
' string and SQL: the company test, a card import read back by the card query, an inventory journal in
' MYOB's multi-row form, an invoice, payment and bill read back by the duplicate and verify checks, and a
' refused row in MYOB's error form.
<Collection("gui")>
Public Class myobStandInTests

    ' The program's own connection string (myobCS, with the driver its registry scan picks) for the
    ' settings user "Administrator", no password and the data file "myob".
    Private Shared ReadOnly myobCS As String = programConnectionString()

    Private Shared Function programConnectionString() As String
        Dim form As New MYOBenterprise.AccountingLinkMain()
        form.txt_myob_username.Text = "Administrator"
        form.txt_location_of_data_file.Text = "myob"
        Return form.myobCS("")
    End Function

    Private Shared ReadOnly rnd As New Random()

    ' Numbers not used by an earlier run, as the data file keeps what was imported.
    Private Shared Function newNumber() As String
        SyncLock rnd
            Return rnd.Next(1000000, 9999999).ToString()
        End SyncLock
    End Function

    ' One import statement in its own transaction, as the post_* routines run it.
    Private Shared Sub import(sql As String)
        Using conn As New OdbcConnection(myobCS)
            conn.Open()
            Dim tran As OdbcTransaction = conn.BeginTransaction()
            Dim cmd As New OdbcCommand(sql, conn, tran)
            cmd.ExecuteNonQuery()
            tran.Commit()
        End Using
    End Sub

    Private Shared Function readAll(sql As String, ParamArray values As String()) As List(Of String())
        Dim rows As New List(Of String())
        Using conn As New OdbcConnection(myobCS)
            conn.Open()
            Dim cmd As New OdbcCommand(sql, conn)
            For Each v In values
                cmd.Parameters.AddWithValue("?", v)
            Next
            Dim reader As OdbcDataReader = cmd.ExecuteReader()
            While reader.Read()
                Dim row(reader.FieldCount - 1) As String
                For i = 0 To reader.FieldCount - 1
                    row(i) = reader.GetString(i)
                Next
                rows.Add(row)
            End While
        End Using
        Return rows
    End Function

    <Fact>
    Public Sub TestConnectionReadsTheCompanyOfTheDataFile()
        ' myobCS's driver scan reads the driver names from this key and picks MYOAU1001 from it.
        Dim key = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\ODBC\ODBCINST.INI", False)
        Assert.Contains("MYOAU1001", key.GetSubKeyNames())
        Using conn As New OdbcConnection(myobCS)
            conn.Open()
            Dim reader = New OdbcCommand("select CompanyName from DataFileInformation", conn).ExecuteReader()
            reader.Read()
            Assert.Equal("Clearwater Plumbing Pty Ltd", reader.GetString(0))
        End Using
    End Sub

    <Fact>
    Public Sub ImportedCustomerCardIsReadByTheCardQueries()
        Dim id = "CLI" & newNumber()
        import("insert into Import_Customer_Cards (FirstName, CoLastName, Address1AddressLine1, Address1City, Address1State, Address1PostCode, Address1Country, Address1Phone1, Address1Phone2, Address1Phone3, Address1Fax, Address1Email, Address1Website, Address2AddressLine1, Address2City, Address2State, Address2PostCode, Notes, ABN, CardID, PaymentIsDue, BalanceDueDays, Address1AddressLine2, Address1AddressLine3, Address1AddressLine4, Address2AddressLine2, Address2AddressLine3, Address2AddressLine4) values ('Ana', 'O''Neil', '5 Bay Road', 'C:\Drive', 'NSW', '2000', 'Australia', '02 1', '', '', '', 'ana@example.com', '', 'PO Box 9', 'Sydney', 'NSW', '2001', '', '', '" & id & "', '2', '30', '', '', '', '', '', '')")
        ' The initial import's query of customers with both addresses (AccountingLinkMain.MyobCustomers.vb).
        Dim rows = readAll("select C.CardRecordID, C.Name, C.IsInactive, C.ABN, C.IsIndividual, C.LastName, C.FirstName, A.StreetLine1, A.City, A.State, A.Postcode, A.Country, A.Phone1, A.Phone2, A.Phone3, A.Fax, A.Email, A.WWW, A.StreetLine2, A.StreetLine3, A.StreetLine4, A2.StreetLine1, A2.City, A2.State, A2.Postcode, A2.Country, A2.Phone1, A2.Phone2, A2.Phone3, A2.Fax, A2.Email, A2.WWW, A2.StreetLine2, A2.StreetLine3, A2.StreetLine4, C.CardIdentification, C.CreditLimit from Customers C LEFT OUTER JOIN Address A ON C.CardRecordID = A.CardRecordID LEFT OUTER JOIN Address A2 ON C.CardRecordID = A2.CardRecordID where C.IsInactive = 'N' and (A.CardRecordID = NULL or A.location = 1) and (A2.CardRecordID = NULL or A2.location = 2)")
        Dim card = rows.Single(Function(r) r(35) = id)
        Assert.Equal({"O'Neil, Ana", "N", "Y", "O'Neil", "Ana", "5 Bay Road", "C:\Drive"}, {card(1), card(2), card(4), card(5), card(6), card(7), card(8)})
        Assert.Equal("PO Box 9", card(21))
        ' The same card ID again updates that card (UPDATE_DUPLICATES) rather than adding one.
        import("insert into Import_Customer_Cards (CoLastName, CardID) values ('Ana O''Neil Plumbing', '" & id & "')")
        Dim again = readAll("select C.CardRecordID, C.Name, C.CardIdentification, C.FirstName, C.LastName, C.IsIndividual from Customers C").Where(Function(r) r(2) = id).ToList()
        Assert.Equal({card(0), "Ana O'Neil Plumbing", "N"}, {again.Single()(0), again.Single()(1), again.Single()(5)})
    End Sub

    <Fact>
    Public Sub MultiRowInventoryJournalMakesOneJournalWithBothLines()
        Dim no = "IJ" & newNumber()
        import("insert into Import_General_Journals (JournalNumber,JournalDate,Memo,AccountNumber,DebitExTaxAmount,DebitIncTaxAmount,CreditExTaxAmount,CreditIncTaxAmount, GSTBASReporting) values (('" & no & "','15-12-2026','Pipe (20mm), used','1-1300','0','0','150.00','0','A'),('" & no & "','15-12-2026','Pipe (20mm), used','5-1000','150.00','0','0','0','A'))")
        Dim journal = readAll("select GeneralJournalID from GeneralJournals where GeneralJournalNumber = ?", no).Single()
        Dim lines = readAll("select TaxExclusiveAmount from GeneralJournalLines where GeneralJournalID = ?", journal(0))
        Assert.Equal({"-150", "150"}, lines.Select(Function(r) r(0)).OrderBy(Function(a) CDbl(a)))
    End Sub

    <Fact>
    Public Sub ImportedInvoicePaymentAndBillAreFoundByTheDuplicateAndVerifyChecks()
        Dim no = newNumber()
        import("insert into Import_Service_Sales (CoLastName,InvoiceNumber,SaleDate,Description,AccountNumber,ExTaxAmount,IncTaxAmount,CardID,TaxCode) values (('Nguyen','" & no & "','15-12-2026','Labour','4-1000','100','110','CLI12','GST'),('Nguyen','" & no & "','15-12-2026','Parts','4-1000','50','55','CLI12','GST'))")
        ' Invoice numbers are looked up zero-padded to 8 digits (AccountingLinkMain.InvoiceChecks.vb).
        Assert.Single(readAll("select InvoiceNumber from Sales where InvoiceNumber = '0" & no & "'"))
        import("insert into Import_Receive_Payments (CoLastName, DepositAccount, ReceiptDate, InvoiceNumber, AmountApplied, CardID, TransactionID) values ('Nguyen', '1-1110', '16-12-2026', '" & no & "', '165', 'CLI12', 'CR" & no & "')")
        Assert.Single(readAll("select CustomerPaymentNumber from CustomerPayments where CustomerPaymentNumber = 'CR" & no & "'"))
        import("insert into Import_Service_Purchases (CoLastName,PurchaseNumber,SuppliersNumber,Description,AccountNumber,ExTaxAmount,IncTaxAmount,CardID,TaxCode) values (('Brown','','B" & no & "','Hire','6-1000','80','88','SUP7','NCG'),('Brown','','B" & no & "','Fuel','6-1000','20.5','22.55','SUP7','NCG'))")
        Assert.Single(readAll("select P.SupplierInvoiceNumber,P.TotalLines,S.CardIdentification from Purchases P, Suppliers S where SupplierInvoiceNumber = ? and P.CardRecordID = S.CardRecordID and S.CardIdentification = ? and P.TotalLines = ?", "B" & no, "SUP7", "100.5"))
    End Sub

    <Fact>
    Public Sub RefusedRowComesBackAsMyobError()
        Dim ex = Assert.Throws(Of OdbcException)(Sub() import("insert into Import_Service_Sales (CoLastName,InvoiceNumber,AccountNumber,ExTaxAmount,CardID) values ('Nobody','" & newNumber() & "','4-1000','10','CLI0')"))
        ' The post routines keep the text after the last "ODBC]" and drop its leading "- ".
        Dim parts = Split(ex.Message, "ODBC]")
        Assert.Equal("- Customer not found. Sale invoice not imported.", parts(parts.Length - 1).TrimStart(" "c))
        ex = Assert.Throws(Of OdbcException)(Sub() import("insert into Import_General_Journals (JournalNumber,Memo,AccountNumber,DebitExTaxAmount) values ('GJ" & newNumber() & "','x','9-9999','1')"))
        Assert.EndsWith("[ODBC] - Account number not found in list of postable accounts.", ex.Message)
    End Sub

End Class
