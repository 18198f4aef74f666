' Lets the user pick a file for each grid row and saves the chosen paths to the current user's
' registry. Clicking a cell in the third column records its row and opens the file dialog.
' Accepting a file writes its path into the second column of that row. Saving writes each row with
' a non-empty second column as a registry value, then hides the form.
Imports Microsoft.Win32
Public Class Company_Linking
    ''' <summary>
    ''' Set by the cell click handler and read by file_chosen, so the chosen path lands in the row
    ''' that was clicked.
    ''' </summary>
    Public row As Integer
    Public column As Integer

    Private regKey As Microsoft.Win32.RegistryKey

    Private Sub DataGridView1_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick
        row = DataGridView1.CurrentCell.RowIndex
        column = DataGridView1.CurrentCell.ColumnIndex
        If column = 2 Then
            OpenFileDialog1.ShowDialog()
        End If
    End Sub

    Public Sub file_chosen(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles OpenFileDialog1.FileOk
        Me.DataGridView1.Item(1, row).Value = Me.OpenFileDialog1.FileName
        With Me.OpenFileDialog1
            .Filter = "MYOB Company Files (*.myo)|*.myo"
        End With
    End Sub

    '------------------------------------CLICK SAVE BUTTON--------------------------------------------------

    Private Sub Save_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim i As Integer
        Dim Key_total As Integer
        Dim reg_value As String

        Key_total = Me.DataGridView1.Rows.Count
        i = 0

        regKey = Registry.CurrentUser.OpenSubKey("SOFTWARE\talreVo_MYOB_AL", True)

        While i < Key_total

            If Me.DataGridView1.Rows(i).Cells(1).Value <> "" Then
                ' For example, a first-column value of 3 gives the value name MultiCompany_3.
                reg_value = "MultiCompany_" & Me.DataGridView1.Rows(i).Cells(0).Value
                regKey.SetValue(reg_value, Me.DataGridView1.Rows(i).Cells(1).Value)
            End If

            i = (i + 1)
        End While

        If regKey IsNot Nothing Then
            regKey.Close()
        End If


        Me.Hide()
    End Sub
End Class
