' Both functions look up a supplier bill in MYOB over ODBC, joined to its supplier card: the first
' runs before a bill is written, to find an existing match, and the second runs afterwards, to
' confirm the bill is there. Each gets its connection string from myobCS, picks the bill table by
' newGenODBC, opens its own connection and binds positional parameters. Any exception is caught
' and turned into the same answer as "not found".
Imports System.Data.Odbc

Partial Public Class AccountingLinkMain
    Inherits Form

    'function to check for existing supinv in MYOB before write
    Function check_for_supinvDupes(supinv, cardID, ex_tax_amt)
        Dim myobConnect As String
        myobConnect = myobCS("")
        Me.MYOBConnectionDupCheck.ConnectionString = myobConnect

        Dim qstring As String
        Dim tablename As String
        tablename = "Purchases"
        ' When newGenODBC is set, bills are read from PurchaseBills instead of Purchases, and the
        ' query text is the same for both.
        If newGenODBC = True Then tablename = "PurchaseBills"
        ' ODBC placeholders are bound by position, so the three AddWithValue calls below must stay
        ' in this order; the "?" names passed to them do nothing.
        qstring = "select P.SupplierInvoiceNumber,P.TotalLines,S.CardIdentification from " + tablename + " P, Suppliers S where SupplierInvoiceNumber = ? and P.CardRecordID = S.CardRecordID and S.CardIdentification = ? and P.TotalLines = ?"

        Try

            MYOBConnectionDupCheck.Open()

            Dim query As OdbcCommand = New OdbcCommand(qstring, Me.MYOBConnectionDupCheck)
            query.Parameters.AddWithValue("?", Trim(supinv))
            ' Appending "" turns a Nothing card ID into an empty string before it is bound.
            query.Parameters.AddWithValue("?", cardID & "")
            ' TotalLines must equal this amount exactly, so the same invoice number on the same
            ' card with a different amount is not treated as a duplicate.
            query.Parameters.AddWithValue("?", ex_tax_amt)
            Dim queryAdapter As OdbcDataAdapter
            queryAdapter = New OdbcDataAdapter()
            queryAdapter.SelectCommand = query

            Dim qreader As OdbcDataReader

            qreader = query.ExecuteReader

            Dim counter As Int64 = 0

            'if existing supinv found in MYOB
            If qreader.Read Then
                Dim results As String
                Dim sup_inv_result As String
                Dim ex_tax_result As String
                sup_inv_result = qreader.GetString(0)
                ex_tax_result = qreader.GetString(1)
                results = qreader.GetString(2)
                MYOBConnectionDupCheck.Close()
                Return "yes"
            Else
                MYOBConnectionDupCheck.Close()
                Return "no"
            End If

        Catch ex As Exception
            ' A failed check is logged at level 2 and then reported as "no", the same answer as
            ' finding no duplicate.
            common.writeLogToTalreVo(Trim(supinv), "MYOB Bill", "Duplicate Check for " & Trim(supinv) & " failed.  This may create a duplicate record in MYOB." & vbNewLine & "Exception Error Message: " & vbNewLine & ex.Message, 2, "")
            MYOBConnectionDupCheck.Close()
            Return "no"
        End Try

    End Function

    'function to verify new MYOB bill written is actually in MYOB.
    Function verify_supinv(supinv, cardID)
        Dim myobConnect As String
        myobConnect = myobCS("")
        Me.MYOBConnectionVerify.ConnectionString = myobConnect
        Dim qstring As String
        Dim tablename As String
        tablename = "Purchases"
        If newGenODBC = True Then

            tablename = "PurchaseBills"

        End If
        ' Amount is left out here, so any bill with this invoice number and card counts as
        ' verified.
        qstring = "select P.SupplierInvoiceNumber, S.CardIdentification from " & tablename & " P, Suppliers S where SupplierInvoiceNumber = ? and P.CardRecordID = S.CardRecordID and S.CardIdentification = ?"


        Try

            MYOBConnectionVerify.Open()

            Dim query As OdbcCommand = New OdbcCommand(qstring, Me.MYOBConnectionVerify)
            query.Parameters.AddWithValue("?", Trim(supinv))
            query.Parameters.AddWithValue("?", cardID & "")
            Dim queryAdapter As OdbcDataAdapter
            queryAdapter = New OdbcDataAdapter()
            queryAdapter.SelectCommand = query

            Dim qreader As OdbcDataReader
            qreader = query.ExecuteReader

            If qreader.HasRows = True Then
                MYOBConnectionVerify.Close()
                Return " [Verified OK]"
            Else
                MYOBConnectionVerify.Close()
                Return " [Could not be verified]"

            End If

        Catch ex As Exception
            MYOBConnectionVerify.Close()
            Return " [Could not be verified]"
        End Try
    End Function

End Class
