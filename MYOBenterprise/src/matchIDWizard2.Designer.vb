<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class matchIDWizard2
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(matchIDWizard2))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btn_ok = New System.Windows.Forms.Button()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.nud_firstName = New System.Windows.Forms.NumericUpDown()
        Me.nud_recordID = New System.Windows.Forms.NumericUpDown()
        Me.nud_coLastName = New System.Windows.Forms.NumericUpDown()
        CType(Me.nud_firstName, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nud_recordID, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nud_coLastName, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(20, 7)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(242, 35)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Make sure that the columns for each record type are correct."
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btn_ok
        '
        Me.btn_ok.Location = New System.Drawing.Point(96, 133)
        Me.btn_ok.Name = "btn_ok"
        Me.btn_ok.Size = New System.Drawing.Size(91, 46)
        Me.btn_ok.TabIndex = 1
        Me.btn_ok.Text = "Continue >>"
        Me.btn_ok.UseVisualStyleBackColor = True
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'Label36
        '
        Me.Label36.AutoSize = True
        Me.Label36.Location = New System.Drawing.Point(48, 103)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(106, 13)
        Me.Label36.TabIndex = 179
        Me.Label36.Text = "Column of Record ID"
        '
        'Label35
        '
        Me.Label35.AutoSize = True
        Me.Label35.Location = New System.Drawing.Point(48, 78)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(107, 13)
        Me.Label35.TabIndex = 178
        Me.Label35.Text = "Column of First Name"
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.Location = New System.Drawing.Point(48, 53)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(132, 13)
        Me.Label34.TabIndex = 177
        Me.Label34.Text = "Column of Co / Last Name"
        '
        'nud_firstName
        '
        Me.nud_firstName.Location = New System.Drawing.Point(186, 75)
        Me.nud_firstName.Maximum = New Decimal(New Integer() {200, 0, 0, 0})
        Me.nud_firstName.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nud_firstName.Name = "nud_firstName"
        Me.nud_firstName.Size = New System.Drawing.Size(49, 20)
        Me.nud_firstName.TabIndex = 176
        Me.nud_firstName.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.nud_firstName.Value = New Decimal(New Integer() {2, 0, 0, 0})
        '
        'nud_recordID
        '
        Me.nud_recordID.Location = New System.Drawing.Point(186, 101)
        Me.nud_recordID.Maximum = New Decimal(New Integer() {200, 0, 0, 0})
        Me.nud_recordID.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nud_recordID.Name = "nud_recordID"
        Me.nud_recordID.Size = New System.Drawing.Size(49, 20)
        Me.nud_recordID.TabIndex = 175
        Me.nud_recordID.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.nud_recordID.Value = New Decimal(New Integer() {127, 0, 0, 0})
        '
        'nud_coLastName
        '
        Me.nud_coLastName.Location = New System.Drawing.Point(186, 49)
        Me.nud_coLastName.Maximum = New Decimal(New Integer() {200, 0, 0, 0})
        Me.nud_coLastName.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nud_coLastName.Name = "nud_coLastName"
        Me.nud_coLastName.Size = New System.Drawing.Size(49, 20)
        Me.nud_coLastName.TabIndex = 174
        Me.nud_coLastName.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.nud_coLastName.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'matchIDWizard2
        '
        Me.AcceptButton = Me.btn_ok
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(282, 202)
        Me.Controls.Add(Me.Label36)
        Me.Controls.Add(Me.Label35)
        Me.Controls.Add(Me.Label34)
        Me.Controls.Add(Me.nud_firstName)
        Me.Controls.Add(Me.nud_recordID)
        Me.Controls.Add(Me.nud_coLastName)
        Me.Controls.Add(Me.btn_ok)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "matchIDWizard2"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Select talreVo product"
        CType(Me.nud_firstName, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nud_recordID, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nud_coLastName, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btn_ok As System.Windows.Forms.Button
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Label36 As System.Windows.Forms.Label
    Friend WithEvents Label35 As System.Windows.Forms.Label
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents nud_firstName As System.Windows.Forms.NumericUpDown
    Friend WithEvents nud_recordID As System.Windows.Forms.NumericUpDown
    Friend WithEvents nud_coLastName As System.Windows.Forms.NumericUpDown
End Class
