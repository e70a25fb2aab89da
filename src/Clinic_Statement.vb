' Builds grid reports and a doctor list from a MySQL database. The cancelled report lists bills
' with status '-1' dated within the two pickers' range, each with one receipt amount. The pending
' report lists receipt rows in that range whose balance is nonzero. Each routine opens the shared
' connection and runs one query through the shared reader field. The report routines clear the
' grid and add a title row, a header row, data rows and a closing total row. Only MySqlException
' is caught; it is shown in a message box rather than raised.
Imports MySql.Data.MySqlClient
Partial Public Class Clinic_Statement
    Inherits System.Windows.Forms.Form

    Friend WithEvents chkDetailed As System.Windows.Forms.CheckBox
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents DtpFromDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents cboParty As System.Windows.Forms.ComboBox
    Friend WithEvents DtpToDate As System.Windows.Forms.DateTimePicker

    Private Query As String
    ''' <summary>
    ''' One connection per form instance, built from the host and port held on mdiform; every
    ''' routine below opens it at the start of its Try block.
    ''' </summary>
    Dim cn As New MySqlConnection("server=" & mdiform.IPAddress & ";Port=" & mdiform.MySQLPort & ";user id=laboratory;password=YOUR_DB_PASSWORD;database=Labsoft")
    ''' <summary>
    ''' Shared reader; LoadPending and LoadDoctor close any reader still held in this field before
    ''' running their own query.
    ''' </summary>
    Dim read As MySqlDataReader
    ''' <summary>
    ''' Reused row buffer; element order is column order in DataGridView1, so index 3 is the doctor
    ''' column and indexes 4 to 7 are the amount columns.
    ''' </summary>
    Dim raw() As String
    ''' <summary>
    ''' Lists bills with status '-1' and keeps running totals, which are emitted as a final row.
    ''' </summary>
    Private Sub LoadCancelled()
        Dim totalamount As Decimal
        Dim totaldiscount As Decimal
        Dim totalrecieved As Decimal
        DataGridView1.Rows.Clear()
        Dim cmd As MySqlCommand
        Try
            cn.Open()
            Query = "SELECT date(`Date`) as `Date`,`BillNo`, `Doctor`, `Discount`,`Amount`,`Cid`, (Select `Name` from Customer where `Customer`.`Cid`=`clinic_bill`.`Cid`) as `Name`, "
            ' Received is taken from a receipt with the same bill number dated the same calendar
            ' day as the bill; limit 1 keeps one value if several match, and IFNULL gives 0 when
            ' none match so the balance subtraction still works.
            Query += " IFNULL((Select `Recieved` from labsoft.clinic_billreceipt where `clinic_bill`.`BillNo`=`clinic_billreceipt`.`BillNo` and Date(`clinic_bill`.`Date`)=Date(`clinic_billreceipt`.`Date`) limit 1),0) as `Received` "
            Query += " FROM labsoft.clinic_bill where date(`Date`) between date(@FromDate) and date(@ToDate) and `status` ='-1';"
            cmd = New MySqlCommand(Query, cn)
            ' Both dates go in as yyyy-MM-dd strings and are compared through date(), so BETWEEN
            ' includes the whole of the From and To days.
            cmd.Parameters.AddWithValue("@FromDate", Format(DtpFromDate.Value, "yyyy-MM-dd"))
            cmd.Parameters.AddWithValue("@ToDate", Format(DtpToDate.Value, "yyyy-MM-dd"))
            read = cmd.ExecuteReader
            ' With no matching rows nothing is added, leaving the grid empty with no title or
            ' total row.
            If read.HasRows Then
                raw = New String() {"CANCELLED", "BILLS", "FROM : " & Format(Me.DtpFromDate.Value, "dd-MMM-yyyy"), " TO: " & Format(Me.DtpToDate.Value, "dd-MMM-yyyy")}
                DataGridView1.Rows.Add(raw)
                DataGridView1.Rows(DataGridView1.Rows.Count - 1).DefaultCellStyle.BackColor = Color.DimGray
                DataGridView1.Rows(DataGridView1.Rows.Count - 1).DefaultCellStyle.ForeColor = Color.White
                ' Index 0 is the title row because the grid was cleared at the start of this
                ' routine; index 1 below is the header row.
                DataGridView1.Rows(0).DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                raw = New String() {"Date", "BillNo", "Patient Name", "Doctor Name", "Bill Amount", "Discount", "Received", "Balance"}
                DataGridView1.Rows.Add(raw)
                DataGridView1.Rows(1).DefaultCellStyle.BackColor = Color.AliceBlue
                DataGridView1.Rows(1).DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                While read.Read
                    ' The summary layout blanks the patient and doctor cells; totals are
                    ' accumulated the same way in both layouts.
                    If chkDetailed.Checked = False Then
                        ' Balance per row is Amount minus Discount minus Received, for example
                        ' 1000 - 100 - 500 = 400; the numbers become cell text when stored in the
                        ' String array.
                        raw = New String() {Format(read.Item("Date"), "dd-MMM-yyyy"), read.Item("BillNo"), "", "", read.Item("Amount"), read.Item("Discount"), read.Item("Received"), read.Item("Amount") - read.Item("Discount") - read.Item("Received")}
                    Else
                        raw = New String() {Format(read.Item("Date"), "dd-MMM-yyyy"), read.Item("BillNo"), read.Item("Name"), read.Item("Doctor"), read.Item("Amount"), read.Item("Discount"), read.Item("Received"), read.Item("Amount") - read.Item("Discount") - read.Item("Received")}
                    End If
                    ' Totals are Decimal, so summing money columns keeps exact values.
                    totalamount += read.Item("Amount")
                    totaldiscount += read.Item("Discount")
                    totalrecieved += read.Item("Received")
                    DataGridView1.Rows.Add(raw)
                End While
                ' The grand balance is derived from the totals, for example amounts 1000 and 500,
                ' discounts 100 and 0, received 500 and 500 give 1500 - 100 - 1000 = 400.
                raw = New String() {"", "", "", "TOTAL : ", totalamount.ToString, totaldiscount.ToString, totalrecieved.ToString, (totalamount - totaldiscount - totalrecieved).ToString}
                DataGridView1.Rows.Add(raw)
                DataGridView1.Rows(DataGridView1.Rows.Count - 1).DefaultCellStyle.BackColor = Color.AliceBlue
                ' Bold is applied cell by cell so only the TOTAL label and the four amount cells
                ' stand out.
                DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(3).Style.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Style.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Style.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Style.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Style.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
            End If
            read.Close()
            cn.Close()
        Catch myerror As MySqlException
            ' The message box result is not read, so Retry and Cancel both just return.
            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Warning)
        Finally
            cn.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Lists receipt rows dated within the picker range, skipping those whose Balance is zero, and
    ''' totals the shown rows.
    ''' </summary>
    Private Sub LoadPending()
        Dim TAmount As Decimal
        Dim TBalance As Decimal
        Dim TDiscount As Decimal
        Dim TReceived As Decimal
        DataGridView1.Rows.Clear()
        Dim cmd As MySqlCommand
        Try
            cn.Open()
            If read IsNot Nothing Then read.Close()
            ' Each receipt is joined to its bill by bill number through correlated subqueries; the
            ' patient name needs a nested lookup from the bill's Cid into Customer.
            Query = "SELECT date(`Date`) as `rDate`,`BillNo`,`Amount`,`Discount`,`Recieved`,`Balance`, (Select date(`Date`) from labsoft.clinic_bill where `clinic_billreceipt`.`billNo`= `clinic_bill`.`billNo`) as `bDate`,"
            Query += " (Select `Doctor` from labsoft.clinic_bill where `clinic_billreceipt`.`billNo`= `clinic_bill`.`billNo`) as `Doctor`, (Select `Name` from labsoft.Customer "
            Query += " where (Select `Cid` from labsoft.clinic_bill where `clinic_billreceipt`.`billNo`= `clinic_bill`.`billNo`)=`Customer`.`Cid`) as `Name`"
            Query += " FROM labsoft.clinic_billreceipt where date(`Date`) between date(@FromDate) and date(@ToDate);"
            cmd = New MySqlCommand(Query, cn)
            cmd.Parameters.AddWithValue("@FromDate", Format(DtpFromDate.Value, "yyyy-MM-dd"))
            cmd.Parameters.AddWithValue("@ToDate", Format(DtpToDate.Value, "yyyy-MM-dd"))
            read = cmd.ExecuteReader
            If read.HasRows Then
                raw = New String() {" ", "PENDING", "FROM : " & Format(Me.DtpFromDate.Value, "dd-MMM-yyyy"), " TO: " & Format(Me.DtpToDate.Value, "dd-MMM-yyyy")}
                DataGridView1.Rows.Add(raw)
                DataGridView1.Rows(DataGridView1.Rows.Count - 1).DefaultCellStyle.BackColor = Color.AliceBlue
                DataGridView1.Rows(0).DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                raw = New String() {"Date", "BillNo", "Patient Name", "Doctor Name", "Amount", "Discount", "Received", "Pending"}
                DataGridView1.Rows.Add(raw)
                DataGridView1.Rows(1).DefaultCellStyle.BackColor = Color.AliceBlue
                DataGridView1.Rows(1).DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                While read.Read
                    ' Val turns the balance text into a number, so a value such as 0.00 counts as
                    ' zero and the row is skipped, while any positive or negative balance is
                    ' shown.
                    If Val(read.Item("Balance")) <> 0 Then
                        raw = New String() {Format(read.Item("rDate"), "dd-MMM-yyyy"), read.Item("BillNo"), read.Item("Name"), read.Item("Doctor"), read.Item("Amount"), read.Item("Discount"), read.Item("Recieved"), read.Item("Balance")}
                        ' Totals only include rows that pass the balance filter, so the total row
                        ' matches what is displayed.
                        TReceived += read.Item("Recieved")
                        TAmount += read.Item("Amount")
                        TDiscount += read.Item("Discount")
                        TBalance += read.Item("Balance")
                        DataGridView1.Rows.Add(raw)
                    End If
                End While
                ' Decimal totals are turned into cell text when they are stored in the String
                ' array.
                raw = New String() {"", "", "", "TOTAL : ", TAmount, TDiscount, TReceived, TBalance}
                DataGridView1.Rows.Add(raw)
                DataGridView1.Rows(DataGridView1.Rows.Count - 1).DefaultCellStyle.BackColor = Color.AliceBlue
                DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(3).Style.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Style.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Style.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Style.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Style.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
            End If
            cn.Close()
        Catch myerror As MySqlException
            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Warning)
        Finally
            cn.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Refills cboParty with one item per doctor row.
    ''' </summary>
    Private Sub LoadDoctor()
        cboParty.Items.Clear()
        Try
            cn.Open()
            If read IsNot Nothing Then read.Close()
            Query = "SELECT `Name`,`ID` FROM labsoft.cdoctors;"
            Dim cmd As New MySqlCommand(Query, cn)
            read = cmd.ExecuteReader
            If read.HasRows Then
                While read.Read
                    ' Each item text joins name and ID with a pipe, as Name|ID, so the ID travels
                    ' in the same string as the visible name.
                    cboParty.Items.Add(read.Item("Name") & "|" & read.Item("ID"))
                End While
            End If
            cn.Close()
        Catch myerror As MySqlException
            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Warning)
        Finally
            cn.Dispose()
        End Try
    End Sub
End Class
