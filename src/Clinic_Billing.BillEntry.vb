' Runs the bill-entry part of the clinic billing form. The operator types into TxtTests, which
' searches the clinic item table and lists matches in the DgwTests drop-down. Picking a match adds
' a numbered row to DGW1, and then updateTotal and updateBalance recompute the total, grand total
' and balance boxes. When the AutoRecieve setting is "yes", every change also sets the paid amount
' to total minus discount, so the balance comes to zero. Saving checks the doctor and discount
' reason, writes the bill, its items and a first receipt over the shared cn connection, then may
' print stickers, bills and a test request before clearing the screen. Key handlers move focus
' from the tests to the discount, the paid amount and the save button, and CameFromUP stops the
' Down key that brought focus from the grid from also starting a search.
Imports System.Data.SqlClient
Imports System.Drawing.Printing
Imports Spire.BarCode
Imports System
Imports Microsoft.Win32
Imports System.IO.Ports
Imports System.Convert
Imports MySql.Data.MySqlClient
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf
Imports System.Drawing.Text

Partial Public Class Clinic_Billing
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Enter or Down on the last row sends focus back to the search box. Delete removes the current
    ''' row, renumbers the rest and recomputes the money boxes.
    ''' </summary>
    Private Sub DGW1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DGW1.KeyDown
        If DGW1.CurrentRow Is Nothing Then Exit Sub
        If e.KeyCode = Keys.Enter Then

            If DGW1.CurrentRow.Index = DGW1.Rows.Count - 1 Then
                TxtTests.Focus()
                ' CameFromUP stays set until the next Down key release in TxtTests, and that
                ' release then starts no search.
                CameFromUP = True
            End If
        ElseIf e.KeyCode = Keys.Delete Then
            DGW1.Rows.Remove(DGW1.CurrentRow)
            ' Column 1 holds the serial number, so the rows are renumbered from 1 after a removal;
            ' deleting the second of three rows leaves 1 and 2.
            For i = 0 To DGW1.Rows.Count - 1
                DGW1.Rows(i).Cells(1).Value = i + 1

            Next
            ' With no rows left, the search box goes back to a fixed starting spot. Otherwise it
            ' is placed under the new last row.
            If DGW1.Rows.Count = 0 Then
                TxtTests.Left = 68
                TxtTests.Top = 245
            Else
                ReposTestText(DGW1.Rows(DGW1.Rows.Count - 1).Index)
            End If
            updateTotal()
            If mdiform.AutoRecieve.ToLower = "yes" Then
                ' In auto-receive mode the paid amount follows the bill: a total of 1,500.00 with
                ' a discount of 200 sets it to 1,300.00, so the balance becomes 0.00.
                txtAdv.Text = FormatNumber((CDbl(TxtTotal.Text) - Val(TxtDiscount.Text.Replace(",", ""))), 2)
                updateBalance()

            End If
        ElseIf e.KeyCode = Keys.Down Then
            If DGW1.CurrentRow.Index = DGW1.Rows.Count - 1 Then
                TxtTests.Focus()
                CameFromUP = True
            End If
        End If
    End Sub
    Private Sub SearchTestsNGroups(ByVal Name As String)
        ' Matches names that contain the text anywhere and skips items whose rate is stored as
        ' '0.00'. Only the name is a parameter; the database name comes from mdiform.ClientID.
        Query = "SELECT * FROM `" & mdiform.ClientID & "`.`clinicitems` WHERE ( `Name` like @Name and `Rate`<>'0.00' )"
        Try
            cn.Open()
            Dim oCmd As New MySqlCommand(Query, cn)
            oCmd.Parameters.AddWithValue("@Name", "%" & Name & "%")
            read = oCmd.ExecuteReader
            If read.HasRows Then
                ' With more than six bill rows the search box sits low on the form, so the list
                ' opens above it instead of below.
                If DGW1.Rows.Count > 6 Then
                    DgwTests.Top = TxtTests.Top - DgwTests.Height

                    DgwTests.Left = TxtTests.Left
                Else
                    DgwTests.Top = TxtTests.Bottom
                    DgwTests.Left = TxtTests.Left
                End If

                DgwTests.Rows.Clear()
                While read.Read()
                    ' The ID in column 0 is the value that AddTests later looks up.
                    raw = New String() {CStr(read("ID")), CStr(read.Item("NAME")), FormatNumber(read("Rate"))}
                    DgwTests.Rows.Add(raw)
                End While
                ' Each row counts as 23 pixels, and the list gets one spare row up to a 138-pixel
                ' cap. Three matches give 69, which is below 138, so the height is (3+1)*23 = 92.
                ' Six matches give exactly 138, which is not below it, so the cap applies.
                If (DgwTests.Rows.Count * 23) < 138 Then
                    DgwTests.Height = (DgwTests.Rows.Count + 1) * 23
                Else
                    DgwTests.Height = 138
                End If
                DgwTests.Visible = True
                DgwTests.ClearSelection()

            Else
                ' With no match the list is hidden, so Enter in TxtTests then moves on to the next
                ' field instead of adding an item.
                DgwTests.Visible = False
            End If
            cn.Close()

        Catch ex As MySqlException
            ' A MySQL error is only shown in a message box, and the method returns normally.
            MessageBox.Show("Cannot connect to database: " & ex.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Warning)

        Finally
            ' cn is disposed after every search, whether it succeeded or failed.
            cn.Dispose()

        End Try
    End Sub
    ''' <summary>
    ''' Looks up one item by ID and appends it as ID, serial, name and rate. An unknown ID adds
    ''' nothing, and duplicates are not checked here.
    ''' </summary>
    Private Sub AddTests(ByVal ID As String)
        Query = "SELECT * FROM `" & mdiform.ClientID & "`.`clinicitems` WHERE `ID` = @ID ;"
        Try
            cn.Open()
            Dim oCmd As New MySqlCommand(Query, cn)
            oCmd.Parameters.AddWithValue("@ID", ID)
            read = oCmd.ExecuteReader
            If read.HasRows Then
                read.Read()
                ' The serial is the row count before the add plus one, so it matches the new row's
                ' 1-based position.
                DGW1.Rows.Add(Trim(read.Item("ID")), DGW1.Rows.Count + 1, Trim(read.Item("Name")), FormatNumber(read("Rate")))
                ' Moving to the rate column lets the rate be edited. Leaving that cell fires
                ' DGW1_CellLeave, which reformats the rate and recomputes the totals.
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
    ''' Adds up the rate column of every row. The rates are formatted strings such as "1,200.00",
    ''' and the VB runtime converts each one to a number while adding.
    ''' </summary>
    Private Sub updateTotal()
        Dim t As Decimal
        For i = 0 To DGW1.Rows.Count - 1
            t += CObj(DGW1.Rows(i).Cells(3).Value)
        Next
        ' The sum is shown with two decimals and thousand separators, so 1200 becomes "1,200.00".
        TxtTotal.Text = FormatNumber(CDbl(Trim(Str(t))), 2)
        updateBalance()
    End Sub
    ''' <summary>
    ''' Works out the grand total and balance from the total, discount and paid-amount boxes.
    ''' </summary>
    Private Sub updateBalance()
        Dim D As Decimal

        ' Val reads only the leading digits, so "1,000.00" passes this check as 1, and
        ' Convert.ToDecimal then reads the full value. An empty or zero discount leaves D at zero.
        If Val(TxtDiscount.Text) > 0 Then
            D = Convert.ToDecimal(TxtDiscount.Text)
        End If
        ' Grand total and balance are only recalculated while the total is positive; otherwise
        ' both show zero. For example,
        ' total 1,000, discount 100 and advance 500 give a grand total of 900.00 and a balance of
        ' 400.00.
        If Val(TxtTotal.Text) > 0 Then
            ' An empty advance counts as zero.
            Dim a As Decimal = CDec(Val(txtAdv.Text.Replace(",", "")))
            GTotal.Text = FormatNumber(CDbl(Trim(Str(Decimal.Subtract(Convert.ToDecimal(TxtTotal.Text), D)))), 2)
            ' A paid amount above the grand total gives a negative balance.
            TxtBalance.Text = FormatNumber(CDbl(Trim(Str(Decimal.Subtract(Decimal.Subtract(Convert.ToDecimal(TxtTotal.Text), D), a)))), 2)
        Else
            GTotal.Text = "0.00"
            TxtBalance.Text = "0.00"
        End If
    End Sub

    Private Sub TxtTests_Invalidated(ByVal sender As Object, ByVal e As System.Windows.Forms.InvalidateEventArgs) Handles TxtTests.Invalidated
    End Sub
    Private Sub TxtTests_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtTests.KeyDown

        If e.KeyCode = Keys.Enter Then

            ' With no list open and at least one row, Enter leaves the search box. Focus goes to
            ' the name box if it is empty; otherwise it goes to the save button in auto-receive
            ' mode or to the paid-amount box.
            If DgwTests.Visible = False And DGW1.RowCount > 0 Then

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
                ' Enter adds an item only when exactly one match is listed. With several matches
                ' the user must go into the list with Down.
                AddTests(CStr(DgwTests.Rows(0).Cells(0).Value))
                updateTotal()
                If mdiform.AutoRecieve.ToLower = "yes" Then
                    txtAdv.Text = FormatNumber((CDbl(TxtTotal.Text) - Val(TxtDiscount.Text.Replace(",", ""))), 2)
                    updateBalance()
                End If
                TxtTests.Text = ""
                DgwTests.Visible = False
                TestChanged = True
                ' Places the search box under the new last row and gives it focus.
                ReposTestText(DGW1.Rows(DGW1.Rows.Count - 1).Index)
            End If
        ElseIf e.KeyCode = Keys.Down Then
            If DgwTests.Visible = True Then
                DgwTests.Select()
                ' Down moves into the list with the first match selected, where DgwTests_KeyDown
                ' handles Enter and Escape.
                DgwTests.Rows(0).Selected = True
            End If
        ElseIf e.KeyCode = Keys.Up Then

            cbodr.Focus()

        ElseIf e.KeyCode = Keys.Escape Then

            DgwTests.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Each key release searches again, so the list follows the typed text.
    ''' </summary>
    Private Sub TxtTests_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtTests.KeyUp

        If e.KeyCode = Keys.Down Then

            ' A Down release just after focus came from DGW1 only clears the flag. Any other Down
            ' release searches with the current text.
            If CameFromUP = False Then
                SearchTestsNGroups(TxtTests.Text)
            Else
                CameFromUP = False
            End If
        ElseIf Len(TxtTests.Text) > 0 Then
            SearchTestsNGroups(TxtTests.Text)
        Else
            DgwTests.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' A double-click adds the clicked item, the same way Enter does in the list.
    ''' </summary>
    Private Sub DgwTests_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DgwTests.CellDoubleClick
        AddTests(CStr(DgwTests.CurrentRow.Cells(0).Value))
        updateTotal()
        If mdiform.AutoRecieve.ToLower = "yes" Then
            txtAdv.Text = FormatNumber((CDbl(TxtTotal.Text) - Val(TxtDiscount.Text.Replace(",", ""))), 2)
            updateBalance()
        End If
        TxtTests.Text = ""
        DgwTests.Visible = False
        TestChanged = True


        ReposTestText(DGW1.Rows(DGW1.Rows.Count - 1).Index)
    End Sub
    ''' <summary>
    ''' Moves the search box so it sits like an entry line under row iRowIndex. The grid needs at
    ''' least one row here.
    ''' </summary>
    Private Sub ReposTestText(ByVal iRowIndex As Integer)
        Dim l As Integer = 0
        Dim T As Integer = 0
        Dim W As Integer = 0
        Dim H As Integer = 0
        Dim R As Rectangle
        R = DGW1.GetCellDisplayRectangle(1, iRowIndex, False)
        ' The box is placed 21 pixels below the row's serial cell, in form coordinates. With R.Y
        ' 100 and DGW1.Top 150 it lands at 271; once R.Y passes 260 it is fixed at 489.
        T = R.Y + DGW1.Top + 21
        If R.Y > 260 Then
            T = 489
        End If
        l = R.X + DGW1.Left

        W = TxtTests.Width
        H = TxtTests.Height

        ' The grid is scrolled to its last row only after the cell rectangle has been read.
        DGW1.FirstDisplayedScrollingRowIndex = DGW1.RowCount - 1
        With TxtTests
            .SetBounds(l, T, W, H)
            .Focus()
        End With

    End Sub
    ''' <summary>
    ''' Returns True if any row's name column exactly equals TestName. It checks every row without
    ''' stopping at the first match.
    ''' </summary>
    Public Function FindDuplicateTests(ByVal TestName As String) As Boolean
        FindDuplicateTests = False

        For i = 0 To DGW1.Rows.Count - 1
            If TestName = DGW1.Rows(i).Cells(2).Value Then FindDuplicateTests = True

        Next
        Return FindDuplicateTests
    End Function
    Private Sub DgwTests_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DgwTests.KeyDown

        If e.KeyCode = Keys.Escape Then
            DgwTests.Visible = False

            TxtTests.Text = ""
            ' Escape closes the list and clears the text. Focus returns to the search box, placed
            ' under the last row when there are rows.
            If DGW1.Rows.Count > 0 Then
                ReposTestText(DGW1.Rows(DGW1.Rows.Count - 1).Index)
            Else
                TxtTests.Focus()
            End If
        End If

        If e.KeyCode = Keys.Enter Then
            ' Enter adds the highlighted item, the same way a double-click does.
            AddTests(CStr(DgwTests.CurrentRow.Cells(0).Value))
            updateTotal()
            If mdiform.AutoRecieve.ToLower = "yes" Then
                txtAdv.Text = FormatNumber((CDbl(TxtTotal.Text) - Val(TxtDiscount.Text.Replace(",", ""))), 2)
                updateBalance()
            End If
            TxtTests.Text = ""
            DgwTests.Visible = False
            TestChanged = True

            ReposTestText(DGW1.Rows(DGW1.Rows.Count - 1).Index)

        End If
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GrpHistory.Enter, DgwTests.LostFocus, txtIP.TextChanged


    End Sub
    Private Sub DgPAY_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick

    End Sub


    ''' <summary>
    ''' Selecting the whole text lets new typing replace the old discount.
    ''' </summary>
    Private Sub TxtDiscount_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtDiscount.Enter
        TxtDiscount.SelectAll()


    End Sub
    Private Sub TxtDiscount_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtDiscount.KeyDown


        If e.KeyCode = Keys.Enter Then

            txtAdv.Focus()


        ElseIf e.KeyCode = Keys.Up Then
            TxtTests.Focus()

        End If
    End Sub

    Private Sub TxtDiscount_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtDiscount.KeyPress

        ' Typing P turns the number already typed into a percentage of the total, rounded down to
        ' a multiple of ten. With a total of 1,250.00 and "15" typed: 1250*15/100 = 187.5, /10 =
        ' 18.75, floor gives 18, and *10 gives 180.
        If CStr(e.KeyChar) = "P" Or CStr(e.KeyChar) = "p" Then
            TxtDiscount.Text = Math.Floor(Val(TxtTotal.Text.Replace(",", "")) * Val(TxtDiscount.Text) / 100 / 10) * 10
            txtAdv.Focus()
        End If
        ' The P itself, the decimal point and every other non-digit key are dropped, so only whole
        ' numbers can be typed.
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then


            e.Handled = True
        End If

    End Sub

    Private Sub TxtDiscount_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtDiscount.Leave
        If IsNumeric(TxtDiscount.Text) Then
            TxtDiscount.Text = FormatNumber(CDbl(TxtDiscount.Text), 2)
        End If
    End Sub

    Private Sub TxtDiscount_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TxtDiscount.MouseClick
        TxtDiscount.SelectAll()
    End Sub


    Private Sub TxtDiscount_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtDiscount.TextChanged
        ' In auto-receive mode a non-zero discount resets the paid amount to total minus discount.
        ' The balance is refreshed whatever the mode.
        If mdiform.AutoRecieve.ToLower = "yes" Then
            If Val(TxtDiscount.Text) <> 0 Then
                txtAdv.Text = FormatNumber((CDbl(TxtTotal.Text) - CDbl(TxtDiscount.Text)), 2)
            End If
        End If
        updateBalance()
    End Sub

    Private Sub TxtTotal_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtTotal.Leave
        If IsNumeric(TxtTotal.Text) Then TxtTotal.Text = FormatNumber(CDbl(TxtTotal.Text), 2)
    End Sub

    Private Sub TxtBalance_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtBalance.Leave
        If IsNumeric(TxtBalance.Text) Then TxtBalance.Text = FormatNumber(CDbl(TxtBalance.Text), 2)
    End Sub

    Private Sub txtAdv_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtAdv.KeyDown
        If e.KeyCode = Keys.Enter Then
            btnSaveBill.Focus()
        ElseIf e.KeyCode = Keys.Up Then
            TxtDiscount.Focus()
        End If
    End Sub

    Private Sub txtAdv_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAdv.Leave
        If IsNumeric(txtAdv.Text) Then txtAdv.Text = FormatNumber(CDbl(txtAdv.Text), 2)
    End Sub

    Private Sub txtAdv_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtAdv.TextChanged
        ' updateBalance reads the paid amount as a number, so a box left empty while typing waits.
        If IsNumeric(txtAdv.Text) Then updateBalance()
    End Sub

    Private Sub DGW1_CellLeave(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DGW1.CellLeave

        ' Only the rate column is reformatted, but the totals are recomputed whenever any cell is
        ' left.
        If DGW1.CurrentCell.ColumnIndex = 3 And DGW1.CurrentCell.RowIndex < DGW1.RowCount Then

            DGW1.CurrentCell.Value = FormatNumber(CDbl(DGW1.CurrentCell.Value), 2)

        End If

        updateTotal()
        updateBalance()
    End Sub


    Private Sub btnSaveBill_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveBill.Click
        ' For a customer not marked OldUser, the ID and bill number are cleared so that they come
        ' from the customer save.
        If Not OldUser Then
            CusID.Text = ""
            TxtBill.Text = ""
        End If


        ' A doctor is required; the box turns red and gets focus if it is empty.
        If Trim(cbodr.Text) = "" Then
            MsgBox("Please Select Referred Doctor Name")

            cbodr.BackColor = Color.Red
            cbodr.Focus()

            Exit Sub
        End If
        ' A positive discount needs a reason. It is asked for once and kept in DiscountReason, and
        ' an empty answer stops the save. A zero discount clears any earlier reason.
        If Val(TxtDiscount.Text.Replace(",", "")) > 0 Then
            If DiscountReason = "" Then
                DiscountReason = InputBox("You Must Enter The Reason for Discount", "Enter Discount Reasons")
                If DiscountReason = "" Then Exit Sub
            End If
        Else
            DiscountReason = ""
        End If

        ' The button caption decides whether the customer is saved first through BtnSave. The bill
        ' goes ahead only if CusID is filled afterwards; otherwise nothing more happens.
        If BtnSave.Text = "&Save Customer" Then
            BtnSave.PerformClick()
            ' The log gets code 119 after the customer save and code 121 after the bill save, with
            ' the technician name cut to 10 characters.
            mdiform.UpdateLog(Mid(mdiform.Technician, 1, 10), mdiform.TechID, 119)

            If Not CusID.Text = "" Then
                If DGW1.RowCount > 0 Then

                    TOrder = 0
                    SaveBILL("NewBill")
                    mdiform.UpdateLog(Mid(mdiform.Technician, 1, 10), mdiform.TechID, 121)
                    ' TxtBill now shows the new number, which PrintBarcode reads.
                    TxtBill.Text = NewBillNo

                    ' Sticker printing is offered only when LicExpired is "0" and Features is "3"
                    ' or "4".
                    If (mdiform.LicExpired = "0" And mdiform.Features = "3") Or (mdiform.LicExpired = "0" And mdiform.Features = "4") Then


                        If mdiform.BarcodePrinting = "yes" Then

                            Dim a
                            a = InputBox("How many Stickers needed to print?", "Print Sample Barcode", "0")
                            ' An answer of "0" skips printing, and counts of 6 or more are
                            ' ignored. Text that is not a number gives Val 0, and PrintBarcode
                            ' then sends nothing.
                            If Not Trim(a) = "0" And Val(a) < 6 Then PrintBarcode(Val(a))

                        End If
                    End If
                    ' With chkBill unchecked the bill prints twice; with it checked it prints
                    ' once.
                    If ChkPrint.Checked = True Then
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
                    If mdiform.AutoSendSMS = "yes" Then
                        If Not CusMob.Text = "" Then
                            mdiform.SMSType = "THANKS"
                            ' The SMS form gets ActBillNumber, which SaveBILL sets only after all
                            ' of its inserts have run.
                            SMSStatus.SMSBillNo = ActBillNumber
                            SMSStatus.Show()
                        End If
                    End If

                    ' Clears the grid and money boxes for the next bill, then loads the next
                    ' customer number and refreshes the tree.
                    DGW1.Rows.Clear()
                    TxtTests.Left = 72
                    TxtTests.Top = 245
                    txtAdv.Text = "0.00"
                    TxtBill.Text = ""
                    TxtTotal.Text = "0.00"
                    TxtDiscount.Text = "0.00"
                    GTotal.Text = "0.00"
                    TxtBalance.Text = "0.00"
                    clear()
                    LoadNextCIDNumber()
                    mdiform.PopulateTree()
                Else

                    MsgBox("No Tests Selected")
                    TxtTests.Focus()
                    Exit Sub
                End If

            End If
        Else
            ' The customer is already saved, so the same bill steps run without the customer save
            ' or the 119 log entry.
            If Not CusID.Text = "" Then
                If DGW1.RowCount > 0 Then

                    TOrder = 0
                    SaveBILL("NewBill")
                    mdiform.UpdateLog(Mid(mdiform.Technician, 1, 10), mdiform.TechID, 121)
                    TxtBill.Text = NewBillNo

                    If (mdiform.LicExpired = "0" And mdiform.Features = "3") Or (mdiform.LicExpired = "0" And mdiform.Features = "4") Then


                        If mdiform.BarcodePrinting = "yes" Then

                            Dim a
                            a = InputBox("How many Stickers needed to print?", "Print Sample Barcode", "0")
                            If Not Trim(a) = "0" And Val(a) < 6 Then PrintBarcode(Val(a))
                        End If
                    End If
                    If ChkPrint.Checked = True Then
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
                    If mdiform.AutoSendSMS = "yes" Then
                        If Not CusMob.Text = "" Then
                            mdiform.SMSType = "THANKS"
                            SMSStatus.SMSBillNo = ActBillNumber
                            SMSStatus.Show()
                        End If
                    End If

                    DGW1.Rows.Clear()
                    TxtTests.Left = 72
                    TxtTests.Top = 245
                    txtAdv.Text = "0.00"
                    TxtBill.Text = ""
                    TxtTotal.Text = "0.00"
                    TxtDiscount.Text = "0.00"
                    GTotal.Text = "0.00"
                    TxtBalance.Text = "0.00"
                    clear()
                    LoadNextCIDNumber()
                    mdiform.PopulateTree()
                Else

                    MsgBox("No Tests Selected")
                    TxtTests.Focus()
                    Exit Sub
                End If

            End If
        End If


    End Sub

    ''' <summary>
    ''' Saves the screen as a new clinic bill: the bill row, one item row per grid line and the
    ''' first receipt. A bill with nothing left to pay is stored as paid ("1"), otherwise "0".
    ''' </summary>
    Private Sub SaveBILL(ByVal Mode As String)
        Dim Status As String = "0"
        ' The text is compared exactly, so only a balance shown as "0.00" counts as paid; "-50.00"
        ' stays "0".
        If TxtBalance.Text = "0.00" Then Status = "1"
        TestsToRequest = ""
        Try
            cn.Open()
            ' The next bill number is the highest stored number plus one, and the first bill gets
            ' 100001. The read and the insert are separate statements on the same connection.
            Dim cmd As New MySqlCommand("SELECT ifnull(max(`BillNo`)+1,100001) FROM `" & mdiform.ClientID & "`.`clinic_bill`", cn)
            NewBillNo = cmd.ExecuteScalar().ToString

            cmd = New MySqlCommand("INSERT INTO `" & mdiform.ClientID & "`.`clinic_bill`(`BillNo`,`cID`,`Date`,`Doctor`,`Amount`,`Discount`,`Status`,`Executive`,`Notes`) VALUES(@BillNo,@cID,@Date,@Doctor,@Amount,@Discount,@Status,@Executive,@Notes)", cn)
            cmd.Parameters.AddWithValue("@BillNo", NewBillNo)
            cmd.Parameters.AddWithValue("@cID", CusID.Text)
            ' The bill keeps the date and time, while the receipt further down stores only the day
            ' as yyyy-MM-dd.
            cmd.Parameters.AddWithValue("@Date", Now)
            cmd.Parameters.AddWithValue("@Doctor", cbodr.Text)
            cmd.Parameters.AddWithValue("@Amount", CDec(TxtTotal.Text))
            cmd.Parameters.AddWithValue("@Discount", CDec(TxtDiscount.Text))
            cmd.Parameters.AddWithValue("@Status", Status)
            cmd.Parameters.AddWithValue("@Executive", mdiform.TechID)
            ' Concatenating with "" makes sure a string is passed even when DiscountReason is
            ' Nothing.
            cmd.Parameters.AddWithValue("@Notes", "" & DiscountReason)
            cmd.ExecuteNonQuery()

            For i As Integer = 0 To DGW1.Rows.Count - 1
                ' The section comes from the item master, so statements can split scan and x-ray.
                cmd = New MySqlCommand("INSERT INTO `" & mdiform.ClientID & "`.`clinic_bill_items`(`BillNo`,`ItemID`,`Name`,`Rate`,`Section`) VALUES(@BillNo,@ItemID,@Name,@Rate,(SELECT `Section` FROM `" & mdiform.ClientID & "`.`clinicitems` WHERE `ID` = @ItemID))", cn)
                cmd.Parameters.AddWithValue("@BillNo", NewBillNo)
                cmd.Parameters.AddWithValue("@ItemID", DGW1.Rows(i).Cells(0).Value)
                cmd.Parameters.AddWithValue("@Name", DGW1.Rows(i).Cells(2).Value)
                cmd.Parameters.AddWithValue("@Rate", CDec(DGW1.Rows(i).Cells(3).Value))
                cmd.ExecuteNonQuery()
                ' Builds a "Name^T" entry for each item, joined by "|": items CBC and ESR give
                ' "CBC^T|ESR^T".
                If TestsToRequest = "" Then TestsToRequest = DGW1.Rows(i).Cells(2).Value & "^T" Else TestsToRequest = TestsToRequest & "|" & DGW1.Rows(i).Cells(2).Value & "^T"
            Next

            cmd = New MySqlCommand("INSERT INTO `" & mdiform.ClientID & "`.`clinic_billreceipt`(`Date`,`Tech`,`cID`,`Amount`,`Discount`,`Recieved`,`Balance`,`BillNo`) VALUES(@Date,@Tech,@cID,@Amount,@Discount,@Recieved,@Balance,@BillNo)", cn)
            cmd.Parameters.AddWithValue("@Date", Format(Now, "yyyy-MM-dd"))
            cmd.Parameters.AddWithValue("@Tech", mdiform.TechID)
            cmd.Parameters.AddWithValue("@cID", CusID.Text)
            cmd.Parameters.AddWithValue("@Amount", CDec(TxtTotal.Text))
            cmd.Parameters.AddWithValue("@Discount", CDec(TxtDiscount.Text))
            cmd.Parameters.AddWithValue("@Recieved", CDec(txtAdv.Text))
            cmd.Parameters.AddWithValue("@Balance", CDec(TxtBalance.Text))
            cmd.Parameters.AddWithValue("@BillNo", NewBillNo)
            cmd.ExecuteNonQuery()
            ' ActBillNumber changes only when every statement before it has succeeded. After a
            ' MySQL error it keeps its earlier value.
            ActBillNumber = NewBillNo
            cn.Close()
        Catch myerror As MySqlException
            ' The error is shown in a message box, and the method returns normally to
            ' btnSaveBill_Click.
            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)
        Finally
            cn.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Sends sCount sample stickers (TSPL) of the new bill to the barcode printer.
    ''' </summary>
    Private Sub PrintBarcode(ByVal sCount As Integer)
        ' Sex is "Female" unless the male option is checked.
        Dim Sex As String = "Female"
        If male.Checked Then Sex = "Male"
        Dim sSample As New System.Text.StringBuilder()
        ' These are TSPL commands: the label size in inches, the print direction and a buffer
        ' clear.
        sSample.AppendLine("SIZE 2, 1.03")
        sSample.AppendLine("DIRECTION 1")
        sSample.AppendLine("CLS")
        sSample.AppendLine("TEXT 15,50,""3"",0,1,1,""" & CusTitle.Text & CusName.Text & """")
        sSample.AppendLine("TEXT 15,80,""2"",0,1,1,""" & Trim(CusAge.Text & "Yrs " & CusMonth.Text) & "/" & Sex & """")
        ' Code 128 barcode of the bill number, with the same number printed below it as the SID.
        sSample.AppendLine("BARCODE 40,105,""128"",60,0,0,3.6,1,""" & Trim(TxtBill.Text) & """")
        sSample.AppendLine("TEXT 15,180,""3"",0,1,1,""SID : " & Trim(TxtBill.Text) & """")
        ' Str puts a leading space before a positive number, so three copies give "PRINT 3".
        sSample.AppendLine("PRINT" & Str(sCount))
        If sCount > 0 Then
            Try
                ' Any exception while sending is reported as the printer not being found.
                RawPrinter.SendToPrinter("zebra printing", sSample.ToString(), mdiform.BcodePrinter)
            Catch ex As Exception
                MsgBox("The Selected Printer " & mdiform.BcodePrinter & " Not Find", MsgBoxStyle.Critical)
            End Try
        End If
    End Sub

End Class
