' Builds on-screen collection statements in DataGridView1 from the MySQL Labsoft billing tables,
' and checks a patient's earlier doctor visits. cboType picks the statement kind and BtnView runs
' it. The DEPARTMENT kind runs only from the button, and only when cboParty holds a section name.
' LoadDepartment reads receipts in the chosen date range through the form's cn connection and
' writes a title row, a header row, one row per receipt, a totals row and a blank row.
' CheckVisitHistory runs its own query on the separate cn2 connection and returns only a Boolean.
Imports MySql.Data.MySqlClient
Partial Public Class Clinic_Statement
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' cboType's text decides which statement runs. It is compared against fixed upper-case labels
    ''' in both handlers below.
    ''' </summary>
    Friend WithEvents cboType As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' Made visible only for the doctor-wise statement and hidden for every other kind.
    ''' </summary>
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents RdoVisitted As System.Windows.Forms.RadioButton

#Region "Variable Declaration"

    ''' <summary>
    ''' Holds the visit-check SQL. It stays apart from Query so that a check does not replace the
    ''' statement text held in Query.
    ''' </summary>
    Private Query2 As String
    ''' <summary>
    ''' Built once when the form is created, from the server address and port that mdiform holds at
    ''' that moment. Changing those values later has no effect on this connection.
    ''' </summary>
    Private cn2 As New MySqlConnection("server=" & mdiform.IPAddress & ";Port=" & mdiform.MySQLPort & ";user id=laboratory;password=YOUR_DB_PASSWORD;database=Labsoft")
    Private read2 As MySqlDataReader
    ' For view 

#End Region

#Region "Department/main/member wise statement"
    Private Sub LoadDepartment()
        Dim s As String = cboParty.Text
        Dim fees As Decimal
        Dim discount As Decimal
        Dim recieved As Decimal
        Dim balance As Decimal

        DataGridView1.Rows.Clear()

        Try
            cn.Open()

            ' Both chkDetailed branches build identical queries and identical grid layouts, so the
            ' checkbox does not change this statement.
            If chkDetailed.Checked = False Then
                If s = "LAB" Then
                    ' Each distinct bill that has a matching item is joined to all of its
                    ' receipts, so a bill paid in two instalments yields two rows. The unqualified
                    ' `Date` in the WHERE clause is the receipt date, because the bill's date is
                    ' renamed BillDate. The range therefore filters on when money was received,
                    ' inclusive at both ends. Rows with no bill have a NULL status, so `status`
                    ' <>'-1' drops them along with cancelled bills.
                    Query = "Select  a.BillNo, b.Cid, b.doctor, d.date, b.amount, d.Recieved, d.Balance, d.Discount,b.executive,c.`Name`,b.`BillDate` "
                    Query = Query & "From (Select Distinct `BillNo` from labsoft.clinic_bill_items Where  `Section` <>'scan' AND  `Section` <>'xray') a "
                    Query = Query & "Left Join (Select `BillNo`, `Recieved`, `balance`,`discount`, `Date`  from labsoft.clinic_billreceipt) d using (`BillNo`) "
                    Query = Query & "Left join (Select `BillNo`,`CID`,`Doctor`, `Amount`, `Status`,`Executive`,`Date` as `BillDate`  From labsoft.clinic_bill) b Using (`BillNo`)"
                    Query = Query & "Left Join (Select `Name`, `Cid` From labsoft.Customer) c Using (`CID`)"
                    Query = Query & "where date(`Date`) between date('" & Format(DtpFromDate.Value, "yyyy-MM-dd") & "') and date('" & Format(DtpToDate.Value, "yyyy-MM-dd") & "') and `status` <>'-1';"
                ElseIf s = "SCAN" Then
                    Query = "Select  a.BillNo, b.Cid, b.doctor, d.date, b.amount, d.Recieved, d.Balance, d.Discount,b.executive,c.`Name`,b.`BillDate` "
                    Query = Query & "From (Select Distinct `BillNo` from labsoft.clinic_bill_items Where `Section` =@Section) a "
                    Query = Query & "Left Join (Select `BillNo`, `Recieved`, `balance`,`discount`, `Date`  from labsoft.clinic_billreceipt) d using (`BillNo`) "
                    Query = Query & "Left join (Select `BillNo`,`CID`,`Doctor`, `Amount`, `Status`,`Executive`,`Date` as `BillDate`  From labsoft.clinic_bill) b Using (`BillNo`)"
                    Query = Query & "Left Join (Select `Name`, `Cid` From labsoft.Customer) c Using (`CID`)"
                    Query = Query & "where date(`Date`) between date('" & Format(DtpFromDate.Value, "yyyy-MM-dd") & "') and date('" & Format(DtpToDate.Value, "yyyy-MM-dd") & "') and `status` <>'-1';"
                Else
                    Query = "Select  a.BillNo, b.Cid, b.doctor, d.date, b.amount, d.Recieved, d.Balance, d.Discount,b.executive,c.`Name`,b.`BillDate` "
                    Query = Query & "From (Select Distinct `BillNo` from labsoft.clinic_bill_items Where `Section` =@Section) a "
                    Query = Query & "Left Join (Select `BillNo`, `Recieved`, `balance`,`discount`, `Date`  from labsoft.clinic_billreceipt) d using (`BillNo`) "
                    Query = Query & "Left join (Select `BillNo`,`CID`,`Doctor`, `Amount`, `Status`,`Executive`,`Date` as `BillDate`  From labsoft.clinic_bill) b Using (`BillNo`)"
                    Query = Query & "Left Join (Select `Name`, `Cid` From labsoft.Customer) c Using (`CID`)"
                    Query = Query & "where date(`Date`) between date('" & Format(DtpFromDate.Value, "yyyy-MM-dd") & "') and date('" & Format(DtpToDate.Value, "yyyy-MM-dd") & "') and `status` <>'-1';"
                End If
            Else
                If s = "LAB" Then
                    Query = "Select  a.BillNo, b.Cid, b.doctor, d.date, b.amount, d.Recieved, d.Balance, d.Discount,b.executive,c.`Name`,b.`BillDate` "
                    Query = Query & "From (Select Distinct `BillNo` from labsoft.clinic_bill_items Where  `Section` <>'scan' AND  `Section` <>'xray') a "
                    Query = Query & "Left Join (Select `BillNo`, `Recieved`, `balance`,`discount`, `Date`  from labsoft.clinic_billreceipt) d using (`BillNo`) "
                    Query = Query & "Left join (Select `BillNo`,`CID`,`Doctor`, `Amount`, `Status`,`Executive`,`Date` as `BillDate`  From labsoft.clinic_bill) b Using (`BillNo`)"
                    Query = Query & "Left Join (Select `Name`, `Cid` From labsoft.Customer) c Using (`CID`)"
                    Query = Query & "where date(`Date`) between date('" & Format(DtpFromDate.Value, "yyyy-MM-dd") & "') and date('" & Format(DtpToDate.Value, "yyyy-MM-dd") & "') and `status` <>'-1';"
                ElseIf s = "SCAN" Then
                    Query = "Select  a.BillNo, b.Cid, b.doctor, d.date, b.amount, d.Recieved, d.Balance, d.Discount,b.executive,c.`Name`,b.`BillDate` "
                    Query = Query & "From (Select Distinct `BillNo` from labsoft.clinic_bill_items Where `Section` =@Section) a "
                    Query = Query & "Left Join (Select `BillNo`, `Recieved`, `balance`,`discount`, `Date`  from labsoft.clinic_billreceipt) d using (`BillNo`) "
                    Query = Query & "Left join (Select `BillNo`,`CID`,`Doctor`, `Amount`, `Status`,`Executive`,`Date` as `BillDate`  From labsoft.clinic_bill) b Using (`BillNo`)"
                    Query = Query & "Left Join (Select `Name`, `Cid` From labsoft.Customer) c Using (`CID`)"
                    Query = Query & "where date(`Date`) between date('" & Format(DtpFromDate.Value, "yyyy-MM-dd") & "') and date('" & Format(DtpToDate.Value, "yyyy-MM-dd") & "') and `status` <>'-1';"
                Else
                    Query = "Select  a.BillNo, b.Cid, b.doctor, d.date, b.amount, d.Recieved, d.Balance, d.Discount,b.executive,c.`Name`,b.`BillDate` "
                    Query = Query & "From (Select Distinct `BillNo` from labsoft.clinic_bill_items Where `Section` =@Section) a "
                    Query = Query & "Left Join (Select `BillNo`, `Recieved`, `balance`,`discount`, `Date`  from labsoft.clinic_billreceipt) d using (`BillNo`) "
                    Query = Query & "Left join (Select `BillNo`,`CID`,`Doctor`, `Amount`, `Status`,`Executive`,`Date` as `BillDate`  From labsoft.clinic_bill) b Using (`BillNo`)"
                    Query = Query & "Left Join (Select `Name`, `Cid` From labsoft.Customer) c Using (`CID`)"
                    Query = Query & "where date(`Date`) between date('" & Format(DtpFromDate.Value, "yyyy-MM-dd") & "') and date('" & Format(DtpToDate.Value, "yyyy-MM-dd") & "') and `status` <>'-1';"
                End If
            End If
            Dim cm As MySqlCommand = New MySqlCommand(Query, cn)
            ' Added on every path. The LAB query has no @Section placeholder, so there the value
            ' goes unused.
            cm.Parameters.AddWithValue("@Section", s)
            read = cm.ExecuteReader
            ' With no matching receipts, nothing is added to the grid, which was already cleared
            ' above. The result is an empty grid rather than a zero totals row.
            If read.HasRows Then
                If chkDetailed.Checked = False Then
                    ' The title row must be row 0 and the header row must be row 1. The fixed
                    ' indices used for styling rely on the Rows.Clear at the start.
                    raw = New String() {s, "Collection", "FROM : " & Format(DtpFromDate.Value, "yyyy-MM-dd"), " TO: " & Format(DtpToDate.Value, "yyyy-MM-dd")}
                    DataGridView1.Rows.Add(raw)
                    DataGridView1.Rows(DataGridView1.Rows.Count - 1).DefaultCellStyle.BackColor = Color.DimGray
                    DataGridView1.Rows(0).DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                    raw = New String() {"Date", "BillNo", "Patient Name", "Doctor Name", "Bill Amount", "Discount", "Received", "Balance"}
                    DataGridView1.Rows.Add(raw)
                    DataGridView1.Rows(1).DefaultCellStyle.BackColor = Color.AliceBlue
                    DataGridView1.Rows(1).DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                Else
                    raw = New String() {s, "Collection", "FROM : " & Format(DtpFromDate.Value, "yyyy-MM-dd"), " TO: " & Format(DtpToDate.Value, "yyyy-MM-dd")}
                    DataGridView1.Rows.Add(raw)
                    DataGridView1.Rows(DataGridView1.Rows.Count - 1).DefaultCellStyle.BackColor = Color.DimGray
                    DataGridView1.Rows(0).DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                    raw = New String() {"Date", "BillNo", "Patient Name", "Doctor Name", "Bill Amount", "Discount", "Received", "Balance"}
                    DataGridView1.Rows.Add(raw)
                    DataGridView1.Rows(1).DefaultCellStyle.BackColor = Color.AliceBlue
                    DataGridView1.Rows(1).DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                End If

                While read.Read
                    ' Dates are compared as formatted day strings, so the time of day is ignored.
                    ' A receipt taken on the bill's own day carries the full bill amount, discount
                    ' and balance into the totals. A receipt on a later day shows the bill date
                    ' with zero amount, discount and balance, and adds only its received sum.
                    ' Example: a bill of 1000 with 200 paid on the 1st and 300 paid on the 5th
                    ' gives a 1000/200/800 row and a 0/300/0 row. Over a range covering both days,
                    ' the totals are fees 1000 and received 500.
                    If Format(CDate(read.Item("Date")), "dd-MMM-yyyy") = Format(CDate(read.Item("BillDate")), "dd-MMM-yyyy") Then
                        raw = New String() {Format(CDate(read.Item("Date")), "dd-MMM-yyyy"), read.Item("BillNo"), read.Item("Name"), read.Item("Doctor"), read.Item("Amount"), read.Item("Discount"), read.Item("Recieved"), read.Item("Balance")}
                        fees = fees + read.Item("Amount")
                        discount = discount + read.Item("Discount")
                        recieved = recieved + read.Item("Recieved")
                        balance = balance + read.Item("Balance")
                        DataGridView1.Rows.Add(raw)
                    Else
                        ' The amount, discount and balance columns are text here, not read from
                        ' the row, so later instalments never change fees, discount or balance.
                        raw = New String() {Format(CDate(read.Item("BillDate")), "dd-MMM-yyyy"), read.Item("BillNo"), read.Item("Name"), read.Item("Doctor"), "0.00", "0.00", read.Item("Recieved"), "0.00"}
                        recieved = recieved + read.Item("Recieved")
                        DataGridView1.Rows.Add(raw)
                    End If

                End While
                If chkDetailed.Checked = False Then
                    ' Decimal totals go into a String array, so they appear in the grid as plain
                    ' converted text with no fixed number format. Cells 3 to 7 hold the "TOTAL :"
                    ' label and the four sums, so only those cells are bolded.
                    raw = New String() {"", "", "", "TOTAL : ", fees, discount, recieved, balance}
                    DataGridView1.Rows.Add(raw)
                    DataGridView1.Rows(DataGridView1.Rows.Count - 1).DefaultCellStyle.BackColor = Color.AliceBlue
                    DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(3).Style.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                    DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Style.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                    DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Style.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                    DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Style.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                    DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Style.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                    ' A single empty cell adds a blank spacer row after the totals.
                    raw = New String() {""}
                    DataGridView1.Rows.Add(raw)
                Else
                    raw = New String() {"", "", "", "TOTAL : ", fees, discount, recieved, balance}
                    DataGridView1.Rows.Add(raw)
                    DataGridView1.Rows(DataGridView1.Rows.Count - 1).DefaultCellStyle.BackColor = Color.AliceBlue
                    DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(3).Style.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                    DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Style.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                    DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Style.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                    DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Style.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                    DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Style.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                    raw = New String() {""}
                    DataGridView1.Rows.Add(raw)
                End If

            End If

            read.Close()
            cn.Close()
        Catch myerror As MySqlException
            ' The dialog's button choice is not read, and nothing is retried.
            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)

        Finally
            ' Runs whether or not the query succeeded, so cn is disposed after every call.
            cn.Dispose()
        End Try
    End Sub


#End Region

    ''' <summary>
    ''' Changing the statement kind runs the daily, cancelled and pending statements at once.
    ''' PENDING reloads the doctor list before LoadPending runs. DOCTOR WISE STATEMENT reloads the
    ''' doctors, and it loads bookings only when RdoVisitted is checked. DEPARTMENT and any other
    ''' text do nothing here, and the grid keeps its previous contents.
    ''' </summary>
    Private Sub cboType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboType.SelectedIndexChanged
        If cboType.Text = "DAILY STATEMENT" Then
            Panel2.Visible = False
            cboParty.Visible = False
            ' cboParty is emptied whenever it is hidden, so a hidden party choice cannot carry
            ' over into a later statement.
            cboParty.Items.Clear()
            LoadDailySTT()
        ElseIf cboType.Text = "CANCELLED BILLS" Then
            Panel2.Visible = False
            cboParty.Visible = False
            cboParty.Items.Clear()
            LoadCancelled()
        ElseIf cboType.Text = "PENDING" Then
            Panel2.Visible = False
            cboParty.Visible = False
            cboParty.Items.Clear()
            LoadDoctor()
            LoadPending()
        ElseIf cboType.Text = "DOCTOR WISE STATEMENT" Then
            Panel2.Visible = True
            cboParty.Visible = True
            cboParty.Items.Clear()
            LoadDoctor()
            If RdoVisitted.Checked Then
                load_Booking()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reruns the statement for the current cboType text. DEPARTMENT does nothing while cboParty is
    ''' empty, leaving the old grid in place.
    ''' </summary>
    Private Sub BtnView_Click(sender As Object, e As EventArgs) Handles BtnView.Click
        If cboType.Text = "DAILY STATEMENT" Then
            Panel2.Visible = False
            LoadDailySTT()
            cboParty.Visible = False
            cboParty.Items.Clear()
        ElseIf cboType.Text = "CANCELLED BILLS" Then
            Panel2.Visible = False
            cboParty.Visible = False
            cboParty.Items.Clear()
            LoadCancelled()
        ElseIf cboType.Text = "PENDING" Then
            Panel2.Visible = False
            cboParty.Visible = False
            cboParty.Items.Clear()
            LoadPending()
        ElseIf cboType.Text = "DEPARTMENT" Then
            Panel2.Visible = False
            If cboParty.Text <> "" Then
                LoadDepartment()
            End If
        ElseIf cboType.Text = "DOCTOR WISE STATEMENT" Then
            Panel2.Visible = True
            ' The grid is cleared here before either doctor-wise loader runs. With a party chosen,
            ' loaddata runs; otherwise load_Booking runs.
            DataGridView1.Rows.Clear()
            If cboParty.Text <> "" Then
                loaddata()
            Else
                load_Booking()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns True when the same doctor and patient have at least one confirmed booking (Status
    ''' 'Y') other than ThisID, dated within Interval days before ThisDate. The window excludes both
    ''' ends. With ThisDate the 10th and Interval 7, the window starts just after the 3rd, and any
    ''' booking on the 10th itself never counts. The return value stays False when there are no such
    ''' bookings and when a database error occurs.
    ''' </summary>
    Private Function CheckVisitHistory(ByVal DoctorID As String, ByVal PatientID As String, ByVal ThisDate As Date, ByVal ThisID As String, ByVal Interval As String) As Boolean
        Dim Valid As Boolean = False
        ' The schema name comes from mdiform.ClientID and the dates are written in yyyy-MM-dd
        ' form. The doctor, patient, interval and booking ID go in as parameters.
        Query2 = "SELECT COUNT(`ID`) AS VisitCount FROM `" & mdiform.ClientID & "`.`dbooking` WHERE `DID` =@DoctorID and  `CID` =@PatientID and `Date` > DATE_SUB('" & Format(ThisDate, "yyyy-MM-dd") & "'  , INTERVAL @Interval DAY ) AND `Date` < '" & Format(ThisDate, "yyyy-MM-dd") & "' and `ID`<> @ThisID and `Status`='Y';"
        Try
            cn2.Open()
            Dim cm As MySqlCommand = New MySqlCommand(Query2, cn2)
            cm.Parameters.AddWithValue("@DoctorID", DoctorID)
            cm.Parameters.AddWithValue("@PatientID", PatientID)
            cm.Parameters.AddWithValue("@Interval", Interval)
            cm.Parameters.AddWithValue("@ThisID", ThisID)
            read2 = cm.ExecuteReader
            ' COUNT returns exactly one row, so this loop runs once and Valid reflects only
            ' whether that count is zero.
            While read2.Read
                If read2.Item("VisitCount") = 0 Then
                    Valid = False
                Else
                    Valid = True
                End If
            End While
            cn2.Close()
        Catch myerror As MySqlException
            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)

        Finally
            ' cn2 is disposed in Finally after every call, whether or not the query succeeded.
            cn2.Dispose()
        End Try
        Return Valid
    End Function

End Class
