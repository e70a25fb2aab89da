Partial Class Clinic_Billdetails
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Clinic_Billdetails))
        Me.cbodr = New System.Windows.Forms.TextBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.btnTR = New System.Windows.Forms.Button()
        Me.LblOldBalance = New System.Windows.Forms.Label()
        Me.lblOBalance = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.PrnLaser = New System.Windows.Forms.CheckBox()
        Me.tRate = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.lblMail = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.ChkCbc = New System.Windows.Forms.CheckBox()
        Me.btnEditCustomer = New System.Windows.Forms.Button()
        Me.lblLoc = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Gtotal = New System.Windows.Forms.TextBox()
        Me.tType = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.txtAdv = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument()
        Me.lblIP = New System.Windows.Forms.Label()
        Me.lblPassword = New System.Windows.Forms.Label()
        Me.txtIP = New System.Windows.Forms.TextBox()
        Me.ChkType = New System.Windows.Forms.CheckBox()
        Me.BtnBarcode = New System.Windows.Forms.Button()
        Me.BtnReport = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnTRemove = New System.Windows.Forms.Button()
        Me.TxtTests = New System.Windows.Forms.TextBox()
        Me.txtNotes = New System.Windows.Forms.TextBox()
        Me.PrintDocument3 = New System.Drawing.Printing.PrintDocument()
        Me.tName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PrintDocument2 = New System.Drawing.Printing.PrintDocument()
        Me.tID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.lblNewBill = New System.Windows.Forms.Label()
        Me.LblCustId = New System.Windows.Forms.Label()
        Me.TESTID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SerialNo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TEST = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LblCid = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.LblAge = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.RATE = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DgwTests = New System.Windows.Forms.DataGridView()
        Me.LblPhone = New System.Windows.Forms.Label()
        Me.LblName = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.mobile_num = New System.Windows.Forms.Label()
        Me.LblDate = New System.Windows.Forms.Label()
        Me.DgPAY = New System.Windows.Forms.DataGridView()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BtnNext = New System.Windows.Forms.Button()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.TxtDiscount = New System.Windows.Forms.TextBox()
        Me.TxtTotal = New System.Windows.Forms.TextBox()
        Me.LblSample = New System.Windows.Forms.Label()
        Me.TxtBalance = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TxtBill = New System.Windows.Forms.TextBox()
        Me.BtnPre = New System.Windows.Forms.Button()
        Me.btnPrint = New System.Windows.Forms.Button()
        Me.BtnSave = New System.Windows.Forms.Button()
        Me.DGW1 = New System.Windows.Forms.DataGridView()
        Me.PrintLaserBill = New System.Drawing.Printing.PrintDocument()
        Me.PrintBillDoubleRate = New System.Drawing.Printing.PrintDocument()
        CType(Me.DgwTests, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DgPAY, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGW1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cbodr
        '
        Me.cbodr.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.cbodr.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
        Me.cbodr.BackColor = System.Drawing.Color.White
        Me.cbodr.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.cbodr.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbodr.Location = New System.Drawing.Point(122, 225)
        Me.cbodr.Name = "cbodr"
        Me.cbodr.Size = New System.Drawing.Size(320, 26)
        Me.cbodr.TabIndex = 256
        '
        'Button1
        '
        Me.Button1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button1.Location = New System.Drawing.Point(447, 47)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(122, 29)
        Me.Button1.TabIndex = 255
        Me.Button1.Text = "Thank You SMS"
        Me.Button1.UseVisualStyleBackColor = True
        Me.Button1.Visible = False
        '
        'btnTR
        '
        Me.btnTR.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnTR.Location = New System.Drawing.Point(6, 461)
        Me.btnTR.Name = "btnTR"
        Me.btnTR.Size = New System.Drawing.Size(66, 48)
        Me.btnTR.TabIndex = 254
        Me.btnTR.Text = "Print Test Request"
        Me.btnTR.UseVisualStyleBackColor = True
        Me.btnTR.Visible = False
        '
        'LblOldBalance
        '
        Me.LblOldBalance.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.LblOldBalance.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LblOldBalance.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblOldBalance.Location = New System.Drawing.Point(584, 43)
        Me.LblOldBalance.Name = "LblOldBalance"
        Me.LblOldBalance.Size = New System.Drawing.Size(110, 33)
        Me.LblOldBalance.TabIndex = 253
        Me.LblOldBalance.Visible = False
        '
        'lblOBalance
        '
        Me.lblOBalance.AutoSize = True
        Me.lblOBalance.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblOBalance.ForeColor = System.Drawing.Color.Red
        Me.lblOBalance.Location = New System.Drawing.Point(580, 15)
        Me.lblOBalance.Name = "lblOBalance"
        Me.lblOBalance.Size = New System.Drawing.Size(124, 24)
        Me.lblOBalance.TabIndex = 252
        Me.lblOBalance.Text = "Old Balance"
        Me.lblOBalance.Visible = False
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.ForeColor = System.Drawing.Color.Red
        Me.Label12.Location = New System.Drawing.Point(13, 510)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(61, 20)
        Me.Label12.TabIndex = 251
        Me.Label12.Text = "Notes:"
        '
        'PrnLaser
        '
        Me.PrnLaser.AutoSize = True
        Me.PrnLaser.Checked = True
        Me.PrnLaser.CheckState = System.Windows.Forms.CheckState.Checked
        Me.PrnLaser.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PrnLaser.Location = New System.Drawing.Point(578, 544)
        Me.PrnLaser.Name = "PrnLaser"
        Me.PrnLaser.Size = New System.Drawing.Size(109, 20)
        Me.PrnLaser.TabIndex = 249
        Me.PrnLaser.TabStop = False
        Me.PrnLaser.Text = "Print A5 Laser"
        Me.PrnLaser.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.PrnLaser.UseVisualStyleBackColor = True
        '
        'tRate
        '
        Me.tRate.HeaderText = "Rate"
        Me.tRate.Name = "tRate"
        Me.tRate.ReadOnly = True
        Me.tRate.Width = 50
        '
        'lblMail
        '
        Me.lblMail.BackColor = System.Drawing.Color.White
        Me.lblMail.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblMail.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMail.Location = New System.Drawing.Point(447, 168)
        Me.lblMail.Name = "lblMail"
        Me.lblMail.Size = New System.Drawing.Size(256, 24)
        Me.lblMail.TabIndex = 247
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!)
        Me.Label11.Location = New System.Drawing.Point(445, 150)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(73, 20)
        Me.Label11.TabIndex = 248
        Me.Label11.Text = "EMail ID:"
        '
        'ChkCbc
        '
        Me.ChkCbc.AutoSize = True
        Me.ChkCbc.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkCbc.Location = New System.Drawing.Point(452, 202)
        Me.ChkCbc.Name = "ChkCbc"
        Me.ChkCbc.Size = New System.Drawing.Size(101, 20)
        Me.ChkCbc.TabIndex = 246
        Me.ChkCbc.TabStop = False
        Me.ChkCbc.Text = "Manual CBC"
        Me.ChkCbc.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.ChkCbc.UseVisualStyleBackColor = True
        Me.ChkCbc.Visible = False
        '
        'btnEditCustomer
        '
        Me.btnEditCustomer.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnEditCustomer.Location = New System.Drawing.Point(447, 15)
        Me.btnEditCustomer.Name = "btnEditCustomer"
        Me.btnEditCustomer.Size = New System.Drawing.Size(122, 29)
        Me.btnEditCustomer.TabIndex = 245
        Me.btnEditCustomer.Text = "&Edit Customer"
        Me.btnEditCustomer.UseVisualStyleBackColor = True
        '
        'lblLoc
        '
        Me.lblLoc.BackColor = System.Drawing.Color.White
        Me.lblLoc.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblLoc.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLoc.Location = New System.Drawing.Point(122, 197)
        Me.lblLoc.Name = "lblLoc"
        Me.lblLoc.Size = New System.Drawing.Size(319, 24)
        Me.lblLoc.TabIndex = 244
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(49, 199)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(74, 20)
        Me.Label9.TabIndex = 243
        Me.Label9.Text = "Location:"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(479, 431)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(90, 18)
        Me.Label14.TabIndex = 242
        Me.Label14.Text = "Grand Total:"
        '
        'Gtotal
        '
        Me.Gtotal.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.RecentlyUsedList
        Me.Gtotal.BackColor = System.Drawing.Color.White
        Me.Gtotal.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Gtotal.Location = New System.Drawing.Point(575, 428)
        Me.Gtotal.Name = "Gtotal"
        Me.Gtotal.Size = New System.Drawing.Size(98, 24)
        Me.Gtotal.TabIndex = 241
        Me.Gtotal.TabStop = False
        Me.Gtotal.Text = "0.00"
        Me.Gtotal.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'tType
        '
        Me.tType.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.tType.HeaderText = "Type"
        Me.tType.Name = "tType"
        Me.tType.ReadOnly = True
        '
        'txtAdv
        '
        Me.txtAdv.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.RecentlyUsedList
        Me.txtAdv.BackColor = System.Drawing.Color.White
        Me.txtAdv.Enabled = False
        Me.txtAdv.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtAdv.Location = New System.Drawing.Point(575, 455)
        Me.txtAdv.Name = "txtAdv"
        Me.txtAdv.Size = New System.Drawing.Size(98, 24)
        Me.txtAdv.TabIndex = 240
        Me.txtAdv.TabStop = False
        Me.txtAdv.Text = "0.00"
        Me.txtAdv.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(501, 458)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(68, 18)
        Me.Label4.TabIndex = 239
        Me.Label4.Text = "Advance:"
        '
        'PrintDocument1
        '
        '
        'lblIP
        '
        Me.lblIP.AutoSize = True
        Me.lblIP.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblIP.Location = New System.Drawing.Point(449, 117)
        Me.lblIP.Name = "lblIP"
        Me.lblIP.Size = New System.Drawing.Size(57, 20)
        Me.lblIP.TabIndex = 238
        Me.lblIP.Text = "Other :"
        Me.lblIP.Visible = False
        '
        'lblPassword
        '
        Me.lblPassword.BackColor = System.Drawing.Color.MistyRose
        Me.lblPassword.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblPassword.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPassword.Location = New System.Drawing.Point(449, 82)
        Me.lblPassword.Name = "lblPassword"
        Me.lblPassword.Size = New System.Drawing.Size(142, 24)
        Me.lblPassword.TabIndex = 237
        Me.lblPassword.Visible = False
        '
        'txtIP
        '
        Me.txtIP.BackColor = System.Drawing.Color.White
        Me.txtIP.Enabled = False
        Me.txtIP.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtIP.Location = New System.Drawing.Point(508, 109)
        Me.txtIP.Name = "txtIP"
        Me.txtIP.Size = New System.Drawing.Size(120, 26)
        Me.txtIP.TabIndex = 236
        Me.txtIP.Visible = False
        '
        'ChkType
        '
        Me.ChkType.AutoSize = True
        Me.ChkType.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkType.Location = New System.Drawing.Point(577, 202)
        Me.ChkType.Name = "ChkType"
        Me.ChkType.Size = New System.Drawing.Size(113, 20)
        Me.ChkType.TabIndex = 235
        Me.ChkType.TabStop = False
        Me.ChkType.Text = "CustomerData"
        Me.ChkType.UseVisualStyleBackColor = True
        Me.ChkType.Visible = False
        '
        'BtnBarcode
        '
        Me.BtnBarcode.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!)
        Me.BtnBarcode.Location = New System.Drawing.Point(572, 228)
        Me.BtnBarcode.Name = "BtnBarcode"
        Me.BtnBarcode.Size = New System.Drawing.Size(110, 28)
        Me.BtnBarcode.TabIndex = 234
        Me.BtnBarcode.Text = "Print Barcode"
        Me.BtnBarcode.UseVisualStyleBackColor = True
        Me.BtnBarcode.Visible = False
        '
        'BtnReport
        '
        Me.BtnReport.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!)
        Me.BtnReport.Location = New System.Drawing.Point(451, 228)
        Me.BtnReport.Name = "BtnReport"
        Me.BtnReport.Size = New System.Drawing.Size(110, 28)
        Me.BtnReport.TabIndex = 233
        Me.BtnReport.Text = "Open Report"
        Me.BtnReport.UseVisualStyleBackColor = True
        Me.BtnReport.Visible = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!)
        Me.Label1.Location = New System.Drawing.Point(7, 56)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(117, 20)
        Me.Label1.TabIndex = 232
        Me.Label1.Text = "Date and Time:"
        '
        'btnTRemove
        '
        Me.btnTRemove.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!)
        Me.btnTRemove.Location = New System.Drawing.Point(332, 15)
        Me.btnTRemove.Name = "btnTRemove"
        Me.btnTRemove.Size = New System.Drawing.Size(110, 29)
        Me.btnTRemove.TabIndex = 210
        Me.btnTRemove.Text = "Cancel Bill"
        Me.btnTRemove.UseVisualStyleBackColor = True
        '
        'TxtTests
        '
        Me.TxtTests.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.TxtTests.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
        Me.TxtTests.BackColor = System.Drawing.Color.Ivory
        Me.TxtTests.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!)
        Me.TxtTests.Location = New System.Drawing.Point(76, 288)
        Me.TxtTests.Name = "TxtTests"
        Me.TxtTests.Size = New System.Drawing.Size(366, 22)
        Me.TxtTests.TabIndex = 204
        '
        'txtNotes
        '
        Me.txtNotes.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNotes.ForeColor = System.Drawing.Color.Red
        Me.txtNotes.Location = New System.Drawing.Point(74, 512)
        Me.txtNotes.Multiline = True
        Me.txtNotes.Name = "txtNotes"
        Me.txtNotes.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtNotes.Size = New System.Drawing.Size(370, 52)
        Me.txtNotes.TabIndex = 250
        '
        'PrintDocument3
        '
        '
        'tName
        '
        Me.tName.HeaderText = "Name"
        Me.tName.Name = "tName"
        Me.tName.ReadOnly = True
        Me.tName.Width = 230
        '
        'PrintDocument2
        '
        '
        'tID
        '
        Me.tID.HeaderText = "ID"
        Me.tID.Name = "tID"
        Me.tID.ReadOnly = True
        Me.tID.Width = 40
        '
        'lblNewBill
        '
        Me.lblNewBill.BackColor = System.Drawing.Color.White
        Me.lblNewBill.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblNewBill.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNewBill.Location = New System.Drawing.Point(592, 53)
        Me.lblNewBill.Name = "lblNewBill"
        Me.lblNewBill.Size = New System.Drawing.Size(76, 24)
        Me.lblNewBill.TabIndex = 230
        Me.lblNewBill.Visible = False
        '
        'LblCustId
        '
        Me.LblCustId.BackColor = System.Drawing.Color.White
        Me.LblCustId.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LblCustId.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblCustId.Location = New System.Drawing.Point(592, 16)
        Me.LblCustId.Name = "LblCustId"
        Me.LblCustId.Size = New System.Drawing.Size(76, 24)
        Me.LblCustId.TabIndex = 229
        Me.LblCustId.Visible = False
        '
        'TESTID
        '
        Me.TESTID.HeaderText = "ID"
        Me.TESTID.Name = "TESTID"
        Me.TESTID.ReadOnly = True
        Me.TESTID.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.TESTID.Visible = False
        Me.TESTID.Width = 60
        '
        'SerialNo
        '
        Me.SerialNo.HeaderText = ""
        Me.SerialNo.Name = "SerialNo"
        Me.SerialNo.ReadOnly = True
        Me.SerialNo.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.SerialNo.Width = 25
        '
        'TEST
        '
        Me.TEST.FillWeight = 5.076141!
        Me.TEST.HeaderText = "TEST NAME"
        Me.TEST.Name = "TEST"
        Me.TEST.ReadOnly = True
        Me.TEST.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.TEST.Width = 280
        '
        'LblCid
        '
        Me.LblCid.BackColor = System.Drawing.Color.MistyRose
        Me.LblCid.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LblCid.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblCid.Location = New System.Drawing.Point(350, 82)
        Me.LblCid.Name = "LblCid"
        Me.LblCid.Size = New System.Drawing.Size(94, 24)
        Me.LblCid.TabIndex = 228
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!)
        Me.Label7.Location = New System.Drawing.Point(238, 84)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(103, 20)
        Me.Label7.TabIndex = 227
        Me.Label7.Text = "Customer ID:"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!)
        Me.Label8.Location = New System.Drawing.Point(37, 229)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(86, 20)
        Me.Label8.TabIndex = 226
        Me.Label8.Text = "Ref. By Dr:"
        '
        'LblAge
        '
        Me.LblAge.BackColor = System.Drawing.Color.White
        Me.LblAge.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LblAge.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblAge.Location = New System.Drawing.Point(124, 139)
        Me.LblAge.Name = "LblAge"
        Me.LblAge.Size = New System.Drawing.Size(320, 24)
        Me.LblAge.TabIndex = 225
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!)
        Me.Label5.Location = New System.Drawing.Point(42, 141)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(81, 20)
        Me.Label5.TabIndex = 224
        Me.Label5.Text = "Age / Sex:"
        '
        'RATE
        '
        Me.RATE.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle1.Format = "C2"
        DataGridViewCellStyle1.NullValue = Nothing
        Me.RATE.DefaultCellStyle = DataGridViewCellStyle1
        Me.RATE.FillWeight = 194.9239!
        Me.RATE.HeaderText = "RATE"
        Me.RATE.Name = "RATE"
        Me.RATE.ReadOnly = True
        Me.RATE.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.RATE.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        '
        'DgwTests
        '
        Me.DgwTests.AllowUserToAddRows = False
        Me.DgwTests.AllowUserToDeleteRows = False
        Me.DgwTests.AllowUserToOrderColumns = True
        Me.DgwTests.AllowUserToResizeColumns = False
        Me.DgwTests.AllowUserToResizeRows = False
        Me.DgwTests.BackgroundColor = System.Drawing.SystemColors.ButtonHighlight
        Me.DgwTests.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.Disable
        Me.DgwTests.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DgwTests.ColumnHeadersVisible = False
        Me.DgwTests.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.tID, Me.tName, Me.tRate, Me.tType})
        Me.DgwTests.GridColor = System.Drawing.SystemColors.ControlLight
        Me.DgwTests.Location = New System.Drawing.Point(74, 310)
        Me.DgwTests.MultiSelect = False
        Me.DgwTests.Name = "DgwTests"
        Me.DgwTests.ReadOnly = True
        Me.DgwTests.RowHeadersVisible = False
        Me.DgwTests.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.DgwTests.Size = New System.Drawing.Size(368, 140)
        Me.DgwTests.TabIndex = 231
        Me.DgwTests.Visible = False
        '
        'LblPhone
        '
        Me.LblPhone.BackColor = System.Drawing.Color.White
        Me.LblPhone.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LblPhone.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblPhone.Location = New System.Drawing.Point(123, 168)
        Me.LblPhone.Name = "LblPhone"
        Me.LblPhone.Size = New System.Drawing.Size(319, 24)
        Me.LblPhone.TabIndex = 222
        '
        'LblName
        '
        Me.LblName.BackColor = System.Drawing.Color.White
        Me.LblName.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LblName.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblName.Location = New System.Drawing.Point(124, 111)
        Me.LblName.Name = "LblName"
        Me.LblName.Size = New System.Drawing.Size(320, 24)
        Me.LblName.TabIndex = 223
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!)
        Me.Label3.Location = New System.Drawing.Point(67, 113)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(55, 20)
        Me.Label3.TabIndex = 221
        Me.Label3.Text = "Name:"
        '
        'mobile_num
        '
        Me.mobile_num.AutoSize = True
        Me.mobile_num.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!)
        Me.mobile_num.Location = New System.Drawing.Point(62, 170)
        Me.mobile_num.Name = "mobile_num"
        Me.mobile_num.Size = New System.Drawing.Size(59, 20)
        Me.mobile_num.TabIndex = 220
        Me.mobile_num.Text = "Mobile:"
        '
        'LblDate
        '
        Me.LblDate.BackColor = System.Drawing.Color.White
        Me.LblDate.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LblDate.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!)
        Me.LblDate.Location = New System.Drawing.Point(124, 54)
        Me.LblDate.Name = "LblDate"
        Me.LblDate.Size = New System.Drawing.Size(319, 24)
        Me.LblDate.TabIndex = 219
        '
        'DgPAY
        '
        Me.DgPAY.AccessibleRole = System.Windows.Forms.AccessibleRole.None
        Me.DgPAY.AllowUserToResizeColumns = False
        Me.DgPAY.AllowUserToResizeRows = False
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.NullValue = Nothing
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DgPAY.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.DgPAY.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DgPAY.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.Column2})
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DgPAY.DefaultCellStyle = DataGridViewCellStyle3
        Me.DgPAY.Location = New System.Drawing.Point(451, 263)
        Me.DgPAY.MultiSelect = False
        Me.DgPAY.Name = "DgPAY"
        Me.DgPAY.RowHeadersVisible = False
        Me.DgPAY.Size = New System.Drawing.Size(232, 104)
        Me.DgPAY.TabIndex = 207
        '
        'Column1
        '
        Me.Column1.HeaderText = "Date"
        Me.Column1.Name = "Column1"
        Me.Column1.ReadOnly = True
        Me.Column1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.Column1.Width = 120
        '
        'Column2
        '
        Me.Column2.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.Column2.HeaderText = "Payment"
        Me.Column2.Name = "Column2"
        Me.Column2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        '
        'BtnNext
        '
        Me.BtnNext.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!)
        Me.BtnNext.Location = New System.Drawing.Point(226, 15)
        Me.BtnNext.Name = "BtnNext"
        Me.BtnNext.Size = New System.Drawing.Size(97, 29)
        Me.BtnNext.TabIndex = 218
        Me.BtnNext.Text = "Next Bill >"
        Me.BtnNext.UseVisualStyleBackColor = True
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!)
        Me.Label10.Location = New System.Drawing.Point(499, 484)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(71, 20)
        Me.Label10.TabIndex = 216
        Me.Label10.Text = "Balance:"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!)
        Me.Label6.Location = New System.Drawing.Point(494, 403)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(76, 20)
        Me.Label6.TabIndex = 215
        Me.Label6.Text = "Discount:"
        '
        'TxtDiscount
        '
        Me.TxtDiscount.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.RecentlyUsedList
        Me.TxtDiscount.BackColor = System.Drawing.Color.White
        Me.TxtDiscount.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtDiscount.Location = New System.Drawing.Point(575, 401)
        Me.TxtDiscount.Name = "TxtDiscount"
        Me.TxtDiscount.Size = New System.Drawing.Size(98, 24)
        Me.TxtDiscount.TabIndex = 206
        Me.TxtDiscount.TabStop = False
        Me.TxtDiscount.Text = "0.00"
        Me.TxtDiscount.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TxtTotal
        '
        Me.TxtTotal.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.RecentlyUsedList
        Me.TxtTotal.BackColor = System.Drawing.Color.White
        Me.TxtTotal.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtTotal.Location = New System.Drawing.Point(575, 373)
        Me.TxtTotal.Name = "TxtTotal"
        Me.TxtTotal.ReadOnly = True
        Me.TxtTotal.Size = New System.Drawing.Size(98, 24)
        Me.TxtTotal.TabIndex = 214
        Me.TxtTotal.Text = " 0.00"
        Me.TxtTotal.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'LblSample
        '
        Me.LblSample.AutoSize = True
        Me.LblSample.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!)
        Me.LblSample.Location = New System.Drawing.Point(31, 84)
        Me.LblSample.Name = "LblSample"
        Me.LblSample.Size = New System.Drawing.Size(93, 20)
        Me.LblSample.TabIndex = 212
        Me.LblSample.Text = "Bill Number:"
        '
        'TxtBalance
        '
        Me.TxtBalance.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.RecentlyUsedList
        Me.TxtBalance.BackColor = System.Drawing.Color.White
        Me.TxtBalance.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtBalance.Location = New System.Drawing.Point(575, 483)
        Me.TxtBalance.Name = "TxtBalance"
        Me.TxtBalance.ReadOnly = True
        Me.TxtBalance.Size = New System.Drawing.Size(98, 24)
        Me.TxtBalance.TabIndex = 217
        Me.TxtBalance.Text = " 0.00"
        Me.TxtBalance.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!)
        Me.Label2.Location = New System.Drawing.Point(522, 376)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(48, 20)
        Me.Label2.TabIndex = 213
        Me.Label2.Text = "Total:"
        '
        'TxtBill
        '
        Me.TxtBill.BackColor = System.Drawing.Color.White
        Me.TxtBill.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtBill.Location = New System.Drawing.Point(124, 81)
        Me.TxtBill.Name = "TxtBill"
        Me.TxtBill.Size = New System.Drawing.Size(109, 26)
        Me.TxtBill.TabIndex = 203
        '
        'BtnPre
        '
        Me.BtnPre.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!)
        Me.BtnPre.Location = New System.Drawing.Point(124, 15)
        Me.BtnPre.Name = "BtnPre"
        Me.BtnPre.Size = New System.Drawing.Size(97, 29)
        Me.BtnPre.TabIndex = 211
        Me.BtnPre.Text = "< Previous Bill"
        Me.BtnPre.UseVisualStyleBackColor = True
        '
        'btnPrint
        '
        Me.btnPrint.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!)
        Me.btnPrint.Location = New System.Drawing.Point(575, 512)
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(110, 29)
        Me.btnPrint.TabIndex = 209
        Me.btnPrint.Text = "Print"
        Me.btnPrint.UseVisualStyleBackColor = True
        '
        'BtnSave
        '
        Me.BtnSave.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!)
        Me.BtnSave.Location = New System.Drawing.Point(460, 512)
        Me.BtnSave.Name = "BtnSave"
        Me.BtnSave.Size = New System.Drawing.Size(110, 29)
        Me.BtnSave.TabIndex = 208
        Me.BtnSave.Text = "Save Bill"
        Me.BtnSave.UseVisualStyleBackColor = True
        '
        'DGW1
        '
        Me.DGW1.AllowUserToAddRows = False
        Me.DGW1.AllowUserToDeleteRows = False
        Me.DGW1.AllowUserToOrderColumns = True
        Me.DGW1.AllowUserToResizeColumns = False
        Me.DGW1.AllowUserToResizeRows = False
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DGW1.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle4
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DGW1.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle5
        Me.DGW1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.DGW1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.TESTID, Me.SerialNo, Me.TEST, Me.RATE})
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle6.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle6.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DGW1.DefaultCellStyle = DataGridViewCellStyle6
        Me.DGW1.Location = New System.Drawing.Point(74, 263)
        Me.DGW1.MultiSelect = False
        Me.DGW1.Name = "DGW1"
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle7.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle7.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle7.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle7.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle7.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DGW1.RowHeadersDefaultCellStyle = DataGridViewCellStyle7
        Me.DGW1.RowHeadersVisible = False
        Me.DGW1.RowHeadersWidth = 25
        DataGridViewCellStyle8.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DGW1.RowsDefaultCellStyle = DataGridViewCellStyle8
        Me.DGW1.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.DGW1.Size = New System.Drawing.Size(369, 245)
        Me.DGW1.TabIndex = 205
        '
        'PrintLaserBill
        '
        '
        'PrintBillDoubleRate
        '
        '
        'Clinic_Billdetails
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(712, 579)
        Me.Controls.Add(Me.cbodr)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.btnTR)
        Me.Controls.Add(Me.LblOldBalance)
        Me.Controls.Add(Me.lblOBalance)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.PrnLaser)
        Me.Controls.Add(Me.lblMail)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.ChkCbc)
        Me.Controls.Add(Me.btnEditCustomer)
        Me.Controls.Add(Me.lblLoc)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.Gtotal)
        Me.Controls.Add(Me.txtAdv)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.lblIP)
        Me.Controls.Add(Me.lblPassword)
        Me.Controls.Add(Me.txtIP)
        Me.Controls.Add(Me.ChkType)
        Me.Controls.Add(Me.BtnBarcode)
        Me.Controls.Add(Me.BtnReport)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnTRemove)
        Me.Controls.Add(Me.TxtTests)
        Me.Controls.Add(Me.txtNotes)
        Me.Controls.Add(Me.lblNewBill)
        Me.Controls.Add(Me.LblCustId)
        Me.Controls.Add(Me.LblCid)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.LblAge)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.DgwTests)
        Me.Controls.Add(Me.LblPhone)
        Me.Controls.Add(Me.LblName)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.mobile_num)
        Me.Controls.Add(Me.LblDate)
        Me.Controls.Add(Me.DgPAY)
        Me.Controls.Add(Me.BtnNext)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.TxtDiscount)
        Me.Controls.Add(Me.TxtTotal)
        Me.Controls.Add(Me.LblSample)
        Me.Controls.Add(Me.TxtBalance)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.TxtBill)
        Me.Controls.Add(Me.BtnPre)
        Me.Controls.Add(Me.btnPrint)
        Me.Controls.Add(Me.BtnSave)
        Me.Controls.Add(Me.DGW1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.Name = "Clinic_Billdetails"
        Me.Text = "Clinic Bills"
        CType(Me.DgwTests, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DgPAY, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGW1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
