Imports System.Data.OleDb
Imports System.Text.RegularExpressions
Imports System.Security.Cryptography.X509Certificates
Imports System.Net.Security
Imports System.Net.Mail
Imports System.Security.Cryptography
Imports Newtonsoft.Json

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Search_Data
    Inherits System.Windows.Forms.Form

    Public xml_save As String
    ''' <summary>
    ''' Shared by Search_Data_Load, which appends a day-month-year string to it, and clear_all,
    ''' which overwrites it with the current time as text, so its format depends on which of the two
    ''' ran last.
    ''' </summary>
    Public today As String
    ''' <summary>
    ''' Declared with upper bound 0, so each array starts with one element.
    ''' </summary>
    Public talreVo_XML(0) As String
    ''' <summary>
    ''' Also declared with upper bound 0, so it starts with a single element holding Nothing.
    ''' </summary>
    Public XML_Identifier(0) As String
    Public data_count As Integer = 0
    Public thismod As Integer = 1
    Public datatotalcount As Integer = 1

    ''' <summary>
    ''' Matches any single character that is not a digit 0 to 9.
    ''' </summary>
    Public RegexObj As New Regex("[^0-9]")

    ''' <summary>
    ''' Created along with the form, so each Search_Data instance holds its own Common object.
    ''' </summary>
    Public common As New Common

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' components is created in InitializeComponent, and the Nothing check covers a dispose
        ' before that has run; the container is released only when disposing is True.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base dispose runs in both cases, so the form's controls and window handle are
        ' released whether or not components existed.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Search_Data))
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.txt_search = New System.Windows.Forms.TextBox()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.dtp_date2 = New System.Windows.Forms.DateTimePicker()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button19 = New System.Windows.Forms.Button()
        Me.Button18 = New System.Windows.Forms.Button()
        Me.gb_searchOptions = New System.Windows.Forms.GroupBox()
        Me.rb_endWith = New System.Windows.Forms.RadioButton()
        Me.rb_startsWith = New System.Windows.Forms.RadioButton()
        Me.rb_contains = New System.Windows.Forms.RadioButton()
        Me.rb_exact = New System.Windows.Forms.RadioButton()
        Me.lbl_searhNote = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cb_search = New MYOBenterprise.EnableItemComboBox()
        Me.dtp_date1 = New System.Windows.Forms.DateTimePicker()
        Me.lbl_multiSearchNote = New System.Windows.Forms.Label()
        Me.gb_searchOptions.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.White
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(88, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(4, 11)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(567, 26)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Search talreVo for specific data"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label22.ForeColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(88, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label22.Location = New System.Drawing.Point(23, 43)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(193, 16)
        Me.Label22.TabIndex = 93
        Me.Label22.Text = "1) Choose data type to find"
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label32.ForeColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(88, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label32.Location = New System.Drawing.Point(23, 102)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(176, 16)
        Me.Label32.TabIndex = 95
        Me.Label32.Text = "2) Enter a Client number "
        Me.Label32.Visible = False
        '
        'txt_search
        '
        Me.txt_search.Location = New System.Drawing.Point(45, 127)
        Me.txt_search.Name = "txt_search"
        Me.txt_search.Size = New System.Drawing.Size(376, 20)
        Me.txt_search.TabIndex = 96
        '
        'Label33
        '
        Me.Label33.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label33.Location = New System.Drawing.Point(239, 127)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(18, 20)
        Me.Label33.TabIndex = 99
        Me.Label33.Text = "to"
        Me.Label33.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label33.Visible = False
        '
        'dtp_date2
        '
        Me.dtp_date2.AllowDrop = True
        Me.dtp_date2.CustomFormat = "dd/MM/yyyy"
        Me.dtp_date2.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtp_date2.Location = New System.Drawing.Point(266, 127)
        Me.dtp_date2.MinDate = New Date(1900, 1, 1, 0, 0, 0, 0)
        Me.dtp_date2.Name = "dtp_date2"
        Me.dtp_date2.Size = New System.Drawing.Size(155, 20)
        Me.dtp_date2.TabIndex = 98
        Me.dtp_date2.Value = New Date(2010, 5, 13, 0, 0, 0, 0)
        Me.dtp_date2.Visible = False
        '
        'Label34
        '
        Me.Label34.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label34.Location = New System.Drawing.Point(35, 127)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(47, 20)
        Me.Label34.TabIndex = 100
        Me.Label34.Text = "From"
        Me.Label34.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label34.Visible = False
        '
        'Button3
        '
        Me.Button3.BackColor = System.Drawing.Color.White
        Me.Button3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button3.Image = My.Resources.Resources.search_data1
        Me.Button3.ImageAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Button3.Location = New System.Drawing.Point(447, 88)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(144, 143)
        Me.Button3.TabIndex = 101
        Me.Button3.UseVisualStyleBackColor = False
        '
        'Button19
        '
        Me.Button19.BackColor = System.Drawing.Color.White
        Me.Button19.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button19.Image = My.Resources.Resources._exit
        Me.Button19.Location = New System.Drawing.Point(521, 12)
        Me.Button19.Name = "Button19"
        Me.Button19.Size = New System.Drawing.Size(70, 70)
        Me.Button19.TabIndex = 66
        Me.Button19.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Button19.UseVisualStyleBackColor = False
        '
        'Button18
        '
        Me.Button18.BackColor = System.Drawing.Color.White
        Me.Button18.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button18.Image = My.Resources.Resources.help
        Me.Button18.Location = New System.Drawing.Point(445, 12)
        Me.Button18.Name = "Button18"
        Me.Button18.Size = New System.Drawing.Size(70, 70)
        Me.Button18.TabIndex = 65
        Me.Button18.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Button18.UseVisualStyleBackColor = False
        Me.Button18.Visible = False
        '
        'gb_searchOptions
        '
        Me.gb_searchOptions.Controls.Add(Me.rb_endWith)
        Me.gb_searchOptions.Controls.Add(Me.rb_startsWith)
        Me.gb_searchOptions.Controls.Add(Me.rb_contains)
        Me.gb_searchOptions.Controls.Add(Me.rb_exact)
        Me.gb_searchOptions.Location = New System.Drawing.Point(26, 156)
        Me.gb_searchOptions.Name = "gb_searchOptions"
        Me.gb_searchOptions.Size = New System.Drawing.Size(200, 66)
        Me.gb_searchOptions.TabIndex = 104
        Me.gb_searchOptions.TabStop = False
        Me.gb_searchOptions.Text = "Search Options"
        Me.gb_searchOptions.Visible = False
        '
        'rb_endWith
        '
        Me.rb_endWith.AutoSize = True
        Me.rb_endWith.Location = New System.Drawing.Point(113, 42)
        Me.rb_endWith.Name = "rb_endWith"
        Me.rb_endWith.Size = New System.Drawing.Size(74, 17)
        Me.rb_endWith.TabIndex = 3
        Me.rb_endWith.Text = "Ends With"
        Me.rb_endWith.UseVisualStyleBackColor = True
        '
        'rb_startsWith
        '
        Me.rb_startsWith.AutoSize = True
        Me.rb_startsWith.Location = New System.Drawing.Point(113, 19)
        Me.rb_startsWith.Name = "rb_startsWith"
        Me.rb_startsWith.Size = New System.Drawing.Size(77, 17)
        Me.rb_startsWith.TabIndex = 2
        Me.rb_startsWith.Text = "Starts With"
        Me.rb_startsWith.UseVisualStyleBackColor = True
        '
        'rb_contains
        '
        Me.rb_contains.AutoSize = True
        Me.rb_contains.Checked = True
        Me.rb_contains.Location = New System.Drawing.Point(12, 42)
        Me.rb_contains.Name = "rb_contains"
        Me.rb_contains.Size = New System.Drawing.Size(66, 17)
        Me.rb_contains.TabIndex = 1
        Me.rb_contains.TabStop = True
        Me.rb_contains.Text = "Contains"
        Me.rb_contains.UseVisualStyleBackColor = True
        '
        'rb_exact
        '
        Me.rb_exact.AutoSize = True
        Me.rb_exact.Location = New System.Drawing.Point(12, 19)
        Me.rb_exact.Name = "rb_exact"
        Me.rb_exact.Size = New System.Drawing.Size(85, 17)
        Me.rb_exact.TabIndex = 0
        Me.rb_exact.Text = "Exact Match"
        Me.rb_exact.UseVisualStyleBackColor = True
        '
        'lbl_searhNote
        '
        Me.lbl_searhNote.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_searhNote.ForeColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(88, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lbl_searhNote.Location = New System.Drawing.Point(239, 162)
        Me.lbl_searhNote.Name = "lbl_searhNote"
        Me.lbl_searhNote.Size = New System.Drawing.Size(182, 60)
        Me.lbl_searhNote.TabIndex = 105
        Me.lbl_searhNote.Text = "Note: Search is case insensitive"
        Me.lbl_searhNote.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ToolTip1.SetToolTip(Me.lbl_searhNote, "An underscore (_) in pattern stands for (matches) any single character; a percent" & _
        " sign (%) matches any string of zero or more characters.")
        Me.lbl_searhNote.Visible = False
        '
        'cb_search
        '
        Me.cb_search.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_search.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cb_search.FormattingEnabled = True
        Me.cb_search.Items.AddRange(New Object() {"Client by Name", "Employee by Name", "Supplier by Name", "Contractor by Name", "Invoice by Number", "Invoice by Date Range", "Payment by Number", "Payment by Date Range", "Supplier Invoice by Number", "Supplier Invoice by Date Range", "Supplier Credit by Number", "Supplier Credit by Date Range", "Job Number", "Job by Date Range", "Contractor Invoice (Receipt) by Number", "Contractor Invoice (Receipt) by Date Range"})
        Me.cb_search.Location = New System.Drawing.Point(48, 65)
        Me.cb_search.Name = "cb_search"
        Me.cb_search.Size = New System.Drawing.Size(376, 28)
        Me.cb_search.TabIndex = 103
        '
        'dtp_date1
        '
        Me.dtp_date1.AllowDrop = True
        Me.dtp_date1.CustomFormat = "dd/MM/yyyy"
        Me.dtp_date1.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtp_date1.Location = New System.Drawing.Point(77, 127)
        Me.dtp_date1.MinDate = New Date(1900, 1, 1, 0, 0, 0, 0)
        Me.dtp_date1.Name = "dtp_date1"
        Me.dtp_date1.Size = New System.Drawing.Size(155, 20)
        Me.dtp_date1.TabIndex = 97
        Me.dtp_date1.Value = New Date(2010, 5, 13, 0, 0, 0, 0)
        Me.dtp_date1.Visible = False
        '
        'lbl_multiSearchNote
        '
        Me.lbl_multiSearchNote.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_multiSearchNote.ForeColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(88, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lbl_multiSearchNote.Location = New System.Drawing.Point(18, 155)
        Me.lbl_multiSearchNote.Name = "lbl_multiSearchNote"
        Me.lbl_multiSearchNote.Size = New System.Drawing.Size(413, 81)
        Me.lbl_multiSearchNote.TabIndex = 107
        Me.lbl_multiSearchNote.Text = "Search multiple records by seperating with a | (pipe) symbol." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "eg 123234 | 1231232 | 2342342" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Search for a range of records using the - (hyphen) symbol to" & _
        " specifiy a range." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "eg 12000 - 12010"
        Me.lbl_multiSearchNote.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lbl_multiSearchNote.Visible = False
        '
        'Search_Data
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(608, 245)
        Me.ControlBox = False
        Me.Controls.Add(Me.lbl_multiSearchNote)
        Me.Controls.Add(Me.gb_searchOptions)
        Me.Controls.Add(Me.cb_search)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Label33)
        Me.Controls.Add(Me.dtp_date2)
        Me.Controls.Add(Me.dtp_date1)
        Me.Controls.Add(Me.Label32)
        Me.Controls.Add(Me.Label22)
        Me.Controls.Add(Me.Button19)
        Me.Controls.Add(Me.Button18)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label34)
        Me.Controls.Add(Me.txt_search)
        Me.Controls.Add(Me.lbl_searhNote)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Search_Data"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "talreVo Data Search"
        Me.TopMost = True
        Me.gb_searchOptions.ResumeLayout(False)
        Me.gb_searchOptions.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Button18 As System.Windows.Forms.Button
    Friend WithEvents Button19 As System.Windows.Forms.Button
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents txt_search As System.Windows.Forms.TextBox
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents dtp_date2 As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents Button3 As System.Windows.Forms.Button
    ''' <summary>
    ''' Its items are added in a fixed order in InitializeComponent, and Load selects index 0, so
    ''' reordering the items changes the default search type.
    ''' </summary>
    Friend WithEvents cb_search As MYOBenterprise.EnableItemComboBox
    Friend WithEvents gb_searchOptions As System.Windows.Forms.GroupBox
    Friend WithEvents rb_endWith As System.Windows.Forms.RadioButton
    Friend WithEvents rb_startsWith As System.Windows.Forms.RadioButton
    Friend WithEvents rb_contains As System.Windows.Forms.RadioButton
    Friend WithEvents rb_exact As System.Windows.Forms.RadioButton
    Friend WithEvents lbl_searhNote As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents dtp_date1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents lbl_multiSearchNote As System.Windows.Forms.Label

    ''' <summary>
    ''' The form is hidden, not closed, so the same instance is reused and Load does not run again
    ''' when it is shown next.
    ''' </summary>
    Private Sub Exit_Button(ByVal sender As Object, ByVal e As EventArgs) Handles Button19.Click
        ' The hidden instance keeps its control values for the next show, so the search text and
        ' both dates are reset before hiding.
        clear_all()

        ' Each loaded-count label on the main form is set to the text "0" rather than a number,
        ' since these are Label.Text values.
        My.Forms.AccountingLinkMain.lbl_clients_loaded.Text = "0"
        My.Forms.AccountingLinkMain.lbl_sup_loaded.Text = "0"
        My.Forms.AccountingLinkMain.lbl_emp_loaded.Text = "0"
        My.Forms.AccountingLinkMain.lbl_inv_loaded.Text = "0"
        My.Forms.AccountingLinkMain.lbl_invpay_loaded.Text = "0"
        My.Forms.AccountingLinkMain.lbl_supinv_loaded.Text = "0"
        My.Forms.AccountingLinkMain.lbl_coninv_loaded.Text = "0"
        My.Forms.AccountingLinkMain.lbl_job_loaded.Text = "0"
        My.Forms.AccountingLinkMain.lbl_inventory_loaded.Text = "0"

        ' Data_Exists is a string flag, set here to "No" alongside the zeroed counts.
        My.Forms.AccountingLinkMain.Data_Exists = "No"
        Me.Hide()
    End Sub
    ''' <summary>
    ''' Called by Exit_Button before hiding; it resets only the search text and the two dates,
    ''' leaving cb_search and the radio buttons as they were.
    ''' </summary>
    Public Sub clear_all()

        ' today is a String, so Now is stored as text in the current culture's format and
        ' converted back to a Date when assigned to the pickers below.
        today = Now
        txt_search.Text = ""
        dtp_date1.Value = today
        ' Both ends of the range get the same day, so a range search made right after a reset
        ' covers a single day.
        dtp_date2.Value = today

    End Sub

    Private Sub Search_Data_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Starts on the first entry, "Client by Name".
        cb_search.SelectedIndex = 0


        ' Builds today by appending rather than assigning. On first load today is Nothing, so day
        ' 5 of month 3 gives "05-03-" followed by the four-digit year.
        If Now.Day.ToString().ToString().Length = 1 Then
            today &= "0" & Now.Day.ToString()
        Else
            today &= Now.Day.ToString()
        End If
        ' Each branch adds its own hyphen before the month, so day 17 and month 11 give "17-11-"
        ' before the year.
        If Now.Month.ToString().Length = 1 Then
            today &= "-0" & Now.Month.ToString()
        Else
            today &= "-" & Now.Month.ToString()
        End If
        ' The year is appended without padding, and because of &=, any second run of this code
        ' would add a second date after the first.
        today &= "-" & Now.Year.ToString()


    End Sub
    ''' <summary>
    ''' The parameters match RemoteCertificateValidationCallback, so it can be passed as that
    ''' delegate; sender, certificate and chain are not examined.
    ''' </summary>
    Private Function ValidateCertificate(ByVal sender As Object, ByVal certificate As X509Certificate, _
                                     ByVal chain As X509Chain, ByVal sslPolicyErrors As SslPolicyErrors) As Boolean
        ' Accepts the server certificate only when there are no SSL policy errors; a name mismatch
        ' or chain problem returns False.
        Return sslPolicyErrors = SslPolicyErrors.None
    End Function

End Class
