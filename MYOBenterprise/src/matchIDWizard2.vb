Public Class matchIDWizard2

    ''' <summary>
    ''' Setting DialogResult closes the modally shown form and returns OK to its caller.
    ''' </summary>
    Private Sub btn_ok_Click(sender As Object, e As EventArgs) Handles btn_ok.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub
End Class
