<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class keyBoardShortCuts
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(keyBoardShortCuts))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.dgv_shortcuts = New System.Windows.Forms.DataGridView()
        Me.btn_closeShortcut = New System.Windows.Forms.Button()
        Me.ShortCut = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.form = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Description = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.dgv_shortcuts, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(88, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(67, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(523, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Keyboard Shortcut List"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'dgv_shortcuts
        '
        Me.dgv_shortcuts.AllowUserToAddRows = False
        Me.dgv_shortcuts.AllowUserToDeleteRows = False
        Me.dgv_shortcuts.AllowUserToOrderColumns = True
        Me.dgv_shortcuts.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgv_shortcuts.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.dgv_shortcuts.BackgroundColor = System.Drawing.Color.White
        Me.dgv_shortcuts.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.None
        Me.dgv_shortcuts.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgv_shortcuts.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ShortCut, Me.form, Me.Description})
        Me.dgv_shortcuts.GridColor = System.Drawing.Color.White
        Me.dgv_shortcuts.Location = New System.Drawing.Point(12, 44)
        Me.dgv_shortcuts.Name = "dgv_shortcuts"
        Me.dgv_shortcuts.ReadOnly = True
        Me.dgv_shortcuts.RowHeadersVisible = False
        Me.dgv_shortcuts.Size = New System.Drawing.Size(633, 289)
        Me.dgv_shortcuts.TabIndex = 1
        '
        'btn_closeShortcut
        '
        Me.btn_closeShortcut.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_closeShortcut.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btn_closeShortcut.Location = New System.Drawing.Point(81, 344)
        Me.btn_closeShortcut.Name = "btn_closeShortcut"
        Me.btn_closeShortcut.Size = New System.Drawing.Size(494, 23)
        Me.btn_closeShortcut.TabIndex = 2
        Me.btn_closeShortcut.Text = "Close"
        Me.btn_closeShortcut.UseVisualStyleBackColor = True
        '
        'ShortCut
        '
        Me.ShortCut.Frozen = True
        Me.ShortCut.HeaderText = "Key Combination"
        Me.ShortCut.Name = "ShortCut"
        Me.ShortCut.ReadOnly = True
        '
        'form
        '
        Me.form.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCellsExceptHeader
        Me.form.HeaderText = "Screen"
        Me.form.MinimumWidth = 150
        Me.form.Name = "form"
        Me.form.ReadOnly = True
        Me.form.Width = 150
        '
        'Description
        '
        Me.Description.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.Description.HeaderText = "Description"
        Me.Description.MinimumWidth = 200
        Me.Description.Name = "Description"
        Me.Description.ReadOnly = True
        '
        'keyBoardShortCuts
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.CancelButton = Me.btn_closeShortcut
        Me.ClientSize = New System.Drawing.Size(657, 378)
        Me.Controls.Add(Me.btn_closeShortcut)
        Me.Controls.Add(Me.dgv_shortcuts)
        Me.Controls.Add(Me.Label1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "keyBoardShortCuts"
        Me.Text = "Keyboard Shortcuts"
        CType(Me.dgv_shortcuts, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents dgv_shortcuts As System.Windows.Forms.DataGridView
    Friend WithEvents btn_closeShortcut As System.Windows.Forms.Button
    Friend WithEvents ShortCut As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents form As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Description As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
