''' <summary>
''' Dialog form that selects the first version choice on load and closes with an OK result when its
''' button is clicked.
''' </summary>
Public Class Dialogboxform
    Private Sub btn_ok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ok.Click
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub Dialogboxform_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.cb_initial_talrevo_version.SelectedIndex = 0
    End Sub
End Class
