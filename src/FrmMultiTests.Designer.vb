Partial Class FrmMultiTests
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.DGW1 = New System.Windows.Forms.DataGridView()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.PDFEmail = New System.Windows.Forms.Button()
        Me.btnSelect = New System.Windows.Forms.Button()
        Me.btnGet = New System.Windows.Forms.Button()
        Me.cboLoc = New System.Windows.Forms.ComboBox()
        Me.BilledDate = New System.Windows.Forms.DateTimePicker()
        Me.btnSavePDF = New System.Windows.Forms.Button()
        Me.BtnSave = New System.Windows.Forms.Button()
        Me.Button8 = New System.Windows.Forms.Button()
        Me.lstBills = New System.Windows.Forms.CheckedListBox()
        Me.ComboBox1 = New System.Windows.Forms.ListBox()
        Me.Bcc1 = New Spire.Barcode.Forms.BarCodeControl()
        Me.StatusPanel = New System.Windows.Forms.Panel()
        Me.LblUpload = New System.Windows.Forms.Label()
        Me.stsEmail = New System.Windows.Forms.Label()
        Me.BtnApprove = New System.Windows.Forms.Button()
        Me.ID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TestName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Value = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Nextc = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Unit = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Range = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Section = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.DGW1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.StatusPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'DGW1
        '
        Me.DGW1.AllowUserToResizeColumns = False
        Me.DGW1.AllowUserToResizeRows = False
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DGW1.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.DGW1.BackgroundColor = System.Drawing.SystemColors.ControlLightLight
        Me.DGW1.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
        Me.DGW1.ColumnHeadersHeight = 35
        Me.DGW1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.DGW1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ID, Me.Column1, Me.TestName, Me.Value, Me.Nextc, Me.Unit, Me.Range, Me.Column2, Me.Column3, Me.Column4, Me.Column5, Me.Section})
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.Padding = New System.Windows.Forms.Padding(0, 5, 0, 5)
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DGW1.DefaultCellStyle = DataGridViewCellStyle2
        Me.DGW1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DGW1.GridColor = System.Drawing.SystemColors.Desktop
        Me.DGW1.Location = New System.Drawing.Point(0, 51)
        Me.DGW1.Name = "DGW1"
        Me.DGW1.RowHeadersVisible = False
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DGW1.RowsDefaultCellStyle = DataGridViewCellStyle3
        Me.DGW1.RowTemplate.Height = 35
        Me.DGW1.Size = New System.Drawing.Size(810, 453)
        Me.DGW1.TabIndex = 59
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.BtnApprove)
        Me.GroupBox1.Controls.Add(Me.PDFEmail)
        Me.GroupBox1.Controls.Add(Me.btnSelect)
        Me.GroupBox1.Controls.Add(Me.btnGet)
        Me.GroupBox1.Controls.Add(Me.cboLoc)
        Me.GroupBox1.Controls.Add(Me.BilledDate)
        Me.GroupBox1.Controls.Add(Me.btnSavePDF)
        Me.GroupBox1.Controls.Add(Me.BtnSave)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(1027, 51)
        Me.GroupBox1.TabIndex = 63
        Me.GroupBox1.TabStop = False
        '
        'PDFEmail
        '
        Me.PDFEmail.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PDFEmail.Location = New System.Drawing.Point(861, 15)
        Me.PDFEmail.Name = "PDFEmail"
        Me.PDFEmail.Size = New System.Drawing.Size(80, 30)
        Me.PDFEmail.TabIndex = 324
        Me.PDFEmail.Text = "Email PDF"
        Me.PDFEmail.UseVisualStyleBackColor = True
        '
        'btnSelect
        '
        Me.btnSelect.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSelect.Location = New System.Drawing.Point(943, 15)
        Me.btnSelect.Name = "btnSelect"
        Me.btnSelect.Size = New System.Drawing.Size(80, 30)
        Me.btnSelect.TabIndex = 323
        Me.btnSelect.Text = "Select Bills"
        Me.btnSelect.UseVisualStyleBackColor = True
        '
        'btnGet
        '
        Me.btnGet.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnGet.Location = New System.Drawing.Point(521, 15)
        Me.btnGet.Name = "btnGet"
        Me.btnGet.Size = New System.Drawing.Size(93, 30)
        Me.btnGet.TabIndex = 322
        Me.btnGet.Text = "Get Results"
        Me.btnGet.UseVisualStyleBackColor = True
        '
        'cboLoc
        '
        Me.cboLoc.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.cboLoc.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cboLoc.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboLoc.FormattingEnabled = True
        Me.cboLoc.Location = New System.Drawing.Point(6, 15)
        Me.cboLoc.Name = "cboLoc"
        Me.cboLoc.Size = New System.Drawing.Size(350, 28)
        Me.cboLoc.TabIndex = 319
        '
        'BilledDate
        '
        Me.BilledDate.CustomFormat = "dd-MMM-yyyy"
        Me.BilledDate.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BilledDate.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.BilledDate.Location = New System.Drawing.Point(362, 15)
        Me.BilledDate.Name = "BilledDate"
        Me.BilledDate.Size = New System.Drawing.Size(153, 29)
        Me.BilledDate.TabIndex = 318
        '
        'btnSavePDF
        '
        Me.btnSavePDF.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSavePDF.Location = New System.Drawing.Point(780, 15)
        Me.btnSavePDF.Name = "btnSavePDF"
        Me.btnSavePDF.Size = New System.Drawing.Size(80, 30)
        Me.btnSavePDF.TabIndex = 58
        Me.btnSavePDF.Text = "Save PDF"
        Me.btnSavePDF.UseVisualStyleBackColor = True
        '
        'BtnSave
        '
        Me.BtnSave.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnSave.Location = New System.Drawing.Point(617, 15)
        Me.BtnSave.Name = "BtnSave"
        Me.BtnSave.Size = New System.Drawing.Size(80, 30)
        Me.BtnSave.TabIndex = 57
        Me.BtnSave.Text = " SAVE"
        Me.BtnSave.UseVisualStyleBackColor = True
        '
        'Button8
        '
        Me.Button8.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Button8.FlatAppearance.BorderColor = System.Drawing.Color.Gainsboro
        Me.Button8.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button8.Font = New System.Drawing.Font("Impact", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button8.Location = New System.Drawing.Point(485, 55)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(25, 30)
        Me.Button8.TabIndex = 320
        Me.Button8.Text = ">"
        Me.Button8.UseVisualStyleBackColor = False
        '
        'lstBills
        '
        Me.lstBills.Dock = System.Windows.Forms.DockStyle.Right
        Me.lstBills.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstBills.FormattingEnabled = True
        Me.lstBills.Location = New System.Drawing.Point(810, 51)
        Me.lstBills.Name = "lstBills"
        Me.lstBills.Size = New System.Drawing.Size(217, 453)
        Me.lstBills.TabIndex = 0
        '
        'ComboBox1
        '
        Me.ComboBox1.BackColor = System.Drawing.Color.PaleTurquoise
        Me.ComboBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.HorizontalScrollbar = True
        Me.ComboBox1.ItemHeight = 16
        Me.ComboBox1.Location = New System.Drawing.Point(236, 102)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(170, 116)
        Me.ComboBox1.TabIndex = 321
        Me.ComboBox1.Visible = False
        '
        'Bcc1
        '
        Me.Bcc1.BarHeight = 7.8!
        Me.Bcc1.BorderColor = System.Drawing.Color.White
        Me.Bcc1.BorderWidth = 1.0!
        Me.Bcc1.Data = "0"
        Me.Bcc1.Data2D = "0"
        Me.Bcc1.DpiX = 200.0!
        Me.Bcc1.DpiY = 200.0!
        Me.Bcc1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Bcc1.ImageHeight = 40.0!
        Me.Bcc1.ImageWidth = 120.0!
        Me.Bcc1.Location = New System.Drawing.Point(458, 202)
        Me.Bcc1.Name = "Bcc1"
        Me.Bcc1.Rotate = 0.0!
        Me.Bcc1.ShowText = False
        Me.Bcc1.Size = New System.Drawing.Size(291, 77)
        Me.Bcc1.SupSpace = 4.0!
        Me.Bcc1.TabIndex = 322
        Me.Bcc1.TextFont = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Bcc1.TopText = "BarCode"
        Me.Bcc1.TopTextFont = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Bcc1.UseChecksum = CType(1, Spire.Barcode.CheckSumMode)
        Me.Bcc1.Visible = False
        Me.Bcc1.WideNarrowRatio = 3.0!
        Me.Bcc1.XYRatio = 0.0!
        Me.Bcc1.Y = 2.0!
        '
        'StatusPanel
        '
        Me.StatusPanel.BackColor = System.Drawing.Color.LightSkyBlue
        Me.StatusPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.StatusPanel.Controls.Add(Me.LblUpload)
        Me.StatusPanel.Controls.Add(Me.stsEmail)
        Me.StatusPanel.Location = New System.Drawing.Point(169, 182)
        Me.StatusPanel.Name = "StatusPanel"
        Me.StatusPanel.Size = New System.Drawing.Size(689, 140)
        Me.StatusPanel.TabIndex = 323
        Me.StatusPanel.Visible = False
        '
        'LblUpload
        '
        Me.LblUpload.AutoSize = True
        Me.LblUpload.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblUpload.ForeColor = System.Drawing.Color.Red
        Me.LblUpload.Location = New System.Drawing.Point(139, 19)
        Me.LblUpload.Name = "LblUpload"
        Me.LblUpload.Size = New System.Drawing.Size(408, 31)
        Me.LblUpload.TabIndex = 2
        Me.LblUpload.Text = "Uploading Data.... Please Wait..."
        Me.LblUpload.Visible = False
        '
        'stsEmail
        '
        Me.stsEmail.AutoSize = True
        Me.stsEmail.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.stsEmail.ForeColor = System.Drawing.Color.Red
        Me.stsEmail.Location = New System.Drawing.Point(100, 50)
        Me.stsEmail.Name = "stsEmail"
        Me.stsEmail.Size = New System.Drawing.Size(474, 37)
        Me.stsEmail.TabIndex = 0
        Me.stsEmail.Text = "Sending Email..... Please Wait..."
        '
        'BtnApprove
        '
        Me.BtnApprove.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnApprove.Location = New System.Drawing.Point(699, 15)
        Me.BtnApprove.Name = "BtnApprove"
        Me.BtnApprove.Size = New System.Drawing.Size(80, 30)
        Me.BtnApprove.TabIndex = 325
        Me.BtnApprove.Text = "Approve"
        Me.BtnApprove.UseVisualStyleBackColor = True
        '
        'ID
        '
        Me.ID.FillWeight = 25.77873!
        Me.ID.HeaderText = "ID"
        Me.ID.Name = "ID"
        Me.ID.ReadOnly = True
        Me.ID.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.ID.Visible = False
        Me.ID.Width = 40
        '
        'Column1
        '
        Me.Column1.HeaderText = "Patient Name"
        Me.Column1.Name = "Column1"
        Me.Column1.ReadOnly = True
        Me.Column1.Width = 150
        '
        'TestName
        '
        Me.TestName.FillWeight = 170.4113!
        Me.TestName.HeaderText = "Test Name"
        Me.TestName.Name = "TestName"
        Me.TestName.ReadOnly = True
        Me.TestName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.TestName.Width = 250
        '
        'Value
        '
        Me.Value.FillWeight = 49.62192!
        Me.Value.HeaderText = "Value"
        Me.Value.Name = "Value"
        Me.Value.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Value.Width = 110
        '
        'Nextc
        '
        Me.Nextc.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.Nextc.FillWeight = 83.38593!
        Me.Nextc.HeaderText = "Action"
        Me.Nextc.Name = "Nextc"
        Me.Nextc.ReadOnly = True
        Me.Nextc.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Unit
        '
        Me.Unit.FillWeight = 66.02425!
        Me.Unit.HeaderText = "Unit"
        Me.Unit.Name = "Unit"
        Me.Unit.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Unit.Width = 90
        '
        'Range
        '
        Me.Range.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.Range.FillWeight = 204.7779!
        Me.Range.HeaderText = "Reference Ranges"
        Me.Range.Name = "Range"
        Me.Range.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Column2
        '
        Me.Column2.HeaderText = "method"
        Me.Column2.Name = "Column2"
        Me.Column2.Visible = False
        '
        'Column3
        '
        Me.Column3.HeaderText = "Comments"
        Me.Column3.Name = "Column3"
        Me.Column3.Visible = False
        '
        'Column4
        '
        Me.Column4.HeaderText = "TestID"
        Me.Column4.Name = "Column4"
        Me.Column4.Visible = False
        '
        'Column5
        '
        Me.Column5.HeaderText = "BillNo"
        Me.Column5.Name = "Column5"
        Me.Column5.Visible = False
        '
        'Section
        '
        Me.Section.HeaderText = "Section"
        Me.Section.Name = "Section"
        Me.Section.Visible = False
        '
        'FrmMultiTests
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1027, 504)
        Me.Controls.Add(Me.ComboBox1)
        Me.Controls.Add(Me.StatusPanel)
        Me.Controls.Add(Me.DGW1)
        Me.Controls.Add(Me.lstBills)
        Me.Controls.Add(Me.Bcc1)
        Me.Controls.Add(Me.Button8)
        Me.Controls.Add(Me.GroupBox1)
        Me.Name = "FrmMultiTests"
        Me.Text = "LOCATIONWISE TEST ENTRY"
        CType(Me.DGW1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.StatusPanel.ResumeLayout(False)
        Me.StatusPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents DGW1 As System.Windows.Forms.DataGridView
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents btnSavePDF As System.Windows.Forms.Button
    Friend WithEvents BtnSave As System.Windows.Forms.Button
    Friend WithEvents BilledDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents cboLoc As System.Windows.Forms.ComboBox
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents btnGet As System.Windows.Forms.Button
    Friend WithEvents btnSelect As System.Windows.Forms.Button
    Friend WithEvents lstBills As System.Windows.Forms.CheckedListBox
    Friend WithEvents ComboBox1 As System.Windows.Forms.ListBox
End Class
