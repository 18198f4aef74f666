Imports Newtonsoft.Json
Imports System.IO
Imports System.Security.Cryptography
Imports System.Net.Security
Imports System.Security.Cryptography.X509Certificates
Imports System.Xml
Imports System.Drawing.Printing
Imports System.Management

Partial Public Class Common

    Public Sub doPrint()

        ' Printing

        ' prepare the text for printing
        ' include the entire history record if btn_view shows "filter" (i.e. invited to filter)
        ' otherwise use the filtered text on screen (txt_filtered)
        AccountingLinkMain.StringToPrint = ""
        If AccountingLinkMain.txt_filtered.Visible = True Then
            For Each tmp As String In AccountingLinkMain.txt_filtered.Lines
                AccountingLinkMain.StringToPrint += tmp + vbCrLf
            Next
        Else
            For Each tmp As String In AccountingLinkMain.txt_history.Lines
                AccountingLinkMain.StringToPrint += tmp + vbCrLf
            Next
        End If

        ' now print it
        With AccountingLinkMain.PrintDialog1
            .AllowCurrentPage = False
            .AllowPrintToFile = True
            .AllowSelection = True
            .AllowSomePages = True
            .Document = AccountingLinkMain.PrintDocument1

            If .ShowDialog = Windows.Forms.DialogResult.OK Then
                Try
                    AccountingLinkMain.PrintDocument1.Print()
                Catch ex As Exception
                    MsgBox(ex.Message, MsgBoxStyle.OkOnly, "Print Error")
                End Try
            End If
        End With

    End Sub

    ' print routine for the log shown in the main window

    Public Sub doPrintLog(ByRef e As Object)

        ' e is late bound and must expose MarginBounds, Graphics and HasMorePages, as
        ' PrintPageEventArgs does.
        Dim intPrintChars As Integer
        Dim intLinesPrinted As Integer

        ' code to do the final print
        Dim stringFmt As StringFormat = New StringFormat
        Dim rectPrintBounds As RectangleF = New RectangleF(e.MarginBounds.Left, e.MarginBounds.Top, e.MarginBounds.Width, e.MarginBounds.Height)
        ' The measuring height is one font line shorter than the drawing area, so a line that only
        ' partly fits is not counted and moves to the next page.
        Dim rectsizePrintBounds As SizeF = New SizeF(e.MarginBounds.Width, e.MarginBounds.Height - AccountingLinkMain.PrintFont.GetHeight(e.Graphics))
        stringFmt.Trimming = StringTrimming.Word
        ' intPrintChars receives how many characters fit in that reduced area; only that prefix is
        ' drawn on this page.
        e.Graphics.MeasureString(AccountingLinkMain.StringToPrint, AccountingLinkMain.PrintFont, rectsizePrintBounds, stringFmt, intPrintChars, intLinesPrinted)
        Dim strPrint As String = AccountingLinkMain.StringToPrint.Substring(0, intPrintChars)
        e.Graphics.DrawString(strPrint, AccountingLinkMain.PrintFont, Brushes.Black, rectPrintBounds, stringFmt)
        ' subtract characters printed from string
        If intPrintChars < AccountingLinkMain.StringToPrint.Length Then
            ' The unprinted remainder is kept for the next PrintPage call, which starts from its
            ' first character.
            AccountingLinkMain.StringToPrint = AccountingLinkMain.StringToPrint.Substring(intPrintChars)
            e.HasMorePages = True
        Else
            e.HasMorePages = False
            ' After the last page the text is reset to the full history, so a later run of the
            ' same document does not start empty.
            AccountingLinkMain.StringToPrint = AccountingLinkMain.txt_history.Text
        End If

    End Sub

    Public Sub doPrintPreview()

        ' Printing

        ' generate the log to print
        AccountingLinkMain.StringToPrint = ""
        For Each tmp As String In AccountingLinkMain.txt_history.Lines
            AccountingLinkMain.StringToPrint += tmp + vbCrLf
        Next

        Try
            AccountingLinkMain.PrintPreviewDialog1.ShowDialog()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

    End Sub

    Public Function ValidateCertificate(ByVal sender As Object, ByVal certificate As System.Security.Cryptography.X509Certificates.X509Certificate, ByVal chain As System.Security.Cryptography.X509Certificates.X509Chain, ByVal sslPolicyErrors As System.Net.Security.SslPolicyErrors) As Boolean
        ' A certificate is accepted only when there are no policy errors of any kind.
        Return sslPolicyErrors = System.Net.Security.SslPolicyErrors.None
    End Function

    Public Function CharCount(ByVal OrigString As String, ByVal Chars As String, Optional ByVal CaseSensitive As Boolean = False) As Long
        Dim lenOrig As Long, lenNew As Long, LoopCount As Long, Compare As Byte, Count As Long, ctr As Long, CurChar As String
        Select Case OrigString
            ' An empty OrigString leaves the function at its default of 0.
            Case "" 'Return 0 if given a zero-length string
            Case Else
                lenOrig = Len(OrigString)             'Store the lengths of the strings
                lenNew = Len(Chars)
                ' Overlapping matches are counted: "aaa" searched for "aa" gives 2. If Chars is
                ' longer than OrigString, LoopCount is zero or less and the result is 0.
                LoopCount = lenOrig - lenNew + 1      'Number of passes required
                ' Without CaseSensitive, text comparison makes "A" match "a".
                Compare = IIf(CaseSensitive, vbBinaryCompare, vbTextCompare)

                For ctr = 1 To LoopCount
                    CurChar = Mid$(OrigString, ctr, lenNew)
                    If StrComp(CurChar, Chars, Compare) = 0 Then
                        Count = Count + 1
                    End If
                Next
                CharCount = Count                     'Return the characters count
        End Select
    End Function

    Public Function write_excel(ByVal thisPath As String, ByVal line As String, ByVal thisFileName As String)

        ' simply write a file

        Try
            ' The file is opened for append, and thisPath is joined without a separator, so it
            ' must already end with one.
            Using objWrite As New System.IO.StreamWriter(thisPath + thisFileName, True) ' rather than write this to the text box before each check write the value to a text file 
                objWrite.WriteLine(line) ' write to the text file 
            End Using
        Catch ex As Exception
            AccountingLinkMain.txttoadd = "Error writing CSV File: " + ex.Message
            writeLogToTalreVo("", "Error", AccountingLinkMain.txttoadd, 0, "")
            ' A write failure is logged and reported as False rather than thrown.
            Return False
        End Try
        Return True

    End Function

    Public Sub UnhandledExceptionEventRaised(sender As Object, e As UnhandledExceptionEventArgs)
        ' Only exceptions that end the process are recorded, both in the app log and in the
        ' Windows event log.
        If e.IsTerminating Then
            Dim ex As Object = e.ExceptionObject
            writeLogToTalreVo("", "Error", ex.ToString, 0, "")
            WriteToEventLog(ex.ToString, "talreVo Accounting Link")
        End If
    End Sub

    Public Function WriteToEventLog(ByVal Entry As String, _
    Optional AppName As String = "talreVo Accounting Link", _
    Optional EventType As EventLogEntryType = EventLogEntryType.Information, _
    Optional LogName As String = "Application") As Boolean
        Dim objEventLog As New EventLog()
        Try
            'Register the App as an Event Source
            If Not objEventLog.SourceExists(AppName) Then
                objEventLog.CreateEventSource(AppName, LogName)
            End If

            objEventLog.Source = AppName

            'WriteEntry is overloaded; this is one
            'of the simpler versions
            objEventLog.WriteEntry(Entry, EventType)
            Return True
        Catch Ex As Exception
            Return False
        End Try
    End Function


    Public Sub save_xml_file(ByVal thistype As String, ByVal thisxml As String)

        Dim outxml As String

        Try
            If AccountingLinkMain.debug Then write_debug("-----------------------------")
            If AccountingLinkMain.debug Then write_debug("Saving XML File for " + thistype)
            outxml = thisxml ' save for debugging

            ' The shared xmllog.txt is removed as well, so only the per-type file remains.
            If System.IO.File.Exists(AccountingLinkMain.settingsPath + "\xmllog.txt") Then
                System.IO.File.Delete(AccountingLinkMain.settingsPath + "\xmllog.txt")
            End If
            If System.IO.File.Exists(AccountingLinkMain.settingsPath + "\xmllog" + thistype + ".txt") Then
                System.IO.File.Delete(AccountingLinkMain.settingsPath + "\xmllog" + thistype + ".txt")
            End If

            Using objWrite As New System.IO.StreamWriter(AccountingLinkMain.settingsPath + "\xmllog" + thistype + ".txt") ' rather than write this to the text box before each check write the value to a text file 
                objWrite.Write(outxml) ' write to the text file 
            End Using

            Search_Data.xml_save = ""
            If AccountingLinkMain.debug Then write_debug("-----------------------------")
        Catch ex As Exception
            If AccountingLinkMain.debug Then write_debug(" *** XML Save Failed in save_xml_file routine")
            If AccountingLinkMain.debug Then write_debug("-----------------------------")
            ' Save failures are shown to the user and not passed to the caller.
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "Error") ' Save failed
        End Try
    End Sub

End Class
