Imports System.Drawing
Imports System.Drawing.Printing

Partial Public Class customer1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Draws the whole bill on one page, and only when ActBillNumber is set. All x positions assume
    ''' a 280-pixel-wide printable strip with its centre at 140.
    ''' </summary>
    Private Sub PrintThermalBill_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintThermalBill.PrintPage
        Dim Age As String
        ' When no bill number is set the handler draws nothing and leaves HasMorePages unset, so
        ' the job prints one blank page.
        If ActBillNumber <> "" Then
            Dim X As Single
            ' tMargin is a field, so it must be reset here or a reprint would start below the
            ' previous page's last line.
            tMargin = 0 'intial margin
            ' Each "|"-separated part of the lab name is its own centred line, 25 pixels apart.
            ' For example, a part 100 wide is drawn at X = 140 - 50 = 90.
            For Each line As String In mdiform.LabName.Split("|")
                ' Each part is measured in the same font it is drawn with, so the centring matches
                ' the printed width.
                Dim size As SizeF = e.Graphics.MeasureString(line, NFont)
                'center the line
                X = (280 / 2) - (size.Width / 2)
                e.Graphics.DrawString(line, NFont, Brushes.Black, X, tMargin)
                tMargin = tMargin + 25
            Next
            ' Address parts are centred the same way in pFont but only 15 pixels apart, so a
            ' multi-part address stays compact under the name.
            For Each line As String In mdiform.LabAddress.Split("|")
                Dim size As SizeF = e.Graphics.MeasureString(line, pFont)
                'center the line
                X = (280 / 2) - (size.Width / 2)
                e.Graphics.DrawString(line, pFont, Brushes.Black, X, tMargin)
                tMargin = tMargin + 15 ' move the margin downward 15 pixels
            Next
            ' The phone text is not split on "|", so it always takes a single centred line.
            Dim bsize As SizeF = e.Graphics.MeasureString(mdiform.LabTel, pFont)
            'center the line
            X = (280 / 2) - (bsize.Width / 2)
            e.Graphics.DrawString(mdiform.LabTel, pFont, Brushes.Black, X, tMargin)
            ' 25 below the phone line comes the rule, then a 5-pixel gap before the bill-number
            ' row. The rule runs to 300, slightly past the 280 strip.
            tMargin = tMargin + 25
            e.Graphics.DrawLine(Pens.Black, 0, tMargin, 300, tMargin)
            tMargin = tMargin + 5
            ' Labels sit at x=0, the colon at 60 and the value at 66, and the later rows keep
            ' these columns.
            e.Graphics.DrawString(mdiform.BillNo, pFont, Brushes.Black, 0, tMargin)
            e.Graphics.DrawString(": ", pFont, Brushes.Black, 60, tMargin)
            ' The bill number is in bFont, while the printed time sits on the same row further
            ' right at x=160.
            e.Graphics.DrawString(ActBillNumber, bFont, Brushes.Black, 66, tMargin)
            ' This stamps the time of printing, not the time the bill was saved.
            e.Graphics.DrawString(Format(Now(), "dd-MMM-yyyy hh:mm tt"), sFont, Brushes.Black, 160, tMargin)
            tMargin = tMargin + 20
            e.Graphics.DrawString(mdiform.PName, pFont, Brushes.Black, 0, tMargin)
            e.Graphics.DrawString(": ", pFont, Brushes.Black, 60, tMargin)
            Dim sex As String
            ' Only the male radio is tested, so any state other than male checked prints Female.
            If male.Checked = True Then
                sex = "Male"
            Else
                sex = "Female"
            End If
            ' The age shows only when it reads as a nonzero number, so "0" or text prints no
            ' years.
            If (Val(Trim(CusAge.Text)) <> 0) Then
                Age = Trim(CusAge.Text) & "Yrs"
            Else
                Age = ""
            End If
            Dim month As String
            ' The month text gets a leading space only when present. For example, age "5" and
            ' month "3" give "5Yrs" and " 3", so the label reads "Name (5Yrs 3/Male)".
            If (Trim(CusMonth.Text) <> "") Then
                month = " " & Trim(CusMonth.Text)
            Else
                month = ""
            End If
            ' Val of an empty or non-numeric age is 0, so a blank age also marks the patient as a
            ' child. This only ever sets IsChild to True and never clears it.
            If Val(CusAge.Text) <= 10 Then
                ' IsChild is a form field, so a value set by an earlier print stays True for later
                ' prints.
                Me.IsChild = True
            End If
            ' A label over 26 characters switches to sbFont, dropped 2 pixels, so the longer text
            ' still fits after the value column at 66.
            If Len(CusName.Text & " (" & Age & month & "/" & sex & ")") > 26 Then
                e.Graphics.DrawString(CusName.Text & " (" & Age & month & "/" & sex & ")", sbFont, Brushes.Black, 66, tMargin + 2)
            Else
                e.Graphics.DrawString(CusName.Text & " (" & Age & month & "/" & sex & ")", bFont, Brushes.Black, 66, tMargin)
            End If
            ' The phone row, and its extra 20 pixels, appear only when a mobile number is entered,
            ' so every later row moves up by 20 without one.
            If (CusMob.Text <> "") Then
                tMargin = tMargin + 20
                e.Graphics.DrawString(mdiform.Phone, pFont, Brushes.Black, 0, tMargin)
                e.Graphics.DrawString(": ", pFont, Brushes.Black, 60, tMargin)
                e.Graphics.DrawString(CusMob.Text, bFont, Brushes.Black, 66, tMargin)
            End If
            tMargin = tMargin + 20
            e.Graphics.DrawString(mdiform.RefBy, pFont, Brushes.Black, 0, tMargin)
            e.Graphics.DrawString(": ", pFont, Brushes.Black, 60, tMargin)
            ' Like the patient label, a doctor name over 26 characters drops to sFont and 2 pixels
            ' lower.
            If Len(cbodr.Text) > 26 Then
                e.Graphics.DrawString(cbodr.Text, sFont, Brushes.Black, 66, tMargin + 2)
            Else
                e.Graphics.DrawString(cbodr.Text, pFont, Brushes.Black, 66, tMargin)
            End If
            tMargin = tMargin + 20
            e.Graphics.DrawLine(Pens.Black, 0, tMargin, 300, tMargin)
            tMargin = tMargin + 5
            ' The header row has the test name at x=0 and RATE at 230. The 25-pixel step that
            ' follows leaves room for bFont.
            e.Graphics.DrawString(mdiform.TestName, bFont, Brushes.Black, 0, tMargin)
            e.Graphics.DrawString("RATE", bFont, Brushes.Black, 230, tMargin)
            tMargin = tMargin + 25
            e.Graphics.DrawLine(Pens.Black, 0, tMargin, 300, tMargin)
            Dim stm, hgh, lnCnt As Integer
            ' stm starts 20 above the line because the loop adds hgh before drawing. For example,
            ' tMargin 200 gives a first row at 205.
            stm = tMargin - 20
            hgh = 25
            lnCnt = 0
            ' Rows from StartTest onward are drawn 25 pixels apart with no page break. Cell 2
            ' holds the test name and cell 3 the rate, right-aligned to 280.
            For i As Integer = StartTest To DGW1.RowCount - 1
                stm = stm + hgh
                ' A test name over 30 characters switches to sFont, 2 pixels lower, so it does not
                ' run into the rate column.
                If Len(DGW1.Rows(i).Cells(2).Value) > 30 Then
                    e.Graphics.DrawString(DGW1.Rows(i).Cells(2).Value, sFont, Brushes.Black, 0, stm + 2)
                Else
                    e.Graphics.DrawString(DGW1.Rows(i).Cells(2).Value, pFont, Brushes.Black, 0, stm)
                End If
                ' The rate is right-aligned by subtracting its measured width from 280. For
                ' example, a width of 40 draws it at x=240.
                e.Graphics.DrawString(DGW1.Rows(i).Cells(3).Value, pFont, Brushes.Black, 280 - e.Graphics.MeasureString(DGW1.Rows(i).Cells(3).Value, pFont).Width, stm)
            Next
            ' stm still holds the last row's top, so this skips that row's height plus a 15-pixel
            ' gap.
            stm = stm + hgh + 15
            e.Graphics.DrawLine(Pens.Black, 0, stm, 300, stm)
            stm = stm + 5
            ' The total label sits at x=80, and its value is right-aligned to 280 like the rates.
            e.Graphics.DrawString(mdiform.Total, bFont, Brushes.Black, 80, stm)
            e.Graphics.DrawString(TxtTotal.Text, bFont, Brushes.Black, 280 - e.Graphics.MeasureString(TxtTotal.Text, bFont).Width, stm)
            ' With a discount the block has five rows (100 pixels); without one it has only
            ' Advance and Balance (60 pixels).
            If Val(TxtDiscount.Text) > 0 Then
                e.Graphics.DrawString(mdiform.Discount, bFont, Brushes.Black, 80, stm + 20)
                e.Graphics.DrawString(TxtDiscount.Text, bFont, Brushes.Black, 280 - e.Graphics.MeasureString(TxtDiscount.Text, bFont).Width, stm + 20)
                e.Graphics.DrawString(mdiform.GTotal, bFont, Brushes.Black, 80, stm + 40)
                e.Graphics.DrawString(GTotal.Text, bFont, Brushes.Black, 280 - e.Graphics.MeasureString(GTotal.Text, bFont).Width, stm + 40)
                e.Graphics.DrawString(mdiform.Advance, bFont, Brushes.Black, 80, stm + 60)
                ' Commas are stripped because Val stops at the first comma: "1,200" would read as
                ' 1. The amount paid is cash plus card.
                e.Graphics.DrawString(FormatNumber(Val(txtAdv.Text.Replace(",", "")) + Val(txtCard.Text.Replace(",", "")), 2), bFont, Brushes.Black, 280 - e.Graphics.MeasureString(FormatNumber(Val(txtAdv.Text.Replace(",", "")) + Val(txtCard.Text.Replace(",", "")), 2), bFont).Width, stm + 60)
                e.Graphics.DrawString(mdiform.Balance, bFont, Brushes.Black, 80, stm + 80)
                e.Graphics.DrawString(TxtBalance.Text, bFont, Brushes.Black, 280 - e.Graphics.MeasureString(TxtBalance.Text, bFont).Width, stm + 80)
                stm = stm + 100
            Else
                ' This branch prints fixed English labels rather than the mdiform label texts used
                ' above.
                e.Graphics.DrawString("Advance", bFont, Brushes.Black, 80, stm + 20)
                e.Graphics.DrawString(FormatNumber(Val(txtAdv.Text.Replace(",", "")) + Val(txtCard.Text.Replace(",", "")), 2), bFont, Brushes.Black, 280 - e.Graphics.MeasureString(FormatNumber(Val(txtAdv.Text.Replace(",", "")) + Val(txtCard.Text.Replace(",", "")), 2), bFont).Width, stm + 20)
                e.Graphics.DrawString("Balance", bFont, Brushes.Black, 80, stm + 40)
                e.Graphics.DrawString(TxtBalance.Text, bFont, Brushes.Black, 280 - e.Graphics.MeasureString(TxtBalance.Text, bFont).Width, stm + 40)
                stm = stm + 60
            End If
            ' The closing rule sits at stm, which already includes the whole block's height.
            e.Graphics.DrawLine(Pens.Black, 0, stm, 300, stm)
            ' PageUnit changes only after all drawing is done, so none of the coordinates above
            ' are read in inches.
            e.Graphics.PageUnit = GraphicsUnit.Inch
        End If
    End Sub

    ''' <summary>
    ''' Draws the bill as a framed table with rate, discount and amount columns. It spreads rows
    ''' over several pages, using StartTest to carry the resume row from one PrintPage call to the
    ''' next.
    ''' </summary>
    Private Sub PrintBillDoubleRate_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintBillDoubleRate.PrintPage
        If ActBillNumber <> "" Then
            ' Paid is cash plus card with commas removed, shown to two places. For example,
            ' "1,200" and "300" sum to 1500 before formatting.
            Dim Paid As String = FormatNumber(Val(txtAdv.Text.Replace(",", "")) + Val(txtCard.Text.Replace(",", "")), 2)
            ' Unlike the thermal bill, "Yrs" is always added. For example, age "45" with a blank
            ' month gives "45Yrs /Male".
            Dim AgeSex As String = Trim(CusAge.Text) & "Yrs " & Trim(CusMonth.Text) & "/" & If(male.Checked, "Male", "Female")
            Dim X As Single
            ' The lab name is centred on half the page width. For example, a page 827 wide and
            ' text 300 wide give X = 413.5 − 150 = 263.5.
            X = e.PageBounds.Width / 2 - (e.Graphics.MeasureString(mdiform.LabName, hFont)).Width / 2
            ' tMargin is not reset in this handler, so its current field value shifts every
            ' tMargin-based position. The column dividers and totals use fixed y values instead.
            e.Graphics.DrawString(mdiform.LabName, hFont, Brushes.Black, X, tMargin)

            X = e.PageBounds.Width / 2 - (e.Graphics.MeasureString(mdiform.LabAddress, pFont)).Width / 2
            e.Graphics.DrawString(mdiform.LabAddress, pFont, Brushes.Black, X, tMargin + 25)
            X = e.PageBounds.Width / 2 - (e.Graphics.MeasureString(mdiform.LabTel, pFont)).Width / 2
            e.Graphics.DrawString(mdiform.LabTel, pFont, Brushes.Black, X, tMargin + 45)

            Dim y, TotHt, count, i As Integer

            ' The frame spans x 40–770 and tMargin+70 to tMargin+520.
            e.Graphics.DrawRectangle(Pens.Black, 40, tMargin + 70, 730, 450)

            ' The left block has labels at 60 and values at 140. The right block has labels at 480
            ' and values at 580.
            e.Graphics.DrawString("ID NO ", pFont, Brushes.Black, 60, tMargin + 80)
            e.Graphics.DrawString(mdiform.PName, pFont, Brushes.Black, 60, tMargin + 100)
            e.Graphics.DrawString("Ref. Dr.", pFont, Brushes.Black, 60, tMargin + 120)

            e.Graphics.DrawString(":  " + ActBillNumber, bFont, Brushes.Black, 140, tMargin + 80)
            e.Graphics.DrawString(":  " + CusName.Text, bFont, Brushes.Black, 140, tMargin + 100)
            e.Graphics.DrawString(":  " + cbodr.Text, pFont, Brushes.Black, 140, tMargin + 120)

            e.Graphics.DrawString("Date & Time", pFont, Brushes.Black, 480, tMargin + 80)
            e.Graphics.DrawString(":  " + Format(Now, "dd-MMM-yyyy hh:mm tt"), pFont, Brushes.Black, 580, tMargin + 80)
            e.Graphics.DrawString(mdiform.AgeSex, pFont, Brushes.Black, 480, tMargin + 100)
            e.Graphics.DrawString(":  " + AgeSex, pFont, Brushes.Black, 580, tMargin + 100)
            e.Graphics.DrawString("PID NO", pFont, Brushes.Black, 480, tMargin + 120)
            e.Graphics.DrawString(":  " + CusID.Text, pFont, Brushes.Black, 580, tMargin + 120)

            ' Vertical dividers at 100, 510, 590 and 680 run from the header line down to the
            ' fixed total line at y=460.
            e.Graphics.DrawLine(Pens.Black, 40, tMargin + 140, 770, tMargin + 140)
            e.Graphics.DrawString(mdiform.SIDNo, bFont, Brushes.Black, 55, tMargin + 145)
            e.Graphics.DrawLine(Pens.Black, 100, tMargin + 140, 100, 460)
            e.Graphics.DrawString(mdiform.TestName, bFont, Brushes.Black, 120, tMargin + 145)
            e.Graphics.DrawLine(Pens.Black, 510, tMargin + 140, 510, 460)
            e.Graphics.DrawString("Rate", bFont, Brushes.Black, 520, tMargin + 145)
            e.Graphics.DrawLine(Pens.Black, 590, tMargin + 140, 590, 460)
            e.Graphics.DrawString(mdiform.Discount, bFont, Brushes.Black, 600, tMargin + 145)
            e.Graphics.DrawLine(Pens.Black, 680, tMargin + 140, 680, 460)
            e.Graphics.DrawString(mdiform.Amount, bFont, Brushes.Black, 690, tMargin + 145)

            e.Graphics.DrawLine(Pens.Black, 40, tMargin + 170, 770, tMargin + 170)

            ' The footer text is centred on the page at fixed y=540, below the frame bottom when
            ' tMargin is 0.
            X = e.PageBounds.Width / 2 - (e.Graphics.MeasureString(mdiform.LabTime, bFont)).Width / 2
            e.Graphics.DrawString(mdiform.LabTime, bFont, Brushes.Black, X, 540)
            ' y is advanced before each row is drawn. For example, tMargin 0 and spacing 25 put
            ' the first row at 185.
            y = tMargin + 160
            ' Spacing follows the grid's total row count: under 6 rows gives 25, 6 to 9 gives 18,
            ' and every other count, including exactly 10, gives 15.
            If DGW1.RowCount < 6 Then
                TotHt = 25
            ElseIf DGW1.RowCount >= 6 And DGW1.RowCount < 10 Then
                TotHt = 18
            ElseIf DGW1.RowCount > 10 And DGW1.RowCount < 17 Then
                TotHt = 15
            Else
                TotHt = 15
            End If

            ' count holds the number of rows drawn on this page only.
            count = 0

            For i = StartTest To DGW1.RowCount - 1
                count += 1
                y = y + TotHt
                ' Cell 1 goes under the SID header and cell 2 under the test name. Cell 3 is
                ' right-aligned to 760, under Amount, and cell 4 to 580, under Rate.
                e.Graphics.DrawString(DGW1.Rows(i).Cells(1).Value, pFont, Brushes.Black, 60, y)
                e.Graphics.DrawString(DGW1.Rows(i).Cells(2).Value, pFont, Brushes.Black, 130, y)
                e.Graphics.DrawString(DGW1.Rows(i).Cells(3).Value, pFont, Brushes.Black, 760 - (e.Graphics.MeasureString(DGW1.Rows(i).Cells(3).Value, pFont)).Width, y)
                ' The discount column is cell 4 minus cell 3. For example, rate 500 and amount 450
                ' print 50.00, right-aligned to 670.
                e.Graphics.DrawString(FormatNumber(DGW1.Rows(i).Cells(4).Value - DGW1.Rows(i).Cells(3).Value, 2), pFont, Brushes.Black, 670 - (e.Graphics.MeasureString(FormatNumber(DGW1.Rows(i).Cells(4).Value - DGW1.Rows(i).Cells(3).Value, 2), pFont)).Width, y)
                e.Graphics.DrawString(DGW1.Rows(i).Cells(4).Value, pFont, Brushes.Black, 580 - (e.Graphics.MeasureString(DGW1.Rows(i).Cells(4).Value, pFont)).Width, y)

                ' The page breaks once the 17th row is drawn, unless that row is the last. At
                ' spacing 15 with tMargin 0, row 17 lands at 160 + 17 × 15 = 415, above the 460
                ' line.
                If count > 16 And i < DGW1.RowCount - 1 Then
                    count = 0
                    StartTest = i + 1
                    e.HasMorePages = True
                    Exit For
                End If
            Next

            ' The total line and the whole totals block are drawn on every page, including pages
            ' that continue onto another.
            e.Graphics.DrawLine(Pens.Black, 40, 460, 770, 460)
            y = 470
            e.Graphics.DrawString(mdiform.Total, bFont, Brushes.Black, 430, y)

            e.Graphics.DrawString(TxtTotal.Text, bFont, Brushes.Black, 750 - (e.Graphics.MeasureString(TxtTotal.Text, bFont)).Width, y)
            ' The rate total goes under Rate and the amount total under Amount. Their difference
            ' goes under Discount: for example, "1000" minus "900" prints 100.00.
            e.Graphics.DrawString(tMRate.Text, bFont, Brushes.Black, 580 - (e.Graphics.MeasureString(tMRate.Text, bFont)).Width, y)
            e.Graphics.DrawString(FormatNumber(tMRate.Text - TxtTotal.Text, 2), bFont, Brushes.Black, 670 - (e.Graphics.MeasureString(FormatNumber(tMRate.Text - TxtTotal.Text, 2), bFont)).Width, y)
            ' With a discount, Special Discount and the grand total take the right side. Advance
            ' and Balance move to a left block between dividers at 260 and 380.
            If Val(TxtDiscount.Text) > 0 Then
                e.Graphics.DrawString("Special Discount", bFont, Brushes.Black, 540, y + 20)
                e.Graphics.DrawString(TxtDiscount.Text, bFont, Brushes.Black, 750 - (e.Graphics.MeasureString(TxtDiscount.Text, bFont)).Width, y + 20)
                e.Graphics.DrawString(mdiform.GTotal, bFont, Brushes.Black, 430, y + 40)
                e.Graphics.DrawString(GTotal.Text, bFont, Brushes.Black, 750 - (e.Graphics.MeasureString(GTotal.Text, bFont)).Width, y + 40)
                e.Graphics.DrawString(mdiform.Advance, bFont, Brushes.Black, 150, y + 20)
                e.Graphics.DrawString(Paid, bFont, Brushes.Black, 360 - (e.Graphics.MeasureString(Paid, bFont)).Width, y + 20)
                e.Graphics.DrawString(mdiform.Balance, bFont, Brushes.Black, 150, y + 40)
                e.Graphics.DrawString(TxtBalance.Text, bFont, Brushes.Black, 360 - (e.Graphics.MeasureString(TxtBalance.Text, bFont)).Width, y + 40)

                e.Graphics.DrawLine(Pens.Black, 260, 460, 260, 540)
                e.Graphics.DrawLine(Pens.Black, 380, 460, 380, 540)
            Else
                ' Without a discount, Advance and Balance stack under Total in the right-hand
                ' column.
                e.Graphics.DrawString(mdiform.Advance, bFont, Brushes.Black, 430, y + 20)
                e.Graphics.DrawString(Paid, bFont, Brushes.Black, 750 - (e.Graphics.MeasureString(Paid, bFont)).Width, y + 20)
                e.Graphics.DrawString(mdiform.Balance, bFont, Brushes.Black, 430, y + 40)
                e.Graphics.DrawString(TxtBalance.Text, bFont, Brushes.Black, 750 - (e.Graphics.MeasureString(TxtBalance.Text, bFont)).Width, y + 40)
            End If

            ' The technician line, at y+55 = 525, prints only when the setting reads "yes" in any
            ' letter case.
            If mdiform.PrintTechInBill.ToLower = "yes" Then
                e.Graphics.DrawString(mdiform.Technician, sFont, Brushes.Black, 40, y + 55)
            End If
            e.Graphics.PageUnit = GraphicsUnit.Inch
        End If

    End Sub
End Class
