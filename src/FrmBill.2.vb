Imports MySql.Data.MySqlClient
Partial Public Class FrmBill
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True when a receipt already exists for this bill on the given date. On a
    ''' MySqlException it shows a message and returns False, so the caller inserts.
    ''' </summary>
    Function CheckPayments(ByVal PayDate As String)
        Dim bExists As Boolean = False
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
    Private Sub SaveBillPayments(ByVal BillNumber As String)
        Dim Balance As String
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
                    cm.Parameters.AddWithValue("@Date", Mid(DgPAY.Rows(i).Cells(0).Value, 7, 4) & "-" & Mid(DgPAY.Rows(i).Cells(0).Value, 4, 2) & "-" & Mid(DgPAY.Rows(i).Cells(0).Value, 1, 2))
                    Try
                        cn.Open()
                        Dim iRows As Integer = cm.ExecuteNonQuery
                        If iRows > 0 Then
                            PaymentChanged = False
                            ' Paid means the balance text is exactly "0.00", and any other
                            ' spelling of zero counts as unpaid. Paid moves 0 to 1, 2 to 5, 3 to 6
                            ' and 6a to 7. Unpaid moves 1 to 0, 5 to 2, 6 to 3 and 7 to 3.
                            ' Statuses not listed keep their value.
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
                    Query = "INSERT INTO  `" + mdiform.ClientID + "`.`BillReceipt`(`Date`,`Tech`,`cID`,`Amount`,`Discount`,`Balance`,`Card`,`Recieved`,`BillNo`)VALUES("
                    Query = Query & "@Date,@Tech,@cID,@Amount,@Discount,@Balance,@Card,@Recieved,@BillNo)"
                    Dim cm As New MySqlCommand(Query, cn)
                    cm.Parameters.AddWithValue("@Date", Mid(DgPAY.Rows(i).Cells(0).Value, 7, 4) & "-" & Mid(DgPAY.Rows(i).Cells(0).Value, 4, 2) & "-" & Mid(DgPAY.Rows(i).Cells(0).Value, 1, 2))
                    cm.Parameters.AddWithValue("@Tech", If(mdiform.TechID, ""))
                    cm.Parameters.AddWithValue("@cID", LblCid.Text)
                    cm.Parameters.AddWithValue("@Amount", Str(Convert.ToDecimal(TxtTotal.Text)))
                    cm.Parameters.AddWithValue("@Discount", Str(Convert.ToDecimal(TxtDiscount.Text)))
                    cm.Parameters.AddWithValue("@Balance", Str(Convert.ToDecimal(TxtBalance.Text)))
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
        ' The status only changes in the update branch, so a save made only of inserts writes the
        ' status back unchanged. It is written once, after all rows are processed.
        UpdateBillStatus(BillNumber, mdiform.BillStatus)
    End Sub
    Private Sub BtnReport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Only a saved bill number, longer than five characters, opens the tech form, and this
        ' form then closes.
        If Len(TxtBill.Text) > 5 Then
            tech.Show()
            tech.BringToFront()
            tech.TxtSid.Text = TxtBill.Text
            tech.Text = LblName.Text
            Me.Close()
        End If
    End Sub
    Private Sub LblCustId_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Reloads customer data on every text change, with surrounding spaces trimmed.
        loadNewCustomerData(Trim(LblCustId.Text))
    End Sub
    Private Sub TxtTests_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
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
                    AddTests(DgwTests.CurrentRow.Cells(0).Value, DgwTests.CurrentRow.Cells(3).Value)
                    updateTotal()
                    TestChanged = True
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
                BtnSave.Focus()
            End If
        ElseIf e.KeyCode = Keys.Down Then
            If DgwTests.Visible = True Then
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
    Private Sub TxtTests_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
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
    Private Sub DgwTests_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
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
    Private Sub ReposTestText(ByVal iRowIndex As Integer)
        Dim iWidth, iHeight, itop, ileft As Integer
        ileft = 0 : itop = 0
        iWidth = 0
        iHeight = 0
        Dim r As System.Drawing.Rectangle
        ' Measures column 1 of the given row. The textbox goes 21 pixels below that row's top.
        r = DGW1.GetCellDisplayRectangle(1, iRowIndex, False)
        itop = r.Y + DGW1.Top + 21
        ' If the row is more than 260 pixels down or the grid has more than 10 rows, the textbox
        ' is pinned to the grid's bottom edge instead.
        If r.Y > 260 Or DGW1.Rows.Count > 10 Then
            itop = DGW1.Bottom
        End If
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
    Private Sub DgwTests_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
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
    Private Sub DgPAY_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
        Dim bPayDatesChecked As Boolean = False

        ' Entering a row with no date fills in today's date and zero amounts, unless another row
        ' already holds today's date. Saves key each receipt on bill number and date, so a second
        ' row with the same date would update the first.
        If DgPAY.Rows(DgPAY.CurrentRow.Index).Cells(0).Value = "" Then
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
End Class
