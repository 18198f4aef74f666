''' <summary>
''' The splash screen shown while the program starts. LargeRevision and SmallRevision are the
''' program's version (the assembly's major and minor version).
''' </summary>
Public Class splashscreen
    Inherits System.Windows.Forms.Form

    Public Shared ReadOnly LargeRevision As String = CStr(GetType(splashscreen).Assembly.GetName().Version.Major)
    Public Shared ReadOnly SmallRevision As String = CStr(GetType(splashscreen).Assembly.GetName().Version.Minor)

    Public Sub New()
        Me.FormBorderStyle = FormBorderStyle.None
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.BackColor = Color.White
        Me.ClientSize = New Size(400, 150)
        Me.Controls.Add(New Label With {.Text = "talreVo Accounting Link", .Font = New Font("Microsoft Sans Serif", 15.75!, FontStyle.Bold), .Location = New Point(20, 40), .AutoSize = True})
        Me.Controls.Add(New Label With {.Text = "Version " & LargeRevision & "." & SmallRevision, .Location = New Point(22, 85), .AutoSize = True})
    End Sub

End Class
