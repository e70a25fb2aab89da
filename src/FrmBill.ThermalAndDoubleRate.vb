' Draws two printed layouts of the current bill from the form's labels, text boxes and grid: a
' narrow receipt for a roll printer and a full-page boxed bill with rate, discount and amount
' columns. Each PrintPage handler draws only when ActBillNumber is non-empty. Both take the lab
' header text and the field captions from mdiform. Test rows come from DGW1, starting at the
' shared StartTest index. The full-page handler advances StartTest and asks for more pages when
' rows remain, while the receipt handler prints every remaining row in one pass.
Imports System.Drawing.Printing
Partial Public Class FrmBill
    Inherits System.Windows.Forms.Form


    Private Sub PrintThermalBill_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintThermalBill.PrintPage
        If ActBillNumber <> "" Then
            ' The receipt always starts at the top, whatever tMargin was left at by an earlier
            ' print.
            tMargin = 0
            Dim LN() As String
            Dim i As Integer
            Dim HX As Single
            Dim LineHt As String
            Dim AddressLine As String
            Dim TotHt As Integer
            Dim j As Integer
            Dim MA() As String

            ' The lab name may hold several lines separated by "|". Each piece is centred on its
            ' own and 25 units apart; address pieces are 15 apart.
            LN = mdiform.LabName.Split("|")
            For i = 0 To LN.Length - 1
                LineHt = LN(i)
                ' Centring subtracts half the measured width from 140. A name 100 wide gives HX =
                ' 140 - 50 = 90.
                HX = 140 - CSng((e.Graphics.MeasureString(LineHt, NFont)).Width / 2)
                e.Graphics.DrawString(LineHt, NFont, Brushes.Black, HX, tMargin)
                tMargin = tMargin + 25
            Next

            MA = mdiform.LabAddress.Split("|")
            For j = 0 To MA.Length - 1
                AddressLine = MA(j)
                HX = 140 - CSng((e.Graphics.MeasureString(AddressLine, pFont)).Width / 2)
                e.Graphics.DrawString(AddressLine, pFont, Brushes.Black, HX, tMargin)
                tMargin = tMargin + 15
            Next

            HX = 140 - CSng((e.Graphics.MeasureString(mdiform.LabTel, pFont)).Width / 2)
            e.Graphics.DrawString(mdiform.LabTel, pFont, Brushes.Black, HX, tMargin)
            tMargin = tMargin + 25

            e.Graphics.DrawLine(Pens.Black, 0, tMargin, 300, tMargin)
            tMargin = tMargin + 5

            e.Graphics.DrawString(mdiform.BillNo, pFont, Brushes.Black, 0, tMargin)
            e.Graphics.DrawString(": ", pFont, Brushes.Black, 60, tMargin)
            e.Graphics.DrawString(ActBillNumber, bFont, Brushes.Black, 66, tMargin)
            e.Graphics.DrawString(LblDate.Text, sFont, Brushes.Black, 160, tMargin)
            tMargin = tMargin + 20
            e.Graphics.DrawString(mdiform.PName, pFont, Brushes.Black, 0, tMargin)
            e.Graphics.DrawString(": ", pFont, Brushes.Black, 60, tMargin)
            ' Longer name-and-age strings (over 26 characters) switch to sbFont and drop 2 units,
            ' so they fit beside the caption at x = 66.
            If Len(LblName.Text + " (" + LblAge.Text + ")") > 26 Then
                e.Graphics.DrawString(LblName.Text + " (" + LblAge.Text + ")", sbFont, Brushes.Black, 66, tMargin + 2)
            Else
                e.Graphics.DrawString(LblName.Text + " (" + LblAge.Text + ")", bFont, Brushes.Black, 66, tMargin)
            End If
            ' The phone row appears only when a phone number is shown, and only then does it take
            ' up another 20 units.
            If LblPhone.Text <> "" Then
                tMargin = tMargin + 20
                e.Graphics.DrawString(mdiform.Phone, pFont, Brushes.Black, 0, tMargin)
                e.Graphics.DrawString(": ", pFont, Brushes.Black, 60, tMargin)
                e.Graphics.DrawString(LblPhone.Text, bFont, Brushes.Black, 66, tMargin)
            End If

            tMargin = tMargin + 20
            e.Graphics.DrawString(mdiform.RefBy, pFont, Brushes.Black, 0, tMargin)
            e.Graphics.DrawString(": ", pFont, Brushes.Black, 60, tMargin)
            ' A referring doctor's name over 26 characters is drawn in sFont, 2 units lower, as
            ' with the patient name.
            If Len(cbodr.Text) > 26 Then
                e.Graphics.DrawString(cbodr.Text, sFont, Brushes.Black, 66, tMargin + 2)
            Else
                e.Graphics.DrawString(cbodr.Text, pFont, Brushes.Black, 66, tMargin)
            End If

            tMargin = tMargin + 20
            e.Graphics.DrawLine(Pens.Black, 0, tMargin, 300, tMargin)
            tMargin = tMargin + 5

            e.Graphics.DrawString(mdiform.TestName, bFont, Brushes.Black, 0, tMargin)
            e.Graphics.DrawString("RATE", bFont, Brushes.Black, 230, tMargin)

            tMargin = tMargin + 25
            e.Graphics.DrawLine(Pens.Black, 0, tMargin, 300, tMargin)

            Dim count, y As Integer
            Dim X As Integer

            count = 0
            ' y starts 20 above the line under the heading and gains TotHt before each row. With
            ' tMargin = 200 the first row sits at 205, the next at 230.
            y = tMargin - 20
            TotHt = 25

            ' No page break is requested here, so every row from StartTest to the end of the grid
            ' goes on this one page.
            For X = StartTest To DGW1.RowCount - 1
                y = y + TotHt
                ' Column 2 holds the test name, and names over 30 characters use sFont. Column 3
                ' is right-aligned so it ends at x = 280.
                If Len(DGW1.Rows(X).Cells(2).Value) > 30 Then
                    e.Graphics.DrawString(DGW1.Rows(X).Cells(2).Value, sFont, Brushes.Black, 0, y + 2)
                Else
                    e.Graphics.DrawString(DGW1.Rows(X).Cells(2).Value, pFont, Brushes.Black, 0, y)
                End If
                e.Graphics.DrawString(DGW1.Rows(X).Cells(3).Value, pFont, Brushes.Black, 280 - (e.Graphics.MeasureString(DGW1.Rows(X).Cells(3).Value, pFont)).Width, y)
            Next
            ' The extra 15 units leave a gap below the last row before the separator.
            y = y + TotHt + 15
            e.Graphics.DrawLine(Pens.Black, 0, y, 300, y)
            y = y + 5


            e.Graphics.DrawString(mdiform.Total, bFont, Brushes.Black, 80, y)
            e.Graphics.DrawString(TxtTotal.Text, bFont, Brushes.Black, 280 - (e.Graphics.MeasureString(TxtTotal.Text, bFont)).Width, y)
            ' Val gives 0 for empty or non-numeric text, so a blank discount takes the Else
            ' branch. That branch prints only advance and balance and moves y by 60 instead of
            ' 100.
            If Val(TxtDiscount.Text) > 0 Then
                e.Graphics.DrawString(mdiform.Discount, bFont, Brushes.Black, 80, y + 20)
                e.Graphics.DrawString(TxtDiscount.Text, bFont, Brushes.Black, 280 - (e.Graphics.MeasureString(TxtDiscount.Text, bFont)).Width, y + 20)
                e.Graphics.DrawString(mdiform.GTotal, bFont, Brushes.Black, 80, y + 40)
                e.Graphics.DrawString(Gtotal.Text, bFont, Brushes.Black, 280 - (e.Graphics.MeasureString(Gtotal.Text, bFont)).Width, y + 40)
                e.Graphics.DrawString(mdiform.Advance, bFont, Brushes.Black, 80, y + 60)
                e.Graphics.DrawString(txtAdv.Text, bFont, Brushes.Black, 280 - (e.Graphics.MeasureString(txtAdv.Text, bFont)).Width, y + 60)
                e.Graphics.DrawString(mdiform.Balance, bFont, Brushes.Black, 80, y + 80)
                e.Graphics.DrawString(TxtBalance.Text, bFont, Brushes.Black, 280 - (e.Graphics.MeasureString(TxtBalance.Text, bFont)).Width, y + 80)
                y = y + 100
            Else
                e.Graphics.DrawString(mdiform.Advance, bFont, Brushes.Black, 80, y + 20)
                e.Graphics.DrawString(txtAdv.Text, bFont, Brushes.Black, 280 - (e.Graphics.MeasureString(txtAdv.Text, bFont)).Width, y + 20)
                e.Graphics.DrawString(mdiform.Balance, bFont, Brushes.Black, 80, y + 40)
                e.Graphics.DrawString(TxtBalance.Text, bFont, Brushes.Black, 280 - (e.Graphics.MeasureString(TxtBalance.Text, bFont)).Width, y + 40)
                y = y + 60
            End If

            ' The setting is lowercased first, so "Yes" or "YES" also prints the technician. The
            ' name sits 15 units above the closing line.
            If mdiform.PrintTechInBill.ToLower = "yes" Then            ' When technician print for signature
                e.Graphics.DrawString(mdiform.Technician, sFont, Brushes.Black, 0, y - 15)
            End If

            e.Graphics.DrawLine(Pens.Black, 0, y, 300, y)
            ' Every coordinate above uses the unit the Graphics object had on entry. The switch to
            ' inches comes only after the last draw.
            e.Graphics.PageUnit = GraphicsUnit.Inch
        End If

    End Sub

    ''' <summary>
    ''' Unlike the receipt, this layout does not reset tMargin; the header, patient box and column
    ''' captions are offset from its current value. The row area ends at a fixed y = 460, and the
    ''' totals and timing line use fixed positions below it.
    ''' </summary>
    Private Sub PrintBillDoubleRate_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintBillDoubleRate.PrintPage
        If ActBillNumber <> "" Then
            Dim X As Single
            ' The header lines are centred on the page width. On a page 850 wide, a name 300 wide
            ' starts at 425 - 150 = 275.
            X = e.PageBounds.Width / 2 - (e.Graphics.MeasureString(mdiform.LabName, hFont)).Width / 2
            e.Graphics.DrawString(mdiform.LabName, hFont, Brushes.Black, X, tMargin)

            X = e.PageBounds.Width / 2 - (e.Graphics.MeasureString(mdiform.LabAddress, pFont)).Width / 2
            e.Graphics.DrawString(mdiform.LabAddress, pFont, Brushes.Black, X, tMargin + 25)
            X = e.PageBounds.Width / 2 - (e.Graphics.MeasureString(mdiform.LabTel, pFont)).Width / 2
            e.Graphics.DrawString(mdiform.LabTel, pFont, Brushes.Black, X, tMargin + 45)

            Dim y, TotHt, count, i As Integer


            ' The box runs from x = 40 to 770. The column lines below split it into SID, test
            ' name, rate, discount and amount.
            e.Graphics.DrawRectangle(Pens.Black, 40, tMargin + 70, 730, 450)

            e.Graphics.DrawString("ID NO ", pFont, Brushes.Black, 60, tMargin + 80)
            e.Graphics.DrawString(mdiform.PName, pFont, Brushes.Black, 60, tMargin + 100)
            e.Graphics.DrawString("Ref. Dr.", pFont, Brushes.Black, 60, tMargin + 120)

            e.Graphics.DrawString(":  " + ActBillNumber, bFont, Brushes.Black, 140, tMargin + 80)
            e.Graphics.DrawString(":  " + LblName.Text, bFont, Brushes.Black, 140, tMargin + 100)
            e.Graphics.DrawString(":  " + cbodr.Text, pFont, Brushes.Black, 140, tMargin + 120)

            e.Graphics.DrawString("Date & Time", pFont, Brushes.Black, 480, tMargin + 80)
            e.Graphics.DrawString(":  " + LblDate.Text, pFont, Brushes.Black, 580, tMargin + 80)
            e.Graphics.DrawString(mdiform.AgeSex, pFont, Brushes.Black, 480, tMargin + 100)
            e.Graphics.DrawString(":  " + LblAge.Text, pFont, Brushes.Black, 580, tMargin + 100)
            e.Graphics.DrawString("PID NO", pFont, Brushes.Black, 480, tMargin + 120)
            e.Graphics.DrawString(":  " + LblCid.Text, pFont, Brushes.Black, 580, tMargin + 120)

            e.Graphics.DrawLine(Pens.Black, 40, tMargin + 140, 770, tMargin + 140)
            e.Graphics.DrawString(mdiform.SIDNo, bFont, Brushes.Black, 55, tMargin + 145)
            ' The vertical column lines start under the captions and stop at the fixed y = 460,
            ' where the bottom line of the row area is drawn.
            e.Graphics.DrawLine(Pens.Black, 100, tMargin + 140, 100, 460)
            e.Graphics.DrawString(mdiform.TestName, bFont, Brushes.Black, 120, tMargin + 145)
            e.Graphics.DrawLine(Pens.Black, 510, tMargin + 140, 510, 460)
            e.Graphics.DrawString("Rate", bFont, Brushes.Black, 520, tMargin + 145)
            e.Graphics.DrawLine(Pens.Black, 590, tMargin + 140, 590, 460)
            e.Graphics.DrawString(mdiform.Discount, bFont, Brushes.Black, 600, tMargin + 145)
            e.Graphics.DrawLine(Pens.Black, 680, tMargin + 140, 680, 460)
            e.Graphics.DrawString(mdiform.Amount, bFont, Brushes.Black, 690, tMargin + 145)

            e.Graphics.DrawLine(Pens.Black, 40, tMargin + 170, 770, tMargin + 170)

            X = e.PageBounds.Width / 2 - (e.Graphics.MeasureString(mdiform.LabTime, bFont)).Width / 2
            ' The lab timing line is always centred at y = 540, just below the box.
            e.Graphics.DrawString(mdiform.LabTime, bFont, Brushes.Black, X, 540)
            ' y is moved down by TotHt before each row is drawn. With 8 rows TotHt is 18, so the
            ' first row lands at tMargin + 178.
            y = tMargin + 160
            ' Row spacing shrinks as the test list grows. Exactly 10 rows, and more than 16,
            ' fall to the Else value of 15.
            If DGW1.RowCount < 6 Then
                TotHt = 25
            ElseIf DGW1.RowCount >= 6 And DGW1.RowCount < 10 Then
                TotHt = 18
            ElseIf DGW1.RowCount > 10 And DGW1.RowCount < 17 Then
                TotHt = 15
            Else
                TotHt = 15
            End If

            count = 0

            ' The loop starts at StartTest, so a continuation page picks up after the last row
            ' printed. With StartTest 0 and 20 rows, rows 0–16 fill page one and rows 17–19 go on
            ' page two.
            For i = StartTest To DGW1.RowCount - 1
                count += 1
                y = y + TotHt
                e.Graphics.DrawString(DGW1.Rows(i).Cells(1).Value, pFont, Brushes.Black, 60, y)
                e.Graphics.DrawString(DGW1.Rows(i).Cells(2).Value, pFont, Brushes.Black, 130, y)
                ' Column 4 is drawn in the Rate column, ending at x = 580, and column 3 in the
                ' Amount column, ending at x = 760. The Discount column shows their difference
                ' with two decimals. A rate of 500 and an amount of 450 print as 50.00, ending at
                ' x = 670.
                e.Graphics.DrawString(DGW1.Rows(i).Cells(3).Value, pFont, Brushes.Black, 760 - (e.Graphics.MeasureString(DGW1.Rows(i).Cells(3).Value, pFont)).Width, y)
                e.Graphics.DrawString(FormatNumber(DGW1.Rows(i).Cells(4).Value - DGW1.Rows(i).Cells(3).Value, 2), pFont, Brushes.Black, 670 - (e.Graphics.MeasureString(FormatNumber(DGW1.Rows(i).Cells(4).Value - DGW1.Rows(i).Cells(3).Value, 2), pFont)).Width, y)
                e.Graphics.DrawString(DGW1.Rows(i).Cells(4).Value, pFont, Brushes.Black, 580 - (e.Graphics.MeasureString(DGW1.Rows(i).Cells(4).Value, pFont)).Width, y)

                ' After the 17th row on a page, if rows remain, the position after it is saved and another page is
                ' requested. The header, box and totals below are still drawn on every page.
                If count > 16 And i < DGW1.RowCount - 1 Then
                    count = 0
                    ' StartTest is a form field, so the next PrintPage call for this document
                    ' reads the saved position.
                    StartTest = i + 1
                    e.HasMorePages = True
                    Exit For
                End If
            Next

            ' Totals are placed from fixed y = 470, whatever the number of rows drawn.
            e.Graphics.DrawLine(Pens.Black, 40, 460, 770, 460)
            y = 470
            e.Graphics.DrawString(mdiform.Total, bFont, Brushes.Black, 430, y)

            e.Graphics.DrawString(TxtTotal.Text, bFont, Brushes.Black, 750 - (e.Graphics.MeasureString(TxtTotal.Text, bFont)).Width, y)
            e.Graphics.DrawString(tMRate.Text, bFont, Brushes.Black, 580 - (e.Graphics.MeasureString(tMRate.Text, bFont)).Width, y)
            ' The two text values are subtracted as numbers. A rate total of 1200 and a bill total
            ' of 1000 print 200.00 under the Discount column.
            e.Graphics.DrawString(FormatNumber(tMRate.Text - TxtTotal.Text, 2), bFont, Brushes.Black, 670 - (e.Graphics.MeasureString(FormatNumber(tMRate.Text - TxtTotal.Text, 2), bFont)).Width, y)
            ' When a discount exists, its line and the grand total take the right-hand rows.
            ' Advance and balance then move to a left block at x = 150–360, set off by the two
            ' vertical lines at 260 and 380.
            If Val(TxtDiscount.Text) > 0 Then
                e.Graphics.DrawString("Special Discount", bFont, Brushes.Black, 540, y + 20)
                e.Graphics.DrawString(TxtDiscount.Text, bFont, Brushes.Black, 750 - (e.Graphics.MeasureString(TxtDiscount.Text, bFont)).Width, y + 20)
                e.Graphics.DrawString(mdiform.GTotal, bFont, Brushes.Black, 430, y + 40)
                e.Graphics.DrawString(Gtotal.Text, bFont, Brushes.Black, 750 - (e.Graphics.MeasureString(Gtotal.Text, bFont)).Width, y + 40)
                e.Graphics.DrawString(mdiform.Advance, bFont, Brushes.Black, 150, y + 20)
                e.Graphics.DrawString(txtAdv.Text, bFont, Brushes.Black, 360 - (e.Graphics.MeasureString(txtAdv.Text, bFont)).Width, y + 20)
                e.Graphics.DrawString(mdiform.Balance, bFont, Brushes.Black, 150, y + 40)
                e.Graphics.DrawString(TxtBalance.Text, bFont, Brushes.Black, 360 - (e.Graphics.MeasureString(TxtBalance.Text, bFont)).Width, y + 40)

                e.Graphics.DrawLine(Pens.Black, 260, 460, 260, 540)
                e.Graphics.DrawLine(Pens.Black, 380, 460, 380, 540)
            Else
                ' Without a discount, advance and balance take the rows under the total in the
                ' right-hand column.
                e.Graphics.DrawString(mdiform.Advance, bFont, Brushes.Black, 430, y + 20)
                e.Graphics.DrawString(txtAdv.Text, bFont, Brushes.Black, 750 - (e.Graphics.MeasureString(txtAdv.Text, bFont)).Width, y + 20)
                e.Graphics.DrawString(mdiform.Balance, bFont, Brushes.Black, 430, y + 40)
                e.Graphics.DrawString(TxtBalance.Text, bFont, Brushes.Black, 750 - (e.Graphics.MeasureString(TxtBalance.Text, bFont)).Width, y + 40)
            End If

            ' The technician line is drawn only when the setting reads "yes" in any case, 55 units
            ' below the totals start.
            If mdiform.PrintTechInBill.ToLower = "yes" Then
                e.Graphics.DrawString(mdiform.Technician, sFont, Brushes.Black, 40, y + 55)
            End If
            e.Graphics.PageUnit = GraphicsUnit.Inch
        End If

    End Sub

End Class
