' Switches the form between a text search and a date range search as the user picks a search type,
' and shows or hides three note and option controls for each choice. The switch itself is done by
' show_search_text and show_search_daterange, which are called with a caption for the chosen
' record type. Pressing Enter in the search box runs the same code as Button3's click, and the box
' takes focus when the form first appears. Each time the form's visibility changes, the note label
' and options group are reset from AccountingLinkMain.V11. Their visibility therefore depends on
' which of the two handlers ran last.
Partial Public Class Search_Data
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The case is chosen by the selected item's text, not its index, so an item whose text matches
    ''' no case leaves the form unchanged. Renaming a list item means renaming its case too.
    ''' </summary>
    Private Sub cb_search_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cb_search.SelectedIndexChanged
        Select Case cb_search.Items.Item(cb_search.SelectedIndex)
            ' The four name searches show the search note and options group and hide the
            ' multi-search note.
            Case "Client by Name"
                show_search_text("Client Name")
                lbl_searhNote.Visible = True
                gb_searchOptions.Visible = True
                lbl_multiSearchNote.Visible = False
            Case "Employee by Name"
                show_search_text("Employee Name")
                lbl_searhNote.Visible = True
                gb_searchOptions.Visible = True
                lbl_multiSearchNote.Visible = False
            Case "Supplier by Name"
                show_search_text("Supplier Name")
                lbl_searhNote.Visible = True
                gb_searchOptions.Visible = True
                lbl_multiSearchNote.Visible = False
            Case "Contractor by Name"
                show_search_text("Contractor Name")
                lbl_searhNote.Visible = True
                gb_searchOptions.Visible = True
                lbl_multiSearchNote.Visible = False
            ' The number searches for client invoices, payments, inventory journals and jobs show
            ' only the multi-search note. The supplier and contractor number searches hide all
            ' three controls.
            Case "Invoice by Number"
                show_search_text("Client Invoice Number")
                lbl_searhNote.Visible = False
                gb_searchOptions.Visible = False
                lbl_multiSearchNote.Visible = True
            ' This case and the job date range case hide the three note and option controls, as
            ' the other date range cases do.
            Case "Invoice by Date Range"
                show_search_daterange("Client Invoices")
                lbl_searhNote.Visible = False
                gb_searchOptions.Visible = False
                lbl_multiSearchNote.Visible = False
            Case "Payment by Number"
                show_search_text("Payment Number")
                lbl_searhNote.Visible = False
                gb_searchOptions.Visible = False
                lbl_multiSearchNote.Visible = True
            Case "Payment by Date Range"
                show_search_daterange("Payments")
                lbl_searhNote.Visible = False
                gb_searchOptions.Visible = False
                lbl_multiSearchNote.Visible = False
            Case "Supplier Invoice by Number"
                show_search_text("Supplier Invoice Number")
                lbl_searhNote.Visible = False
                gb_searchOptions.Visible = False
                lbl_multiSearchNote.Visible = False
            Case "Supplier Invoice by Date Range"
                show_search_daterange("Supplier Invoices")
                lbl_searhNote.Visible = False
                gb_searchOptions.Visible = False
                lbl_multiSearchNote.Visible = False
            Case "Supplier Credit by Number"
                show_search_text("Supplier Credit Number")
                lbl_searhNote.Visible = False
                gb_searchOptions.Visible = False
                lbl_multiSearchNote.Visible = False
            Case "Supplier Credit by Date Range"
                show_search_daterange("Supplier Credits")
                lbl_searhNote.Visible = False
                gb_searchOptions.Visible = False
                lbl_multiSearchNote.Visible = False
            Case "Contractor Invoice (Receipt) by Number"
                show_search_text("Contractor Invoice (Receipt)")
                lbl_searhNote.Visible = False
                gb_searchOptions.Visible = False
                lbl_multiSearchNote.Visible = False
            Case "Contractor Invoice (Receipt) by Date Range"
                show_search_daterange("Contractor Invoices (Receipts)")
                lbl_searhNote.Visible = False
                gb_searchOptions.Visible = False
                lbl_multiSearchNote.Visible = False
            Case "Inventory Journal by Date Range"
                show_search_daterange("Inventory Journals")
                lbl_searhNote.Visible = False
                gb_searchOptions.Visible = False
                lbl_multiSearchNote.Visible = False
            ' This case passes the same caption, "Inventory Journals", as the inventory journal
            ' date range case. Only the choice of text or date range input tells the two apart.
            Case "Inventory Journal by Number"
                show_search_text("Inventory Journals")
                lbl_searhNote.Visible = False
                gb_searchOptions.Visible = False
                lbl_multiSearchNote.Visible = True
            Case "Job Number"
                show_search_text("Job Number")
                lbl_searhNote.Visible = False
                gb_searchOptions.Visible = False
                lbl_multiSearchNote.Visible = True
            Case "Job by Date Range"
                show_search_daterange("Jobs")
                lbl_searhNote.Visible = False
                gb_searchOptions.Visible = False
                lbl_multiSearchNote.Visible = False
        End Select
    End Sub
    Private Sub txt_search_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_search.KeyPress
        ' Chr(13) is the carriage return that Enter produces in KeyPress. The text box is passed
        ' on as sender and the key event as the EventArgs, so Button3_Click gets these instead of
        ' the button's own.
        If e.KeyChar = Chr(13) Then
            Button3_Click(sender, e)
        End If
    End Sub

    Private Sub Button18_Click(sender As System.Object, e As System.EventArgs) Handles Button18.Click

    End Sub
    ''' <summary>
    ''' Shown is raised only the first time the form is displayed, so later showings of the same
    ''' instance do not refocus the box here.
    ''' </summary>
    Private Sub Search_Data_Shown(sender As Object, e As System.EventArgs) Handles Me.Shown
        txt_search.Focus()
    End Sub
    ''' <summary>
    ''' VisibleChanged is raised when the form is hidden as well as when it is shown. This handler
    ''' overrides whatever cb_search's handler last set for these two controls, but it leaves
    ''' lbl_multiSearchNote as it was. For example, if the form is shown again while a date range
    ''' search is selected and V11 is true, the options group reappears.
    ''' </summary>
    Private Sub Search_Data_VisibleChanged(sender As Object, e As System.EventArgs) Handles Me.VisibleChanged
        If AccountingLinkMain.V11 Then
            lbl_searhNote.Visible = True
            gb_searchOptions.Visible = True
        Else
            lbl_searhNote.Visible = False
            gb_searchOptions.Visible = False
        End If
    End Sub
End Class
