Partial Class AccountingLinkMain
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart2()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        'lbl_clients_loaded
        Me.lbl_clients_loaded.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl_clients_loaded.BackColor = System.Drawing.Color.FromArgb(CType(CType(218, Byte), Integer), CType(CType(223, Byte), Integer), CType(CType(232, Byte), Integer))
        Me.lbl_clients_loaded.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_clients_loaded.Location = New System.Drawing.Point(254, 334)
        Me.lbl_clients_loaded.Name = "lbl_clients_loaded"
        Me.lbl_clients_loaded.Size = New System.Drawing.Size(169, 23)
        Me.lbl_clients_loaded.TabIndex = 56
        Me.lbl_clients_loaded.Text = "{ no data loaded }"
        Me.lbl_clients_loaded.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        'lbl_sup_loaded
        Me.lbl_sup_loaded.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl_sup_loaded.BackColor = System.Drawing.Color.FromArgb(CType(CType(218, Byte), Integer), CType(CType(223, Byte), Integer), CType(CType(232, Byte), Integer))
        Me.lbl_sup_loaded.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_sup_loaded.Location = New System.Drawing.Point(254, 365)
        Me.lbl_sup_loaded.Name = "lbl_sup_loaded"
        Me.lbl_sup_loaded.Size = New System.Drawing.Size(169, 23)
        Me.lbl_sup_loaded.TabIndex = 57
        Me.lbl_sup_loaded.Text = "{ no data loaded }"
        Me.lbl_sup_loaded.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        'lbl_emp_loaded
        Me.lbl_emp_loaded.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl_emp_loaded.BackColor = System.Drawing.Color.FromArgb(CType(CType(218, Byte), Integer), CType(CType(223, Byte), Integer), CType(CType(232, Byte), Integer))
        Me.lbl_emp_loaded.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_emp_loaded.Location = New System.Drawing.Point(254, 396)
        Me.lbl_emp_loaded.Name = "lbl_emp_loaded"
        Me.lbl_emp_loaded.Size = New System.Drawing.Size(169, 23)
        Me.lbl_emp_loaded.TabIndex = 58
        Me.lbl_emp_loaded.Text = "{ no data loaded }"
        Me.lbl_emp_loaded.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        'lbl_inv_loaded
        Me.lbl_inv_loaded.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl_inv_loaded.BackColor = System.Drawing.Color.FromArgb(CType(CType(218, Byte), Integer), CType(CType(223, Byte), Integer), CType(CType(232, Byte), Integer))
        Me.lbl_inv_loaded.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_inv_loaded.Location = New System.Drawing.Point(254, 458)
        Me.lbl_inv_loaded.Name = "lbl_inv_loaded"
        Me.lbl_inv_loaded.Size = New System.Drawing.Size(169, 23)
        Me.lbl_inv_loaded.TabIndex = 60
        Me.lbl_inv_loaded.Text = "{ no data loaded }"
        Me.lbl_inv_loaded.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        'lbl_invpay_loaded
        Me.lbl_invpay_loaded.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl_invpay_loaded.BackColor = System.Drawing.Color.FromArgb(CType(CType(218, Byte), Integer), CType(CType(223, Byte), Integer), CType(CType(232, Byte), Integer))
        Me.lbl_invpay_loaded.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_invpay_loaded.Location = New System.Drawing.Point(254, 489)
        Me.lbl_invpay_loaded.Name = "lbl_invpay_loaded"
        Me.lbl_invpay_loaded.Size = New System.Drawing.Size(169, 23)
        Me.lbl_invpay_loaded.TabIndex = 62
        Me.lbl_invpay_loaded.Text = "{ no data loaded }"
        Me.lbl_invpay_loaded.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        'lblclients
        Me.lblclients.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblclients.AutoSize = True
        Me.lblclients.BackColor = System.Drawing.Color.White
        Me.lblclients.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblclients.Location = New System.Drawing.Point(190, 337)
        Me.lblclients.Name = "lblclients"
        Me.lblclients.Size = New System.Drawing.Size(58, 18)
        Me.lblclients.TabIndex = 86
        Me.lblclients.Text = "Clients:"
        Me.lblclients.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'lblsup
        Me.lblsup.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblsup.AutoSize = True
        Me.lblsup.BackColor = System.Drawing.Color.White
        Me.lblsup.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblsup.Location = New System.Drawing.Point(172, 368)
        Me.lblsup.Name = "lblsup"
        Me.lblsup.Size = New System.Drawing.Size(76, 18)
        Me.lblsup.TabIndex = 87
        Me.lblsup.Text = "Suppliers:"
        Me.lblsup.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'lblemp
        Me.lblemp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblemp.AutoSize = True
        Me.lblemp.BackColor = System.Drawing.Color.White
        Me.lblemp.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblemp.Location = New System.Drawing.Point(162, 399)
        Me.lblemp.Name = "lblemp"
        Me.lblemp.Size = New System.Drawing.Size(86, 18)
        Me.lblemp.TabIndex = 88
        Me.lblemp.Text = "Employees:"
        Me.lblemp.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'lbljobs
        Me.lbljobs.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lbljobs.AutoSize = True
        Me.lbljobs.BackColor = System.Drawing.Color.White
        Me.lbljobs.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbljobs.Location = New System.Drawing.Point(206, 430)
        Me.lbljobs.Name = "lbljobs"
        Me.lbljobs.Size = New System.Drawing.Size(42, 18)
        Me.lbljobs.TabIndex = 89
        Me.lbljobs.Text = "Jobs:"
        Me.lbljobs.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'lblinv
        Me.lblinv.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblinv.AutoSize = True
        Me.lblinv.BackColor = System.Drawing.Color.White
        Me.lblinv.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblinv.Location = New System.Drawing.Point(181, 461)
        Me.lblinv.Name = "lblinv"
        Me.lblinv.Size = New System.Drawing.Size(67, 18)
        Me.lblinv.TabIndex = 90
        Me.lblinv.Text = "Invoices:"
        Me.lblinv.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'lblpay
        Me.lblpay.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblpay.AutoSize = True
        Me.lblpay.BackColor = System.Drawing.Color.White
        Me.lblpay.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblpay.Location = New System.Drawing.Point(172, 492)
        Me.lblpay.Name = "lblpay"
        Me.lblpay.Size = New System.Drawing.Size(76, 18)
        Me.lblpay.TabIndex = 92
        Me.lblpay.Text = "Payments:"
        Me.lblpay.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'lblsupinv
        Me.lblsupinv.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblsupinv.AutoSize = True
        Me.lblsupinv.BackColor = System.Drawing.Color.White
        Me.lblsupinv.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblsupinv.Location = New System.Drawing.Point(117, 523)
        Me.lblsupinv.Name = "lblsupinv"
        Me.lblsupinv.Size = New System.Drawing.Size(131, 18)
        Me.lblsupinv.TabIndex = 93
        Me.lblsupinv.Text = "Supplier Invoices:"
        Me.lblsupinv.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'Label17
        Me.Label17.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label17.BackColor = System.Drawing.Color.FromArgb(CType(CType(218, Byte), Integer), CType(CType(223, Byte), Integer), CType(CType(232, Byte), Integer))
        Me.Label17.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.Location = New System.Drawing.Point(254, 303)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(169, 23)
        Me.Label17.TabIndex = 109
        Me.Label17.Text = "{ no data loaded }"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Label17.Visible = False
        'Label20
        Me.Label20.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label20.AutoSize = True
        Me.Label20.BackColor = System.Drawing.Color.White
        Me.Label20.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label20.Location = New System.Drawing.Point(188, 306)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(60, 18)
        Me.Label20.TabIndex = 110
        Me.Label20.Text = "Credits:"
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label20.Visible = False
        'Label5
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Arial", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(88, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label5.Location = New System.Drawing.Point(195, 22)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(304, 29)
        Me.Label5.TabIndex = 111
        Me.Label5.Text = "Accounting Link for MYOB"
        'lbl_talrevo_version
        Me.lbl_talrevo_version.AutoSize = True
        Me.lbl_talrevo_version.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_talrevo_version.ForeColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(88, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lbl_talrevo_version.Location = New System.Drawing.Point(196, 86)
        Me.lbl_talrevo_version.Name = "lbl_talrevo_version"
        Me.lbl_talrevo_version.Size = New System.Drawing.Size(160, 16)
        Me.lbl_talrevo_version.TabIndex = 112
        Me.lbl_talrevo_version.Text = "Current talreVo Version:"
        'PictureBox1
        Me.PictureBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.PictureBox1.Location = New System.Drawing.Point(23, 14)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(166, 70)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox1.TabIndex = 113
        Me.PictureBox1.TabStop = False
        'PictureBox7
        Me.PictureBox7.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBox7.Location = New System.Drawing.Point(520, 14)
        Me.PictureBox7.Name = "PictureBox7"
        Me.PictureBox7.Size = New System.Drawing.Size(120, 70)
        Me.PictureBox7.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox7.TabIndex = 114
        Me.PictureBox7.TabStop = False
        'PictureBox4
        Me.PictureBox4.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBox4.Location = New System.Drawing.Point(470, 333)
        Me.PictureBox4.Name = "PictureBox4"
        Me.PictureBox4.Size = New System.Drawing.Size(50, 120)
        Me.PictureBox4.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox4.TabIndex = 115
        Me.PictureBox4.TabStop = False
        'PictureBox6
        Me.PictureBox6.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBox6.Location = New System.Drawing.Point(470, 487)
        Me.PictureBox6.Name = "PictureBox6"
        Me.PictureBox6.Size = New System.Drawing.Size(50, 73)
        Me.PictureBox6.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox6.TabIndex = 116
        Me.PictureBox6.TabStop = False
        'Label15
        Me.Label15.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(600, 574)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(33, 13)
        Me.Label15.TabIndex = 117
        Me.Label15.Text = "From:"
        Me.Label15.Visible = False
        'Label16
        Me.Label16.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(600, 598)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(33, 13)
        Me.Label16.TabIndex = 119
        Me.Label16.Text = "To:"
        Me.Label16.Visible = False
        'fix_inventory_date
        Me.fix_inventory_date.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fix_inventory_date.CustomFormat = "dd/MM/yyyy"
        Me.fix_inventory_date.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.fix_inventory_date.Location = New System.Drawing.Point(645, 570)
        Me.fix_inventory_date.Name = "fix_inventory_date"
        Me.fix_inventory_date.Size = New System.Drawing.Size(149, 20)
        Me.fix_inventory_date.TabIndex = 118
        Me.fix_inventory_date.Visible = False
        'fix_inventory_date2
        Me.fix_inventory_date2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fix_inventory_date2.CustomFormat = "dd/MM/yyyy"
        Me.fix_inventory_date2.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.fix_inventory_date2.Location = New System.Drawing.Point(645, 594)
        Me.fix_inventory_date2.Name = "fix_inventory_date2"
        Me.fix_inventory_date2.Size = New System.Drawing.Size(149, 20)
        Me.fix_inventory_date2.TabIndex = 120
        Me.fix_inventory_date2.Visible = False
        'fix_inventory
        Me.fix_inventory.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fix_inventory.Location = New System.Drawing.Point(645, 620)
        Me.fix_inventory.Name = "fix_inventory"
        Me.fix_inventory.Size = New System.Drawing.Size(149, 23)
        Me.fix_inventory.TabIndex = 121
        Me.fix_inventory.Text = "Fix Inventory Journals"
        Me.ToolTip1.SetToolTip(Me.fix_inventory, "Re-checks the talreVo inventory journals between the two dates.")
        Me.fix_inventory.UseVisualStyleBackColor = True
        Me.fix_inventory.Visible = False
        'tabViewData
        Me.tabViewData.BackColor = System.Drawing.Color.White
        Me.tabViewData.Controls.Add(Me.dgv_view_data)
        Me.tabViewData.Controls.Add(Me.Label8)
        Me.tabViewData.Controls.Add(Me.rb_vd_all)
        Me.tabViewData.Controls.Add(Me.rb_vd_clients)
        Me.tabViewData.Controls.Add(Me.rb_vd_suppliers)
        Me.tabViewData.Controls.Add(Me.rb_vd_employees)
        Me.tabViewData.Controls.Add(Me.rb_vd_jobs)
        Me.tabViewData.Controls.Add(Me.rb_vd_invoices)
        Me.tabViewData.Controls.Add(Me.rb_vd_invoice_payment)
        Me.tabViewData.Controls.Add(Me.rb_vd_supplier_invoice)
        Me.tabViewData.Controls.Add(Me.rb_vd_contractor_inv)
        Me.tabViewData.Controls.Add(Me.lbl_selected_all)
        Me.tabViewData.Controls.Add(Me.lbl_selected_clients)
        Me.tabViewData.Controls.Add(Me.lbl_selected_sup)
        Me.tabViewData.Controls.Add(Me.lbl_selected_emp)
        Me.tabViewData.Controls.Add(Me.lbl_selected_jobs)
        Me.tabViewData.Controls.Add(Me.lbl_selected_inv)
        Me.tabViewData.Controls.Add(Me.lbl_selected_payments)
        Me.tabViewData.Controls.Add(Me.lbl_selected_supinv)
        Me.tabViewData.Controls.Add(Me.lbl_selected_coninv)
        Me.tabViewData.Controls.Add(Me.lbl_inventory_count_text)
        Me.tabViewData.Controls.Add(Me.lbl_inventory_count)
        Me.tabViewData.Controls.Add(Me.btn_toggle_select)
        Me.tabViewData.Controls.Add(Me.btn_show_xml_data)
        Me.tabViewData.Controls.Add(Me.CheckBox1)
        Me.tabViewData.Controls.Add(Me.CheckBox11)
        Me.tabViewData.Controls.Add(Me.Button15)
        Me.tabViewData.Controls.Add(Me.lbl_test_viewdata)
        Me.tabViewData.Location = New System.Drawing.Point(4, 22)
        Me.tabViewData.Name = "tabViewData"
        Me.tabViewData.Padding = New System.Windows.Forms.Padding(3)
        Me.tabViewData.Size = New System.Drawing.Size(819, 659)
        Me.tabViewData.TabIndex = 1
        Me.tabViewData.Text = "View Data"
        'dgv_view_data
        Me.dgv_view_data.AllowUserToAddRows = False
        Me.dgv_view_data.AllowUserToDeleteRows = False
        Me.dgv_view_data.AllowUserToResizeRows = False
        Me.dgv_view_data.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgv_view_data.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.dgv_view_data.BackgroundColor = System.Drawing.Color.White
        Me.dgv_view_data.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgv_view_data.ContextMenuStrip = Me.ContextMenuStrip1
        Me.dgv_view_data.Location = New System.Drawing.Point(8, 8)
        Me.dgv_view_data.Name = "dgv_view_data"
        Me.dgv_view_data.RowHeadersVisible = False
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgv_view_data.RowsDefaultCellStyle = DataGridViewCellStyle1
        Me.dgv_view_data.Size = New System.Drawing.Size(803, 486)
        Me.dgv_view_data.TabIndex = 0
        'ContextMenuStrip1
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ShowXMLFromTalreVoToolStripMenuItem1, Me.ShowSQLStatementToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(197, 48)
        'ShowXMLFromTalreVoToolStripMenuItem1
        Me.ShowXMLFromTalreVoToolStripMenuItem1.Name = "ShowXMLFromTalreVoToolStripMenuItem1"
        Me.ShowXMLFromTalreVoToolStripMenuItem1.Size = New System.Drawing.Size(196, 22)
        Me.ShowXMLFromTalreVoToolStripMenuItem1.Text = "Show XML from talreVo"
        'ShowSQLStatementToolStripMenuItem
        Me.ShowSQLStatementToolStripMenuItem.Name = "ShowSQLStatementToolStripMenuItem"
        Me.ShowSQLStatementToolStripMenuItem.Size = New System.Drawing.Size(196, 22)
        Me.ShowSQLStatementToolStripMenuItem.Text = "Show SQL Statement"
        Me.ShowSQLStatementToolStripMenuItem.Visible = False
        'Label8
        Me.Label8.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(8, 526)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(52, 13)
        Me.Label8.TabIndex = 20
        Me.Label8.Text = "Selected:"
        'rb_vd_all
        Me.rb_vd_all.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.rb_vd_all.AutoSize = True
        Me.rb_vd_all.Location = New System.Drawing.Point(64, 504)
        Me.rb_vd_all.Name = "rb_vd_all"
        Me.rb_vd_all.Size = New System.Drawing.Size(36, 17)
        Me.rb_vd_all.TabIndex = 1
        Me.rb_vd_all.Text = "All"
        Me.rb_vd_all.UseVisualStyleBackColor = True
        'rb_vd_clients
        Me.rb_vd_clients.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.rb_vd_clients.AutoSize = True
        Me.rb_vd_clients.Location = New System.Drawing.Point(106, 504)
        Me.rb_vd_clients.Name = "rb_vd_clients"
        Me.rb_vd_clients.Size = New System.Drawing.Size(56, 17)
        Me.rb_vd_clients.TabIndex = 2
        Me.rb_vd_clients.Text = "Clients"
        Me.rb_vd_clients.UseVisualStyleBackColor = True
        'rb_vd_suppliers
        Me.rb_vd_suppliers.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.rb_vd_suppliers.AutoSize = True
        Me.rb_vd_suppliers.Location = New System.Drawing.Point(170, 504)
        Me.rb_vd_suppliers.Name = "rb_vd_suppliers"
        Me.rb_vd_suppliers.Size = New System.Drawing.Size(68, 17)
        Me.rb_vd_suppliers.TabIndex = 3
        Me.rb_vd_suppliers.Text = "Suppliers"
        Me.rb_vd_suppliers.UseVisualStyleBackColor = True
        'rb_vd_employees
        Me.rb_vd_employees.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.rb_vd_employees.AutoSize = True
        Me.rb_vd_employees.Location = New System.Drawing.Point(246, 504)
        Me.rb_vd_employees.Name = "rb_vd_employees"
        Me.rb_vd_employees.Size = New System.Drawing.Size(76, 17)
        Me.rb_vd_employees.TabIndex = 4
        Me.rb_vd_employees.Text = "Employees"
        Me.rb_vd_employees.UseVisualStyleBackColor = True
        'rb_vd_jobs
        Me.rb_vd_jobs.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.rb_vd_jobs.AutoSize = True
        Me.rb_vd_jobs.Location = New System.Drawing.Point(330, 504)
        Me.rb_vd_jobs.Name = "rb_vd_jobs"
        Me.rb_vd_jobs.Size = New System.Drawing.Size(47, 17)
        Me.rb_vd_jobs.TabIndex = 5
        Me.rb_vd_jobs.Text = "Jobs"
        Me.rb_vd_jobs.UseVisualStyleBackColor = True
        'rb_vd_invoices
        Me.rb_vd_invoices.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.rb_vd_invoices.AutoSize = True
        Me.rb_vd_invoices.Location = New System.Drawing.Point(385, 504)
        Me.rb_vd_invoices.Name = "rb_vd_invoices"
        Me.rb_vd_invoices.Size = New System.Drawing.Size(65, 17)
        Me.rb_vd_invoices.TabIndex = 6
        Me.rb_vd_invoices.Text = "Invoices"
        Me.rb_vd_invoices.UseVisualStyleBackColor = True
        'rb_vd_invoice_payment
        Me.rb_vd_invoice_payment.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.rb_vd_invoice_payment.AutoSize = True
        Me.rb_vd_invoice_payment.Location = New System.Drawing.Point(458, 504)
        Me.rb_vd_invoice_payment.Name = "rb_vd_invoice_payment"
        Me.rb_vd_invoice_payment.Size = New System.Drawing.Size(71, 17)
        Me.rb_vd_invoice_payment.TabIndex = 7
        Me.rb_vd_invoice_payment.Text = "Payments"
        Me.rb_vd_invoice_payment.UseVisualStyleBackColor = True
        'rb_vd_supplier_invoice
        Me.rb_vd_supplier_invoice.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.rb_vd_supplier_invoice.AutoSize = True
        Me.rb_vd_supplier_invoice.Location = New System.Drawing.Point(537, 504)
        Me.rb_vd_supplier_invoice.Name = "rb_vd_supplier_invoice"
        Me.rb_vd_supplier_invoice.Size = New System.Drawing.Size(106, 17)
        Me.rb_vd_supplier_invoice.TabIndex = 8
        Me.rb_vd_supplier_invoice.Text = "Supplier Invoices"
        Me.rb_vd_supplier_invoice.UseVisualStyleBackColor = True
        'rb_vd_contractor_inv
        Me.rb_vd_contractor_inv.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.rb_vd_contractor_inv.AutoSize = True
        Me.rb_vd_contractor_inv.Location = New System.Drawing.Point(651, 504)
        Me.rb_vd_contractor_inv.Name = "rb_vd_contractor_inv"
        Me.rb_vd_contractor_inv.Size = New System.Drawing.Size(117, 17)
        Me.rb_vd_contractor_inv.TabIndex = 9
        Me.rb_vd_contractor_inv.Text = "Contractor Invoices"
        Me.rb_vd_contractor_inv.UseVisualStyleBackColor = True
        'lbl_selected_all
        Me.lbl_selected_all.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lbl_selected_all.Location = New System.Drawing.Point(64, 526)
        Me.lbl_selected_all.Name = "lbl_selected_all"
        Me.lbl_selected_all.Size = New System.Drawing.Size(40, 13)
        Me.lbl_selected_all.TabIndex = 21
        Me.lbl_selected_all.Text = "0 of 0"
        'lbl_selected_clients
        Me.lbl_selected_clients.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lbl_selected_clients.Location = New System.Drawing.Point(106, 526)
        Me.lbl_selected_clients.Name = "lbl_selected_clients"
        Me.lbl_selected_clients.Size = New System.Drawing.Size(60, 13)
        Me.lbl_selected_clients.TabIndex = 22
        Me.lbl_selected_clients.Text = "0 of 0"
        'lbl_selected_sup
        Me.lbl_selected_sup.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lbl_selected_sup.Location = New System.Drawing.Point(170, 526)
        Me.lbl_selected_sup.Name = "lbl_selected_sup"
        Me.lbl_selected_sup.Size = New System.Drawing.Size(72, 13)
        Me.lbl_selected_sup.TabIndex = 23
        Me.lbl_selected_sup.Text = "0 of 0"
        'lbl_selected_emp
        Me.lbl_selected_emp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lbl_selected_emp.Location = New System.Drawing.Point(246, 526)
        Me.lbl_selected_emp.Name = "lbl_selected_emp"
        Me.lbl_selected_emp.Size = New System.Drawing.Size(80, 13)
        Me.lbl_selected_emp.TabIndex = 24
        Me.lbl_selected_emp.Text = "0 of 0"
        'lbl_selected_jobs
        Me.lbl_selected_jobs.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lbl_selected_jobs.Location = New System.Drawing.Point(330, 526)
        Me.lbl_selected_jobs.Name = "lbl_selected_jobs"
        Me.lbl_selected_jobs.Size = New System.Drawing.Size(52, 13)
        Me.lbl_selected_jobs.TabIndex = 25
        Me.lbl_selected_jobs.Text = "0 of 0"
        'lbl_selected_inv
        Me.lbl_selected_inv.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lbl_selected_inv.Location = New System.Drawing.Point(385, 526)
        Me.lbl_selected_inv.Name = "lbl_selected_inv"
        Me.lbl_selected_inv.Size = New System.Drawing.Size(70, 13)
        Me.lbl_selected_inv.TabIndex = 26
        Me.lbl_selected_inv.Text = "0 of 0"
        'lbl_selected_payments
        Me.lbl_selected_payments.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lbl_selected_payments.Location = New System.Drawing.Point(458, 526)
        Me.lbl_selected_payments.Name = "lbl_selected_payments"
        Me.lbl_selected_payments.Size = New System.Drawing.Size(76, 13)
        Me.lbl_selected_payments.TabIndex = 27
        Me.lbl_selected_payments.Text = "0 of 0"
        'lbl_selected_supinv
        Me.lbl_selected_supinv.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lbl_selected_supinv.Location = New System.Drawing.Point(537, 526)
        Me.lbl_selected_supinv.Name = "lbl_selected_supinv"
        Me.lbl_selected_supinv.Size = New System.Drawing.Size(110, 13)
        Me.lbl_selected_supinv.TabIndex = 28
        Me.lbl_selected_supinv.Text = "0 of 0"
        'lbl_selected_coninv
        Me.lbl_selected_coninv.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lbl_selected_coninv.Location = New System.Drawing.Point(651, 526)
        Me.lbl_selected_coninv.Name = "lbl_selected_coninv"
        Me.lbl_selected_coninv.Size = New System.Drawing.Size(117, 13)
        Me.lbl_selected_coninv.TabIndex = 29
        Me.lbl_selected_coninv.Text = "0 of 0"
        'lbl_inventory_count_text
        Me.lbl_inventory_count_text.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lbl_inventory_count_text.AutoSize = True
        Me.lbl_inventory_count_text.Location = New System.Drawing.Point(8, 550)
        Me.lbl_inventory_count_text.Name = "lbl_inventory_count_text"
        Me.lbl_inventory_count_text.Size = New System.Drawing.Size(99, 13)
        Me.lbl_inventory_count_text.TabIndex = 30
        Me.lbl_inventory_count_text.Text = "Inventory Journals:"
        Me.lbl_inventory_count_text.Visible = False
        'lbl_inventory_count
        Me.lbl_inventory_count.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lbl_inventory_count.Location = New System.Drawing.Point(113, 550)
        Me.lbl_inventory_count.Name = "lbl_inventory_count"
        Me.lbl_inventory_count.Size = New System.Drawing.Size(60, 13)
        Me.lbl_inventory_count.TabIndex = 31
        Me.lbl_inventory_count.Text = "0"
        Me.lbl_inventory_count.Visible = False
        'btn_toggle_select
        Me.btn_toggle_select.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btn_toggle_select.Location = New System.Drawing.Point(8, 580)
        Me.btn_toggle_select.Name = "btn_toggle_select"
        Me.btn_toggle_select.Size = New System.Drawing.Size(110, 40)
        Me.btn_toggle_select.TabIndex = 10
        Me.btn_toggle_select.Text = "Tick All"
        Me.ToolTip1.SetToolTip(Me.btn_toggle_select, "Ticks or un-ticks every line shown in the list.")
        Me.btn_toggle_select.UseVisualStyleBackColor = True
        'btn_show_xml_data
        Me.btn_show_xml_data.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btn_show_xml_data.Location = New System.Drawing.Point(124, 580)
        Me.btn_show_xml_data.Name = "btn_show_xml_data"
        Me.btn_show_xml_data.Size = New System.Drawing.Size(110, 40)
        Me.btn_show_xml_data.TabIndex = 11
        Me.btn_show_xml_data.Text = "Show XML"
        Me.ToolTip1.SetToolTip(Me.btn_show_xml_data, "Shows the data talreVo sent for the current line.")
        Me.btn_show_xml_data.UseVisualStyleBackColor = True
        Me.btn_show_xml_data.Visible = False
        'CheckBox1
        Me.CheckBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Location = New System.Drawing.Point(250, 582)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(70, 17)
        Me.CheckBox1.TabIndex = 12
        Me.CheckBox1.Text = "Skip All"
        Me.CheckBox1.UseVisualStyleBackColor = True
        Me.CheckBox1.Visible = False
        'CheckBox11
        Me.CheckBox11.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CheckBox11.AutoSize = True
        Me.CheckBox11.Location = New System.Drawing.Point(250, 602)
        Me.CheckBox11.Name = "CheckBox11"
        Me.CheckBox11.Size = New System.Drawing.Size(70, 17)
        Me.CheckBox11.TabIndex = 13
        Me.CheckBox11.Text = "Select All"
        Me.CheckBox11.UseVisualStyleBackColor = True
        Me.CheckBox11.Visible = False
        'Button15
        Me.Button15.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button15.BackColor = System.Drawing.Color.LightGoldenrodYellow
        Me.Button15.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button15.Location = New System.Drawing.Point(611, 580)
        Me.Button15.Name = "Button15"
        Me.Button15.Size = New System.Drawing.Size(200, 60)
        Me.Button15.TabIndex = 14
        Me.Button15.Text = "Choose Selected Lines"
        Me.ToolTip1.SetToolTip(Me.Button15, "Takes the ticked lines back to the Main tab, ready to send to MYOB.")
        Me.Button15.UseVisualStyleBackColor = False
        'lbl_test_viewdata
        Me.lbl_test_viewdata.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl_test_viewdata.BackColor = System.Drawing.Color.Red
        Me.lbl_test_viewdata.Location = New System.Drawing.Point(-22, 146)
        Me.lbl_test_viewdata.Name = "lbl_test_viewdata"
        Me.lbl_test_viewdata.Size = New System.Drawing.Size(955, 81)
        Me.lbl_test_viewdata.TabIndex = 40
        Me.lbl_test_viewdata.Visible = False
        'tabHistory
        Me.tabHistory.BackColor = System.Drawing.Color.White
        Me.tabHistory.Controls.Add(Me.btn_todaysLogs)
        Me.tabHistory.Controls.Add(Me.btn_pastLogs)
        Me.tabHistory.Controls.Add(Me.Label22)
        Me.tabHistory.Controls.Add(Me.lbl_logDate)
        Me.tabHistory.Controls.Add(Me.btn_printPreview)
        Me.tabHistory.Controls.Add(Me.btn_printLogs)
        Me.tabHistory.Controls.Add(Me.Label18)
        Me.tabHistory.Controls.Add(Me.cb_history_filter)
        Me.tabHistory.Controls.Add(Me.Label26)
        Me.tabHistory.Controls.Add(Me.TextBox1)
        Me.tabHistory.Controls.Add(Me.btn_filter)
        Me.tabHistory.Controls.Add(Me.Button5)
        Me.tabHistory.Controls.Add(Me.Label48)
        Me.tabHistory.Controls.Add(Me.txt_history)
        Me.tabHistory.Controls.Add(Me.txt_filtered)
        Me.tabHistory.Controls.Add(Me.lbl_test_history)
        Me.tabHistory.Location = New System.Drawing.Point(4, 22)
        Me.tabHistory.Name = "tabHistory"
        Me.tabHistory.Padding = New System.Windows.Forms.Padding(3)
        Me.tabHistory.Size = New System.Drawing.Size(819, 659)
        Me.tabHistory.TabIndex = 3
        Me.tabHistory.Text = "History"
        'btn_todaysLogs
        Me.btn_todaysLogs.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btn_todaysLogs.Location = New System.Drawing.Point(8, 8)
        Me.btn_todaysLogs.Name = "btn_todaysLogs"
        Me.btn_todaysLogs.Size = New System.Drawing.Size(110, 30)
        Me.btn_todaysLogs.TabIndex = 0
        Me.btn_todaysLogs.Text = "Today's Log"
        Me.ToolTip1.SetToolTip(Me.btn_todaysLogs, "Opens today's log (Ctrl+T).")
        Me.btn_todaysLogs.UseVisualStyleBackColor = True
        'btn_pastLogs
        Me.btn_pastLogs.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btn_pastLogs.Location = New System.Drawing.Point(124, 8)
        Me.btn_pastLogs.Name = "btn_pastLogs"
        Me.btn_pastLogs.Size = New System.Drawing.Size(110, 30)
        Me.btn_pastLogs.TabIndex = 1
        Me.btn_pastLogs.Text = "Open Past Log..."
        Me.ToolTip1.SetToolTip(Me.btn_pastLogs, "Opens an older log file (Ctrl+O).")
        Me.btn_pastLogs.UseVisualStyleBackColor = True
        'Label22
        Me.Label22.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(250, 17)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(54, 13)
        Me.Label22.TabIndex = 2
        Me.Label22.Text = "Log Date:"
        'lbl_logDate
        Me.lbl_logDate.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lbl_logDate.Location = New System.Drawing.Point(310, 17)
        Me.lbl_logDate.Name = "lbl_logDate"
        Me.lbl_logDate.Size = New System.Drawing.Size(300, 13)
        Me.lbl_logDate.TabIndex = 3
        Me.lbl_logDate.UseMnemonic = False
        'btn_printPreview
        Me.btn_printPreview.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_printPreview.Location = New System.Drawing.Point(611, 8)
        Me.btn_printPreview.Name = "btn_printPreview"
        Me.btn_printPreview.Size = New System.Drawing.Size(95, 30)
        Me.btn_printPreview.TabIndex = 4
        Me.btn_printPreview.Text = "Print Preview"
        Me.ToolTip1.SetToolTip(Me.btn_printPreview, "Shows the log as it will print (Ctrl+Alt+P).")
        Me.btn_printPreview.UseVisualStyleBackColor = True
        'btn_printLogs
        Me.btn_printLogs.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_printLogs.Location = New System.Drawing.Point(712, 8)
        Me.btn_printLogs.Name = "btn_printLogs"
        Me.btn_printLogs.Size = New System.Drawing.Size(99, 30)
        Me.btn_printLogs.TabIndex = 5
        Me.btn_printLogs.Text = "Print"
        Me.ToolTip1.SetToolTip(Me.btn_printLogs, "Prints the log (Ctrl+P).")
        Me.btn_printLogs.UseVisualStyleBackColor = True
        'Label18
        Me.Label18.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(8, 53)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(37, 13)
        Me.Label18.TabIndex = 6
        Me.Label18.Text = "Show:"
        'cb_history_filter
        Me.cb_history_filter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_history_filter.FormattingEnabled = True
        Me.cb_history_filter.Items.AddRange(New Object() {"All Entries", "Transaction Success", "Transaction Failed", "Validation Warning", "Application Error", "Application Info"})
        Me.cb_history_filter.Location = New System.Drawing.Point(50, 49)
        Me.cb_history_filter.Name = "cb_history_filter"
        Me.cb_history_filter.Size = New System.Drawing.Size(200, 21)
        Me.cb_history_filter.TabIndex = 7
        'Label26
        Me.Label26.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(270, 53)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(56, 13)
        Me.Label26.TabIndex = 8
        Me.Label26.Text = "Find Text:"
        'TextBox1
        Me.TextBox1.Location = New System.Drawing.Point(330, 49)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(230, 20)
        Me.TextBox1.TabIndex = 9
        'btn_filter
        Me.btn_filter.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btn_filter.Location = New System.Drawing.Point(566, 48)
        Me.btn_filter.Name = "btn_filter"
        Me.btn_filter.Size = New System.Drawing.Size(80, 23)
        Me.btn_filter.TabIndex = 10
        Me.btn_filter.Text = "Filter"
        Me.ToolTip1.SetToolTip(Me.btn_filter, "Shows only the log lines that contain this text.")
        Me.btn_filter.UseVisualStyleBackColor = True
        'Button5
        Me.Button5.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Button5.Location = New System.Drawing.Point(652, 48)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(90, 23)
        Me.Button5.TabIndex = 11
        Me.Button5.Text = "Clear Filter"
        Me.ToolTip1.SetToolTip(Me.Button5, "Shows the whole log again.")
        Me.Button5.UseVisualStyleBackColor = True
        'Label48
        Me.Label48.AutoSize = True
        Me.Label48.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label48.Location = New System.Drawing.Point(8, 80)
        Me.Label48.Name = "Label48"
        Me.Label48.Size = New System.Drawing.Size(72, 13)
        Me.Label48.TabIndex = 12
        Me.Label48.Text = "Program Log"
        'txt_history
        Me.txt_history.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txt_history.BackColor = System.Drawing.Color.White
        Me.txt_history.Location = New System.Drawing.Point(8, 98)
        Me.txt_history.Multiline = True
        Me.txt_history.Name = "txt_history"
        Me.txt_history.ReadOnly = True
        Me.txt_history.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txt_history.Size = New System.Drawing.Size(803, 553)
        Me.txt_history.TabIndex = 13
        Me.txt_history.WordWrap = False
        'txt_filtered
        Me.txt_filtered.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txt_filtered.BackColor = System.Drawing.Color.White
        Me.txt_filtered.Location = New System.Drawing.Point(8, 98)
        Me.txt_filtered.Multiline = True
        Me.txt_filtered.Name = "txt_filtered"
        Me.txt_filtered.ReadOnly = True
        Me.txt_filtered.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txt_filtered.Size = New System.Drawing.Size(803, 553)
        Me.txt_filtered.TabIndex = 14
        Me.txt_filtered.Visible = False
        Me.txt_filtered.WordWrap = False
        'lbl_test_history
        Me.lbl_test_history.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl_test_history.BackColor = System.Drawing.Color.Red
        Me.lbl_test_history.Location = New System.Drawing.Point(-22, 146)
        Me.lbl_test_history.Name = "lbl_test_history"
        Me.lbl_test_history.Size = New System.Drawing.Size(955, 81)
        Me.lbl_test_history.TabIndex = 15
        Me.lbl_test_history.Visible = False
        'btn_update_talrevo
        Me.btn_update_talrevo = New System.Windows.Forms.Button()
        Me.btn_update_talrevo.Location = New System.Drawing.Point(210, 328)
        Me.btn_update_talrevo.Name = "btn_update_talrevo"
        Me.btn_update_talrevo.Size = New System.Drawing.Size(183, 23)
        Me.btn_update_talrevo.Text = "Update talreVo Cards from MYOB"
        Me.btn_update_talrevo.UseVisualStyleBackColor = True
        'tabSetup
        Me.tabSetup.BackColor = System.Drawing.Color.White
        Me.tabSetup.Controls.Add(Me.panel_import)
        Me.tabSetup.Controls.Add(Me.btn_update_talrevo)
        Me.tabSetup.Controls.Add(Me.tb_taxFree)
        Me.tabSetup.Controls.Add(Me.Label10)
        Me.tabSetup.Controls.Add(Me.lbl_selectedCompany)
        Me.tabSetup.Controls.Add(Me.Label9)
        Me.tabSetup.Controls.Add(Me.lbl_installation_path)
        Me.tabSetup.Controls.Add(Me.Label14)
        Me.tabSetup.Controls.Add(Me.cb_testmode)
        Me.tabSetup.Controls.Add(Me.cb_talrevo_version)
        Me.tabSetup.Controls.Add(Me.Label62)
        Me.tabSetup.Controls.Add(Me.cb_inventory)
        Me.tabSetup.Controls.Add(Me.Label61)
        Me.tabSetup.Controls.Add(Me.Label60)
        Me.tabSetup.Controls.Add(Me.cb_multiple_currencies)
        Me.tabSetup.Controls.Add(Me.cb_combine)
        Me.tabSetup.Controls.Add(Me.txt_talrevo_server)
        Me.tabSetup.Controls.Add(Me.Label78)
        Me.tabSetup.Controls.Add(Me.Button20)
        Me.tabSetup.Controls.Add(Me.txt_talrevo_username)
        Me.tabSetup.Controls.Add(Me.txt_talrevo_password)
        Me.tabSetup.Controls.Add(Me.Label118)
        Me.tabSetup.Controls.Add(Me.Label119)
        Me.tabSetup.Controls.Add(Me.txt_myob_username)
        Me.tabSetup.Controls.Add(Me.Label42)
        Me.tabSetup.Controls.Add(Me.txt_myob_password)
        Me.tabSetup.Controls.Add(Me.Label37)
        Me.tabSetup.Controls.Add(Me.Label32)
        Me.tabSetup.Controls.Add(Me.Label31)
        Me.tabSetup.Controls.Add(Me.Button12)
        Me.tabSetup.Controls.Add(Me.Button11)
        Me.tabSetup.Controls.Add(Me.cb_con_inv)
        Me.tabSetup.Controls.Add(Me.txt_location_of_program_file)
        Me.tabSetup.Controls.Add(Me.cb_contractors)
        Me.tabSetup.Controls.Add(Me.txt_location_of_data_file)
    End Sub

    Friend WithEvents btn_update_talrevo As System.Windows.Forms.Button
End Class
