Partial Class mdiform
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle20 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle21 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(mdiform))
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.CustomerEntryToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.dtRpt = New System.Windows.Forms.ToolStripMenuItem()
        Me.dailycollection = New System.Windows.Forms.ToolStripMenuItem()
        Me.OutSourcingToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.tlsCustomQuery = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolS1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.TestEdit = New System.Windows.Forms.ToolStripMenuItem()
        Me.TestGroupEditer = New System.Windows.Forms.ToolStripMenuItem()
        Me.EditDefaultValuesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UserAdmin = New System.Windows.Forms.ToolStripMenuItem()
        Me.tlsSpecialTests = New System.Windows.Forms.ToolStripMenuItem()
        Me.Antibiotics = New System.Windows.Forms.ToolStripMenuItem()
        Me.DoctorsList = New System.Windows.Forms.ToolStripMenuItem()
        Me.Locations = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tlsOutSource = New System.Windows.Forms.ToolStripMenuItem()
        Me.tlsExec = New System.Windows.Forms.ToolStripMenuItem()
        Me.EditLabinfo = New System.Windows.Forms.ToolStripMenuItem()
        Me.Settings = New System.Windows.Forms.ToolStripMenuItem()
        Me.EXPORTPRICELISTToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EXPORTCUSTOMERDATAToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CBCLISTENToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ActivityLogsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Backup = New System.Windows.Forms.ToolStripMenuItem()
        Me.CreateDataStructureToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.About = New System.Windows.Forms.ToolStripMenuItem()
        Me.PurgeWebLogToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CLEARDATAToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ClinicToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BillingToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Tlsmenu_ClinicStatement = New System.Windows.Forms.ToolStripMenuItem()
        Me.ItemMasterToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BookingToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ConsultingDoctorsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BillToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TlsCustomer = New System.Windows.Forms.ToolStripTextBox()
        Me.tlsAcc = New System.Windows.Forms.ToolStripMenuItem()
        Me.PurchaseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.PaymentsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PartiesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ProductsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LockScreen1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExtendLicense1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tlsReport = New System.Windows.Forms.ToolStripTextBox()
        Me.tlsPrint = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.LABTooltem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CLINICToolItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripPending = New System.Windows.Forms.ToolStripStatusLabel()
        Me.CBCStat = New System.Windows.Forms.ToolStripStatusLabel()
        Me.UploadStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.EventLog1 = New System.Diagnostics.EventLog()
        Me.Calendar1 = New System.Windows.Forms.MonthCalendar()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.DGW1 = New System.Windows.Forms.DataGridView()
        Me.Bill = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Age = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.sTime = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.LblLegend = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.ThisDayName = New System.Windows.Forms.TextBox()
        Me.LblStatus = New System.Windows.Forms.Label()
        Me.HidePrinted = New System.Windows.Forms.CheckBox()
        Me.HideCalendar = New System.Windows.Forms.CheckBox()
        Me.CbcPort = New System.IO.Ports.SerialPort(Me.components)
        Me.CBCTimer = New System.Windows.Forms.Timer(Me.components)
        Me.PnlSearch = New System.Windows.Forms.Panel()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.cID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cMobile = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cEmail = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cLocation = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SnoozeTimer = New System.Windows.Forms.Timer(Me.components)
        Me.LoginPanel = New System.Windows.Forms.Panel()
        Me.LicPanel = New System.Windows.Forms.Panel()
        Me.licNotice = New System.Windows.Forms.PictureBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.btnContinue = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Login1 = New System.Windows.Forms.GroupBox()
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel()
        Me.Password = New System.Windows.Forms.TextBox()
        Me.UserName = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.BtnGo = New System.Windows.Forms.Button()
        Me.MenuStrip1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        CType(Me.EventLog1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        CType(Me.DGW1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel3.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.PnlSearch.SuspendLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LoginPanel.SuspendLayout()
        Me.LicPanel.SuspendLayout()
        CType(Me.licNotice, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Login1.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.BackColor = System.Drawing.Color.Lavender
        Me.MenuStrip1.Font = New System.Drawing.Font("Segoe UI Semibold", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MenuStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Visible
        Me.MenuStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CustomerEntryToolStripMenuItem, Me.dtRpt, Me.ToolS1, Me.ClinicToolStripMenuItem, Me.BillToolStripMenuItem, Me.TlsCustomer, Me.tlsAcc, Me.LockScreen1, Me.ExtendLicense1, Me.tlsReport, Me.tlsPrint, Me.ToolStripMenuItem1, Me.LABTooltem, Me.CLINICToolItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Padding = New System.Windows.Forms.Padding(4, 2, 0, 2)
        Me.MenuStrip1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.MenuStrip1.Size = New System.Drawing.Size(1746, 36)
        Me.MenuStrip1.TabIndex = 1
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'CustomerEntryToolStripMenuItem
        '
        Me.CustomerEntryToolStripMenuItem.Name = "CustomerEntryToolStripMenuItem"
        Me.CustomerEntryToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.F3
        Me.CustomerEntryToolStripMenuItem.Size = New System.Drawing.Size(181, 32)
        Me.CustomerEntryToolStripMenuItem.Text = "Patient Entry (F3)"
        '
        'dtRpt
        '
        Me.dtRpt.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.dailycollection, Me.OutSourcingToolStripMenuItem, Me.tlsCustomQuery})
        Me.dtRpt.Name = "dtRpt"
        Me.dtRpt.ShortcutKeys = System.Windows.Forms.Keys.F7
        Me.dtRpt.Size = New System.Drawing.Size(94, 32)
        Me.dtRpt.Text = "Reports"
        '
        'dailycollection
        '
        Me.dailycollection.Name = "dailycollection"
        Me.dailycollection.ShortcutKeys = System.Windows.Forms.Keys.F6
        Me.dailycollection.Size = New System.Drawing.Size(263, 32)
        Me.dailycollection.Text = "Daily Collection"
        '
        'OutSourcingToolStripMenuItem
        '
        Me.OutSourcingToolStripMenuItem.BackColor = System.Drawing.Color.MistyRose
        Me.OutSourcingToolStripMenuItem.Name = "OutSourcingToolStripMenuItem"
        Me.OutSourcingToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.F7
        Me.OutSourcingToolStripMenuItem.Size = New System.Drawing.Size(263, 32)
        Me.OutSourcingToolStripMenuItem.Text = "Out Sourcing"
        '
        'tlsCustomQuery
        '
        Me.tlsCustomQuery.Name = "tlsCustomQuery"
        Me.tlsCustomQuery.Size = New System.Drawing.Size(263, 32)
        Me.tlsCustomQuery.Text = "Custom Report"
        Me.tlsCustomQuery.Visible = False
        '
        'ToolS1
        '
        Me.ToolS1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TestEdit, Me.TestGroupEditer, Me.EditDefaultValuesToolStripMenuItem, Me.UserAdmin, Me.tlsSpecialTests, Me.Antibiotics, Me.DoctorsList, Me.Locations, Me.ToolStripMenuItem3, Me.tlsOutSource, Me.tlsExec, Me.EditLabinfo, Me.Settings, Me.EXPORTPRICELISTToolStripMenuItem, Me.EXPORTCUSTOMERDATAToolStripMenuItem, Me.CBCLISTENToolStripMenuItem, Me.ActivityLogsToolStripMenuItem, Me.Backup, Me.CreateDataStructureToolStripMenuItem, Me.About, Me.PurgeWebLogToolStripMenuItem, Me.CLEARDATAToolStripMenuItem})
        Me.ToolS1.Name = "ToolS1"
        Me.ToolS1.Size = New System.Drawing.Size(71, 32)
        Me.ToolS1.Text = "Tools"
        '
        'TestEdit
        '
        Me.TestEdit.Name = "TestEdit"
        Me.TestEdit.Size = New System.Drawing.Size(344, 32)
        Me.TestEdit.Text = "Create / Edit Tests"
        '
        'TestGroupEditer
        '
        Me.TestGroupEditer.Name = "TestGroupEditer"
        Me.TestGroupEditer.Size = New System.Drawing.Size(344, 32)
        Me.TestGroupEditer.Text = "Create / Edit Groups"
        '
        'EditDefaultValuesToolStripMenuItem
        '
        Me.EditDefaultValuesToolStripMenuItem.Name = "EditDefaultValuesToolStripMenuItem"
        Me.EditDefaultValuesToolStripMenuItem.Size = New System.Drawing.Size(344, 32)
        Me.EditDefaultValuesToolStripMenuItem.Text = "Add / Edit DefaultValues"
        '
        'UserAdmin
        '
        Me.UserAdmin.Name = "UserAdmin"
        Me.UserAdmin.Size = New System.Drawing.Size(344, 32)
        Me.UserAdmin.Text = "Manage Users"
        '
        'tlsSpecialTests
        '
        Me.tlsSpecialTests.BackColor = System.Drawing.SystemColors.Control
        Me.tlsSpecialTests.Name = "tlsSpecialTests"
        Me.tlsSpecialTests.Size = New System.Drawing.Size(344, 32)
        Me.tlsSpecialTests.Text = "Culture Tests"
        '
        'Antibiotics
        '
        Me.Antibiotics.BackColor = System.Drawing.SystemColors.Control
        Me.Antibiotics.Name = "Antibiotics"
        Me.Antibiotics.Size = New System.Drawing.Size(344, 32)
        Me.Antibiotics.Text = "Antibiotics"
        '
        'DoctorsList
        '
        Me.DoctorsList.Name = "DoctorsList"
        Me.DoctorsList.Size = New System.Drawing.Size(344, 32)
        Me.DoctorsList.Text = "Doctors List"
        '
        'Locations
        '
        Me.Locations.Name = "Locations"
        Me.Locations.Size = New System.Drawing.Size(344, 32)
        Me.Locations.Text = "Locations"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.BackColor = System.Drawing.Color.MistyRose
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(344, 32)
        Me.ToolStripMenuItem3.Text = "Outsourcing LABS"
        '
        'tlsOutSource
        '
        Me.tlsOutSource.BackColor = System.Drawing.Color.MistyRose
        Me.tlsOutSource.Name = "tlsOutSource"
        Me.tlsOutSource.Size = New System.Drawing.Size(344, 32)
        Me.tlsOutSource.Text = "Out Sourcing Tests"
        '
        'tlsExec
        '
        Me.tlsExec.Name = "tlsExec"
        Me.tlsExec.Size = New System.Drawing.Size(344, 32)
        Me.tlsExec.Text = "Edit Executives"
        Me.tlsExec.Visible = False
        '
        'EditLabinfo
        '
        Me.EditLabinfo.Name = "EditLabinfo"
        Me.EditLabinfo.Size = New System.Drawing.Size(344, 32)
        Me.EditLabinfo.Text = "LAB Details"
        '
        'Settings
        '
        Me.Settings.Name = "Settings"
        Me.Settings.Size = New System.Drawing.Size(344, 32)
        Me.Settings.Text = "Application Settings"
        '
        'EXPORTPRICELISTToolStripMenuItem
        '
        Me.EXPORTPRICELISTToolStripMenuItem.Name = "EXPORTPRICELISTToolStripMenuItem"
        Me.EXPORTPRICELISTToolStripMenuItem.ShowShortcutKeys = False
        Me.EXPORTPRICELISTToolStripMenuItem.Size = New System.Drawing.Size(344, 32)
        Me.EXPORTPRICELISTToolStripMenuItem.Text = "EXPORT PRICE LIST"
        '
        'EXPORTCUSTOMERDATAToolStripMenuItem
        '
        Me.EXPORTCUSTOMERDATAToolStripMenuItem.Name = "EXPORTCUSTOMERDATAToolStripMenuItem"
        Me.EXPORTCUSTOMERDATAToolStripMenuItem.Size = New System.Drawing.Size(344, 32)
        Me.EXPORTCUSTOMERDATAToolStripMenuItem.Text = "EXPORT CUSTOMER DATA"
        '
        'CBCLISTENToolStripMenuItem
        '
        Me.CBCLISTENToolStripMenuItem.Name = "CBCLISTENToolStripMenuItem"
        Me.CBCLISTENToolStripMenuItem.ShowShortcutKeys = False
        Me.CBCLISTENToolStripMenuItem.Size = New System.Drawing.Size(344, 32)
        Me.CBCLISTENToolStripMenuItem.Text = "ENABLE / DISABLE  CBC"
        Me.CBCLISTENToolStripMenuItem.Visible = False
        '
        'ActivityLogsToolStripMenuItem
        '
        Me.ActivityLogsToolStripMenuItem.Name = "ActivityLogsToolStripMenuItem"
        Me.ActivityLogsToolStripMenuItem.Size = New System.Drawing.Size(344, 32)
        Me.ActivityLogsToolStripMenuItem.Text = "View Activity Logs"
        '
        'Backup
        '
        Me.Backup.Name = "Backup"
        Me.Backup.Size = New System.Drawing.Size(344, 32)
        Me.Backup.Text = "Backup Data"
        Me.Backup.Visible = False
        '
        'CreateDataStructureToolStripMenuItem
        '
        Me.CreateDataStructureToolStripMenuItem.Name = "CreateDataStructureToolStripMenuItem"
        Me.CreateDataStructureToolStripMenuItem.Size = New System.Drawing.Size(344, 32)
        Me.CreateDataStructureToolStripMenuItem.Text = "Backup Settings"
        '
        'About
        '
        Me.About.Name = "About"
        Me.About.Size = New System.Drawing.Size(344, 32)
        Me.About.Text = "About"
        '
        'PurgeWebLogToolStripMenuItem
        '
        Me.PurgeWebLogToolStripMenuItem.Name = "PurgeWebLogToolStripMenuItem"
        Me.PurgeWebLogToolStripMenuItem.Size = New System.Drawing.Size(344, 32)
        Me.PurgeWebLogToolStripMenuItem.Text = "Purge Web Log"
        Me.PurgeWebLogToolStripMenuItem.Visible = False
        '
        'CLEARDATAToolStripMenuItem
        '
        Me.CLEARDATAToolStripMenuItem.Name = "CLEARDATAToolStripMenuItem"
        Me.CLEARDATAToolStripMenuItem.ShortcutKeys = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Shift) _
                    Or System.Windows.Forms.Keys.F10), System.Windows.Forms.Keys)
        Me.CLEARDATAToolStripMenuItem.Size = New System.Drawing.Size(344, 32)
        Me.CLEARDATAToolStripMenuItem.Text = "CLEAR DATA"
        Me.CLEARDATAToolStripMenuItem.Visible = False
        '
        'ClinicToolStripMenuItem
        '
        Me.ClinicToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BillingToolStripMenuItem, Me.Tlsmenu_ClinicStatement, Me.ItemMasterToolStripMenuItem, Me.BookingToolStripMenuItem, Me.ConsultingDoctorsToolStripMenuItem})
        Me.ClinicToolStripMenuItem.Name = "ClinicToolStripMenuItem"
        Me.ClinicToolStripMenuItem.Size = New System.Drawing.Size(85, 32)
        Me.ClinicToolStripMenuItem.Text = "CLINIC"
        Me.ClinicToolStripMenuItem.Visible = False
        '
        'BillingToolStripMenuItem
        '
        Me.BillingToolStripMenuItem.Name = "BillingToolStripMenuItem"
        Me.BillingToolStripMenuItem.Size = New System.Drawing.Size(264, 32)
        Me.BillingToolStripMenuItem.Text = "Billing"
        '
        'Tlsmenu_ClinicStatement
        '
        Me.Tlsmenu_ClinicStatement.Name = "Tlsmenu_ClinicStatement"
        Me.Tlsmenu_ClinicStatement.Size = New System.Drawing.Size(264, 32)
        Me.Tlsmenu_ClinicStatement.Text = "Clinic_Statement"
        '
        'ItemMasterToolStripMenuItem
        '
        Me.ItemMasterToolStripMenuItem.Name = "ItemMasterToolStripMenuItem"
        Me.ItemMasterToolStripMenuItem.Size = New System.Drawing.Size(264, 32)
        Me.ItemMasterToolStripMenuItem.Text = "Clinic Items"
        '
        'BookingToolStripMenuItem
        '
        Me.BookingToolStripMenuItem.Name = "BookingToolStripMenuItem"
        Me.BookingToolStripMenuItem.Size = New System.Drawing.Size(264, 32)
        Me.BookingToolStripMenuItem.Text = "Doctor Booking"
        '
        'ConsultingDoctorsToolStripMenuItem
        '
        Me.ConsultingDoctorsToolStripMenuItem.Name = "ConsultingDoctorsToolStripMenuItem"
        Me.ConsultingDoctorsToolStripMenuItem.Size = New System.Drawing.Size(264, 32)
        Me.ConsultingDoctorsToolStripMenuItem.Text = "Consulting Doctors"
        '
        'BillToolStripMenuItem
        '
        Me.BillToolStripMenuItem.Name = "BillToolStripMenuItem"
        Me.BillToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.F4
        Me.BillToolStripMenuItem.Size = New System.Drawing.Size(140, 32)
        Me.BillToolStripMenuItem.Text = "Old Bills (F4)"
        Me.BillToolStripMenuItem.Visible = False
        '
        'TlsCustomer
        '
        Me.TlsCustomer.AccessibleRole = System.Windows.Forms.AccessibleRole.None
        Me.TlsCustomer.AutoSize = False
        Me.TlsCustomer.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TlsCustomer.Font = New System.Drawing.Font("Arial Narrow", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TlsCustomer.Name = "TlsCustomer"
        Me.TlsCustomer.Size = New System.Drawing.Size(124, 26)
        Me.TlsCustomer.Text = "Search Customer"
        Me.TlsCustomer.Visible = False
        '
        'tlsAcc
        '
        Me.tlsAcc.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PurchaseToolStripMenuItem, Me.ToolStripMenuItem2, Me.PaymentsToolStripMenuItem, Me.PartiesToolStripMenuItem, Me.ProductsToolStripMenuItem})
        Me.tlsAcc.Enabled = False
        Me.tlsAcc.Name = "tlsAcc"
        Me.tlsAcc.Size = New System.Drawing.Size(107, 32)
        Me.tlsAcc.Text = "Accounts"
        '
        'PurchaseToolStripMenuItem
        '
        Me.PurchaseToolStripMenuItem.BackColor = System.Drawing.SystemColors.Control
        Me.PurchaseToolStripMenuItem.Name = "PurchaseToolStripMenuItem"
        Me.PurchaseToolStripMenuItem.Size = New System.Drawing.Size(178, 32)
        Me.PurchaseToolStripMenuItem.Text = "Purchase"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(178, 32)
        Me.ToolStripMenuItem2.Text = "Receipts"
        '
        'PaymentsToolStripMenuItem
        '
        Me.PaymentsToolStripMenuItem.BackColor = System.Drawing.SystemColors.Control
        Me.PaymentsToolStripMenuItem.Name = "PaymentsToolStripMenuItem"
        Me.PaymentsToolStripMenuItem.Size = New System.Drawing.Size(178, 32)
        Me.PaymentsToolStripMenuItem.Text = "Payments"
        '
        'PartiesToolStripMenuItem
        '
        Me.PartiesToolStripMenuItem.BackColor = System.Drawing.SystemColors.Control
        Me.PartiesToolStripMenuItem.Name = "PartiesToolStripMenuItem"
        Me.PartiesToolStripMenuItem.Size = New System.Drawing.Size(178, 32)
        Me.PartiesToolStripMenuItem.Text = "Parties"
        '
        'ProductsToolStripMenuItem
        '
        Me.ProductsToolStripMenuItem.BackColor = System.Drawing.SystemColors.Control
        Me.ProductsToolStripMenuItem.Name = "ProductsToolStripMenuItem"
        Me.ProductsToolStripMenuItem.Size = New System.Drawing.Size(178, 32)
        Me.ProductsToolStripMenuItem.Text = "Products"
        '
        'LockScreen1
        '
        Me.LockScreen1.Name = "LockScreen1"
        Me.LockScreen1.ShortcutKeys = System.Windows.Forms.Keys.F10
        Me.LockScreen1.Size = New System.Drawing.Size(182, 32)
        Me.LockScreen1.Text = "Lock Screen (F10)"
        '
        'ExtendLicense1
        '
        Me.ExtendLicense1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.ExtendLicense1.Name = "ExtendLicense1"
        Me.ExtendLicense1.Size = New System.Drawing.Size(159, 32)
        Me.ExtendLicense1.Text = "Extend License"
        Me.ExtendLicense1.Visible = False
        '
        'tlsReport
        '
        Me.tlsReport.AccessibleRole = System.Windows.Forms.AccessibleRole.None
        Me.tlsReport.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tlsReport.Font = New System.Drawing.Font("Arial Narrow", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tlsReport.Name = "tlsReport"
        Me.tlsReport.Size = New System.Drawing.Size(124, 32)
        Me.tlsReport.Text = "View Report"
        '
        'tlsPrint
        '
        Me.tlsPrint.Name = "tlsPrint"
        Me.tlsPrint.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.P), System.Windows.Forms.Keys)
        Me.tlsPrint.Size = New System.Drawing.Size(144, 32)
        Me.tlsPrint.Text = "Print (Ctrl+P)"
        Me.tlsPrint.Visible = False
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(12, 32)
        '
        'LABTooltem
        '
        Me.LABTooltem.BackColor = System.Drawing.Color.DeepSkyBlue
        Me.LABTooltem.Name = "LABTooltem"
        Me.LABTooltem.Size = New System.Drawing.Size(72, 32)
        Me.LABTooltem.Text = "  LAB"
        '
        'CLINICToolItem
        '
        Me.CLINICToolItem.BackColor = System.Drawing.Color.Lavender
        Me.CLINICToolItem.Name = "CLINICToolItem"
        Me.CLINICToolItem.Size = New System.Drawing.Size(97, 32)
        Me.CLINICToolItem.Text = "  CLINIC"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1, Me.ToolStripPending, Me.CBCStat, Me.UploadStatus})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 517)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Padding = New System.Windows.Forms.Padding(1, 0, 18, 0)
        Me.StatusStrip1.Size = New System.Drawing.Size(1420, 29)
        Me.StatusStrip1.TabIndex = 2
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(147, 24)
        Me.ToolStripStatusLabel1.Text = "EasyLAB Version 2.05"
        Me.ToolStripStatusLabel1.Visible = False
        '
        'ToolStripPending
        '
        Me.ToolStripPending.BackColor = System.Drawing.Color.DeepSkyBlue
        Me.ToolStripPending.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.ToolStripPending.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenInner
        Me.ToolStripPending.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripPending.Name = "ToolStripPending"
        Me.ToolStripPending.Size = New System.Drawing.Size(151, 24)
        Me.ToolStripPending.Text = "EasyLAB Version 2.05"
        '
        'CBCStat
        '
        Me.CBCStat.BackColor = System.Drawing.Color.Lime
        Me.CBCStat.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.CBCStat.BorderStyle = System.Windows.Forms.Border3DStyle.Bump
        Me.CBCStat.ForeColor = System.Drawing.Color.Black
        Me.CBCStat.Name = "CBCStat"
        Me.CBCStat.Size = New System.Drawing.Size(509, 24)
        Me.CBCStat.Text = "CBC Auto Recieve Through EasyH Software. Please Ensure EasyH is Running"
        Me.CBCStat.Visible = False
        '
        'UploadStatus
        '
        Me.UploadStatus.ForeColor = System.Drawing.Color.Red
        Me.UploadStatus.Name = "UploadStatus"
        Me.UploadStatus.Size = New System.Drawing.Size(136, 24)
        Me.UploadStatus.Text = "Web Upload Status"
        Me.UploadStatus.Visible = False
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        Me.Timer1.Interval = 1000
        '
        'EventLog1
        '
        Me.EventLog1.SynchronizingObject = Me
        '
        'Calendar1
        '
        Me.Calendar1.BackColor = System.Drawing.SystemColors.Window
        Me.Calendar1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Calendar1.ForeColor = System.Drawing.SystemColors.InfoText
        Me.Calendar1.Location = New System.Drawing.Point(0, 0)
        Me.Calendar1.Margin = New System.Windows.Forms.Padding(11)
        Me.Calendar1.MaxSelectionCount = 1
        Me.Calendar1.Name = "Calendar1"
        Me.Calendar1.TabIndex = 12
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.DGW1)
        Me.Panel1.Controls.Add(Me.Panel3)
        Me.Panel1.Controls.Add(Me.Panel2)
        Me.Panel1.Controls.Add(Me.Calendar1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel1.Location = New System.Drawing.Point(1420, 36)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(4)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(326, 510)
        Me.Panel1.TabIndex = 13
        '
        'DGW1
        '
        Me.DGW1.AllowUserToAddRows = False
        Me.DGW1.AllowUserToDeleteRows = False
        Me.DGW1.AllowUserToResizeColumns = False
        Me.DGW1.AllowUserToResizeRows = False
        Me.DGW1.BackgroundColor = System.Drawing.SystemColors.ButtonHighlight
        Me.DGW1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle20.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle20.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle20.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle20.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle20.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle20.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle20.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DGW1.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle20
        Me.DGW1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.DGW1.ColumnHeadersVisible = False
        Me.DGW1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Bill, Me.CName, Me.Age, Me.sTime})
        DataGridViewCellStyle21.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle21.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle21.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle21.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle21.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle21.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle21.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DGW1.DefaultCellStyle = DataGridViewCellStyle21
        Me.DGW1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DGW1.Location = New System.Drawing.Point(0, 273)
        Me.DGW1.Margin = New System.Windows.Forms.Padding(4)
        Me.DGW1.MultiSelect = False
        Me.DGW1.Name = "DGW1"
        Me.DGW1.ReadOnly = True
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle6.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle6.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DGW1.RowHeadersDefaultCellStyle = DataGridViewCellStyle6
        Me.DGW1.RowHeadersVisible = False
        Me.DGW1.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.DGW1.Size = New System.Drawing.Size(324, 155)
        Me.DGW1.TabIndex = 17
        '
        'Bill
        '
        DataGridViewCellStyle7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Bill.DefaultCellStyle = DataGridViewCellStyle7
        Me.Bill.HeaderText = "Bill"
        Me.Bill.Name = "Bill"
        Me.Bill.ReadOnly = True
        Me.Bill.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Bill.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Bill.Width = 50
        '
        'CName
        '
        Me.CName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        DataGridViewCellStyle8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CName.DefaultCellStyle = DataGridViewCellStyle8
        Me.CName.HeaderText = "Name"
        Me.CName.Name = "CName"
        Me.CName.ReadOnly = True
        Me.CName.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.CName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Age
        '
        Me.Age.HeaderText = "Age"
        Me.Age.Name = "Age"
        Me.Age.ReadOnly = True
        Me.Age.Width = 30
        '
        'sTime
        '
        DataGridViewCellStyle3.BackColor = System.Drawing.Color.White
        Me.sTime.DefaultCellStyle = DataGridViewCellStyle3
        Me.sTime.HeaderText = "Time"
        Me.sTime.Name = "sTime"
        Me.sTime.ReadOnly = True
        Me.sTime.Width = 70
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.Label4)
        Me.Panel3.Controls.Add(Me.Label3)
        Me.Panel3.Controls.Add(Me.LblLegend)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel3.Location = New System.Drawing.Point(0, 428)
        Me.Panel3.Margin = New System.Windows.Forms.Padding(4)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(324, 80)
        Me.Panel3.TabIndex = 20
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(16, 54)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(246, 17)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "Background Blue  -> Result Uploaded"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(16, 30)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(231, 17)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Name Red  -> Result Not Approved"
        '
        'LblLegend
        '
        Me.LblLegend.AutoSize = True
        Me.LblLegend.Location = New System.Drawing.Point(16, 6)
        Me.LblLegend.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LblLegend.Name = "LblLegend"
        Me.LblLegend.Size = New System.Drawing.Size(192, 17)
        Me.LblLegend.TabIndex = 3
        Me.LblLegend.Text = "Bill Red  -> Payment Pending"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.ThisDayName)
        Me.Panel2.Controls.Add(Me.LblStatus)
        Me.Panel2.Controls.Add(Me.HidePrinted)
        Me.Panel2.Controls.Add(Me.HideCalendar)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(0, 207)
        Me.Panel2.Margin = New System.Windows.Forms.Padding(4)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(324, 66)
        Me.Panel2.TabIndex = 19
        '
        'ThisDayName
        '
        Me.ThisDayName.BackColor = System.Drawing.Color.MistyRose
        Me.ThisDayName.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.ThisDayName.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ThisDayName.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ThisDayName.Location = New System.Drawing.Point(0, 36)
        Me.ThisDayName.Margin = New System.Windows.Forms.Padding(4)
        Me.ThisDayName.Name = "ThisDayName"
        Me.ThisDayName.Size = New System.Drawing.Size(324, 30)
        Me.ThisDayName.TabIndex = 4
        '
        'LblStatus
        '
        Me.LblStatus.AutoSize = True
        Me.LblStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblStatus.Location = New System.Drawing.Point(236, 9)
        Me.LblStatus.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LblStatus.Name = "LblStatus"
        Me.LblStatus.Size = New System.Drawing.Size(37, 20)
        Me.LblStatus.TabIndex = 2
        Me.LblStatus.Tag = ""
        Me.LblStatus.Text = ".<>."
        '
        'HidePrinted
        '
        Me.HidePrinted.Appearance = System.Windows.Forms.Appearance.Button
        Me.HidePrinted.AutoSize = True
        Me.HidePrinted.Location = New System.Drawing.Point(121, 4)
        Me.HidePrinted.Margin = New System.Windows.Forms.Padding(4)
        Me.HidePrinted.Name = "HidePrinted"
        Me.HidePrinted.Size = New System.Drawing.Size(96, 27)
        Me.HidePrinted.TabIndex = 1
        Me.HidePrinted.Text = "Hide Printed"
        Me.HidePrinted.UseVisualStyleBackColor = True
        '
        'HideCalendar
        '
        Me.HideCalendar.Appearance = System.Windows.Forms.Appearance.Button
        Me.HideCalendar.AutoSize = True
        Me.HideCalendar.Location = New System.Drawing.Point(6, 4)
        Me.HideCalendar.Margin = New System.Windows.Forms.Padding(4)
        Me.HideCalendar.Name = "HideCalendar"
        Me.HideCalendar.Size = New System.Drawing.Size(108, 27)
        Me.HideCalendar.TabIndex = 0
        Me.HideCalendar.Text = "Hide Calendar"
        Me.HideCalendar.UseVisualStyleBackColor = True
        '
        'CbcPort
        '
        Me.CbcPort.PortName = "COM2"
        ' ReceivedBytesThreshold = 30 is left out: Mono's SerialPort does not implement its setter, and
        ' nothing reads the port.
        '
        'CBCTimer
        '
        Me.CBCTimer.Interval = 1000
        '
        'PnlSearch
        '
        Me.PnlSearch.Controls.Add(Me.DataGridView1)
        Me.PnlSearch.Dock = System.Windows.Forms.DockStyle.Right
        Me.PnlSearch.Location = New System.Drawing.Point(1290, 36)
        Me.PnlSearch.Margin = New System.Windows.Forms.Padding(4)
        Me.PnlSearch.Name = "PnlSearch"
        Me.PnlSearch.Size = New System.Drawing.Size(130, 481)
        Me.PnlSearch.TabIndex = 21
        Me.PnlSearch.Visible = False
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        Me.DataGridView1.AllowUserToResizeRows = False
        Me.DataGridView1.BackgroundColor = System.Drawing.SystemColors.ButtonHighlight
        Me.DataGridView1.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.Disable
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridView1.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle4
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.ColumnHeadersVisible = False
        Me.DataGridView1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.cID, Me.DataGridViewTextBoxColumn1, Me.cMobile, Me.cEmail, Me.cLocation})
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridView1.DefaultCellStyle = DataGridViewCellStyle5
        Me.DataGridView1.Dock = System.Windows.Forms.DockStyle.Right
        Me.DataGridView1.Location = New System.Drawing.Point(1, 0)
        Me.DataGridView1.Margin = New System.Windows.Forms.Padding(4)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.ReadOnly = True
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridView1.RowHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.DataGridView1.RowHeadersVisible = False
        Me.DataGridView1.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.DataGridView1.Size = New System.Drawing.Size(129, 481)
        Me.DataGridView1.TabIndex = 69
        Me.DataGridView1.TabStop = False
        '
        'cID
        '
        Me.cID.HeaderText = "ID"
        Me.cID.Name = "cID"
        Me.cID.ReadOnly = True
        Me.cID.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.cID.Width = 60
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DataGridViewTextBoxColumn1.HeaderText = "Name"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        Me.DataGridViewTextBoxColumn1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        '
        'cMobile
        '
        Me.cMobile.HeaderText = "Mobile"
        Me.cMobile.Name = "cMobile"
        Me.cMobile.ReadOnly = True
        Me.cMobile.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        '
        'cEmail
        '
        Me.cEmail.HeaderText = "E-MAIL"
        Me.cEmail.Name = "cEmail"
        Me.cEmail.ReadOnly = True
        Me.cEmail.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.cEmail.Width = 120
        '
        'cLocation
        '
        Me.cLocation.HeaderText = "Location"
        Me.cLocation.Name = "cLocation"
        Me.cLocation.ReadOnly = True
        Me.cLocation.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        '
        'SnoozeTimer
        '
        Me.SnoozeTimer.Enabled = True
        Me.SnoozeTimer.Interval = 5000
        '
        'LoginPanel
        '
        Me.LoginPanel.BackColor = System.Drawing.Color.White
        Me.LoginPanel.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.LoginPanel.Controls.Add(Me.LicPanel)
        Me.LoginPanel.Controls.Add(Me.Login1)
        Me.LoginPanel.Location = New System.Drawing.Point(58, 61)
        Me.LoginPanel.Margin = New System.Windows.Forms.Padding(4)
        Me.LoginPanel.Name = "LoginPanel"
        Me.LoginPanel.Size = New System.Drawing.Size(764, 450)
        Me.LoginPanel.TabIndex = 17
        '
        'LicPanel
        '
        Me.LicPanel.Controls.Add(Me.licNotice)
        Me.LicPanel.Controls.Add(Me.Label7)
        Me.LicPanel.Controls.Add(Me.Label6)
        Me.LicPanel.Controls.Add(Me.btnContinue)
        Me.LicPanel.Controls.Add(Me.Label5)
        Me.LicPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LicPanel.Location = New System.Drawing.Point(0, 0)
        Me.LicPanel.Margin = New System.Windows.Forms.Padding(4)
        Me.LicPanel.Name = "LicPanel"
        Me.LicPanel.Size = New System.Drawing.Size(764, 450)
        Me.LicPanel.TabIndex = 13
        Me.LicPanel.Visible = False
        '
        'licNotice
        '
        Me.licNotice.BackgroundImage = My.Resources.Resources.licenseExpired
        Me.licNotice.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.licNotice.Location = New System.Drawing.Point(141, 15)
        Me.licNotice.Margin = New System.Windows.Forms.Padding(4)
        Me.licNotice.Name = "licNotice"
        Me.licNotice.Size = New System.Drawing.Size(624, 324)
        Me.licNotice.TabIndex = 4
        Me.licNotice.TabStop = False
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(142, 394)
        Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(971, 31)
        Me.Label7.TabIndex = 3
        Me.Label7.Text = "Please contact customer support  Tel  : 55 50 100 200 to Activate License"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(142, 360)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(407, 31)
        Me.Label6.TabIndex = 2
        Me.Label6.Text = "The Software Validity Expired."
        '
        'btnContinue
        '
        Me.btnContinue.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnContinue.Location = New System.Drawing.Point(280, 438)
        Me.btnContinue.Margin = New System.Windows.Forms.Padding(4)
        Me.btnContinue.Name = "btnContinue"
        Me.btnContinue.Size = New System.Drawing.Size(348, 55)
        Me.btnContinue.TabIndex = 1
        Me.btnContinue.Text = "Enter Activation Key"
        Me.btnContinue.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(130, 249)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(943, 31)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "Luckily you can continue without the online Reporting and SMS options."
        Me.Label5.Visible = False
        '
        'Login1
        '
        Me.Login1.BackColor = System.Drawing.Color.Transparent
        Me.Login1.BackgroundImage = My.Resources.Resources.login_bg
        Me.Login1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Login1.Controls.Add(Me.LinkLabel1)
        Me.Login1.Controls.Add(Me.Password)
        Me.Login1.Controls.Add(Me.UserName)
        Me.Login1.Controls.Add(Me.Label2)
        Me.Login1.Controls.Add(Me.Label1)
        Me.Login1.Controls.Add(Me.BtnGo)
        Me.Login1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Login1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Login1.ForeColor = System.Drawing.Color.White
        Me.Login1.Location = New System.Drawing.Point(26, 26)
        Me.Login1.Margin = New System.Windows.Forms.Padding(4)
        Me.Login1.Name = "Login1"
        Me.Login1.Padding = New System.Windows.Forms.Padding(4)
        Me.Login1.Size = New System.Drawing.Size(719, 234)
        Me.Login1.TabIndex = 12
        Me.Login1.TabStop = False
        Me.Login1.Text = " Please Login "
        Me.Login1.Visible = False
        '
        'LinkLabel1
        '
        Me.LinkLabel1.AutoSize = True
        Me.LinkLabel1.BackColor = System.Drawing.Color.Transparent
        Me.LinkLabel1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkLabel1.LinkColor = System.Drawing.Color.White
        Me.LinkLabel1.Location = New System.Drawing.Point(264, 169)
        Me.LinkLabel1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(173, 25)
        Me.LinkLabel1.TabIndex = 16
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "Change Password"
        '
        'Password
        '
        Me.Password.BackColor = System.Drawing.Color.White
        Me.Password.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Password.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Password.Location = New System.Drawing.Point(228, 108)
        Me.Password.Margin = New System.Windows.Forms.Padding(25, 4, 4, 4)
        Me.Password.Name = "Password"
        Me.Password.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.Password.Size = New System.Drawing.Size(228, 37)
        Me.Password.TabIndex = 1
        Me.Password.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'UserName
        '
        Me.UserName.BackColor = System.Drawing.Color.White
        Me.UserName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.UserName.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UserName.Location = New System.Drawing.Point(228, 59)
        Me.UserName.Margin = New System.Windows.Forms.Padding(25, 4, 4, 4)
        Me.UserName.Name = "UserName"
        Me.UserName.Size = New System.Drawing.Size(228, 37)
        Me.UserName.TabIndex = 0
        Me.UserName.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.White
        Me.Label2.Location = New System.Drawing.Point(100, 111)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(119, 25)
        Me.Label2.TabIndex = 12
        Me.Label2.Text = " Password:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(91, 62)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(126, 25)
        Me.Label1.TabIndex = 13
        Me.Label1.Text = "User Name:"
        '
        'BtnGo
        '
        Me.BtnGo.BackColor = System.Drawing.Color.DodgerBlue
        Me.BtnGo.FlatAppearance.BorderColor = System.Drawing.Color.Tomato
        Me.BtnGo.FlatAppearance.BorderSize = 3
        Me.BtnGo.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Silver
        Me.BtnGo.FlatAppearance.MouseOverBackColor = System.Drawing.Color.LightCoral
        Me.BtnGo.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnGo.Font = New System.Drawing.Font("Consolas", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnGo.Location = New System.Drawing.Point(478, 59)
        Me.BtnGo.Margin = New System.Windows.Forms.Padding(4)
        Me.BtnGo.Name = "BtnGo"
        Me.BtnGo.Size = New System.Drawing.Size(132, 88)
        Me.BtnGo.TabIndex = 2
        Me.BtnGo.Text = "LOG-IN"
        Me.BtnGo.UseVisualStyleBackColor = False
        '
        'mdiform
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(120.0!, 120.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.Lavender
        Me.BackgroundImage = My.Resources.Resources.el_BG
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.ClientSize = New System.Drawing.Size(1746, 546)
        Me.Controls.Add(Me.PnlSearch)
        Me.Controls.Add(Me.LoginPanel)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.IsMdiContainer = True
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "mdiform"
        Me.Text = "EasyLAB"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        CType(Me.EventLog1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        CType(Me.DGW1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.PnlSearch.ResumeLayout(False)
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LoginPanel.ResumeLayout(False)
        Me.LicPanel.ResumeLayout(False)
        Me.LicPanel.PerformLayout()
        CType(Me.licNotice, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Login1.ResumeLayout(False)
        Me.Login1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
