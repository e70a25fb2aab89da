<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class FrmUsers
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmUsers))
        Me.BtnSave = New System.Windows.Forms.Button()
        Me.DGW1 = New System.Windows.Forms.DataGridView()
        Me.BtnPassword = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.PctSign = New System.Windows.Forms.PictureBox()
        Me.BtnRemove = New System.Windows.Forms.Button()
        Me.BntUpload = New System.Windows.Forms.Button()
        Me.PicSeal = New System.Windows.Forms.PictureBox()
        Me.btnAddSeal = New System.Windows.Forms.Button()
        Me.btnDeleteSeal = New System.Windows.Forms.Button()
        CType(Me.DGW1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PctSign, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicSeal, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'BtnSave
        '
        Me.BtnSave.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnSave.Location = New System.Drawing.Point(713, 379)
        Me.BtnSave.Name = "BtnSave"
        Me.BtnSave.Size = New System.Drawing.Size(106, 38)
        Me.BtnSave.TabIndex = 74
        Me.BtnSave.Text = "&Save"
        Me.BtnSave.UseVisualStyleBackColor = True
        '
        'DGW1
        '
        Me.DGW1.AllowUserToAddRows = False
        Me.DGW1.AllowUserToResizeColumns = False
        Me.DGW1.AllowUserToResizeRows = False
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DGW1.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DGW1.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.DGW1.ColumnHeadersHeight = 30
        Me.DGW1.Location = New System.Drawing.Point(0, 3)
        Me.DGW1.MultiSelect = False
        Me.DGW1.Name = "DGW1"
        Me.DGW1.RowHeadersVisible = False
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DGW1.RowsDefaultCellStyle = DataGridViewCellStyle3
        Me.DGW1.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.DGW1.Size = New System.Drawing.Size(819, 240)
        Me.DGW1.TabIndex = 73
        '
        'BtnPassword
        '
        Me.BtnPassword.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnPassword.Location = New System.Drawing.Point(713, 327)
        Me.BtnPassword.Name = "BtnPassword"
        Me.BtnPassword.Size = New System.Drawing.Size(106, 42)
        Me.BtnPassword.TabIndex = 75
        Me.BtnPassword.Text = "&Change Password"
        Me.BtnPassword.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button1.Location = New System.Drawing.Point(713, 277)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(106, 38)
        Me.Button1.TabIndex = 76
        Me.Button1.Text = "&Add User"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 246)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(110, 20)
        Me.Label1.TabIndex = 77
        Me.Label1.Text = "User Modes:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(128, 246)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(131, 20)
        Me.Label2.TabIndex = 78
        Me.Label2.Text = "A = Administrator"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(461, 246)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(111, 20)
        Me.Label3.TabIndex = 79
        Me.Label3.Text = "T = Technician"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(589, 246)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(126, 20)
        Me.Label4.TabIndex = 80
        Me.Label4.Text = "U = Normal User"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(265, 246)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(180, 20)
        Me.Label5.TabIndex = 81
        Me.Label5.Text = "C = Technician Incharge"
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.Red
        Me.Label6.Location = New System.Drawing.Point(-2, 382)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(323, 52)
        Me.Label6.TabIndex = 159
        Me.Label6.Text = "Signature and Seal files must be JPG images below 50  kb in size"
        '
        'PctSign
        '
        Me.PctSign.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.PctSign.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PctSign.Location = New System.Drawing.Point(2, 277)
        Me.PctSign.Name = "PctSign"
        Me.PctSign.Size = New System.Drawing.Size(221, 104)
        Me.PctSign.TabIndex = 158
        Me.PctSign.TabStop = False
        '
        'BtnRemove
        '
        Me.BtnRemove.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnRemove.Location = New System.Drawing.Point(229, 335)
        Me.BtnRemove.Name = "BtnRemove"
        Me.BtnRemove.Size = New System.Drawing.Size(92, 47)
        Me.BtnRemove.TabIndex = 157
        Me.BtnRemove.Text = "Delete Signature"
        Me.BtnRemove.UseVisualStyleBackColor = True
        '
        'BntUpload
        '
        Me.BntUpload.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BntUpload.Location = New System.Drawing.Point(229, 277)
        Me.BntUpload.Name = "BntUpload"
        Me.BntUpload.Size = New System.Drawing.Size(92, 47)
        Me.BntUpload.TabIndex = 156
        Me.BntUpload.Text = "Upload Signature"
        Me.BntUpload.UseVisualStyleBackColor = True
        '
        'PicSeal
        '
        Me.PicSeal.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.PicSeal.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.PicSeal.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PicSeal.Location = New System.Drawing.Point(327, 277)
        Me.PicSeal.Name = "PicSeal"
        Me.PicSeal.Size = New System.Drawing.Size(245, 140)
        Me.PicSeal.TabIndex = 160
        Me.PicSeal.TabStop = False
        '
        'btnAddSeal
        '
        Me.btnAddSeal.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAddSeal.Location = New System.Drawing.Point(578, 277)
        Me.btnAddSeal.Name = "btnAddSeal"
        Me.btnAddSeal.Size = New System.Drawing.Size(106, 38)
        Me.btnAddSeal.TabIndex = 161
        Me.btnAddSeal.Text = "Upload Seal"
        Me.btnAddSeal.UseVisualStyleBackColor = True
        '
        'btnDeleteSeal
        '
        Me.btnDeleteSeal.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnDeleteSeal.Location = New System.Drawing.Point(578, 379)
        Me.btnDeleteSeal.Name = "btnDeleteSeal"
        Me.btnDeleteSeal.Size = New System.Drawing.Size(106, 38)
        Me.btnDeleteSeal.TabIndex = 162
        Me.btnDeleteSeal.Text = "Delete Seal"
        Me.btnDeleteSeal.UseVisualStyleBackColor = True
        '
        'FrmUsers
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(824, 425)
        Me.Controls.Add(Me.btnDeleteSeal)
        Me.Controls.Add(Me.btnAddSeal)
        Me.Controls.Add(Me.PicSeal)
        Me.Controls.Add(Me.DGW1)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.PctSign)
        Me.Controls.Add(Me.BtnRemove)
        Me.Controls.Add(Me.BntUpload)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.BtnPassword)
        Me.Controls.Add(Me.BtnSave)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "FrmUsers"
        Me.Text = "Users Administration"
        CType(Me.DGW1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PctSign, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicSeal, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents BtnSave As System.Windows.Forms.Button
    Friend WithEvents DGW1 As System.Windows.Forms.DataGridView
    Friend WithEvents BtnPassword As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents PctSign As System.Windows.Forms.PictureBox
    Friend WithEvents BtnRemove As System.Windows.Forms.Button
    Friend WithEvents BntUpload As System.Windows.Forms.Button
    Friend WithEvents PicSeal As System.Windows.Forms.PictureBox
    Friend WithEvents btnAddSeal As System.Windows.Forms.Button
    Friend WithEvents btnDeleteSeal As System.Windows.Forms.Button
End Class
