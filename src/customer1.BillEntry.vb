' Holds the bill-entry side of the customer form. Picking a test or group from the DgwTests search
' popup adds a row to DGW1 through AddTests. updateTotal then sums the rates and applies any
' automatic discount, and updateBalance works out the grand total and the balance. Saving first
' checks the doctor, the discount reason, the patient and the rows. SaveBILL and the recursive
' SaveBillTest then write the Bill, BillReceipt and Tests rows under one new number, and the form
' prints and resets. The methods share the form's connections (cn, cn1), readers, Query strings,
' TOrder, TestsToRequest and DiscountReason, so the save steps must run in the order shown.
Imports MySql.Data.MySqlClient

Partial Public Class customer1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Looks up one TestsNGroups row by both ID and Type and appends it to DGW1. The columns are: 0
    ''' code, 1 serial number, 2 name, 3 rate and 4 MRate. If nothing matches, no row is added.
    ''' </summary>
    Private Sub AddTests(ByVal ID As String, ByVal Type As String)
        Query = "SELECT ID, Name, Rate,MRate,Type  FROM `" & mdiform.ClientID & "`.`TestsNGroups` WHERE `ID` = @ID and `Type`=@Type;"
        Try
            cn.Open()
            Dim cmd As New MySqlCommand(Query, cn)
            cmd.Parameters.AddWithValue("@ID", ID)
            cmd.Parameters.AddWithValue("@Type", Type)
            read = cmd.ExecuteReader
            If read.HasRows Then
                read.Read()

                ' Group codes get a "G" prefix so that SaveBillTest can later tell a group (for
                ' example "G12") from a plain test with the same ID ("12").
                If Trim(read("Type")) = "Group" Then
                    DGW1.Rows.Add("G" & Trim(read("ID")), DGW1.Rows.Count + 1, Trim(read("Name")), Trim(read("Rate")), Trim(read("MRate")))
                Else
                    DGW1.Rows.Add(Trim(read("ID")), DGW1.Rows.Count + 1, Trim(read("Name")), Trim(read("Rate")), Trim(read("MRate")))
                End If
                ' Puts the cursor on the new row's rate column so the rate can be edited at once.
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
    ''' Sums the rate column (3) and the MRate column (4) over every DGW1 row and shows both to two
    ''' decimals. It may then refill TxtDiscount and always ends by recomputing the balance.
    ''' </summary>
    Private Sub updateTotal()
        Dim sum As Decimal

        Dim MRateSum As Decimal
        For i = 0 To DGW1.Rows.Count - 1
            sum += DGW1.Rows(i).Cells(3).Value
            MRateSum += DGW1.Rows(i).Cells(4).Value
        Next
        TxtTotal.Text = FormatNumber(CDbl(Trim(Str(sum))), 2)
        tMRate.Text = FormatNumber(CDbl(Trim(Str(MRateSum))), 2)
        ' The automatic discount applies when showIpOp is "yes" or BillDiscount is "auto", and
        ' only if RSBYDiscount is above zero. Otherwise TxtDiscount keeps whatever it held.
        If mdiform.showIpOp = "yes" Then
            If Val(mdiform.RSBYDiscount) > 0 Then
                If mdiform.DiscountRoundOff = "lower" Then
                    ' Commas are stripped because Val stops at the first comma ("1,234.00" would
                    ' give 1). With a total of 1,234.00 and RSBYDiscount 15, the raw discount is
                    ' 185.1. "lower" gives Floor(18.51)*10 = 180, "upper" gives 190, and any other
                    ' setting keeps 185.1.
                    TxtDiscount.Text = Math.Floor(Val(TxtTotal.Text.Replace(",", "")) * Val(mdiform.RSBYDiscount) / 100 / 10) * 10
                ElseIf mdiform.DiscountRoundOff = "upper" Then
                    TxtDiscount.Text = Math.Ceiling(Val(TxtTotal.Text.Replace(",", "")) * Val(mdiform.RSBYDiscount) / 100 / 10) * 10
                Else
                    TxtDiscount.Text = Val(TxtTotal.Text.Replace(",", "")) * Val(mdiform.RSBYDiscount) / 100
                End If
            End If
        ElseIf mdiform.BillDiscount = "auto" Then
            If Val(mdiform.RSBYDiscount) > 0 Then
                If mdiform.DiscountRoundOff = "lower" Then
                    TxtDiscount.Text = Math.Floor(Val(TxtTotal.Text.Replace(",", "")) * Val(mdiform.RSBYDiscount) / 100 / 10) * 10
                ElseIf mdiform.DiscountRoundOff = "upper" Then
                    TxtDiscount.Text = Math.Ceiling(Val(TxtTotal.Text.Replace(",", "")) * Val(mdiform.RSBYDiscount) / 100 / 10) * 10
                Else
                    ' Unlike the showIpOp branch above, the unrounded discount here is shown
                    ' formatted to two decimals.
                    TxtDiscount.Text = FormatNumber(Val(TxtTotal.Text.Replace(",", "")) * Val(mdiform.RSBYDiscount) / 100, 2)
                End If
            End If
        End If


        updateBalance()
    End Sub
    ''' <summary>
    ''' Grand total is total minus discount, and balance is grand total minus cash (txtAdv) and
    ''' card. For example, a total of 1,000.00, a discount of 100.00, cash of 500.00 and card of
    ''' 200.00 give 900.00 and 200.00.
    ''' </summary>
    Private Sub updateBalance()
        Dim discount As Decimal
        Dim adv As Decimal

        ' Val is only used to test for a positive value; the amount itself is read with
        ' Convert.ToDecimal, which accepts the grouping commas FormatNumber adds.
        If Val(TxtDiscount.Text) > 0 Then
            discount = Convert.ToDecimal(TxtDiscount.Text)
        End If

        ' A zero or empty total shows both results as 0.00 without reading the payment boxes.
        If Val(TxtTotal.Text) > 0 Then
            adv = Convert.ToDecimal(txtAdv.Text) + Convert.ToDecimal(txtCard.Text)
            GTotal.Text = FormatNumber(CDbl(Trim(Str(Convert.ToDecimal(TxtTotal.Text) - discount))), 2)
            TxtBalance.Text = FormatNumber(CDbl(Trim(Str(Convert.ToDecimal(TxtTotal.Text) - discount - adv))), 2)
        Else
            GTotal.Text = "0.00"
            TxtBalance.Text = "0.00"
        End If
    End Sub
    ''' <summary>
    ''' On Enter with the popup hidden and tests on the bill, focus moves on to save, advance or
    ''' name. On Enter with exactly one match in the popup, that match is added. Down goes into the
    ''' popup, Up goes back to the doctor box, and Escape hides the popup.
    ''' </summary>
    Private Sub TxtTests_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtTests.KeyDown
        If e.KeyCode = Keys.Enter Then
            If DgwTests.Visible = False And DGW1.RowCount > 0 Then
                ' Without a customer name, focus goes to the name box rather than on to payment.
                If CusName.Text <> "" Then
                    If mdiform.AutoRecieve.ToLower = "yes" Then
                        btnSaveBill.Focus()
                    Else
                        txtAdv.Focus()
                    End If
                Else
                    CusName.Focus()
                End If
            ElseIf DgwTests.Visible = True And DgwTests.RowCount = 1 Then
                ' A test whose name is already on the bill is refused with a message; the text is
                ' cleared and the box moved back either way.
                If FindDuplicateTests(DgwTests.CurrentRow.Cells(1).Value) = False Then
                    AddTests(DgwTests.Rows(0).Cells(0).Value, DgwTests.Rows(0).Cells(3).Value)

                    updateTotal()
                    If mdiform.AutoRecieve.ToLower = "yes" Then
                        ' When AutoRecieve is "yes", cash is set to total minus discount, so with
                        ' no card payment the balance comes to zero.
                        txtAdv.Text = FormatNumber(TxtTotal.Text - TxtDiscount.Text, 2)
                        updateBalance()
                    End If
                    TxtTests.Text = ""
                    DgwTests.Visible = False
                    ' TestChanged records that the bill's test list was changed.
                    TestChanged = True
                    ReposTestText(DGW1.Rows(DGW1.Rows.Count - 1).Index)
                Else
                    MsgBox("The Test already added before")
                    TxtTests.Text = ""
                    DgwTests.Visible = False
                    ReposTestText(DGW1.Rows(DGW1.Rows.Count - 1).Index)
                End If
            End If
        ElseIf e.KeyCode = Keys.Down Then
            If DgwTests.Visible Then
                DgwTests.Select()
                DgwTests.Rows(0).Selected = True
            End If
        ElseIf e.KeyCode = Keys.Up Then
            cbodr.Focus()
        ElseIf e.KeyCode = Keys.Escape Then
            DgwTests.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Re-runs the search after each key release while the box has text, and hides the popup when
    ''' it is empty.
    ''' </summary>
    Private Sub TxtTests_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtTests.KeyUp
        If e.KeyCode = Keys.Down Then
            ' A Down release is skipped once when CameFromUP is set, and the flag is cleared so
            ' the next Down searches again.
            If CameFromUP = False Then
                SearchTestsNGroups(TxtTests.Text.Replace("'", "\'"))
            Else
                CameFromUP = False
            End If

        Else
            If Len(TxtTests.Text) > 0 Then
                SearchTestsNGroups(TxtTests.Text.Replace("'", "\'"))
            Else
                DgwTests.Visible = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Adds the double-clicked popup row with the same steps as the Enter key path.
    ''' </summary>
    Private Sub DgwTests_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DgwTests.CellDoubleClick
        If FindDuplicateTests(DgwTests.CurrentRow.Cells(1).Value) = False Then
            AddTests(DgwTests.CurrentRow.Cells(0).Value, DgwTests.CurrentRow.Cells(3).Value)

            updateTotal()
            If mdiform.AutoRecieve.ToLower = "yes" Then
                txtAdv.Text = FormatNumber(TxtTotal.Text - TxtDiscount.Text, 2)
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
        ' The box is moved under the last bill row whether the test was added or refused.
        ReposTestText(DGW1.Rows(DGW1.Rows.Count - 1).Index)
    End Sub
    ''' <summary>
    ''' Moves TxtTests over column 1 of the given DGW1 row, just below it, so the next test is typed
    ''' in line with the grid. It then scrolls the grid to its last row and focuses the box.
    ''' </summary>
    Private Sub ReposTestText(ByVal iRowIndex As Integer)

        Dim W As Integer = 0
        Dim H As Integer = 0
        Dim TX As Integer = 0
        Dim TY As Integer = 0
        Dim iRect As Rectangle


        iRect = DGW1.GetCellDisplayRectangle(1, iRowIndex, False)
        ' For example, a cell at Y 100 in a grid whose Top is 200 puts the box at 321, 21 pixels
        ' below the row's top.
        TY = iRect.Y + DGW1.Top + 21
        ' Rows drawn lower than 260 pixels inside the grid pin the box at 489.
        If iRect.Y > 260 Then TY = 489
        TX = iRect.X + DGW1.Left
        W = TxtTests.Width
        H = TxtTests.Height


        ' Scrolling to the last row keeps the newest line visible beside the box.
        DGW1.FirstDisplayedScrollingRowIndex = DGW1.RowCount - 1

        With TxtTests
            .SetBounds(TX, TY, W, H)
            .Focus()
        End With

    End Sub
    ''' <summary>
    ''' Returns True when the trimmed name equals the name column (2) of any DGW1 row. The
    ''' comparison is exact text, so case and inner spaces count, and an empty grid always gives
    ''' False.
    ''' </summary>
    Public Function FindDuplicateTests(ByVal TestName As String) As Boolean
        Dim res As Boolean = False
        For i = 0 To DGW1.Rows.Count - 1
            If Trim(TestName) = DGW1.Rows(i).Cells(2).Value Then res = True
        Next
        Return res
    End Function
    ''' <summary>
    ''' Escape hides the popup and returns to the grid position, or just focuses the box when the
    ''' bill is empty. Enter adds the selected popup row, following the same steps as the
    ''' double-click handler.
    ''' </summary>
    Private Sub DgwTests_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DgwTests.KeyDown
        If e.KeyCode = Keys.Escape Then
            DgwTests.Visible = False
            TxtTests.Text = ""
            If DGW1.Rows.Count > 0 Then ReposTestText(DGW1.Rows(DGW1.Rows.Count - 1).Index) Else TxtTests.Focus()
        End If
        If e.KeyCode = Keys.Enter Then
            If FindDuplicateTests(DgwTests.CurrentRow.Cells(1).Value) = False Then
                AddTests(DgwTests.CurrentRow.Cells(0).Value, DgwTests.CurrentRow.Cells(3).Value)

                updateTotal()
                If mdiform.AutoRecieve.ToLower = "yes" Then
                    txtAdv.Text = FormatNumber(TxtTotal.Text - TxtDiscount.Text, 2)
                    updateBalance()
                End If
                TxtTests.Text = ""
                DgwTests.Visible = False
                TestChanged = True
                ReposTestText(DGW1.Rows(DGW1.Rows.Count - 1).Index)
            Else
                MsgBox("The Test already added before")
                TxtTests.Text = ""
                DgwTests.Visible = False
                ReposTestText(DGW1.Rows(DGW1.Rows.Count - 1).Index)
            End If
        End If
    End Sub

    Private Sub TxtDiscount_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtDiscount.Enter
        TxtDiscount.SelectAll()
    End Sub

    ''' <summary>
    ''' Enter moves on to the advance box; Up goes back to the test box.
    ''' </summary>
    Private Sub TxtDiscount_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtDiscount.KeyDown
        If e.KeyCode = Keys.Enter Then
            txtAdv.Focus()
        ElseIf e.KeyCode = Keys.Up Then
            TxtTests.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Typing a number and then P treats it as a percentage of the total. For example, 10 then P on
    ''' 1,234.00 gives 123.4, or 120 and 130 with "lower" and "upper" rounding.
    ''' </summary>
    Private Sub TxtDiscount_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtDiscount.KeyPress
        If e.KeyChar = "P" Or e.KeyChar = "p" Then
            If mdiform.DiscountRoundOff = "lower" Then
                TxtDiscount.Text = Math.Floor(Val(TxtTotal.Text.Replace(",", "")) * Val(TxtDiscount.Text) / 100 / 10) * 10
            ElseIf mdiform.DiscountRoundOff = "upper" Then
                TxtDiscount.Text = Math.Ceiling(Val(TxtTotal.Text.Replace(",", "")) * Val(TxtDiscount.Text) / 100 / 10) * 10
            Else
                TxtDiscount.Text = Val(TxtTotal.Text.Replace(",", "")) * Val(TxtDiscount.Text) / 100
            End If

            txtAdv.Focus()
        End If
        ' Only digits and control keys reach the box; P is used above and then dropped as well.
        If Not (Char.IsDigit(e.KeyChar)) And Not (Char.IsControl(e.KeyChar)) Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Leaving shows the discount to two decimals, and an empty box becomes 0.00.
    ''' </summary>
    Private Sub TxtDiscount_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtDiscount.Leave
        If IsNumeric(TxtDiscount.Text) Then
            TxtDiscount.Text = FormatNumber(CDbl(TxtDiscount.Text), 2)
        End If
        If TxtDiscount.Text = "" Then TxtDiscount.Text = "0.00"

    End Sub

    Private Sub TxtDiscount_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TxtDiscount.MouseClick
        TxtDiscount.SelectAll()
    End Sub

    ''' <summary>
    ''' Every change to the discount, including those made by updateTotal or the P key, recomputes
    ''' the balance.
    ''' </summary>
    Private Sub TxtDiscount_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtDiscount.TextChanged
        If mdiform.AutoRecieve.ToLower = "yes" Then
            If Val(TxtDiscount.Text) <> 0 Then
                ' With AutoRecieve on and a non-zero discount, cash becomes total minus discount
                ' minus card. For example, 1,000.00 - 100.00 - 200.00 gives 700.00.
                txtAdv.Text = FormatNumber(TxtTotal.Text - TxtDiscount.Text - txtCard.Text, 2)
            End If
        End If
        updateBalance()
    End Sub

    Private Sub TxtTotal_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtTotal.Leave
        If IsNumeric(TxtTotal.Text) Then
            TxtTotal.Text = FormatNumber(CDbl(TxtTotal.Text), 2)
        End If
    End Sub
    Private Sub TxtBalance_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtBalance.Leave
        If IsNumeric(TxtBalance.Text) Then
            TxtBalance.Text = FormatNumber(CDbl(TxtBalance.Text), 2)
        End If
    End Sub

    Private Sub DGW1_CellLeave(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DGW1.CellLeave
        If DGW1.CurrentCell.ColumnIndex = 3 And DGW1.CurrentCell.RowIndex < DGW1.RowCount Then
            ' Leaving the rate column shows the rate to two decimals, or 0.00 if it is not a
            ' number, before the totals are redone.
            If IsNumeric(DGW1.CurrentCell.Value) Then DGW1.CurrentCell.Value = FormatNumber(CDbl(DGW1.CurrentCell.Value), 2) Else DGW1.CurrentCell.Value = "0.00"
        End If
        updateTotal()
        updateBalance()
    End Sub

    ''' <summary>
    ''' Checks run in order: doctor, discount reason, customer save and at least one test. The bill
    ''' is then saved, followed by optional barcodes, printing and SMS, and finally every bill field
    ''' is reset for the next patient.
    ''' </summary>
    Private Sub btnSaveBill_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveBill.Click
        If Trim(cbodr.Text) = "" Then
            MsgBox("Please Select Referred Doctor Name")
            cbodr.BackColor = Color.Red
            cbodr.Focus()
            Exit Sub
        End If
        ' Any positive discount needs a reason; it is stored as the bill's notes.
        If Val(TxtDiscount.Text.Replace(",", "")) > 0 Then
            ' The reason is asked for only while none has been given; cancelling or leaving it
            ' blank stops the save.
            If DiscountReason = "" Then
                DiscountReason = InputBox("You Must Enter The Reason for Discount", "Enter Discount Reasons")
                If DiscountReason = "" Then Exit Sub
            End If
        Else
            DiscountReason = ""
        End If
        ' An unsaved (or edited) patient is saved first; if that is refused nothing else happens.
        If BtnSave.Text = "&Save Customer" Then
            BtnSave.PerformClick()
            If BtnSave.Text = "&Save Customer" Then Exit Sub
        End If
        ' The row check comes after the customer save, so a customer can be saved even when no
        ' tests are chosen.
        If DGW1.RowCount = 0 Then
            MsgBox("No Tests Selected")
            TxtTests.Focus()
            Exit Sub
        End If

        ' TOrder must start from zero so that each bill's Tests rows are numbered from 1.
        TOrder = 0
        SaveBILL("NewBill")

        ' Barcode stickers are offered only when LicExpired is "0", Features is "3" or "4" and
        ' BarcodePrinting is "yes".
        If (mdiform.LicExpired = "0" And mdiform.Features = "3") Or (mdiform.LicExpired = "0" And mdiform.Features = "4") Then
            If mdiform.BarcodePrinting = "yes" Then
                Dim a
                a = InputBox("How many Stickers needed to print?", "Print Sample Barcode", "0")
                ' Only counts below 6 other than "0" print; for example "3" prints three stickers,
                ' while "6" or "0" print nothing.
                If Not Trim(a) = "0" And Val(a) < 6 Then PrintBarcode(Val(a))
            End If
        End If
        If ChkPrint.Checked = True Then
            ' With chkBill unchecked the bill prints twice; checked, it prints once.
            If chkBill.Checked = False Then
                PrintBill()
                PrintBill()
            Else
                PrintBill()
            End If
            If Me.chkTestRequest.Checked = True Then
                PrintTestRequest()
            End If
        End If
        ' SMSType and SMSBillNo are set before the SMS window is shown, and only when a mobile
        ' number is entered.
        If mdiform.AutoSendSMS = "yes" Then
            If Not CusMob.Text = "" Then
                mdiform.SMSType = "THANKS"
                SMSStatus.SMSBillNo = ActBillNumber
                SMSStatus.Show()
            End If
        End If

        ' Resetting puts TxtTests back at 102,245 and every amount at 0.00, then loads the next
        ' customer number and refreshes the tree.
        DGW1.Rows.Clear()
        TxtTests.Left = 102
        TxtTests.Top = 245
        txtAdv.Text = "0.00"
        txtCard.Text = "0.00"
        TxtBill.Text = ""
        TxtTotal.Text = "0.00"
        tMRate.Text = "0.00"
        TxtDiscount.Text = "0.00"
        GTotal.Text = "0.00"
        TxtBalance.Text = "0.00"
        DiscountReason = ""
        clear()
        LoadNextCIDNumber()
        mdiform.PopulateTree()
    End Sub

    ''' <summary>
    ''' Saves the bill on screen under the next bill number: the Bill row (status 1 when nothing is
    ''' left to pay, else 0), the payment in BillReceipt and the Tests rows. The number goes to
    ''' NewBillNo, ActBillNumber and TxtBill, which the prints read. Only "NewBill" is saved here.
    ''' </summary>
    Private Sub SaveBILL(ByVal BillNo As String)
        Dim Status As String = "0"
        ' A balance of zero or less (for example 0.00, or -50.00 when overpaid) marks the bill as
        ' 1.
        If Val(TxtBalance.Text.Replace(",", "")) <= 0 Then Status = "1"
        Try
            cn.Open()
            ' The next number is the highest BillNo plus one; an empty table starts at 100001.
            Dim cm As New MySqlCommand("SELECT ifnull(max(`BillNo`)+1,100001) as `NextBill` FROM `" & mdiform.ClientID & "`.`Bill`", cn)
            NewBillNo = cm.ExecuteScalar().ToString
            Query = "INSERT INTO `" & mdiform.ClientID & "`.`Bill`(`BillNo`,`cID`,`Date`,`RepDate`,`Doctor`,`Tech`,`Amount`,`Discount`,`Status`,`Notes`)"
            Query &= "VALUES(@BillNo,@cID,@Date,@Date,@Doctor,@Tech,@Amount,@Discount,@Status,@Notes);"
            cm = New MySqlCommand(Query, cn)
            cm.Parameters.AddWithValue("@BillNo", NewBillNo)
            cm.Parameters.AddWithValue("@cID", CusID.Text)
            ' The same timestamp fills both Date and RepDate.
            cm.Parameters.AddWithValue("@Date", Format(Now, "yyyy/MM/dd HH:mm:ss"))
            cm.Parameters.AddWithValue("@Doctor", cbodr.Text)
            cm.Parameters.AddWithValue("@Tech", If(mdiform.TechID, ""))
            ' Str writes the amount with a period as the decimal mark, whatever the culture.
            cm.Parameters.AddWithValue("@Amount", Str(Convert.ToDecimal(TxtTotal.Text)))
            cm.Parameters.AddWithValue("@Discount", Str(Convert.ToDecimal(TxtDiscount.Text)))
            cm.Parameters.AddWithValue("@Status", Status)
            cm.Parameters.AddWithValue("@Notes", DiscountReason)
            cm.ExecuteNonQuery()

            Query = "INSERT INTO `" & mdiform.ClientID & "`.`BillReceipt`(`Date`,`Tech`,`cID`,`Amount`,`Discount`,`Recieved`,`Card`,`Balance`,`BillNo`)"
            Query &= "VALUES(@Date,@Tech,@cID,@Amount,@Discount,@Recieved,@Card,@Balance,@BillNo);"
            cm = New MySqlCommand(Query, cn)
            ' The receipt keeps the day only, without the time.
            cm.Parameters.AddWithValue("@Date", Format(Now, "yyyy-MM-dd"))
            cm.Parameters.AddWithValue("@Tech", If(mdiform.TechID, ""))
            cm.Parameters.AddWithValue("@cID", CusID.Text)
            cm.Parameters.AddWithValue("@Amount", Str(Convert.ToDecimal(TxtTotal.Text)))
            cm.Parameters.AddWithValue("@Discount", Str(Convert.ToDecimal(TxtDiscount.Text)))
            cm.Parameters.AddWithValue("@Recieved", Str(Convert.ToDecimal(txtAdv.Text)))
            cm.Parameters.AddWithValue("@Card", Str(Convert.ToDecimal(txtCard.Text)))
            cm.Parameters.AddWithValue("@Balance", Str(Convert.ToDecimal(TxtBalance.Text)))
            cm.Parameters.AddWithValue("@BillNo", NewBillNo)
            cm.ExecuteNonQuery()
            ' cn is closed before the test rows are written, because SaveBillTest uses its own
            ' connection, cn1.
            cn.Close()

            ActBillNumber = NewBillNo
            TxtBill.Text = NewBillNo
            ' TestsToRequest is rebuilt from empty for each bill.
            TestsToRequest = ""
            For i = 0 To DGW1.Rows.Count - 1
                ' Each bill line starts at level 1 with its edited rate from column 3.
                SaveBillTest(NewBillNo, DGW1.Rows(i).Cells(0).Value, DGW1.Rows(i).Cells(3).Value, 1)
            Next
        Catch myerror As MySqlException
            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)
        Finally
            cn.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Writes the Tests row of one bill line, in bill order (TOrder), and adds it to TestsToRequest
    ''' ("name^G" for a group, "name^T" for a test). A group ("G" and its ID) is followed by its
    ''' tests at no rate; nested groups open three levels deep, as the test request lists them.
    ''' </summary>
    Private Sub SaveBillTest(ByVal BillNumber As String, ByVal Code As String, ByVal Rate As String, ByVal Level As Integer)
        ' Members collects the comma list of a group's tests; it stays empty for a plain test.
        Dim Members As String = ""
        Dim TestName As String = ""
        Dim ID As String = Code
        ' A "G" prefix selects the testgroup table, looked up by the ID after the prefix. Other
        ' codes are looked up in testdetails by TestID. Both queries return the same column names
        ' so one insert serves both.
        If Mid(Code, 1, 1) = "G" Then
            ID = Mid(Code, 2)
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
                ' TOrder rises only when a row is found, so the Order numbers run 1, 2, 3 across
                ' groups and their members.
                TOrder = TOrder + 1
                cm = New MySqlCommand("INSERT INTO `" & mdiform.ClientID & "`.`Tests`(`BillNo`,`TestID`,`TestName`,`Rate`,`Section`,`Order`,`Unit`,`Range`,`Methord`)VALUES(@BillNo,@TestID,@TestName,@Rate,@Section,@Order,@Unit,@Range,@Methord);", cn1)
                cm.Parameters.AddWithValue("@BillNo", BillNumber)
                cm.Parameters.AddWithValue("@TestID", Code)
                cm.Parameters.AddWithValue("@TestName", TestName)
                cm.Parameters.AddWithValue("@Rate", Str(Convert.ToDecimal(Rate)))
                cm.Parameters.AddWithValue("@Section", read1("Section"))
                cm.Parameters.AddWithValue("@Order", TOrder)
                cm.Parameters.AddWithValue("@Unit", read1("Unit"))
                cm.Parameters.AddWithValue("@Range", read1("Range"))
                cm.Parameters.AddWithValue("@Methord", read1("Methord"))
                ' The reader is closed before the insert runs, since a MySQL connection cannot run
                ' another command while a reader is open on it.
                read1.Close()
                cm.ExecuteNonQuery()
            End If
            cn1.Close()
        Catch myerror As MySqlException
            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)
        Finally
            cn1.Dispose()
        End Try
        ' A code with no matching row adds nothing and opens no members.
        If TestName = "" Then Exit Sub
        If TestsToRequest <> "" Then TestsToRequest = TestsToRequest + "|"
        ' For example, a group "Lipid" with members "Chol" and "TG" adds "Lipid^G|Chol^T|TG^T".
        If ID <> Code Then TestsToRequest = TestsToRequest + TestName + "^G" Else TestsToRequest = TestsToRequest + TestName + "^T"
        ' Levels 1 to 3 open their members, so rows reach down to level 4 and no deeper.
        If Level < 4 Then
            For Each Member As String In Members.Split(",")
                ' Blank entries in the list are skipped, and each member is saved at rate 0.
                If Trim(Member) <> "" Then SaveBillTest(BillNumber, Trim(Member), "0", Level + 1)
            Next
        End If
    End Sub

End Class
