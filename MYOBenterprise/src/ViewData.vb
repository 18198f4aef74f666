''' <summary>
''' Shows the JSON/XML or the SQL of the chosen View Data row.
''' </summary>
Public Class ViewData
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label1 As New Label With {.Location = New Point(12, 9), .AutoSize = True, .Font = New Font("Microsoft Sans Serif", 9.75!, FontStyle.Bold)}
    ''' <summary>
    ''' Anchored on all sides, it keeps 12-pixel margins as the form is resized: 12 + 660 leaves 12
    ''' of the 684-pixel width, and 32 + 400 leaves 12 of the 444 height.
    ''' </summary>
    Friend WithEvents TextBox1 As New TextBox With {.Location = New Point(12, 32), .Size = New Size(660, 400), .Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Both,
        .Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right}

    Public Sub New()
        Me.ClientSize = New Size(684, 444)
        Me.Text = "View Data"
        Me.Controls.Add(Label1)
        Me.Controls.Add(TextBox1)
    End Sub

End Class
