' Checks whether an invoice or customer payment number already exists in the MYOB database over
' ODBC, and reports the result as a string. Each check builds its connection string with myobCS
' and assigns it to a class-level connection (MYOBConnectionDupCheck or MYOBConnectionVerify). It
' then opens the connection, runs a one-column select and closes the connection before returning,
' including after an exception. Invoice lookups use the "SalesInvoices" table when newGenODBC is
' set and "Sales" otherwise.
Option Strict Off
Option Explicit On

Imports System.Data.Odbc
Imports Newtonsoft.Json.Linq
Imports IniParser

Partial Public Class AccountingLinkMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns "yes" when the invoice number is found and "no" otherwise. Passing noPad searches
    ''' for the number exactly as given.
    ''' </summary>
    Public Function check_for_dupes(ByVal inv As String, Optional ByVal noPad As Boolean = False)
        ' Numbers shorter than eight characters are zero-padded so they match stored numbers, e.g.
        ' "4521" becomes "00004521". Longer numbers are used unchanged.
        If inv.Length < 8 And Not noPad Then
            inv = inv.PadLeft(8, "0"c)
        End If

        Dim CreateCommand As OdbcCommand
        Dim reader As OdbcDataReader
        Dim readcount As Long

        Dim cString As String = myobCS("")
        MYOBConnectionDupCheck.ConnectionString = cString

        Dim SQLstring As String
        Dim tName As String = "Sales"

        If newGenODBC Then
            tName = "SalesInvoices"
        End If

        ' Single quotes are doubled so the number stays inside the SQL string literal, e.g. O'1 is
        ' sent as 'O''1'.
        SQLstring = "select InvoiceNumber from " & tName & " where InvoiceNumber = '" & inv.ToString.Replace("'", "''") & "'"

        Dim DataAdapter As OdbcDataAdapter
        Try
            MYOBConnectionDupCheck.Open()
            CreateCommand = New OdbcCommand(SQLstring, MYOBConnectionDupCheck)
            DataAdapter = New OdbcDataAdapter
            DataAdapter.SelectCommand = CreateCommand
            reader = CreateCommand.ExecuteReader

            readcount = 0

            ' Only the first row matters. The connection is closed in both branches because the
            ' early Return skips any later cleanup.
            If reader.Read Then
                'Record was found.
                MYOBConnectionDupCheck.Close()
                Return "yes"
            Else
                MYOBConnectionDupCheck.Close()
                Return "no"
            End If

        Catch ex As Exception
            'Default to Saying no, because we have a problem.
            common.writeLogToTalreVo(inv.ToString, "MYOB Invoice", "Duplicate Check for Invoice " & inv.ToString & " failed.  This may create a duplicate record in MYOB." & vbCrLf & "Exception Error Message: " & vbCrLf & ex.Message, 2, "")
            ' A failed check answers "no", so a caller treats the invoice as new. That is why the
            ' failure is logged with the invoice number first.
            MYOBConnectionDupCheck.Close()
            Return "no"
        End Try

    End Function


    ''' <summary>
    ''' Unlike check_for_dupes, padding here cannot be turned off. Both results begin with a space,
    ''' apparently so they can be appended straight onto a message.
    ''' </summary>
    Public Function verify_invoice(ByVal inv As String)
        'Given an invoice returns string [Verified OK] if the invoice exists in MYOB.  If not found or some error
        'returns [Could not be verified].
        'Used to "verify" invoices actually went into MYOB when this program attempted to create them.
        Dim invoice As String = inv
        If inv.Length < 8 Then
            invoice = invoice.PadLeft(8, "0"c)
        End If
        Dim cString As String = myobCS("")
        Dim SQLstring As String

        MYOBConnectionVerify.ConnectionString = cString

        Dim tName As String = "Sales"

        If newGenODBC Then
            tName = "SalesInvoices"
        End If

        SQLstring = "select InvoiceNumber from " & tName & " where InvoiceNumber = '" & invoice.Replace("'", "''") & "'"

        Try
            MYOBConnectionVerify.Open()
            Dim CreateCommand As New OdbcCommand(SQLstring, MYOBConnectionVerify)
            Dim DataAdapter As New OdbcDataAdapter
            DataAdapter.SelectCommand = CreateCommand
            Dim reader As OdbcDataReader = CreateCommand.ExecuteReader
            Dim readcount As Long = 0

            ' HasRows gives the same found/not-found answer as Read here, without consuming a row.
            If reader.HasRows Then
                MYOBConnectionVerify.Close()
                Return " [Verified OK]"
            Else
                MYOBConnectionVerify.Close()
                Return " [Could not be verified]"
            End If

        Catch ex As Exception
            ' Errors are not logged here; they simply report the invoice as unverified.
            MYOBConnectionVerify.Close()
            Return " [Could not be verified]"
        End Try
    End Function

    ''' <summary>
    ''' The payment argument is untyped, so any value is accepted and turned into text with
    ''' ToString.
    ''' </summary>
    Public Function verify_payment(ByVal payment)

        Dim prefix As String = ""

        ' When V11 is set, stored payment numbers carry a "CR" prefix, so payment 17 is looked up
        ' as "CR17".
        If V11 Then
            prefix = "CR"
        End If

        Dim SQLstring As String = "select CustomerPaymentNumber from CustomerPayments where CustomerPaymentNumber = '" & prefix & payment.ToString.Replace("'", "''") & "'"
        Dim cString As String = myobCS("")

        MYOBConnectionVerify.ConnectionString = cString
        Try

            MYOBConnectionVerify.Open()
            Dim CreateCommand As New OdbcCommand(SQLstring, MYOBConnectionVerify)
            Dim DataAdapter As New OdbcDataAdapter
            DataAdapter.SelectCommand = CreateCommand
            Dim reader As OdbcDataReader = CreateCommand.ExecuteReader
            Dim readcount As Long = 0

            If reader.Read Then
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
