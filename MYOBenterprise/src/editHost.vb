''' <summary>
''' Saves one host entry from the form. The host, username and encrypted password go into the HOSTS,
''' USERNAMES and PASSWORDS sections, each keyed by the same host ID.
''' </summary>
Public Class editHost
    Public common As New Common
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles btn_cancel.Click
        Me.Close()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles btn_save.Click
        Me.common.iniSave("HOSTS", Me.txt_hostID.Text, Me.txt_host.Text)
        Me.common.iniSave("USERNAMES", Me.txt_hostID.Text, Me.txt_username.Text)
        Me.common.iniSave("PASSWORDS", Me.txt_hostID.Text, Crypto.Encrypt(Me.txt_password.Text, "YOUR_ENCRYPTION_KEY"))
        ' This runs only after all three writes, so whatever loadHosts reads already holds this
        ' entry.
        chooseTalrevoHosts.loadHosts()
        Me.Close()

    End Sub

    Private Sub txt_host_TextChanged(sender As Object, e As EventArgs) Handles txt_host.TextChanged

    End Sub
End Class
