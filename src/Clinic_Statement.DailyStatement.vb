Partial Public Class Clinic_Statement
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Load docks the form inside mdiform at the top-left corner, sets both date pickers to today,
    ''' takes the report font from mdiform, and then fills TxtOpBalance for the current month.
    ''' </summary>
    Private Sub Clinic_Statement_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.MdiParent = mdiform
        Me.Left = 0
        Me.Top = 0
        DtpFromDate.Value = Date.Today
        DtpToDate.Value = Date.Today
        FontName = mdiform.rptFontname
        FontSize = mdiform.rptFontsize
        ' The opening balance is kept against the first day of the month, as btnOpBalance saves it.
        Query = "SELECT `Amount` FROM `" & mdiform.ClientID & "`.`clinic_opbalance` WHERE `Date` = @Date Limit 1;"
        Try
            cn.Open()
            Dim cmd As New MySqlCommand(Query, cn)
            ' The month is not zero-padded, so for March the bound value ends in "-3-01".
            cmd.Parameters.AddWithValue("@Date", DtpFromDate.Value.Year & "-" & DtpFromDate.Value.Month & "-01")
            read = cmd.ExecuteReader
            HasOpening = read.Read
            ' When no row is found, HasOpening is False and the box shows 0.00 instead of a stored
            ' amount.
            If HasOpening Then TxtOpBalance.Text = read.Item("Amount") Else TxtOpBalance.Text = "0.00"
            cn.Close()
        Catch myerror As MySqlException
            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Warning)
        Finally
            ' Finally disposes cn even after a caught MySqlException. Exceptions of other types go
            ' on to the caller.
            cn.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' The day's collection: one row per receipt in the date range. As in LoadDepartment, a
    ''' receipt taken on the billing day carries the bill's amount, discount and balance, and a
    ''' later receipt adds only what it received.
    ''' </summary>
    Private Sub LoadDailySTT()
        ' These totals start at zero on each call. Fees, discount and balance grow only on
        ' billing-day rows, while recieved grows on every row.
        Dim fees, discount, recieved, balance As Decimal
        ' Clearing first makes Rows(0) and Rows(1) below the title and header rows.
        DataGridView1.Rows.Clear()
        Query = "SELECT r.`Date`, r.`BillNo`, c.`Name`, b.`Doctor`, r.`Amount`, r.`Discount`, r.`Recieved`, r.`Balance`, b.`Date` as `BillDate` FROM `" & mdiform.ClientID & "`.`clinic_billreceipt` r "
        Query += "Inner Join `" & mdiform.ClientID & "`.`clinic_bill` b on b.`BillNo` = r.`BillNo` Left Join `" & mdiform.ClientID & "`.`customer` c on c.`Cid` = b.`Cid` "
        ' Bills with status '-1' drop out. Because date() is applied to both bounds, receipts at
        ' any time on the To date are included.
        Query += "WHERE date(r.`Date`) between date(@FromDate) and date(@ToDate) and b.`status` <> '-1' ORDER BY r.`Date`, r.`BillNo`;"
        Try
            cn.Open()
            Dim cmd As New MySqlCommand(Query, cn)
            cmd.Parameters.AddWithValue("@FromDate", Format(DtpFromDate.Value, "yyyy-MM-dd"))
            cmd.Parameters.AddWithValue("@ToDate", Format(DtpToDate.Value, "yyyy-MM-dd"))
            read = cmd.ExecuteReader
            ' When no receipt falls in range, nothing is added and the grid stays empty after the
            ' Clear.
            If read.HasRows Then
                raw = New String() {"DAILY", "STATEMENT", "FROM : " & Format(DtpFromDate.Value, "dd-MMM-yyyy"), " TO: " & Format(DtpToDate.Value, "dd-MMM-yyyy")}
                DataGridView1.Rows.Add(raw)
                DataGridView1.Rows(0).DefaultCellStyle.BackColor = Color.DimGray
                DataGridView1.Rows(0).DefaultCellStyle.ForeColor = Color.White
                DataGridView1.Rows(0).DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                raw = New String() {"Date", "BillNo", "Patient Name", "Doctor Name", "Bill Amount", "Discount", "Received", "Balance"}
                DataGridView1.Rows.Add(raw)
                DataGridView1.Rows(1).DefaultCellStyle.BackColor = Color.AliceBlue
                DataGridView1.Rows(1).DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                While read.Read
                    ' The check compares day strings, so the time is ignored. For example, a 500
                    ' bill with 300 received that day and 200 two days later gives fees 500 and
                    ' received 500 when both days are in range. If only the later day is in range,
                    ' it gives fees 0 and received 200.
                    If Format(read.Item("Date"), "dd-MMM-yyyy") = Format(read.Item("BillDate"), "dd-MMM-yyyy") Then
                        raw = New String() {Format(read.Item("Date"), "dd-MMM-yyyy"), read.Item("BillNo"), read.Item("Name").ToString, read.Item("Doctor").ToString, read.Item("Amount"), read.Item("Discount"), read.Item("Recieved"), read.Item("Balance")}
                        fees += read.Item("Amount")
                        discount += read.Item("Discount")
                        balance += read.Item("Balance")
                    Else
                        ' This row shows the receipt's own date, with zero amount, discount and
                        ' balance.
                        raw = New String() {Format(read.Item("Date"), "dd-MMM-yyyy"), read.Item("BillNo"), read.Item("Name").ToString, read.Item("Doctor").ToString, "0.00", "0.00", read.Item("Recieved"), "0.00"}
                    End If
                    recieved += read.Item("Recieved")
                    DataGridView1.Rows.Add(raw)
                End While
                ' The label sits in cell 3 and the four sums in cells 4 to 7, under their header
                ' columns.
                raw = New String() {"", "", "", "TOTAL : ", fees, discount, recieved, balance}
                DataGridView1.Rows.Add(raw)
                DataGridView1.Rows(DataGridView1.Rows.Count - 1).DefaultCellStyle.BackColor = Color.AliceBlue
                DataGridView1.Rows(DataGridView1.Rows.Count - 1).DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
            End If
            ' cn is closed here only on success.
            cn.Close()
        Catch myerror As MySqlException
            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Warning)
        Finally
            cn.Dispose()
        End Try
    End Sub
End Class
