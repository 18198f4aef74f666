<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class chooseTalrevoHosts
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
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(chooseTalrevoHosts))
        Me.Label43 = New System.Windows.Forms.Label()
        Me.dgv_talreVoHosts = New System.Windows.Forms.DataGridView()
        Me.pairingIDCol = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.talreVo_Company = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.valid = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.btnAddsimPROHost = New System.Windows.Forms.Button()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.btn_cancel = New System.Windows.Forms.Button()
        CType(Me.dgv_talreVoHosts, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label43
        '
        Me.Label43.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label43.ForeColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(88, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label43.Location = New System.Drawing.Point(10, 7)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(204, 23)
        Me.Label43.TabIndex = 52
        Me.Label43.Text = "talreVo Host Addresses"
        Me.Label43.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'dgv_talreVoHosts
        '
        Me.dgv_talreVoHosts.AllowUserToAddRows = False
        Me.dgv_talreVoHosts.AllowUserToDeleteRows = False
        Me.dgv_talreVoHosts.AllowUserToResizeColumns = False
        Me.dgv_talreVoHosts.AllowUserToResizeRows = False
        Me.dgv_talreVoHosts.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle6.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle6.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgv_talreVoHosts.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle6
        Me.dgv_talreVoHosts.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgv_talreVoHosts.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.pairingIDCol, Me.talreVo_Company, Me.valid})
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle7.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle7.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle7.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle7.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle7.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgv_talreVoHosts.DefaultCellStyle = DataGridViewCellStyle7
        Me.dgv_talreVoHosts.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgv_talreVoHosts.Location = New System.Drawing.Point(14, 33)
        Me.dgv_talreVoHosts.Name = "dgv_talreVoHosts"
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle8.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle8.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle8.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle8.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle8.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgv_talreVoHosts.RowHeadersDefaultCellStyle = DataGridViewCellStyle8
        Me.dgv_talreVoHosts.RowHeadersVisible = False
        Me.dgv_talreVoHosts.Size = New System.Drawing.Size(714, 171)
        Me.dgv_talreVoHosts.TabIndex = 53
        '
        'pairingIDCol
        '
        Me.pairingIDCol.HeaderText = "Column1"
        Me.pairingIDCol.Name = "pairingIDCol"
        Me.pairingIDCol.ReadOnly = True
        Me.pairingIDCol.Visible = False
        '
        'talreVo_Company
        '
        Me.talreVo_Company.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.talreVo_Company.HeaderText = "talreVo Host"
        Me.talreVo_Company.Name = "talreVo_Company"
        '
        'valid
        '
        Me.valid.HeaderText = "Test Passed"
        Me.valid.Name = "valid"
        Me.valid.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.valid.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        '
        'btnAddsimPROHost
        '
        Me.btnAddsimPROHost.Location = New System.Drawing.Point(14, 211)
        Me.btnAddsimPROHost.Name = "btnAddsimPROHost"
        Me.btnAddsimPROHost.Size = New System.Drawing.Size(111, 23)
        Me.btnAddsimPROHost.TabIndex = 54
        Me.btnAddsimPROHost.Text = "Add talreVo Host"
        Me.btnAddsimPROHost.UseVisualStyleBackColor = True
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'btn_cancel
        '
        Me.btn_cancel.Location = New System.Drawing.Point(653, 211)
        Me.btn_cancel.Name = "btn_cancel"
        Me.btn_cancel.Size = New System.Drawing.Size(75, 23)
        Me.btn_cancel.TabIndex = 55
        Me.btn_cancel.Text = "Close"
        Me.btn_cancel.UseVisualStyleBackColor = True
        '
        'chooseTalrevoHosts
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(740, 245)
        Me.ControlBox = False
        Me.Controls.Add(Me.btn_cancel)
        Me.Controls.Add(Me.btnAddsimPROHost)
        Me.Controls.Add(Me.dgv_talreVoHosts)
        Me.Controls.Add(Me.Label43)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "chooseTalrevoHosts"
        Me.Text = "talreVo Host Setup"
        CType(Me.dgv_talreVoHosts, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label43 As System.Windows.Forms.Label
    Friend WithEvents dgv_talreVoHosts As System.Windows.Forms.DataGridView
    Friend WithEvents btnAddsimPROHost As System.Windows.Forms.Button
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents btn_cancel As System.Windows.Forms.Button
    Friend WithEvents pairingIDCol As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents talreVo_Company As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents valid As System.Windows.Forms.DataGridViewCheckBoxColumn
End Class
