Partial Class AccountingLinkMain
    Inherits Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <DebuggerStepThrough()> _
    Private Sub InitializeComponentPart3()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AccountingLinkMain))
        Me.tabSetup.Controls.Add(Me.Label28)
        Me.tabSetup.Controls.Add(Me.cb_jobs)
        Me.tabSetup.Controls.Add(Me.Label27)
        Me.tabSetup.Controls.Add(Me.cb_sup_inv)
        Me.tabSetup.Controls.Add(Me.cb_payments)
        Me.tabSetup.Controls.Add(Me.cb_invoices)
        Me.tabSetup.Controls.Add(Me.cb_employees)
        Me.tabSetup.Controls.Add(Me.cb_suppliers)
        Me.tabSetup.Controls.Add(Me.cb_clients)
        Me.tabSetup.Controls.Add(Me.log_load)
        Me.tabSetup.Controls.Add(Me.cb_debug)
        Me.tabSetup.Controls.Add(Me.cb_individual)
        Me.tabSetup.Controls.Add(Me.cb_skipblanks)
        Me.tabSetup.Controls.Add(Me.cb_flagondup)
        Me.tabSetup.Controls.Add(Me.btn_viewDataOptions)
        Me.tabSetup.Controls.Add(Me.cb_64bit_country)
        Me.tabSetup.Controls.Add(Me.lbl_Country)
        Me.tabSetup.Controls.Add(Me.cb_enable_verbose)
        Me.tabSetup.Controls.Add(Me.tb_financeChargeCategory)
        Me.tabSetup.Controls.Add(Me.lbl_financeChargeCategory)
        Me.tabSetup.Controls.Add(Me.Label63)
        Me.tabSetup.Controls.Add(Me.cb_tracking)
        Me.tabSetup.Controls.Add(Me.cb_skipRecordsCheck)
        Me.tabSetup.Controls.Add(Me.tb_taxInc)
        Me.tabSetup.Controls.Add(Me.Label21)
        Me.tabSetup.Controls.Add(Me.txt_test)
        Me.tabSetup.Controls.Add(Me.addBuilds)
        Me.tabSetup.Controls.Add(Me.btn_edit_def_myob_settings)
        Me.tabSetup.Controls.Add(Me.btn_load_def_myob_settings)
        Me.tabSetup.Controls.Add(Me.cb_load_dependents)
        Me.tabSetup.Controls.Add(Me.cb_invoice_salesperson)
        Me.tabSetup.Controls.Add(Me.dp_jobs)
        Me.tabSetup.Controls.Add(Me.btn_compare_report)
        Me.tabSetup.Controls.Add(Me.cb_skipAlreadyMatched)
        Me.tabSetup.Controls.Add(Me.cb_dosimPROMatch)
        Me.tabSetup.Controls.Add(Me.btn_matchIDs_wizard)
        Me.tabSetup.Controls.Add(Me.btn_initial_import)
        Me.tabSetup.Controls.Add(Me.btn_save_settings)
        Me.tabSetup.Controls.Add(Me.btn_test_connection)
        Me.tabSetup.Controls.Add(Me.btn_setup_exit)
        Me.tabSetup.Controls.Add(Me.Button3)
        Me.tabSetup.Controls.Add(Me.btn_keyboardShortcuts)
        Me.tabSetup.Controls.Add(Me.lbl_test_setup)
        Me.tabSetup.Controls.Add(Me.cb_cat_tracking)
        Me.tabSetup.Controls.Add(Me.cb_manualPayments)
        Me.tabSetup.Controls.Add(Me.tb_taxFreePurchase)
        Me.tabSetup.Controls.Add(Me.Label40)
        Me.tabSetup.Controls.Add(Me.tb_taxIncPurchase)
        Me.tabSetup.Controls.Add(Me.Label41)
        Me.tabSetup.Location = New System.Drawing.Point(4, 22)
        Me.tabSetup.Name = "tabSetup"
        Me.tabSetup.Padding = New System.Windows.Forms.Padding(3)
        Me.tabSetup.Size = New System.Drawing.Size(819, 659)
        Me.tabSetup.TabIndex = 2
        Me.tabSetup.Text = "Setup"
        '
        'panel_import
        '
        Me.panel_import.Controls.Add(Me.lbl_totalTime)
        Me.panel_import.Controls.Add(Me.lbl_estimatedTime)
        Me.panel_import.Controls.Add(Me.button7)
        Me.panel_import.Controls.Add(Me.lbl_initial_import_lockdown)
        Me.panel_import.Controls.Add(Me.lbl_import_status)
        Me.panel_import.Controls.Add(Me.initial_import_progress)
        Me.panel_import.Controls.Add(Me.ProgressBar2)
        Me.panel_import.Controls.Add(Me.lbl_initial_import_wait)
        Me.panel_import.Location = New System.Drawing.Point(-3, 6)
        Me.panel_import.Name = "panel_import"
        Me.panel_import.Size = New System.Drawing.Size(827, 639)
        Me.panel_import.TabIndex = 150
        Me.panel_import.Visible = False
        '
        'lbl_totalTime
        '
        Me.lbl_totalTime.AutoSize = True
        Me.lbl_totalTime.Location = New System.Drawing.Point(23, 391)
        Me.lbl_totalTime.Name = "lbl_totalTime"
        Me.lbl_totalTime.Size = New System.Drawing.Size(0, 13)
        Me.lbl_totalTime.TabIndex = 7
        '
        'lbl_estimatedTime
        '
        Me.lbl_estimatedTime.AutoSize = True
        Me.lbl_estimatedTime.Location = New System.Drawing.Point(23, 367)
        Me.lbl_estimatedTime.Name = "lbl_estimatedTime"
        Me.lbl_estimatedTime.Size = New System.Drawing.Size(0, 13)
        Me.lbl_estimatedTime.TabIndex = 6
        '
        'button7
        '
        Me.button7.Location = New System.Drawing.Point(66, 419)
        Me.button7.Name = "button7"
        Me.button7.Size = New System.Drawing.Size(226, 65)
        Me.button7.TabIndex = 5
        Me.button7.Text = "I have Imported the Card IDs into MYOB and am ready to continue using the MYOB Ac" & _
    "counting Link"
        Me.button7.UseVisualStyleBackColor = True
        Me.button7.Visible = False
        '
        'lbl_initial_import_lockdown
        '
        Me.lbl_initial_import_lockdown.Font = New System.Drawing.Font("Microsoft Sans Serif", 21.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_initial_import_lockdown.ForeColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(88, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lbl_initial_import_lockdown.Location = New System.Drawing.Point(20, 198)
        Me.lbl_initial_import_lockdown.Name = "lbl_initial_import_lockdown"
        Me.lbl_initial_import_lockdown.Size = New System.Drawing.Size(328, 199)
        Me.lbl_initial_import_lockdown.TabIndex = 4
        Me.lbl_initial_import_lockdown.Text = "Initial Import Complete" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Now Import the files created on your desk" & _
    "top to update the Card IDs in MYOB"
        Me.lbl_initial_import_lockdown.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lbl_initial_import_lockdown.Visible = False
        '
        'lbl_import_status
        '
        Me.lbl_import_status.Location = New System.Drawing.Point(23, 410)
        Me.lbl_import_status.Name = "lbl_import_status"
        Me.lbl_import_status.Size = New System.Drawing.Size(324, 96)
        Me.lbl_import_status.TabIndex = 3
        Me.lbl_import_status.Text = "          "
        Me.lbl_import_status.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'initial_import_progress
        '
        Me.initial_import_progress.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.initial_import_progress.Location = New System.Drawing.Point(398, 9)
        Me.initial_import_progress.Multiline = True
        Me.initial_import_progress.Name = "initial_import_progress"
        Me.initial_import_progress.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.initial_import_progress.Size = New System.Drawing.Size(407, 619)
        Me.initial_import_progress.TabIndex = 2
        '
        'ProgressBar2
        '
        Me.ProgressBar2.Location = New System.Drawing.Point(26, 332)
        Me.ProgressBar2.Name = "ProgressBar2"
        Me.ProgressBar2.Size = New System.Drawing.Size(321, 23)
        Me.ProgressBar2.Style = System.Windows.Forms.ProgressBarStyle.Marquee
        Me.ProgressBar2.TabIndex = 1
        '
        'lbl_initial_import_wait
        '
        Me.lbl_initial_import_wait.AutoSize = True
        Me.lbl_initial_import_wait.Font = New System.Drawing.Font("Microsoft Sans Serif", 21.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_initial_import_wait.ForeColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(88, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lbl_initial_import_wait.Location = New System.Drawing.Point(28, 249)
        Me.lbl_initial_import_wait.Name = "lbl_initial_import_wait"
        Me.lbl_initial_import_wait.Size = New System.Drawing.Size(328, 66)
        Me.lbl_initial_import_wait.TabIndex = 0
        Me.lbl_initial_import_wait.Text = "Initial Import in progress" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Please wait"
        Me.lbl_initial_import_wait.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'tb_taxFree
        '
        Me.tb_taxFree.Location = New System.Drawing.Point(401, 254)
        Me.tb_taxFree.Name = "tb_taxFree"
        Me.tb_taxFree.Size = New System.Drawing.Size(43, 20)
        Me.tb_taxFree.TabIndex = 196
        Me.tb_taxFree.Text = "FRE"
        Me.ToolTip1.SetToolTip(Me.tb_taxFree, "Used on Client when there is no tax and the tax code has not being specified in s" & _
        "imPRO.  ie there was no Tax Code selected.")
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(215, 258)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(164, 13)
        Me.Label10.TabIndex = 195
        Me.Label10.Text = "Default Sales Tax Free Tax Code"
        Me.ToolTip1.SetToolTip(Me.Label10, "If you are using the default tax rate in talreVo" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(ie not using Tax Codes), then you mus" & _
        "t set the tax code that matches the default tax rate.")
        '
        'lbl_selectedCompany
        '
        Me.lbl_selectedCompany.AutoSize = True
        Me.lbl_selectedCompany.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_selectedCompany.ForeColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(88, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lbl_selectedCompany.Location = New System.Drawing.Point(18, 17)
        Me.lbl_selectedCompany.Name = "lbl_selectedCompany"
        Me.lbl_selectedCompany.Size = New System.Drawing.Size(0, 14)
        Me.lbl_selectedCompany.TabIndex = 172
        '
        'Label9
        '
        Me.Label9.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(88, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label9.Location = New System.Drawing.Point(18, 145)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(166, 20)
        Me.Label9.TabIndex = 139
        Me.Label9.Text = "talreVo Settings"
        '
        'lbl_installation_path
        '
        Me.lbl_installation_path.ForeColor = System.Drawing.Color.Red
        Me.lbl_installation_path.Location = New System.Drawing.Point(12, 518)
        Me.lbl_installation_path.Name = "lbl_installation_path"
        Me.lbl_installation_path.Size = New System.Drawing.Size(551, 23)
        Me.lbl_installation_path.TabIndex = 135
        Me.lbl_installation_path.Text = "Label15"
        Me.lbl_installation_path.UseMnemonic = False
        Me.lbl_installation_path.Visible = False
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.ForeColor = System.Drawing.Color.Red
        Me.Label14.Location = New System.Drawing.Point(12, 502)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(107, 13)
        Me.Label14.TabIndex = 134
        Me.Label14.Text = "Installation Path: "
        Me.Label14.Visible = False
        '
        'cb_testmode
        '
        Me.cb_testmode.AutoSize = True
        Me.cb_testmode.BackColor = System.Drawing.Color.Transparent
        Me.cb_testmode.Enabled = False
        Me.cb_testmode.Location = New System.Drawing.Point(461, 460)
        Me.cb_testmode.Name = "cb_testmode"
        Me.cb_testmode.Size = New System.Drawing.Size(91, 17)
        Me.cb_testmode.TabIndex = 133
        Me.cb_testmode.Text = "Testing Mode"
        Me.cb_testmode.UseVisualStyleBackColor = False
        Me.cb_testmode.Visible = False
        '
        'cb_talrevo_version
        '
        Me.cb_talrevo_version.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cb_talrevo_version.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_talrevo_version.Enabled = False
        Me.cb_talrevo_version.FormattingEnabled = True
        Me.cb_talrevo_version.Items.AddRange(New Object() {"talreVo Enterprise", "talreVo Streamline Australia", "talreVo Streamline UK", "talreVo Streamlink New Zealand"})
        Me.cb_talrevo_version.Location = New System.Drawing.Point(213, 222)
        Me.cb_talrevo_version.Name = "cb_talrevo_version"
        Me.cb_talrevo_version.Size = New System.Drawing.Size(387, 21)
        Me.cb_talrevo_version.TabIndex = 14
        '
        'Label62
        '
        Me.Label62.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label62.BackColor = System.Drawing.Color.DimGray
        Me.Label62.Location = New System.Drawing.Point(625, 438)
        Me.Label62.Name = "Label62"
        Me.Label62.Size = New System.Drawing.Size(100, 1)
        Me.Label62.TabIndex = 126
        '
        'cb_inventory
        '
        Me.cb_inventory.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cb_inventory.AutoSize = True
        Me.cb_inventory.BackColor = System.Drawing.Color.Transparent
        Me.cb_inventory.Location = New System.Drawing.Point(621, 415)
        Me.cb_inventory.Name = "cb_inventory"
        Me.cb_inventory.Size = New System.Drawing.Size(115, 17)
        Me.cb_inventory.TabIndex = 27
        Me.cb_inventory.Text = "Inventory Tracking"
        Me.cb_inventory.UseVisualStyleBackColor = False
        '
        'Label61
        '
        Me.Label61.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label61.BackColor = System.Drawing.Color.Transparent
        Me.Label61.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label61.Location = New System.Drawing.Point(621, 470)
        Me.Label61.Name = "Label61"
        Me.Label61.Size = New System.Drawing.Size(118, 29)
        Me.Label61.TabIndex = 124
        Me.Label61.Text = "Only available in MYOB multi-user version"
        '
        'Label60
        '
        Me.Label60.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label60.BackColor = System.Drawing.Color.DimGray
        Me.Label60.Location = New System.Drawing.Point(622, 338)
        Me.Label60.Name = "Label60"
        Me.Label60.Size = New System.Drawing.Size(100, 1)
        Me.Label60.TabIndex = 123
        '
        'cb_multiple_currencies
        '
        Me.cb_multiple_currencies.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cb_multiple_currencies.AutoSize = True
        Me.cb_multiple_currencies.BackColor = System.Drawing.Color.Transparent
        Me.cb_multiple_currencies.Location = New System.Drawing.Point(624, 450)
        Me.cb_multiple_currencies.Name = "cb_multiple_currencies"
        Me.cb_multiple_currencies.Size = New System.Drawing.Size(115, 17)
        Me.cb_multiple_currencies.TabIndex = 28
        Me.cb_multiple_currencies.Text = "Multiple Currencies"
        Me.cb_multiple_currencies.UseVisualStyleBackColor = False
        '
        'cb_combine
        '
        Me.cb_combine.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cb_combine.AutoSize = True
        Me.cb_combine.BackColor = System.Drawing.Color.Transparent
        Me.cb_combine.Checked = True
        Me.cb_combine.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cb_combine.Location = New System.Drawing.Point(461, 440)
        Me.cb_combine.Name = "cb_combine"
        Me.cb_combine.Size = New System.Drawing.Size(116, 17)
        Me.cb_combine.TabIndex = 26
        Me.cb_combine.Text = "Combine Payments"
        Me.cb_combine.UseVisualStyleBackColor = False
        Me.cb_combine.Visible = False
        '
        'txt_talrevo_server
        '
        Me.txt_talrevo_server.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txt_talrevo_server.Enabled = False
        Me.txt_talrevo_server.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_talrevo_server.Location = New System.Drawing.Point(213, 166)
        Me.txt_talrevo_server.Name = "txt_talrevo_server"
        Me.txt_talrevo_server.Size = New System.Drawing.Size(387, 22)
        Me.txt_talrevo_server.TabIndex = 11
        '
        'Label78
        '
        Me.Label78.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label78.Location = New System.Drawing.Point(10, 165)
        Me.Label78.Name = "Label78"
        Me.Label78.Size = New System.Drawing.Size(197, 23)
        Me.Label78.TabIndex = 118
        Me.Label78.Text = "talreVo Server:"
        Me.Label78.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Button20
        '
        Me.Button20.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Button20.ForeColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(88, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Button20.Location = New System.Drawing.Point(21, 353)
        Me.Button20.Name = "Button20"
        Me.Button20.Size = New System.Drawing.Size(183, 23)
        Me.Button20.TabIndex = 7
        Me.Button20.Text = "Show Company Linking"
        Me.Button20.UseVisualStyleBackColor = False
        Me.Button20.Visible = False
        '
        'txt_talrevo_username
        '
        Me.txt_talrevo_username.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txt_talrevo_username.Enabled = False
        Me.txt_talrevo_username.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_talrevo_username.Location = New System.Drawing.Point(213, 194)
        Me.txt_talrevo_username.Name = "txt_talrevo_username"
        Me.txt_talrevo_username.Size = New System.Drawing.Size(160, 22)
        Me.txt_talrevo_username.TabIndex = 12
        '
        'txt_talrevo_password
        '
        Me.txt_talrevo_password.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txt_talrevo_password.Enabled = False
        Me.txt_talrevo_password.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_talrevo_password.Location = New System.Drawing.Point(462, 193)
        Me.txt_talrevo_password.MaxLength = 31
        Me.txt_talrevo_password.Name = "txt_talrevo_password"
        Me.txt_talrevo_password.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txt_talrevo_password.Size = New System.Drawing.Size(138, 22)
        Me.txt_talrevo_password.TabIndex = 13
        '
        'Label118
        '
        Me.Label118.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label118.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label118.Location = New System.Drawing.Point(379, 193)
        Me.Label118.Name = "Label118"
        Me.Label118.Size = New System.Drawing.Size(77, 23)
        Me.Label118.TabIndex = 113
        Me.Label118.Text = "Password:"
        Me.Label118.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label119
        '
        Me.Label119.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label119.Location = New System.Drawing.Point(41, 193)
        Me.Label119.Name = "Label119"
        Me.Label119.Size = New System.Drawing.Size(165, 23)
        Me.Label119.TabIndex = 111
        Me.Label119.Text = "Username:"
        Me.Label119.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txt_myob_username
        '
        Me.txt_myob_username.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txt_myob_username.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_myob_username.Location = New System.Drawing.Point(213, 123)
        Me.txt_myob_username.Name = "txt_myob_username"
        Me.txt_myob_username.Size = New System.Drawing.Size(160, 22)
        Me.txt_myob_username.TabIndex = 5
        '
        'Label42
        '
        Me.Label42.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label42.ForeColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(88, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label42.Location = New System.Drawing.Point(18, 40)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(168, 18)
        Me.Label42.TabIndex = 71
        Me.Label42.Text = "MYOB Settings"
        '
        'txt_myob_password
        '
        Me.txt_myob_password.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txt_myob_password.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_myob_password.Location = New System.Drawing.Point(462, 123)
        Me.txt_myob_password.MaxLength = 31
        Me.txt_myob_password.Name = "txt_myob_password"
        Me.txt_myob_password.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txt_myob_password.Size = New System.Drawing.Size(138, 22)
        Me.txt_myob_password.TabIndex = 6
        '
        'Label37
        '
        Me.Label37.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label37.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label37.ForeColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(88, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label37.Location = New System.Drawing.Point(617, 124)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(94, 16)
        Me.Label37.TabIndex = 66
        Me.Label37.Text = "To Export"
        '
        'Label32
        '
        Me.Label32.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label32.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label32.Location = New System.Drawing.Point(375, 122)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(81, 23)
        Me.Label32.TabIndex = 17
        Me.Label32.Text = "Password:"
        Me.Label32.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label31
        '
        Me.Label31.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label31.Location = New System.Drawing.Point(126, 122)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(81, 23)
        Me.Label31.TabIndex = 15
        Me.Label31.Text = "Username:"
        Me.Label31.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Button12
        '
        Me.Button12.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button12.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button12.Location = New System.Drawing.Point(603, 94)
        Me.Button12.Name = "Button12"
        Me.Button12.Size = New System.Drawing.Size(30, 23)
        Me.Button12.TabIndex = 4
        Me.Button12.Text = "..."
        Me.Button12.UseVisualStyleBackColor = True
        '
        'Button11
        '
        Me.Button11.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button11.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button11.Location = New System.Drawing.Point(603, 66)
        Me.Button11.Name = "Button11"
        Me.Button11.Size = New System.Drawing.Size(30, 23)
        Me.Button11.TabIndex = 2
        Me.Button11.Text = "..."
        Me.Button11.UseVisualStyleBackColor = True
        '
        'cb_con_inv
        '
        Me.cb_con_inv.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cb_con_inv.AutoSize = True
        Me.cb_con_inv.BackColor = System.Drawing.Color.Transparent
        Me.cb_con_inv.Location = New System.Drawing.Point(621, 317)
        Me.cb_con_inv.Name = "cb_con_inv"
        Me.cb_con_inv.Size = New System.Drawing.Size(118, 17)
        Me.cb_con_inv.TabIndex = 23
        Me.cb_con_inv.Text = "Contractor Invoices"
        Me.cb_con_inv.UseVisualStyleBackColor = False
        '
        'txt_location_of_program_file
        '
        Me.txt_location_of_program_file.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txt_location_of_program_file.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_location_of_program_file.Location = New System.Drawing.Point(213, 95)
        Me.txt_location_of_program_file.Name = "txt_location_of_program_file"
        Me.txt_location_of_program_file.Size = New System.Drawing.Size(387, 22)
        Me.txt_location_of_program_file.TabIndex = 3
        '
        'cb_contractors
        '
        Me.cb_contractors.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cb_contractors.AutoSize = True
        Me.cb_contractors.BackColor = System.Drawing.Color.Transparent
        Me.cb_contractors.Location = New System.Drawing.Point(621, 212)
        Me.cb_contractors.Name = "cb_contractors"
        Me.cb_contractors.Size = New System.Drawing.Size(80, 17)
        Me.cb_contractors.TabIndex = 25
        Me.cb_contractors.Text = "Contractors"
        Me.cb_contractors.UseVisualStyleBackColor = False
        '
        'txt_location_of_data_file
        '
        Me.txt_location_of_data_file.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txt_location_of_data_file.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_location_of_data_file.Location = New System.Drawing.Point(213, 67)
        Me.txt_location_of_data_file.Name = "txt_location_of_data_file"
        Me.txt_location_of_data_file.Size = New System.Drawing.Size(387, 22)
        Me.txt_location_of_data_file.TabIndex = 1
        '
        'Label28
        '
        Me.Label28.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label28.Location = New System.Drawing.Point(-21, 94)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(228, 23)
        Me.Label28.TabIndex = 10
        Me.Label28.Text = "Location of MYOB program file:"
        Me.Label28.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cb_jobs
        '
        Me.cb_jobs.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cb_jobs.AutoSize = True
        Me.cb_jobs.BackColor = System.Drawing.Color.Transparent
        Me.cb_jobs.Location = New System.Drawing.Point(621, 233)
        Me.cb_jobs.Name = "cb_jobs"
        Me.cb_jobs.Size = New System.Drawing.Size(48, 17)
        Me.cb_jobs.TabIndex = 24
        Me.cb_jobs.Text = "Jobs"
        Me.cb_jobs.UseVisualStyleBackColor = False
        '
        'Label27
        '
        Me.Label27.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label27.Location = New System.Drawing.Point(36, 64)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(171, 23)
        Me.Label27.TabIndex = 9
        Me.Label27.Text = "Your MYOB Company File:"
        Me.Label27.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cb_sup_inv
        '
        Me.cb_sup_inv.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cb_sup_inv.AutoSize = True
        Me.cb_sup_inv.BackColor = System.Drawing.Color.Transparent
        Me.cb_sup_inv.Checked = True
        Me.cb_sup_inv.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cb_sup_inv.Location = New System.Drawing.Point(621, 296)
        Me.cb_sup_inv.Name = "cb_sup_inv"
        Me.cb_sup_inv.Size = New System.Drawing.Size(107, 17)
        Me.cb_sup_inv.TabIndex = 22
        Me.cb_sup_inv.Text = "Supplier Invoices"
        Me.cb_sup_inv.UseVisualStyleBackColor = False
        '
        'cb_payments
        '
        Me.cb_payments.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cb_payments.AutoSize = True
        Me.cb_payments.BackColor = System.Drawing.Color.Transparent
        Me.cb_payments.Checked = True
        Me.cb_payments.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cb_payments.Location = New System.Drawing.Point(621, 275)
        Me.cb_payments.Name = "cb_payments"
        Me.cb_payments.Size = New System.Drawing.Size(72, 17)
        Me.cb_payments.TabIndex = 21
        Me.cb_payments.Text = "Payments"
        Me.cb_payments.UseVisualStyleBackColor = False
        '
        'cb_invoices
        '
        Me.cb_invoices.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cb_invoices.AutoSize = True
        Me.cb_invoices.BackColor = System.Drawing.Color.Transparent
        Me.cb_invoices.Checked = True
        Me.cb_invoices.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cb_invoices.Location = New System.Drawing.Point(621, 254)
        Me.cb_invoices.Name = "cb_invoices"
        Me.cb_invoices.Size = New System.Drawing.Size(66, 17)
        Me.cb_invoices.TabIndex = 20
        Me.cb_invoices.Text = "Invoices"
        Me.cb_invoices.UseVisualStyleBackColor = False
        '
        'cb_employees
        '
        Me.cb_employees.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cb_employees.AutoSize = True
        Me.cb_employees.BackColor = System.Drawing.Color.Transparent
        Me.cb_employees.Location = New System.Drawing.Point(621, 191)
        Me.cb_employees.Name = "cb_employees"
        Me.cb_employees.Size = New System.Drawing.Size(77, 17)
        Me.cb_employees.TabIndex = 19
        Me.cb_employees.Text = "Employees"
        Me.cb_employees.UseVisualStyleBackColor = False
        '
        'cb_suppliers
        '
        Me.cb_suppliers.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cb_suppliers.AutoSize = True
        Me.cb_suppliers.BackColor = System.Drawing.Color.Transparent
        Me.cb_suppliers.Checked = True
        Me.cb_suppliers.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cb_suppliers.Location = New System.Drawing.Point(621, 170)
        Me.cb_suppliers.Name = "cb_suppliers"
        Me.cb_suppliers.Size = New System.Drawing.Size(69, 17)
        Me.cb_suppliers.TabIndex = 18
        Me.cb_suppliers.Text = "Suppliers"
        Me.cb_suppliers.UseVisualStyleBackColor = False
        '
        'cb_clients
        '
        Me.cb_clients.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cb_clients.AutoSize = True
        Me.cb_clients.BackColor = System.Drawing.Color.Transparent
        Me.cb_clients.Checked = True
        Me.cb_clients.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cb_clients.Location = New System.Drawing.Point(621, 149)
        Me.cb_clients.Name = "cb_clients"
        Me.cb_clients.Size = New System.Drawing.Size(57, 17)
        Me.cb_clients.TabIndex = 17
        Me.cb_clients.Text = "Clients"
        Me.cb_clients.UseVisualStyleBackColor = False
        '
        'log_load
        '
        Me.log_load.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.log_load.Location = New System.Drawing.Point(427, 563)
        Me.log_load.Name = "log_load"
        Me.log_load.Size = New System.Drawing.Size(100, 61)
        Me.log_load.TabIndex = 153
        Me.log_load.Text = "Do not show downloaded data in history tab"
        Me.ToolTip1.SetToolTip(Me.log_load, resources.GetString("log_load.ToolTip"))
        Me.log_load.UseVisualStyleBackColor = True
        Me.log_load.Visible = False
        '
        'cb_debug
        '
        Me.cb_debug.AutoSize = True
        Me.cb_debug.BackColor = System.Drawing.Color.Transparent
        Me.cb_debug.Enabled = False
        Me.cb_debug.Location = New System.Drawing.Point(461, 479)
        Me.cb_debug.Name = "cb_debug"
        Me.cb_debug.Size = New System.Drawing.Size(88, 17)
        Me.cb_debug.TabIndex = 155
        Me.cb_debug.Text = "Debug Mode"
        Me.cb_debug.UseVisualStyleBackColor = False
        Me.cb_debug.Visible = False
        '
        'cb_individual
        '
        Me.cb_individual.AutoSize = True
        Me.cb_individual.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cb_individual.Location = New System.Drawing.Point(461, 275)
        Me.cb_individual.Name = "cb_individual"
        Me.cb_individual.Size = New System.Drawing.Size(135, 17)
        Me.cb_individual.TabIndex = 159
        Me.cb_individual.Text = "Individual Designations"
        Me.ToolTip1.SetToolTip(Me.cb_individual, "Turn this on to create individual designations, rather than company designations" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "for Clients, Suppliers, Contract" & _
                "ors and Employees." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Name format rules apply: See the user guide for mo" & _
                "re information.")
        Me.cb_individual.UseVisualStyleBackColor = True
        '
        'cb_skipblanks
        '
        Me.cb_skipblanks.AutoSize = True
        Me.cb_skipblanks.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cb_skipblanks.Checked = True
        Me.cb_skipblanks.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cb_skipblanks.Location = New System.Drawing.Point(489, 296)
        Me.cb_skipblanks.Name = "cb_skipblanks"
        Me.cb_skipblanks.Size = New System.Drawing.Size(107, 17)
        Me.cb_skipblanks.TabIndex = 158
        Me.cb_skipblanks.Text = "Skip Blank Fields"
        Me.ToolTip1.SetToolTip(Me.cb_skipblanks, "If this is turned on any blank (empty) fields in talreVo will not clear the corres" & _
                "ponding field in MYOB.")
        Me.cb_skipblanks.UseVisualStyleBackColor = True
        '
        'cb_flagondup
        '
        Me.cb_flagondup.AutoSize = True
        Me.cb_flagondup.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cb_flagondup.Checked = True
        Me.cb_flagondup.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cb_flagondup.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.cb_flagondup.Location = New System.Drawing.Point(487, 254)
        Me.cb_flagondup.Name = "cb_flagondup"
        Me.cb_flagondup.Size = New System.Drawing.Size(109, 17)
        Me.cb_flagondup.TabIndex = 160
        Me.cb_flagondup.Text = "Flag on Duplicate"
        Me.ToolTip1.SetToolTip(Me.cb_flagondup, "If ticked, for Invoices, Payment, Supplier Invoices and Contractor Invoices,")
        Me.cb_flagondup.UseVisualStyleBackColor = True
        '
        'btn_viewDataOptions
        '
        Me.btn_viewDataOptions.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btn_viewDataOptions.BackColor = System.Drawing.Color.White
        Me.btn_viewDataOptions.ForeColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(88, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.btn_viewDataOptions.Image = My.Resources.Resources.view_options
        Me.btn_viewDataOptions.Location = New System.Drawing.Point(173, 557)
        Me.btn_viewDataOptions.Name = "btn_viewDataOptions"
        Me.btn_viewDataOptions.Size = New System.Drawing.Size(70, 70)
        Me.btn_viewDataOptions.TabIndex = 164
        Me.btn_viewDataOptions.UseVisualStyleBackColor = False
        '
        'cb_64bit_country
        '
        Me.cb_64bit_country.FormattingEnabled = True
        Me.cb_64bit_country.Items.AddRange(New Object() {"Australia", "New Zealand"})
        Me.cb_64bit_country.Location = New System.Drawing.Point(466, 357)
        Me.cb_64bit_country.Name = "cb_64bit_country"
        Me.cb_64bit_country.Size = New System.Drawing.Size(131, 21)
        Me.cb_64bit_country.TabIndex = 165
        Me.ToolTip1.SetToolTip(Me.cb_64bit_country, "If using 64 bit windows - you will need to select what Country Version of MYOB yo" & _
                "u are using.")
        Me.cb_64bit_country.Visible = False
        '
        'lbl_Country
        '
        Me.lbl_Country.AutoSize = True
        Me.lbl_Country.Location = New System.Drawing.Point(413, 361)
        Me.lbl_Country.Name = "lbl_Country"
        Me.lbl_Country.Size = New System.Drawing.Size(43, 13)
        Me.lbl_Country.TabIndex = 166
        Me.lbl_Country.Text = "Country"
        Me.lbl_Country.Visible = False
        '
        'cb_enable_verbose
        '
        Me.cb_enable_verbose.BackColor = System.Drawing.Color.Transparent
        Me.cb_enable_verbose.Location = New System.Drawing.Point(159, 425)
        Me.cb_enable_verbose.Name = "cb_enable_verbose"
        Me.cb_enable_verbose.Size = New System.Drawing.Size(81, 71)
        Me.cb_enable_verbose.TabIndex = 16
        Me.cb_enable_verbose.Text = "Enable verbose warnings in the program log"
        Me.cb_enable_verbose.UseVisualStyleBackColor = False
        Me.cb_enable_verbose.Visible = False
        '
        'tb_financeChargeCategory
        '
        Me.tb_financeChargeCategory.Location = New System.Drawing.Point(159, 303)
        Me.tb_financeChargeCategory.Name = "tb_financeChargeCategory"
        Me.tb_financeChargeCategory.Size = New System.Drawing.Size(270, 20)
        Me.tb_financeChargeCategory.TabIndex = 168
        Me.ToolTip1.SetToolTip(Me.tb_financeChargeCategory, resources.GetString("tb_financeChargeCategory.ToolTip"))
        Me.tb_financeChargeCategory.Visible = False
        '
        'lbl_financeChargeCategory
        '
        Me.lbl_financeChargeCategory.AutoSize = True
        Me.lbl_financeChargeCategory.Location = New System.Drawing.Point(18, 307)
        Me.lbl_financeChargeCategory.Name = "lbl_financeChargeCategory"
        Me.lbl_financeChargeCategory.Size = New System.Drawing.Size(131, 13)
        Me.lbl_financeChargeCategory.TabIndex = 167
        Me.lbl_financeChargeCategory.Text = "Finance Charge Category*"
        Me.ToolTip1.SetToolTip(Me.lbl_financeChargeCategory, "Should only be filled in if you are using Category Tracking in both talreVo and MY" & _
                "OB")
        Me.lbl_financeChargeCategory.Visible = False
        '
        'Label63
        '
        Me.Label63.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label63.Location = New System.Drawing.Point(41, 220)
        Me.Label63.Name = "Label63"
        Me.Label63.Size = New System.Drawing.Size(165, 23)
        Me.Label63.TabIndex = 132
        Me.Label63.Text = "talreVo Edition:"
        Me.Label63.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cb_tracking
        '
        Me.cb_tracking.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cb_tracking.BackColor = System.Drawing.Color.Transparent
        Me.cb_tracking.Location = New System.Drawing.Point(621, 342)
        Me.cb_tracking.Name = "cb_tracking"
        Me.cb_tracking.Size = New System.Drawing.Size(115, 32)
        Me.cb_tracking.TabIndex = 171
        Me.cb_tracking.Text = "talreVo Tracking to Job Tracking"
        Me.ToolTip1.SetToolTip(Me.cb_tracking, resources.GetString("cb_tracking.ToolTip"))
        Me.cb_tracking.UseVisualStyleBackColor = False
        '
        'cb_skipRecordsCheck
        '
        Me.cb_skipRecordsCheck.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cb_skipRecordsCheck.AutoSize = True
        Me.cb_skipRecordsCheck.Location = New System.Drawing.Point(253, 563)
        Me.cb_skipRecordsCheck.Name = "cb_skipRecordsCheck"
        Me.cb_skipRecordsCheck.Size = New System.Drawing.Size(149, 17)
        Me.cb_skipRecordsCheck.TabIndex = 170
        Me.cb_skipRecordsCheck.Text = "Skip Record Exists Check"
        Me.ToolTip1.SetToolTip(Me.cb_skipRecordsCheck, "Initial Import Only: Skip the check to see if records exist in talreVo before doin" & _
                "g initial import.  This will cause duplicates if there are any in the data being" & _
                " imported from MYOB.")
        Me.cb_skipRecordsCheck.UseVisualStyleBackColor = True
        Me.cb_skipRecordsCheck.Visible = False
        '
        'tb_taxInc
        '
        Me.tb_taxInc.Location = New System.Drawing.Point(170, 255)
        Me.tb_taxInc.Name = "tb_taxInc"
        Me.tb_taxInc.Size = New System.Drawing.Size(35, 20)
        Me.tb_taxInc.TabIndex = 175
        Me.tb_taxInc.Text = "GST"
        Me.ToolTip1.SetToolTip(Me.tb_taxInc, "Used on Client Invoices when the default Tax Rate has been used in talreVo.  ie th" & _
                "ere was no Tax Code selected.")
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(18, 258)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(119, 13)
        Me.Label21.TabIndex = 173
        Me.Label21.Text = "Default Sales Tax Code"
        Me.ToolTip1.SetToolTip(Me.Label21, "If you are using the default tax rate in talreVo" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(ie not using Tax Codes), then you mus" & _
                "t set the tax code that matches the default tax rate.")
        '
        'txt_test
        '
        Me.txt_test.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txt_test.Location = New System.Drawing.Point(147, 386)
        Me.txt_test.Multiline = True
        Me.txt_test.Name = "txt_test"
        Me.txt_test.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txt_test.Size = New System.Drawing.Size(453, 129)
        Me.txt_test.TabIndex = 147
        '
        'addBuilds
        '
        Me.addBuilds.BackColor = System.Drawing.Color.WhiteSmoke
        Me.addBuilds.ForeColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(88, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.addBuilds.Location = New System.Drawing.Point(21, 328)
        Me.addBuilds.Name = "addBuilds"
        Me.addBuilds.Size = New System.Drawing.Size(183, 23)
        Me.addBuilds.TabIndex = 179
        Me.addBuilds.Text = "Manage talreVo Builds"
        Me.addBuilds.UseVisualStyleBackColor = False
        '
        'btn_edit_def_myob_settings
        '
        Me.btn_edit_def_myob_settings.Location = New System.Drawing.Point(468, 40)
        Me.btn_edit_def_myob_settings.Name = "btn_edit_def_myob_settings"
        Me.btn_edit_def_myob_settings.Size = New System.Drawing.Size(129, 23)
        Me.btn_edit_def_myob_settings.TabIndex = 182
        Me.btn_edit_def_myob_settings.Text = "Edit Default MYOB Settings"
        Me.ToolTip1.SetToolTip(Me.btn_edit_def_myob_settings, "Edit the default MYOB settings (these are not actually used, but rather saved so" & _
                " they can be easliy copied into the MYOB settings when needed)")
        Me.btn_edit_def_myob_settings.UseVisualStyleBackColor = True
        '
        'btn_load_def_myob_settings
        '
        Me.btn_load_def_myob_settings.Location = New System.Drawing.Point(335, 40)
        Me.btn_load_def_myob_settings.Name = "btn_load_def_myob_settings"
        Me.btn_load_def_myob_settings.Size = New System.Drawing.Size(129, 23)
        Me.btn_load_def_myob_settings.TabIndex = 181
        Me.btn_load_def_myob_settings.Text = "Load Default MYOB Settings"
        Me.ToolTip1.SetToolTip(Me.btn_load_def_myob_settings, "This will load the current default myob settings to be used in this company")
        Me.btn_load_def_myob_settings.UseVisualStyleBackColor = True
        '
        'cb_load_dependents
        '
        Me.cb_load_dependents.AutoSize = True
        Me.cb_load_dependents.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cb_load_dependents.Location = New System.Drawing.Point(485, 337)
        Me.cb_load_dependents.Name = "cb_load_dependents"
        Me.cb_load_dependents.Size = New System.Drawing.Size(111, 17)
        Me.cb_load_dependents.TabIndex = 186
        Me.cb_load_dependents.Text = "Load Dependents"
        Me.ToolTip1.SetToolTip(Me.cb_load_dependents, resources.GetString("cb_load_dependents.ToolTip"))
        Me.cb_load_dependents.UseVisualStyleBackColor = True
        Me.cb_load_dependents.Visible = False
        '
        'cb_invoice_salesperson
        '
        Me.cb_invoice_salesperson.AutoSize = True
        Me.cb_invoice_salesperson.BackColor = System.Drawing.Color.Transparent
        Me.cb_invoice_salesperson.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cb_invoice_salesperson.Location = New System.Drawing.Point(709, 247)
        Me.cb_invoice_salesperson.Name = "cb_invoice_salesperson"
        Me.cb_invoice_salesperson.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.cb_invoice_salesperson.Size = New System.Drawing.Size(107, 30)
        Me.cb_invoice_salesperson.TabIndex = 185
        Me.cb_invoice_salesperson.Text = "Link Salesperson" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "to Employee"
        Me.ToolTip1.SetToolTip(Me.cb_invoice_salesperson, resources.GetString("cb_invoice_salesperson.ToolTip"))
        Me.cb_invoice_salesperson.UseVisualStyleBackColor = False
        Me.cb_invoice_salesperson.Visible = False
        '
        'dp_jobs
        '
        Me.dp_jobs.AllowDrop = True
        Me.dp_jobs.CustomFormat = "dd/MM/yyyy"
        Me.dp_jobs.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dp_jobs.Location = New System.Drawing.Point(707, 227)
        Me.dp_jobs.MinDate = New Date(1900, 1, 1, 0, 0, 0, 0)
        Me.dp_jobs.Name = "dp_jobs"
        Me.dp_jobs.Size = New System.Drawing.Size(106, 20)
        Me.dp_jobs.TabIndex = 187
        Me.dp_jobs.Value = New Date(2010, 5, 13, 0, 0, 0, 0)
        Me.dp_jobs.Visible = False
        '
        'btn_compare_report
        '
        Me.btn_compare_report.BackColor = System.Drawing.Color.WhiteSmoke
        Me.btn_compare_report.ForeColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(88, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.btn_compare_report.Location = New System.Drawing.Point(210, 353)
        Me.btn_compare_report.Name = "btn_compare_report"
        Me.btn_compare_report.Size = New System.Drawing.Size(183, 23)
        Me.btn_compare_report.TabIndex = 188
        Me.btn_compare_report.Text = "Comparison Report on Cards"
        Me.btn_compare_report.UseVisualStyleBackColor = False
        Me.btn_compare_report.Visible = False
        '
        'cb_skipAlreadyMatched
        '
        Me.cb_skipAlreadyMatched.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cb_skipAlreadyMatched.Location = New System.Drawing.Point(253, 584)
        Me.cb_skipAlreadyMatched.Name = "cb_skipAlreadyMatched"
        Me.cb_skipAlreadyMatched.Size = New System.Drawing.Size(149, 19)
        Me.cb_skipAlreadyMatched.TabIndex = 189
        Me.cb_skipAlreadyMatched.Text = "Ignore Match"
        Me.ToolTip1.SetToolTip(Me.cb_skipAlreadyMatched, "Initial Import Only: Ignores cards in MYOB that appear to have already being matc" & _
                "hed." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "ie CardID starts with CLI (for clients), SUP or CON (for suppliers) or EMP (f" & _
                "or Employees)")
        Me.cb_skipAlreadyMatched.UseVisualStyleBackColor = True
        Me.cb_skipAlreadyMatched.Visible = False
        '
        'cb_dosimPROMatch
        '
        Me.cb_dosimPROMatch.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cb_dosimPROMatch.AutoSize = True
        Me.cb_dosimPROMatch.Location = New System.Drawing.Point(253, 608)
        Me.cb_dosimPROMatch.Name = "cb_dosimPROMatch"
        Me.cb_dosimPROMatch.Size = New System.Drawing.Size(115, 17)
        Me.cb_dosimPROMatch.TabIndex = 190
        Me.cb_dosimPROMatch.Text = "Do talreVo Check"
        Me.ToolTip1.SetToolTip(Me.cb_dosimPROMatch, resources.GetString("cb_dosimPROMatch.ToolTip"))
        Me.cb_dosimPROMatch.UseVisualStyleBackColor = True
        Me.cb_dosimPROMatch.Visible = False
        '
        'btn_matchIDs_wizard
        '
        Me.btn_matchIDs_wizard.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btn_matchIDs_wizard.BackColor = System.Drawing.Color.White
        Me.btn_matchIDs_wizard.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_matchIDs_wizard.Image = My.Resources.Resources.match_id
        Me.btn_matchIDs_wizard.Location = New System.Drawing.Point(97, 557)
        Me.btn_matchIDs_wizard.Name = "btn_matchIDs_wizard"
        Me.btn_matchIDs_wizard.Size = New System.Drawing.Size(70, 70)
        Me.btn_matchIDs_wizard.TabIndex = 169
        Me.btn_matchIDs_wizard.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolTip1.SetToolTip(Me.btn_matchIDs_wizard, "Wizard for Manual Process to fill in Card IDs in MYOB with cards from talreVo." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Warning: This proce" & _
                "ss matchs by card name - and will overwrite all Card IDs in MYOB.")
        Me.btn_matchIDs_wizard.UseVisualStyleBackColor = False
        Me.btn_matchIDs_wizard.Visible = False
        '
        'btn_initial_import
        '
        Me.btn_initial_import.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btn_initial_import.BackColor = System.Drawing.Color.White
        Me.btn_initial_import.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_initial_import.Image = My.Resources.Resources.iniitial_import
        Me.btn_initial_import.Location = New System.Drawing.Point(21, 557)
        Me.btn_initial_import.Name = "btn_initial_import"
        Me.btn_initial_import.Size = New System.Drawing.Size(70, 70)
        Me.btn_initial_import.TabIndex = 30
        Me.btn_initial_import.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolTip1.SetToolTip(Me.btn_initial_import, "FOR NEW INSTALLATIONS OF talreVo ONLY. " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Transers all Clients, Suppliers and Employees " & _
                "from MYOB into talreVo. " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "WARNING: This will cause duplicate data if done more" & _
                " than once.")
        Me.btn_initial_import.UseVisualStyleBackColor = False
        '
        'btn_save_settings
        '
        Me.btn_save_settings.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_save_settings.BackColor = System.Drawing.Color.White
        Me.btn_save_settings.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_save_settings.Image = My.Resources.Resources.save_settings1
        Me.btn_save_settings.Location = New System.Drawing.Point(533, 554)
        Me.btn_save_settings.Name = "btn_save_settings"
        Me.btn_save_settings.Size = New System.Drawing.Size(262, 73)
        Me.btn_save_settings.TabIndex = 31
        Me.btn_save_settings.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolTip1.SetToolTip(Me.btn_save_settings, "Saves your settings")
        Me.btn_save_settings.UseVisualStyleBackColor = False
        '
        'btn_test_connection
        '
        Me.btn_test_connection.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btn_test_connection.BackColor = System.Drawing.Color.White
        Me.btn_test_connection.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_test_connection.Image = My.Resources.Resources.test_connection
    End Sub
End Class
