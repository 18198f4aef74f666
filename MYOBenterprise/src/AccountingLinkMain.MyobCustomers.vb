' Holds the MYOB side of the accounting link form: it reports the result of the background
' connection test, switches and saves the TalreVo company settings, and reads MYOB customer cards
' over ODBC. getMYOBCLients runs five queries against Customers in a fixed order and uses the
' shared customerList of record IDs so each card is handled by the first query that returns it.
' The first four queries fill the returned list with progressively less address data. The last
' query only adds customers no earlier query recorded to the caller's CustomerCardIDs list, with a
' blank new card ID. The company handler relies on company_Name and company_ID_Array lining up
' index by index.
Imports System.ComponentModel
Imports System.Text
Imports System.Data.Odbc
Imports Newtonsoft.Json
Imports IniParser
Imports IniParser.Model
Imports System.Management

Partial Public Class AccountingLinkMain
    Inherits System.Windows.Forms.Form

    'declare variables here for subs/functions access

    Private Sub MYOBTest_worker_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles MYOBTest_worker.RunWorkerCompleted
        ' Runs on the UI thread once MYOBTest_worker finishes, so the labels and buttons can be
        ' touched directly; the worker signals failure by leaving a non-empty connection_error and
        ' success through myob_company_name.
        If Not connection_error = "" Then
            'Test failed, prompt with error
            txt_test.Text &= "FAILED" & vbNewLine.ToString & connection_error & vbNewLine.ToString
            txttoadd = "MYOB Test Failed: " & connection_error
            common.writeLogToTalreVo("", "Error", txttoadd, 0, "")
            ' Disabling the initial import after a failed test keeps an import from starting
            ' against a connection that did not open.
            btn_initial_import.Enabled = False
        Else
            lbl_myob_company_name.Text = myob_company_name
            txt_test.Text &= "SUCCESSFUL" & vbNewLine.ToString & "Connected to " & myob_company_name
            txttoadd = "MYOB Test Success: Connected to " & myob_company_name
            ' The numeric level passed here differs from the failure branch's, so the two outcomes
            ' are logged as different entries.
            common.writeLogToTalreVo("", "Info", txttoadd, 9, "")
            btn_initial_import.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Ignores an empty selection apart from warning the user, so nothing is saved and the
    ''' previously selected company stays in effect.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles cb_talrevo_company.SelectedIndexChanged
        If cb_talrevo_company.SelectedItem = "" Then
            MsgBox("You have to select a company.")
        Else
            ' Saving happens before company_ID is reassigned, so whatever save_talrevoMYOBsettings
            ' writes still uses the previously selected company.
            save_talrevoMYOBsettings(False)
            Dim i As Integer
            If Not cb_talrevo_company.SelectedItem = "" Then
                ' company_ID first holds the display text; it is only replaced by a real ID if the
                ' name is found in company_Name below, otherwise it stays as the text and no ini
                ' entry is written.
                company_ID = cb_talrevo_company.SelectedItem
                lbl_talrevo_company_name.Text = cb_talrevo_company.SelectedItem
                'work out what ID goes with the index we have selected
                Dim MyValues = company_Name
                ' company_Name and company_ID_Array are parallel arrays: the position of the
                ' matching name is the position of its ID, e.g. a match at the third name (i = 2)
                ' takes company_ID_Array(2).
                For Each Value In MyValues
                    If Value = lbl_talrevo_company_name.Text Then
                        company_ID = company_ID_Array(i)
                        txttoadd = "Setting Company to " & Value & " with ID of " & company_ID_Array(i)
                        common.writeLogToTalreVo("", "Info", txttoadd, 9, "")
                        ' Each match is written straight to the ini section for Host; if a name
                        ' appears more than once, the last match's ID is the one left saved and
                        ' selected.
                        common.iniSave(Host, "SELECTED_COMPANY", company_ID)
                        selectedCompany = company_ID
                        lbl_selectedCompany.Text = "Settings for " & Host & " " & Value
                    End If
                    ' i advances on every name, matched or not, so it stays aligned with
                    ' company_ID_Array.
                    i += 1
                Next
            End If
            'clear the datagrid before we get new mapped data in
            clear_grid()
            ' The grid is cleared first so the mapped data read for the new company is not mixed
            ' with the previous company's rows.
            read_talrevo_MYOB_settings(False, False, True)
            ' Resetting Data_Exists marks that no data has been loaded yet for the newly selected
            ' company.
            Data_Exists = "No"
        End If

    End Sub

    ''' <summary>
    ''' The True argument to save_talrevoMYOBsettings differs from the False used on a company
    ''' change; the confirmation box is shown after the save call returns.
    ''' </summary>
    Private Sub Save_ini_file(sender As Object, e As System.EventArgs) Handles btn_save_settings.Click
        save_talrevoMYOBsettings(True)
        MsgBox("Settings saved.", MsgBoxStyle.OkOnly, "Saved")
    End Sub

    Private Sub Setup_help_Click(sender As System.Object, e As System.EventArgs)
        ' Process.Start hands url_wiki_setup to the shell, which opens it with the system's
        ' default handler for that address.
        System.Diagnostics.Process.Start(url_wiki_setup)
    End Sub

    ''' <summary>
    ''' Builds the customer list in four passes of decreasing detail (both addresses, location 1
    ''' only, location 2 only, no address), then a fifth pass that records leftover cards in
    ''' CustomerCardIDs instead of the result. No return type is declared, so the list comes back as
    ''' Object.
    ''' </summary>
    Public Function getMYOBCLients(ByRef MYOBConnection As OdbcConnection, ByRef CustomerCardIDs As IList(Of NewCardInfo))

        Dim MYOBCustomers As IList(Of MYOBCustomer) = New List(Of MYOBCustomer)
        Dim MYOBCustomer2 As MYOBCustomer
        Dim MYOBCustomer3 As MYOBCustomer
        Dim MYOBCustomer4 As MYOBCustomer
        Dim MYOBCustomer5 As MYOBCustomer

        Dim adapter As OdbcDataAdapter
        Dim command As OdbcCommand
        Dim reader As OdbcDataReader
        Dim sql As String = ""
        ' customerList holds every CardRecordID already claimed by a pass; later passes check it
        ' so a customer is built only from the richest query that returned it.
        Dim customerList As ArrayList = New ArrayList()

        ' Column positions used below: 0 to 6 are card fields, 7 to 20 the Address row joined as A
        ' (location 1), 21 to 34 the second Address row A2 (location 2), 35 CardIdentification and
        ' 36 CreditLimit.
        sql = "select C.CardRecordID, C.Name, C.IsInactive, C.ABN, C.IsIndividual, C.LastName, C.FirstName, A.StreetLine1, A.City, A.State, A.Postcode, A.Country, A.Phone1, A.Phone2, A.Phone3, A.Fax, A.Email, A.WWW, A.StreetLine2, A.StreetLine3, A.StreetLine4, A2.StreetLine1, A2.City, A2.State, A2.Postcode, A2.Country, A2.Phone1, A2.Phone2, A2.Phone3, A2.Fax, A2.Email, A2.WWW, A2.StreetLine2, A2.StreetLine3, A2.StreetLine4, C.CardIdentification, C.CreditLimit from Customers C LEFT OUTER JOIN Address A ON C.CardRecordID = A.CardRecordID LEFT OUTER JOIN Address A2 ON C.CardRecordID = A2.CardRecordID where C.IsInactive = 'N' and (A.CardRecordID = NULL or A.location = 1) and (A2.CardRecordID = NULL or A2.location = 2)"
        Try
        ' All five queries run on m_objOdbcConn, which ExecuteReader requires to be open already.
        command = New OdbcCommand(sql, m_objOdbcConn)
        adapter = New OdbcDataAdapter
        adapter.SelectCommand = command
        reader = command.ExecuteReader()

        While (reader.Read())
            MYOBCustomer2 = New MYOBCustomer()
            MYOBCustomer2.RecordID = reader.GetString(0)
            ' The ID is claimed before the skip filter further down, so a customer skipped by that
            ' filter is also kept out of every later pass.
            customerList.Add(MYOBCustomer2.RecordID)
            MYOBCustomer2.CardID = reader.GetString(35)
            ' IsIndividual is only ever set to True here; rows marked anything other than "Y"
            ' leave it at the type's default.
            If (reader.GetString(4) = "Y") Then
                MYOBCustomer2.IsIndividual = True
            End If

            If MYOBCustomer2.IsIndividual Then
                MYOBCustomer2.LastName = reader.GetString(5)
                MYOBCustomer2.FirstName = reader.GetString(6)
                ' Individuals get a "LastName, FirstName" display name built from columns 5 and 6,
                ' e.g. last name "L" and first name "F" give "L, F"; companies use column 1 as is.
                MYOBCustomer2.Name = reader.GetString(5) & ", " & reader.GetString(6)
            Else
                MYOBCustomer2.Name = reader.GetString(1)
            End If

            If reader.GetString(2) = "Y" Then
                MYOBCustomer2.IsInactive = True
            End If

            MYOBCustomer2.TaxFileNumber = reader.GetString(3)
            ' CreditLimit is read as a Double from the last column.
            MYOBCustomer2.CreditLimit = reader.GetDouble(36)

            MYOBCustomer2.Address1 = New MYOBAddress()
            MYOBCustomer2.Address1.StreetLine1 = reader.GetString(7)
            MYOBCustomer2.Address1.StreetLine2 = reader.GetString(18)
            MYOBCustomer2.Address1.StreetLine3 = reader.GetString(19)
            MYOBCustomer2.Address1.StreetLine4 = reader.GetString(20)
            MYOBCustomer2.Address1.City = reader.GetString(8)
            MYOBCustomer2.Address1.State = reader.GetString(9)
            MYOBCustomer2.Address1.PostCode = reader.GetString(10)
            MYOBCustomer2.Address1.Country = reader.GetString(11)
            MYOBCustomer2.Address1.Phone1 = reader.GetString(12)
            MYOBCustomer2.Address1.Phone2 = reader.GetString(13)
            MYOBCustomer2.Address1.Phone3 = reader.GetString(14)
            MYOBCustomer2.Address1.Fax = reader.GetString(15)
            MYOBCustomer2.Address1.Email = reader.GetString(16)
            MYOBCustomer2.Address1.WWW = reader.GetString(17)

            ' The joined address puts a line break only between non-empty street lines, e.g. "Unit
            ' 2", "", "Level 4", "" gives "Unit 2" then a line break then "Level 4", with no blank
            ' line in between.
            If Not String.IsNullOrEmpty(MYOBCustomer2.Address1.StreetLine1) Then
                MYOBCustomer2.FormattedAddress &= MYOBCustomer2.Address1.StreetLine1
            End If

            If Not String.IsNullOrEmpty(MYOBCustomer2.Address1.StreetLine2) Then
                If Not String.IsNullOrEmpty(MYOBCustomer2.FormattedAddress) Then
                    MYOBCustomer2.FormattedAddress &= vbNewLine
                End If
                MYOBCustomer2.FormattedAddress &= MYOBCustomer2.Address1.StreetLine2
            End If

            If Not String.IsNullOrEmpty(MYOBCustomer2.Address1.StreetLine3) Then
                If Not String.IsNullOrEmpty(MYOBCustomer2.FormattedAddress) Then
                    MYOBCustomer2.FormattedAddress &= vbNewLine
                End If
                MYOBCustomer2.FormattedAddress &= MYOBCustomer2.Address1.StreetLine3
            End If

            If Not String.IsNullOrEmpty(MYOBCustomer2.Address1.StreetLine4) Then
                If Not String.IsNullOrEmpty(MYOBCustomer2.FormattedAddress) Then
                    MYOBCustomer2.FormattedAddress &= vbNewLine
                End If
                MYOBCustomer2.FormattedAddress &= MYOBCustomer2.Address1.StreetLine4
            End If

            ' A separator is only ever written ahead of a following line, so this trim only acts
            ' on what the stored street lines themselves end with.
            MYOBCustomer2.FormattedAddress = MYOBCustomer2.FormattedAddress.TrimEnd(vbNewLine)


            ' Address2 is filled from the A2 columns, which the where clause ties to location 2.
            MYOBCustomer2.Address2 = New MYOBAddress()
            MYOBCustomer2.Address2.StreetLine1 = reader.GetString(21)
            MYOBCustomer2.Address2.StreetLine2 = reader.GetString(32)
            MYOBCustomer2.Address2.StreetLine3 = reader.GetString(33)
            MYOBCustomer2.Address2.StreetLine4 = reader.GetString(34)
            MYOBCustomer2.Address2.City = reader.GetString(22)
            MYOBCustomer2.Address2.State = reader.GetString(23)
            MYOBCustomer2.Address2.PostCode = reader.GetString(24)
            MYOBCustomer2.Address2.Country = reader.GetString(25)
            MYOBCustomer2.Address2.Phone1 = reader.GetString(26)
            MYOBCustomer2.Address2.Phone2 = reader.GetString(27)
            MYOBCustomer2.Address2.Phone3 = reader.GetString(28)
            MYOBCustomer2.Address2.Fax = reader.GetString(29)
            MYOBCustomer2.Address2.Email = reader.GetString(30)
            MYOBCustomer2.Address2.WWW = reader.GetString(31)

            ' Joined the same way as the first address, with line breaks only between non-empty
            ' street lines.
            If Not String.IsNullOrEmpty(MYOBCustomer2.Address2.StreetLine1) Then
                MYOBCustomer2.FormattedAddress2 &= MYOBCustomer2.Address2.StreetLine1
            End If

            If Not String.IsNullOrEmpty(MYOBCustomer2.Address2.StreetLine2) Then
                If Not String.IsNullOrEmpty(MYOBCustomer2.FormattedAddress2) Then
                    MYOBCustomer2.FormattedAddress2 &= vbNewLine
                End If
                MYOBCustomer2.FormattedAddress2 &= MYOBCustomer2.Address2.StreetLine2
            End If

            If Not String.IsNullOrEmpty(MYOBCustomer2.Address2.StreetLine3) Then
                If Not String.IsNullOrEmpty(MYOBCustomer2.FormattedAddress2) Then
                    MYOBCustomer2.FormattedAddress2 &= vbNewLine
                End If
                MYOBCustomer2.FormattedAddress2 &= MYOBCustomer2.Address2.StreetLine3
            End If

            If Not String.IsNullOrEmpty(MYOBCustomer2.Address2.StreetLine4) Then
                If Not String.IsNullOrEmpty(MYOBCustomer2.FormattedAddress2) Then
                    MYOBCustomer2.FormattedAddress2 &= vbNewLine
                End If
                MYOBCustomer2.FormattedAddress2 &= MYOBCustomer2.Address2.StreetLine4
            End If

            MYOBCustomer2.FormattedAddress2 = MYOBCustomer2.FormattedAddress2.TrimEnd(vbNewLine)
            ' With the checkbox clear every customer is added; with it ticked, cards whose CardID
            ' starts with "CLI" are left out, e.g. "CLI001" is skipped and "C001" is kept.
            If cb_skipAlreadyMatched.Checked = False Or (cb_skipAlreadyMatched.Checked = True And Not MYOBCustomer2.CardID.StartsWith("CLI")) Then
                MYOBCustomers.Add(MYOBCustomer2)
            End If
        End While
        ' Each reader is closed before the next command runs on the same connection.
        reader.Close()

        ' Column positions change here: address fields are 7 to 20 as before, but
        ' CardIdentification is 21 and CreditLimit 22.
        sql = "select C.CardRecordID, C.Name, C.IsInactive, C.ABN, C.IsIndividual, C.LastName, C.FirstName, A.StreetLine1, A.City, A.State, A.Postcode, A.Country, A.Phone1, A.Phone2, A.Phone3, A.Fax, A.Email, A.WWW, A.StreetLine2, A.StreetLine3, A.StreetLine4, C.CardIdentification, C.CreditLimit from Customers C LEFT OUTER JOIN Address A ON C.CardRecordID = A.CardRecordID where C.IsInactive = 'N' and (A.CardRecordID = NULL or A.location = 1)"
        command = New OdbcCommand(sql, m_objOdbcConn)
        adapter = New OdbcDataAdapter
        adapter.SelectCommand = command
        reader = command.ExecuteReader()

        While (reader.Read())
            MYOBCustomer3 = New MYOBCustomer()
            MYOBCustomer3.RecordID = reader.GetString(0)
            ' Only customers not already claimed by the first pass are built, so a card with both
            ' address locations keeps the first pass's data.
            If (Not customerList.Contains(MYOBCustomer3.RecordID)) Then
                customerList.Add(MYOBCustomer3.RecordID)
                ' CardID comes from column 21 in this query, not 35.
                MYOBCustomer3.CardID = reader.GetString(21)
                If (reader.GetString(4) = "Y") Then
                    MYOBCustomer3.IsIndividual = True
                End If

                If MYOBCustomer3.IsIndividual Then
                    MYOBCustomer3.LastName = reader.GetString(5)
                    MYOBCustomer3.FirstName = reader.GetString(6)
                    MYOBCustomer3.Name = reader.GetString(5) & ", " & reader.GetString(6)
                Else
                    MYOBCustomer3.Name = reader.GetString(1)
                End If

                If reader.GetString(2) = "Y" Then
                    MYOBCustomer3.IsInactive = True
                End If

                MYOBCustomer3.TaxFileNumber = reader.GetString(3)
                MYOBCustomer3.CreditLimit = reader.GetDouble(22)

                ' This query joins only the location-1 address, so Address1 and Address2 below are
                ' filled from the same columns.
                MYOBCustomer3.Address1 = New MYOBAddress()
                MYOBCustomer3.Address1.StreetLine1 = reader.GetString(7)
                MYOBCustomer3.Address1.StreetLine2 = reader.GetString(18)
                MYOBCustomer3.Address1.StreetLine3 = reader.GetString(19)
                MYOBCustomer3.Address1.StreetLine4 = reader.GetString(20)
                MYOBCustomer3.Address1.City = reader.GetString(8)
                MYOBCustomer3.Address1.State = reader.GetString(9)
                MYOBCustomer3.Address1.PostCode = reader.GetString(10)
                MYOBCustomer3.Address1.Country = reader.GetString(11)
                MYOBCustomer3.Address1.Phone1 = reader.GetString(12)
                MYOBCustomer3.Address1.Phone2 = reader.GetString(13)
                MYOBCustomer3.Address1.Phone3 = reader.GetString(14)
                MYOBCustomer3.Address1.Fax = reader.GetString(15)
                MYOBCustomer3.Address1.Email = reader.GetString(16)
                MYOBCustomer3.Address1.WWW = reader.GetString(17)

                ' Address2 is a copy of the location-1 columns, so FormattedAddress2 ends up
                ' identical to FormattedAddress for customers from this pass.
                MYOBCustomer3.Address2 = New MYOBAddress()
                MYOBCustomer3.Address2.StreetLine1 = reader.GetString(7)
                MYOBCustomer3.Address2.StreetLine2 = reader.GetString(18)
                MYOBCustomer3.Address2.StreetLine3 = reader.GetString(19)
                MYOBCustomer3.Address2.StreetLine4 = reader.GetString(20)
                MYOBCustomer3.Address2.City = reader.GetString(8)
                MYOBCustomer3.Address2.State = reader.GetString(9)
                MYOBCustomer3.Address2.PostCode = reader.GetString(10)
                MYOBCustomer3.Address2.Country = reader.GetString(11)
                MYOBCustomer3.Address2.Phone1 = reader.GetString(12)
                MYOBCustomer3.Address2.Phone2 = reader.GetString(13)
                MYOBCustomer3.Address2.Phone3 = reader.GetString(14)
                MYOBCustomer3.Address2.Fax = reader.GetString(15)
                MYOBCustomer3.Address2.Email = reader.GetString(16)
                MYOBCustomer3.Address2.WWW = reader.GetString(17)

                If Not String.IsNullOrEmpty(MYOBCustomer3.Address1.StreetLine1) Then
                    MYOBCustomer3.FormattedAddress &= MYOBCustomer3.Address1.StreetLine1
                End If

                If Not String.IsNullOrEmpty(MYOBCustomer3.Address1.StreetLine2) Then
                    If Not String.IsNullOrEmpty(MYOBCustomer3.FormattedAddress) Then
                        MYOBCustomer3.FormattedAddress &= vbNewLine
                    End If
                    MYOBCustomer3.FormattedAddress &= MYOBCustomer3.Address1.StreetLine2
                End If

                If Not String.IsNullOrEmpty(MYOBCustomer3.Address1.StreetLine3) Then
                    If Not String.IsNullOrEmpty(MYOBCustomer3.FormattedAddress) Then
                        MYOBCustomer3.FormattedAddress &= vbNewLine
                    End If
                    MYOBCustomer3.FormattedAddress &= MYOBCustomer3.Address1.StreetLine3
                End If

                If Not String.IsNullOrEmpty(MYOBCustomer3.Address1.StreetLine4) Then
                    If Not String.IsNullOrEmpty(MYOBCustomer3.FormattedAddress) Then
                        MYOBCustomer3.FormattedAddress &= vbNewLine
                    End If
                    MYOBCustomer3.FormattedAddress &= MYOBCustomer3.Address1.StreetLine4
                End If

                MYOBCustomer3.FormattedAddress = MYOBCustomer3.FormattedAddress.TrimEnd(vbNewLine)

                If Not String.IsNullOrEmpty(MYOBCustomer3.Address2.StreetLine1) Then
                    MYOBCustomer3.FormattedAddress2 &= MYOBCustomer3.Address2.StreetLine1
                End If

                If Not String.IsNullOrEmpty(MYOBCustomer3.Address2.StreetLine2) Then
                    If Not String.IsNullOrEmpty(MYOBCustomer3.FormattedAddress2) Then
                        MYOBCustomer3.FormattedAddress2 &= vbNewLine
                    End If
                    MYOBCustomer3.FormattedAddress2 &= MYOBCustomer3.Address2.StreetLine2
                End If

                If Not String.IsNullOrEmpty(MYOBCustomer3.Address2.StreetLine3) Then
                    If Not String.IsNullOrEmpty(MYOBCustomer3.FormattedAddress2) Then
                        MYOBCustomer3.FormattedAddress2 &= vbNewLine
                    End If
                    MYOBCustomer3.FormattedAddress2 &= MYOBCustomer3.Address2.StreetLine3
                End If

                If Not String.IsNullOrEmpty(MYOBCustomer3.Address2.StreetLine4) Then
                    If Not String.IsNullOrEmpty(MYOBCustomer3.FormattedAddress2) Then
                        MYOBCustomer3.FormattedAddress2 &= vbNewLine
                    End If
                    MYOBCustomer3.FormattedAddress2 &= MYOBCustomer3.Address2.StreetLine4
                End If

                MYOBCustomer3.FormattedAddress2 = MYOBCustomer3.FormattedAddress2.TrimEnd(vbNewLine)

                ' Same skip rule as the first pass; the record ID is already in customerList, so a
                ' skipped card stays out of the later passes too.
                If cb_skipAlreadyMatched.Checked = False Or (cb_skipAlreadyMatched.Checked = True And Not MYOBCustomer3.CardID.StartsWith("CLI")) Then
                    MYOBCustomers.Add(MYOBCustomer3)
                End If
            End If

        End While
        reader.Close()

        ' legacy ability to sync customers in other MYOB accounts not nocessarily having a card in accounts receivable
        sql = "select C.CardRecordID, C.Name, C.IsInactive, C.ABN, C.IsIndividual, C.LastName, C.FirstName, A.StreetLine1, A.City, A.State, A.Postcode, A.Country, A.Phone1, A.Phone2, A.Phone3, A.Fax, A.Email, A.WWW, A.StreetLine2, A.StreetLine3, A.StreetLine4, C.CardIdentification, C.CreditLimit from Customers C LEFT OUTER JOIN Address A ON C.CardRecordID = A.CardRecordID where C.IsInactive = 'N' and (A.CardRecordID = NULL or A.location = 2)"
        ' Same column layout as the previous query, but the where clause selects the location-2
        ' address, which this pass copies into both Address1 and Address2.
        command = New OdbcCommand(sql, m_objOdbcConn)
        adapter = New OdbcDataAdapter
        adapter.SelectCommand = command
        reader = command.ExecuteReader()

        While (reader.Read())
            MYOBCustomer4 = New MYOBCustomer()
            MYOBCustomer4.RecordID = reader.GetString(0)
            ' Customers already built with a location-1 address are passed over, so this pass only
            ' adds customers that have just a location-2 address.
            If (Not customerList.Contains(MYOBCustomer4.RecordID)) Then

                customerList.Add(MYOBCustomer4.RecordID)
                MYOBCustomer4.CardID = reader.GetString(21)
                If (reader.GetString(4) = "Y") Then
                    MYOBCustomer4.IsIndividual = True
                End If

                If MYOBCustomer4.IsIndividual Then
                    MYOBCustomer4.LastName = reader.GetString(5)
                    MYOBCustomer4.FirstName = reader.GetString(6)
                    MYOBCustomer4.Name = reader.GetString(5) & ", " & reader.GetString(6)
                Else
                    MYOBCustomer4.Name = reader.GetString(1)
                End If

                If reader.GetString(2) = "Y" Then
                    MYOBCustomer4.IsInactive = True
                End If

                MYOBCustomer4.TaxFileNumber = reader.GetString(3)
                MYOBCustomer4.CreditLimit = reader.GetDouble(22)

                MYOBCustomer4.Address1 = New MYOBAddress()
                MYOBCustomer4.Address1.StreetLine1 = reader.GetString(7)
                MYOBCustomer4.Address1.StreetLine2 = reader.GetString(18)
                MYOBCustomer4.Address1.StreetLine3 = reader.GetString(19)
                MYOBCustomer4.Address1.StreetLine4 = reader.GetString(20)
                MYOBCustomer4.Address1.City = reader.GetString(8)
                MYOBCustomer4.Address1.State = reader.GetString(9)
                MYOBCustomer4.Address1.PostCode = reader.GetString(10)
                MYOBCustomer4.Address1.Country = reader.GetString(11)
                MYOBCustomer4.Address1.Phone1 = reader.GetString(12)
                MYOBCustomer4.Address1.Phone2 = reader.GetString(13)
                MYOBCustomer4.Address1.Phone3 = reader.GetString(14)
                MYOBCustomer4.Address1.Fax = reader.GetString(15)
                MYOBCustomer4.Address1.Email = reader.GetString(16)
                MYOBCustomer4.Address1.WWW = reader.GetString(17)

                MYOBCustomer4.Address2 = New MYOBAddress()
                ' As in the previous pass, Address2 repeats the same columns as Address1, here
                ' those of the location-2 address.
                MYOBCustomer4.Address2.StreetLine1 = reader.GetString(7)
                MYOBCustomer4.Address2.StreetLine2 = reader.GetString(18)
                MYOBCustomer4.Address2.StreetLine3 = reader.GetString(19)
                MYOBCustomer4.Address2.StreetLine4 = reader.GetString(20)
                MYOBCustomer4.Address2.City = reader.GetString(8)
                MYOBCustomer4.Address2.State = reader.GetString(9)
                MYOBCustomer4.Address2.PostCode = reader.GetString(10)
                MYOBCustomer4.Address2.Country = reader.GetString(11)
                MYOBCustomer4.Address2.Phone1 = reader.GetString(12)
                MYOBCustomer4.Address2.Phone2 = reader.GetString(13)
                MYOBCustomer4.Address2.Phone3 = reader.GetString(14)
                MYOBCustomer4.Address2.Fax = reader.GetString(15)
                MYOBCustomer4.Address2.Email = reader.GetString(16)
                MYOBCustomer4.Address2.WWW = reader.GetString(17)

                If Not String.IsNullOrEmpty(MYOBCustomer4.Address1.StreetLine1) Then
                    MYOBCustomer4.FormattedAddress &= MYOBCustomer4.Address1.StreetLine1
                End If

                If Not String.IsNullOrEmpty(MYOBCustomer4.Address1.StreetLine2) Then
                    If Not String.IsNullOrEmpty(MYOBCustomer4.FormattedAddress) Then
                        MYOBCustomer4.FormattedAddress &= vbNewLine
                    End If
                    MYOBCustomer4.FormattedAddress &= MYOBCustomer4.Address1.StreetLine2
                End If

                If Not String.IsNullOrEmpty(MYOBCustomer4.Address1.StreetLine3) Then
                    If Not String.IsNullOrEmpty(MYOBCustomer4.FormattedAddress) Then
                        MYOBCustomer4.FormattedAddress &= vbNewLine
                    End If
                    MYOBCustomer4.FormattedAddress &= MYOBCustomer4.Address1.StreetLine3
                End If

                If Not String.IsNullOrEmpty(MYOBCustomer4.Address1.StreetLine4) Then
                    If Not String.IsNullOrEmpty(MYOBCustomer4.FormattedAddress) Then
                        MYOBCustomer4.FormattedAddress &= vbNewLine
                    End If
                    MYOBCustomer4.FormattedAddress &= MYOBCustomer4.Address1.StreetLine4
                End If

                MYOBCustomer4.FormattedAddress = MYOBCustomer4.FormattedAddress.TrimEnd(vbNewLine)

                If Not String.IsNullOrEmpty(MYOBCustomer4.Address2.StreetLine1) Then
                    MYOBCustomer4.FormattedAddress2 &= MYOBCustomer4.Address2.StreetLine1
                End If

                If Not String.IsNullOrEmpty(MYOBCustomer4.Address2.StreetLine2) Then
                    If Not String.IsNullOrEmpty(MYOBCustomer4.FormattedAddress2) Then
                        MYOBCustomer4.FormattedAddress2 &= vbNewLine
                    End If
                    MYOBCustomer4.FormattedAddress2 &= MYOBCustomer4.Address2.StreetLine2
                End If

                If Not String.IsNullOrEmpty(MYOBCustomer4.Address2.StreetLine3) Then
                    If Not String.IsNullOrEmpty(MYOBCustomer4.FormattedAddress2) Then
                        MYOBCustomer4.FormattedAddress2 &= vbNewLine
                    End If
                    MYOBCustomer4.FormattedAddress2 &= MYOBCustomer4.Address2.StreetLine3
                End If

                If Not String.IsNullOrEmpty(MYOBCustomer4.Address2.StreetLine4) Then
                    If Not String.IsNullOrEmpty(MYOBCustomer4.FormattedAddress2) Then
                        MYOBCustomer4.FormattedAddress2 &= vbNewLine
                    End If
                    MYOBCustomer4.FormattedAddress2 &= MYOBCustomer4.Address2.StreetLine4
                End If

                MYOBCustomer4.FormattedAddress2 = MYOBCustomer4.FormattedAddress2.TrimEnd(vbNewLine)

                ' Same skip rule as the earlier passes.
                If cb_skipAlreadyMatched.Checked = False Or (cb_skipAlreadyMatched.Checked = True And Not MYOBCustomer4.CardID.StartsWith("CLI")) Then
                    MYOBCustomers.Add(MYOBCustomer4)
                End If
            End If
        End While
        reader.Close()

        ' legacy ability to sync customers in other MYOB accounts not nocessarily having a card in accounts receivable
        sql = "select C.CardRecordID, C.Name, C.IsInactive, C.ABN, C.IsIndividual, C.LastName, C.FirstName, C.CardIdentification, C.CreditLimit from Customers C where C.IsInactive = 'N'"
        ' This query has no address join and only nine columns: CardIdentification is 7 and
        ' CreditLimit 8.
        command = New OdbcCommand(sql, m_objOdbcConn)
        adapter = New OdbcDataAdapter
        adapter.SelectCommand = command
        reader = command.ExecuteReader()

        While (reader.Read())
            MYOBCustomer5 = New MYOBCustomer()
            MYOBCustomer5.RecordID = reader.GetString(0)
            ' Any active customer not claimed by the three address passes is added here with no
            ' Address1, Address2 or formatted address set.
            If (Not customerList.Contains(MYOBCustomer5.RecordID)) Then

                customerList.Add(MYOBCustomer5.RecordID)
                MYOBCustomer5.CardID = reader.GetString(7)
                If (reader.GetString(4) = "Y") Then
                    MYOBCustomer5.IsIndividual = True
                End If

                If MYOBCustomer5.IsIndividual Then
                    MYOBCustomer5.LastName = reader.GetString(5)
                    MYOBCustomer5.FirstName = reader.GetString(6)
                    ' Name building matches the earlier passes, so display names look the same
                    ' whatever pass a customer comes from.
                    MYOBCustomer5.Name = reader.GetString(5) & ", " & reader.GetString(6)
                Else
                    MYOBCustomer5.Name = reader.GetString(1)
                End If

                If reader.GetString(2) = "Y" Then
                    MYOBCustomer5.IsInactive = True
                End If

                MYOBCustomer5.TaxFileNumber = reader.GetString(3)
                MYOBCustomer5.CreditLimit = reader.GetDouble(8)

                ' Same skip rule as the earlier passes; this is the last pass that adds to the
                ' returned list.
                If cb_skipAlreadyMatched.Checked = False Or (cb_skipAlreadyMatched.Checked = True And Not MYOBCustomer5.CardID.StartsWith("CLI")) Then
                    MYOBCustomers.Add(MYOBCustomer5)
                End If
            End If
        End While
        reader.Close()

        ' No IsInactive filter and a different column order here: CardIdentification is 2,
        ' FirstName 3, LastName 4 and IsIndividual 5.
        sql = "select C.CardRecordID, C.Name, C.CardIdentification, C.FirstName, C.LastName, C.IsIndividual from Customers C"
        command = New OdbcCommand(sql, m_objOdbcConn)
        adapter = New OdbcDataAdapter
        adapter.SelectCommand = command
        reader = command.ExecuteReader()

        Dim Cust As MYOBCustomer

        While (reader.Read())
            Cust = New MYOBCustomer()
            Cust.RecordID = reader.GetString(0)
            ' Only cards no earlier pass claimed reach CustomerCardIDs; these never appear in the
            ' returned MYOBCustomers list.
            If (Not customerList.Contains(Cust.RecordID)) Then
                customerList.Add(Cust.RecordID)

                Cust.CardID = reader.GetString(2)
                If (reader.GetString(5) = "Y") Then
                    Cust.IsIndividual = True
                End If

                If Cust.IsIndividual Then
                    Cust.LastName = reader.GetString(4)
                    Cust.FirstName = reader.GetString(3)
                    ' Same "LastName, FirstName" format as above, read from this query's own
                    ' column positions (4 and 3).
                    Cust.Name = reader.GetString(4) & ", " & reader.GetString(3)
                Else
                    Cust.Name = reader.GetString(1)
                End If

                ' Each leftover card is recorded with its current CardIdentification as OldCardID
                ' and an empty CardID, and appended to the caller's list, which must already
                ' exist.
                Dim x As NewCardInfo = New NewCardInfo()
                x.RecordID = Cust.RecordID
                x.Name = Cust.Name
                x.OldCardID = Cust.CardID
                x.CardID = ""
                CustomerCardIDs.Add(x)
            End If
        End While
        Finally
            ' Closing the reader and disposing the command in Finally releases them even when a
            ' query or a read throws; the checks skip whichever was never created.
            If reader IsNot Nothing Then reader.Close()
            If command IsNot Nothing Then command.Dispose()
        End Try

        ' The returned list keeps the order in which the passes added customers: the both-address
        ' pass first, then location 1 only, location 2 only, and no address.
        Return MYOBCustomers
    End Function

End Class
