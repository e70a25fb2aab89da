Partial Class frmDrBooking
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        ' Patient: the panel sits at the form's corner, so the floating patient list below lines up
        ' under CusName and CusID in form coordinates.
        Me.Panel1 = New System.Windows.Forms.Panel With {.Location = New Point(0, 0), .Size = New Size(900, 40)}
        Me.customer_id = New System.Windows.Forms.Label With {.Text = "Patient ID", .Location = New Point(10, 12), .AutoSize = True}
        Me.CusID = New System.Windows.Forms.TextBox With {.Location = New Point(80, 9), .Size = New Size(80, 22)}
        Me.Label3 = New System.Windows.Forms.Label With {.Text = "Name", .Location = New Point(170, 12), .AutoSize = True}
        Me.CusName = New System.Windows.Forms.TextBox With {.Location = New Point(215, 9), .Size = New Size(230, 22)}
        Me.Label6 = New System.Windows.Forms.Label With {.Text = "Phone", .Location = New Point(455, 12), .AutoSize = True}
        Me.txtTel = New System.Windows.Forms.TextBox With {.Location = New Point(500, 9), .Size = New Size(130, 22)}
        Me.btnAddpatient = New System.Windows.Forms.Button With {.Text = "New Patient", .Location = New Point(640, 6), .Size = New Size(100, 28)}
        Me.Panel1.Controls.AddRange(New Control() {Me.customer_id, Me.CusID, Me.Label3, Me.CusName, Me.Label6, Me.txtTel, Me.btnAddpatient})
        ' Doctor and booking.
        Me.Panel2 = New System.Windows.Forms.Panel With {.Location = New Point(0, 40), .Size = New Size(900, 120)}
        Me.Label10 = New System.Windows.Forms.Label With {.Text = "Doctor", .Location = New Point(10, 8), .AutoSize = True}
        Me.CboDr = New System.Windows.Forms.ComboBox With {.Location = New Point(80, 5), .Size = New Size(230, 22)}
        Me.lblDID = New System.Windows.Forms.Label With {.Location = New Point(315, 8), .Size = New Size(40, 20)}
        Me.Label1 = New System.Windows.Forms.Label With {.Text = "Fee", .Location = New Point(360, 8), .AutoSize = True}
        Me.txtfee = New System.Windows.Forms.TextBox With {.Location = New Point(395, 5), .Size = New Size(80, 22)}
        Me.lblFeeStatus = New System.Windows.Forms.Label With {.Location = New Point(480, 8), .Size = New Size(220, 20)}
        Me.Label4 = New System.Windows.Forms.Label With {.Text = "Days / Time", .Location = New Point(10, 35), .AutoSize = True}
        Me.lblVdays = New System.Windows.Forms.Label With {.Location = New Point(80, 35), .Size = New Size(230, 20)}
        Me.Label9 = New System.Windows.Forms.Label With {.Text = "Room", .Location = New Point(315, 35), .AutoSize = True}
        Me.LblRoom = New System.Windows.Forms.Label With {.Location = New Point(360, 35), .Size = New Size(60, 20)}
        Me.Label11 = New System.Windows.Forms.Label With {.Text = "Free Days", .Location = New Point(425, 35), .AutoSize = True}
        Me.lblInterval = New System.Windows.Forms.Label With {.Location = New Point(490, 35), .Size = New Size(40, 20)}
        Me.lblDept = New System.Windows.Forms.Label With {.Location = New Point(540, 35), .Size = New Size(120, 20)}
        Me.lblDegree = New System.Windows.Forms.Label With {.Location = New Point(665, 35), .Size = New Size(110, 20)}
        Me.lblRegNo = New System.Windows.Forms.Label With {.Location = New Point(780, 35), .Size = New Size(110, 20)}
        Me.Label8 = New System.Windows.Forms.Label With {.Text = "Visit Date", .Location = New Point(10, 65), .AutoSize = True}
        Me.dtVDate = New System.Windows.Forms.DateTimePicker With {.Location = New Point(80, 62), .Size = New Size(190, 22), .Format = DateTimePickerFormat.Custom, .CustomFormat = "dd-MMM-yyyy hh:mm tt"}
        Me.Label5 = New System.Windows.Forms.Label With {.Text = "Token", .Location = New Point(280, 65), .AutoSize = True}
        Me.txtTocken = New System.Windows.Forms.TextBox With {.Location = New Point(325, 62), .Size = New Size(50, 22), .ReadOnly = True}
        Me.lblBookingID = New System.Windows.Forms.Label With {.Location = New Point(380, 65), .Size = New Size(50, 20)}
        Me.chkStatus = New System.Windows.Forms.CheckBox With {.Text = "Visited", .Location = New Point(435, 63), .Size = New Size(75, 22)}
        Me.chkToken = New System.Windows.Forms.CheckBox With {.Text = "Change Patient", .Location = New Point(515, 63), .Size = New Size(120, 22)}
        Me.chkblank = New System.Windows.Forms.CheckBox With {.Text = "Blank Card", .Location = New Point(640, 63), .Size = New Size(100, 22)}
        Me.btnBook = New System.Windows.Forms.Button With {.Text = "&Book", .Location = New Point(10, 90), .Size = New Size(80, 28)}
        Me.btnCancel = New System.Windows.Forms.Button With {.Text = "Cancel Booking", .Location = New Point(95, 90), .Size = New Size(110, 28), .Enabled = False}
        Me.btnToken = New System.Windows.Forms.Button With {.Text = "Token Slip", .Location = New Point(210, 90), .Size = New Size(90, 28)}
        Me.BtnQuote = New System.Windows.Forms.Button With {.Text = "OP Card", .Location = New Point(305, 90), .Size = New Size(80, 28)}
        Me.BtnClear = New System.Windows.Forms.Button With {.Text = "&Clear", .Location = New Point(390, 90), .Size = New Size(80, 28)}
        Me.btnClose = New System.Windows.Forms.Button With {.Text = "Close", .Location = New Point(475, 90), .Size = New Size(80, 28)}
        ' Kept for the forms they once opened; neither has a job now.
        Me.Button1 = New System.Windows.Forms.Button With {.Visible = False}
        Me.btnBilling = New System.Windows.Forms.Button With {.Visible = False}
        Me.Panel2.Controls.AddRange(New Control() {Me.Label10, Me.CboDr, Me.lblDID, Me.Label1, Me.txtfee, Me.lblFeeStatus, Me.Label4, Me.lblVdays, Me.Label9, Me.LblRoom, Me.Label11, Me.lblInterval, Me.lblDept, Me.lblDegree, Me.lblRegNo,
                                    Me.Label8, Me.dtVDate, Me.Label5, Me.txtTocken, Me.lblBookingID, Me.chkStatus, Me.chkToken, Me.chkblank, Me.btnBook, Me.btnCancel, Me.btnToken, Me.BtnQuote, Me.BtnClear, Me.btnClose, Me.Button1, Me.btnBilling})
        ' Which bookings the grid lists.
        Me.Panel3 = New System.Windows.Forms.Panel With {.Location = New Point(0, 160), .Size = New Size(900, 34)}
        Me.chkDate = New System.Windows.Forms.CheckBox With {.Text = "Day", .Location = New Point(10, 6), .Size = New Size(55, 22), .Checked = True}
        Me.chkMonth = New System.Windows.Forms.CheckBox With {.Text = "Month", .Location = New Point(70, 6), .Size = New Size(65, 22)}
        Me.dtpMonth = New System.Windows.Forms.DateTimePicker With {.Location = New Point(135, 5), .Size = New Size(100, 22), .Format = DateTimePickerFormat.Custom, .CustomFormat = "MMM-yyyy"}
        Me.chk10Days = New System.Windows.Forms.CheckBox With {.Text = "10 Days", .Location = New Point(245, 6), .Size = New Size(75, 22)}
        Me.BtnRefres = New System.Windows.Forms.Button With {.Text = "Refresh", .Location = New Point(325, 3), .Size = New Size(80, 28)}
        Me.BtnPrint = New System.Windows.Forms.Button With {.Text = "Print Chart", .Location = New Point(410, 3), .Size = New Size(90, 28)}
        Me.Panel3.Controls.AddRange(New Control() {Me.chkDate, Me.chkMonth, Me.dtpMonth, Me.chk10Days, Me.BtnRefres, Me.BtnPrint})
        Me.Panel4 = New System.Windows.Forms.Panel With {.Location = New Point(0, 500), .Size = New Size(900, 30), .Anchor = AnchorStyles.Bottom Or AnchorStyles.Left}
        Me.Label7 = New System.Windows.Forms.Label With {.Text = "Total :", .Location = New Point(10, 6), .AutoSize = True}
        Me.lblTotal = New System.Windows.Forms.Label With {.Location = New Point(60, 6), .Size = New Size(120, 20)}
        Me.Panel4.Controls.AddRange(New Control() {Me.Label7, Me.lblTotal})
        ' The day's bookings of the doctor.
        Me.Token = New System.Windows.Forms.DataGridViewTextBoxColumn With {.HeaderText = "Token", .Width = 60}
        Me.PName = New System.Windows.Forms.DataGridViewTextBoxColumn With {.HeaderText = "Patient Name", .Width = 250}
        Me.cTime = New System.Windows.Forms.DataGridViewTextBoxColumn With {.HeaderText = "Time", .Width = 170}
        Me.ID = New System.Windows.Forms.DataGridViewTextBoxColumn With {.HeaderText = "Patient ID", .Width = 80}
        Me.BID = New System.Windows.Forms.DataGridViewTextBoxColumn With {.HeaderText = "Booking ID", .Width = 80}
        Me.Fees = New System.Windows.Forms.DataGridViewTextBoxColumn With {.HeaderText = "Fees", .Width = 80}
        Me.Status = New System.Windows.Forms.DataGridViewTextBoxColumn With {.HeaderText = "Visited", .Width = 60}
        Me.DGW1 = New System.Windows.Forms.DataGridView With {.Location = New Point(10, 198), .Size = New Size(880, 300), .AllowUserToAddRows = False, .ReadOnly = True, .RowHeadersVisible = False, .SelectionMode = DataGridViewSelectionMode.FullRowSelect}
        Me.DGW1.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        Me.DGW1.Columns.AddRange(New DataGridViewColumn() {Me.Token, Me.PName, Me.cTime, Me.ID, Me.BID, Me.Fees, Me.Status})
        ' The patient list that drops down under the name being typed.
        Me.cID = New System.Windows.Forms.DataGridViewTextBoxColumn With {.HeaderText = "ID", .Width = 60}
        Me.cName = New System.Windows.Forms.DataGridViewTextBoxColumn With {.HeaderText = "Name", .Width = 200}
        Me.cMobile = New System.Windows.Forms.DataGridViewTextBoxColumn With {.HeaderText = "Mobile", .Width = 100}
        Me.cEmail = New System.Windows.Forms.DataGridViewTextBoxColumn With {.HeaderText = "Email", .Width = 120}
        Me.cLocation = New System.Windows.Forms.DataGridViewTextBoxColumn With {.HeaderText = "Location", .Width = 100}
        Me.DataGridView1 = New System.Windows.Forms.DataGridView With {.Location = New Point(215, 31), .Size = New Size(600, 132), .Visible = False, .AllowUserToAddRows = False, .ReadOnly = True, .RowHeadersVisible = False, .SelectionMode = DataGridViewSelectionMode.FullRowSelect}
        Me.DataGridView1.Columns.AddRange(New DataGridViewColumn() {Me.cID, Me.cName, Me.cMobile, Me.cEmail, Me.cLocation})
        Me.Bcc1 = New Spire.Barcode.Forms.BarCodeControl With {.Visible = False}
        Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument()
        Me.PrintDocument2 = New System.Drawing.Printing.PrintDocument()
        Me.PrintDocument3 = New System.Drawing.Printing.PrintDocument()
        Me.ClientSize = New Size(900, 530)
        ' Added first, so the floating list stays above the panels.
        Me.Controls.AddRange(New Control() {Me.DataGridView1, Me.Panel1, Me.Panel2, Me.Panel3, Me.DGW1, Me.Panel4, Me.Bcc1})
        Me.Name = "frmDrBooking"
        Me.Text = "Doctor Booking"
    End Sub

End Class
