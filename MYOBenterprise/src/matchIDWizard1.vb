''' <summary>
''' Step 1 of the match-ID wizard: which kind of card the MYOB export file holds.
''' </summary>
Public Class matchIDWizard1
    Inherits System.Windows.Forms.Form

    Friend WithEvents GroupBox1 As New GroupBox With {.Location = New Point(12, 12), .Size = New Size(260, 100), .Text = "The MYOB export file holds"}
    ''' <summary>
    ''' Checked from the start, so one kind is always chosen; the three buttons share GroupBox1,
    ''' which keeps them mutually exclusive.
    ''' </summary>
    Friend WithEvents Client As New RadioButton With {.Location = New Point(15, 20), .AutoSize = True, .Text = "Client", .Checked = True}
    Friend WithEvents Supplier As New RadioButton With {.Location = New Point(15, 45), .AutoSize = True, .Text = "Supplier"}
    Friend WithEvents Employee As New RadioButton With {.Location = New Point(15, 70), .AutoSize = True, .Text = "Employee"}
    ''' <summary>
    ''' Its DialogResult closes a form shown with ShowDialog and returns OK to the caller, with no
    ''' click handler needed.
    ''' </summary>
    Friend WithEvents OK As New Button With {.Location = New Point(100, 120), .Size = New Size(85, 23), .Text = "OK", .DialogResult = DialogResult.OK}

    Public Sub New()
        Me.ClientSize = New Size(284, 155)
        Me.Text = "Match ID Wizard"
        Me.GroupBox1.Controls.AddRange({Client, Supplier, Employee})
        Me.Controls.AddRange({GroupBox1, OK})
        ' Enter also presses OK.
        Me.AcceptButton = OK
    End Sub

End Class
