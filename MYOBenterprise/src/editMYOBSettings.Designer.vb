<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class editMYOBSettings
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(editMYOBSettings))
        Me.btn_cancel = New System.Windows.Forms.Button()
        Me.btn_save = New System.Windows.Forms.Button()
        Me.txt_myob_username = New System.Windows.Forms.TextBox()
        Me.txt_myob_password = New System.Windows.Forms.TextBox()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.txt_location_of_program_file = New System.Windows.Forms.TextBox()
        Me.txt_location_of_data_file = New System.Windows.Forms.TextBox()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.Button12 = New System.Windows.Forms.Button()
        Me.Button11 = New System.Windows.Forms.Button()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.OpenFileDialog2 = New System.Windows.Forms.OpenFileDialog()
        Me.SuspendLayout()
        '
        'btn_cancel
        '
        Me.btn_cancel.Location = New System.Drawing.Point(557, 99)
        Me.btn_cancel.Name = "btn_cancel"
        Me.btn_cancel.Size = New System.Drawing.Size(75, 23)
        Me.btn_cancel.TabIndex = 6
        Me.btn_cancel.Text = "Cancel"
        Me.btn_cancel.UseVisualStyleBackColor = True
        '
        'btn_save
        '
        Me.btn_save.Location = New System.Drawing.Point(476, 99)
        Me.btn_save.Name = "btn_save"
        Me.btn_save.Size = New System.Drawing.Size(75, 23)
        Me.btn_save.TabIndex = 7
        Me.btn_save.Text = "Save"
        Me.btn_save.UseVisualStyleBackColor = True
        '
        'txt_myob_username
        '
        Me.txt_myob_username.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.txt_myob_username.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_myob_username.Location = New System.Drawing.Point(228, 68)
        Me.txt_myob_username.Name = "txt_myob_username"
        Me.txt_myob_username.Size = New System.Drawing.Size(139, 22)
        Me.txt_myob_username.TabIndex = 20
        '
        'txt_myob_password
        '
        Me.txt_myob_password.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.txt_myob_password.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_myob_password.Location = New System.Drawing.Point(449, 68)
        Me.txt_myob_password.MaxLength = 31
        Me.txt_myob_password.Name = "txt_myob_password"
        Me.txt_myob_password.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txt_myob_password.Size = New System.Drawing.Size(138, 22)
        Me.txt_myob_password.TabIndex = 21
        '
        'Label32
        '
        Me.Label32.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label32.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label32.Location = New System.Drawing.Point(362, 67)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(81, 23)
        Me.Label32.TabIndex = 25
        Me.Label32.Text = "Password:"
        Me.Label32.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label31
        '
        Me.Label31.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label31.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label31.Location = New System.Drawing.Point(15, 67)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(81, 23)
        Me.Label31.TabIndex = 24
        Me.Label31.Text = "Username:"
        Me.Label31.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txt_location_of_program_file
        '
        Me.txt_location_of_program_file.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.txt_location_of_program_file.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_location_of_program_file.Location = New System.Drawing.Point(228, 40)
        Me.txt_location_of_program_file.Name = "txt_location_of_program_file"
        Me.txt_location_of_program_file.Size = New System.Drawing.Size(359, 22)
        Me.txt_location_of_program_file.TabIndex = 19
        '
        'txt_location_of_data_file
        '
        Me.txt_location_of_data_file.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.txt_location_of_data_file.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_location_of_data_file.Location = New System.Drawing.Point(228, 12)
        Me.txt_location_of_data_file.Name = "txt_location_of_data_file"
        Me.txt_location_of_data_file.Size = New System.Drawing.Size(359, 22)
        Me.txt_location_of_data_file.TabIndex = 18
        '
        'Label28
        '
        Me.Label28.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label28.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label28.Location = New System.Drawing.Point(15, 39)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(194, 23)
        Me.Label28.TabIndex = 23
        Me.Label28.Text = "Location of MYOB program file:"
        Me.Label28.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label27
        '
        Me.Label27.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label27.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label27.Location = New System.Drawing.Point(15, 9)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(171, 23)
        Me.Label27.TabIndex = 22
        Me.Label27.Text = "Your MYOB Company File:"
        Me.Label27.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Button12
        '
        Me.Button12.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.Button12.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button12.Location = New System.Drawing.Point(593, 40)
        Me.Button12.Name = "Button12"
        Me.Button12.Size = New System.Drawing.Size(30, 23)
        Me.Button12.TabIndex = 27
        Me.Button12.Text = "..."
        Me.Button12.UseVisualStyleBackColor = True
        '
        'Button11
        '
        Me.Button11.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.Button11.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button11.Location = New System.Drawing.Point(593, 12)
        Me.Button11.Name = "Button11"
        Me.Button11.Size = New System.Drawing.Size(30, 23)
        Me.Button11.TabIndex = 26
        Me.Button11.Text = "..."
        Me.Button11.UseVisualStyleBackColor = True
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'OpenFileDialog2
        '
        Me.OpenFileDialog2.FileName = "OpenFileDialog2"
        '
        'editMYOBSettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(639, 131)
        Me.Controls.Add(Me.Button12)
        Me.Controls.Add(Me.Button11)
        Me.Controls.Add(Me.txt_myob_username)
        Me.Controls.Add(Me.txt_myob_password)
        Me.Controls.Add(Me.Label32)
        Me.Controls.Add(Me.Label31)
        Me.Controls.Add(Me.txt_location_of_program_file)
        Me.Controls.Add(Me.txt_location_of_data_file)
        Me.Controls.Add(Me.Label28)
        Me.Controls.Add(Me.Label27)
        Me.Controls.Add(Me.btn_save)
        Me.Controls.Add(Me.btn_cancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"),System.Drawing.Icon)
        Me.Name = "editMYOBSettings"
        Me.Text = "Edit Default MYOB settings"
        Me.ResumeLayout(false)
        Me.PerformLayout

End Sub
    Friend WithEvents btn_cancel As System.Windows.Forms.Button
    Friend WithEvents btn_save As System.Windows.Forms.Button
    Friend WithEvents txt_myob_username As System.Windows.Forms.TextBox
    Friend WithEvents txt_myob_password As System.Windows.Forms.TextBox
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents txt_location_of_program_file As System.Windows.Forms.TextBox
    Friend WithEvents txt_location_of_data_file As System.Windows.Forms.TextBox
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents Button12 As System.Windows.Forms.Button
    Friend WithEvents Button11 As System.Windows.Forms.Button
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents OpenFileDialog2 As System.Windows.Forms.OpenFileDialog
End Class
