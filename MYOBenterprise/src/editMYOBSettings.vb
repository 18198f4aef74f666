''' <summary>
''' Edits the MYOB settings kept in the MYOB section of the INI store. On load, getMyobSettings
''' returns a list that fills the four text boxes. Save writes them back and Cancel closes without
''' writing. Two browse buttons open file dialogs, and their FileOk handlers copy the chosen path
''' into the matching box.
''' </summary>
Public Class editMYOBSettings
    Public common As New Common
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles btn_cancel.Click
        Me.Close()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles btn_save.Click
        Me.common.iniSave("MYOB", "MYOB_UN", Me.txt_myob_username.Text)
        ' Only the password is encrypted before writing; the other three values are stored as
        ' typed.
        Me.common.iniSave("MYOB", "MYOB_PASS", Crypto.Encrypt(Me.txt_myob_password.Text, "YOUR_ENCRYPTION_KEY"))
        Me.common.iniSave("MYOB", "MYOB_DATAFILE", Me.txt_location_of_data_file.Text)
        Me.common.iniSave("MYOB", "MYOB_EXE", Me.txt_location_of_program_file.Text)
        Me.Close()

    End Sub

    Private Sub editMYOBSettings_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim mlMYOBsettings As List(Of String)

        ' The list is read by position: 0 program file, 1 data file, 2 username, 3 password. With
        ' fewer than four items, Item throws.
        mlMYOBsettings = CType(common.getMyobSettings("", CStr(-1)), List(Of String))
        Me.txt_location_of_program_file.Text = mlMYOBsettings.Item(0)
        Me.txt_location_of_data_file.Text = mlMYOBsettings.Item(1)
        Me.txt_myob_username.Text = mlMYOBsettings.Item(2)
        Me.txt_myob_password.Text = mlMYOBsettings.Item(3)

    End Sub

    Private Sub Button11_Click(sender As Object, e As EventArgs) Handles Button11.Click
        OpenFileDialog1.InitialDirectory = "C:\"
        OpenFileDialog1.FileName = "*.myo; *.myox"
        ' The ShowDialog result is ignored; the path is taken in the FileOk handler, which fires
        ' only when the user confirms a file.
        OpenFileDialog1.ShowDialog()


    End Sub

    Private Sub Button12_Click(sender As Object, e As EventArgs) Handles Button12.Click
        OpenFileDialog2.InitialDirectory = "C:\"
        OpenFileDialog2.FileName = "*.exe"
        OpenFileDialog2.ShowDialog()
    End Sub

    ''' <summary>
    ''' Fills the box only; nothing is written until Save.
    ''' </summary>
    Private Sub OpenFileDialog1_FileOk(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles OpenFileDialog1.FileOk
        Dim strFileName As String
        strFileName = OpenFileDialog1.FileName
        Me.txt_location_of_data_file.Text = strFileName
    End Sub


    Private Sub OpenFileDialog2_FileOk(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles OpenFileDialog2.FileOk
        Dim strFileName As String
        strFileName = OpenFileDialog2.FileName
        Me.txt_location_of_program_file.Text = (strFileName.ToString)
    End Sub
End Class
