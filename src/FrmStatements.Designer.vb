<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmStatements
    Inherits System.Windows.Forms.Form

    Friend WithEvents BtnExport As System.Windows.Forms.Button
    Friend WithEvents btnXL As System.Windows.Forms.Button
    Friend WithEvents btnCount As System.Windows.Forms.Button

    Public Sub New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.DtpFromDate = New System.Windows.Forms.DateTimePicker With {.Location = New Point(10, 10), .Size = New Size(110, 22), .Format = DateTimePickerFormat.Short}
        Me.DtpToDate = New System.Windows.Forms.DateTimePicker With {.Location = New Point(125, 10), .Size = New Size(110, 22), .Format = DateTimePickerFormat.Short}
        Me.cboType = New System.Windows.Forms.ComboBox With {.Location = New Point(240, 10), .Size = New Size(190, 22)}
        Me.cboType.Items.AddRange(New Object() {"DAILY STATEMENT", "CANCELLED BILLS", "DEPARTMENT", "PENDING", "DOCTORWISE STATEMENT", "AGENT WISE", "PAYMENTS", "PURCHASES", "PURCHASES - DETAILED", "RECEIPTS", "TESTS BILLED", "TESTS PROCESSED"})
        Me.cboParty = New System.Windows.Forms.ComboBox With {.Location = New Point(435, 10), .Size = New Size(200, 22)}
        Me.chkDetailed = New System.Windows.Forms.CheckBox With {.Text = "Detailed", .Location = New Point(640, 10), .Size = New Size(80, 22)}
        Me.BtnView = New System.Windows.Forms.Button With {.Text = "&View", .Location = New Point(10, 40), .Size = New Size(85, 28)}
        Me.BtnPrint = New System.Windows.Forms.Button With {.Text = "&Print", .Location = New Point(100, 40), .Size = New Size(85, 28)}
        Me.BtnExport = New System.Windows.Forms.Button With {.Text = "PDF", .Location = New Point(190, 40), .Size = New Size(85, 28)}
        Me.btnXL = New System.Windows.Forms.Button With {.Text = "Excel", .Location = New Point(280, 40), .Size = New Size(85, 28)}
        Me.btnCount = New System.Windows.Forms.Button With {.Text = "Note Count", .Location = New Point(370, 40), .Size = New Size(95, 28)}
        Me.btnOpBalance = New System.Windows.Forms.Button With {.Text = "EDIT Opening", .Location = New Point(640, 40), .Size = New Size(110, 28)}
        Me.TxtOpBalance = New System.Windows.Forms.TextBox With {.Location = New Point(755, 43), .Size = New Size(120, 22), .ReadOnly = True}
        Me.DataGridView1 = New System.Windows.Forms.DataGridView With {.Location = New Point(10, 75), .Size = New Size(980, 520), .AllowUserToAddRows = False, .ColumnHeadersVisible = False, .RowHeadersVisible = False, .ColumnCount = 8}
        Me.DataGridView1.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument()
        Me.ClientSize = New Size(1000, 605)
        Me.Controls.AddRange(New Control() {Me.DtpFromDate, Me.DtpToDate, Me.cboType, Me.cboParty, Me.chkDetailed, Me.BtnView, Me.BtnPrint, Me.BtnExport, Me.btnXL, Me.btnCount, Me.btnOpBalance, Me.TxtOpBalance, Me.DataGridView1})
        Me.Name = "FrmStatements"
        Me.Text = "Statements"
    End Sub

End Class
