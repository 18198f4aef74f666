' Looks up a purchase bill by supplier invoice number joined to the supplier with the given card
' identification, and returns a bracketed status text instead of a Boolean.
Imports System.Data.Odbc
Imports System.Data
Imports Newtonsoft.Json


Partial Public Class AccountingLinkMain
    Inherits System.Windows.Forms.Form


    Public Function verify_coninv(ByVal supinv, ByVal cardID)
        Dim connectionString As String = myobCS("")
        MYOBConnectionVerify.ConnectionString = connectionString
        Dim myStatementa As String
        Dim bills_table = "Purchases"
        ' Newer drivers name the bills table PurchaseBills instead of Purchases.
        If newGenODBC Then
            bills_table = "PurchaseBills"
        End If
        ' Quotes are doubled so values sit inside SQL literals, e.g. O'Brien becomes O''Brien;
        ' appending "" turns Nothing into an empty string.
        myStatementa = "select P.SupplierInvoiceNumber,S.CardIdentification from " & bills_table & " P, Suppliers S where SupplierInvoiceNumber = '" & Replace(supinv & "", "'", "''") & "' and P.CardRecordID = S.CardRecordID and S.CardIdentification = '" & Replace(cardID & "", "'", "''") & "'"

        Try
            MYOBConnectionVerify.Open()
            Dim myAdapter As OdbcDataAdapter
            Dim myCommanda As New OdbcCommand(myStatementa, MYOBConnectionVerify)
            myAdapter = New OdbcDataAdapter
            myAdapter.SelectCommand = myCommanda
            Dim myReader As OdbcDataReader = myCommanda.ExecuteReader()
            Dim iLoop As Long = 0
            ' One matching row is enough to verify; the values read are not compared further.
            If myReader.Read Then
                Dim cardIDdb As String
                Dim supinvdb As String = myReader.GetString(0)
                cardIDdb = myReader.GetString(1)
                MYOBConnectionVerify.Close()
                Return " [Verified OK]"
            Else
                MYOBConnectionVerify.Close()
                Return " [Could not be verified]"
            End If

        Catch myerror As Exception
            MYOBConnectionVerify.Close()
            Return " [Could not be verified]"
        End Try

    End Function


End Class
