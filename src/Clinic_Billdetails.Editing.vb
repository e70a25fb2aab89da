' Edits an open clinic bill. Tests are searched in TxtTests, picked from the DgwTests list and
' appended by AddTests to the DGW1 item grid, while DgPAY holds one payment row per date and
' TxtDiscount, TxtTotal and TxtBalance carry the money. Edits set the TestChanged, DiscountChanged
' and PaymentChanged flags. BtnSave_Click rewrites the bill's items and totals only when one of
' the first two is set, then SaveBillPayments writes each payment row and UpdateBillStatus stores
' the status it has adjusted in mdiform.BillStatus. Every query goes to the schema named by
' mdiform.ClientID through the shared connection cn and reader read, and each database method
' opens cn, then closes and disposes it before the next one starts.
Imports MySql.Data.MySqlClient
Partial Public Class Clinic_Billdetails
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The laser check box chooses between the two print paths. Any exception from either path, not
    ''' only a missing printer, ends in the message naming mdiform.BillPrinter.
    ''' </summary>
    Private Sub PrintBill()
        Try
            If PrnLaser.Checked = True Then
                PrintNew()
            Else
                PrintRawData()
            End If
        Catch ex As Exception
            MsgBox("The Selected Printer " & mdiform.BillPrinter & " Not Find" & vbCrLf & vbCrLf & "Please go to Tools > Application Settings > Bill Printer" & vbCrLf & vbCrLf & "Select your Printer Name", MsgBoxStyle.Critical)
        End Try
    End Sub
    ''' <summary>
    ''' Builds a label job as printer command text and sends it to mdiform.BcodePrinter, with sCount
    ''' as the number of copies. With ChkType checked, the label carries name, age, a barcode of the
    ''' customer id, and User Id and Password text rows. Otherwise it carries name, age, a barcode
    ''' of the bill number and a SID text row.
    ''' </summary>
    Private Sub PrintBarcode(ByVal sCount As Integer)
        Dim sSample As New System.Text.StringBuilder()
        If ChkType.Checked = True Then
            sSample.AppendLine("SIZE 2, 1.03")
            sSample.AppendLine("DIRECTION 1")
            sSample.AppendLine("CLS")
            sSample.AppendLine("TEXT 10,30,""2"",0,1,1,""" & LblName.Text & """")
            sSample.AppendLine("TEXT 10,50,""2"",0,1,1,""" & LblAge.Text & """")
            sSample.AppendLine("BARCODE 40,80,""128"",50,0,0,3.6,1,""" & Trim(LblCid.Text) & """")
            sSample.AppendLine("TEXT 10,150,""2"",0,1,1,"" User Id: " & Trim(LblCid.Text) & """")
            sSample.AppendLine("TEXT 10,175,""2"",0,1,1,""Password: " & Trim(lblPassword.Text) & """")
            ' Str puts a leading space before a positive number, so a count of 3 yields the
            ' command PRINT 3.
            sSample.AppendLine("PRINT" & Str(sCount))
        Else
            sSample.AppendLine("SIZE 2, 1.03")
            sSample.AppendLine("DIRECTION 1")
            sSample.AppendLine("CLS")
            sSample.AppendLine("TEXT 15,50,""3"",0,1,1,""" & LblName.Text & """")
            sSample.AppendLine("TEXT 15,80,""2"",0,1,1,""" & LblAge.Text & """")
            sSample.AppendLine("BARCODE 40,105,""128"",60,0,0,3.6,1,""" & Trim(TxtBill.Text) & """")
            sSample.AppendLine("TEXT 15,180,""3"",0,1,1,""SID : " & Trim(TxtBill.Text) & """")
            sSample.AppendLine("PRINT" & Str(sCount))
        End If
        ' A count of zero or less builds the job but sends nothing; this is where a blank,
        ' non-numeric or negative entry from BtnBarcode_Click ends.
        If sCount > 0 Then
            Try
                RawPrinter.SendToPrinter("zebra printing", sSample.ToString(), mdiform.BcodePrinter)
            Catch ex As Exception
                MsgBox("The Selected Printer " & mdiform.BcodePrinter & " Not Find", MsgBoxStyle.Critical)
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Returns True when a receipt row exists for the bill in ActBillNumber on PayDate, which
    ''' arrives as dd-MM-yyyy text from the payment grid. A database error shows a message and
    ''' leaves the result False, so SaveBillPayments then inserts instead of updating.
    ''' </summary>
    Public Function CheckPayments(ByVal PayDate As String)
        Dim test As Boolean = False
        Query = "SELECT * FROM `" & mdiform.ClientID & "`.`clinic_billreceipt` WHERE `Date` = @PayDate and `BillNo`=@BillNo;"
        Try
            cn.Open()
            Dim cmd As New MySqlCommand(Query, cn)
            ' Characters 7-10, 4-5 and 1-2 are reordered into yyyy-MM-dd, the form in which the
            ' Date column is matched.
            cmd.Parameters.AddWithValue("@PayDate", Mid(PayDate, 7, 4) & "-" & Mid(PayDate, 4, 2) & "-" & Mid(PayDate, 1, 2))
            cmd.Parameters.AddWithValue("@BillNo", ActBillNumber)
            read = cmd.ExecuteReader
            If read.HasRows Then
                test = True
            Else
                test = False
            End If
            cn.Close()
        Catch myerror As MySqlException
            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)
        Finally
            cn.Dispose()
        End Try
        Return test
    End Function
    ''' <summary>
    ''' Writes each dated payment row of DgPAY as one receipt keyed by bill number and date: an
    ''' existing receipt is updated and a new one inserted. Amount and discount are the bill-wide
    ''' totals, repeated on every receipt; only the received value differs per row. The status
    ''' adjusted here is written to the bill once, after the loop.
    ''' </summary>
    Private Sub SaveBillPayments(ByVal BillNumber As String)
        Dim iCount As Integer
        Dim Balance As String
        For iCount = 0 To DgPAY.Rows.Count - 1
            ' Rows with no date are skipped.
            If DgPAY.Rows(iCount).Cells(0).Value <> "" Then
                If CheckPayments(DgPAY.Rows(iCount).Cells(0).Value) = True Then
                    ' With three grid rows (indices 0 to 2), index 1 is stored with TxtBalance and
                    ' the others with 0.00.
                    If iCount = (DgPAY.Rows.Count - 2) Then
                        Balance = Str(Convert.ToDecimal(TxtBalance.Text))
                    Else
                        Balance = "0.00"
                    End If
                    Query = "UPDATE `" & mdiform.ClientID & "`.`clinic_billreceipt` SET `Tech` = @Tech, `cID`= @cID, `Amount`= @Amount, `Discount`= @Discount, `Recieved`= @Recieved, `Balance`= @Balance WHERE `BillNo` =@BillNo and `Date` =@Date;"
                    Try
                        cn.Open()
                        Dim cmd As New MySqlCommand(Query, cn)
                        cmd.Parameters.AddWithValue("@Tech", mdiform.TechID)
                        cmd.Parameters.AddWithValue("@cID", LblCid.Text)
                        cmd.Parameters.AddWithValue("@Amount", Str(Convert.ToDecimal(TxtTotal.Text)))
                        cmd.Parameters.AddWithValue("@Discount", Str(Convert.ToDecimal(TxtDiscount.Text)))
                        cmd.Parameters.AddWithValue("@Recieved", Str(Convert.ToDecimal(DgPAY.Rows(iCount).Cells(1).Value)))
                        cmd.Parameters.AddWithValue("@Balance", Balance)
                        cmd.Parameters.AddWithValue("@BillNo", BillNumber)
                        cmd.Parameters.AddWithValue("@Date", Mid(DgPAY.Rows(iCount).Cells(0).Value, 7, 4) & "-" & Mid(DgPAY.Rows(iCount).Cells(0).Value, 4, 2) & "-" & Mid(DgPAY.Rows(iCount).Cells(0).Value, 1, 2))
                        ' An update that touches a row clears PaymentChanged and adjusts the
                        ' status; zero affected rows shows the message instead.
                        Dim iRead As Integer = cmd.ExecuteNonQuery
                        If iRead > 0 Then
                            PaymentChanged = False
                            ' The balance is compared as text with 0.00. A zero balance moves 0 to
                            ' 1, 2 to 5, 3 to 6 and 6a to 7; any other balance moves 1 to 0, 5 to
                            ' 2, and 6 and 7 to 3. No result is a value its own branch matches
                            ' again, so several updated rows shift the status only once.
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
                            MsgBox("Record is not Inserted", MsgBoxStyle.OkOnly)
                        End If
                        cn.Close()
                    Catch myerror As MySqlException
                        MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)
                    Finally
                        cn.Dispose()
                    End Try
                Else
                    ' As in the update above, only the row at Count - 2 stores the current
                    ' balance, and the bill status is not changed in this branch.
                    If iCount = (DgPAY.Rows.Count - 2) Then
                        Balance = Str(Convert.ToDecimal(TxtBalance.Text))
                    Else
                        Balance = "0.00"
                    End If
                    Query = "INSERT INTO  `" & mdiform.ClientID & "`.`clinic_billreceipt`(`Date`,`Tech`,`cID`,`Amount`,`Discount`,`Balance`,`Recieved`,`BillNo`)VALUES(@Date,@Tech,@cID,@Amount,@Discount,@Balance,@Recieved,@BillNo)"

                    Try
                        cn.Open()
                        Dim cmd As New MySqlCommand(Query, cn)
                        cmd.Parameters.AddWithValue("@Date", Mid(DgPAY.Rows(iCount).Cells(0).Value, 7, 4) & "-" & Mid(DgPAY.Rows(iCount).Cells(0).Value, 4, 2) & "-" & Mid(DgPAY.Rows(iCount).Cells(0).Value, 1, 2))
                        cmd.Parameters.AddWithValue("@Tech", mdiform.TechID)
                        cmd.Parameters.AddWithValue("@cID", LblCid.Text)
                        cmd.Parameters.AddWithValue("@Amount", Str(Convert.ToDecimal(TxtTotal.Text)))
                        cmd.Parameters.AddWithValue("@Discount", Str(Convert.ToDecimal(TxtDiscount.Text)))
                        cmd.Parameters.AddWithValue("@Balance", Balance)
                        cmd.Parameters.AddWithValue("@Recieved", Str(Convert.ToDecimal(DgPAY.Rows(iCount).Cells(1).Value)))
                        cmd.Parameters.AddWithValue("@BillNo", BillNumber)
                        Dim iRead As Integer = cmd.ExecuteNonQuery
                        If iRead > 0 Then
                            PaymentChanged = False

                        Else
                            MsgBox("Record is not Inserted", MsgBoxStyle.OkOnly)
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
        ' Runs even when no row was saved, so each save writes mdiform.BillStatus to the bill.
        UpdateBillStatus(BillNumber, mdiform.BillStatus)
    End Sub
    ''' <summary>
    ''' Opens the tech form on this bill number, titled with the patient name. Nothing happens while
    ''' the bill box is empty.
    ''' </summary>
    Private Sub BtnReport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnReport.Click
        If Len(TxtBill.Text) > 0 Then
            tech.Show()
            tech.BringToFront()
            tech.TxtSid.Text = TxtBill.Text
            tech.Text = LblName.Text
        End If
    End Sub
    ''' <summary>
    ''' Each change of the customer id label reloads that customer's details into the form.
    ''' </summary>
    Private Sub LblCustId_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LblCustId.TextChanged
        loadNewCustomerData(Trim(LblCustId.Text))
    End Sub

    ''' <summary>
    ''' Enter adds a test from the suggestion list, Down moves into the list, Up returns to the item
    ''' grid and Escape hides the list. Tests are refused for bills in status 3, 6, 8 or 9 and for
    ''' bills older than mdiform.OldBillEditHours.
    ''' </summary>
    Private Sub TxtTests_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtTests.KeyDown
        If e.KeyCode = Keys.Enter Then
            If mdiform.BillStatus = "3" Or mdiform.BillStatus = "6" Or mdiform.BillStatus = "8" Or mdiform.BillStatus = "9" Then
                MsgBox("Cannot Add Tests to an Approved Bill")
                Exit Sub
            End If

            If DgwTests.Visible = True And DgwTests.SelectedCells.Count > 0 Then
                ' DateDiff counts hour boundaries from the bill date to now. With OldBillEditHours
                ' 24, a bill dated 30 hours back gives 30, which is not below 24, so it is
                ' refused.
                If DateDiff(DateInterval.Hour, Date.Parse(LblDate.Text), Date.Parse(Now)) < Val(mdiform.OldBillEditHours) Then
                    AddTests(DgwTests.CurrentRow.Cells(0).Value)
                    updateTotal()
                    TestChanged = True
                    ' With automatic receiving on a new bill, the first payment row follows the
                    ' net total: a total of 500.00 and a discount of 50 put 450.00 there.
                    If mdiform.AutoRecieve.ToLower = "yes" And newBill = True Then
                        DgPAY.Rows(0).Cells(1).Value = FormatNumber(CDbl(TxtTotal.Text) - CDbl(TxtDiscount.Text), 2)
                        updateBalance()
                    End If
                    TxtTests.Text = ""
                    DgwTests.Visible = False
                Else
                    MsgBox("Cannot Modify Old Bills")
                End If
            Else
                ' With no row selected but exactly one match in the list, Enter takes that match.
                ' Otherwise Enter moves focus on to the Save button.
                If DgwTests.Visible = True And DgwTests.RowCount = 1 Then
                    If DateDiff(DateInterval.Hour, Date.Parse(LblDate.Text), Date.Parse(Now)) >= Val(mdiform.OldBillEditHours) Then
                        MsgBox("Cannot Modify Old Bills")
                        Exit Sub
                    End If
                    AddTests(DgwTests.Rows(0).Cells(0).Value)
                    updateTotal()
                    If mdiform.AutoRecieve.ToLower = "yes" And newBill = True Then
                        DgPAY.Rows(0).Cells(1).Value = FormatNumber((CDbl(TxtTotal.Text) - CDbl(TxtDiscount.Text)), 2)
                        updateBalance()
                    End If
                    TxtTests.Text = ""
                    DgwTests.Visible = False
                    TestChanged = True
                    ' With an empty item grid the entry box returns to its fixed start position;
                    ' otherwise it sits under the last item row.
                    If DGW1.Rows.Count = 0 Then
                        TxtTests.Left = 85
                        TxtTests.Top = 276
                    Else
                        ReposTestText(DGW1.Rows(DGW1.Rows.Count - 1).Index)
                    End If
                Else
                    BtnSave.Focus()
                End If
            End If
        ElseIf e.KeyCode = Keys.Down Then
            If DgwTests.Visible = True Then
                DgwTests.Select()
                ' Selecting row 0 lets a following Enter in DgwTests_KeyDown add the first match.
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
    ''' Each key release refreshes the suggestion list from the typed text, and an emptied box hides
    ''' the list. Bill numbers shorter than six characters are accepted only on a new bill;
    ''' otherwise the text is cleared and focus goes back to the bill number.
    ''' </summary>
    Private Sub TxtTests_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtTests.KeyUp
        If Len(TxtBill.Text) < 6 Then
            If newBill = True Then
                If e.KeyCode = Keys.Down Then
                    SearchTestsNGroups(TxtTests.Text)
                ElseIf e.KeyCode = Keys.Up Then
                    DgwTests.Visible = False
                    DGW1.Select()
                ElseIf Len(TxtTests.Text) > 0 Then
                    SearchTestsNGroups(TxtTests.Text)
                Else
                    DgwTests.Visible = False
                End If
            Else
                MsgBox("No Bill Selected, Please enter Bill No / create New BILL from Customer Entry")
                TxtTests.Text = ""
                TxtBill.Focus()
            End If
        Else
            If e.KeyCode = Keys.Down Then
                SearchTestsNGroups(TxtTests.Text)
            ElseIf e.KeyCode = Keys.Up Then
                DgwTests.Visible = False
                DGW1.Select()
            ElseIf Len(TxtTests.Text) > 0 Then
                SearchTestsNGroups(TxtTests.Text)
            Else
                DgwTests.Visible = False
            End If
        End If


    End Sub

    ''' <summary>
    ''' Follows the same adding path as Enter in TxtTests, but the age of the bill is checked before
    ''' its status. The entry box is repositioned whatever the outcome.
    ''' </summary>
    Private Sub DgwTests_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DgwTests.CellDoubleClick

        If DateDiff(DateInterval.Hour, Date.Parse(LblDate.Text), Date.Parse(Now)) < Val(mdiform.OldBillEditHours) Then
            If mdiform.BillStatus = "3" Or mdiform.BillStatus = "6" Or mdiform.BillStatus = "8" Or mdiform.BillStatus = "9" Then
                MsgBox("Cannot Add Tests to an Approved Bill")
            Else
                AddTests(DgwTests.CurrentRow.Cells(0).Value)
                updateTotal()
                If mdiform.AutoRecieve.ToLower = "yes" And newBill = True Then
                    DgPAY.Rows(0).Cells(1).Value = FormatNumber(CDbl(TxtTotal.Text) - CDbl(TxtDiscount.Text), 2)
                    updateBalance()
                End If
                TxtTests.Text = ""
                DgwTests.Visible = False
                TestChanged = True
            End If
        Else
            MsgBox("Cannot Modify Old Bills")
            TxtTests.Text = ""
            DgwTests.Visible = False
        End If
        If DGW1.Rows.Count = 0 Then
            TxtTests.Left = 72
            TxtTests.Top = 276
        Else
            ReposTestText(DGW1.Rows(DGW1.Rows.Count - 1).Index)
        End If
    End Sub
    ''' <summary>
    ''' Moves TxtTests over the item grid so it lines up with column 1 of the given row, 21 pixels
    ''' lower. Once that cell lies more than 260 pixels down, or the grid holds over 10 rows, the
    ''' box goes to the grid's bottom edge instead. For example, a cell at Y 40 in a grid at Top 100
    ''' puts the box at Y 161.
    ''' </summary>
    Private Sub ReposTestText(ByVal iRowIndex As Integer)
        Dim iXPos As Integer = 0
        Dim iYPos As Integer = 0
        Dim iTxtWidth As Integer = 0
        Dim iTxtHeight As Integer = 0
        Dim rect As Rectangle
        ' The rectangle is relative to DGW1, so the grid's Left and Top are added to place the box
        ' in the grid's own coordinates.
        rect = DGW1.GetCellDisplayRectangle(1, iRowIndex, False)
        iYPos = rect.Y + DGW1.Top + 21
        If rect.Y > 260 Or DGW1.Rows.Count > 10 Then
            iYPos = DGW1.Bottom
        End If
        iXPos = rect.X + DGW1.Left
        iTxtWidth = TxtTests.Width
        iTxtHeight = TxtTests.Height
        ' Scrolls so the last item row is in view.
        DGW1.FirstDisplayedScrollingRowIndex = DGW1.RowCount - 1
        With TxtTests
            .SetBounds(iXPos, iYPos, iTxtWidth, iTxtHeight)
            .Focus()
        End With
    End Sub
    ''' <summary>
    ''' Escape clears the search and hides the list. Enter adds the current match under the same age
    ''' and status rules as TxtTests. Afterwards the entry box goes back under the last item, except
    ''' when status 3, 6, 8 or 9 stops the Enter.
    ''' </summary>
    Private Sub DgwTests_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DgwTests.KeyDown
        If e.KeyCode = Keys.Escape Then
            DgwTests.Visible = False
            TxtTests.Text = ""
            If DGW1.Rows.Count = 0 Then
                TxtTests.Left = 72
                TxtTests.Top = 276
            Else
                ReposTestText(DGW1.Rows(DGW1.Rows.Count - 1).Index)
            End If
        End If
        If e.KeyCode = Keys.Enter Then
            If DateDiff(DateInterval.Hour, Date.Parse(LblDate.Text), Date.Parse(Now)) < Val(mdiform.OldBillEditHours) Then
                If mdiform.BillStatus = "3" Or mdiform.BillStatus = "6" Or mdiform.BillStatus = "8" Or mdiform.BillStatus = "9" Then
                    MsgBox("Cannot Add Tests to an Approved Bill")
                    Exit Sub
                End If

                AddTests(DgwTests.CurrentRow.Cells(0).Value)
                updateTotal()
                If mdiform.AutoRecieve.ToLower = "yes" And newBill = True Then
                    DgPAY.Rows(0).Cells(1).Value = FormatNumber(CDbl(TxtTotal.Text) - CDbl(TxtDiscount.Text), 2)
                    updateBalance()
                End If
                TxtTests.Text = ""
                DgwTests.Visible = False
                TestChanged = True
                If DGW1.Rows.Count = 0 Then
                    TxtTests.Left = 72
                    TxtTests.Top = 276
                Else
                    ReposTestText(DGW1.Rows(DGW1.Rows.Count - 1).Index)
                End If
            Else
                MsgBox("Cannot Modify Old Bills")
                TxtTests.Text = ""
                DgwTests.Visible = False
                If DGW1.Rows.Count = 0 Then
                    TxtTests.Left = 72
                    TxtTests.Top = 276
                Else
                    ReposTestText(DGW1.Rows(DGW1.Rows.Count - 1).Index)
                End If
            End If
        End If
    End Sub

    Private Sub DgwTests_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DgwTests.KeyUp
    End Sub

    ''' <summary>
    ''' Entering a payment row with no date stamps it with today's date and 0.00, unless a row
    ''' already holds today's date. Keeping one row per day matters because SaveBillPayments finds
    ''' receipts by bill and date, so two rows with the same date would write to one receipt.
    ''' </summary>
    Private Sub DgPAY_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DgPAY.CellEnter
        Dim newRow As Boolean = False
        If DgPAY.Rows(DgPAY.CurrentRow.Index).Cells(0).Value = "" Then
            For iCount = 0 To DgPAY.Rows.Count - 1
                If DgPAY.Rows(iCount).Cells(0).Value = Format(Now, "dd-MM-yyyy") Then
                    newRow = True
                End If
            Next
            If newRow = False Then
                DgPAY.Rows(DgPAY.CurrentRow.Index).Cells(0).Value = Format(Now, "dd-MM-yyyy")
                DgPAY.Rows(DgPAY.CurrentRow.Index).Cells(1).Value = "0.00"
            End If
        End If
    End Sub
    ''' <summary>
    ''' Looks up a test name by code, dropping the code's first character, so a code such as X12 is
    ''' queried as ID 12. Returns "" when no row matches or the query fails.
    ''' </summary>
    Public Function GetTestName(ByVal Testcode As String) As String
        Dim Name As String = ""
        Query = "SELECT `Name` FROM `" & mdiform.ClientID & "`.`clinicitems` where `ID`=@TestID limit 1"
        Try
            cn.Open()
            Dim cmd As New MySqlCommand(Query, cn)
            cmd.Parameters.AddWithValue("@TestID", Mid(Testcode, 2, Len(Testcode)))
            read = cmd.ExecuteReader
            If read.HasRows Then
                While read.Read
                    Name = Trim(read.Item("Name"))
                End While
            Else
                Name = ""
            End If
            cn.Close()
        Catch myerror As MySqlException
            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)
        Finally
            cn.Dispose()
        End Try
        Return Name
    End Function

    ''' <summary>
    ''' Appends the item with this ID to the bill grid, numbered after the existing rows, and puts
    ''' the cursor on its rate cell so the rate can be edited at once. An unknown ID adds nothing.
    ''' </summary>
    Private Sub AddTests(ByVal ID As String)
        Query = "SELECT * FROM `" & mdiform.ClientID & "`.`clinicitems` WHERE `ID` = @ID ;"
        Try
            cn.Open()
            Dim cmd As New MySqlCommand(Query, cn)
            cmd.Parameters.AddWithValue("@ID", ID)
            read = cmd.ExecuteReader
            If read.Read Then
                ' Columns: 0 ID, 1 serial number, 2 name, 3 rate.
                DGW1.Rows.Add(Trim(read("ID")), DGW1.Rows.Count + 1, Trim(read("Name")), FormatNumber(read("Rate")))
                DGW1.CurrentCell = DGW1.Rows(DGW1.Rows.Count - 1).Cells(3)
            End If
            cn.Close()
        Catch myerror As MySqlException
            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)
        Finally
            cn.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Sets the bill's status column; the number of affected rows is not checked.
    ''' </summary>
    Private Sub UpdateBillStatus(ByVal BillNumber As String, ByVal Status As String)
        Query = "UPDATE `" & mdiform.ClientID & "`.`clinic_bill` SET `Status` = @Status WHERE `BillNo` = @BillNo;"
        Try
            cn.Open()
            Dim cmd As New MySqlCommand(Query, cn)
            cmd.Parameters.AddWithValue("@Status", Status)
            cmd.Parameters.AddWithValue("@BillNo", BillNumber)
            cmd.ExecuteNonQuery()
            cn.Close()
        Catch myerror As MySqlException
            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)
        Finally
            cn.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Shows the patient of a bill that is not saved yet; the patient's referrer becomes the doctor.
    ''' </summary>
    Private Sub loadNewCustomerData(ByVal CID As String)
        Query = "SELECT * FROM `" & mdiform.ClientID & "`.`customer` WHERE `cID` = @CID"
        Try
            cn.Open()
            Dim cmd As New MySqlCommand(Query, cn)
            cmd.Parameters.AddWithValue("@CID", CID)
            read = cmd.ExecuteReader
            ' An unknown id leaves every field as it was.
            If read.Read Then
                Dim AgeString As String = ""
                ' An age of 0 is left out, and month text is appended after a space. AGE 35 with
                ' no month gives 35Yrs; AGE 0 with month 6 gives 6 with a leading space.
                If Val(Trim(read("AGE"))) <> 0 Then AgeString = Trim(read("AGE")) & "Yrs"
                If Trim(read("Month")) <> "" Then AgeString = AgeString & " " & Trim(read("Month"))
                ' Sex stored as the text True shows Male; any other value shows Female.
                If Trim(read("Sex")) = "True" Then LblAge.Text = AgeString & "/Male" Else LblAge.Text = AgeString & "/Female"
                LblCid.Text = Trim(read("cID"))
                ' Only the first four characters of the password are kept, and PrintBarcode prints
                ' this value on the customer label.
                lblPassword.Text = Mid(Trim(read("Password")), 1, 4)
                LblPhone.Text = Trim(read("Phone"))
                lblMail.Text = Trim(read("Email"))
                LblName.Text = Trim(read("Title")) & Trim(read("NAME"))
                txtIP.Text = Trim(read("WhatsApp"))
                lblLoc.Text = Trim(read("Location"))
                cbodr.Text = Trim(read("Referrer"))
            End If
            cn.Close()
        Catch myerror As MySqlException
            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)
        Finally
            cn.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' The members of a test group as its comma list, "G" marking a nested group; "" when none.
    ''' </summary>
    Public Function GetTestsFromGroup(ByVal GroupID As String) As String
        ' The function name holds the result, so no match or a failed query returns "".
        GetTestsFromGroup = ""
        Query = "SELECT `Tests` FROM `" & mdiform.ClientID & "`.`testgroup` WHERE `ID` = @ID"
        Try
            cn.Open()
            Dim cmd As New MySqlCommand(Query, cn)
            cmd.Parameters.AddWithValue("@ID", GroupID)
            read = cmd.ExecuteReader
            If read.Read Then GetTestsFromGroup = Trim(read("Tests"))
            cn.Close()
        Catch myerror As MySqlException
            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)
        Finally
            cn.Dispose()
        End Try
    End Function

    Private Sub BtnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.Click
        ' Changed items or discount rewrite the bill's item rows (zero-rate rows, which the screen
        ' never shows, stay) and its amount, discount and notes before the payments are saved.
        If TestChanged Or DiscountChanged Then
            Try
                cn.Open()
                ' Old rows are deleted before the grid is inserted anew, so an item removed from
                ' DGW1 also leaves the stored bill.
                Dim cmd As New MySqlCommand("DELETE FROM `" & mdiform.ClientID & "`.`clinic_bill_items` WHERE `BillNo` = @BillNo and `Rate` <> '0'", cn)
                cmd.Parameters.AddWithValue("@BillNo", TxtBill.Text)
                cmd.ExecuteNonQuery()
                For i As Integer = 0 To DGW1.Rows.Count - 1
                    ' Each inserted row takes its Section from clinicitems for the same item ID.
                    cmd = New MySqlCommand("INSERT INTO `" & mdiform.ClientID & "`.`clinic_bill_items`(`BillNo`,`ItemID`,`Name`,`Rate`,`Section`) VALUES(@BillNo,@ItemID,@Name,@Rate,(SELECT `Section` FROM `" & mdiform.ClientID & "`.`clinicitems` WHERE `ID` = @ItemID))", cn)
                    cmd.Parameters.AddWithValue("@BillNo", TxtBill.Text)
                    cmd.Parameters.AddWithValue("@ItemID", DGW1.Rows(i).Cells(0).Value)
                    cmd.Parameters.AddWithValue("@Name", DGW1.Rows(i).Cells(2).Value)
                    cmd.Parameters.AddWithValue("@Rate", CDec(DGW1.Rows(i).Cells(3).Value))
                    cmd.ExecuteNonQuery()
                Next
                cmd = New MySqlCommand("UPDATE `" & mdiform.ClientID & "`.`clinic_bill` SET `Amount` = @Amount, `Discount` = @Discount, `Notes` = @Notes WHERE `BillNo` = @BillNo", cn)
                cmd.Parameters.AddWithValue("@Amount", CDec(TxtTotal.Text))
                cmd.Parameters.AddWithValue("@Discount", CDec(TxtDiscount.Text))
                cmd.Parameters.AddWithValue("@Notes", txtNotes.Text)
                cmd.Parameters.AddWithValue("@BillNo", TxtBill.Text)
                cmd.ExecuteNonQuery()
                ' The flags clear only after every statement succeeds. A failed save leaves them
                ' set, so the next Save repeats the rewrite.
                TestChanged = False
                DiscountChanged = False
                cn.Close()
            Catch myerror As MySqlException
                MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)
            Finally
                cn.Dispose()
            End Try
        End If
        ' Payments are saved on every click, whether or not the items changed.
        SaveBillPayments(TxtBill.Text)
    End Sub

    Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click
        PrintBill()
    End Sub

    Private Sub BtnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnNext.Click
        ' The bill number moves by one as a number. Text that is not a number counts as 0, so Next
        ' then gives 1.
        TxtBill.Text = Val(TxtBill.Text) + 1
    End Sub

    Private Sub BtnPre_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnPre.Click
        TxtBill.Text = Val(TxtBill.Text) - 1
    End Sub

    Private Sub btnTRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTRemove.Click
        If MsgBox("Do you want to Cancel the Bill " & TxtBill.Text & " ?", MsgBoxStyle.YesNo, "Cancel Bill") = MsgBoxResult.Yes Then
            ' Status "-1" marks a cancelled bill, locked as loadCustomerData locks one.
            UpdateBillStatus(TxtBill.Text, "-1")
            ' The local status and the disabled buttons stop this form from saving the cancelled
            ' bill any further.
            mdiform.BillStatus = "-1"
            CancelledBill = True
            BtnSave.Enabled = False
            btnTR.Enabled = False
            btnTRemove.Enabled = False
        End If
    End Sub

    Private Sub btnEditCustomer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEditCustomer.Click
        ' The patient opens locked in Clinic Billing; its Edit Customer button unlocks the fields.
        If LblCid.Text <> "" Then
            Clinic_Billing.MdiParent = mdiform
            Clinic_Billing.Show()
            Clinic_Billing.BringToFront()
            Clinic_Billing.loadData("CiD", LblCid.Text)
            Clinic_Billing.LoadHistory()
            Clinic_Billing.BtnSave.Text = "&Edit Customer"
        End If
    End Sub

    ''' <summary>
    ''' Asks for a sticker count and prints only below 6. Entries 1 to 5 print that many labels and
    ''' 0 prints nothing. A blank or non-numeric entry reaches PrintBarcode as 0, which sends
    ''' nothing.
    ''' </summary>
    Private Sub BtnBarcode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnBarcode.Click
        Dim a
        a = InputBox("How many Stickers needed to print?", "Print Sample Barcode", "0")
        If Not Trim(a) = "0" And Val(a) < 6 Then PrintBarcode(Val(a))
    End Sub

    ''' <summary>
    ''' An edit in any column marks the items changed, and the cell is then formatted and totalled
    ''' as if it were left.
    ''' </summary>
    Private Sub DGW1_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DGW1.CellEndEdit
        TestChanged = True
        DGW1_CellLeave(sender, e)
    End Sub

    Private Sub DGW1_CellLeave(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DGW1.CellLeave
        ' Rates are shown with two decimals and the totals rebuilt, so a hand-edited rate counts.
        If e.ColumnIndex = 3 And e.RowIndex < DGW1.RowCount Then
            If IsNumeric(DGW1.Rows(e.RowIndex).Cells(3).Value) Then DGW1.Rows(e.RowIndex).Cells(3).Value = FormatNumber(CDbl(DGW1.Rows(e.RowIndex).Cells(3).Value), 2) Else DGW1.Rows(e.RowIndex).Cells(3).Value = "0.00"
        End If
        updateTotal()
    End Sub

    Private Sub DGW1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DGW1.KeyDown
        ' Delete removes the current row; the serial numbers, the entry box position and the
        ' totals are then rebuilt and the items marked changed.
        If e.KeyCode = Keys.Delete And DGW1.Rows.Count > 0 Then
            DGW1.Rows.Remove(DGW1.CurrentRow)
            ' Renumber the serial column so it stays 1..n.
            For i = 0 To DGW1.Rows.Count - 1
                ' Deleting the second of rows 1, 2, 3 leaves 1 and 3, renumbered to 1 and 2.
                DGW1.Rows(i).Cells(1).Value = i + 1
            Next
            If DGW1.Rows.Count = 0 Then
                TxtTests.Left = 72
                TxtTests.Top = 276
            Else
                ReposTestText(DGW1.Rows(DGW1.Rows.Count - 1).Index)
            End If
            updateTotal()
            TestChanged = True
        ElseIf (e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Down) And DGW1.Rows.Count > 0 Then
            ' Enter or Down on the last item row hands focus back to the test entry box.
            If DGW1.CurrentRow.Index = DGW1.Rows.Count - 1 Then TxtTests.Focus()
        End If
    End Sub

    Private Sub DgPAY_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DgPAY.CellEndEdit
        ' A payment shows two decimals; an emptied or non-numeric one counts as 0.00.
        If e.ColumnIndex = 1 Then
            If IsNumeric(DgPAY.Rows(e.RowIndex).Cells(1).Value) Then DgPAY.Rows(e.RowIndex).Cells(1).Value = FormatNumber(CDbl(DgPAY.Rows(e.RowIndex).Cells(1).Value), 2) Else DgPAY.Rows(e.RowIndex).Cells(1).Value = "0.00"
        End If
        ' Any finished edit marks payments changed, even outside the amount column.
        PaymentChanged = True
        updateBalance()
    End Sub

    Private Sub DgPAY_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DgPAY.KeyDown
        ' The balance is recomputed on each key press in the payment grid.
        updateBalance()
    End Sub

    Private Sub TxtDiscount_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtDiscount.Enter, TxtDiscount.MouseClick
        ' Selecting the whole text lets a new discount replace the old one rather than add to it.
        TxtDiscount.SelectAll()
    End Sub

    Private Sub TxtDiscount_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtDiscount.KeyPress
        ' P turns the number typed so far into that percentage of the total, rounded down to tens.
        If CStr(e.KeyChar) = "P" Or CStr(e.KeyChar) = "p" Then
            ' For a total of 1,250.00 with 15 typed: 1250 × 15 / 100 = 187.5, divided by 10 is
            ' 18.75, floored to 18, times 10 gives 180. The P itself is then rejected by the digit
            ' filter below, as is a decimal point.
            TxtDiscount.Text = Math.Floor(Val(TxtTotal.Text.Replace(",", "")) * Val(TxtDiscount.Text) / 100 / 10) * 10
            DgPAY.Focus()
        End If
        ' Only digits and control keys such as Backspace reach the box.
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub

    Private Sub TxtDiscount_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtDiscount.TextChanged, TxtTotal.TextChanged
        ' A change to TxtTotal also rebuilds the balance, but only a change to TxtDiscount sets
        ' DiscountChanged.
        If sender Is TxtDiscount Then DiscountChanged = True
        updateBalance()
    End Sub

    Private Sub TxtDiscount_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtDiscount.Leave, TxtTotal.Leave, TxtBalance.Leave
        ' The box left is shown with two decimals.
        If IsNumeric(sender.Text) Then sender.Text = FormatNumber(CDbl(sender.Text), 2)
    End Sub

End Class
