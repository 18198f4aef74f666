Partial Class AccountingLinkMain
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart4()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AccountingLinkMain))
        Me.btn_test_connection.Location = New System.Drawing.Point(21, 395)
        Me.btn_test_connection.Name = "btn_test_connection"
        Me.btn_test_connection.Size = New System.Drawing.Size(120, 120)
        Me.btn_test_connection.TabIndex = 15
        Me.ToolTip1.SetToolTip(Me.btn_test_connection, "Tests the Accounting Links connection with talreVo and MYOB")
        Me.btn_test_connection.UseVisualStyleBackColor = False
        '
        'btn_setup_exit
        '
        Me.btn_setup_exit.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right),  _
            System.Windows.Forms.AnchorStyles)
        Me.btn_setup_exit.BackColor = System.Drawing.Color.White
        Me.btn_setup_exit.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(88, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.btn_setup_exit.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_setup_exit.Image = My.Resources.Resources._exit
        Me.btn_setup_exit.Location = New System.Drawing.Point(725, 14)
        Me.btn_setup_exit.Name = "btn_setup_exit"
        Me.btn_setup_exit.Size = New System.Drawing.Size(70, 70)
        Me.btn_setup_exit.TabIndex = 183
        Me.ToolTip1.SetToolTip(Me.btn_setup_exit, "Exit the talreVo Accounting Link for MYOB")
        Me.btn_setup_exit.UseVisualStyleBackColor = False
        '
        'Button3
        '
        Me.Button3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right),  _
            System.Windows.Forms.AnchorStyles)
        Me.Button3.BackColor = System.Drawing.Color.White
        Me.Button3.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(88, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Button3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button3.Image = My.Resources.Resources.help
        Me.Button3.Location = New System.Drawing.Point(649, 14)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(70, 70)
        Me.Button3.TabIndex = 184
        Me.ToolTip1.SetToolTip(Me.Button3, "Get help on this page from the online talreVo Wiki.")
        Me.Button3.UseVisualStyleBackColor = False
        '
        'btn_keyboardShortcuts
        '
        Me.btn_keyboardShortcuts.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right),  _
            System.Windows.Forms.AnchorStyles)
        Me.btn_keyboardShortcuts.Location = New System.Drawing.Point(649, 90)
        Me.btn_keyboardShortcuts.Name = "btn_keyboardShortcuts"
        Me.btn_keyboardShortcuts.Size = New System.Drawing.Size(146, 22)
        Me.btn_keyboardShortcuts.TabIndex = 191
        Me.btn_keyboardShortcuts.Text = "Key Board Shortcuts"
        Me.ToolTip1.SetToolTip(Me.btn_keyboardShortcuts, "Download the latest User Guide for the Accounting Link" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "from the Internet." & _
                "  This User Guide is in PDF format so you will" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "need to have a PDF reader installed to open it.")
        Me.btn_keyboardShortcuts.UseVisualStyleBackColor = True
        '
        'lbl_test_setup
        '
        Me.lbl_test_setup.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl_test_setup.BackColor = System.Drawing.Color.Red
        Me.lbl_test_setup.Location = New System.Drawing.Point(-22, 146)
        Me.lbl_test_setup.Name = "lbl_test_setup"
        Me.lbl_test_setup.Size = New System.Drawing.Size(955, 81)
        Me.lbl_test_setup.TabIndex = 192
        Me.lbl_test_setup.Visible = False
        '
        'cb_cat_tracking
        '
        Me.cb_cat_tracking.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cb_cat_tracking.BackColor = System.Drawing.Color.Transparent
        Me.cb_cat_tracking.Location = New System.Drawing.Point(621, 377)
        Me.cb_cat_tracking.Name = "cb_cat_tracking"
        Me.cb_cat_tracking.Size = New System.Drawing.Size(115, 32)
        Me.cb_cat_tracking.TabIndex = 193
        Me.cb_cat_tracking.Text = "talreVo to MYOB Category Tracking"
        Me.ToolTip1.SetToolTip(Me.cb_cat_tracking, "Inserts the Category used in talreVo as a Category in MYOB.  This option only work" & _
                "s with Category tracking in talreVo.")
        Me.cb_cat_tracking.UseVisualStyleBackColor = False
        '
        'cb_manualPayments
        '
        Me.cb_manualPayments.AutoSize = True
        Me.cb_manualPayments.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cb_manualPayments.Location = New System.Drawing.Point(435, 316)
        Me.cb_manualPayments.Name = "cb_manualPayments"
        Me.cb_manualPayments.Size = New System.Drawing.Size(161, 17)
        Me.cb_manualPayments.TabIndex = 194
        Me.cb_manualPayments.Text = "Manual Payment Import Files"
        Me.ToolTip1.SetToolTip(Me.cb_manualPayments, resources.GetString("cb_manualPayments.ToolTip"))
        Me.cb_manualPayments.UseVisualStyleBackColor = True
        '
        'tb_taxFreePurchase
        '
        Me.tb_taxFreePurchase.Location = New System.Drawing.Point(401, 276)
        Me.tb_taxFreePurchase.Name = "tb_taxFreePurchase"
        Me.tb_taxFreePurchase.Size = New System.Drawing.Size(43, 20)
        Me.tb_taxFreePurchase.TabIndex = 200
        Me.tb_taxFreePurchase.Text = "NCF"
        Me.ToolTip1.SetToolTip(Me.tb_taxFreePurchase, "Used on Contractor Invoices and Supplier Invoices when there is no tax and the ta" & _
                "x code has not being specified in talreVo.  ie there was no Tax Code selected.")
        '
        'Label40
        '
        Me.Label40.AutoSize = True
        Me.Label40.Location = New System.Drawing.Point(215, 280)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(183, 13)
        Me.Label40.TabIndex = 199
        Me.Label40.Text = "Default Purchase Tax Free Tax Code"
        Me.ToolTip1.SetToolTip(Me.Label40, "If you are using the default tax rate in talreVo" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(ie not using Tax Codes), then you must set th" & _
                "e tax code that matches the default tax rate.")
        '
        'tb_taxIncPurchase
        '
        Me.tb_taxIncPurchase.Location = New System.Drawing.Point(170, 277)
        Me.tb_taxIncPurchase.Name = "tb_taxIncPurchase"
        Me.tb_taxIncPurchase.Size = New System.Drawing.Size(35, 20)
        Me.tb_taxIncPurchase.TabIndex = 198
        Me.tb_taxIncPurchase.Text = "NCG"
        Me.ToolTip1.SetToolTip(Me.tb_taxIncPurchase, "Used on Contractor Invoices and Supplier Invoices when the default Tax Rate has b" & _
                "een used in talreVo.  ie there was no Tax Code selected.")
        '
        'Label41
        '
        Me.Label41.AutoSize = True
        Me.Label41.Location = New System.Drawing.Point(18, 280)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(138, 13)
        Me.Label41.TabIndex = 197
        Me.Label41.Text = "Default Purchase Tax Code"
        Me.ToolTip1.SetToolTip(Me.Label41, "If you are using the default tax rate in talreVo" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(ie not using Tax Codes), then you must set th" & _
                "e tax code that matches the default tax rate.")
        '
        'tabAdvanced
        '
        Me.tabAdvanced.BackColor = System.Drawing.Color.White
        Me.tabAdvanced.Controls.Add(Me.cb_roaming)
        Me.tabAdvanced.Controls.Add(Me.cb_forceODBCVersion)
        Me.tabAdvanced.Controls.Add(Me.Label47)
        Me.tabAdvanced.Controls.Add(Me.sb_forceODBCVersion)
        Me.tabAdvanced.Controls.Add(Me.cb_allow_2011)
        Me.tabAdvanced.Controls.Add(Me.Label39)
        Me.tabAdvanced.Controls.Add(Me.ProgressBar4)
        Me.tabAdvanced.Controls.Add(Me.Label38)
        Me.tabAdvanced.Controls.Add(Me.cb_getFromHeaders)
        Me.tabAdvanced.Controls.Add(Me.Label36)
        Me.tabAdvanced.Controls.Add(Me.Label35)
        Me.tabAdvanced.Controls.Add(Me.Label34)
        Me.tabAdvanced.Controls.Add(Me.nud_firstName)
        Me.tabAdvanced.Controls.Add(Me.nud_recordID)
        Me.tabAdvanced.Controls.Add(Me.nud_coLastName)
        Me.tabAdvanced.Controls.Add(Me.Label33)
        Me.tabAdvanced.Controls.Add(Me.Button6)
        Me.tabAdvanced.Controls.Add(Me.GroupBox1)
        Me.tabAdvanced.Controls.Add(Me.Label19)
        Me.tabAdvanced.Controls.Add(Me.txt_exportFileName)
        Me.tabAdvanced.Controls.Add(Me.Button4)
        Me.tabAdvanced.Controls.Add(Me.Label6)
        Me.tabAdvanced.Controls.Add(Me.txt_proxyport)
        Me.tabAdvanced.Controls.Add(Me.Label7)
        Me.tabAdvanced.Controls.Add(Me.Label4)
        Me.tabAdvanced.Controls.Add(Me.Label3)
        Me.tabAdvanced.Controls.Add(Me.Label2)
        Me.tabAdvanced.Controls.Add(Me.txt_proxyPass)
        Me.tabAdvanced.Controls.Add(Me.txt_proxyUN)
        Me.tabAdvanced.Controls.Add(Me.txt_proxy)
        Me.tabAdvanced.Controls.Add(Me.cb_proxy)
        Me.tabAdvanced.Controls.Add(Me.Label1)
        Me.tabAdvanced.Location = New System.Drawing.Point(4, 22)
        Me.tabAdvanced.Name = "tabAdvanced"
        Me.tabAdvanced.Padding = New System.Windows.Forms.Padding(3)
        Me.tabAdvanced.Size = New System.Drawing.Size(819, 659)
        Me.tabAdvanced.TabIndex = 4
        Me.tabAdvanced.Text = "Advanced Settings"
        Me.ToolTip1.SetToolTip(Me.tabAdvanced, "Advanced Settings")
        '
        'cb_roaming
        '
        Me.cb_roaming.AutoSize = True
        Me.cb_roaming.Location = New System.Drawing.Point(36, 306)
        Me.cb_roaming.Name = "cb_roaming"
        Me.cb_roaming.Size = New System.Drawing.Size(223, 17)
        Me.cb_roaming.TabIndex = 182
        Me.cb_roaming.Text = "Use Application Data for Roaming Profiles"
        Me.cb_roaming.UseVisualStyleBackColor = True
        '
        'cb_forceODBCVersion
        '
        Me.cb_forceODBCVersion.AutoSize = True
        Me.cb_forceODBCVersion.Location = New System.Drawing.Point(190, 363)
        Me.cb_forceODBCVersion.Name = "cb_forceODBCVersion"
        Me.cb_forceODBCVersion.Size = New System.Drawing.Size(15, 14)
        Me.cb_forceODBCVersion.TabIndex = 181
        Me.cb_forceODBCVersion.UseVisualStyleBackColor = True
        '
        'Label47
        '
        Me.Label47.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.Label47.ForeColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(88, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label47.Location = New System.Drawing.Point(18, 363)
        Me.Label47.Name = "Label47"
        Me.Label47.Size = New System.Drawing.Size(182, 25)
        Me.Label47.TabIndex = 180
        Me.Label47.Text = "Force ODBC Version"
        '
        'sb_forceODBCVersion
        '
        Me.sb_forceODBCVersion.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.sb_forceODBCVersion.FormattingEnabled = True
        Me.sb_forceODBCVersion.Location = New System.Drawing.Point(22, 391)
        Me.sb_forceODBCVersion.Name = "sb_forceODBCVersion"
        Me.sb_forceODBCVersion.Size = New System.Drawing.Size(227, 21)
        Me.sb_forceODBCVersion.TabIndex = 179
        '
        'cb_allow_2011
        '
        Me.cb_allow_2011.AutoSize = True
        Me.cb_allow_2011.Location = New System.Drawing.Point(49, 256)
        Me.cb_allow_2011.Name = "cb_allow_2011"
        Me.cb_allow_2011.Size = New System.Drawing.Size(112, 17)
        Me.cb_allow_2011.TabIndex = 178
        Me.cb_allow_2011.Text = "Allow MYOB 2011"
        Me.cb_allow_2011.UseVisualStyleBackColor = True
        '
        'Label39
        '
        Me.Label39.AutoSize = True
        Me.Label39.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label39.Location = New System.Drawing.Point(321, 371)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(464, 208)
        Me.Label39.TabIndex = 177
        Me.Label39.Text = resources.GetString("Label39.Text")
        Me.Label39.Visible = False
        '
        'ProgressBar4
        '
        Me.ProgressBar4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(88, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.ProgressBar4.Location = New System.Drawing.Point(437, 343)
        Me.ProgressBar4.Name = "ProgressBar4"
        Me.ProgressBar4.Size = New System.Drawing.Size(240, 20)
        Me.ProgressBar4.Style = System.Windows.Forms.ProgressBarStyle.Marquee
        Me.ProgressBar4.TabIndex = 176
        Me.ProgressBar4.Visible = False
        '
        'Label38
        '
        Me.Label38.AutoSize = True
        Me.Label38.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label38.ForeColor = System.Drawing.Color.SeaGreen
        Me.Label38.Location = New System.Drawing.Point(320, 343)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(244, 19)
        Me.Label38.TabIndex = 175
        Me.Label38.Text = "Import Files Have been created"
        Me.Label38.Visible = False
        '
        'cb_getFromHeaders
        '
        Me.cb_getFromHeaders.AutoSize = True
        Me.cb_getFromHeaders.Checked = True
        Me.cb_getFromHeaders.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cb_getFromHeaders.Location = New System.Drawing.Point(450, 239)
        Me.cb_getFromHeaders.Name = "cb_getFromHeaders"
        Me.cb_getFromHeaders.Size = New System.Drawing.Size(223, 17)
        Me.cb_getFromHeaders.TabIndex = 174
        Me.cb_getFromHeaders.Text = "Get Column Positions from Header Names"
        Me.cb_getFromHeaders.UseVisualStyleBackColor = True
        '
        'Label36
        '
        Me.Label36.AutoSize = True
        Me.Label36.Location = New System.Drawing.Point(498, 310)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(106, 13)
        Me.Label36.TabIndex = 173
        Me.Label36.Text = "Column of Record ID"
        '
        'Label35
        '
        Me.Label35.AutoSize = True
        Me.Label35.Location = New System.Drawing.Point(498, 285)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(107, 13)
        Me.Label35.TabIndex = 172
        Me.Label35.Text = "Column of First Name"
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.Location = New System.Drawing.Point(498, 260)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(132, 13)
        Me.Label34.TabIndex = 171
        Me.Label34.Text = "Column of Co / Last Name"
        '
        'nud_firstName
        '
        Me.nud_firstName.Enabled = False
        Me.nud_firstName.Location = New System.Drawing.Point(636, 282)
        Me.nud_firstName.Maximum = New Decimal(New Integer() {200, 0, 0, 0})
        Me.nud_firstName.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nud_firstName.Name = "nud_firstName"
        Me.nud_firstName.Size = New System.Drawing.Size(49, 20)
        Me.nud_firstName.TabIndex = 170
        Me.nud_firstName.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.nud_firstName.Value = New Decimal(New Integer() {2, 0, 0, 0})
        '
        'nud_recordID
        '
        Me.nud_recordID.Enabled = False
        Me.nud_recordID.Location = New System.Drawing.Point(636, 308)
        Me.nud_recordID.Maximum = New Decimal(New Integer() {200, 0, 0, 0})
        Me.nud_recordID.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nud_recordID.Name = "nud_recordID"
        Me.nud_recordID.Size = New System.Drawing.Size(49, 20)
        Me.nud_recordID.TabIndex = 169
        Me.nud_recordID.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.nud_recordID.Value = New Decimal(New Integer() {127, 0, 0, 0})
        '
        'nud_coLastName
        '
        Me.nud_coLastName.Enabled = False
        Me.nud_coLastName.Location = New System.Drawing.Point(636, 256)
        Me.nud_coLastName.Maximum = New Decimal(New Integer() {200, 0, 0, 0})
        Me.nud_coLastName.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nud_coLastName.Name = "nud_coLastName"
        Me.nud_coLastName.Size = New System.Drawing.Size(49, 20)
        Me.nud_coLastName.TabIndex = 168
        Me.nud_coLastName.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.nud_coLastName.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.Location = New System.Drawing.Point(447, 75)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(251, 26)
        Me.Label33.TabIndex = 167
        Me.Label33.Text = " - First line of Export from MYOB must be header line" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & " - Must be in Tab Deli" & _
            "mited Format"
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(610, 144)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(75, 89)
        Me.Button6.TabIndex = 166
        Me.Button6.Text = "Create"
        Me.Button6.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rb_exportEmployee)
        Me.GroupBox1.Controls.Add(Me.rb_exportSupplier)
        Me.GroupBox1.Controls.Add(Me.rb_exportClient)
        Me.GroupBox1.Location = New System.Drawing.Point(449, 141)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(155, 92)
        Me.GroupBox1.TabIndex = 165
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Export Type"
        '
        'rb_exportEmployee
        '
        Me.rb_exportEmployee.AutoSize = True
        Me.rb_exportEmployee.Location = New System.Drawing.Point(18, 67)
        Me.rb_exportEmployee.Name = "rb_exportEmployee"
        Me.rb_exportEmployee.Size = New System.Drawing.Size(76, 17)
        Me.rb_exportEmployee.TabIndex = 2
        Me.rb_exportEmployee.Text = "Employees"
        Me.rb_exportEmployee.UseVisualStyleBackColor = True
        '
        'rb_exportSupplier
        '
        Me.rb_exportSupplier.AutoSize = True
        Me.rb_exportSupplier.Location = New System.Drawing.Point(18, 44)
        Me.rb_exportSupplier.Name = "rb_exportSupplier"
        Me.rb_exportSupplier.Size = New System.Drawing.Size(68, 17)
        Me.rb_exportSupplier.TabIndex = 1
        Me.rb_exportSupplier.Text = "Suppliers"
        Me.rb_exportSupplier.UseVisualStyleBackColor = True
        '
        'rb_exportClient
        '
        Me.rb_exportClient.AutoSize = True
        Me.rb_exportClient.Checked = True
        Me.rb_exportClient.Location = New System.Drawing.Point(18, 20)
        Me.rb_exportClient.Name = "rb_exportClient"
        Me.rb_exportClient.Size = New System.Drawing.Size(56, 17)
        Me.rb_exportClient.TabIndex = 0
        Me.rb_exportClient.TabStop = True
        Me.rb_exportClient.Text = "Clients"
        Me.rb_exportClient.UseVisualStyleBackColor = True
        '
        'Label19
        '
        Me.Label19.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.ForeColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(88, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label19.Location = New System.Drawing.Point(446, 25)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(322, 43)
        Me.Label19.TabIndex = 164
        Me.Label19.Text = "Create MatchIDs Import File From MYOB Export"
        '
        'txt_exportFileName
        '
        Me.txt_exportFileName.Location = New System.Drawing.Point(449, 112)
        Me.txt_exportFileName.Name = "txt_exportFileName"
        Me.txt_exportFileName.Size = New System.Drawing.Size(194, 20)
        Me.txt_exportFileName.TabIndex = 163
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(648, 111)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(37, 23)
        Me.Button4.TabIndex = 162
        Me.Button4.Text = "..."
        Me.Button4.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(46, 104)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(55, 13)
        Me.Label6.TabIndex = 161
        Me.Label6.Text = "Proxy Port"
        Me.Label6.Visible = False
        '
        'txt_proxyport
        '
        Me.txt_proxyport.Location = New System.Drawing.Point(125, 101)
        Me.txt_proxyport.Name = "txt_proxyport"
        Me.txt_proxyport.Size = New System.Drawing.Size(219, 20)
        Me.txt_proxyport.TabIndex = 2
        Me.txt_proxyport.Visible = False
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.Color.Red
        Me.Label7.Location = New System.Drawing.Point(9, 615)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(330, 16)
        Me.Label7.TabIndex = 159
        Me.Label7.Text = "These settings are saved as you change them."
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(46, 154)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(53, 13)
        Me.Label4.TabIndex = 147
        Me.Label4.Text = "Password"
        Me.Label4.Visible = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(46, 129)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(55, 13)
        Me.Label3.TabIndex = 146
        Me.Label3.Text = "Username"
        Me.Label3.Visible = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(46, 80)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(67, 13)
        Me.Label2.TabIndex = 145
        Me.Label2.Text = "Proxy Server"
        Me.Label2.Visible = False
        '
        'txt_proxyPass
        '
        Me.txt_proxyPass.Location = New System.Drawing.Point(125, 151)
        Me.txt_proxyPass.Name = "txt_proxyPass"
        Me.txt_proxyPass.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txt_proxyPass.Size = New System.Drawing.Size(219, 20)
        Me.txt_proxyPass.TabIndex = 4
        Me.txt_proxyPass.Visible = False
        '
        'txt_proxyUN
        '
        Me.txt_proxyUN.Location = New System.Drawing.Point(125, 126)
        Me.txt_proxyUN.Name = "txt_proxyUN"
        Me.txt_proxyUN.Size = New System.Drawing.Size(219, 20)
        Me.txt_proxyUN.TabIndex = 3
        Me.txt_proxyUN.Visible = False
        '
        'txt_proxy
        '
        Me.txt_proxy.Location = New System.Drawing.Point(125, 77)
        Me.txt_proxy.Name = "txt_proxy"
        Me.txt_proxy.Size = New System.Drawing.Size(219, 20)
        Me.txt_proxy.TabIndex = 1
        Me.txt_proxy.Visible = False
        '
        'cb_proxy
        '
        Me.cb_proxy.AutoSize = True
        Me.cb_proxy.Location = New System.Drawing.Point(67, 54)
        Me.cb_proxy.Name = "cb_proxy"
        Me.cb_proxy.Size = New System.Drawing.Size(277, 17)
        Me.cb_proxy.TabIndex = 141
        Me.cb_proxy.Text = "I connect to the Internet via a through a Proxy Server"
        Me.cb_proxy.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(88, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(18, 25)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(182, 25)
        Me.Label1.TabIndex = 140
        Me.Label1.Text = "Connection Settings"
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.DefaultExt = "log"
        Me.OpenFileDialog1.Filter = "Log files|*.txt"
        Me.OpenFileDialog1.InitialDirectory = "c:\"
        Me.OpenFileDialog1.Title = "Choose Log File"
        '
        'PrintDialog1
        '
        Me.PrintDialog1.Document = Me.PrintDocument1
        Me.PrintDialog1.UseEXDialog = True
        '
        'PrintDocument1
        '
        Me.PrintDocument1.DocumentName = "simpPROLogs.txt"
        '
        'PrintPreviewDialog1
        '
        Me.PrintPreviewDialog1.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.PrintPreviewDialog1.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.PrintPreviewDialog1.ClientSize = New System.Drawing.Size(400, 300)
        Me.PrintPreviewDialog1.Document = Me.PrintDocument1
        Me.PrintPreviewDialog1.Enabled = True
        Me.PrintPreviewDialog1.Icon = CType(resources.GetObject("PrintPreviewDialog1.Icon"), System.Drawing.Icon)
        Me.PrintPreviewDialog1.Name = "PrintPreviewDialog1"
        Me.PrintPreviewDialog1.Visible = False
        '
        'OpenFileDialog2
        '
        Me.OpenFileDialog2.DefaultExt = "exe"
        Me.OpenFileDialog2.Filter = "MYOB Company Files (*.myo)|*.myo"
        Me.OpenFileDialog2.InitialDirectory = "c:\"
        '
        'OpenFileDialog3
        '
        Me.OpenFileDialog3.Filter = "MYOB Excutable (*.exe)|*.exe"
        Me.OpenFileDialog3.InitialDirectory = "c:\program files\"
        '
        'ToolTip1
        '
        Me.ToolTip1.AutoPopDelay = 15000
        Me.ToolTip1.BackColor = System.Drawing.Color.LightSteelBlue
        Me.ToolTip1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(88, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.ToolTip1.InitialDelay = 500
        Me.ToolTip1.IsBalloon = True
        Me.ToolTip1.ReshowDelay = 100
        '
        'OpenFileDialog4
        '
        Me.OpenFileDialog4.FileName = "OpenFileDialog4"
        '
        'OpenFileDialog6
        '
        Me.OpenFileDialog6.DefaultExt = "log"
        Me.OpenFileDialog6.Filter = "Log Files (*.log)|*.Log|Text Files (*.txt)|*.txt"
        Me.OpenFileDialog6.InitialDirectory = "C:\"
        '
        'DataGridViewCheckBoxColumn1
        '
        Me.DataGridViewCheckBoxColumn1.FalseValue = "0"
        Me.DataGridViewCheckBoxColumn1.HeaderText = "Select"
        Me.DataGridViewCheckBoxColumn1.Name = "DataGridViewCheckBoxColumn1"
        Me.DataGridViewCheckBoxColumn1.TrueValue = "1"
        Me.DataGridViewCheckBoxColumn1.Width = 50
        '
        'DataGridViewCheckBoxColumn2
        '
        Me.DataGridViewCheckBoxColumn2.FalseValue = "0"
        Me.DataGridViewCheckBoxColumn2.HeaderText = "Skip Export"
        Me.DataGridViewCheckBoxColumn2.Name = "DataGridViewCheckBoxColumn2"
        Me.DataGridViewCheckBoxColumn2.ToolTipText = "Will flag the data in talreVo so that it will not show next time you load new data" & _
            " form talreVo."
        Me.DataGridViewCheckBoxColumn2.TrueValue = "1"
        Me.DataGridViewCheckBoxColumn2.Width = 90
        '
        'AccountingLinkMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(824, 684)
        Me.ControlBox = False
        Me.Controls.Add(Me.DataTab)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MinimumSize = New System.Drawing.Size(840, 700)
        Me.Name = "AccountingLinkMain"
        Me.Text = "talreVo Accounting Link v4.0"
        Me.DataTab.ResumeLayout(False)
        Me.tabMain.ResumeLayout(False)
        Me.tabMain.PerformLayout()
        Me.panel_gjfix.ResumeLayout(False)
        Me.panel_gjfix.PerformLayout()
        Me.panel_please_wait.ResumeLayout(False)
        Me.panel_please_wait.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabViewData.ResumeLayout(False)
        Me.tabViewData.PerformLayout()
        CType(Me.dgv_view_data, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.tabHistory.ResumeLayout(False)
        Me.tabHistory.PerformLayout()
        Me.tabSetup.ResumeLayout(False)
        Me.tabSetup.PerformLayout()
        Me.panel_import.ResumeLayout(False)
        Me.panel_import.PerformLayout()
        Me.tabAdvanced.ResumeLayout(False)
        Me.tabAdvanced.PerformLayout()
        CType(Me.nud_firstName, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nud_recordID, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nud_coLastName, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
