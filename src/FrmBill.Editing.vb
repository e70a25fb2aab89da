Imports MySql.Data.MySqlClient
Partial Public Class FrmBill
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True when a receipt already exists for this bill on the given date. On a
    ''' MySqlException it shows a message and returns False, so the caller inserts.
    ''' </summary>
    Function CheckPayments(ByVal PayDate As String)
        ' The result starts False and only turns True once the reader reports rows. If the query
        ' fails, the method still returns False, so SaveBillPayments treats that day as new and
        ' inserts it. The function declares no return type, so callers receive an Object and
        ' compare it with True.
        Dim bExists As Boolean = False
        ' The schema name comes from mdiform.ClientID and is joined into the SQL. Only the date
        ' and bill number go in as parameters. Every column is selected, but only whether any row
        ' exists is used.
        Query = "SELECT * FROM `" & mdiform.ClientID & "`.`billreceipt` WHERE `Date` = @Date and `BillNo`=@BillNo;"
        Try
            cn.Open()
            Dim cm As New MySqlCommand(Query, cn)
            ' Turns a dd-MM-yyyy grid date into yyyy-MM-dd, e.g. "05-03-2024" becomes
            ' "2024-03-05". Input in any other layout gives a wrong date without an error.
            cm.Parameters.AddWithValue("@Date", Mid(PayDate, 7, 4) & "-" & Mid(PayDate, 4, 2) & "-" & Mid(PayDate, 1, 2))
            ' This matches on ActBillNumber, not on the number passed to SaveBillPayments, so the
            ' update-or-insert choice follows ActBillNumber.
            cm.Parameters.AddWithValue("@BillNo", If(Me.ActBillNumber, ""))
            ' The reader is kept in the form-level field read, which every loader in this file
            ' reuses on the shared connection cn. The connection is closed at the end of each call
            ' so that the next method can open cn again.
            read = cm.ExecuteReader
            If read.HasRows Then
                bExists = True
            Else
                bExists = False
            End If
            cn.Close()
        Catch myerror As MySqlException
            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)
        Finally
            cn.Dispose()
        End Try
        Return bExists
    End Function
    ''' <summary>
    ''' For each dated DgPAY row, the row is updated when a receipt for that bill and day already
    ''' exists, and inserted otherwise. After all rows, the bill status is moved between its paid
    ''' and unpaid values and written once. SaveBILL calls this last, after it has set
    ''' ActBillNumber, because CheckPayments matches on that field.
    ''' </summary>
    Private Sub SaveBillPayments(ByVal BillNumber As String)
        Dim Balance As String
        ' The loop runs over every grid row, including rows without a date. Those rows are
        ' filtered out by the check below.
        For i = 0 To DgPAY.Rows.Count - 1
            ' An empty cell (Nothing) compares equal to "" here, so rows without a date are
            ' skipped.
            If DgPAY.Rows(i).Cells(0).Value <> "" Then
                If CheckPayments(DgPAY.Rows(i).Cells(0).Value) = True Then
                    ' Only the row at index Count - 2 stores the form's current balance. Every
                    ' other existing payment row is rewritten with a balance of 0.00. For example,
                    ' with four grid rows, row 2 gets TxtBalance and rows 0 and 1 get 0.00.
                    If i = DgPAY.Rows.Count - 2 Then
                        Balance = Str(Convert.ToDecimal(TxtBalance.Text))
                    Else
                        Balance = "0.00"
                    End If

                    ' The WHERE clause uses the same bill number and day key that CheckPayments
                    ' just found. The bill-wide total and discount are copied into every receipt
                    ' row of the bill, and only Recieved and Card differ from row to row.
                    Query = "UPDATE `" + mdiform.ClientID + "`.`BillReceipt` SET `Tech` = @Tech, `cID`= @cID, `Amount`= @Amount, `Discount`= @Discount, `Recieved`= @Recieved, `Balance`= @Balance, `Card`= @Card WHERE `BillNo` =@BillNo and `Date` =@Date;"
                    Dim cm As New MySqlCommand(Query, cn)
                    cm.Parameters.AddWithValue("@Tech", If(mdiform.TechID, ""))
                    cm.Parameters.AddWithValue("@cID", LblCid.Text)
                    ' Str always uses a period as the decimal separator and puts a leading space
                    ' before non-negative numbers, e.g. 12.5 becomes " 12.5". Convert.ToDecimal
                    ' throws on blank or non-numeric text, and only MySqlException is caught here.
                    cm.Parameters.AddWithValue("@Amount", Str(Convert.ToDecimal(TxtTotal.Text)))
                    cm.Parameters.AddWithValue("@Discount", Str(Convert.ToDecimal(TxtDiscount.Text)))
                    cm.Parameters.AddWithValue("@Recieved", Str(Convert.ToDecimal(DgPAY.Rows(i).Cells(1).Value)))
                    cm.Parameters.AddWithValue("@Balance", Balance)
                    cm.Parameters.AddWithValue("@Card", Str(Convert.ToDecimal(DgPAY.Rows(i).Cells(2).Value)))
                    cm.Parameters.AddWithValue("@BillNo", If(BillNumber, ""))
                    ' The grid date is rebuilt from dd-MM-yyyy into yyyy-MM-dd with the same Mid
                    ' slicing that CheckPayments uses.
                    cm.Parameters.AddWithValue("@Date", Mid(DgPAY.Rows(i).Cells(0).Value, 7, 4) & "-" & Mid(DgPAY.Rows(i).Cells(0).Value, 4, 2) & "-" & Mid(DgPAY.Rows(i).Cells(0).Value, 1, 2))
                    Try
                        cn.Open()
                        Dim iRows As Integer = cm.ExecuteNonQuery
                        If iRows > 0 Then
                            ' A successful write clears PaymentChanged. The message text below is
                            ' shared by both the update and the insert branch.
                            PaymentChanged = False
                        Else
                            MsgBox("Record is not Inserted")
                        End If
                        cn.Close()
                    Catch myerror As MySqlException
                        MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)
                    Finally
                        cn.Dispose()
                    End Try
                Else
                    If i = DgPAY.Rows.Count - 2 Then
                        Balance = Str(Convert.ToDecimal(TxtBalance.Text))
                    Else
                        Balance = "0.00"
                    End If
                    ' The insert uses the same column set as the update, plus Date and BillNo, and
                    ' receives the same Balance rule for the row at Count - 2.
                    Query = "INSERT INTO  `" + mdiform.ClientID + "`.`BillReceipt`(`Date`,`Tech`,`cID`,`Amount`,`Discount`,`Balance`,`Card`,`Recieved`,`BillNo`)VALUES("
                    Query = Query & "@Date,@Tech,@cID,@Amount,@Discount,@Balance,@Card,@Recieved,@BillNo)"
                    Dim cm As New MySqlCommand(Query, cn)
                    cm.Parameters.AddWithValue("@Date", Mid(DgPAY.Rows(i).Cells(0).Value, 7, 4) & "-" & Mid(DgPAY.Rows(i).Cells(0).Value, 4, 2) & "-" & Mid(DgPAY.Rows(i).Cells(0).Value, 1, 2))
                    cm.Parameters.AddWithValue("@Tech", If(mdiform.TechID, ""))
                    cm.Parameters.AddWithValue("@cID", LblCid.Text)
                    cm.Parameters.AddWithValue("@Amount", Str(Convert.ToDecimal(TxtTotal.Text)))
                    cm.Parameters.AddWithValue("@Discount", Str(Convert.ToDecimal(TxtDiscount.Text)))
                    cm.Parameters.AddWithValue("@Balance", Balance)
                    cm.Parameters.AddWithValue("@Card", Str(Convert.ToDecimal(DgPAY.Rows(i).Cells(2).Value)))
                    cm.Parameters.AddWithValue("@Recieved", Str(Convert.ToDecimal(DgPAY.Rows(i).Cells(1).Value)))
                    cm.Parameters.AddWithValue("@BillNo", If(BillNumber, ""))
                    Try
                        cn.Open()
                        Dim iRows As Integer = cm.ExecuteNonQuery
                        If iRows > 0 Then
                            PaymentChanged = False
                        Else
                            MsgBox("Record is not Inserted")
                        End If
                        cn.Close()
                    Catch myerror As MySqlException
                        MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)
                    Finally
                        cn.Dispose()
                    End Try
                End If
            End If
        Next
        ' Paid means the balance text is exactly "0.00", and any other spelling of zero counts as
        ' unpaid. Paid moves 0 to 1, 2 to 5, 3 to 6 and 6a to 7. Unpaid moves 1 to 0, 5 to 2, 6 to
        ' 3 and 7 to 3. Statuses not listed keep their value. The status is worked out and written
        ' once, after all rows are processed, whether they were updated or inserted.
        If TxtBalance.Text = "0.00" Then
            If mdiform.BillStatus = "0" Then
                mdiform.BillStatus = "1"
            ElseIf mdiform.BillStatus = "2" Then
                mdiform.BillStatus = "5"
            ElseIf mdiform.BillStatus = "3" Then
                mdiform.BillStatus = "6"
            ElseIf mdiform.BillStatus = "6a" Then
                mdiform.BillStatus = "7"
            End If
        Else
            If mdiform.BillStatus = "1" Then
                mdiform.BillStatus = "0"
            ElseIf mdiform.BillStatus = "5" Then
                mdiform.BillStatus = "2"
            ElseIf mdiform.BillStatus = "6" Then
                mdiform.BillStatus = "3"
            ElseIf mdiform.BillStatus = "7" Then
                mdiform.BillStatus = "3"
            End If
        End If
        ' The status is written under the BillNumber argument, so a new bill gets the number that
        ' SaveBILL has just assigned.
        UpdateBillStatus(BillNumber, mdiform.BillStatus)
    End Sub
    Private Sub BtnReport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnReport.Click
        ' Only a saved bill number, longer than five characters, opens the tech form, and this
        ' form then closes.
        If Len(TxtBill.Text) > 5 Then
            ' Made MDI before it shows: a child made MDI only in its own Load confuses Mono.
            tech.MdiParent = mdiform
            tech.Show()
            tech.BringToFront()
            tech.TxtSid.Text = TxtBill.Text
            tech.Text = LblName.Text
            Me.Close()
        End If
    End Sub
    Private Sub LblCustId_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LblCustId.TextChanged
        ' Reloads customer data on every text change, with surrounding spaces trimmed.
        loadNewCustomerData(Trim(LblCustId.Text))
    End Sub
    ''' <summary>
    ''' Enter adds the highlighted or only search result to the bill. Down moves focus into the
    ''' result list. Up hides the list and returns to the bill grid. Escape only hides the list.
    ''' </summary>
    Private Sub TxtTests_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtTests.KeyDown
        If e.KeyCode = Keys.Enter Then
            ' Statuses 3, 6, 8 and 9 mark an approved bill and block adding tests.
            If mdiform.BillStatus = "3" Or mdiform.BillStatus = "6" Or mdiform.BillStatus = "8" Or mdiform.BillStatus = "9" Then
                MsgBox("Cannot Add Tests to an Approved Bill")
                Exit Sub
            End If
            ' When a row is selected in the search grid, that row is added. The single-row branch
            ' below runs only when nothing is selected.
            If DgwTests.Visible = True And DgwTests.SelectedCells.Count > 0 Then
                ' DateDiff counts hour boundaries crossed, not elapsed hours, so a bill dated
                ' 09:59 is one hour old at 10:01. Edits pass only while that count is below
                ' OldBillEditHours. Val gives 0 for an empty or non-numeric setting, which blocks
                ' every edit.
                If DateDiff(DateInterval.Hour, DateTime.Parse(LblDate.Text), DateTime.Parse(Now)) < Val(mdiform.OldBillEditHours) Then
                    If FindDuplicateTests(DgwTests.CurrentRow.Cells(1).Value) Then
                        MsgBox("The Test already added before")
                        TxtTests.Text = ""
                        DgwTests.Visible = False
                        Exit Sub
                    End If
                    AddTests(DgwTests.CurrentRow.Cells(0).Value, DgwTests.CurrentRow.Cells(3).Value)
                    updateTotal()
                    TestChanged = True
                    ' AutoRecieve is compared in lower case, so "Yes" and "YES" also switch on
                    ' auto receive.
                    If mdiform.AutoRecieve.ToLower = "yes" And newBill = True Then
                        ' Auto receive fills the first payment row with total minus discount, e.g.
                        ' 500 and 50 give "450.00". This applies only to new bills.
                        DgPAY.Rows(0).Cells(1).Value = (FormatNumber(CDbl(TxtTotal.Text) - CDbl(TxtDiscount.Text), 2))
                        updateBalance()
                    End If
                    TxtTests.Text = ""
                    DgwTests.Visible = False
                Else
                    MsgBox("Cannot Modify Old Bills")

                End If
            ElseIf DgwTests.Visible = True And DgwTests.RowCount = 1 Then
                ' This is the same age rule as the first branch, written as the blocking case: a
                ' count equal to OldBillEditHours is already too old.
                If DateDiff(DateInterval.Hour, DateTime.Parse(LblDate.Text), DateTime.Parse(Now)) >= Val(mdiform.OldBillEditHours) Then
                    MsgBox("Cannot Modify Old Bills")
                    Exit Sub
                End If
                If Not FindDuplicateTests(DgwTests.CurrentRow.Cells(1).Value) Then
                    AddTests(DgwTests.Rows(0).Cells(0).Value, DgwTests.Rows(0).Cells(3).Value)
                    updateTotal()
                    If mdiform.AutoRecieve.ToLower = "yes" And newBill = True Then
                        DgPAY.Rows(0).Cells(1).Value = (FormatNumber(CDbl(TxtTotal.Text) - CDbl(TxtDiscount.Text), 2))
                        updateBalance()
                    End If
                    TxtTests.Text = ""
                    DgwTests.Visible = False
                    TestChanged = True
                    ' With no bill lines, the textbox goes back to its fixed starting place.
                    ' Otherwise it moves under the last line, so the next test is typed below the
                    ' list.
                    If DGW1.Rows.Count = 0 Then
                        TxtTests.Left = 72   ' default pos
                        TxtTests.Top = 276  ' default pos
                    Else
                        Call ReposTestText(Me.DGW1.Rows(Me.DGW1.Rows.Count - 1).Index)
                    End If
                Else
                    MsgBox("The Test already added before")
                    TxtTests.Text = ""
                    DgwTests.Visible = False
                    If DGW1.Rows.Count = 0 Then
                        TxtTests.Left = 72   ' default pos
                        TxtTests.Top = 276  ' default pos
                    Else
                        Call ReposTestText(Me.DGW1.Rows(Me.DGW1.Rows.Count - 1).Index)
                    End If
                End If
            Else
                ' Enter with no search list showing moves on to saving.
                BtnSave.Focus()
            End If
        ElseIf e.KeyCode = Keys.Down Then
            If DgwTests.Visible = True Then
                ' The first result is selected, so a following Enter in DgwTests_KeyDown adds that
                ' row.
                DgwTests.Select()
                DgwTests.Rows(0).Selected = True
            End If
        ElseIf e.KeyCode = Keys.Up Then
            DgwTests.Visible = False
            DGW1.Select()
        ElseIf e.KeyCode = Keys.Escape Then
            DgwTests.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' Key release runs after KeyDown for the same key. After Enter adds a test and empties
    ''' TxtTests, this handler sees empty text and leaves the list hidden.
    ''' </summary>
    Private Sub TxtTests_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtTests.KeyUp
        ' A bill number shorter than six characters means no saved bill, and then searching is
        ' allowed only for a new bill.
        If Len(TxtBill.Text) < 6 Then
            If newBill Then
                If e.KeyCode = Keys.Down Then
                    ' Single quotes are escaped with a backslash before the text is searched.
                    SearchTestsNGroups(TxtTests.Text.Replace("'", "\'"))
                ElseIf e.KeyCode = Keys.Up Then
                    DgwTests.Visible = False
                    DGW1.Select()
                Else
                    If Len(TxtTests.Text) > 0 Then
                        SearchTestsNGroups(TxtTests.Text.Replace("'", "\'"))
                    Else
                        DgwTests.Visible = False
                    End If
                End If
            Else
                MsgBox("No Bill Selected, Please enter Bill No / create New BILL from Customer Entry")
                TxtTests.Text = ""
                TxtBill.Focus()
            End If
        Else

            If e.KeyCode = Keys.Down Then
                SearchTestsNGroups(TxtTests.Text.Replace("'", "\'"))
            ElseIf e.KeyCode = Keys.Up Then
                DgwTests.Visible = False
                DGW1.Select()
            Else
                If Len(TxtTests.Text) > 0 Then
                    SearchTestsNGroups(TxtTests.Text.Replace("'", "\'"))
                Else
                    DgwTests.Visible = False
                End If
            End If
        End If
    End Sub
    Private Sub DgwTests_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DgwTests.CellDoubleClick
        ' Here the age check runs before the approval check, the reverse order of the key
        ' handlers. The textbox is repositioned whatever the outcome.
        If DateDiff(DateInterval.Hour, DateTime.Parse(LblDate.Text), DateTime.Parse(Now)) < Val(mdiform.OldBillEditHours) Then
            If mdiform.BillStatus = "3" Or mdiform.BillStatus = "6" Or mdiform.BillStatus = "8" Or mdiform.BillStatus = "9" Then
                MsgBox("Cannot Add Tests to an Approved Bill")
            ElseIf Not FindDuplicateTests(DgwTests.CurrentRow.Cells(1).Value) Then
                AddTests(DgwTests.CurrentRow.Cells(0).Value, DgwTests.CurrentRow.Cells(3).Value)
                updateTotal()
                If mdiform.AutoRecieve.ToLower = "yes" And newBill = True Then
                    DgPAY.Rows(0).Cells(1).Value = (FormatNumber(CDbl(TxtTotal.Text) - CDbl(TxtDiscount.Text), 2))
                    updateBalance()
                End If
                TxtTests.Text = ""
                DgwTests.Visible = False
                TestChanged = True
            Else
                MsgBox("The Test already added before")
                TxtTests.Text = ""
                DgwTests.Visible = False
            End If
        Else
            MsgBox("Cannot Modify Old Bills")
            TxtTests.Text = ""
            DgwTests.Visible = False
        End If
        If DGW1.Rows.Count = 0 Then
            TxtTests.Left = 72  ' default pos
            TxtTests.Top = 276  ' default pos
        Else
            Call ReposTestText(Me.DGW1.Rows(Me.DGW1.Rows.Count - 1).Index)
        End If
    End Sub
    ''' <summary>
    ''' Places the test entry textbox over the bill grid next to the given row, so new tests appear
    ''' to be typed into the next line.
    ''' </summary>
    Private Sub ReposTestText(ByVal iRowIndex As Integer)
        Dim iWidth, iHeight, itop, ileft As Integer
        ileft = 0 : itop = 0
        iWidth = 0
        iHeight = 0
        Dim r As System.Drawing.Rectangle
        ' Measures column 1 of the given row. The textbox goes 21 pixels below that row's top.
        r = DGW1.GetCellDisplayRectangle(1, iRowIndex, False)
        ' The offset of 21 puts the textbox one row below the measured row, measured in form
        ' coordinates by adding the grid's own top.
        itop = r.Y + DGW1.Top + 21
        ' If the row is more than 260 pixels down or the grid has more than 10 rows, the textbox
        ' is pinned to the grid's bottom edge instead.
        If r.Y > 260 Or DGW1.Rows.Count > 10 Then
            itop = DGW1.Bottom
        End If
        ' The left edge lines up with column 1 of that row.
        ileft = r.X + DGW1.Left
        iWidth = TxtTests.Width
        iHeight = TxtTests.Height
        ' The rectangle above is measured before this scroll happens.
        DGW1.FirstDisplayedScrollingRowIndex = DGW1.RowCount - 1 ' when 10 rows displayed scroll the vissible rows for textbox placement
        With TxtTests
            .SetBounds(ileft, itop, iWidth, iHeight)
            .Focus()
        End With
    End Sub
    Private Sub DgwTests_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DgwTests.KeyDown
        ' Escape clears the search and puts the textbox back in place, whether or not a test was
        ' being picked.
        If e.KeyCode = Keys.Escape Then
            DgwTests.Visible = False
            TxtTests.Text = ""
            If DGW1.Rows.Count = 0 Then
                TxtTests.Left = 72   ' default pos
                TxtTests.Top = 276  ' default pos
            Else
                Call ReposTestText(Me.DGW1.Rows(Me.DGW1.Rows.Count - 1).Index)
            End If
        End If
        If e.KeyCode = Keys.Enter Then
            ' Follows the same rules as pressing Enter in the test textbox: age limit, then
            ' approval block, then duplicate check.
            If DateDiff(DateInterval.Hour, DateTime.Parse(LblDate.Text), DateTime.Parse(Now)) < Val(mdiform.OldBillEditHours) Then
                If mdiform.BillStatus = "3" Or mdiform.BillStatus = "6" Or mdiform.BillStatus = "8" Or mdiform.BillStatus = "9" Then
                    MsgBox("Cannot Add Tests to an Approved Bill")
                    Exit Sub
                End If
                If Not FindDuplicateTests(DgwTests.CurrentRow.Cells(1).Value) Then
                    AddTests(DgwTests.CurrentRow.Cells(0).Value, DgwTests.CurrentRow.Cells(3).Value)
                    updateTotal()
                    If mdiform.AutoRecieve.ToLower = "yes" And newBill = True Then
                        DgPAY.Rows(0).Cells(1).Value = (FormatNumber(CDbl(TxtTotal.Text) - CDbl(TxtDiscount.Text), 2))
                        updateBalance()
                    End If
                    TxtTests.Text = ""
                    DgwTests.Visible = False
                    TestChanged = True
                    If DGW1.Rows.Count = 0 Then
                        TxtTests.Left = 72   ' default pos
                        TxtTests.Top = 276  ' default pos
                    Else
                        Call ReposTestText(Me.DGW1.Rows(Me.DGW1.Rows.Count - 1).Index)
                    End If
                Else
                    MsgBox("The Test already added before")
                    TxtTests.Text = ""
                    DgwTests.Visible = False
                    If DGW1.Rows.Count = 0 Then
                        TxtTests.Left = 72   ' default pos
                        TxtTests.Top = 276  ' default pos
                    Else
                        Call ReposTestText(Me.DGW1.Rows(Me.DGW1.Rows.Count - 1).Index)
                    End If
                End If
            Else
                MsgBox("Cannot Modify Old Bills")
                TxtTests.Text = ""
                DgwTests.Visible = False
                If DGW1.Rows.Count = 0 Then
                    TxtTests.Left = 72   ' default pos
                    TxtTests.Top = 276  ' default pos
                Else
                    Call ReposTestText(Me.DGW1.Rows(Me.DGW1.Rows.Count - 1).Index)
                End If
            End If


        End If
    End Sub
    Private Sub DgPAY_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DgPAY.CellEnter
        Dim bPayDatesChecked As Boolean = False

        ' Entering a row with no date fills in today's date and zero amounts, unless another row
        ' already holds today's date. Saves key each receipt on bill number and date, so a second
        ' row with the same date would update the first.
        If DgPAY.Rows(DgPAY.CurrentRow.Index).Cells(0).Value = "" Then
            ' Each row is scanned for today's date in the same dd-MM-yyyy form that is written
            ' below, so the comparison works on text.
            For i = 0 To DgPAY.Rows.Count - 1
                If DgPAY.Rows(i).Cells(0).Value = Format(Now, "dd-MM-yyyy") Then
                    bPayDatesChecked = True

                End If
            Next
            If bPayDatesChecked = False Then
                DgPAY.Rows(DgPAY.CurrentRow.Index).Cells(0).Value = Format(Now, "dd-MM-yyyy")
                DgPAY.Rows(DgPAY.CurrentRow.Index).Cells(1).Value = "0.00"
                DgPAY.Rows(DgPAY.CurrentRow.Index).Cells(2).Value = "0.00"
            End If
        End If
    End Sub

    Private Sub FrmBill_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The form makes itself an MDI child of mdiform and pins itself to the top-left corner.
        Me.MdiParent = mdiform
        Me.Left = 0
        Me.Top = 0
        PrnLaser.Checked = My.Settings.LaserPrint
        ' The box is ticked for every AutoCBC value other than exactly "yes".
        If mdiform.AutoCBC = "yes" Then
            ChkCbc.Checked = False
        Else
            ChkCbc.Checked = True
        End If
        ' Only the exact text "no" hides the barcode button. Any other value leaves it visible.
        If mdiform.BarcodePrinting = "no" Then BtnBarcode.Visible = False
        ' Features "1", "2" and "3" each set the three controls. Any other value leaves them as
        ' the designer set them, and loadCustomerData reads the same setting for btnTR.
        If mdiform.Features = "1" Then
            BtnBarcode.Enabled = False
            txtNotes.Enabled = False
            btnTR.Enabled = False
        ElseIf mdiform.Features = "2" Then
            BtnBarcode.Enabled = False
            txtNotes.Enabled = False
            btnTR.Enabled = True
        ElseIf mdiform.Features = "3" Then
            BtnBarcode.Enabled = True
            txtNotes.Enabled = True
            btnTR.Enabled = True
        End If
        cbodr.AutoCompleteCustomSource = mdiform.AutoDr
        ' The single starting payment row is dated today. The first-row writes of auto receive and
        ' updateBalance rely on DgPAY always having at least this row.
        DgPAY.Rows.Add()
        DgPAY.Rows(0).Cells(0).Value = Format(Now, "dd-MM-yyyy")
        ' Column 4 holds MRate, which updateTotal still sums into tMRate even when the column is
        ' hidden.
        If mdiform.DoubleRates = "no" Then DGW1.Columns(4).Visible = False
    End Sub

    Private Sub TxtBill_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtBill.KeyPress
        ' Only digits and control characters such as Backspace reach the box. Any other key press
        ' is marked handled and discarded.
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' A full bill number (six digits or more, as BtnReport and TxtTests_KeyUp count one) loads that
    ''' bill: its patient, tests, details and payments.
    ''' </summary>
    Private Sub TxtBill_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtBill.TextChanged
        ' Each digit typed past the fifth reloads the bill. Typing 1000012 loads bill 100001 at
        ' six digits, then clears and loads 1000012 on the seventh.
        If Len(TxtBill.Text) > 5 Then
            ' clear empties ActBillNumber and both grids first, so a number that finds no bill
            ' leaves an empty form.
            clear()
            If loadCustomerData(TxtBill.Text) Then
                LoadBillTests(TxtBill.Text)
                If LoadBillDetails(TxtBill.Text) Then
                    ' newBill and ActBillNumber change only when the Bill row is found. A failed
                    ' lookup leaves newBill as it was.
                    newBill = False
                    ActBillNumber = TxtBill.Text
                End If
                LoadPaymentDetails(TxtBill.Text)
                updateTotal()
            End If
            ' The flags are reset after loading, so the grid rows just filled in do not count as
            ' user edits.
            TestChanged = False
            DiscountChanged = False
            PaymentChanged = False
        End If
    End Sub

    ''' <summary>
    ''' Resets every displayed field and both grids to empty or 0.00. It does not touch newBill,
    ''' mdiform.BillStatus, IsChild or IsFemale.
    ''' </summary>
    Private Sub clear()
        ActBillNumber = ""
        TestsToRequest = ""
        LblCid.Text = ""
        LblName.Text = ""
        LblAge.Text = ""
        LblPhone.Text = ""
        lblMail.Text = ""
        lblLoc.Text = ""
        lblPassword.Text = ""
        txtIP.Text = ""
        cbodr.Text = ""
        txtNotes.Text = ""
        DGW1.Rows.Clear()
        DgPAY.Rows.Clear()
        TxtTotal.Text = "0.00"
        tMRate.Text = "0.00"
        TxtDiscount.Text = "0.00"
        Gtotal.Text = "0.00"
        txtAdv.Text = "0.00"
        TxtBalance.Text = "0.00"
        LblOldBalance.Visible = False
        lblOBalance.Visible = False
    End Sub

    ''' <summary>
    ''' Finds the bill's patient and status and shows the patient. A cancelled bill (status "-1")
    ''' is shown without the test request and the export.
    ''' </summary>
    Public Function loadCustomerData(ByVal BillNumber As String) As Boolean
        Dim FoundCustomer As Boolean = False
        Dim CID As String = ""
        Query = "SELECT cID, Status FROM `" & mdiform.ClientID & "`.`Bill` WHERE (BillNo = @BillNo )"
        Try
            cn.Open()
            Dim command As New MySqlCommand(Query, cn)
            command.Parameters.AddWithValue("@BillNo", BillNumber)
            read = command.ExecuteReader
            If read.Read Then
                ' mdiform.BillStatus is shared state. The approved-bill guards in the add-test
                ' handlers and the status step of SaveBillPayments both read it.
                mdiform.BillStatus = Trim(read("Status"))
                CID = Trim(read("cID"))
                FoundCustomer = True
                CancelledBill = (mdiform.BillStatus = "-1")
                btnExportPDF.Enabled = Not CancelledBill
                If CancelledBill Then
                    btnTR.Enabled = False
                ElseIf mdiform.Features <> "1" Then
                    btnTR.Enabled = True
                End If
            Else
                MsgBox("Bill Number Incorrect")
                ' A number with no Bill row resets the shared status to "0".
                mdiform.BillStatus = "0"
            End If
            cn.Close()
        Catch ex As MySqlException
            MessageBox.Show("Cannot connect to database: " & ex.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)
        Finally
            cn.Dispose()
        End Try
        ' loadNewCustomerData opens cn itself, so it runs only after this method has closed and
        ' disposed its own use of the connection.
        If FoundCustomer Then loadNewCustomerData(CID)
        Return FoundCustomer
    End Function

    ''' <summary>
    ''' Shows the patient (for a new bill also the doctor who referred them) and, except with
    ''' Features "1", the balance still owed on their bills.
    ''' </summary>
    Private Sub loadNewCustomerData(ByVal CustID As String)
        Dim AgeString As String = ""
        Dim MonthString As String = ""
        Query = "SELECT * FROM `" & mdiform.ClientID & "`.`customer` WHERE (cID = @CID )"
        Try
            cn.Open()
            Dim command As New MySqlCommand(Query, cn)
            command.Parameters.AddWithValue("@CID", CustID)
            read = command.ExecuteReader
            ' If several customer rows match, each one overwrites the labels, and the last row
            ' read is what remains.
            While read.Read
                LblCid.Text = Trim(read("cID"))
                ' Only the first four characters of the stored password are shown.
                lblPassword.Text = Mid(Trim(read("Password")), 1, 4)
                LblPhone.Text = Trim(read("Phone"))
                lblMail.Text = Trim(read("Email"))
                LblName.Text = Trim(read("Title")) & Trim(read("NAME"))
                ' An age that Val reads as 0 shows no years part. AGE "35" with a blank Month and
                ' Sex "True" gives "35Yrs/Male".
                If Val(Trim(read("AGE"))) <> 0 Then AgeString = Trim(read("AGE")) & "Yrs"
                If Trim(read("Month")) <> "" Then MonthString = " " & Trim(read("Month"))
                ' An age of 10 or below sets IsChild, and so does a blank age, which Val reads as
                ' 0.
                If Val(Trim(read("AGE"))) <= 10 Then IsChild = True
                txtIP.Text = Trim(read("WhatsApp"))
                ' Only the exact text "True" counts as male. Every other value, including a blank
                ' one, shows Female.
                If Trim(read("Sex")) = "True" Then
                    LblAge.Text = AgeString & MonthString & "/Male"
                    IsFemale = False
                Else
                    LblAge.Text = AgeString & MonthString & "/Female"
                    IsFemale = True
                End If
                lblLoc.Text = Trim(read("Location"))
                ' For a loaded bill, the doctor comes from LoadBillDetails, which runs after this
                ' method and overwrites cbodr.
                If newBill Then cbodr.Text = Trim(read("Referrer"))
            End While
            ' The first reader must be closed before a second command can run on the same open
            ' connection.
            read.Close()
            If mdiform.Features <> "1" Then
                ' This sums the positive balances of all the patient's receipts, on every bill.
                ' ifnull turns "no rows" into 0, so Read always finds one row.
                Query = "SELECT ifnull(sum(`Balance`),0) as `Balance` FROM `" & mdiform.ClientID & "`.`BillReceipt` WHERE cID=@CID and `Balance` > 0;"
                Dim cmd1 As New MySqlCommand(Query, cn)
                cmd1.Parameters.AddWithValue("@CID", CustID)
                read = cmd1.ExecuteReader
                If read.Read Then
                    LblOldBalance.Text = read("Balance")
                    ' Both balance labels appear only when the sum is above zero. A sum of 0 keeps
                    ' them hidden.
                    LblOldBalance.Visible = Val(read("Balance")) > 0
                    lblOBalance.Visible = LblOldBalance.Visible
                End If
            End If
            cn.Close()
        Catch myerror As MySqlException
            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)
        Finally
            cn.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' The bill's own lines: only they carry a rate, the tests of a group are stored at none. The
    ''' MRate of each line comes from TestsNGroups.
    ''' </summary>
    Private Sub LoadBillTests(ByVal Bill As String)
        ' The grid is emptied and the textbox returned to its start position before the bill's
        ' lines are read.
        DGW1.Rows.Clear()
        TxtTests.Left = 72
        TxtTests.Top = 276
        ' A group line is stored in Tests as "G" plus its ID, so the join rebuilds that form for
        ' group rows. Group 12 matches TestID "G12". When no TestsNGroups row matches, MRate falls
        ' back to the line's own rate.
        Query = "SELECT t.`TestID`, t.`TestName`, t.`Rate`, ifnull(g.`MRate`, t.`Rate`) as `MRate` FROM `" & mdiform.ClientID & "`.`Tests` t LEFT JOIN `" & mdiform.ClientID & "`.`TestsNGroups` g"
        ' SaveBillTest stores group members at rate 0, so this filter leaves them out. Any other
        ' line saved at 0 is left out as well.
        Query &= " ON t.`TestID` = if(g.`Type` = 'Group', concat('G', g.`ID`), g.`ID`) WHERE t.`BillNo` = @BillNo and t.`Rate` <> 0 order by t.`Order`;"
        Try
            cn.Open()
            Dim command As New MySqlCommand(Query, cn)
            command.Parameters.AddWithValue("@BillNo", Bill)
            read = command.ExecuteReader
            While read.Read
                ' The second cell is a 1-based serial number taken from the row count at the
                ' moment each line is added.
                DGW1.Rows.Add(Trim(read("TestID")), DGW1.Rows.Count + 1, Trim(read("TestName")), Trim(read("Rate")), Trim(read("MRate")))
            End While
            cn.Close()
        Catch myerror As MySqlException
            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)
        Finally
            cn.Dispose()
        End Try
        ' After loading, the entry textbox moves under the last line, as it does after each added
        ' test.
        If DGW1.Rows.Count > 0 Then ReposTestText(DGW1.Rows(DGW1.Rows.Count - 1).Index)
    End Sub

    Private Function LoadBillDetails(ByVal Bill As String) As Boolean
        Dim loaddetail As Boolean = False
        Query = "SELECT * FROM `" & mdiform.ClientID & "`.`Bill` WHERE (BillNo = @BillNo )"
        Try
            cn.Open()
            Dim command As New MySqlCommand(Query, cn)
            command.Parameters.AddWithValue("@BillNo", Bill)
            read = command.ExecuteReader
            While read.Read
                ' This dd-MMM-yyyy hh:mm tt text is what the add-test handlers parse with
                ' DateTime.Parse for the old-bill age check.
                LblDate.Text = Format(read("Date"), "dd-MMM-yyyy hh:mm tt")
                TxtDiscount.Text = FormatNumber(CDbl(read("Discount")), 2)
                cbodr.Text = Trim(read("Doctor"))
                ' The bill status is taken again here and overwrites the value loadCustomerData
                ' set from the same row.
                mdiform.BillStatus = Trim(read("Status"))
                txtNotes.Text = Trim(read("Notes"))
                ' The function returns True only when the Bill row is found. TxtBill_TextChanged
                ' keys newBill and ActBillNumber on that result.
                loaddetail = True
            End While
            cn.Close()
        Catch myerror As MySqlException
            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)
        Finally
            cn.Dispose()
        End Try
        Return loaddetail
    End Function

    ''' <summary>
    ''' One DgPAY row per receipt: its day (dd-MM-yyyy, as SaveBillPayments reads it), cash and
    ''' bank/UPI.
    ''' </summary>
    Private Sub LoadPaymentDetails(ByVal Bill As String)
        ' %d-%m-%Y gives dd-MM-yyyy, the same text DgPAY_CellEnter writes for today. That is what
        ' lets the duplicate-date check there compare loaded rows with today.
        Query = "SELECT date_format(`Date`, '%d-%m-%Y') as `PayDate`, `Recieved`, `Card` FROM `" & mdiform.ClientID & "`.`BillReceipt` WHERE (BillNo = @BillNo ) order by `Date`;"
        Try
            cn.Open()
            Dim command As New MySqlCommand(Query, cn)
            command.Parameters.AddWithValue("@BillNo", Bill)
            read = command.ExecuteReader
            While read.Read
                ' FormatNumber adds grouping commas, for example 1500 becomes 1,500.00.
                ' updateBalance strips those commas before it adds up the amounts.
                DgPAY.Rows.Add(read("PayDate"), FormatNumber(read("Recieved"), 2), FormatNumber(read("Card"), 2))
            End While
            cn.Close()
        Catch myerror As MySqlException
            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)
        Finally
            cn.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Writes the status worked out in SaveBillPayments. The affected-row count is not read, so a
    ''' bill number with no Bill row changes nothing and shows no message.
    ''' </summary>
    Private Sub UpdateBillStatus(ByVal BillNumber As String, ByVal Status As String)
        Query = "UPDATE `" & mdiform.ClientID & "`.`Bill` SET `Status` = @Status WHERE `BillNo` = @BillNo;"
        Try
            cn.Open()
            Dim cm As New MySqlCommand(Query, cn)
            cm.Parameters.AddWithValue("@Status", Status)
            cm.Parameters.AddWithValue("@BillNo", BillNumber)
            cm.ExecuteNonQuery()
            cn.Close()
        Catch myerror As MySqlException
            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)
        Finally
            cn.Dispose()
        End Try
    End Sub

    Private Sub AddTests(ByVal ID As String, ByVal Type As String)
        ' Both ID and Type must match. Type is how the search list marks a row as a group or a
        ' test, and it decides the "G" prefix below.
        Query = "SELECT ID, Name, Rate,MRate,Type  FROM `" & mdiform.ClientID & "`.`TestsNGroups` WHERE `ID` = @ID and `Type`=@Type;"
        Try
            cn.Open()
            Dim cmd As New MySqlCommand(Query, cn)
            cmd.Parameters.AddWithValue("@ID", ID)
            cmd.Parameters.AddWithValue("@Type", Type)
            read = cmd.ExecuteReader
            If read.HasRows Then
                read.Read()
                If Trim(read("Type")) = "Group" Then
                    ' Group lines get the same "G" plus ID form that SaveBillTest and the join in
                    ' LoadBillTests expect.
                    DGW1.Rows.Add("G" & Trim(read("ID")), DGW1.Rows.Count + 1, Trim(read("Name")), Trim(read("Rate")), Trim(read("MRate")))
                Else
                    DGW1.Rows.Add(Trim(read("ID")), DGW1.Rows.Count + 1, Trim(read("Name")), Trim(read("Rate")), Trim(read("MRate")))
                End If
                ' The grid's current cell moves to the rate column of the new line.
                DGW1.CurrentCell = DGW1.Rows(DGW1.Rows.Count - 1).Cells(3)
            End If
            cn.Close()
        Catch ex As MySqlException
            MessageBox.Show("Cannot connect to database: " & ex.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Warning)
        Finally
            cn.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Sums the rate (column 3) and MRate (column 4) of every bill line, then calls updateBalance,
    ''' so the total, grand total and balance always change together.
    ''' </summary>
    Private Sub updateTotal()
        Dim total As Decimal
        Dim MRateSum As Decimal
        For i As Integer = 0 To DGW1.Rows.Count - 1
            ' The cell values are converted to Decimal implicitly. Rates loaded from the database
            ' are plain numbers without grouping commas.
            total += DGW1.Rows(i).Cells(3).Value
            MRateSum += DGW1.Rows(i).Cells(4).Value
        Next
        TxtTotal.Text = FormatNumber(total, 2)
        tMRate.Text = FormatNumber(MRateSum, 2)
        updateBalance()
    End Sub

    ''' <summary>
    ''' The amount paid is every DgPAY row's cash and bank/UPI; it shows as the advance. For
    ''' example 1,000.00 total, 100 discount and 500 + 200 paid give 900.00 and 200.00.
    ''' </summary>
    Private Sub updateBalance()
        Dim Paid As Decimal
        For i As Integer = 0 To DgPAY.Rows.Count - 1
            ' Commas are removed because Val stops at the first comma, which would read "1,500.00"
            ' as 1. Empty cells convert to an empty string, which Val reads as 0.
            Paid += Val(Replace(CStr(DgPAY.Rows(i).Cells(1).Value), ",", "")) + Val(Replace(CStr(DgPAY.Rows(i).Cells(2).Value), ",", ""))
        Next
        txtAdv.Text = FormatNumber(Paid, 2)
        ' The discount also has its commas stripped, so "1,000.00" counts as 1000. A blank
        ' discount counts as 0.
        Gtotal.Text = FormatNumber(Convert.ToDecimal(TxtTotal.Text) - Val(TxtDiscount.Text.Replace(",", "")), 2)
        TxtBalance.Text = FormatNumber(Convert.ToDecimal(Gtotal.Text) - Paid, 2)
    End Sub

    ''' <summary>
    ''' Returns True when any bill line's name (column 2) equals the trimmed name given. The
    ''' comparison is exact text, and the loop checks every row rather than stopping at the first
    ''' match.
    ''' </summary>
    Public Function FindDuplicateTests(ByVal TestName As String) As Boolean
        Dim res As Boolean = False
        For i = 0 To DGW1.Rows.Count - 1
            If Trim(TestName) = DGW1.Rows(i).Cells(2).Value Then res = True
        Next
        Return res
    End Function

    Private Sub SearchTestsNGroups(ByVal Name As String)
        ' The typed text is matched anywhere in either the code or the name, because it is wrapped
        ' in % on both sides below.
        Query = "SELECT * FROM `" & mdiform.ClientID & "`.`TestsNGroups` WHERE (`Code` like @Search or `Name` like @Search) "
        Try
            cn.Open()
            Dim cmd As MySqlCommand = New MySqlCommand(Query, cn)
            cmd.Parameters.AddWithValue("@Search", "%" & Name & "%")
            read = cmd.ExecuteReader()
            If read.HasRows Then
                ' With more than six bill lines, the textbox sits low on the grid, so the list
                ' opens above it. Otherwise it opens below.
                If DGW1.Rows.Count > 6 Then
                    DgwTests.Top = TxtTests.Top - DgwTests.Height
                    DgwTests.Left = TxtTests.Left
                Else
                    DgwTests.Top = TxtTests.Bottom
                    DgwTests.Left = TxtTests.Left
                End If
                DgwTests.Rows.Clear()
                Do While read.Read
                    ' The columns fill cells 0 to 3 as ID, name, rate and type. The add handlers
                    ' read cell 0 as the ID, cell 1 for the duplicate check and cell 3 as the
                    ' Type.
                    raw = New String() {read.Item("ID"), read.Item("NAME"), read.Item("Rate"), read.Item("Type")}
                    DgwTests.Rows.Add(raw)
                Loop
                ' Fewer than six results get one extra row of height. Three results give (3 + 1) *
                ' 23 = 92. Six or more are capped at 138 and scroll.
                If DgwTests.Rows.Count * 23 < 138 Then
                    DgwTests.Height = (DgwTests.Rows.Count + 1) * 23
                Else
                    DgwTests.Height = 138
                End If
                DgwTests.Visible = True
                ' With nothing selected, SelectedCells.Count is 0, so Enter in TxtTests takes the
                ' single-result branch unless the user has moved into the list.
                DgwTests.ClearSelection()
            Else
                DgwTests.Visible = False
            End If
            cn.Close()
        Catch myerror As MySqlException
            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)
        Finally
            cn.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Saves the bill on screen, then its payments: "NewBill" under the next bill number (its
    ''' number in NewBillNo), an existing bill's doctor, amounts and notes. Lines not yet in Tests
    ''' (all of a new bill's, the added ones of an old bill) get their Tests rows after the saved
    ''' ones, so results already entered stay.
    ''' </summary>
    Private Sub SaveBILL(ByVal BillNo As String)
        ' A blank or non-numeric discount is saved as the value the balance was worked out with.
        If Not IsNumeric(TxtDiscount.Text) Then TxtDiscount.Text = FormatNumber(Val(TxtDiscount.Text.Replace(",", "")), 2)
        ' The totals are recomputed here, so the amounts saved match the lines and discount now on
        ' screen.
        updateTotal()
        Try
            cn.Open()
            Dim cm As MySqlCommand
            If BillNo = "NewBill" Then
                ' The next bill number is the highest existing BillNo plus one. For an empty table
                ' it is 100001.
                cm = New MySqlCommand("SELECT ifnull(max(`BillNo`)+1,100001) FROM `" & mdiform.ClientID & "`.`Bill`", cn)
                NewBillNo = cm.ExecuteScalar().ToString
                BillNo = NewBillNo
                Query = "INSERT INTO `" & mdiform.ClientID & "`.`Bill`(`BillNo`,`cID`,`Date`,`RepDate`,`Doctor`,`Tech`,`Amount`,`Discount`,`Status`,`Notes`)"
                ' RepDate is given the same timestamp as Date when the bill is created.
                Query &= "VALUES(@BillNo,@cID,@Date,@Date,@Doctor,@Tech,@Amount,@Discount,@Status,@Notes);"
            Else
                ' Updating an existing bill changes only the doctor, amounts and notes. Status,
                ' Tech, cID and Date keep their saved values.
                Query = "UPDATE `" & mdiform.ClientID & "`.`Bill` SET `Doctor`=@Doctor, `Amount`=@Amount, `Discount`=@Discount, `Notes`=@Notes WHERE `BillNo`=@BillNo;"
            End If
            cm = New MySqlCommand(Query, cn)
            cm.Parameters.AddWithValue("@BillNo", BillNo)
            cm.Parameters.AddWithValue("@cID", LblCid.Text)
            ' The timestamp uses a 24-hour clock (HH), unlike the 12-hour form LoadBillDetails
            ' shows.
            cm.Parameters.AddWithValue("@Date", Format(Now, "yyyy/MM/dd HH:mm:ss"))
            cm.Parameters.AddWithValue("@Doctor", cbodr.Text)
            cm.Parameters.AddWithValue("@Tech", If(mdiform.TechID, ""))
            cm.Parameters.AddWithValue("@Amount", Str(Convert.ToDecimal(TxtTotal.Text)))
            cm.Parameters.AddWithValue("@Discount", Str(Convert.ToDecimal(TxtDiscount.Text)))
            ' A null shared status is saved as "0".
            cm.Parameters.AddWithValue("@Status", If(mdiform.BillStatus, "0"))
            cm.Parameters.AddWithValue("@Notes", txtNotes.Text)
            cm.ExecuteNonQuery()

            Dim Saved As New List(Of String)
            TOrder = 0
            ' The test IDs already saved let the loop below skip lines that already have Tests
            ' rows. The highest saved Order becomes the starting point of TOrder.
            cm = New MySqlCommand("SELECT `TestID`, `Order` FROM `" & mdiform.ClientID & "`.`Tests` WHERE `BillNo` = @BillNo;", cn)
            cm.Parameters.AddWithValue("@BillNo", BillNo)
            read = cm.ExecuteReader
            While read.Read
                Saved.Add(read("TestID"))
                ' With saved orders 1 to 5, TOrder ends at 5, so the next line added is numbered
                ' 6.
                If read("Order") > TOrder Then TOrder = read("Order")
            End While
            ' cn must be closed here, because SaveBillPayments and CheckPayments open cn
            ' themselves later in this Try.
            cn.Close()

            ' ActBillNumber has to be set before SaveBillPayments runs, because CheckPayments
            ' looks receipts up by this field. For a new bill it would otherwise still be empty.
            ActBillNumber = BillNo
            For i = 0 To DGW1.Rows.Count - 1
                ' The grid ID is compared as text with the saved TestIDs, so a group line "G12" is
                ' skipped only if "G12" is already saved.
                If Not Saved.Contains(DGW1.Rows(i).Cells(0).Value) Then SaveBillTest(BillNo, DGW1.Rows(i).Cells(0).Value, DGW1.Rows(i).Cells(3).Value, 1)
            Next
            TestChanged = False
            SaveBillPayments(BillNo)
        Catch myerror As MySqlException
            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)
        Finally
            cn.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Writes the Tests row of one bill line, in bill order (TOrder), and adds it to TestsToRequest.
    ''' A group ("G" and its ID) is followed by its tests at no rate; nested groups open three levels
    ''' deep, as btnTR_Click lists them.
    ''' </summary>
    Private Sub SaveBillTest(ByVal BillNumber As String, ByVal Code As String, ByVal Rate As String, ByVal Level As Integer)
        ' This uses its own connection cn1 and reader read1. The recursive calls run only after
        ' this call has closed and disposed cn1, so each level opens it afresh.
        Dim Members As String = ""
        Dim TestName As String = ""
        Dim ID As String = Code
        ' A leading "G" marks a group. Its number without the prefix is looked up in testgroup,
        ' while a test is looked up in testdetails.
        If Mid(Code, 1, 1) = "G" Then
            ID = Mid(Code, 2)
            ' A group has no unit, range or method, so empty text stands in for them, and its
            ' Tests column carries the member list. A test returns an empty member list.
            Query1 = "SELECT `GroupName` as `Name`, `Section`, '' as `Unit`, '' as `Range`, '' as `Methord`, `Tests` FROM `" & mdiform.ClientID & "`.`testgroup` WHERE `ID` = @ID;"
        Else
            Query1 = "SELECT `Name`, `Section`, `Unit`, `Range`, `Methord`, '' as `Tests` FROM `" & mdiform.ClientID & "`.`testdetails` WHERE `TestID` = @ID;"
        End If
        Try
            cn1.Open()
            Dim cm As New MySqlCommand(Query1, cn1)
            cm.Parameters.AddWithValue("@ID", ID)
            read1 = cm.ExecuteReader
            If read1.Read Then
                TestName = read1("Name")
                Members = read1("Tests")
                ' TOrder is shared by the whole recursion. A group saved at 6 with two members
                ' gives orders 6, 7 and 8, so members follow their group.
                TOrder = TOrder + 1
                cm = New MySqlCommand("INSERT INTO `" & mdiform.ClientID & "`.`Tests`(`BillNo`,`TestID`,`TestName`,`Rate`,`Section`,`Order`,`Unit`,`Range`,`Methord`)VALUES(@BillNo,@TestID,@TestName,@Rate,@Section,@Order,@Unit,@Range,@Methord);", cn1)
                cm.Parameters.AddWithValue("@BillNo", BillNumber)
                cm.Parameters.AddWithValue("@TestID", Code)
                cm.Parameters.AddWithValue("@TestName", TestName)
                ' Members arrive with Rate "0", so only the top-level line carries money and
                ' LoadBillTests later hides the members.
                cm.Parameters.AddWithValue("@Rate", Str(Convert.ToDecimal(Rate)))
                cm.Parameters.AddWithValue("@Section", read1("Section"))
                cm.Parameters.AddWithValue("@Order", TOrder)
                cm.Parameters.AddWithValue("@Unit", read1("Unit"))
                cm.Parameters.AddWithValue("@Range", read1("Range"))
                cm.Parameters.AddWithValue("@Methord", read1("Methord"))
                ' Every parameter has already taken its value from read1. The reader must be
                ' closed before cn1 can run the insert.
                read1.Close()
                cm.ExecuteNonQuery()
            End If
            cn1.Close()
        Catch myerror As MySqlException
            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)
        Finally
            cn1.Dispose()
        End Try
        ' When the test or group is not found, no row is written, nothing is added to
        ' TestsToRequest and its members are not opened.
        If TestName = "" Then Exit Sub
        If TestsToRequest <> "" Then TestsToRequest = TestsToRequest + "|"
        ' Entries are joined with "|" and tagged ^G for a group or ^T for a test. Group "A"
        ' holding tests "B" and "C" gives "A^G|B^T|C^T".
        If ID <> Code Then TestsToRequest = TestsToRequest + TestName + "^G" Else TestsToRequest = TestsToRequest + TestName + "^T"
        ' A top-level line is level 1, so members are opened at levels 1 to 3. Members found at
        ' level 4 are saved but not opened further.
        If Level < 4 Then
            ' A plain test has an empty member list, which splits into one blank entry and is
            ' skipped by the Trim check.
            For Each Member As String In Members.Split(",")
                If Trim(Member) <> "" Then SaveBillTest(BillNumber, Trim(Member), "0", Level + 1)
            Next
        End If
    End Sub

    ''' <summary>
    ''' The group's members as its comma list, "G" and an ID for a nested group.
    ''' </summary>
    Public Function GetTestsFromGroup(ByVal GroupID As String) As String
        ' Takes the group number without its "G". The list comes back trimmed and unsplit, and is
        ' empty when no group matches or the query fails.
        Dim Tests As String = ""
        Query = "SELECT `Tests` FROM `" & mdiform.ClientID & "`.`testgroup` WHERE `ID` = @ID;"
        Try
            cn.Open()
            Dim cmd As New MySqlCommand(Query, cn)
            cmd.Parameters.AddWithValue("@ID", GroupID)
            read = cmd.ExecuteReader
            If read.Read Then Tests = Trim(read("Tests"))
            cn.Close()
        Catch myerror As MySqlException
            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)
        Finally
            cn.Dispose()
        End Try
        Return Tests
    End Function

    ''' <summary>
    ''' The name of a test (its TestID) or of a group ("G" and its ID).
    ''' </summary>
    Public Function GetTestName(ByVal Testcode As String) As String
        ' The prefix chooses the table, and it is stripped before the lookup. An unknown code
        ' returns an empty name.
        Dim Name As String = ""
        If Mid(Testcode, 1, 1) = "G" Then
            Query = "SELECT `GroupName` as `Name` FROM `" & mdiform.ClientID & "`.`testgroup` WHERE `ID` = @ID;"
            Testcode = Mid(Testcode, 2)
        Else
            Query = "SELECT `Name` FROM `" & mdiform.ClientID & "`.`testdetails` WHERE `TestID` = @ID;"
        End If
        Try
            cn.Open()
            Dim cmd As New MySqlCommand(Query, cn)
            cmd.Parameters.AddWithValue("@ID", Testcode)
            read = cmd.ExecuteReader
            If read.Read Then Name = Trim(read("Name"))
            cn.Close()
        Catch myerror As MySqlException
            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)
        Finally
            cn.Dispose()
        End Try
        Return Name
    End Function

    ''' <summary>
    ''' Loads the header and footer images into the Header and Footer streams. On a database error,
    ''' choosing Retry runs the whole load again.
    ''' </summary>
    Private Sub SetHeaderNFooter()
        Query1 = "SELECT `Header`, `Footer` FROM `" & mdiform.ClientID & "`.`Client` WHERE `ID` ='A01';"
        Dim retry As Boolean = False
        Try
            cn1.Open()
            Dim Cmd1 As New MySqlCommand(Query1, cn1)
            read1 = Cmd1.ExecuteReader
            If read1.HasRows Then
                Do While read1.Read
                    ' A NULL column leaves the stream from an earlier load in place. Only a
                    ' missing row clears both streams.
                    If Not IsDBNull(read1("Header")) Then Header = New IO.MemoryStream(CType(read1("Header"), Byte()))
                    If Not IsDBNull(read1("Footer")) Then Footer = New IO.MemoryStream(CType(read1("Footer"), Byte()))
                Loop
            Else
                Header = Nothing
                Footer = Nothing
            End If
            cn1.Close()
        Catch myerror As MySqlException
            If MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation) = DialogResult.Retry Then retry = True
        Finally
            cn1.Dispose()
        End Try
        ' The retry call runs after Finally has disposed cn1, so the new attempt opens the
        ' connection fresh. It repeats until a load succeeds or Cancel is chosen.
        If retry Then SetHeaderNFooter()
    End Sub
End Class
