Partial Class AccountingLinkMain
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.DataTab = New System.Windows.Forms.TabControl()
        Me.tabMain = New System.Windows.Forms.TabPage()
        Me.panel_gjfix = New System.Windows.Forms.Panel()
        Me.lbl_fix_count = New System.Windows.Forms.Label()
        Me.lbl_fix_action = New System.Windows.Forms.Label()
        Me.ProgressBar3 = New System.Windows.Forms.ProgressBar()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.panel_please_wait = New System.Windows.Forms.Panel()
        Me.lbl_action = New System.Windows.Forms.Label()
        Me.lbl_data_found = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label46 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label45 = New System.Windows.Forms.Label()
        Me.cb_hosts = New System.Windows.Forms.ComboBox()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.lbl_talrevo_host_address = New System.Windows.Forms.Label()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.lbl_myob_company_name = New System.Windows.Forms.Label()
        Me.lbl_talrevo_company_name = New System.Windows.Forms.Label()
        Me.cb_talrevo_company = New System.Windows.Forms.ComboBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.btn_stop = New System.Windows.Forms.Button()
        Me.lbl_inventory_error = New System.Windows.Forms.Label()
        Me.lbl_test_main = New System.Windows.Forms.Label()
        Me.lbl_inventory_loaded = New System.Windows.Forms.Label()
        Me.lbljournals = New System.Windows.Forms.Label()
        Me.btn_load_data = New System.Windows.Forms.Button()
        Me.btn_search_data = New System.Windows.Forms.Button()
        Me.lbl_version_main = New System.Windows.Forms.Label()
        Me.btn_exit = New System.Windows.Forms.Button()
        Me.btn_main_help = New System.Windows.Forms.Button()
        Me.lbl_coninv_error = New System.Windows.Forms.Label()
        Me.lbl_jobs_error = New System.Windows.Forms.Label()
        Me.lbl_inv_error = New System.Windows.Forms.Label()
        Me.lbl_invpay_error = New System.Windows.Forms.Label()
        Me.lbl_supinv_error = New System.Windows.Forms.Label()
        Me.lbl_emp_error = New System.Windows.Forms.Label()
        Me.lbl_sup_error = New System.Windows.Forms.Label()
        Me.lbl_clients_error = New System.Windows.Forms.Label()
        Me.lbl_coninv_loaded = New System.Windows.Forms.Label()
        Me.lblconinv = New System.Windows.Forms.Label()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.btn_post_data = New System.Windows.Forms.Button()
        Me.lbl_job_loaded = New System.Windows.Forms.Label()
        Me.lbl_supinv_loaded = New System.Windows.Forms.Label()
        Me.lbl_invpay_loaded = New System.Windows.Forms.Label()
        Me.lbl_inv_loaded = New System.Windows.Forms.Label()
        Me.lbl_emp_loaded = New System.Windows.Forms.Label()
        Me.lbl_sup_loaded = New System.Windows.Forms.Label()
        Me.lbl_clients_loaded = New System.Windows.Forms.Label()
        Me.lbljobs = New System.Windows.Forms.Label()
        Me.lblsupinv = New System.Windows.Forms.Label()
        Me.lblpay = New System.Windows.Forms.Label()
        Me.lblinv = New System.Windows.Forms.Label()
        Me.lblemp = New System.Windows.Forms.Label()
        Me.lblsup = New System.Windows.Forms.Label()
        Me.lblclients = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.fix_inventory = New System.Windows.Forms.Button()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.fix_inventory_date2 = New System.Windows.Forms.DateTimePicker()
        Me.fix_inventory_date = New System.Windows.Forms.DateTimePicker()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.PictureBox7 = New System.Windows.Forms.PictureBox()
        Me.PictureBox6 = New System.Windows.Forms.PictureBox()
        Me.lbl_talrevo_version = New System.Windows.Forms.Label()
        Me.PictureBox4 = New System.Windows.Forms.PictureBox()
        Me.tabViewData = New System.Windows.Forms.TabPage()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.lbl_inventory_count_text = New System.Windows.Forms.Label()
        Me.lbl_inventory_count = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.lbl_selected_all = New System.Windows.Forms.Label()
        Me.lbl_selected_jobs = New System.Windows.Forms.Label()
        Me.lbl_selected_coninv = New System.Windows.Forms.Label()
        Me.lbl_selected_supinv = New System.Windows.Forms.Label()
        Me.lbl_selected_payments = New System.Windows.Forms.Label()
        Me.lbl_selected_inv = New System.Windows.Forms.Label()
        Me.lbl_selected_clients = New System.Windows.Forms.Label()
        Me.lbl_selected_emp = New System.Windows.Forms.Label()
        Me.lbl_selected_sup = New System.Windows.Forms.Label()
        Me.rb_vd_jobs = New System.Windows.Forms.RadioButton()
        Me.rb_vd_contractor_inv = New System.Windows.Forms.RadioButton()
        Me.rb_vd_all = New System.Windows.Forms.RadioButton()
        Me.rb_vd_supplier_invoice = New System.Windows.Forms.RadioButton()
        Me.rb_vd_invoice_payment = New System.Windows.Forms.RadioButton()
        Me.rb_vd_invoices = New System.Windows.Forms.RadioButton()
        Me.rb_vd_employees = New System.Windows.Forms.RadioButton()
        Me.rb_vd_suppliers = New System.Windows.Forms.RadioButton()
        Me.rb_vd_clients = New System.Windows.Forms.RadioButton()
        Me.btn_toggle_select = New System.Windows.Forms.Button()
        Me.btn_show_xml_data = New System.Windows.Forms.Button()
        Me.CheckBox11 = New System.Windows.Forms.CheckBox()
        Me.Button15 = New System.Windows.Forms.Button()
        Me.dgv_view_data = New System.Windows.Forms.DataGridView()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ShowXMLFromTalreVoToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShowSQLStatementToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.lbl_test_viewdata = New System.Windows.Forms.Label()
        Me.tabHistory = New System.Windows.Forms.TabPage()
        Me.btn_printPreview = New System.Windows.Forms.Button()
        Me.btn_printLogs = New System.Windows.Forms.Button()
        Me.btn_todaysLogs = New System.Windows.Forms.Button()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.btn_filter = New System.Windows.Forms.Button()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.lbl_logDate = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.btn_pastLogs = New System.Windows.Forms.Button()
        Me.txt_filtered = New System.Windows.Forms.TextBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.cb_history_filter = New System.Windows.Forms.ComboBox()
        Me.Label48 = New System.Windows.Forms.Label()
        Me.txt_history = New System.Windows.Forms.TextBox()
        Me.lbl_test_history = New System.Windows.Forms.Label()
        Me.tabSetup = New System.Windows.Forms.TabPage()
        Me.panel_import = New System.Windows.Forms.Panel()
        Me.lbl_totalTime = New System.Windows.Forms.Label()
        Me.lbl_estimatedTime = New System.Windows.Forms.Label()
        Me.button7 = New System.Windows.Forms.Button()
        Me.lbl_initial_import_lockdown = New System.Windows.Forms.Label()
        Me.lbl_import_status = New System.Windows.Forms.Label()
        Me.initial_import_progress = New System.Windows.Forms.TextBox()
        Me.ProgressBar2 = New System.Windows.Forms.ProgressBar()
        Me.lbl_initial_import_wait = New System.Windows.Forms.Label()
        Me.tb_taxFree = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.lbl_selectedCompany = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.lbl_installation_path = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.cb_testmode = New System.Windows.Forms.CheckBox()
        Me.cb_talrevo_version = New System.Windows.Forms.ComboBox()
        Me.Label62 = New System.Windows.Forms.Label()
        Me.cb_inventory = New System.Windows.Forms.CheckBox()
        Me.Label61 = New System.Windows.Forms.Label()
        Me.Label60 = New System.Windows.Forms.Label()
        Me.cb_multiple_currencies = New System.Windows.Forms.CheckBox()
        Me.cb_combine = New System.Windows.Forms.CheckBox()
        Me.txt_talrevo_server = New System.Windows.Forms.TextBox()
        Me.Label78 = New System.Windows.Forms.Label()
        Me.Button20 = New System.Windows.Forms.Button()
        Me.txt_talrevo_username = New System.Windows.Forms.TextBox()
        Me.txt_talrevo_password = New System.Windows.Forms.TextBox()
        Me.Label118 = New System.Windows.Forms.Label()
        Me.Label119 = New System.Windows.Forms.Label()
        Me.txt_myob_username = New System.Windows.Forms.TextBox()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.txt_myob_password = New System.Windows.Forms.TextBox()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.Button12 = New System.Windows.Forms.Button()
        Me.Button11 = New System.Windows.Forms.Button()
        Me.cb_con_inv = New System.Windows.Forms.CheckBox()
        Me.txt_location_of_program_file = New System.Windows.Forms.TextBox()
        Me.cb_contractors = New System.Windows.Forms.CheckBox()
        Me.txt_location_of_data_file = New System.Windows.Forms.TextBox()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.cb_jobs = New System.Windows.Forms.CheckBox()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.cb_sup_inv = New System.Windows.Forms.CheckBox()
        Me.cb_payments = New System.Windows.Forms.CheckBox()
        Me.cb_invoices = New System.Windows.Forms.CheckBox()
        Me.cb_employees = New System.Windows.Forms.CheckBox()
        Me.cb_suppliers = New System.Windows.Forms.CheckBox()
        Me.cb_clients = New System.Windows.Forms.CheckBox()
        Me.log_load = New System.Windows.Forms.CheckBox()
        Me.cb_debug = New System.Windows.Forms.CheckBox()
        Me.cb_individual = New System.Windows.Forms.CheckBox()
        Me.cb_skipblanks = New System.Windows.Forms.CheckBox()
        Me.cb_flagondup = New System.Windows.Forms.CheckBox()
        Me.btn_viewDataOptions = New System.Windows.Forms.Button()
        Me.cb_64bit_country = New System.Windows.Forms.ComboBox()
        Me.lbl_Country = New System.Windows.Forms.Label()
        Me.cb_enable_verbose = New System.Windows.Forms.CheckBox()
        Me.tb_financeChargeCategory = New System.Windows.Forms.TextBox()
        Me.lbl_financeChargeCategory = New System.Windows.Forms.Label()
        Me.Label63 = New System.Windows.Forms.Label()
        Me.cb_tracking = New System.Windows.Forms.CheckBox()
        Me.cb_skipRecordsCheck = New System.Windows.Forms.CheckBox()
        Me.tb_taxInc = New System.Windows.Forms.TextBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.txt_test = New System.Windows.Forms.TextBox()
        Me.addBuilds = New System.Windows.Forms.Button()
        Me.btn_edit_def_myob_settings = New System.Windows.Forms.Button()
        Me.btn_load_def_myob_settings = New System.Windows.Forms.Button()
        Me.cb_load_dependents = New System.Windows.Forms.CheckBox()
        Me.cb_invoice_salesperson = New System.Windows.Forms.CheckBox()
        Me.dp_jobs = New System.Windows.Forms.DateTimePicker()
        Me.btn_compare_report = New System.Windows.Forms.Button()
        Me.cb_skipAlreadyMatched = New System.Windows.Forms.CheckBox()
        Me.cb_dosimPROMatch = New System.Windows.Forms.CheckBox()
        Me.btn_matchIDs_wizard = New System.Windows.Forms.Button()
        Me.btn_initial_import = New System.Windows.Forms.Button()
        Me.btn_save_settings = New System.Windows.Forms.Button()
        Me.btn_test_connection = New System.Windows.Forms.Button()
        Me.btn_setup_exit = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.btn_keyboardShortcuts = New System.Windows.Forms.Button()
        Me.lbl_test_setup = New System.Windows.Forms.Label()
        Me.cb_cat_tracking = New System.Windows.Forms.CheckBox()
        Me.cb_manualPayments = New System.Windows.Forms.CheckBox()
        Me.tb_taxFreePurchase = New System.Windows.Forms.TextBox()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.tb_taxIncPurchase = New System.Windows.Forms.TextBox()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.tabAdvanced = New System.Windows.Forms.TabPage()
        Me.cb_roaming = New System.Windows.Forms.CheckBox()
        Me.cb_forceODBCVersion = New System.Windows.Forms.CheckBox()
        Me.Label47 = New System.Windows.Forms.Label()
        Me.sb_forceODBCVersion = New System.Windows.Forms.ComboBox()
        Me.cb_allow_2011 = New System.Windows.Forms.CheckBox()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.ProgressBar4 = New System.Windows.Forms.ProgressBar()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.cb_getFromHeaders = New System.Windows.Forms.CheckBox()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.nud_firstName = New System.Windows.Forms.NumericUpDown()
        Me.nud_recordID = New System.Windows.Forms.NumericUpDown()
        Me.nud_coLastName = New System.Windows.Forms.NumericUpDown()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.rb_exportEmployee = New System.Windows.Forms.RadioButton()
        Me.rb_exportSupplier = New System.Windows.Forms.RadioButton()
        Me.rb_exportClient = New System.Windows.Forms.RadioButton()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.txt_exportFileName = New System.Windows.Forms.TextBox()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txt_proxyport = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txt_proxyPass = New System.Windows.Forms.TextBox()
        Me.txt_proxyUN = New System.Windows.Forms.TextBox()
        Me.txt_proxy = New System.Windows.Forms.TextBox()
        Me.cb_proxy = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.PrintDialog1 = New System.Windows.Forms.PrintDialog()
        Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument()
        Me.PrintPreviewDialog1 = New System.Windows.Forms.PrintPreviewDialog()
        Me.OpenFileDialog2 = New System.Windows.Forms.OpenFileDialog()
        Me.OpenFileDialog3 = New System.Windows.Forms.OpenFileDialog()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.OpenFileDialog4 = New System.Windows.Forms.OpenFileDialog()
        Me.OpenFileDialog5 = New System.Windows.Forms.OpenFileDialog()
        Me.OpenFileDialog6 = New System.Windows.Forms.OpenFileDialog()
        Me.PageSetupDialog1 = New System.Windows.Forms.PageSetupDialog()
        Me.FolderBrowserDialog2 = New System.Windows.Forms.FolderBrowserDialog()
        Me.DataGridViewCheckBoxColumn1 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.DataGridViewCheckBoxColumn2 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.DataTab.SuspendLayout()
        Me.tabMain.SuspendLayout()
        Me.panel_gjfix.SuspendLayout()
        Me.panel_please_wait.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabViewData.SuspendLayout()
        CType(Me.dgv_view_data, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.tabHistory.SuspendLayout()
        Me.tabSetup.SuspendLayout()
        Me.panel_import.SuspendLayout()
        Me.tabAdvanced.SuspendLayout()
        CType(Me.nud_firstName, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nud_recordID, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nud_coLastName, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        'DataTab
        Me.DataTab.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.DataTab.Controls.Add(Me.tabMain)
        Me.DataTab.Controls.Add(Me.tabViewData)
        Me.DataTab.Controls.Add(Me.tabHistory)
        Me.DataTab.Controls.Add(Me.tabSetup)
        Me.DataTab.Controls.Add(Me.tabAdvanced)
        Me.DataTab.Location = New System.Drawing.Point(0, 0)
        Me.DataTab.Name = "DataTab"
        Me.DataTab.Padding = New System.Drawing.Point(10, 3)
        Me.DataTab.SelectedIndex = 0
        Me.DataTab.Size = New System.Drawing.Size(827, 685)
        Me.DataTab.TabIndex = 23
        'tabMain
        Me.tabMain.BackColor = System.Drawing.Color.White
        Me.tabMain.Controls.Add(Me.panel_gjfix)
        Me.tabMain.Controls.Add(Me.panel_please_wait)
        Me.tabMain.Controls.Add(Me.Label46)
        Me.tabMain.Controls.Add(Me.Label24)
        Me.tabMain.Controls.Add(Me.Panel1)
        Me.tabMain.Controls.Add(Me.Label23)
        Me.tabMain.Controls.Add(Me.btn_stop)
        Me.tabMain.Controls.Add(Me.lbl_inventory_error)
        Me.tabMain.Controls.Add(Me.lbl_test_main)
        Me.tabMain.Controls.Add(Me.lbl_inventory_loaded)
        Me.tabMain.Controls.Add(Me.lbljournals)
        Me.tabMain.Controls.Add(Me.btn_load_data)
        Me.tabMain.Controls.Add(Me.btn_search_data)
        Me.tabMain.Controls.Add(Me.lbl_version_main)
        Me.tabMain.Controls.Add(Me.btn_exit)
        Me.tabMain.Controls.Add(Me.btn_main_help)
        Me.tabMain.Controls.Add(Me.lbl_coninv_error)
        Me.tabMain.Controls.Add(Me.lbl_jobs_error)
        Me.tabMain.Controls.Add(Me.lbl_inv_error)
        Me.tabMain.Controls.Add(Me.lbl_invpay_error)
        Me.tabMain.Controls.Add(Me.lbl_supinv_error)
        Me.tabMain.Controls.Add(Me.lbl_emp_error)
        Me.tabMain.Controls.Add(Me.lbl_sup_error)
        Me.tabMain.Controls.Add(Me.lbl_clients_error)
        Me.tabMain.Controls.Add(Me.lbl_coninv_loaded)
        Me.tabMain.Controls.Add(Me.lblconinv)
        Me.tabMain.Controls.Add(Me.Label30)
        Me.tabMain.Controls.Add(Me.btn_post_data)
        Me.tabMain.Controls.Add(Me.lbl_job_loaded)
        Me.tabMain.Controls.Add(Me.lbl_supinv_loaded)
        Me.tabMain.Controls.Add(Me.lbl_invpay_loaded)
        Me.tabMain.Controls.Add(Me.lbl_inv_loaded)
        Me.tabMain.Controls.Add(Me.lbl_emp_loaded)
        Me.tabMain.Controls.Add(Me.lbl_sup_loaded)
        Me.tabMain.Controls.Add(Me.lbl_clients_loaded)
        Me.tabMain.Controls.Add(Me.lbljobs)
        Me.tabMain.Controls.Add(Me.lblsupinv)
        Me.tabMain.Controls.Add(Me.lblpay)
        Me.tabMain.Controls.Add(Me.lblinv)
        Me.tabMain.Controls.Add(Me.lblemp)
        Me.tabMain.Controls.Add(Me.lblsup)
        Me.tabMain.Controls.Add(Me.lblclients)
        Me.tabMain.Controls.Add(Me.PictureBox1)
        Me.tabMain.Controls.Add(Me.Label5)
        Me.tabMain.Controls.Add(Me.Label17)
        Me.tabMain.Controls.Add(Me.fix_inventory)
        Me.tabMain.Controls.Add(Me.Label16)
        Me.tabMain.Controls.Add(Me.Label15)
        Me.tabMain.Controls.Add(Me.fix_inventory_date2)
        Me.tabMain.Controls.Add(Me.fix_inventory_date)
        Me.tabMain.Controls.Add(Me.Label20)
        Me.tabMain.Controls.Add(Me.PictureBox7)
        Me.tabMain.Controls.Add(Me.PictureBox6)
        Me.tabMain.Controls.Add(Me.lbl_talrevo_version)
        Me.tabMain.Controls.Add(Me.PictureBox4)
        Me.tabMain.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(84, Byte), Integer), CType(CType(149, Byte), Integer))
        Me.tabMain.Location = New System.Drawing.Point(4, 22)
        Me.tabMain.Name = "tabMain"
        Me.tabMain.Padding = New System.Windows.Forms.Padding(3)
        Me.tabMain.Size = New System.Drawing.Size(819, 659)
        Me.tabMain.TabIndex = 0
        Me.tabMain.Text = "Main"
        'panel_gjfix
        Me.panel_gjfix.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.panel_gjfix.Controls.Add(Me.lbl_fix_count)
        Me.panel_gjfix.Controls.Add(Me.lbl_fix_action)
        Me.panel_gjfix.Controls.Add(Me.ProgressBar3)
        Me.panel_gjfix.Controls.Add(Me.Label29)
        Me.panel_gjfix.Location = New System.Drawing.Point(814, 409)
        Me.panel_gjfix.Name = "panel_gjfix"
        Me.panel_gjfix.Size = New System.Drawing.Size(837, 672)
        Me.panel_gjfix.TabIndex = 90
        Me.panel_gjfix.Visible = False
        'lbl_fix_count
        Me.lbl_fix_count.Location = New System.Drawing.Point(229, 391)
        Me.lbl_fix_count.Name = "lbl_fix_count"
        Me.lbl_fix_count.Size = New System.Drawing.Size(352, 13)
        Me.lbl_fix_count.TabIndex = 5
        Me.lbl_fix_count.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        'lbl_fix_action
        Me.lbl_fix_action.Location = New System.Drawing.Point(233, 366)
        Me.lbl_fix_action.Name = "lbl_fix_action"
        Me.lbl_fix_action.Size = New System.Drawing.Size(344, 13)
        Me.lbl_fix_action.TabIndex = 4
        Me.lbl_fix_action.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        'ProgressBar3
        Me.ProgressBar3.Location = New System.Drawing.Point(290, 340)
        Me.ProgressBar3.MarqueeAnimationSpeed = 1
        Me.ProgressBar3.Name = "ProgressBar3"
        Me.ProgressBar3.Size = New System.Drawing.Size(231, 23)
        Me.ProgressBar3.TabIndex = 3
        'Label29
        Me.Label29.AutoSize = True
        Me.Label29.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label29.ForeColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(88, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label29.Location = New System.Drawing.Point(238, 311)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(334, 22)
        Me.Label29.TabIndex = 0
        Me.Label29.Text = "Fixing General Journals.... Please Wait"
        Me.Label29.Visible = False
        'panel_please_wait
        Me.panel_please_wait.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.panel_please_wait.Controls.Add(Me.lbl_action)
        Me.panel_please_wait.Controls.Add(Me.lbl_data_found)
        Me.panel_please_wait.Controls.Add(Me.Label11)
        Me.panel_please_wait.Controls.Add(Me.ProgressBar1)
        Me.panel_please_wait.Controls.Add(Me.Label13)
        Me.panel_please_wait.Controls.Add(Me.Label12)
        Me.panel_please_wait.Location = New System.Drawing.Point(33, 305)
        Me.panel_please_wait.Name = "panel_please_wait"
        Me.panel_please_wait.Size = New System.Drawing.Size(432, 324)
        Me.panel_please_wait.TabIndex = 73
        Me.panel_please_wait.Visible = False
        'lbl_action
        Me.lbl_action.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl_action.Location = New System.Drawing.Point(93, 229)
        Me.lbl_action.Name = "lbl_action"
        Me.lbl_action.Size = New System.Drawing.Size(208, 13)
        Me.lbl_action.TabIndex = 5
        'lbl_data_found
        Me.lbl_data_found.Location = New System.Drawing.Point(219, 210)
        Me.lbl_data_found.Name = "lbl_data_found"
        Me.lbl_data_found.Size = New System.Drawing.Size(105, 13)
        Me.lbl_data_found.TabIndex = 4
        Me.lbl_data_found.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lbl_data_found.Visible = False
        'Label11
        Me.Label11.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(93, 210)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(130, 13)
        Me.Label11.TabIndex = 3
        Me.Label11.Text = "Number of records found: "
        'ProgressBar1
        Me.ProgressBar1.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProgressBar1.Location = New System.Drawing.Point(95, 184)
        Me.ProgressBar1.MarqueeAnimationSpeed = 1
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(231, 23)
        Me.ProgressBar1.TabIndex = 2
        'Label13
        Me.Label13.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Arial", 21.75!)
        Me.Label13.ForeColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(88, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label13.Location = New System.Drawing.Point(141, 135)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(EM_SETPASSWORDCHAR, 33)
        Me.Label13.TabIndex = 1
        Me.Label13.Text = "... Please Wait"
        Me.Label13.Visible = False
        'Label12
        Me.Label12.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Arial", 21.75!)
        Me.Label12.ForeColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(88, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label12.Location = New System.Drawing.Point(75, 61)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(271, 66)
        Me.Label12.TabIndex = 0
        Me.Label12.Text = "Loading information" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "from talreVo..."
        Me.Label12.Visible = False
        'Label46
        Me.Label46.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(84, Byte), Integer), CType(CType(149, Byte), Integer))
        Me.Label46.Location = New System.Drawing.Point(23, 113)
        Me.Label46.Name = "Label46"
        Me.Label46.Size = New System.Drawing.Size(2, 153)
        Me.Label46.TabIndex = 104
        'Label24
        Me.Label24.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label24.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(84, Byte), Integer), CType(CType(149, Byte), Integer))
        Me.Label24.Location = New System.Drawing.Point(23, 264)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(772, 2)
        Me.Label24.TabIndex = 102
        'Panel1
        Me.Panel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(218, Byte), Integer), CType(CType(223, Byte), Integer), CType(CType(232, Byte), Integer))
        Me.Panel1.Controls.Add(Me.Label45)
        Me.Panel1.Controls.Add(Me.cb_hosts)
        Me.Panel1.Controls.Add(Me.Label25)
        Me.Panel1.Controls.Add(Me.lbl_talrevo_host_address)
        Me.Panel1.Controls.Add(Me.Label43)
        Me.Panel1.Controls.Add(Me.Label44)
        Me.Panel1.Controls.Add(Me.lbl_myob_company_name)
        Me.Panel1.Controls.Add(Me.lbl_talrevo_company_name)
        Me.Panel1.Controls.Add(Me.cb_talrevo_company)
        Me.Panel1.Location = New System.Drawing.Point(24, 115)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(771, 152)
        Me.Panel1.TabIndex = 101
        'Label45
        Me.Label45.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label45.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(84, Byte), Integer), CType(CType(149, Byte), Integer))
        Me.Label45.Location = New System.Drawing.Point(769, 0)
        Me.Label45.Name = "Label45"
        Me.Label45.Size = New System.Drawing.Size(2, 151)
        Me.Label45.TabIndex = 103
        'cb_hosts
        Me.cb_hosts.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cb_hosts.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_hosts.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cb_hosts.FormattingEnabled = True
        Me.cb_hosts.Location = New System.Drawing.Point(134, 14)
        Me.cb_hosts.Name = "cb_hosts"
        Me.cb_hosts.Size = New System.Drawing.Size(621, 28)
        Me.cb_hosts.TabIndex = 6
        Me.ToolTip1.SetToolTip(Me.cb_hosts, "Select the talreVo host that you wish to use.")
        Me.cb_hosts.Visible = False
        'Label25
        Me.Label25.AutoSize = True
        Me.Label25.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label25.ForeColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(88, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label25.Location = New System.Drawing.Point(17, 19)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(117, 19)
        Me.Label25.TabIndex = 98
        Me.Label25.Text = "talreVo Host:"
        Me.Label25.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        'lbl_talrevo_host_address
        Me.lbl_talrevo_host_address.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl_talrevo_host_address.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_talrevo_host_address.ForeColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(88, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lbl_talrevo_host_address.Location = New System.Drawing.Point(139, 16)
        Me.lbl_talrevo_host_address.Name = "lbl_talrevo_host_address"
        Me.lbl_talrevo_host_address.Size = New System.Drawing.Size(610, 23)
        Me.lbl_talrevo_host_address.TabIndex = 99
        Me.lbl_talrevo_host_address.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lbl_talrevo_host_address.UseMnemonic = False
        'Label43
        Me.Label43.AutoSize = True
        Me.Label43.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label43.ForeColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(88, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label43.Location = New System.Drawing.Point(15, 50)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(155, 19)
        Me.Label43.TabIndex = 50
        Me.Label43.Text = "talreVo Company:"
        Me.Label43.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        'Label44
        Me.Label44.AutoSize = True
        Me.Label44.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label44.ForeColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(88, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label44.Location = New System.Drawing.Point(17, 114)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(140, 19)
        Me.Label44.TabIndex = 51
        Me.Label44.Text = "MYOB Company:"
        Me.Label44.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        'lbl_myob_company_name
        Me.lbl_myob_company_name.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl_myob_company_name.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_myob_company_name.Location = New System.Drawing.Point(166, 112)
        Me.lbl_myob_company_name.Name = "lbl_myob_company_name"
        Me.lbl_myob_company_name.Size = New System.Drawing.Size(583, 23)
        Me.lbl_myob_company_name.TabIndex = 52
        Me.lbl_myob_company_name.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        'lbl_talrevo_company_name
        Me.lbl_talrevo_company_name.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl_talrevo_company_name.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_talrevo_company_name.ForeColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(88, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lbl_talrevo_company_name.Location = New System.Drawing.Point(169, 48)
        Me.lbl_talrevo_company_name.Name = "lbl_talrevo_company_name"
        Me.lbl_talrevo_company_name.Size = New System.Drawing.Size(580, 23)
        Me.lbl_talrevo_company_name.TabIndex = 53
        Me.lbl_talrevo_company_name.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lbl_talrevo_company_name.UseMnemonic = False
        'cb_talrevo_company
        Me.cb_talrevo_company.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cb_talrevo_company.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_talrevo_company.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cb_talrevo_company.FormattingEnabled = True
        Me.cb_talrevo_company.Location = New System.Drawing.Point(18, 75)
        Me.cb_talrevo_company.Name = "cb_talrevo_company"
        Me.cb_talrevo_company.Size = New System.Drawing.Size(737, 28)
        Me.cb_talrevo_company.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.cb_talrevo_company, "Select the talreVo company to load" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "data from if you have a Multi-company" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "version of talreVo.")
        'Label23
        Me.Label23.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label23.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(84, Byte), Integer), CType(CType(149, Byte), Integer))
        Me.Label23.Location = New System.Drawing.Point(23, 113)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(772, 2)
        Me.Label23.TabIndex = 100
        'btn_stop
        Me.btn_stop.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_stop.BackColor = System.Drawing.Color.White
        Me.btn_stop.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(88, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.btn_stop.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_stop.ForeColor = System.Drawing.Color.White
        Me.btn_stop.Image = Global.MYOBenterprise.My.Resources.Resources.stop_transfer
        Me.btn_stop.Location = New System.Drawing.Point(532, 488)
        Me.btn_stop.Name = "btn_stop"
        Me.btn_stop.Size = New System.Drawing.Size(262, 73)
        Me.btn_stop.TabIndex = 92
        Me.ToolTip1.SetToolTip(Me.btn_stop, "Stop the Link!  Will finish processing the current record.")
        Me.btn_stop.UseVisualStyleBackColor = False
        Me.btn_stop.Visible = False
        'lbl_inventory_error
        Me.lbl_inventory_error.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl_inventory_error.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_inventory_error.ForeColor = System.Drawing.Color.FromArgb(CType(CType(218, Byte), Integer), CType(CType(223, Byte), Integer), CType(CType(232, Byte), Integer))
        Me.lbl_inventory_error.Location = New System.Drawing.Point(415, 582)
        Me.lbl_inventory_error.Name = "lbl_inventory_error"
        Me.lbl_inventory_error.Size = New System.Drawing.Size(44, 23)
        Me.lbl_inventory_error.TabIndex = 86
        Me.lbl_inventory_error.Text = "0"
        Me.lbl_inventory_error.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lbl_inventory_error.Visible = False
        'lbl_test_main
        Me.lbl_test_main.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl_test_main.BackColor = System.Drawing.Color.Red
        Me.lbl_test_main.Location = New System.Drawing.Point(-22, 146)
        Me.lbl_test_main.Name = "lbl_test_main"
        Me.lbl_test_main.Size = New System.Drawing.Size(955, 81)
        Me.lbl_test_main.TabIndex = 107
        Me.lbl_test_main.Visible = False
        'lbl_inventory_loaded
        Me.lbl_inventory_loaded.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl_inventory_loaded.BackColor = System.Drawing.Color.FromArgb(CType(CType(218, Byte), Integer), CType(CType(223, Byte), Integer), CType(CType(232, Byte), Integer))
        Me.lbl_inventory_loaded.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_inventory_loaded.Location = New System.Drawing.Point(254, 582)
        Me.lbl_inventory_loaded.Name = "lbl_inventory_loaded"
        Me.lbl_inventory_loaded.Size = New System.Drawing.Size(169, 23)
        Me.lbl_inventory_loaded.TabIndex = 85
        Me.lbl_inventory_loaded.Text = "{ no data loaded }"
        Me.lbl_inventory_loaded.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lbl_inventory_loaded.Visible = False
        'lbljournals
        Me.lbljournals.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lbljournals.AutoSize = True
        Me.lbljournals.BackColor = System.Drawing.Color.White
        Me.lbljournals.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbljournals.Location = New System.Drawing.Point(114, 585)
        Me.lbljournals.Name = "lbljournals"
        Me.lbljournals.Size = New System.Drawing.Size(134, 18)
        Me.lbljournals.TabIndex = 84
        Me.lbljournals.Text = "Inventory Journals:"
        Me.lbljournals.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.lbljournals, "Each Inventory journal includes both a Inventory amount and a Cost of Goods amoun" & _
                "t")
        Me.lbljournals.Visible = False
        'btn_load_data
        Me.btn_load_data.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_load_data.BackColor = System.Drawing.Color.White
        Me.btn_load_data.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(88, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.btn_load_data.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_load_data.Image = Global.MYOBenterprise.My.Resources.Resources.load_data1
        Me.btn_load_data.Location = New System.Drawing.Point(532, 333)
        Me.btn_load_data.Name = "btn_load_data"
        Me.btn_load_data.Size = New System.Drawing.Size(120, 120)
        Me.btn_load_data.TabIndex = 75
        Me.ToolTip1.SetToolTip(Me.btn_load_data, "Loads new data from talreVo so you can import into MYOB")
        Me.btn_load_data.UseVisualStyleBackColor = False
        'btn_search_data
        Me.btn_search_data.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_search_data.BackColor = System.Drawing.Color.White
        Me.btn_search_data.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(88, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.btn_search_data.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_search_data.Image = Global.MYOBenterprise.My.Resources.Resources.search_data1
        Me.btn_search_data.Location = New System.Drawing.Point(674, 333)
        Me.btn_search_data.Name = "btn_search_data"
        Me.btn_search_data.Size = New System.Drawing.Size(120, 120)
        Me.btn_search_data.TabIndex = 76
        Me.ToolTip1.SetToolTip(Me.btn_search_data, "Search for data in talreVo to import into MYOB")
        Me.btn_search_data.UseVisualStyleBackColor = False
        'lbl_version_main
        Me.lbl_version_main.AutoSize = True
        Me.lbl_version_main.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_version_main.ForeColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(88, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lbl_version_main.Location = New System.Drawing.Point(195, 62)
        Me.lbl_version_main.Name = "lbl_version_main"
        Me.lbl_version_main.Size = New System.Drawing.Size(89, 18)
        Me.lbl_version_main.TabIndex = 79
        Me.lbl_version_main.Text = "Version: 0.0"
        Me.lbl_version_main.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'btn_exit
        Me.btn_exit.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_exit.BackColor = System.Drawing.Color.White
        Me.btn_exit.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(88, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.btn_exit.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_exit.Image = Global.MYOBenterprise.My.Resources.Resources._exit
        Me.btn_exit.Location = New System.Drawing.Point(725, 14)
        Me.btn_exit.Name = "btn_exit"
        Me.btn_exit.Size = New System.Drawing.Size(70, 70)
        Me.btn_exit.TabIndex = 5
        Me.ToolTip1.SetToolTip(Me.btn_exit, "Exit the talreVo Accounting Link for MYOB")
        Me.btn_exit.UseVisualStyleBackColor = False
        'btn_main_help
        Me.btn_main_help.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_main_help.BackColor = System.Drawing.Color.White
        Me.btn_main_help.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(88, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.btn_main_help.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_main_help.Image = Global.MYOBenterprise.My.Resources.Resources.help
        Me.btn_main_help.Location = New System.Drawing.Point(649, 14)
        Me.btn_main_help.Name = "btn_main_help"
        Me.btn_main_help.Size = New System.Drawing.Size(70, 70)
        Me.btn_main_help.TabIndex = 6
        Me.ToolTip1.SetToolTip(Me.btn_main_help, "Get help on this page from the online talreVo Wiki.")
        Me.btn_main_help.UseVisualStyleBackColor = False
        'lbl_coninv_error
        Me.lbl_coninv_error.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl_coninv_error.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_coninv_error.ForeColor = System.Drawing.Color.FromArgb(CType(CType(218, Byte), Integer), CType(CType(223, Byte), Integer), CType(CType(232, Byte), Integer))
        Me.lbl_coninv_error.Location = New System.Drawing.Point(415, 551)
        Me.lbl_coninv_error.Name = "lbl_coninv_error"
        Me.lbl_coninv_error.Size = New System.Drawing.Size(44, 23)
        Me.lbl_coninv_error.TabIndex = 70
        Me.lbl_coninv_error.Text = "0"
        Me.lbl_coninv_error.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        'lbl_jobs_error
        Me.lbl_jobs_error.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl_jobs_error.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_jobs_error.ForeColor = System.Drawing.Color.FromArgb(CType(CType(218, Byte), Integer), CType(CType(223, Byte), Integer), CType(CType(232, Byte), Integer))
        Me.lbl_jobs_error.Location = New System.Drawing.Point(415, 427)
        Me.lbl_jobs_error.Name = "lbl_jobs_error"
        Me.lbl_jobs_error.Size = New System.Drawing.Size(44, 23)
        Me.lbl_jobs_error.TabIndex = 69
        Me.lbl_jobs_error.Text = "0"
        Me.lbl_jobs_error.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        'lbl_inv_error
        Me.lbl_inv_error.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl_inv_error.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_inv_error.ForeColor = System.Drawing.Color.FromArgb(CType(CType(218, Byte), Integer), CType(CType(223, Byte), Integer), CType(CType(232, Byte), Integer))
        Me.lbl_inv_error.Location = New System.Drawing.Point(415, 458)
        Me.lbl_inv_error.Name = "lbl_inv_error"
        Me.lbl_inv_error.Size = New System.Drawing.Size(44, 23)
        Me.lbl_inv_error.TabIndex = 68
        Me.lbl_inv_error.Text = "0"
        Me.lbl_inv_error.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        'lbl_invpay_error
        Me.lbl_invpay_error.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl_invpay_error.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_invpay_error.ForeColor = System.Drawing.Color.FromArgb(CType(CType(218, Byte), Integer), CType(CType(223, Byte), Integer), CType(CType(232, Byte), Integer))
        Me.lbl_invpay_error.Location = New System.Drawing.Point(415, 489)
        Me.lbl_invpay_error.Name = "lbl_invpay_error"
        Me.lbl_invpay_error.Size = New System.Drawing.Size(44, 23)
        Me.lbl_invpay_error.TabIndex = 67
        Me.lbl_invpay_error.Text = "0"
        Me.lbl_invpay_error.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        'lbl_supinv_error
        Me.lbl_supinv_error.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl_supinv_error.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_supinv_error.ForeColor = System.Drawing.Color.FromArgb(CType(CType(218, Byte), Integer), CType(CType(223, Byte), Integer), CType(CType(232, Byte), Integer))
        Me.lbl_supinv_error.Location = New System.Drawing.Point(415, 520)
        Me.lbl_supinv_error.Name = "lbl_supinv_error"
        Me.lbl_supinv_error.Size = New System.Drawing.Size(44, 23)
        Me.lbl_supinv_error.TabIndex = 66
        Me.lbl_supinv_error.Text = "0"
        Me.lbl_supinv_error.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        'lbl_emp_error
        Me.lbl_emp_error.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl_emp_error.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_emp_error.ForeColor = System.Drawing.Color.FromArgb(CType(CType(218, Byte), Integer), CType(CType(223, Byte), Integer), CType(CType(232, Byte), Integer))
        Me.lbl_emp_error.Location = New System.Drawing.Point(415, 396)
        Me.lbl_emp_error.Name = "lbl_emp_error"
        Me.lbl_emp_error.Size = New System.Drawing.Size(44, 23)
        Me.lbl_emp_error.TabIndex = 65
        Me.lbl_emp_error.Text = "0"
        Me.lbl_emp_error.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        'lbl_sup_error
        Me.lbl_sup_error.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl_sup_error.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_sup_error.ForeColor = System.Drawing.Color.FromArgb(CType(CType(218, Byte), Integer), CType(CType(223, Byte), Integer), CType(CType(232, Byte), Integer))
        Me.lbl_sup_error.Location = New System.Drawing.Point(415, 365)
        Me.lbl_sup_error.Name = "lbl_sup_error"
        Me.lbl_sup_error.Size = New System.Drawing.Size(44, 23)
        Me.lbl_sup_error.TabIndex = 64
        Me.lbl_sup_error.Text = "0"
        Me.lbl_sup_error.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        'lbl_clients_error
        Me.lbl_clients_error.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl_clients_error.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_clients_error.ForeColor = System.Drawing.Color.FromArgb(CType(CType(218, Byte), Integer), CType(CType(223, Byte), Integer), CType(CType(232, Byte), Integer))
        Me.lbl_clients_error.Location = New System.Drawing.Point(415, 334)
        Me.lbl_clients_error.Name = "lbl_clients_error"
        Me.lbl_clients_error.Size = New System.Drawing.Size(44, 23)
        Me.lbl_clients_error.TabIndex = 63
        Me.lbl_clients_error.Text = "0"
        Me.lbl_clients_error.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        'lbl_coninv_loaded
        Me.lbl_coninv_loaded.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl_coninv_loaded.BackColor = System.Drawing.Color.FromArgb(CType(CType(218, Byte), Integer), CType(CType(223, Byte), Integer), CType(CType(232, Byte), Integer))
        Me.lbl_coninv_loaded.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_coninv_loaded.Location = New System.Drawing.Point(254, 551)
        Me.lbl_coninv_loaded.Name = "lbl_coninv_loaded"
        Me.lbl_coninv_loaded.Size = New System.Drawing.Size(169, 23)
        Me.lbl_coninv_loaded.TabIndex = 61
        Me.lbl_coninv_loaded.Text = "{ no data loaded }"
        Me.lbl_coninv_loaded.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        'lblconinv
        Me.lblconinv.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblconinv.AutoSize = True
        Me.lblconinv.BackColor = System.Drawing.Color.White
        Me.lblconinv.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblconinv.Location = New System.Drawing.Point(103, 554)
        Me.lblconinv.Name = "lblconinv"
        Me.lblconinv.Size = New System.Drawing.Size(145, 18)
        Me.lblconinv.TabIndex = 60
        Me.lblconinv.Text = "Contractor Invoices:"
        Me.lblconinv.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'Label30
        Me.Label30.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label30.BackColor = System.Drawing.Color.Transparent
        Me.Label30.Font = New System.Drawing.Font("Arial", 11.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label30.ForeColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(88, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label30.Location = New System.Drawing.Point(21, 617)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(567, 58)
        Me.Label30.TabIndex = 48
        Me.Label30.Text = "Please backup your MYOB data before transferring data."
        Me.Label30.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        'btn_post_data
        Me.btn_post_data.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_post_data.BackColor = System.Drawing.Color.White
        Me.btn_post_data.Enabled = False
        Me.btn_post_data.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(88, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.btn_post_data.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_post_data.Image = Global.MYOBenterprise.My.Resources.Resources.send_data
        Me.btn_post_data.Location = New System.Drawing.Point(532, 487)
        Me.btn_post_data.Name = "btn_post_data"
        Me.btn_post_data.Size = New System.Drawing.Size(262, 73)
        Me.btn_post_data.TabIndex = 4
        Me.ToolTip1.SetToolTip(Me.btn_post_data, "Sends the selected data from talreVo into MYOB")
        Me.btn_post_data.UseVisualStyleBackColor = False
        'lbl_job_loaded
        Me.lbl_job_loaded.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl_job_loaded.BackColor = System.Drawing.Color.FromArgb(CType(CType(218, Byte), Integer), CType(CType(223, Byte), Integer), CType(CType(232, Byte), Integer))
        Me.lbl_job_loaded.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_job_loaded.Location = New System.Drawing.Point(254, 427)
        Me.lbl_job_loaded.Name = "lbl_job_loaded"
        Me.lbl_job_loaded.Size = New System.Drawing.Size(169, 23)
        Me.lbl_job_loaded.TabIndex = asteriskKeyCode
        Me.lbl_job_loaded.Text = "{ no data loaded }"
        Me.lbl_job_loaded.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        'lbl_supinv_loaded
        Me.lbl_supinv_loaded.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl_supinv_loaded.BackColor = System.Drawing.Color.FromArgb(CType(CType(218, Byte), Integer), CType(CType(223, Byte), Integer), CType(CType(232, Byte), Integer))
        Me.lbl_supinv_loaded.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_supinv_loaded.Location = New System.Drawing.Point(254, 520)
        Me.lbl_supinv_loaded.Name = "lbl_supinv_loaded"
        Me.lbl_supinv_loaded.Size = New System.Drawing.Size(169, 23)
        Me.lbl_supinv_loaded.TabIndex = 41
        Me.lbl_supinv_loaded.Text = "{ no data loaded }"
        Me.lbl_supinv_loaded.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Call Me.InitializeComponentPart2()
        Call Me.InitializeComponentPart3()
        Call Me.InitializeComponentPart4()
    End Sub

End Class
