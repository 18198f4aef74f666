''' <summary>
''' Shows a fixed table of keyboard shortcuts, grouped by tab of the main window, in a grid when the
''' form loads. The load handler builds two parallel lists: one collection of key-to-description
''' pairs per tab, and a tab label at the same index. A counter walks the labels in step with the
''' collections, so each grid row gets its key, its tab label and its description. The close button
''' only closes the form.
''' </summary>
Public Class keyBoardShortCuts

    Private Sub keyBoardShortCuts_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Entry i here pairs with label i in ourForms, so every Add to one list needs a matching
        ' Add to the other.
        Dim ourShortCuts As IList(Of Specialized.NameValueCollection) = New List(Of Specialized.NameValueCollection)
        Dim ourForms As IList(Of String) = New List(Of String)

        Dim tmpshortcuts As Specialized.NameValueCollection

        'main Tab
        tmpshortcuts = New Specialized.NameValueCollection
        ' Keys must be unique within one collection, because a repeated Add on a
        ' NameValueCollection joins both descriptions into one comma-separated value.
        tmpshortcuts.Add("Ctrl F", "Find Records in talreVo - Will open the search screen")
        tmpshortcuts.Add("Ctrl L", "Load Data - Will load data from talreVo marked as new")
        tmpshortcuts.Add("Ctrl S", "Send Selected Data to talreVo -  Will post selected data")
        tmpshortcuts.Add("Ctrl C", "Cancel / Stop Post - Will stop currenct posting operation")
        ourShortCuts.Add(tmpshortcuts)
        ourForms.Add("Main :: Main Tab")

        'History Tab
        tmpshortcuts = New Specialized.NameValueCollection
        tmpshortcuts.Add("Ctrl P", "Print Logs")
        tmpshortcuts.Add("Ctrl Alt P", "Print Preview Logs")
        tmpshortcuts.Add("Ctrl T", "Open Todays Logs")
        tmpshortcuts.Add("Ctrl O", "Open Past Logs")
        ourShortCuts.Add(tmpshortcuts)
        ourForms.Add("Main :: History Tab")

        'View Data Tab
        tmpshortcuts = New Specialized.NameValueCollection
        ' "Ctrl C" and "Ctrl S" appear on several tabs, which works because each tab has its own
        ' collection.
        tmpshortcuts.Add("Ctrl C", "Choose Selected")
        tmpshortcuts.Add("Ctrl A", "Select All")
        tmpshortcuts.Add("Ctrl S", "Skip All")
        ourShortCuts.Add(tmpshortcuts)
        ourForms.Add("Main :: View Data Tab")

        'View Setup Tab
        tmpshortcuts = New Specialized.NameValueCollection
        tmpshortcuts.Add("Ctrl S", "Save Settings")
        tmpshortcuts.Add("Ctrl T", "Test Connection")
        tmpshortcuts.Add("Ctrl K", "View Keyboard Shortcuts")
        ourShortCuts.Add(tmpshortcuts)
        ourForms.Add("Main :: Setup Tab")

        ' Clearing first makes the grid show only the rows added below.
        dgv_shortcuts.Rows.Clear()

        Dim i As Int16 = 0
        Dim tmp As Specialized.NameValueCollection
        Dim tmpForm As String
        For Each tmp In ourShortCuts
            ' For example, the third collection reads ourForms(2), "Main :: View Data Tab".
            tmpForm = ourForms(i)
            For Each keyy As String In tmp.AllKeys
                Dim shortcut As String = tmp(keyy)
                ' The array order (key, tab, description) must match the grid's column order.
                dgv_shortcuts.Rows.Add(New Object() {keyy, tmpForm, shortcut})
            Next
            i += 1S
        Next
    End Sub

    Private Sub btn_closeShortcut_Click(sender As Object, e As EventArgs) Handles btn_closeShortcut.Click
        Me.Close()

    End Sub
End Class
