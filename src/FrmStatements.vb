' Builds a pending-balance statement in DataGridView1 for the bills dated between the two pickers.
' One MySQL query returns one row per bill with its received sum and balance. A single pass over
' that reader writes heading rows, bill and test rows, and subtotal rows, using the previous row's
' agent and lab to detect group breaks. cboParty plays two roles: each run adds every agent it
' reads to its list, and a non-empty cboParty.Text narrows the next run to that agent. The
' connection, reader, query text and row buffer are fields, so they are reused across calls.
Imports MySql.Data.MySqlClient
Partial Public Class FrmStatements
    Inherits System.Windows.Forms.Form

    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents DtpToDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents DtpFromDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents cboParty As System.Windows.Forms.ComboBox

    ''' <summary>
    ''' Holds the SQL text, rebuilt from scratch on each LoadAgentWise call.
    ''' </summary>
    Dim Query As String
    ''' <summary>
    ''' One connection to the Labsoft database on the host and port held by mdiform; LoadAgentWise
    ''' opens it and disposes it in its Finally block.
    ''' </summary>
    Dim cn As New MySqlConnection("server=" & mdiform.IPAddress & ";Port=" & mdiform.MySQLPort & ";user id=laboratory;password=YOUR_DB_PASSWORD;database=Labsoft")
    ''' <summary>
    ''' Kept as a field so a reader left open by an earlier call can be closed before the next query
    ''' runs.
    ''' </summary>
    Dim read As MySqlDataReader
    ''' <summary>
    ''' Scratch row buffer passed to Rows.Add; an array shorter than the grid's column count leaves
    ''' the remaining cells empty.
    ''' </summary>
    Dim raw As String()
    Private Sub LoadAgentWise()
        Dim totalAmount As Decimal
        Dim totalDiscount As Decimal
        Dim totalReceipt As Decimal
        Dim totalBalance As Decimal
        ' agent and lab hold the previous printed row's group keys for break detection; they start
        ' as Nothing.
        Dim agent As String
        Dim lab As String

        ' Per-lab running sums, printed and zeroed at each lab break.
        Dim subtotalAmount, stotaldiscount, stotalreceipt, stotalBalance As Decimal
        ' Per-agent running sums; only the unfiltered branch adds to them.
        Dim agentAmount, agentdiscount, agentreceipt, agentBalance As Decimal
        Dim str As String
        Dim clr As Color


        ' The grid is cleared first so that the fixed indexes 0 and 1 used below point at the two
        ' heading rows.
        DataGridView1.Rows.Clear()
        Try
            cn.Open()
            If read IsNot Nothing Then read.Close()
            ' Grouping by receipt bill number collapses a bill's several receipts into one row, so
            ' Recieved is that bill's total received.
            Query = "Select date(`Bill`.`date`) as `Date`,date(`BillReceipt`.`date`) as `rDate`, `Bill`.`BillNo`,`bill`.`discount`, `bill`.`amount`, `bill`.`cid`, `customer`.`name`,`customer`.`location`, "
            ' Balance is amount minus discount minus all receipts; for example 1000 - 100 - (300 +
            ' 200) gives 400.
            Query += "sum(`BillReceipt`.`Recieved`) as `Recieved`,`bill`.`amount`- `bill`.`discount`-sum(`BillReceipt`.`Recieved`) as `balance`, `labs`.`Agent`"
            ' Bill is read from the schema named by mdiform.ClientID, while the other tables
            ' resolve against the connection's database. Because the joins are inner, a bill
            ' appears only if it has at least one receipt, a customer, and a lab whose Name equals
            ' that customer's location.
            Query += "from `" & mdiform.ClientID & "`.`Bill` Inner join `customer` on `bill`.`cid`= `customer`.`cid` inner join `billreceipt`	on `bill`.`billno` = `BillReceipt`.`billno` Inner join `labs` on `customer`.`Location`= `labs`.`Name`"
            ' Subtotal breaks fire on any change of location between consecutive rows. They depend
            ' on this ordering by agent, then location, then date, then bill number.
            Query += "where date(`bill`.`Date`) between date(@fromDate) and date(@toDate) and bill.`status` <>'-1' group by `BillReceipt`.`billno` order by `labs`.`Agent`, `customer`.`location`, `date`, `BillNo`;"

            Dim cmd2 As New MySqlCommand(Query, cn)
            ' Both bounds are sent as yyyy-MM-dd text and reduced with date(), so BETWEEN includes
            ' every bill on the first and last day.
            cmd2.Parameters.AddWithValue("@fromDate", Format(DtpFromDate.Value, "yyyy-MM-dd"))
            cmd2.Parameters.AddWithValue("@toDate", Format(DtpToDate.Value, "yyyy-MM-dd"))
            ' Allows the query up to 300 seconds before the command times out.
            cmd2.CommandTimeout = 300
            read = cmd2.ExecuteReader
            ' With no rows, nothing is written, not even headings or totals.
            If read.HasRows Then

                ' Report title row: the label, then the date range shown as dd-MMM-yyyy.
                raw = {" ", "PENDING", "FROM : " & Format(DtpFromDate.Value, "dd-MMM-yyyy"), " TO: " & Format(DtpToDate.Value, "dd-MMM-yyyy")}
                DataGridView1.Rows.Add(raw)
                DataGridView1.Rows(DataGridView1.Rows.Count - 1).DefaultCellStyle.BackColor = Color.AliceBlue
                DataGridView1.Rows(0).DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                ' Column headings; every bill row below fills these eight positions in this order.
                raw = {"Date", "BillNo", "Patient Name", "Lab Name", "Amount", "Discount", "Received", "Pending"}
                DataGridView1.Rows.Add(raw)
                DataGridView1.Rows(1).DefaultCellStyle.BackColor = Color.AliceBlue
                DataGridView1.Rows(1).DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)


                ' Seeding Beige makes the first bill row White, since the toggle runs before each
                ' bill row.
                clr = Color.Beige
                subtotalAmount = 0
                stotaldiscount = 0
                stotalreceipt = 0
                stotalBalance = 0
                agentAmount = 0
                agentdiscount = 0
                agentreceipt = 0
                agentBalance = 0
                ' Each pass handles one bill. The filtered and unfiltered branches print the same
                ' bill and test rows; they differ only in how groups and agent totals are handled.
                Do While read.Read

                    ' Every agent read is offered in the combo, even in filtered mode. An
                    ' unfiltered run therefore fills the list for later filtered runs.
                    If Not cboParty.Items.Contains(Trim(read.Item("Agent"))) Then cboParty.Items.Add(Trim(read.Item("Agent")))
                    ' Filtered mode shows only rows whose trimmed agent matches the combo text. It
                    ' prints no agent headers or agent totals.
                    If cboParty.Text <> "" Then
                        If Trim(read.Item("Agent")) = Trim(cboParty.Text) Then
                            If lab <> Trim(read.Item("Location")) Then

                                If lab <> "" Then
                                    raw = {"", "", "", "Sub Total : ", subtotalAmount, stotaldiscount, stotalreceipt, stotalBalance}
                                    DataGridView1.Rows.Add(raw)
                                    DataGridView1.Rows(DataGridView1.Rows.Count - 1).DefaultCellStyle.BackColor = Color.AliceBlue
                                    DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(3).Style.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                                    DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Style.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                                    DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Style.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                                    DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Style.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                                    DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Style.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                                    subtotalAmount = 0
                                    stotaldiscount = 0
                                    stotalreceipt = 0
                                    stotalBalance = 0
                                End If

                                ' Updates the break key before printing the header, so later rows
                                ' from the same lab don't repeat it.
                                lab = Trim(read.Item("Location"))
                                raw = {"", "", "Lab Name : ", lab}
                                DataGridView1.Rows.Add(raw)
                                DataGridView1.Rows(DataGridView1.Rows.Count - 1).DefaultCellStyle.BackColor = Color.DimGray
                                DataGridView1.Rows(DataGridView1.Rows.Count - 1).DefaultCellStyle.ForeColor = Color.White
                                DataGridView1.Rows(DataGridView1.Rows.Count - 1).DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 12, FontStyle.Bold)
                            End If

                            ' LoadBillTests is expected to return test entries joined by "|", each
                            ' written as name^price. The first entry goes on the bill's own row.
                            str = LoadBillTests(read.Item("BillNo"))
                            ' If this first entry has no "^", the Split("^")(1) below throws
                            ' IndexOutOfRangeException. The MySqlException handler doesn't catch
                            ' that.
                            str = str.Split("|")(0)
                            ' Test rows reuse their bill's colour, so a bill and its tests read as
                            ' one band. Bills alternate White, Beige, White.
                            If clr = Color.Beige Then clr = Color.White Else clr = Color.Beige
                            ' Cells 3 and 4 take the first test's name and price with "Rs."
                            ' removed. The subtotal and total rows add the bill's Amount from the
                            ' query instead.
                            raw = {Format(read.Item("Date"), "dd-MMM-yyyy"), read.Item("BillNo"), read.Item("Name"), str.Split("^")(0), str.Split("^")(1).Replace("Rs.", ""), read.Item("Discount"), read.Item("Recieved"), read.Item("Balance")}

                            DataGridView1.Rows.Add(raw)
                            DataGridView1.Rows(DataGridView1.Rows.Count - 1).DefaultCellStyle.BackColor = clr
                            ' LoadBillTests runs a second time here. Each non-empty entry other
                            ' than the first gets its own row, with only the name and price
                            ' columns filled.
                            For Each str1 In LoadBillTests(read.Item("BillNo")).Split("|")
                                If str1 <> "" Then
                                    ' Any entry equal to the first one is skipped. This includes
                                    ' the first entry itself and any exact repeat of it.
                                    If str1 <> str Then
                                        raw = {"", "", "", str1.Split("^")(0), str1.Split("^")(1).Replace("Rs.", "")}
                                        DataGridView1.Rows.Add(raw)
                                        DataGridView1.Rows(DataGridView1.Rows.Count - 1).DefaultCellStyle.BackColor = clr
                                    End If
                                End If
                            Next
                            ' Grand totals and lab subtotals grow with every printed bill; agent
                            ' sums are left untouched in filtered mode.
                            totalReceipt += read.Item("Recieved")
                            totalAmount += read.Item("Amount")
                            totalDiscount += read.Item("Discount")
                            totalBalance += read.Item("Balance")
                            stotalreceipt += read.Item("Recieved")
                            subtotalAmount += read.Item("Amount")
                            stotaldiscount += read.Item("Discount")
                            stotalBalance += read.Item("Balance")
                        End If
                    Else
                        ' Unfiltered mode: each lab break first closes the previous lab's
                        ' subtotal, then checks for an agent break.
                        If lab <> Trim(read.Item("Location")) Then

                            If lab <> "" Then
                                raw = {"", "", "", "Sub Total : ", subtotalAmount, stotaldiscount, stotalreceipt, stotalBalance}
                                DataGridView1.Rows.Add(raw)
                                DataGridView1.Rows(DataGridView1.Rows.Count - 1).DefaultCellStyle.BackColor = Color.AliceBlue
                                DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(3).Style.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                                DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Style.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                                DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Style.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                                DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Style.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                                DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Style.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                                subtotalAmount = 0
                                stotaldiscount = 0
                                stotalreceipt = 0
                                stotalBalance = 0
                            End If
                            ' The agent test runs only when the location also differs from the
                            ' previous row's. When the agent changes but the location stays the
                            ' same, no agent break is printed.
                            If agent <> Trim(read.Item("Agent")) Then

                                ' Printed after the lab subtotal, so a finished agent's last lab
                                ' subtotal comes before its agent total.
                                If agent <> "" Then
                                    raw = {"", "", "", "Agent Total : ", agentAmount, agentdiscount, agentreceipt, agentBalance}
                                    DataGridView1.Rows.Add(raw)
                                    DataGridView1.Rows(DataGridView1.Rows.Count - 1).DefaultCellStyle.BackColor = Color.AliceBlue
                                    DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(3).Style.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                                    DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Style.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                                    DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Style.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                                    DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Style.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                                    DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Style.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                                    agentAmount = 0
                                    agentdiscount = 0
                                    agentreceipt = 0
                                    agentBalance = 0
                                End If

                                agent = Trim(read.Item("Agent"))
                                raw = {"", "", "Agent Name: ", agent}
                                DataGridView1.Rows.Add(raw)
                                DataGridView1.Rows(DataGridView1.Rows.Count - 1).DefaultCellStyle.BackColor = Color.DimGray
                                DataGridView1.Rows(DataGridView1.Rows.Count - 1).DefaultCellStyle.ForeColor = Color.White
                                DataGridView1.Rows(DataGridView1.Rows.Count - 1).DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 12, FontStyle.Bold)
                            End If

                            ' This runs on every lab break, whether or not the agent changed.
                            lab = Trim(read.Item("Location"))
                            raw = {"", "", "Lab Name : ", lab}
                            DataGridView1.Rows.Add(raw)
                            DataGridView1.Rows(DataGridView1.Rows.Count - 1).DefaultCellStyle.BackColor = Color.DimGray
                            DataGridView1.Rows(DataGridView1.Rows.Count - 1).DefaultCellStyle.ForeColor = Color.White
                            DataGridView1.Rows(DataGridView1.Rows.Count - 1).DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 12, FontStyle.Bold)
                        End If

                        str = LoadBillTests(read.Item("BillNo"))
                        str = str.Split("|")(0)
                        If clr = Color.Beige Then clr = Color.White Else clr = Color.Beige
                        raw = {Format(read.Item("Date"), "dd-MMM-yyyy"), read.Item("BillNo"), read.Item("Name"), str.Split("^")(0), str.Split("^")(1).Replace("Rs.", ""), read.Item("Discount"), read.Item("Recieved"), read.Item("Balance")}
                        DataGridView1.Rows.Add(raw)
                        DataGridView1.Rows(DataGridView1.Rows.Count - 1).DefaultCellStyle.BackColor = clr
                        For Each str1 In LoadBillTests(read.Item("BillNo")).Split("|")
                            If str1 <> "" Then
                                If str1 <> str Then
                                    raw = {"", "", "", str1.Split("^")(0), str1.Split("^")(1).Replace("Rs.", "")}
                                    DataGridView1.Rows.Add(raw)
                                    DataGridView1.Rows(DataGridView1.Rows.Count - 1).DefaultCellStyle.BackColor = clr
                                End If
                            End If
                        Next
                        ' These totals and lab subtotals grow exactly as in the filtered branch.
                        totalReceipt += read.Item("Recieved")
                        totalAmount += read.Item("Amount")
                        totalDiscount += read.Item("Discount")
                        totalBalance += read.Item("Balance")
                        stotalreceipt += read.Item("Recieved")
                        subtotalAmount += read.Item("Amount")
                        stotaldiscount += read.Item("Discount")
                        stotalBalance += read.Item("Balance")

                        agentreceipt += read.Item("Recieved")
                        agentAmount += read.Item("Amount")
                        agentdiscount += read.Item("Discount")
                        agentBalance += read.Item("Balance")

                    End If

                Loop
                ' The last lab's subtotal is always printed after the loop. In filtered mode where
                ' no row matched the chosen agent, it shows zeros.
                raw = {"", "", "", "Sub Total : ", subtotalAmount, stotaldiscount, stotalreceipt, stotalBalance}
                DataGridView1.Rows.Add(raw)
                DataGridView1.Rows(DataGridView1.Rows.Count - 1).DefaultCellStyle.BackColor = Color.AliceBlue
                DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(3).Style.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Style.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Style.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Style.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Style.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                subtotalAmount = 0
                stotaldiscount = 0
                stotalreceipt = 0
                stotalBalance = 0

                ' The closing agent total is printed only when there is no filter, since the
                ' filtered branch never adds to the agent sums.
                If cboParty.Text = "" Then
                    raw = {"", "", "", "Agent Total : ", agentAmount, agentdiscount, agentreceipt, agentBalance}
                    DataGridView1.Rows.Add(raw)
                    DataGridView1.Rows(DataGridView1.Rows.Count - 1).DefaultCellStyle.BackColor = Color.AliceBlue
                    DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(3).Style.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                    DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Style.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                    DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Style.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                    DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Style.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                    DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Style.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                    agentAmount = 0
                    agentdiscount = 0
                    agentreceipt = 0
                    agentBalance = 0
                End If

                ' Grand total over every printed bill. These locals start at zero on each call, so
                ' earlier runs don't carry over.
                raw = {"", "", "", "TOTAL : ", totalAmount, totalDiscount, totalReceipt, totalBalance}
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
            ' Only MySqlException is handled here. Other exceptions, such as those from parsing
            ' test entries or converting values, pass to the caller after Finally runs.
            MessageBox.Show("Cannot connect to database: " & myerror.Message,
                            "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)
        Finally
            ' Runs after success or failure, releasing the shared connection field.
            cn.Dispose()
        End Try
    End Sub
End Class
