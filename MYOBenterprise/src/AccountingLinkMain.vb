Imports talreVo_Core 'Base talreVo - API Functions
Imports System.Xml 'XML Reader and Writer
Imports System.Net 'Web Communication Functions
Imports System.Text 'Encoding Modes
Imports System.IO 'Import and Export
Imports System.Data.SqlClient 'SQL Client Functions
Imports System.Management
Imports System.Globalization.CultureInfo 'Conversion Culture
Imports System.Windows.Forms.VisualStyles.VisualStyleElement 'Tab Formatting
Imports System.Text.RegularExpressions 'Text Replacement
Imports System.Collections

'MYOB Related Assemblies
Imports System.Data.Odbc 'MYOB Integration using an Open Database Connection

Imports System.Net.Mail 'Allows access to the MailMessage Class
Imports System.Math 'Math functions etc..
Imports System.Object
Imports Microsoft.Win32 'Registry Read Write and Use

Imports System.Security.Permissions
Imports System.ComponentModel 'BackgroundWorker Thread
Imports System.Threading
Imports Newtonsoft.Json.JsonConvert
Imports IniParser
Imports IniParser.Model

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class AccountingLinkMain
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Every control field is WithEvents. Assigning a new instance to one moves its Handles-clause
    ''' handlers to the new object and detaches them from the old one.
    ''' </summary>
    Friend WithEvents btn_post_data As System.Windows.Forms.Button
    Friend WithEvents DataTab As System.Windows.Forms.TabControl
    Friend WithEvents tabMain As System.Windows.Forms.TabPage
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents lbl_job_loaded As System.Windows.Forms.Label
    Friend WithEvents lbl_supinv_loaded As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents lbl_invpay_loaded As System.Windows.Forms.Label
    Friend WithEvents lbl_inv_loaded As System.Windows.Forms.Label
    Friend WithEvents lbl_emp_loaded As System.Windows.Forms.Label
    Friend WithEvents lbl_sup_loaded As System.Windows.Forms.Label
    Friend WithEvents lbl_clients_loaded As System.Windows.Forms.Label
    Friend WithEvents lbljobs As System.Windows.Forms.Label
    Friend WithEvents lblsupinv As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents lblpay As System.Windows.Forms.Label
    Friend WithEvents lblinv As System.Windows.Forms.Label
    Friend WithEvents lblemp As System.Windows.Forms.Label
    Friend WithEvents lblsup As System.Windows.Forms.Label
    Friend WithEvents lblclients As System.Windows.Forms.Label
    Friend WithEvents tabSetup As System.Windows.Forms.TabPage
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents tabViewData As System.Windows.Forms.TabPage
    Friend WithEvents dgv_view_data As System.Windows.Forms.DataGridView
    Friend WithEvents PrintDialog1 As System.Windows.Forms.PrintDialog
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Friend WithEvents PrintPreviewDialog1 As System.Windows.Forms.PrintPreviewDialog
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents Button15 As System.Windows.Forms.Button
    Friend WithEvents OpenFileDialog2 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents OpenFileDialog3 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents btn_test_connection As System.Windows.Forms.Button
    Friend WithEvents cb_con_inv As System.Windows.Forms.CheckBox
    Friend WithEvents cb_contractors As System.Windows.Forms.CheckBox
    Friend WithEvents cb_jobs As System.Windows.Forms.CheckBox
    Friend WithEvents cb_sup_inv As System.Windows.Forms.CheckBox
    Friend WithEvents cb_payments As System.Windows.Forms.CheckBox
    Friend WithEvents cb_invoices As System.Windows.Forms.CheckBox
    Friend WithEvents cb_employees As System.Windows.Forms.CheckBox
    Friend WithEvents cb_suppliers As System.Windows.Forms.CheckBox
    Friend WithEvents cb_clients As System.Windows.Forms.CheckBox
    Friend WithEvents Label37 As System.Windows.Forms.Label
    Friend WithEvents Label42 As System.Windows.Forms.Label
    Friend WithEvents txt_myob_password As System.Windows.Forms.TextBox
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents txt_myob_username As System.Windows.Forms.TextBox
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents Button12 As System.Windows.Forms.Button
    Friend WithEvents Button11 As System.Windows.Forms.Button
    Friend WithEvents txt_location_of_program_file As System.Windows.Forms.TextBox
    Friend WithEvents txt_location_of_data_file As System.Windows.Forms.TextBox
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents lbl_myob_company_name As System.Windows.Forms.Label
    Friend WithEvents btn_save_settings As System.Windows.Forms.Button
    Friend WithEvents btn_initial_import As System.Windows.Forms.Button
    Friend WithEvents lbl_coninv_loaded As System.Windows.Forms.Label
    Friend WithEvents lblconinv As System.Windows.Forms.Label
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents txt_talrevo_username As System.Windows.Forms.TextBox
    Friend WithEvents txt_talrevo_password As System.Windows.Forms.TextBox
    Friend WithEvents Label118 As System.Windows.Forms.Label
    Friend WithEvents Label119 As System.Windows.Forms.Label
    Friend WithEvents CheckBox11 As System.Windows.Forms.CheckBox
    Friend WithEvents lbl_clients_error As System.Windows.Forms.Label
    Friend WithEvents lbl_coninv_error As System.Windows.Forms.Label
    Friend WithEvents lbl_jobs_error As System.Windows.Forms.Label
    Friend WithEvents lbl_inv_error As System.Windows.Forms.Label
    Friend WithEvents lbl_invpay_error As System.Windows.Forms.Label
    Friend WithEvents btn_filter As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents btn_todaysLogs As System.Windows.Forms.Button
    Friend WithEvents btn_printLogs As System.Windows.Forms.Button
    Friend WithEvents PageSetupDialog1 As System.Windows.Forms.PageSetupDialog
    Friend WithEvents btn_printPreview As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents Label46 As System.Windows.Forms.Label
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents Label45 As System.Windows.Forms.Label
    Friend WithEvents cb_invoice_salesperson As System.Windows.Forms.CheckBox
    Friend WithEvents lbl_talrevo_version As System.Windows.Forms.Label
    Friend WithEvents DataGridViewCheckBoxColumn1 As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents DataGridViewCheckBoxColumn2 As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents cb_load_dependents As System.Windows.Forms.CheckBox
    Friend WithEvents dp_jobs As System.Windows.Forms.DateTimePicker
    Friend WithEvents cb_allow_2011 As System.Windows.Forms.CheckBox
    Friend WithEvents btn_compare_report As System.Windows.Forms.Button
    Friend WithEvents PictureBox4 As System.Windows.Forms.PictureBox
    Friend WithEvents cb_skipAlreadyMatched As System.Windows.Forms.CheckBox
    Friend WithEvents lbl_estimatedTime As System.Windows.Forms.Label
    Friend WithEvents lbl_totalTime As System.Windows.Forms.Label
    Friend WithEvents cb_dosimPROMatch As System.Windows.Forms.CheckBox
    Friend WithEvents btn_keyboardShortcuts As System.Windows.Forms.Button
    Friend WithEvents lbl_test_main As System.Windows.Forms.Label
    Friend WithEvents lbl_test_viewdata As System.Windows.Forms.Label
    Friend WithEvents lbl_test_history As System.Windows.Forms.Label
    Friend WithEvents lbl_test_setup As System.Windows.Forms.Label
    Friend WithEvents cb_cat_tracking As System.Windows.Forms.CheckBox
    Friend WithEvents FolderBrowserDialog2 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents cb_manualPayments As System.Windows.Forms.CheckBox
    Friend WithEvents tb_taxFree As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents tb_taxFreePurchase As System.Windows.Forms.TextBox
    Friend WithEvents Label40 As System.Windows.Forms.Label
    Friend WithEvents tb_taxIncPurchase As System.Windows.Forms.TextBox
    Friend WithEvents Label41 As System.Windows.Forms.Label
    Friend WithEvents Label47 As System.Windows.Forms.Label
    Friend WithEvents sb_forceODBCVersion As System.Windows.Forms.ComboBox
    Friend WithEvents cb_forceODBCVersion As System.Windows.Forms.CheckBox
    Friend WithEvents cb_roaming As System.Windows.Forms.CheckBox

#Disable Warning BC42301 ' XML comment block is not well-formed XML: Strings must be delimited by quotation marks.
    ''' <summary>
    ''' Current Version Number Required For The Primary Version of talreVo.
    ''' i.e. 5
    ''' </summary>
#Enable Warning BC42301 ' XML comment block is not well-formed XML: Strings must be delimited by quotation marks.
#Disable Warning BC42301 ' XML comment block is not well-formed XML: Strings must be delimited by quotation marks.
    ''' <summary>
    ''' Current Version Sub Revision Required For The Secondary Version of talreVo.
    ''' i.e. 50 for v5.50, 50.2 for 5.50.2, etc...
    ''' </summary>
#Enable Warning BC42301 ' XML comment block is not well-formed XML: Strings must be delimited by quotation marks.

    ''' <summary>
    ''' A RegistryKey holds an open handle until Close or Dispose is called on it.
    ''' </summary>
    Private regKey As Microsoft.Win32.RegistryKey
    Private connectionRegKey As Microsoft.Win32.RegistryKey 'registry key
#Disable Warning BC42301 ' XML comment block is not well-formed XML: Strings must be delimited by quotation marks.
    ''' <summary>
    ''' Stores path of MYOB exe
    ''' </summary>
#Enable Warning BC42301 ' XML comment block is not well-formed XML: Strings must be delimited by quotation marks.
    Public myob_exe As String
#Disable Warning BC42301 ' XML comment block is not well-formed XML: Strings must be delimited by quotation marks.
    ''' <summary>
    ''' Stores path of MYOB AE Data file
    ''' </summary>
#Enable Warning BC42301 ' XML comment block is not well-formed XML: Strings must be delimited by quotation marks.
    Public myob_datafile As String
    Public myob_username As String
    Public myob_password As String
    Public myob_company_name As String
    Public odbc_version As String

    Public talrevo_user As String
    Public talrevo_pass As String

    Public UserId As String
    Public Password As String
    Public Host As String
    Public HostID As String

    Public webaddress As String
    Public webaddress2 As String

    Public Data_Exists As String

    Public inv_track_array_counter As Long
    Public import_string As String

    Public path As String
    Public connection_error As String

    Public Log_file_Dir As String
    Public holdLog As String

    Public StringToPrint As String

#Disable Warning BC42301 ' XML comment block is not well-formed XML: Strings must be delimited by quotation marks.
    ''' <summary>
    ''' List of talrevo versions and corresponding XML Schema.
    ''' v11 and above use a native XML schema.
    ''' older versions require a translation process to update XML file to an older schema.
    ''' </summary>
#Enable Warning BC42301 ' XML comment block is not well-formed XML: Strings must be delimited by quotation marks.

#Disable Warning BC42301 ' XML comment block is not well-formed XML: Strings must be delimited by quotation marks.
    ''' <summary>
    ''' List of translation commands to rename fields from older schema to new(v11+) schema.
    ''' </summary>
#Enable Warning BC42301 ' XML comment block is not well-formed XML: Strings must be delimited by quotation marks.

    Public Clients As String
    Public Suppliers As String
    Public Employees As String
    Public Invoices As String
    Public Payments As String
    Public Credits As String
    Public SupplierInv As String
    Public Receipts As String
    Public Jobs As String
    Public Contractors As String
    Public combine_payments As String
    Public logload As String
    Public multi_currency As String
    Public individual As String
    Public blank As String

    ''' <summary>
    ''' A Short holds at most 32,767. Incrementing past that throws OverflowException under VB's
    ''' default integer overflow checks.
    ''' </summary>
    Public company_count As Short
    Public company_ID As String
    Public CompanyIDErrorCheck As String

    Public count_indexes As String
    Public inv_indexes As String
    Public supInv_indexes As String
    Public supPO_indexes As String
    ''' <summary>
    ''' Short range is -32,768 to 32,767 for these two fields as well.
    ''' </summary>
    Public individual_trans As Short
    Public first_page As Short

#Enable Warning BC42301 ' XML comment block is not well-formed XML: Strings must be delimited by quotation marks.
    ''' <summary>
    ''' BackgroundWorker Thread that Tests MYOB Connection
    ''' </summary>
#Enable Warning BC42301 ' XML comment block is not well-formed XML: Strings must be delimited by quotation marks.


#Enable Warning BC42301 ' XML comment block is not well-formed XML: Strings must be delimited by quotation marks.
    ''' <summary>
    ''' Type of key to detect
    ''' </summary>
#Enable Warning BC42301 ' XML comment block is not well-formed XML: Strings must be delimited by quotation marks.
    ''' <summary>
    ''' 42 is the character code of '*'. With no As clause, the constant takes the type of its
    ''' value, Integer.
    ''' </summary>
    Const asteriskKeyCode = 42 'button5-asterisk
    'Masking Constants
    Public Const EM_SETPASSWORDCHAR As Integer = &HCC
    ''' <summary>
    ''' WM_CREATE is the Win32 message a window receives while it is being created, before it is
    ''' shown.
    ''' </summary>
    Public Const WM_CREATE As Integer = &H1
    'Variables required by FindWindow and GetWindow Operations
    Dim windowHandle As Integer
    Dim windowHandle2 As Integer
    Dim windowHandle3 As Integer
    ''' <summary>
    ''' With GW_CHILD (5), GetWindow returns the child at the top of the Z order.
    ''' </summary>
    Public Const GW_CHILD As Integer = 5

    Dim returnedPW As String



#Disable Warning BC42301 ' XML comment block is not well-formed XML: Strings must be delimited by quotation marks.
    ''' <summary>
    ''' stores array of XML Requests
    ''' </summary>
#Enable Warning BC42301 ' XML comment block is not well-formed XML: Strings must be delimited by quotation marks.

    Public supplierInv_lines_count As Integer

    Public neexport_count As Integer

    ''' <summary>
    ''' A TabPage referenced here stays alive after being removed from DataTab. It can be added back
    ''' with its controls and their values intact.
    ''' </summary>
    Private TempTab As TabPage

    'For detecting windows version
    Private is64BitProcess As Boolean
    Private is64BitOperatingSystem As Boolean

    Public parsedData As IniData
#Disable Warning BC42301 ' XML comment block is not well-formed XML: Strings must be delimited by quotation marks.
    ''' <summary>
    ''' List of host keys used to differentiate between different saved hosts.
    ''' </summary>
#Enable Warning BC42301 ' XML comment block is not well-formed XML: Strings must be delimited by quotation marks.

End Class
