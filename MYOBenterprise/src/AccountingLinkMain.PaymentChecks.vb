' Three checks and writes against the MYOB company file over ODBC, each pointing a shared
' form-level connection at the string from myobCS before opening it. The finance-charge writer
' consults check_for_dupes first and only executes its SQL when no duplicate is reported. The
' invoice and payment checks each run one lookup query per id. Each routine closes its connection
' on every exit path.
Imports System.Data.Odbc
Imports System.Text.RegularExpressions

Partial Public Class AccountingLinkMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the caller-built SQL in financeInfo inside a transaction and always returns an empty
    ''' string; outcomes reach the caller only through the log entries written with levels 1
    ''' (created), 2 (duplicate) and 3 (error).
    ''' </summary>
    Public Function createFinanceCharge(ByVal financeInfo As String, ByVal PaymentNo As String)
        Dim fCommand As String = financeInfo
        Dim result As String
        Dim writeToMyob As Boolean
        Dim internalConnectionString As String

        Application.DoEvents()

        internalConnectionString = myobCS("")
        MYOBConnectionFinanceCharge.ConnectionString = internalConnectionString
        Dim pmr As OdbcCommand
        pmr = New OdbcCommand
        pmr = MYOBConnectionFinanceCharge.CreateCommand

        result = ""

        writeToMyob = True
        Try
            ' The duplicate key drops any "CR" from the payment number, so payment CR1234 is
            ' checked and logged as FC1234.
            result = check_for_dupes("FC" & PaymentNo.Replace("CR", ""), True)

            If result <> "yes" Then
                MYOBConnectionFinanceCharge.Open()
                Dim MyTrans As OdbcTransaction
                MyTrans = MYOBConnectionFinanceCharge.BeginTransaction
                pmr.Transaction = MyTrans
                pmr.CommandText = fCommand
                pmr.ExecuteNonQuery()
                MyTrans.Commit()
                MYOBConnectionFinanceCharge.Close()
                common.writeLogToTalreVo("FC" & PaymentNo.Replace("CR", ""), "Invoice", "Created Finance Charge Invoice for Payment " & PaymentNo, 1, "")
                writeToMyob = True
            Else

                txttoadd = "[Duplicate Finance Charge for Payment " & PaymentNo & " in MYOB]"
                common.writeLogToTalreVo("FC" & PaymentNo.Replace("CR", ""), "Invoice", txttoadd, 2, "")

            End If
        Catch ex As OdbcException
            ' ODBC and other failures are handled alike: close the connection and log the message
            ' at level 3 instead of rethrowing.
            MYOBConnectionFinanceCharge.Close()
            Dim st As New StackTrace(ex, True)
            common.writeLogToTalreVo("FC" & PaymentNo.Replace("CR", ""), "Invoice", ex.Message, 3, "")

        Catch ex As Exception
            MYOBConnectionFinanceCharge.Close()
            Dim st As New StackTrace(ex, True)
            common.writeLogToTalreVo("FC" & PaymentNo.Replace("CR", ""), "Invoice", ex.Message, 3, "")

        End Try
        Return ""
    End Function


    ''' <summary>
    ''' Returns the numeric ids that no invoice row matches; the array always has one more slot than
    ''' ids found, with the last left Nothing.
    ''' </summary>
    Public Function check_for_missing_invoices(ByVal invoices() As String)
        Dim missingInvoices() As String
        ReDim missingInvoices(0)
        Dim n As Integer = 0
        For Each invoiceid As String In invoices
            If invoiceid <> Nothing Then
                Try
                    If invoiceid.Length < 8 Then
                        ' Short ids are zero-filled to eight digits, so "123" is looked up as
                        ' 00000123.
                        invoiceid = invoiceid.PadLeft(8, CChar("0"))
                    End If
                    If Not Regex.IsMatch(invoiceid, "^[0-9]+$") Then
                        ' Ids with non-digit characters are skipped without being reported, since
                        ' they would otherwise be spliced unquoted into the query; the Finally
                        ' block still runs.
                        Exit Try
                    End If
                    Dim internalConnectionString As String
                    internalConnectionString = myobCS("")
                    MYOBConnectionMissingInvoice.ConnectionString = internalConnectionString
                    Dim checkQ As String
                    Dim table As String = "Sales"
                    ' The table name depends on newGenODBC, so that flag must be set before this
                    ' is called.
                    If newGenODBC Then table = "SalesInvoices"
                    checkQ = "select " & "InvoiceNumber" & " from " & table & " where " & "InvoiceNumber" & " = " & invoiceid
                    MYOBConnectionMissingInvoice.Open()
                    Dim myCommand As OdbcCommand
                    Dim da As OdbcDataAdapter
                    myCommand = New OdbcCommand(checkQ, MYOBConnectionMissingInvoice)
                    da = New OdbcDataAdapter
                    da.SelectCommand = myCommand
                    Dim dv As OdbcDataReader = myCommand.ExecuteReader
                    If dv.Read Then
                    Else
                        'invoice is not in system
                        ReDim Preserve missingInvoices(missingInvoices.Length)
                        missingInvoices(n) = invoiceid
                        n = n + 1
                    End If
                Catch ex As Exception

                Finally
                    MYOBConnectionMissingInvoice.Close()
                End Try
            End If
        Next
        Return missingInvoices
    End Function


    ''' <summary>
    ''' Returns "yes" when a customer payment with this number exists and "no" otherwise.
    ''' </summary>
    Public Function multi_check_for_paydupes(ByVal payment)
        Dim crString As String = ""
        If V11 = True Then
            crString = "CR"
        End If
        ' With V11 set, payment 1234 is matched as 'CR1234'; single quotes are doubled so a quote
        ' in the number cannot end the string literal.
        Dim checkQ As String = "select " & "CustomerPaymentNumber" & " from " & "CustomerPayments" & " where " & "CustomerPaymentNumber" & " = '" & (crString & payment.ToString).Replace("'", "''") & "'"
        Dim internalConnectionString As String
        internalConnectionString = myobCS("")
        MYOBConnectionDupCheck.ConnectionString = internalConnectionString
        Try
            MYOBConnectionDupCheck.Open()
            Dim myCommand As OdbcCommand
            Dim da As OdbcDataAdapter
            myCommand = New OdbcCommand(checkQ, MYOBConnectionDupCheck)
            da = New OdbcDataAdapter
            da.SelectCommand = myCommand
            Dim dv As OdbcDataReader = myCommand.ExecuteReader

            Dim currentInvoice As Long = 0
            If dv.Read Then
                MYOBConnectionDupCheck.Close()
                Return "yes"
            Else
                MYOBConnectionDupCheck.Close()
                Return "no"
            End If
        Catch ex As Exception
            MYOBConnectionDupCheck.Close()
            ' Unlike the invoice check, errors here are rethrown after the connection is closed.
            Throw

        End Try
    End Function

End Class
