<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class viewDataTabOptions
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(viewDataTabOptions))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cb_invoice_clientName = New System.Windows.Forms.CheckBox()
        Me.cb_invoice_totalInc = New System.Windows.Forms.CheckBox()
        Me.cb_invoice_totalEx = New System.Windows.Forms.CheckBox()
        Me.cb_invoice_gst = New System.Windows.Forms.CheckBox()
        Me.cb_invoice_date = New System.Windows.Forms.CheckBox()
        Me.cb_invoice_currency = New System.Windows.Forms.CheckBox()
        Me.cb_invoice_category = New System.Windows.Forms.CheckBox()
        Me.cb_invoice_orderNumber = New System.Windows.Forms.CheckBox()
        Me.cb_invoice_jobNo = New System.Windows.Forms.CheckBox()
        Me.nud_invoice_clientName = New System.Windows.Forms.NumericUpDown()
        Me.nud_invoice_gst = New System.Windows.Forms.NumericUpDown()
        Me.nud_invoice_date = New System.Windows.Forms.NumericUpDown()
        Me.nud_invoice_currency = New System.Windows.Forms.NumericUpDown()
        Me.nud_invoice_category = New System.Windows.Forms.NumericUpDown()
        Me.nud_invoice_orderNumber = New System.Windows.Forms.NumericUpDown()
        Me.nud_invoice_jobNo = New System.Windows.Forms.NumericUpDown()
        Me.nud_invoice_totalEx = New System.Windows.Forms.NumericUpDown()
        Me.nud_invoice_totalInc = New System.Windows.Forms.NumericUpDown()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.nud_invoice_dueDate = New System.Windows.Forms.NumericUpDown()
        Me.cb_invoice_dueDate = New System.Windows.Forms.CheckBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.nud_supinvoice_supplierNumber = New System.Windows.Forms.NumericUpDown()
        Me.nud_supinvoice_PONumber = New System.Windows.Forms.NumericUpDown()
        Me.nud_supinvoice_category = New System.Windows.Forms.NumericUpDown()
        Me.nud_supinvoice_currency = New System.Windows.Forms.NumericUpDown()
        Me.nud_supinvoice_totalEx = New System.Windows.Forms.NumericUpDown()
        Me.nud_supinvoice_totalInc = New System.Windows.Forms.NumericUpDown()
        Me.nud_supinvoice_clientName = New System.Windows.Forms.NumericUpDown()
        Me.cb_supinvoice_category = New System.Windows.Forms.CheckBox()
        Me.cb_supinvoice_currency = New System.Windows.Forms.CheckBox()
        Me.cb_supinvoice_totalEx = New System.Windows.Forms.CheckBox()
        Me.cb_supinvoice_totalInc = New System.Windows.Forms.CheckBox()
        Me.cb_supinvoice_PONumber = New System.Windows.Forms.CheckBox()
        Me.cb_supinvoice_supplierNumber = New System.Windows.Forms.CheckBox()
        Me.cb_supinvoice_clientName = New System.Windows.Forms.CheckBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.nud_supinvoice_date = New System.Windows.Forms.NumericUpDown()
        Me.cb_supinvoice_date = New System.Windows.Forms.CheckBox()
        Me.Button1 = New System.Windows.Forms.Button()
        CType(Me.nud_invoice_clientName, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nud_invoice_gst, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nud_invoice_date, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nud_invoice_currency, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nud_invoice_category, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nud_invoice_orderNumber, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nud_invoice_jobNo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nud_invoice_totalEx, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nud_invoice_totalInc, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nud_invoice_dueDate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nud_supinvoice_supplierNumber, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nud_supinvoice_PONumber, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nud_supinvoice_category, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nud_supinvoice_currency, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nud_supinvoice_totalEx, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nud_supinvoice_totalInc, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nud_supinvoice_clientName, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nud_supinvoice_date, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(88, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(3, 10)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(607, 27)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Change Information displayed in the 'Data from talreVo to export' column"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(21, 37)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(113, 17)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Client Invoices"
        '
        'cb_invoice_clientName
        '
        Me.cb_invoice_clientName.AutoSize = True
        Me.cb_invoice_clientName.Checked = True
        Me.cb_invoice_clientName.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cb_invoice_clientName.Location = New System.Drawing.Point(51, 60)
        Me.cb_invoice_clientName.Name = "cb_invoice_clientName"
        Me.cb_invoice_clientName.Size = New System.Drawing.Size(83, 17)
        Me.cb_invoice_clientName.TabIndex = 11
        Me.cb_invoice_clientName.Text = "Client Name"
        Me.cb_invoice_clientName.UseVisualStyleBackColor = True
        '
        'cb_invoice_totalInc
        '
        Me.cb_invoice_totalInc.AutoSize = True
        Me.cb_invoice_totalInc.Checked = True
        Me.cb_invoice_totalInc.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cb_invoice_totalInc.Location = New System.Drawing.Point(51, 83)
        Me.cb_invoice_totalInc.Name = "cb_invoice_totalInc"
        Me.cb_invoice_totalInc.Size = New System.Drawing.Size(137, 17)
        Me.cb_invoice_totalInc.TabIndex = 12
        Me.cb_invoice_totalInc.Text = "Invoice Total (Inc GST)"
        Me.cb_invoice_totalInc.UseVisualStyleBackColor = True
        '
        'cb_invoice_totalEx
        '
        Me.cb_invoice_totalEx.AutoSize = True
        Me.cb_invoice_totalEx.Location = New System.Drawing.Point(51, 106)
        Me.cb_invoice_totalEx.Name = "cb_invoice_totalEx"
        Me.cb_invoice_totalEx.Size = New System.Drawing.Size(134, 17)
        Me.cb_invoice_totalEx.TabIndex = 13
        Me.cb_invoice_totalEx.Text = "Invoice Total (Ex GST)"
        Me.cb_invoice_totalEx.UseVisualStyleBackColor = True
        '
        'cb_invoice_gst
        '
        Me.cb_invoice_gst.AutoSize = True
        Me.cb_invoice_gst.Location = New System.Drawing.Point(51, 129)
        Me.cb_invoice_gst.Name = "cb_invoice_gst"
        Me.cb_invoice_gst.Size = New System.Drawing.Size(125, 17)
        Me.cb_invoice_gst.TabIndex = 14
        Me.cb_invoice_gst.Text = "Invoice GST Amount"
        Me.cb_invoice_gst.UseVisualStyleBackColor = True
        '
        'cb_invoice_date
        '
        Me.cb_invoice_date.AutoSize = True
        Me.cb_invoice_date.Location = New System.Drawing.Point(51, 152)
        Me.cb_invoice_date.Name = "cb_invoice_date"
        Me.cb_invoice_date.Size = New System.Drawing.Size(115, 17)
        Me.cb_invoice_date.TabIndex = 15
        Me.cb_invoice_date.Text = "Invoice Issue Date"
        Me.cb_invoice_date.UseVisualStyleBackColor = True
        '
        'cb_invoice_currency
        '
        Me.cb_invoice_currency.AutoSize = True
        Me.cb_invoice_currency.Location = New System.Drawing.Point(51, 175)
        Me.cb_invoice_currency.Name = "cb_invoice_currency"
        Me.cb_invoice_currency.Size = New System.Drawing.Size(68, 17)
        Me.cb_invoice_currency.TabIndex = 16
        Me.cb_invoice_currency.Text = "Currency"
        Me.cb_invoice_currency.UseVisualStyleBackColor = True
        '
        'cb_invoice_category
        '
        Me.cb_invoice_category.AutoSize = True
        Me.cb_invoice_category.Location = New System.Drawing.Point(51, 198)
        Me.cb_invoice_category.Name = "cb_invoice_category"
        Me.cb_invoice_category.Size = New System.Drawing.Size(68, 17)
        Me.cb_invoice_category.TabIndex = 17
        Me.cb_invoice_category.Text = "Category"
        Me.cb_invoice_category.UseVisualStyleBackColor = True
        '
        'cb_invoice_orderNumber
        '
        Me.cb_invoice_orderNumber.AutoSize = True
        Me.cb_invoice_orderNumber.Location = New System.Drawing.Point(51, 221)
        Me.cb_invoice_orderNumber.Name = "cb_invoice_orderNumber"
        Me.cb_invoice_orderNumber.Size = New System.Drawing.Size(92, 17)
        Me.cb_invoice_orderNumber.TabIndex = 18
        Me.cb_invoice_orderNumber.Text = "Order Number"
        Me.cb_invoice_orderNumber.UseVisualStyleBackColor = True
        '
        'cb_invoice_jobNo
        '
        Me.cb_invoice_jobNo.AutoSize = True
        Me.cb_invoice_jobNo.Location = New System.Drawing.Point(51, 244)
        Me.cb_invoice_jobNo.Name = "cb_invoice_jobNo"
        Me.cb_invoice_jobNo.Size = New System.Drawing.Size(83, 17)
        Me.cb_invoice_jobNo.TabIndex = 19
        Me.cb_invoice_jobNo.Text = "Job Number"
        Me.cb_invoice_jobNo.UseVisualStyleBackColor = True
        '
        'nud_invoice_clientName
        '
        Me.nud_invoice_clientName.Location = New System.Drawing.Point(215, 57)
        Me.nud_invoice_clientName.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.nud_invoice_clientName.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nud_invoice_clientName.Name = "nud_invoice_clientName"
        Me.nud_invoice_clientName.ReadOnly = True
        Me.nud_invoice_clientName.Size = New System.Drawing.Size(47, 20)
        Me.nud_invoice_clientName.TabIndex = 20
        Me.nud_invoice_clientName.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'nud_invoice_gst
        '
        Me.nud_invoice_gst.Location = New System.Drawing.Point(215, 126)
        Me.nud_invoice_gst.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.nud_invoice_gst.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nud_invoice_gst.Name = "nud_invoice_gst"
        Me.nud_invoice_gst.ReadOnly = True
        Me.nud_invoice_gst.Size = New System.Drawing.Size(47, 20)
        Me.nud_invoice_gst.TabIndex = 21
        Me.nud_invoice_gst.Value = New Decimal(New Integer() {4, 0, 0, 0})
        '
        'nud_invoice_date
        '
        Me.nud_invoice_date.Location = New System.Drawing.Point(215, 149)
        Me.nud_invoice_date.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.nud_invoice_date.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nud_invoice_date.Name = "nud_invoice_date"
        Me.nud_invoice_date.ReadOnly = True
        Me.nud_invoice_date.Size = New System.Drawing.Size(47, 20)
        Me.nud_invoice_date.TabIndex = 22
        Me.nud_invoice_date.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'nud_invoice_currency
        '
        Me.nud_invoice_currency.Location = New System.Drawing.Point(215, 172)
        Me.nud_invoice_currency.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.nud_invoice_currency.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nud_invoice_currency.Name = "nud_invoice_currency"
        Me.nud_invoice_currency.ReadOnly = True
        Me.nud_invoice_currency.Size = New System.Drawing.Size(47, 20)
        Me.nud_invoice_currency.TabIndex = 23
        Me.nud_invoice_currency.Value = New Decimal(New Integer() {6, 0, 0, 0})
        '
        'nud_invoice_category
        '
        Me.nud_invoice_category.Location = New System.Drawing.Point(215, 195)
        Me.nud_invoice_category.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.nud_invoice_category.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nud_invoice_category.Name = "nud_invoice_category"
        Me.nud_invoice_category.ReadOnly = True
        Me.nud_invoice_category.Size = New System.Drawing.Size(47, 20)
        Me.nud_invoice_category.TabIndex = 24
        Me.nud_invoice_category.Value = New Decimal(New Integer() {7, 0, 0, 0})
        '
        'nud_invoice_orderNumber
        '
        Me.nud_invoice_orderNumber.Location = New System.Drawing.Point(215, 218)
        Me.nud_invoice_orderNumber.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.nud_invoice_orderNumber.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nud_invoice_orderNumber.Name = "nud_invoice_orderNumber"
        Me.nud_invoice_orderNumber.ReadOnly = True
        Me.nud_invoice_orderNumber.Size = New System.Drawing.Size(47, 20)
        Me.nud_invoice_orderNumber.TabIndex = 25
        Me.nud_invoice_orderNumber.Value = New Decimal(New Integer() {8, 0, 0, 0})
        '
        'nud_invoice_jobNo
        '
        Me.nud_invoice_jobNo.Location = New System.Drawing.Point(215, 241)
        Me.nud_invoice_jobNo.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.nud_invoice_jobNo.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nud_invoice_jobNo.Name = "nud_invoice_jobNo"
        Me.nud_invoice_jobNo.ReadOnly = True
        Me.nud_invoice_jobNo.Size = New System.Drawing.Size(47, 20)
        Me.nud_invoice_jobNo.TabIndex = 26
        Me.nud_invoice_jobNo.Value = New Decimal(New Integer() {9, 0, 0, 0})
        '
        'nud_invoice_totalEx
        '
        Me.nud_invoice_totalEx.Location = New System.Drawing.Point(215, 103)
        Me.nud_invoice_totalEx.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.nud_invoice_totalEx.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nud_invoice_totalEx.Name = "nud_invoice_totalEx"
        Me.nud_invoice_totalEx.ReadOnly = True
        Me.nud_invoice_totalEx.Size = New System.Drawing.Size(47, 20)
        Me.nud_invoice_totalEx.TabIndex = 27
        Me.nud_invoice_totalEx.Value = New Decimal(New Integer() {3, 0, 0, 0})
        '
        'nud_invoice_totalInc
        '
        Me.nud_invoice_totalInc.Location = New System.Drawing.Point(215, 80)
        Me.nud_invoice_totalInc.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.nud_invoice_totalInc.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nud_invoice_totalInc.Name = "nud_invoice_totalInc"
        Me.nud_invoice_totalInc.ReadOnly = True
        Me.nud_invoice_totalInc.Size = New System.Drawing.Size(47, 20)
        Me.nud_invoice_totalInc.TabIndex = 28
        Me.nud_invoice_totalInc.Value = New Decimal(New Integer() {2, 0, 0, 0})
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(212, 37)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(50, 17)
        Me.Label3.TabIndex = 29
        Me.Label3.Text = "Order"
        '
        'nud_invoice_dueDate
        '
        Me.nud_invoice_dueDate.Location = New System.Drawing.Point(215, 264)
        Me.nud_invoice_dueDate.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.nud_invoice_dueDate.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nud_invoice_dueDate.Name = "nud_invoice_dueDate"
        Me.nud_invoice_dueDate.ReadOnly = True
        Me.nud_invoice_dueDate.Size = New System.Drawing.Size(47, 20)
        Me.nud_invoice_dueDate.TabIndex = 31
        Me.nud_invoice_dueDate.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'cb_invoice_dueDate
        '
        Me.cb_invoice_dueDate.AutoSize = True
        Me.cb_invoice_dueDate.Location = New System.Drawing.Point(51, 267)
        Me.cb_invoice_dueDate.Name = "cb_invoice_dueDate"
        Me.cb_invoice_dueDate.Size = New System.Drawing.Size(72, 17)
        Me.cb_invoice_dueDate.TabIndex = 30
        Me.cb_invoice_dueDate.Text = "Due Date"
        Me.cb_invoice_dueDate.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(548, 37)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(50, 17)
        Me.Label4.TabIndex = 51
        Me.Label4.Text = "Order"
        '
        'nud_supinvoice_supplierNumber
        '
        Me.nud_supinvoice_supplierNumber.Location = New System.Drawing.Point(550, 80)
        Me.nud_supinvoice_supplierNumber.Maximum = New Decimal(New Integer() {8, 0, 0, 0})
        Me.nud_supinvoice_supplierNumber.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nud_supinvoice_supplierNumber.Name = "nud_supinvoice_supplierNumber"
        Me.nud_supinvoice_supplierNumber.ReadOnly = True
        Me.nud_supinvoice_supplierNumber.Size = New System.Drawing.Size(47, 20)
        Me.nud_supinvoice_supplierNumber.TabIndex = 50
        Me.nud_supinvoice_supplierNumber.Value = New Decimal(New Integer() {2, 0, 0, 0})
        '
        'nud_supinvoice_PONumber
        '
        Me.nud_supinvoice_PONumber.Location = New System.Drawing.Point(550, 103)
        Me.nud_supinvoice_PONumber.Maximum = New Decimal(New Integer() {8, 0, 0, 0})
        Me.nud_supinvoice_PONumber.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nud_supinvoice_PONumber.Name = "nud_supinvoice_PONumber"
        Me.nud_supinvoice_PONumber.ReadOnly = True
        Me.nud_supinvoice_PONumber.Size = New System.Drawing.Size(47, 20)
        Me.nud_supinvoice_PONumber.TabIndex = 49
        Me.nud_supinvoice_PONumber.Value = New Decimal(New Integer() {3, 0, 0, 0})
        '
        'nud_supinvoice_category
        '
        Me.nud_supinvoice_category.Location = New System.Drawing.Point(550, 195)
        Me.nud_supinvoice_category.Maximum = New Decimal(New Integer() {8, 0, 0, 0})
        Me.nud_supinvoice_category.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nud_supinvoice_category.Name = "nud_supinvoice_category"
        Me.nud_supinvoice_category.ReadOnly = True
        Me.nud_supinvoice_category.Size = New System.Drawing.Size(47, 20)
        Me.nud_supinvoice_category.TabIndex = 46
        Me.nud_supinvoice_category.Value = New Decimal(New Integer() {7, 0, 0, 0})
        '
        'nud_supinvoice_currency
        '
        Me.nud_supinvoice_currency.Location = New System.Drawing.Point(550, 172)
        Me.nud_supinvoice_currency.Maximum = New Decimal(New Integer() {8, 0, 0, 0})
        Me.nud_supinvoice_currency.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nud_supinvoice_currency.Name = "nud_supinvoice_currency"
        Me.nud_supinvoice_currency.ReadOnly = True
        Me.nud_supinvoice_currency.Size = New System.Drawing.Size(47, 20)
        Me.nud_supinvoice_currency.TabIndex = 45
        Me.nud_supinvoice_currency.Value = New Decimal(New Integer() {6, 0, 0, 0})
        '
        'nud_supinvoice_totalEx
        '
        Me.nud_supinvoice_totalEx.Location = New System.Drawing.Point(550, 149)
        Me.nud_supinvoice_totalEx.Maximum = New Decimal(New Integer() {8, 0, 0, 0})
        Me.nud_supinvoice_totalEx.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nud_supinvoice_totalEx.Name = "nud_supinvoice_totalEx"
        Me.nud_supinvoice_totalEx.ReadOnly = True
        Me.nud_supinvoice_totalEx.Size = New System.Drawing.Size(47, 20)
        Me.nud_supinvoice_totalEx.TabIndex = 44
        Me.nud_supinvoice_totalEx.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'nud_supinvoice_totalInc
        '
        Me.nud_supinvoice_totalInc.Location = New System.Drawing.Point(550, 126)
        Me.nud_supinvoice_totalInc.Maximum = New Decimal(New Integer() {8, 0, 0, 0})
        Me.nud_supinvoice_totalInc.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nud_supinvoice_totalInc.Name = "nud_supinvoice_totalInc"
        Me.nud_supinvoice_totalInc.ReadOnly = True
        Me.nud_supinvoice_totalInc.Size = New System.Drawing.Size(47, 20)
        Me.nud_supinvoice_totalInc.TabIndex = 43
        Me.nud_supinvoice_totalInc.Value = New Decimal(New Integer() {4, 0, 0, 0})
        '
        'nud_supinvoice_clientName
        '
        Me.nud_supinvoice_clientName.Location = New System.Drawing.Point(550, 57)
        Me.nud_supinvoice_clientName.Maximum = New Decimal(New Integer() {8, 0, 0, 0})
        Me.nud_supinvoice_clientName.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nud_supinvoice_clientName.Name = "nud_supinvoice_clientName"
        Me.nud_supinvoice_clientName.ReadOnly = True
        Me.nud_supinvoice_clientName.Size = New System.Drawing.Size(47, 20)
        Me.nud_supinvoice_clientName.TabIndex = 42
        Me.nud_supinvoice_clientName.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'cb_supinvoice_category
        '
        Me.cb_supinvoice_category.AutoSize = True
        Me.cb_supinvoice_category.Location = New System.Drawing.Point(329, 198)
        Me.cb_supinvoice_category.Name = "cb_supinvoice_category"
        Me.cb_supinvoice_category.Size = New System.Drawing.Size(68, 17)
        Me.cb_supinvoice_category.TabIndex = 39
        Me.cb_supinvoice_category.Text = "Category"
        Me.cb_supinvoice_category.UseVisualStyleBackColor = True
        '
        'cb_supinvoice_currency
        '
        Me.cb_supinvoice_currency.AutoSize = True
        Me.cb_supinvoice_currency.Location = New System.Drawing.Point(329, 175)
        Me.cb_supinvoice_currency.Name = "cb_supinvoice_currency"
        Me.cb_supinvoice_currency.Size = New System.Drawing.Size(177, 17)
        Me.cb_supinvoice_currency.TabIndex = 38
        Me.cb_supinvoice_currency.Text = "Currency (Supplier Invoice Only)"
        Me.cb_supinvoice_currency.UseVisualStyleBackColor = True
        '
        'cb_supinvoice_totalEx
        '
        Me.cb_supinvoice_totalEx.AutoSize = True
        Me.cb_supinvoice_totalEx.Location = New System.Drawing.Point(329, 152)
        Me.cb_supinvoice_totalEx.Name = "cb_supinvoice_totalEx"
        Me.cb_supinvoice_totalEx.Size = New System.Drawing.Size(96, 17)
        Me.cb_supinvoice_totalEx.TabIndex = 37
        Me.cb_supinvoice_totalEx.Text = "Total (Ex GST)"
        Me.cb_supinvoice_totalEx.UseVisualStyleBackColor = True
        '
        'cb_supinvoice_totalInc
        '
        Me.cb_supinvoice_totalInc.AutoSize = True
        Me.cb_supinvoice_totalInc.Checked = True
        Me.cb_supinvoice_totalInc.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cb_supinvoice_totalInc.Location = New System.Drawing.Point(329, 129)
        Me.cb_supinvoice_totalInc.Name = "cb_supinvoice_totalInc"
        Me.cb_supinvoice_totalInc.Size = New System.Drawing.Size(99, 17)
        Me.cb_supinvoice_totalInc.TabIndex = 36
        Me.cb_supinvoice_totalInc.Text = "Total (Inc GST)"
        Me.cb_supinvoice_totalInc.UseVisualStyleBackColor = True
        '
        'cb_supinvoice_PONumber
        '
        Me.cb_supinvoice_PONumber.AutoSize = True
        Me.cb_supinvoice_PONumber.Checked = True
        Me.cb_supinvoice_PONumber.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cb_supinvoice_PONumber.Location = New System.Drawing.Point(329, 106)
        Me.cb_supinvoice_PONumber.Name = "cb_supinvoice_PONumber"
        Me.cb_supinvoice_PONumber.Size = New System.Drawing.Size(81, 17)
        Me.cb_supinvoice_PONumber.TabIndex = 35
        Me.cb_supinvoice_PONumber.Text = "PO Number"
        Me.cb_supinvoice_PONumber.UseVisualStyleBackColor = True
        '
        'cb_supinvoice_supplierNumber
        '
        Me.cb_supinvoice_supplierNumber.AutoSize = True
        Me.cb_supinvoice_supplierNumber.Checked = True
        Me.cb_supinvoice_supplierNumber.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cb_supinvoice_supplierNumber.Location = New System.Drawing.Point(329, 83)
        Me.cb_supinvoice_supplierNumber.Name = "cb_supinvoice_supplierNumber"
        Me.cb_supinvoice_supplierNumber.Size = New System.Drawing.Size(202, 17)
        Me.cb_supinvoice_supplierNumber.TabIndex = 34
        Me.cb_supinvoice_supplierNumber.Text = "Supplier / Contractor Invoice Number"
        Me.cb_supinvoice_supplierNumber.UseVisualStyleBackColor = True
        '
        'cb_supinvoice_clientName
        '
        Me.cb_supinvoice_clientName.AutoSize = True
        Me.cb_supinvoice_clientName.Checked = True
        Me.cb_supinvoice_clientName.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cb_supinvoice_clientName.Location = New System.Drawing.Point(329, 60)
        Me.cb_supinvoice_clientName.Name = "cb_supinvoice_clientName"
        Me.cb_supinvoice_clientName.Size = New System.Drawing.Size(83, 17)
        Me.cb_supinvoice_clientName.TabIndex = 33
        Me.cb_supinvoice_clientName.Text = "Client Name"
        Me.cb_supinvoice_clientName.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(299, 37)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(223, 17)
        Me.Label5.TabIndex = 32
        Me.Label5.Text = "Supplier / Contractor Invoices"
        '
        'nud_supinvoice_date
        '
        Me.nud_supinvoice_date.Location = New System.Drawing.Point(550, 218)
        Me.nud_supinvoice_date.Maximum = New Decimal(New Integer() {8, 0, 0, 0})
        Me.nud_supinvoice_date.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nud_supinvoice_date.Name = "nud_supinvoice_date"
        Me.nud_supinvoice_date.ReadOnly = True
        Me.nud_supinvoice_date.Size = New System.Drawing.Size(47, 20)
        Me.nud_supinvoice_date.TabIndex = 53
        Me.nud_supinvoice_date.Value = New Decimal(New Integer() {8, 0, 0, 0})
        '
        'cb_supinvoice_date
        '
        Me.cb_supinvoice_date.AutoSize = True
        Me.cb_supinvoice_date.Location = New System.Drawing.Point(329, 221)
        Me.cb_supinvoice_date.Name = "cb_supinvoice_date"
        Me.cb_supinvoice_date.Size = New System.Drawing.Size(216, 17)
        Me.cb_supinvoice_date.TabIndex = 52
        Me.cb_supinvoice_date.Text = "Supplier / Contractor Invoice Issue Date"
        Me.cb_supinvoice_date.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.Color.White
        Me.Button1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(88, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Button1.Location = New System.Drawing.Point(387, 257)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(210, 31)
        Me.Button1.TabIndex = 54
        Me.Button1.Text = "Save and Exit"
        Me.Button1.UseVisualStyleBackColor = False
        '
        'viewDataTabOptions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(631, 304)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.nud_supinvoice_date)
        Me.Controls.Add(Me.cb_supinvoice_date)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.nud_supinvoice_supplierNumber)
        Me.Controls.Add(Me.nud_supinvoice_PONumber)
        Me.Controls.Add(Me.nud_supinvoice_category)
        Me.Controls.Add(Me.nud_supinvoice_currency)
        Me.Controls.Add(Me.nud_supinvoice_totalEx)
        Me.Controls.Add(Me.nud_supinvoice_totalInc)
        Me.Controls.Add(Me.nud_supinvoice_clientName)
        Me.Controls.Add(Me.cb_supinvoice_category)
        Me.Controls.Add(Me.cb_supinvoice_currency)
        Me.Controls.Add(Me.cb_supinvoice_totalEx)
        Me.Controls.Add(Me.cb_supinvoice_totalInc)
        Me.Controls.Add(Me.cb_supinvoice_PONumber)
        Me.Controls.Add(Me.cb_supinvoice_supplierNumber)
        Me.Controls.Add(Me.cb_supinvoice_clientName)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.nud_invoice_dueDate)
        Me.Controls.Add(Me.cb_invoice_dueDate)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.nud_invoice_totalInc)
        Me.Controls.Add(Me.nud_invoice_totalEx)
        Me.Controls.Add(Me.nud_invoice_jobNo)
        Me.Controls.Add(Me.nud_invoice_orderNumber)
        Me.Controls.Add(Me.nud_invoice_category)
        Me.Controls.Add(Me.nud_invoice_currency)
        Me.Controls.Add(Me.nud_invoice_date)
        Me.Controls.Add(Me.nud_invoice_gst)
        Me.Controls.Add(Me.nud_invoice_clientName)
        Me.Controls.Add(Me.cb_invoice_jobNo)
        Me.Controls.Add(Me.cb_invoice_orderNumber)
        Me.Controls.Add(Me.cb_invoice_category)
        Me.Controls.Add(Me.cb_invoice_currency)
        Me.Controls.Add(Me.cb_invoice_date)
        Me.Controls.Add(Me.cb_invoice_gst)
        Me.Controls.Add(Me.cb_invoice_totalEx)
        Me.Controls.Add(Me.cb_invoice_totalInc)
        Me.Controls.Add(Me.cb_invoice_clientName)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "viewDataTabOptions"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "View Data Tab Options"
        Me.TopMost = True
        CType(Me.nud_invoice_clientName, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nud_invoice_gst, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nud_invoice_date, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nud_invoice_currency, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nud_invoice_category, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nud_invoice_orderNumber, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nud_invoice_jobNo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nud_invoice_totalEx, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nud_invoice_totalInc, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nud_invoice_dueDate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nud_supinvoice_supplierNumber, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nud_supinvoice_PONumber, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nud_supinvoice_category, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nud_supinvoice_currency, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nud_supinvoice_totalEx, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nud_supinvoice_totalInc, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nud_supinvoice_clientName, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nud_supinvoice_date, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cb_invoice_clientName As System.Windows.Forms.CheckBox
    Friend WithEvents cb_invoice_totalInc As System.Windows.Forms.CheckBox
    Friend WithEvents cb_invoice_totalEx As System.Windows.Forms.CheckBox
    Friend WithEvents cb_invoice_gst As System.Windows.Forms.CheckBox
    Friend WithEvents cb_invoice_date As System.Windows.Forms.CheckBox
    Friend WithEvents cb_invoice_currency As System.Windows.Forms.CheckBox
    Friend WithEvents cb_invoice_category As System.Windows.Forms.CheckBox
    Friend WithEvents cb_invoice_orderNumber As System.Windows.Forms.CheckBox
    Friend WithEvents cb_invoice_jobNo As System.Windows.Forms.CheckBox
    Friend WithEvents nud_invoice_clientName As System.Windows.Forms.NumericUpDown
    Friend WithEvents nud_invoice_gst As System.Windows.Forms.NumericUpDown
    Friend WithEvents nud_invoice_date As System.Windows.Forms.NumericUpDown
    Friend WithEvents nud_invoice_currency As System.Windows.Forms.NumericUpDown
    Friend WithEvents nud_invoice_category As System.Windows.Forms.NumericUpDown
    Friend WithEvents nud_invoice_orderNumber As System.Windows.Forms.NumericUpDown
    Friend WithEvents nud_invoice_jobNo As System.Windows.Forms.NumericUpDown
    Friend WithEvents nud_invoice_totalEx As System.Windows.Forms.NumericUpDown
    Friend WithEvents nud_invoice_totalInc As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents nud_invoice_dueDate As System.Windows.Forms.NumericUpDown
    Friend WithEvents cb_invoice_dueDate As System.Windows.Forms.CheckBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents nud_supinvoice_supplierNumber As System.Windows.Forms.NumericUpDown
    Friend WithEvents nud_supinvoice_PONumber As System.Windows.Forms.NumericUpDown
    Friend WithEvents nud_supinvoice_category As System.Windows.Forms.NumericUpDown
    Friend WithEvents nud_supinvoice_currency As System.Windows.Forms.NumericUpDown
    Friend WithEvents nud_supinvoice_totalEx As System.Windows.Forms.NumericUpDown
    Friend WithEvents nud_supinvoice_totalInc As System.Windows.Forms.NumericUpDown
    Friend WithEvents nud_supinvoice_clientName As System.Windows.Forms.NumericUpDown
    Friend WithEvents cb_supinvoice_category As System.Windows.Forms.CheckBox
    Friend WithEvents cb_supinvoice_currency As System.Windows.Forms.CheckBox
    Friend WithEvents cb_supinvoice_totalEx As System.Windows.Forms.CheckBox
    Friend WithEvents cb_supinvoice_totalInc As System.Windows.Forms.CheckBox
    Friend WithEvents cb_supinvoice_PONumber As System.Windows.Forms.CheckBox
    Friend WithEvents cb_supinvoice_supplierNumber As System.Windows.Forms.CheckBox
    Friend WithEvents cb_supinvoice_clientName As System.Windows.Forms.CheckBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents nud_supinvoice_date As System.Windows.Forms.NumericUpDown
    Friend WithEvents cb_supinvoice_date As System.Windows.Forms.CheckBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
End Class
