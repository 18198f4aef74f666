Imports System.Data.Odbc
Imports System.ComponentModel
Imports System.Xml
Imports System.Math
Imports Newtonsoft
Imports Newtonsoft.Json
Imports Microsoft.Win32
Imports System.Security.Cryptography

Partial Public Class AccountingLinkMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Turns an OdbcException into display text. The loop keeps the last error's message unless an
    ''' error ends with "Transaction rollback"; that error's NativeError then picks a lookup table
    ''' by range, and the Description rows found there are appended to a prefix. When no error has
    ''' that ending, the number stays 0 and the first error's plain message is returned instead.
    ''' </summary>
    Private Function GetADONETError(ByVal ex As OdbcException) As String
        Dim row As DataRow
        'This variable contains my error
        Dim ODBCErrorNumber As Long = 0
        Dim h As String = ""
        ' An exception that carries no errors gives an empty string, and no query runs.
        If (ex.Errors.Count = 0) Then
            Return h
        End If
        'Loop through my errors
        For Each i As OdbcError In ex.Errors
            'Write all the error properties
            h = i.Message
            ' Only this ending sets ODBCErrorNumber. Without it, every pass of the loop overwrites
            ' h and the number stays 0.
            If h.EndsWith("Transaction rollback") Then
                'Get the Error Number
                ODBCErrorNumber = i.NativeError
                'Get out of the loop
                Exit For
            End If
        Next
        'Check for the classification of Warning/Error/Internal ODBCError
        Dim SQL As String
        ' Numbers from 10000 to 19999 are looked up in ImportErrors after 10000 is taken off. For
        ' example, 10042 shows the prefix "Error: 10042 " and queries ImportErrorID 42. The prefix
        ' is built before the subtraction, so it keeps the full number.
        If ODBCErrorNumber >= 10000 And ODBCErrorNumber < 20000 Then
            h = "Error: " & ODBCErrorNumber.ToString & " "
            ODBCErrorNumber -= 10000
            SQL = "Select Description from ImportErrors where ImportErrorID = " & ODBCErrorNumber.ToString
        ElseIf ODBCErrorNumber >= 1 And ODBCErrorNumber < 10000 Then
            ' Numbers from 1 to 9999 are used unchanged as the ImportWarnings ID. For example, 57
            ' queries ImportWarningID 57 under the prefix "Warning: 57 ".
            SQL = "Select Description from ImportWarnings where ImportWarningID = " & ODBCErrorNumber.ToString
            h = "Warning: " & ODBCErrorNumber.ToString & " "
        ElseIf ODBCErrorNumber >= 20000 Then
            ' Numbers of 20000 and above are matched unchanged against InternalODBCErrors, with
            ' the bare number as the prefix.
            SQL = "Select Description from InternalODBCErrors where NativeErrorNumber = " & ODBCErrorNumber.ToString
            h = ODBCErrorNumber.ToString & " "
        Else
            ' Zero or negative numbers fall here. Only the first error's message is returned, and
            ' no lookup runs.
            For Each i As OdbcError In ex.Errors
                'Write all the error properties
                h = i.Message
                Exit For
            Next
            'There is no errornumber in the msg in the form Error : ErrorNumber in description
            Return h
        End If
        'Get the error description from the database using an Odbc Dataset
        Dim adapter As OdbcDataAdapter = New OdbcDataAdapter(SQL, m_objOdbcConn)
        ' The query runs on m_objOdbcConn, the same shared connection object the journal fix uses.
        ' "ImportWarnings" is only the DataSet table name, and it is used for all three queries.
        Dim dsSQLError As DataSet = New DataSet()
        'Fill the DataSet
        adapter.Fill(dsSQLError, "ImportWarnings")
        'Concatenate the table's rows values into a string
        For Each row In dsSQLError.Tables("ImportWarnings").Rows
            ' Each matching description row is appended straight after the prefix with no
            ' separator. An empty result leaves only the prefix.
            h = h & row("Description")
        Next
        Return h
    End Function

    ''' <summary>
    ''' Has the shape of a certificate validation callback. It accepts a certificate only when
    ''' sslPolicyErrors reports none; the certificate and chain are not inspected beyond that.
    ''' </summary>
    Public Function ValidateCertificate(sender As Object, certificate As Security.Cryptography.X509Certificates.X509Certificate, chain As Security.Cryptography.X509Certificates.X509Chain, sslPolicyErrors As Net.Security.SslPolicyErrors) As Boolean
        Return sslPolicyErrors = Net.Security.SslPolicyErrors.None
    End Function

    ''' <summary>
    ''' Walks each InventoryJounal node from the journals fetched for the two date boxes. For each
    ''' node it finds the general journals with that number and compares the first line amount of
    ''' each found journal with the XML amount. When they are equal, it posts two entries, j2 with a
    ''' "Reversal for Journal" memo and then j3 with the journal's description, unless a journal
    ''' with that memo and number already exists. Progress and results go to lbl_fix_action,
    ''' lbl_fix_count, ProgressBar3 and the log.
    ''' </summary>
    Public Sub fix_inventory_journals()
        ' stopme is cleared here and checked at the top of each journal pass. Setting it True from
        ' the UI while DoEvents runs ends the method before the next journal.
        stopme = False
        Dim d1 As String = fix_inventory_date.Text.ToString
        Dim d2 As String = fix_inventory_date2.Text.ToString
        Dim xml As String = common.get_xml_from_talreVo("Inventory Journals", "", False, True, d1, d2, False, False, False, False, False, False)
        xml = common.remove_tags(xml_journal, True)


        Dim cn As String
        Dim cn2 As String
        Dim cn3 As String
        Dim cn4 As String
        Dim q As String

        Dim id1 As String
        Dim id2 As String


        Dim journal_id As String
        Dim date_issued As String
        Dim description As String
        Dim inventory_account_no As String
        Dim account_no As String
        Dim amount As String
        Dim temp_amt As String
        Dim rev_amt As String

        Try
            journal_id = ""
            date_issued = ""
            description = ""
            inventory_account_no = ""
            account_no = ""
            amount = ""
            temp_amt = ""
            rev_amt = ""

            Dim j2 As String
            Dim j3 As String
            Dim j4 As String

            j2 = ""
            j3 = ""
            j4 = ""

            Dim doc As New XmlDocument()
            ' An ampersand with a space on both sides is escaped so that LoadXml accepts it. An
            ' ampersand written without those spaces is left as it is.
            xml = Replace(xml, " & ", " &amp; ")
            doc.LoadXml(xml)
            Dim parentNodeList As XmlNodeList
            parentNodeList = doc.GetElementsByTagName("InventoryJournals")
            Dim parentNode As XmlNode
            ' If there is no InventoryJournals element, parentNode is Nothing. The next line then
            ' throws, and the outer Catch logs "Error 0" and hides panel_gjfix.
            parentNode = parentNodeList.Item(0)
            ' A path that starts with // searches the whole document, so matching nodes outside
            ' the first InventoryJournals element are included too.
            Dim nodes As XmlNodeList = parentNode.SelectNodes("//InventoryJounal")
            ' inv_track_array_counter is a form field, so the node count is left there for other
            ' code on the form.
            inv_track_array_counter = nodes.Count
            Dim i As Integer = 0
            Dim j As Integer = 0
            Dim max_count As Integer = nodes.Count

            ' The label counts journals started. It shows i before the increment, so while the
            ' last journal is processed it reads one less than the total.
            lbl_fix_count.Text = "0 of " & max_count
            While i < nodes.Count

                If stopme = True Then
                    Exit Sub
                End If

                ' The bar wraps to 0 on reaching 100, so it keeps moving to show activity rather
                ' than the share of journals done. The same step repeats for each header row and
                ' each line row.
                If ProgressBar3.Value = 100 Then
                    ProgressBar3.Value = 0
                End If
                ProgressBar3.Value = ProgressBar3.Value + 1

                ' The fields are reset on each pass, so a node that lacks an element gets an empty
                ' string instead of the previous journal's value.
                journal_id = ""
                date_issued = ""
                description = ""
                inventory_account_no = ""
                account_no = ""
                amount = ""

                If nodes(i).SelectSingleNode("./JournalNo") IsNot Nothing Then
                    journal_id = nodes(i).SelectSingleNode("./JournalNo").InnerText
                End If

                If nodes(i).SelectSingleNode("./DateIssued") IsNot Nothing Then
                    date_issued = nodes(i).SelectSingleNode("./DateIssued").InnerText
                End If

                If nodes(i).SelectSingleNode("./Description") IsNot Nothing Then
                    description = nodes(i).SelectSingleNode("./Description").InnerText
                End If
                ' Line breaks become spaces before tags are removed. The result is then cut to 255
                ' characters below.
                description = description.Replace(vbCrLf, " ")
                description = common.remove_tags(description, False)

                If nodes(i).SelectSingleNode("./InventoryAccountNo") IsNot Nothing Then
                    inventory_account_no = nodes(i).SelectSingleNode("./InventoryAccountNo").InnerText
                End If

                If nodes(i).SelectSingleNode("./AccountNo") IsNot Nothing Then
                    account_no = nodes(i).SelectSingleNode("./AccountNo").InnerText
                End If

                If nodes(i).SelectSingleNode("./Amount") IsNot Nothing Then
                    amount = nodes(i).SelectSingleNode("./Amount").InnerText
                End If

                lbl_fix_action.Text = "Searching Journal " & journal_id
                lbl_fix_count.Text = i & " of " & max_count

                If description.Length > 255 Then
                    description = description.Substring(0, 255)
                End If

                ' Hyphens are taken out of account numbers before they go into the insert rows.
                ' For example, "1-1300" becomes "11300".
                If InStr(inventory_account_no, "-") <> 0 Then
                    inventory_account_no = inventory_account_no.Replace("-", "")
                End If
                If InStr(account_no, "-") <> 0 Then
                    account_no = account_no.Replace("-", "")
                End If
                ' rev_amt keeps the amount as given and temp_amt holds the opposite sign. For
                ' example, "12.50" gives "-12.50" and "-12.50" gives "12.50". Both are set again
                ' from the matched line when a match is found.
                rev_amt = amount
                If InStr(amount, "-") <> 0 Then
                    temp_amt = amount.Replace("-", "")
                Else
                    temp_amt = "-" & amount
                End If

                ' cn serves the header lookup and cn2, built with "recordID", serves the line
                ' lookup. Each is applied to its own shared connection object.
                cn = myobCS("")
                cn2 = myobCS("recordID")

                Try
                    m_objOdbcConn.ConnectionString = cn
                    m_objOdbcConn.Open()
                    lbl_fix_action.Text = "Connecting to MYOB to check Journal Entry.. " & journal_id

                    Dim sql As String
                    ' The number is passed as a parameter. Every GeneralJournals row with this
                    ' number is checked in turn by the loop below.
                    sql = "select GeneralJournalID from GeneralJournals where GeneralJournalNumber = ?"
                    Dim SqlComm As OdbcCommand
                    SqlComm = New OdbcCommand(sql, m_objOdbcConn)
                    SqlComm.Parameters.AddWithValue("@GeneralJournalNumber", journal_id)

                    Dim SqlDa As New OdbcDataAdapter
                    SqlDa.SelectCommand = SqlComm
                    Dim reader As OdbcDataReader = SqlComm.ExecuteReader()
                    lbl_fix_action.Text = "Connected to MYOB to check Journal Entry.. " & journal_id
                    Dim cntr As Long = 0
                    Dim j5 As String = ""
                    While reader.Read()

                        If ProgressBar3.Value = 100 Then
                            ProgressBar3.Value = 0
                        End If
                        ProgressBar3.Value = ProgressBar3.Value + 1

                        ' id1 is the found journal's ID. It is used to read that journal's lines
                        ' on the second connection.
                        id1 = reader(0)

                        cntr = cntr + 1
                        'checking if journal lines have been reversed
                        Try
                            ' The second connection is opened for each header row and closed after
                            ' its lines are read, or in the Catch. This lets the next header row
                            ' open it again.
                            m_objOdbcConn2.ConnectionString = cn2
                            m_objOdbcConn2.Open()
                            lbl_fix_action.Text = "Connecting to MYOB to check Journal lines.. " & journal_id

                            Dim sql2 As String
                            sql2 = "select TaxExclusiveAmount from GeneralJournalLines where GeneralJournalID = ?"
                            Dim SqlComm2 As OdbcCommand
                            SqlComm2 = New OdbcCommand(sql2, m_objOdbcConn2)
                            SqlComm2.Parameters.AddWithValue("@GeneralJournalID", id1)

                            Dim SqlDa2 As New OdbcDataAdapter
                            SqlDa2.SelectCommand = SqlComm2
                            Dim reader2 As OdbcDataReader = SqlComm2.ExecuteReader()
                            lbl_fix_action.Text = "Connected to MYOB to check Journal lines.. " & journal_id
                            Dim cntr2 As Long = 0
                            Dim value_done As Boolean = False
                            While reader2.Read()

                                If ProgressBar3.Value = 100 Then
                                    ProgressBar3.Value = 0
                                End If
                                ProgressBar3.Value = ProgressBar3.Value + 1

                                ' value_done lets only the first line returned for each header row
                                ' take part in the comparison. Later lines only refresh the label.
                                If value_done = False Then
                                    ' Trailing zeros and then a trailing point are cut, so "12.50"
                                    ' becomes "12.5" and "12.00" becomes "12". This lets the XML
                                    ' text equal the string form of the line amount. amount stays
                                    ' trimmed for later header rows and for j3.
                                    If InStr(amount, ".") <> 0 Then
                                        'remove any trailing 0's
                                        amount = amount.TrimEnd("0"c)
                                        'remove any trailing .'s
                                        amount = amount.TrimEnd("."c)
                                    End If
                                    id2 = reader2(0)
                                    ' Equal text means the journal is taken to need the fix. Any
                                    ' other first-line amount leaves the journal alone with "OK -
                                    ' Skipping".
                                    If amount = id2 Then
                                        lbl_fix_action.Text = "Fixing Journal " & journal_id
                                        ' Here temp_amt is the line amount and rev_amt is its
                                        ' opposite sign. Together they set the sides of j2.
                                        temp_amt = id2
                                        If InStr(id2, "-") <> 0 Then
                                            rev_amt = id2.Replace("-", "")
                                        Else
                                            rev_amt = "-" & id2
                                        End If

                                        'insert reversing journals
                                        If InStr(id2, "-") <> 0 Then
                                            j2 = "insert into Import_General_Journals " & _
                                          "(JournalNumber,JournalDate,Memo,AccountNumber,DebitExTaxAmount,DebitIncTaxAmount,CreditExTaxAmount,CreditIncTaxAmount,GSTBASReporting) " & _
                                          "values (" & _
                                          "('" & common.fix_sql(common.remove_tags(journal_id, False)) & "','" & common.fix_sql(common.remove_tags(date_issued, False)) & "','" & common.fix_sql(common.remove_tags("Reversal for Journal " & common.fix_sql(common.remove_tags(journal_id, False)), False)) & "','" & common.fix_sql(common.remove_tags(inventory_account_no, False)) & "','" & common.fix_sql(rev_amt) & "','0','0','0','A'), " & _
                                          "('" & common.fix_sql(common.remove_tags(journal_id, False)) & "','" & common.fix_sql(common.remove_tags(date_issued, False)) & "','" & common.fix_sql(common.remove_tags("Reversal for Journal " & common.fix_sql(common.remove_tags(journal_id, False)), False)) & "','" & common.fix_sql(common.remove_tags(account_no, False)) & "','0','0','" & common.fix_sql(temp_amt.Replace("-", "")) & "','0','A'))"
                                        Else
                                            j2 = "insert into Import_General_Journals " & _
                                            "(JournalNumber,JournalDate,Memo,AccountNumber,DebitExTaxAmount,DebitIncTaxAmount,CreditExTaxAmount,CreditIncTaxAmount,GSTBASReporting) " & _
                                            "values (" & _
                                            "('" & common.fix_sql(common.remove_tags(journal_id, False)) & "','" & common.fix_sql(common.remove_tags(date_issued, False)) & "','" & common.fix_sql(common.remove_tags("Reversal for Journal " & common.fix_sql(common.remove_tags(journal_id, False)), False)) & "','" & common.fix_sql(common.remove_tags(inventory_account_no, False)) & "','0','0','" & common.fix_sql(rev_amt.Replace("-", "")) & "','0','A'), " & _
                                            "('" & common.fix_sql(common.remove_tags(journal_id, False)) & "','" & common.fix_sql(common.remove_tags(date_issued, False)) & "','" & common.fix_sql(common.remove_tags("Reversal for Journal " & common.fix_sql(common.remove_tags(journal_id, False)), False)) & "','" & common.fix_sql(common.remove_tags(account_no, False)) & "','" & common.fix_sql(temp_amt) & "','0','0','0','A'))"

                                        End If


                                        ' rev_amt and temp_amt are rebuilt from the trimmed XML
                                        ' amount for j3. On this path that amount equals the line
                                        ' amount.
                                        rev_amt = amount
                                        If InStr(amount, "-") <> 0 Then
                                            temp_amt = amount.Replace("-", "")
                                        Else
                                            temp_amt = "-" & amount
                                        End If

                                        ' For the same amount, j3 posts to the same accounts and
                                        ' sides as j2, so a negative amount debits inventory. It
                                        ' carries the journal's own description as its memo.
                                        If InStr(amount, "-") <> 0 Then
                                            j3 = "insert into Import_General_Journals " & _
                                                 "(JournalNumber,JournalDate,Memo,AccountNumber,DebitExTaxAmount,DebitIncTaxAmount,CreditExTaxAmount,CreditIncTaxAmount,GSTBASReporting) " & _
                                                 "values (" & _
                                                 "('" & common.fix_sql(common.remove_tags(journal_id, False)) & "','" & common.fix_sql(common.remove_tags(date_issued, False)) & "','" & common.fix_sql(common.remove_tags(description, False)) & "','" & common.fix_sql(common.remove_tags(inventory_account_no, False)) & "','" & common.fix_sql(rev_amt.Replace("-", "")) & "','0','0','0','A'), " & _
                                                 "('" & common.fix_sql(common.remove_tags(journal_id, False)) & "','" & common.fix_sql(common.remove_tags(date_issued, False)) & "','" & common.fix_sql(common.remove_tags(description, False)) & "','" & common.fix_sql(common.remove_tags(account_no, False)) & "','0','0','" & common.fix_sql(temp_amt) & "','0','A'))"
                                        Else
                                            j3 = "insert into Import_General_Journals " & _
                                                 "(JournalNumber,JournalDate,Memo,AccountNumber,DebitExTaxAmount,DebitIncTaxAmount,CreditExTaxAmount,CreditIncTaxAmount,GSTBASReporting) " & _
                                                 "values (" & _
                                                 "('" & common.fix_sql(common.remove_tags(journal_id, False)) & "','" & common.fix_sql(common.remove_tags(date_issued, False)) & "','" & common.fix_sql(common.remove_tags(description, False)) & "','" & common.fix_sql(common.remove_tags(inventory_account_no, False)) & "','0','0','" & common.fix_sql(rev_amt) & "','0','A'), " & _
                                                 "('" & common.fix_sql(common.remove_tags(journal_id, False)) & "','" & common.fix_sql(common.remove_tags(date_issued, False)) & "','" & common.fix_sql(common.remove_tags(description, False)) & "','" & common.fix_sql(common.remove_tags(account_no, False)) & "','" & common.fix_sql(temp_amt.Replace("-", "")) & "','0','0','0','A'))"
                                        End If

                                        'Try reconnecting to MYOB
                                        Dim value_exists As Boolean = True
                                        ' A row found for this number and reversal memo means the
                                        ' fix was posted before, and value_exists ends False. A
                                        ' failed lookup also sets it False. In both cases nothing
                                        ' is inserted.
                                        Try
                                            cn4 = myobCS("")
                                            m_objOdbcConn4.ConnectionString = cn4
                                            m_objOdbcConn4.Open()
                                            Dim sql4 As String = "select GeneralJournalNumber from GeneralJournals where Memo = ? AND GeneralJournalNumber = ?"
                                            Dim SqlComm4 As OdbcCommand = New OdbcCommand(sql4, m_objOdbcConn4)
                                            SqlComm4.Parameters.AddWithValue("@Memo", "Reversal for Journal " & journal_id)
                                            SqlComm4.Parameters.AddWithValue("@GeneralJournalNumber", journal_id)
                                            Dim SqlDa4 As New OdbcDataAdapter
                                            SqlDa4.SelectCommand = SqlComm4

                                            Dim reader4 As OdbcDataReader = SqlComm4.ExecuteReader()
                                            While reader4.Read()
                                                value_exists = False
                                            End While
                                            m_objOdbcConn4.Close()

                                        Catch ex1 As Exception
                                            Dim msg1 As String = "Error 4: " & ex1.Message
                                            common.writeLogToTalreVo(journal_id, "Inventory Journal", msg1, 3, "")
                                            value_exists = False
                                            m_objOdbcConn4.Close()
                                        End Try

                                        If value_exists = True Then
                                            cn3 = myobCS("")
                                            m_objOdbcConn3.ConnectionString = cn3
                                            Dim SqlComm3 As OdbcCommand = New OdbcCommand()
                                            SqlComm3 = m_objOdbcConn3.CreateCommand()

                                            ' j2 and j3 are each committed in their own
                                            ' transaction on a freshly opened connection. If j3
                                            ' fails after j2 has committed, j2 stays posted and
                                            ' "Error 3" is logged.
                                            Try
                                                m_objOdbcConn3.Open()
                                                Dim objrec3 As OdbcTransaction = m_objOdbcConn3.BeginTransaction()
                                                SqlComm3.Transaction = objrec3
                                                SqlComm3.CommandText = j2

                                                SqlComm3.ExecuteNonQuery()
                                                objrec3.Commit()
                                                m_objOdbcConn3.Close()

                                                m_objOdbcConn3.Open()
                                                objrec3 = m_objOdbcConn3.BeginTransaction()
                                                SqlComm3.Transaction = objrec3
                                                SqlComm3.CommandText = j3
                                                SqlComm3.ExecuteNonQuery()
                                                objrec3.Commit()
                                                m_objOdbcConn3.Close()

                                                lbl_fix_action.Text = journal_id & " Fixed"
                                                common.writeLogToTalreVo(journal_id, "Inventory Journal", "Fixed", 1, "")
                                            Catch ex1 As Exception
                                                Dim msg2 As String = "Error 3: " & ex1.Message
                                                common.writeLogToTalreVo(journal_id, "Inventory Journal", msg2, 3, "")
                                                m_objOdbcConn3.Close()
                                            End Try
                                        Else
                                            ' This branch runs both when the reversal was found
                                            ' and when the existence check failed with "Error 4".
                                            lbl_fix_action.Text = "Fix already applied for " & journal_id
                                            common.writeLogToTalreVo(journal_id, "Inventory Journal", "Already Fixed", 1, "")
                                        End If

                                    Else
                                        lbl_fix_action.Text = "Journal " & journal_id & " OK - Skipping"
                                    End If

                                    cntr2 = cntr2 + 1
                                    value_done = True
                                End If

                                ' This label is overwritten for every line read, so after the loop
                                ' it shows "Finished checking" rather than the result of the fix.
                                lbl_fix_action.Text = "Finished checking  " & journal_id
                            End While
                            m_objOdbcConn2.Close()

                        Catch ex2 As Exception
                            ' A failure while reading lines logs "Error 2", and the header loop
                            ' goes on with the next row. Errors in the existence check or the
                            ' inserts are caught in their own blocks and never reach here.
                            Dim msg3 As String = "Error 2: " & ex2.Message
                            lbl_fix_action.Text = "Error 2: " & ex2.Message
                            common.writeLogToTalreVo(journal_id, "Inventory Journal", msg3, 3, "")
                            m_objOdbcConn2.Close()
                        End Try
                    End While

                    m_objOdbcConn.Close()
                Catch ex As Exception
                    ' A failed header lookup logs "Error 1", and the loop moves on to the next XML
                    ' journal.
                    Dim msg4 As String = "Error 1: " & ex.Message
                    lbl_fix_action.Text = "Error 1: " & ex.Message
                    common.writeLogToTalreVo(journal_id, "Inventory Journal", msg4, 3, "")
                    m_objOdbcConn.Close()
                End Try
                ' Lets the labels repaint and lets UI events, such as a stop, run between
                ' journals.
                Application.DoEvents()
                i = i + 1
            End While
        Catch ex As Exception
            ' Anything raised outside the per-journal Try, such as XML that fails to load, ends
            ' the whole run. It logs "Error 0" with no journal number and hides panel_gjfix.
            Dim msg5 As String = "Error 0: " & ex.Message
            lbl_fix_action.Text = "Error 0: " & ex.Message
            common.writeLogToTalreVo("", "Error", msg5, 0, "")
            panel_gjfix.Visible = False
        End Try

    End Sub

    ''' <summary>
    ''' Handles cb_inventory.Click, so it runs after the click has already changed Checked. Ticking
    ''' shows a warning with OK and Cancel (MsgBox style 1), and Cancel clears the tick again.
    ''' Unticking shows nothing.
    ''' </summary>
    Private Sub CheckBox13_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cb_inventory.Click
        If cb_inventory.Checked Then
            Dim msgres As System.Windows.Forms.DialogResult
            Dim msg As String = ""

            msg = msg + "WARNING!" + vbNewLine + vbNewLine
            msg = msg + "This option changes the timing of Profit & Loss calculations in MYOB." + vbNewLine + vbNewLine
            msg = msg + "Please speak to your accountant before enabling this option." + vbNewLine + vbNewLine
            msg = msg + "For a technical description of what this option does, please call Bluegum Advisory" + vbNewLine
            msg = msg + "and speak to an accounts trainer." + vbNewLine + vbNewLine
            msg = msg + "** Inventory tracking must also be enabled in talreVo." + vbNewLine

            msgres = MsgBox(msg, 1, "Inventory Tracking")

            If msgres = System.Windows.Forms.DialogResult.Cancel Then
                'user chose cancel
                cb_inventory.Checked = False
            End If
        End If

    End Sub


End Class
