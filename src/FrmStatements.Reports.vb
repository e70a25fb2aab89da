Partial Public Class FrmStatements
    Inherits System.Windows.Forms.Form

    ' LoadBillTests runs while LoadAgentWise's reader is open on cn, so it reads on its own connection.
    Dim cn1 As New MySqlConnection("server=" & mdiform.IPAddress & ";Port=" & mdiform.MySQLPort & ";user id=laboratory;password=YOUR_DB_PASSWORD;database=Labsoft")

    ''' <summary>
    ''' Prepares the form on opening. It places the form at the top left inside mdiform, starts both
    ''' dates on today, and copies the report font name and size that the printout uses. It then
    ''' reads the opening balance and the department list on cn.
    ''' </summary>
    Private Sub FrmStatements_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.MdiParent = mdiform
        Me.Left = 0
        Me.Top = 0
        DtpFromDate.Value = Date.Today
        DtpToDate.Value = Date.Today
        FontName = mdiform.rptFontname
        FontSize = mdiform.rptFontsize
        ' LAB and SCAN go in first. The Contains check below then keeps a section spelled exactly
        ' LAB or SCAN from being listed twice.
        cboParty.Items.AddRange(New Object() {"LAB", "SCAN"})
        Try
            cn.Open()
            ' The opening balance is kept against the first day of the month, as btnOpBalance saves it.
            Query = "SELECT `Amount` FROM `" & mdiform.ClientID & "`.`opbalance` WHERE `Date` = @Date Limit 1;"
            Dim cmd As New MySqlCommand(Query, cn)
            ' The opening balance is read only once, here, for the month of today's date. The date
            ' text must match the text btnOpBalance_Click writes, character for character, or a
            ' saved balance is not found.
            cmd.Parameters.AddWithValue("@Date", DtpFromDate.Value.Year & "-" & DtpFromDate.Value.Month & "-01")
            read = cmd.ExecuteReader
            ' HasOpening records whether the month already has a row. btnOpBalance_Click uses it
            ' later to choose between UPDATE and INSERT, so it has to be set before any edit. With
            ' no row, the box shows 0.00.
            HasOpening = read.Read
            If HasOpening Then TxtOpBalance.Text = read.Item("Amount") Else TxtOpBalance.Text = "0.00"
            ' The reader is closed before the next command runs, because a connection carries only
            ' one open reader at a time.
            read.Close()
            ' The departments for DEPARTMENT: LAB, SCAN and every section billed.
            cmd = New MySqlCommand("SELECT DISTINCT `Section` FROM `" & mdiform.ClientID & "`.`Tests` ORDER BY `Section`;", cn)
            read = cmd.ExecuteReader
            While read.Read
                If Not cboParty.Items.Contains(read.Item("Section").ToString) Then cboParty.Items.Add(read.Item("Section").ToString)
            End While
            cn.Close()
        Catch myerror As MySqlException
            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Warning)
        Finally
            cn.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Adds one row of Cells in the statement styles: DimGray with white text for a title, AliceBlue
    ''' for a header or total, both bold.
    ''' </summary>
    Private Sub AddStyledRow(ByVal BackColor As Color, ByVal ParamArray Cells() As String)
        ' Rows.Add fills cells from the left with the given strings. If there are fewer strings
        ' than columns, the remaining cells stay empty.
        DataGridView1.Rows.Add(Cells)
        With DataGridView1.Rows(DataGridView1.Rows.Count - 1).DefaultCellStyle
            .BackColor = BackColor
            ' Only DimGray rows get white text, so the title reads on the dark fill. The printout
            ' and the Excel export choose their shading from these same back colours, so a new row
            ' style needs a colour they recognise.
            If BackColor = Color.DimGray Then .ForeColor = Color.White
            .Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
        End With
    End Sub

    ''' <summary>
    ''' Fills the grid with Sql's rows for the date range (@FromDate, @ToDate; @Party is cboParty):
    ''' a title row, the Headers row, one row per record with dates as dd-MMM-yyyy, and a TOTAL row
    ''' summing the columns numbered in Sums. With no record the grid stays empty.
    ''' </summary>
    Private Sub LoadRows(ByVal Title As String, ByVal Headers() As String, ByVal Sql As String, ByVal ParamArray Sums() As Integer)
        ' Keeps one running total per grid column, 0 to 7. Every field is added through Val, but
        ' only the columns listed in Sums are shown.
        Dim Total(7) As Decimal
        ' The grid is cleared first, so an empty result leaves an empty grid instead of the
        ' previous report.
        DataGridView1.Rows.Clear()
        Try
            cn.Open()
            Dim cmd As New MySqlCommand(Sql, cn)
            ' Dates are passed as yyyy-MM-dd text and wrapped in date() in the SQL. Both end days
            ' are therefore included in full.
            cmd.Parameters.AddWithValue("@FromDate", Format(DtpFromDate.Value, "yyyy-MM-dd"))
            cmd.Parameters.AddWithValue("@ToDate", Format(DtpToDate.Value, "yyyy-MM-dd"))
            cmd.Parameters.AddWithValue("@Party", cboParty.Text)
            ' Allows a long range up to 300 seconds before the command times out.
            cmd.CommandTimeout = 300
            read = cmd.ExecuteReader
            ' The title and header rows are added only when the query returns at least one row.
            If read.HasRows Then
                AddStyledRow(Color.DimGray, Title, "", "FROM : " & Format(DtpFromDate.Value, "dd-MMM-yyyy"), " TO: " & Format(DtpToDate.Value, "dd-MMM-yyyy"))
                AddStyledRow(Color.AliceBlue, Headers)
                While read.Read
                    raw = New String(read.FieldCount - 1) {}
                    For c As Integer = 0 To read.FieldCount - 1
                        ' Val reads only the leading digits. A date formatted dd-MMM-yyyy
                        ' therefore adds just its day number to Total(0), a column no report sums.
                        If TypeOf read(c) Is Date Then raw(c) = Format(read(c), "dd-MMM-yyyy") Else raw(c) = read(c).ToString
                        Total(c) += Val(raw(c))
                    Next
                    DataGridView1.Rows.Add(raw)
                End While
                ' The total row always has eight cells. Only the columns in Sums get a value, at
                ' two decimals; for example, a total of 1200.5 shows as "1200.50".
                raw = New String(7) {}
                For Each c As Integer In Sums
                    raw(c) = Total(c).ToString("0.00")
                Next
                ' The TOTAL label goes in the cell just left of the first summed column, so
                ' Sums(0) must be at least 1. With Sums 4, 5, 6, 7 the label lands in column 3.
                raw(Sums(0) - 1) = "TOTAL : "
                AddStyledRow(Color.AliceBlue, raw)
            End If
            cn.Close()
        Catch myerror As MySqlException
            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Warning)
        Finally
            cn.Dispose()
        End Try
    End Sub

    ' The bill reports below are the lab copies of Clinic_Statement's, on Bill, BillReceipt and Tests.
    ' A receipt taken on the billing day carries the bill's amount, discount and balance; a later
    ' receipt adds only what it received.
    Private ReadOnly Property ReceiptColumns As String
        Get
            ' The eight columns follow the order of BillHeaders, and the callers' Sums 4 to 7 rely
            ' on that order. The text ends in a space so a caller can append its FROM clause
            ' directly.
            Return "SELECT date(r.`Date`), r.`BillNo`, c.`Name`, b.`Doctor`, IF(date(r.`Date`)=date(b.`Date`), r.`Amount`, 0.00), IF(date(r.`Date`)=date(b.`Date`), r.`Discount`, 0.00), r.`Recieved`, IF(date(r.`Date`)=date(b.`Date`), r.`Balance`, 0.00) "
        End Get
    End Property

    Private ReadOnly Property BillHeaders As String()
        Get
            ' Eight headers, one per grid column. Indexes 4 to 7 are the money columns the bill
            ' reports total.
            Return New String() {"Date", "BillNo", "Patient Name", "Doctor Name", "Bill Amount", "Discount", "Received", "Balance"}
        End Get
    End Property

    Private Sub LoadDailySTT()
        ' Bills with status '-1' are left out. The customer join is a Left join, so a bill with no
        ' customer row still appears, with an empty name.
        LoadRows("DAILY STATEMENT", BillHeaders, ReceiptColumns & "FROM `" & mdiform.ClientID & "`.`BillReceipt` r Inner Join `" & mdiform.ClientID & "`.`Bill` b on b.`BillNo` = r.`BillNo` Left Join `" & mdiform.ClientID & "`.`customer` c on c.`Cid` = b.`Cid` " &
                 "WHERE date(r.`Date`) between date(@FromDate) and date(@ToDate) and b.`status` <> '-1' ORDER BY r.`Date`, r.`BillNo`;", 4, 5, 6, 7)
    End Sub

    Private Sub LoadDepartment()
        ' For any choice other than LAB, the selected text goes in as @Party and must equal one
        ' Section value exactly.
        Dim Section As String = "`Section` = @Party"
        ' LAB is every section except scan and xray.
        If cboParty.Text = "LAB" Then Section = "`Section` <> 'scan' AND `Section` <> 'xray'"
        ' The derived table lists each matching bill once. A bill with several tests in the chosen
        ' sections therefore gives one row per receipt, not one per test.
        LoadRows(cboParty.Text & " Collection", BillHeaders, ReceiptColumns & "FROM (Select Distinct `BillNo` from `" & mdiform.ClientID & "`.`Tests` Where " & Section & ") a Inner Join `" & mdiform.ClientID & "`.`BillReceipt` r on r.`BillNo` = a.`BillNo` " &
                 "Inner Join `" & mdiform.ClientID & "`.`Bill` b on b.`BillNo` = a.`BillNo` Left Join `" & mdiform.ClientID & "`.`customer` c on c.`Cid` = b.`Cid` WHERE date(r.`Date`) between date(@FromDate) and date(@ToDate) and b.`status` <> '-1' ORDER BY r.`Date`, r.`BillNo`;", 4, 5, 6, 7)
    End Sub

    Private Sub LoadCancelled()
        ' Received is the receipt of the billing day; the short view leaves out name and doctor.
        Dim Names As String = "c.`Name`, b.`Doctor`"
        ' The two empty literals keep the column count at eight, so the headers and the summed
        ' indexes still line up.
        If chkDetailed.Checked = False Then Names = "'', ''"
        ' The receipt join is limited to the billing day, and IFNULL shows a bill with no such
        ' receipt as 0.00 received. The last column is Amount minus Discount minus Received; for
        ' example, 1000 - 100 - 600 gives 300. GROUP BY keeps one row per bill.
        LoadRows("CANCELLED BILLS", BillHeaders, "SELECT date(b.`Date`), b.`BillNo`, " & Names & ", b.`Amount`, b.`Discount`, IFNULL(r.`Recieved`, 0.00), b.`Amount` - b.`Discount` - IFNULL(r.`Recieved`, 0.00) " &
                 "FROM `" & mdiform.ClientID & "`.`Bill` b Left Join `" & mdiform.ClientID & "`.`customer` c on c.`Cid` = b.`Cid` Left Join `" & mdiform.ClientID & "`.`BillReceipt` r on r.`BillNo` = b.`BillNo` and date(r.`Date`) = date(b.`Date`) " &
                 "WHERE date(b.`Date`) between date(@FromDate) and date(@ToDate) and b.`status` = '-1' GROUP BY b.`BillNo` ORDER BY b.`Date`;", 4, 5, 6, 7)
    End Sub

    Private Sub LoadPending()
        ' Lists every receipt in the range whose stored Balance is not zero. Each row shows the
        ' receipt's own amount, discount, received and balance figures.
        LoadRows("PENDING", New String() {"Date", "BillNo", "Patient Name", "Doctor Name", "Amount", "Discount", "Received", "Pending"},
                 "SELECT date(r.`Date`), r.`BillNo`, c.`Name`, b.`Doctor`, r.`Amount`, r.`Discount`, r.`Recieved`, r.`Balance` FROM `" & mdiform.ClientID & "`.`BillReceipt` r Left Join `" & mdiform.ClientID & "`.`Bill` b on b.`BillNo` = r.`BillNo` " &
                 "Left Join `" & mdiform.ClientID & "`.`customer` c on c.`Cid` = b.`Cid` WHERE date(r.`Date`) between date(@FromDate) and date(@ToDate) and r.`Balance` <> 0 ORDER BY r.`Date`, r.`BillNo`;", 4, 5, 6, 7)
    End Sub

    ''' <summary>
    ''' Per test: how many were billed in the range and their amount; PROCESSED counts only those with
    ''' a value entered.
    ''' </summary>
    Private Sub LoadTestsWise(ByVal Kind As String)
        Dim Processed As String = ""
        ' A test counts as processed when its Value is neither null nor empty.
        If Kind = "PROCESSED" Then Processed = " and IFNULL(t.`Value`, '') <> ''"
        ' The two leading empty columns push test name and section to columns 2 and 3. Count and
        ' Amount then land at 4 and 5, which are summed here and right-aligned in the printout.
        LoadRows("TESTS " & Kind, New String() {"", "", "Test Name", "Section", "Count", "Amount"},
                 "SELECT '', '', t.`TestName`, t.`Section`, COUNT(*), SUM(t.`Rate`) FROM `" & mdiform.ClientID & "`.`Tests` t Inner Join `" & mdiform.ClientID & "`.`Bill` b on b.`BillNo` = t.`BillNo` " &
                 "WHERE date(b.`Date`) between date(@FromDate) and date(@ToDate) and b.`status` <> '-1'" & Processed & " GROUP BY t.`TestName`, t.`Section` ORDER BY t.`Section`, t.`TestName`;", 4, 5)
    End Sub

    Private Sub LoadPayments()
        ' Payments, receipts and purchases share one five-column layout. Only Amount in column 4
        ' is summed, so the TOTAL label sits in column 3.
        LoadRows("PAYMENTS", New String() {"Date", "No", "Party", "Notes", "Amount"},
                 "SELECT `Date`, `ID`, `Party`, `Notes`, `Amount` FROM `" & mdiform.ClientID & "`.`payments` WHERE date(`Date`) between date(@FromDate) and date(@ToDate) ORDER BY `Date`, `ID`;", 4)
    End Sub

    Private Sub LoadReceipts()
        LoadRows("RECEIPTS", New String() {"Date", "No", "Party", "Notes", "Amount"},
                 "SELECT `Date`, `ID`, `Party`, `Notes`, `Amount` FROM `" & mdiform.ClientID & "`.`receipts` WHERE date(`Date`) between date(@FromDate) and date(@ToDate) ORDER BY `Date`, `ID`;", 4)
    End Sub

    Private Sub LoadPurchases()
        LoadRows("PURCHASES", New String() {"Date", "No", "Party", "Notes", "Amount"},
                 "SELECT `Date`, `ID`, `Party`, `Notes`, `Amount` FROM `" & mdiform.ClientID & "`.`purchases` WHERE date(`Date`) between date(@FromDate) and date(@ToDate) ORDER BY `Date`, `ID`;", 4)
    End Sub

    Private Sub LoadPurchasesDetailed()
        ' The empty column 6 places Amount in column 7, the last printed column. Sums 7 puts the
        ' TOTAL label in column 6.
        LoadRows("PURCHASES - DETAILED", New String() {"Date", "No", "Party", "Product", "Qty", "Rate", "", "Amount"},
                 "SELECT `Date`, `PurchaseID`, `Party`, `Product`, `Qty`, `Rate`, '', `Amount` FROM `" & mdiform.ClientID & "`.`purchaseitems` WHERE date(`Date`) between date(@FromDate) and date(@ToDate) ORDER BY `Date`, `PurchaseID`, `ID`;", 7)
    End Sub

    ''' <summary>
    ''' The bill's tests as "TestName^Rs.Rate|" entries, e.g. "CBC^Rs.200.00|LFT^Rs.500.00|".
    ''' </summary>
    Private Function LoadBillTests(ByVal BillNo As String) As String
        ' The result starts empty, so a bill with no tests, or a failed query, returns an empty
        ' string.
        Dim Tests As String = ""
        Try
            cn1.Open()
            Dim cmd As New MySqlCommand("SELECT `TestName`, `Rate` FROM `" & mdiform.ClientID & "`.`Tests` WHERE `BillNo` = @BillNo;", cn1)
            cmd.Parameters.AddWithValue("@BillNo", BillNo)
            Dim read1 As MySqlDataReader = cmd.ExecuteReader
            While read1.Read
                ' Each test appends its name, "^Rs.", its rate and "|". A non-empty result
                ' therefore ends with "|", and splitting it on "|" leaves an empty last piece.
                Tests &= read1.Item("TestName") & "^Rs." & read1.Item("Rate") & "|"
            End While
            cn1.Close()
        Catch myerror As MySqlException
            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Warning)
        Finally
            cn1.Dispose()
        End Try
        Return Tests
    End Function
End Class
