' Handles the main form's start-up and shutdown, and holds the state that the rest of the partial
' class shares: ODBC connections, lookup tables, ID lists, XML buffers with their counts, and the
' parsed INI settings. On load it sets the paths and request tables, loads or creates the settings
' file, then moves legacy registry and INI settings into that file. It reloads the file and fills
' the controls from it, then checks for an update and an alert. Closing saves the settings unless
' an exit path has already set doClose.
Imports System.Data.Odbc
Imports System.Text
Imports System.Data.OleDb
Partial Public Class AccountingLinkMain
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer

    Public common As New Common
    ''' <summary>
    ''' Maps each supported ODBC driver name to its country code. The load handler fills it.
    ''' </summary>
    Public SupportedODBCDrivers As New Specialized.NameValueCollection
    Public thisSupportedODBCDriverNameSaved As String = ""
    Public V11 As Boolean = False
    ''' <summary>
    ''' Matches any single non-digit character, so replacing the matches with "" keeps only the
    ''' digits: "11.2a" becomes "112".
    ''' </summary>
    Public RegexObj As New System.Text.RegularExpressions.Regex("[^0-9]")
    ''' <summary>
    ''' When True, the Closing handler skips its save, so a caller that has already saved can close
    ''' without saving twice.
    ''' </summary>
    Public doClose As Boolean = False
    Public dontUpdate As Boolean = False
    ''' <summary>
    ''' Copied from the splash screen when the form is constructed. The load handler shows it in the
    ''' title and the version label.
    ''' </summary>
    Public LargeRevision As String = splashscreen.LargeRevision
    Public SmallRevision As String = splashscreen.SmallRevision
    Public LargeRevision_toupgrade As String = ""
    Public SmallRevision_toupgrade As String = ""


    Public accountingLinkType As String = "myob"

    ' talreVo and MYOB webtrack and odbc connections and adapotors
    Public m_objOdbcConn As New OdbcConnection
    Public m_objOdbcConn2 As New OdbcConnection
    Public m_objOdbcConn3 As New OdbcConnection
    Public m_objOdbcConn4 As New OdbcConnection
    Public MYOBConnectionDupCheck As New Odbc.OdbcConnection
    Public MYOBConnectionVerify As New OdbcConnection
    Public MYOBConnectionFinanceCharge As New OdbcConnection
    Public MYOBConnectionMissingInvoice As New OdbcConnection
    Public MYOBConnectionUpdate As New OdbcConnection
    Public MYOBConnectionReport As New OdbcConnection
    Public MYOBConnectionUpdateIDs As New OdbcConnection

    Public selected_talrevo_version As String = "0"
    Public talreVoVersionType As String = "0"

    Public url_wiki_manual As String = "http://help.example/?p=56"
    Public url_wiki_setup As String = "http://help.example/?p=56#setup"

    Public newGenODBC As Boolean = False

    Public globalCountry As String = "AU"

    Public lockdown As Boolean = False
    Public debug As Boolean = False

    Public stopme As Boolean = False

    Public selectedCompany As String = ""

    Public filtered As Boolean = False

    Public settingsFileName As String = "myobSettings.ini"
    Public PrintFont As Font = New Font("Arial", 10)

    Public talreVoVersion As New Specialized.NameValueCollection

    'Command Translations from v10 to v11
    Public v11TranslateCommands As New Specialized.NameValueCollection

    ''' <summary>
    ''' Each array has an upper bound of 0, so each starts with one slot holding Nothing.
    ''' </summary>
    Public exportClientLines(0) As String
    Public exportClientLines2(0) As String

    Public exportSupplierLines(0) As String
    Public exportSupplierLines2(0) As String

    Public exportEmployeetLines(0) As String
    Public exportEmployeetLines2(0) As String

    Public clientIDs As New ArrayList
    Public supplierIDs As New ArrayList
    Public contractorIDs As New ArrayList
    Public employeeIDs As New ArrayList
    Public invoiceIDs As New ArrayList

    Public postclientIDs As New ArrayList
    Public postsupplierIDs As New ArrayList
    Public postcontractorIDs As New ArrayList
    Public postemployeeIDs As New ArrayList
    Public postinvoiceIDs As New ArrayList

    Private thisStopwatch As New Stopwatch
    Private thisTimer As New System.Windows.Forms.Timer
    Private totalTimeUpdateBGWorker As New System.ComponentModel.BackgroundWorker

    Public hold_talrevo_user As String = ""
    Public hold_talrevo_pass As String = ""
    Public hold_Host As String = ""
    Public simPROlite_webaddress As String = "https://lite-uk.example"
    Public simPROstreamline_webaddress As String = "https://online.example"

    Public set_for As String = "E"
    ''' <summary>
    ''' Upper bound 100, so these arrays have 101 slots, indexed 0 to 100.
    ''' </summary>
    Public company_ID_Array(100) As String
    Public company_Name(100) As String
    Public simprolite_ID As String = ""
    Public program_files = My.Computer.FileSystem.SpecialDirectories.ProgramFiles

    Private inputTitle As String = "Please enter your talreVo password"

    Public flag_client As Boolean = True
    Public flag_supinv As Boolean = True
    Public flag_con As Boolean = True
    Public flag_invoice As Boolean = True
    Public flag_payment As Boolean = True
    Public flag_job As Boolean = True
    Public flag_sup As Boolean = True
    Public flag_coninv As Boolean = True
    Public talrevo_changed As Boolean = True
    Public txttoadd As String = ""
    Public tab As String = "     "
    Public display_payment_count As Integer = 0
    Public inv_journal_track As String = ""

    ''' <summary>
    ''' Maps each record kind, such as "Clients", to its request name. The load handler fills it.
    ''' </summary>
    Public xmlRequests As New Dictionary(Of String, String)

    Public xml_client As String = ""
    Public xml_supplier As String = ""
    Public xml_employee As String = ""
    Public xml_contractor As String = ""
    Public xml_invoices As String = ""
    Public xml_payments As String = ""
    Public xml_supinv As String = ""
    Public xml_coninv As String = ""
    Public xml_jobs As String = ""
    Public xml_journal As String = ""

    Public xml_client_count As Integer = 0
    Public xml_supplier_count As Integer = 0
    Public xml_employee_count As Integer = 0
    Public xml_jobs_count As Integer = 0
    Public xml_contractor_count As Integer = 0
    Public xml_invoices_count As Integer = 0
    Public xml_payments_count As Integer = 0
    Public xml_supinv_count As Integer = 0
    Public xml_coninv_count As Integer = 0
    Public xml_journal_count As Integer = 0

    Public invoice_lines_count As Integer = 0
    Private all_missing_invoices(0) As String
    Private all_missing_clients(0) As String


    ''' <summary>
    ''' Reads the settings file into parsedData, which the iniLoad calls in the load handler read.
    ''' </summary>
    Public parser As New IniParser.FileIniDataParser

    Public appDataPath As String = ""
    Public settingsPath As String = ""

    Public isMultiHost As Boolean = False
    Public hostKeys As New ArrayList

    Public tempSelectedCompany As String = ""

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Sets the paths and the request-name tables, creates or loads the INI settings, runs the
    ''' first-run wizard and the migration of legacy settings, fills the proxy, the host list and the saved
    ''' settings, restores the lock-down, then checks for an update and the server's alert message.
    ''' </summary>
    Private Sub AccountingLinkMain_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Registered first so that exceptions thrown by the later load steps reach this handler.
        AddHandler AppDomain.CurrentDomain.UnhandledException, AddressOf common.UnhandledExceptionEventRaised
        Application.AddMessageFilter(New PasswordPromptFilter())
        path = common.get_path()
        ' Runs the roaming checkbox handler before the next line applies the saved value.
        ' settingsPath starts empty, and the log and settings paths below are built from it.
        CheckBox2_CheckedChanged_2(cb_roaming, e)
        cb_roaming.Checked = common.iniLoad("VERSION", "UseRoamingSettings").ToString.ToLower = "true"
        Log_file_Dir = settingsPath & "\Logs\"
        ' CreateDirectory does nothing if the folder already exists, so this is harmless on later
        ' runs.
        IO.Directory.CreateDirectory(Log_file_Dir)
        is64BitProcess = Environment.Is64BitProcess
        is64BitOperatingSystem = Environment.Is64BitOperatingSystem
        ' The advanced tab is taken out of the tab control but kept in TempTab, so it can be added
        ' back later.
        TempTab = tabAdvanced
        DataTab.TabPages.Remove(TempTab)
        Me.Text = "MYOB Accounting Link - Version " & LargeRevision & "." & SmallRevision
        lbl_version_main.Text = "Version: " & LargeRevision & "." & SmallRevision

        ' Each kind of record as the loads and searches name it, its v11 command prefix and its v10 request.
        For Each request As String() In {
                New String() {"Clients", "AccRecContact", "RequestClients"},
                New String() {"Suppliers", "AccPayContact", "RequestSuppliers"},
                New String() {"Employees", "Employee", "RequestEmployees"},
                New String() {"Contractors", "AccPayContact", "RequestContractors"},
                New String() {"Jobs", "Job", "RequestJobs"},
                New String() {"Invoices", "AccRecInvoice", "RequestClientInvoices"},
                New String() {"Payments", "AccRecPayment", "RequestClientPayments"},
                New String() {"Supplier Invoices", "AccPayInvoice", "RequestSupplierInvoices"},
                New String() {"Contractor Invoices", "AccPayInvoice", "RequestContractorInvoices"},
                New String() {"Supplier Credits", "AccPayInvoice", "RequestSupplierCredits"},
                New String() {"Inventory Journals", "InventoryJournal", "RequestInventoryJournals"}}
            ' Dictionary.Add throws on a repeated key, so the names in the list above must stay
            ' unique. One name can share a v11 prefix with others, as AccPayInvoice does for
            ' three. Example: "Invoices" adds "AccRecInvoice" here and "RequestClientInvoices" to
            ' xmlRequests.
            v11TranslateCommands.Add(request(0), request(1))
            xmlRequests.Add(request(0), request(2))
        Next
        ' The ODBC drivers myobCS knows, with their country.
        For Each driver As String In {"MYOB_ODBC|AU", "MYOB_ODBC_AU7|AU", "MYOAU0801|AU", "MYOAU0901|AU", "MYOAU1001|AU", "MYONZ0801|NZ", "MYONZ0901|NZ", "MYOB_AccountRight_2011|AU"}
            ' Splitting on '|' turns "MYONZ0801|NZ" into the key "MYONZ0801" and the value "NZ".
            ' The dropdown lists the names in array order.
            SupportedODBCDrivers.Add(driver.Split("|"c)(0), driver.Split("|"c)(1))
            sb_forceODBCVersion.Items.Add(driver.Split("|"c)(0))
        Next

        ' With no settings file, the data starts empty and buildBlankIniFile runs instead.
        If IO.File.Exists(settingsPath & "\" & settingsFileName) Then
            parsedData = parser.LoadFile(settingsPath & "\" & settingsFileName)
        Else
            parsedData = New IniData()
            buildBlankIniFile()
        End If
        ' The setup wizard runs only when checkRunOnce returns False.
        If Not common.checkRunOnce() Then run_setup_wizard()

        ' Legacy settings are imported only when this registry key exists.
        If Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\talreVo_MYOB_AL") IsNot Nothing Then loadRegistrySettings()
        If IO.File.Exists(path & "\burgercranker.ini") Then
            process_ini_file()
            ' selectedCompany is a String, so the 0 is stored as "0" before the settings are
            ' saved.
            selectedCompany = 0
            save_talrevoMYOBsettings(True)
        End If
        clean_program_files()
        clean_old_files()
        check_exe_name()
        rename_ini_old()
        rename_multicompany_old()
        check_dependant_files()

        ' Reloaded from disk so that every value read below reflects what the setup, migration and
        ' cleanup steps left in the file, not the copy loaded earlier.
        parsedData = parser.LoadFile(settingsPath & "\" & settingsFileName)
        ' Debug turns on only for the exact value "1".
        debug = common.iniLoad("DEBUG", "ON") = "1"
        txt_proxy.Text = common.iniLoad("PROXY", "SERVER")
        txt_proxyport.Text = common.iniLoad("PROXY", "PORT")
        txt_proxyUN.Text = common.iniLoad("PROXY", "UN")
        ' The proxy password is stored encrypted and decrypted here before it is shown.
        txt_proxyPass.Text = Crypto.Decrypt(common.iniLoad("PROXY", "PASS"), "YOUR_ENCRYPTION_KEY")
        ' Needs exactly lowercase "true". By contrast, the ODBC-force flag two lines down is
        ' lowercased first, so "True" is accepted there but not here.
        cb_proxy.Checked = common.iniLoad("PROXY", "ON") = "true"
        sb_forceODBCVersion.SelectedItem = common.iniLoad("VERSION", "ODBCForce")
        cb_forceODBCVersion.Checked = common.iniLoad("VERSION", "UseODBCForce").ToString.ToLower = "true"
        ' AndAlso skips indexing the HOSTS section when it is missing, and the dropdown is filled
        ' only when the section has at least one key.
        If parsedData.Sections.ContainsSection("HOSTS") AndAlso parsedData("HOSTS").Count > 0 Then common.fillMultiHostDropdown()
        read_talrevo_MYOB_settings(True, False, True)
        ' Lock-down is restored after every setting has been read, so it applies to controls that
        ' already hold their values.
        If common.iniLoad("VERSION", "LOCKDOWN") = "true" Then LockMeDown(True)

        ' The update check runs before the alert box, so any update happens before the alert is
        ' shown.
        If autoupdate_required() Then Auto_Update()
        showAlertBox()
    End Sub

    ''' <summary>
    ''' A close that no exit button asked for (the window's close box) saves the settings as the
    ''' exit buttons do.
    ''' </summary>
    Private Sub AccountingLinkMain_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' A close with doClose still False, such as from the window's close box, saves the
        ' settings as the exit paths do.
        If Not doClose Then save_talrevoMYOBsettings(True)
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Disposes the designer's component container when disposing is True, then lets the base
        ' form release its own resources.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
End Class
