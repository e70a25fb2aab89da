<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmDiscounts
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
        Dim DataGridViewCellStyle13 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle14 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle15 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle16 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmDiscounts))
        Me.BtnDelete = New System.Windows.Forms.Button()
        Me.BtnAdd = New System.Windows.Forms.Button()
        Me.DGW1 = New System.Windows.Forms.DataGridView()
        Me.BtnClose = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.btnExport = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.CboDr = New System.Windows.Forms.ComboBox()
        Me.BtnSave = New System.Windows.Forms.Button()
        Me.GrpTests = New System.Windows.Forms.GroupBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.BtnAddTest = New System.Windows.Forms.Button()
        Me.DgwTests = New System.Windows.Forms.DataGridView()
        Me.tID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.tName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.tSection = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GType = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.TxtTests = New System.Windows.Forms.TextBox()
        Me.btnCopy = New System.Windows.Forms.Button()
        Me.pnlImport = New System.Windows.Forms.Panel()
        Me.btnImportDone = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cboImport = New System.Windows.Forms.ComboBox()
        CType(Me.DGW1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.GrpTests.SuspendLayout()
        CType(Me.DgwTests, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlImport.SuspendLayout()
        Me.SuspendLayout()
        '
        'BtnDelete
        '
        Me.BtnDelete.Font = New System.Drawing.Font("Comic Sans MS", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnDelete.Location = New System.Drawing.Point(516, 9)
        Me.BtnDelete.Name = "BtnDelete"
        Me.BtnDelete.Size = New System.Drawing.Size(99, 31)
        Me.BtnDelete.TabIndex = 40
        Me.BtnDelete.Text = "&Delete Test"
        Me.BtnDelete.UseVisualStyleBackColor = True
        '
        'BtnAdd
        '
        Me.BtnAdd.Font = New System.Drawing.Font("Comic Sans MS", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnAdd.Location = New System.Drawing.Point(421, 9)
        Me.BtnAdd.Name = "BtnAdd"
        Me.BtnAdd.Size = New System.Drawing.Size(92, 31)
        Me.BtnAdd.TabIndex = 39
        Me.BtnAdd.Text = "&Add Test"
        Me.BtnAdd.UseVisualStyleBackColor = True
        '
        'DGW1
        '
        DataGridViewCellStyle13.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle13.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle13.Font = New System.Drawing.Font("Arial Narrow", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle13.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle13.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle13.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle13.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DGW1.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle13
        Me.DGW1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGW1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DGW1.Location = New System.Drawing.Point(0, 0)
        Me.DGW1.Name = "DGW1"
        DataGridViewCellStyle14.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DGW1.RowsDefaultCellStyle = DataGridViewCellStyle14
        Me.DGW1.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.DGW1.Size = New System.Drawing.Size(960, 513)
        Me.DGW1.TabIndex = 43
        '
        'BtnClose
        '
        Me.BtnClose.Font = New System.Drawing.Font("Comic Sans MS", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnClose.Location = New System.Drawing.Point(881, 9)
        Me.BtnClose.Name = "BtnClose"
        Me.BtnClose.Size = New System.Drawing.Size(73, 31)
        Me.BtnClose.TabIndex = 36
        Me.BtnClose.Text = "&CLOSE"
        Me.BtnClose.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.btnCopy)
        Me.GroupBox1.Controls.Add(Me.btnExport)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.CboDr)
        Me.GroupBox1.Controls.Add(Me.BtnDelete)
        Me.GroupBox1.Controls.Add(Me.BtnAdd)
        Me.GroupBox1.Controls.Add(Me.BtnClose)
        Me.GroupBox1.Controls.Add(Me.BtnSave)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.GroupBox1.Location = New System.Drawing.Point(0, 513)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(960, 48)
        Me.GroupBox1.TabIndex = 44
        Me.GroupBox1.TabStop = False
        '
        'btnExport
        '
        Me.btnExport.Font = New System.Drawing.Font("Comic Sans MS", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnExport.Location = New System.Drawing.Point(795, 9)
        Me.btnExport.Name = "btnExport"
        Me.btnExport.Size = New System.Drawing.Size(85, 31)
        Me.btnExport.TabIndex = 150
        Me.btnExport.Text = "&Export XL"
        Me.btnExport.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(4, 21)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(103, 16)
        Me.Label1.TabIndex = 149
        Me.Label1.Text = "Doctor / LAB :"
        '
        'CboDr
        '
        Me.CboDr.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.CboDr.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.CboDr.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CboDr.FormattingEnabled = True
        Me.CboDr.Location = New System.Drawing.Point(108, 13)
        Me.CboDr.Name = "CboDr"
        Me.CboDr.Size = New System.Drawing.Size(309, 24)
        Me.CboDr.TabIndex = 41
        '
        'BtnSave
        '
        Me.BtnSave.Font = New System.Drawing.Font("Comic Sans MS", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnSave.Location = New System.Drawing.Point(620, 9)
        Me.BtnSave.Name = "BtnSave"
        Me.BtnSave.Size = New System.Drawing.Size(82, 31)
        Me.BtnSave.TabIndex = 30
        Me.BtnSave.Text = "&SAVE"
        Me.BtnSave.UseVisualStyleBackColor = True
        '
        'GrpTests
        '
        Me.GrpTests.Controls.Add(Me.Button1)
        Me.GrpTests.Controls.Add(Me.BtnAddTest)
        Me.GrpTests.Controls.Add(Me.DgwTests)
        Me.GrpTests.Controls.Add(Me.Label26)
        Me.GrpTests.Controls.Add(Me.TxtTests)
        Me.GrpTests.Location = New System.Drawing.Point(860, 12)
        Me.GrpTests.Name = "GrpTests"
        Me.GrpTests.Size = New System.Drawing.Size(960, 561)
        Me.GrpTests.TabIndex = 150
        Me.GrpTests.TabStop = False
        Me.GrpTests.Visible = False
        '
        'Button1
        '
        Me.Button1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button1.Location = New System.Drawing.Point(800, 516)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(103, 41)
        Me.Button1.TabIndex = 150
        Me.Button1.Text = "Close"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'BtnAddTest
        '
        Me.BtnAddTest.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnAddTest.Location = New System.Drawing.Point(691, 516)
        Me.BtnAddTest.Name = "BtnAddTest"
        Me.BtnAddTest.Size = New System.Drawing.Size(103, 41)
        Me.BtnAddTest.TabIndex = 149
        Me.BtnAddTest.Text = "Add"
        Me.BtnAddTest.UseVisualStyleBackColor = True
        '
        'DgwTests
        '
        Me.DgwTests.AllowUserToAddRows = False
        Me.DgwTests.AllowUserToDeleteRows = False
        Me.DgwTests.AllowUserToResizeColumns = False
        Me.DgwTests.AllowUserToResizeRows = False
        Me.DgwTests.BackgroundColor = System.Drawing.SystemColors.ActiveCaption
        Me.DgwTests.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.Disable
        DataGridViewCellStyle15.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle15.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle15.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle15.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle15.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle15.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle15.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DgwTests.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle15
        Me.DgwTests.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DgwTests.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.tID, Me.tName, Me.tSection, Me.DataGridViewTextBoxColumn2, Me.GType})
        DataGridViewCellStyle16.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle16.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle16.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle16.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle16.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle16.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle16.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DgwTests.DefaultCellStyle = DataGridViewCellStyle16
        Me.DgwTests.GridColor = System.Drawing.SystemColors.HotTrack
        Me.DgwTests.Location = New System.Drawing.Point(18, 46)
        Me.DgwTests.Name = "DgwTests"
        Me.DgwTests.ReadOnly = True
        Me.DgwTests.RowHeadersVisible = False
        Me.DgwTests.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.DgwTests.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DgwTests.Size = New System.Drawing.Size(884, 464)
        Me.DgwTests.TabIndex = 146
        '
        'tID
        '
        Me.tID.HeaderText = "Test Code"
        Me.tID.Name = "tID"
        Me.tID.ReadOnly = True
        Me.tID.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.tID.Width = 80
        '
        'tName
        '
        Me.tName.HeaderText = "Name"
        Me.tName.Name = "tName"
        Me.tName.ReadOnly = True
        Me.tName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.tName.Width = 330
        '
        'tSection
        '
        Me.tSection.HeaderText = "Section"
        Me.tSection.Name = "tSection"
        Me.tSection.ReadOnly = True
        Me.tSection.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.tSection.Width = 260
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.HeaderText = "Rate"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.ReadOnly = True
        Me.DataGridViewTextBoxColumn2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'GType
        '
        Me.GType.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.GType.HeaderText = "Type"
        Me.GType.Name = "GType"
        Me.GType.ReadOnly = True
        Me.GType.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label26.Location = New System.Drawing.Point(18, 18)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(145, 18)
        Me.Label26.TabIndex = 148
        Me.Label26.Text = "Enter Test Name :"
        '
        'TxtTests
        '
        Me.TxtTests.BackColor = System.Drawing.Color.White
        Me.TxtTests.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.TxtTests.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtTests.Location = New System.Drawing.Point(171, 14)
        Me.TxtTests.Name = "TxtTests"
        Me.TxtTests.Size = New System.Drawing.Size(440, 26)
        Me.TxtTests.TabIndex = 147
        Me.TxtTests.Tag = ""
        '
        'btnCopy
        '
        Me.btnCopy.Font = New System.Drawing.Font("Comic Sans MS", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCopy.Location = New System.Drawing.Point(706, 9)
        Me.btnCopy.Name = "btnCopy"
        Me.btnCopy.Size = New System.Drawing.Size(85, 31)
        Me.btnCopy.TabIndex = 151
        Me.btnCopy.Text = "Import"
        Me.btnCopy.UseVisualStyleBackColor = True
        '
        'pnlImport
        '
        Me.pnlImport.Controls.Add(Me.cboImport)
        Me.pnlImport.Controls.Add(Me.Label2)
        Me.pnlImport.Controls.Add(Me.btnImportDone)
        Me.pnlImport.Location = New System.Drawing.Point(455, 365)
        Me.pnlImport.Name = "pnlImport"
        Me.pnlImport.Size = New System.Drawing.Size(336, 110)
        Me.pnlImport.TabIndex = 151
        Me.pnlImport.Visible = False
        '
        'btnImportDone
        '
        Me.btnImportDone.Font = New System.Drawing.Font("Comic Sans MS", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnImportDone.Location = New System.Drawing.Point(248, 76)
        Me.btnImportDone.Name = "btnImportDone"
        Me.btnImportDone.Size = New System.Drawing.Size(85, 31)
        Me.btnImportDone.TabIndex = 152
        Me.btnImportDone.Text = "Import"
        Me.btnImportDone.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(3, 18)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(103, 16)
        Me.Label2.TabIndex = 154
        Me.Label2.Text = "Doctor / LAB :"
        '
        'cboImport
        '
        Me.cboImport.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.cboImport.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cboImport.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboImport.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboImport.FormattingEnabled = True
        Me.cboImport.Location = New System.Drawing.Point(3, 37)
        Me.cboImport.Name = "cboImport"
        Me.cboImport.Size = New System.Drawing.Size(327, 24)
        Me.cboImport.TabIndex = 153
        '
        'FrmDiscounts
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(960, 561)
        Me.Controls.Add(Me.pnlImport)
        Me.Controls.Add(Me.GrpTests)
        Me.Controls.Add(Me.DGW1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FrmDiscounts"
        Me.Text = "Special Discount Rates"
        CType(Me.DGW1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GrpTests.ResumeLayout(False)
        Me.GrpTests.PerformLayout()
        CType(Me.DgwTests, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlImport.ResumeLayout(False)
        Me.pnlImport.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BtnDelete As System.Windows.Forms.Button
    Friend WithEvents BtnAdd As System.Windows.Forms.Button
    Friend WithEvents DGW1 As System.Windows.Forms.DataGridView
    Friend WithEvents BtnClose As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents BtnSave As System.Windows.Forms.Button
    Friend WithEvents CboDr As System.Windows.Forms.ComboBox
    Friend WithEvents GrpTests As System.Windows.Forms.GroupBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents BtnAddTest As System.Windows.Forms.Button
    Friend WithEvents DgwTests As System.Windows.Forms.DataGridView
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents TxtTests As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents tID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents tName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents tSection As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents GType As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents btnExport As System.Windows.Forms.Button
    Friend WithEvents btnCopy As System.Windows.Forms.Button
    Friend WithEvents pnlImport As System.Windows.Forms.Panel
    Friend WithEvents cboImport As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnImportDone As System.Windows.Forms.Button
End Class
