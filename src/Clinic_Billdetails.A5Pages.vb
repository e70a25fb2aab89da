' Prints two pages for a clinic bill: a bill receipt and a test request form. The receipt has the
' lab header, patient details, a table of tests and amounts, and totals. The test request form
' lists the requested tests in columns. Both are PrintPage handlers that read this form's labels,
' grid and text boxes, along with shared fields such as tMargin, the fonts, ActBillNumber,
' StartTest and TestsToRequest. The receipt handler spreads the grid over several pages by storing
' the next row index in StartTest and setting HasMorePages. StartTest is only advanced here, so it
' has to be set to the first row before each new receipt job.
Option Explicit On
Imports MySql.Data.MySqlClient
Partial Public Class Clinic_Billdetails
    Inherits System.Windows.Forms.Form


    Private Sub PrintDocument1_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        Dim CW As Single
        Dim S As SizeF

        ' With an empty bill number nothing is drawn and HasMorePages stays False, so the job ends
        ' with one blank page.
        If ActBillNumber <> "" Then
            '---print lab name at center---
            CW = CSng(300 - (e.Graphics.MeasureString(mdiform.LabName, NFont).Width / 2))
            e.Graphics.DrawString(mdiform.LabName, NFont, Brushes.Black, CW, tMargin)

            S = e.Graphics.MeasureString(mdiform.LabAddress, pFont)
            CW = CSng(300 - (S.Width / 2))
            e.Graphics.DrawString(mdiform.LabAddress, pFont, Brushes.Black, CW, tMargin + 25)

            S = e.Graphics.MeasureString(mdiform.LabTel, pFont)
            CW = CSng(300 - (S.Width / 2))
            e.Graphics.DrawString(mdiform.LabTel, pFont, Brushes.Black, CW, tMargin + 45)
            ' The outer box spans x 40 to 520. The column rules drawn below end at the fixed y
            ' 677, which is the same y as the bottom table rule drawn after the rows.
            e.Graphics.DrawRectangle(Pens.Black, 40, tMargin + 70, 480, 655)
            e.Graphics.DrawString("BILL NO", pFont, Brushes.Black, 40, tMargin + 80)
            e.Graphics.DrawString("Name", pFont, Brushes.Black, 40, tMargin + 100)
            e.Graphics.DrawString("Ref.Dr.", pFont, Brushes.Black, 40, tMargin + 120)
            e.Graphics.DrawString(":", pFont, Brushes.Black, 100, tMargin + 80)
            e.Graphics.DrawString(":", pFont, Brushes.Black, 100, tMargin + 100)
            e.Graphics.DrawString(":", pFont, Brushes.Black, 100, tMargin + 120)
            e.Graphics.DrawString(ActBillNumber, bFont, Brushes.Black, 106, tMargin + 80)
            e.Graphics.DrawString(LblName.Text, bFont, Brushes.Black, 106, tMargin + 100)
            e.Graphics.DrawString(cbodr.Text, pFont, Brushes.Black, 106, tMargin + 120)

            e.Graphics.DrawString(LblDate.Text, pFont, Brushes.Black, 350, tMargin + 80)
            e.Graphics.DrawString("Age/Sex ", pFont, Brushes.Black, 350, tMargin + 100)
            e.Graphics.DrawString("PID NO", pFont, Brushes.Black, 350, tMargin + 120)

            ' Age/sex text longer than 12 characters switches to the smaller sFont and starts at x
            ' 405 instead of 420. The PID colon also moves left to 400.
            If Len(LblAge.Text) > 12 Then
                e.Graphics.DrawString(":", pFont, Brushes.Black, 400, tMargin + 100)
                e.Graphics.DrawString(LblAge.Text, sFont, Brushes.Black, 405, tMargin + 103)
                e.Graphics.DrawString(":" & LblCid.Text, pFont, Brushes.Black, 400, tMargin + 120)
            Else
                e.Graphics.DrawString(":" & LblAge.Text, pFont, Brushes.Black, 420, tMargin + 100)
                e.Graphics.DrawString(":" & LblCid.Text, pFont, Brushes.Black, 420, tMargin + 120)
            End If
            e.Graphics.DrawLine(Pens.Black, 40, tMargin + 140, 520, tMargin + 140)
            e.Graphics.DrawString("SN", bFont, Brushes.Black, 55, tMargin + 145)
            e.Graphics.DrawLine(Pens.Black, 100, tMargin + 140, 100, 677)
            e.Graphics.DrawString("TEST NAME", bFont, Brushes.Black, 120, tMargin + 145)
            e.Graphics.DrawLine(Pens.Black, 420, tMargin + 140, 420, 677)
            e.Graphics.DrawString("AMOUNT", bFont, Brushes.Black, 440, tMargin + 145)

            e.Graphics.DrawLine(Pens.Black, 40, tMargin + 170, 520, tMargin + 170)

            ' The lab time is centred on x=290 at the fixed y 750, which is below the box.
            S = e.Graphics.MeasureString(mdiform.LabTime, bFont)
            CW = CSng(290 - (S.Width / 2))
            e.Graphics.DrawString(mdiform.LabTime, bFont, Brushes.Black, CW, 750)

            Dim intA As Integer
            Dim RowY As Integer = tMargin + 160


            Dim RowHeight As Integer
            ' Row spacing shrinks as the grid grows: 5 rows give 25, 8 rows give 18, and 12 or
            ' more rows give 15.
            If DGW1.RowCount < 6 Then
                RowHeight = 25
            ElseIf DGW1.RowCount >= 6 And DGW1.RowCount < 10 Then
                RowHeight = 18
            ElseIf DGW1.RowCount >= 10 And DGW1.RowCount < 30 Then
                RowHeight = 15
            Else
                RowHeight = 15
            End If

            Dim RowsOnPage As Integer = 0
            ' Each row moves RowY down before drawing. Cells 1, 2 and 3 go to the SN, test name
            ' and amount columns. The amount is right-aligned to x=500 by subtracting its measured
            ' width.
            For intA = StartTest To DGW1.RowCount - 1
                RowsOnPage = RowsOnPage + 1
                ' The first row lands at tMargin+160+RowHeight, which is below the header rule at
                ' tMargin+170.
                RowY = RowY + RowHeight
                e.Graphics.DrawString(DGW1.Rows(intA).Cells(1).Value, pFont, Brushes.Black, 50, RowY)
                e.Graphics.DrawString(DGW1.Rows(intA).Cells(2).Value, pFont, Brushes.Black, 120, RowY)
                e.Graphics.DrawString(DGW1.Rows(intA).Cells(3).Value, pFont, Brushes.Black, CSng(500 - (e.Graphics.MeasureString(DGW1.Rows(intA).Cells(3).Value, pFont).Width)), RowY)

                ' The check runs after the row is drawn, so a page holds 31 rows before StartTest
                ' moves to the next row and the framework calls this handler again. The totals
                ' block below is still drawn on every page, including pages that continue.
                If RowsOnPage > 30 Then
                    RowsOnPage = 0
                    StartTest = intA + 1
                    e.HasMorePages = True
                    Exit For

                End If

            Next intA

            e.Graphics.DrawLine(Pens.Black, 40, 677, 520, 677)

            ' The totals start at the fixed y 680, just under the bottom table rule at 677.
            RowY = 680

            e.Graphics.DrawString("Total", bFont, Brushes.Black, 320, RowY)
            e.Graphics.DrawString(TxtTotal.Text, bFont, Brushes.Black, CSng(500 - (e.Graphics.MeasureString(TxtTotal.Text, bFont).Width)), RowY)


            ' Val returns 0 for non-numeric text, so such a discount takes the Else layout. When
            ' there is a discount, Discount and G.Total take the right column, and Advance and
            ' Balance move to a left column right-aligned at x=280.
            If Val(TxtDiscount.Text) > 0 Then
                e.Graphics.DrawString("Discount", bFont, Brushes.Black, 320, RowY + 20)
                e.Graphics.DrawString(TxtDiscount.Text, bFont, Brushes.Black, CSng(500 - (e.Graphics.MeasureString(TxtDiscount.Text, bFont).Width)), RowY + 20)

                e.Graphics.DrawString("G.Total", bFont, Brushes.Black, 320, RowY + 40)
                e.Graphics.DrawString(Gtotal.Text, bFont, Brushes.Black, CSng(500 - (e.Graphics.MeasureString(Gtotal.Text, bFont).Width)), RowY + 40)

                e.Graphics.DrawString("Advance", bFont, Brushes.Black, 100, RowY + 20)
                e.Graphics.DrawString(txtAdv.Text, bFont, Brushes.Black, CSng(280 - (e.Graphics.MeasureString(txtAdv.Text, bFont).Width)), RowY + 20)

                e.Graphics.DrawString("Balance", bFont, Brushes.Black, 100, RowY + 40)
                e.Graphics.DrawString(TxtBalance.Text, bFont, Brushes.Black, CSng(280 - (e.Graphics.MeasureString(TxtBalance.Text, bFont).Width)), RowY + 40)
            Else
                e.Graphics.DrawString("Advance", bFont, Brushes.Black, 320, RowY + 20)
                e.Graphics.DrawString(txtAdv.Text, bFont, Brushes.Black, CSng(500 - (e.Graphics.MeasureString(txtAdv.Text, bFont).Width)), RowY + 20)

                e.Graphics.DrawString("Balance", bFont, Brushes.Black, 320, RowY + 40)
                e.Graphics.DrawString(TxtBalance.Text, bFont, Brushes.Black, CSng(500 - (e.Graphics.MeasureString(TxtBalance.Text, bFont).Width)), RowY + 40)
            End If
            e.Graphics.PageUnit = GraphicsUnit.Inch
        End If
    End Sub

    ''' <summary>
    ''' Draws the test request form: a header with the bill number, name, current time and age/sex,
    ''' then the requested tests in columns. The page count is fixed at one, since HasMorePages is
    ''' never set.
    ''' </summary>
    Private Sub PrintDocument3_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument3.PrintPage
        Dim HStart As Integer

        '-------Page template-----------------


        Dim xaxis = CSng(300 - (e.Graphics.MeasureString("TEST REQUEST FORM", NFont).Width / 2))
        e.Graphics.DrawString("TEST REQUEST FORM", NFont, Brushes.Black, xaxis, tMargin)
        e.Graphics.DrawLine(Pens.Black, 20, tMargin + 30, 560, tMargin + 30)
        e.Graphics.DrawString("BILL NO", pFont, Brushes.Black, 40, tMargin + 40)
        e.Graphics.DrawString("Name", pFont, Brushes.Black, 40, tMargin + 60)

        e.Graphics.DrawString(":", pFont, Brushes.Black, 100, tMargin + 40)
        e.Graphics.DrawString(":", pFont, Brushes.Black, 100, tMargin + 60)

        e.Graphics.DrawString(TxtBill.Text, bFont, Brushes.Black, 106, tMargin + 40)
        e.Graphics.DrawString(LblName.Text, bFont, Brushes.Black, 106, tMargin + 60)
        e.Graphics.DrawString(Format(Now, "dd-MMM-yyyy hh:mm tt"), pFont, Brushes.Black, 350, tMargin + 40)

        e.Graphics.DrawString("Age/Sex ", pFont, Brushes.Black, 350, tMargin + 60)

        e.Graphics.DrawString(":" & LblAge.Text, pFont, Brushes.Black, 420, tMargin + 60)

        e.Graphics.DrawLine(Pens.Black, 20, tMargin + 80, 560, tMargin + 80)

        ' TestsToRequest holds entries separated by '|', each written as name^flag. Every entry
        ' must contain '^', otherwise indexing element (1) throws.
        Dim TEsts() As String = TestsToRequest.Split("|")
        Dim Strtest As String
        Dim Maxvalue As Integer = 750
        Dim Hspace As Integer = 180
        Dim CompCount As Integer = TEsts.Count
        Dim VStart As Integer = tMargin + 110
        Dim vspace As Integer = 25
        ' The layout depends on the number of tests. Fewer than 50 start at x=60 with columns 240
        ' apart. From 50 to 75, HStart keeps its default of 0, with columns 180 apart and rows 25
        ' apart. More than 75 start at x=20 with rows 20 apart and a bottom limit of 800.
        If CompCount < 50 Then
            HStart = 60
            Hspace = 240

        ElseIf CompCount > 75 Then
            HStart = 20
            vspace = 20
            Maxvalue = 800
        End If
        For Each Strtest In TEsts
            ' Entries flagged G are drawn in suFont and all others in sFont.
            If Strtest.Split("^")(1) = "G" Then
                e.Graphics.DrawString(Strtest.Split("^")(0), suFont, Brushes.Black, HStart, VStart)

            Else
                e.Graphics.DrawString(Strtest.Split("^")(0), sFont, Brushes.Black, HStart, VStart)
            End If
            ' A silver rule is drawn 15 units under each entry across the full width from 20 to
            ' 560, whichever column the entry is in.
            e.Graphics.DrawLine(Pens.Silver, 20, VStart + 15, 560, VStart + 15)
            VStart = VStart + vspace
            ' Once VStart passes Maxvalue, drawing returns to the top in the next column. For
            ' example, with fewer than 50 tests and tMargin 0, VStart is 110+25k after k entries,
            ' and it first exceeds 750 at k=26, so each column holds 26 tests.
            If VStart > Maxvalue Then
                VStart = tMargin + 110
                HStart = HStart + Hspace
            End If

        Next

        e.Graphics.PageUnit = GraphicsUnit.Inch

    End Sub


End Class
