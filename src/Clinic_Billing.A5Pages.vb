' Draws two portrait bill layouts for the clinic billing form and sends one of them to the bill
' printer. PrintDocument1_PrintPage draws a full bill: a centred lab header, patient details, the
' test rows from DGW1 (spread over several pages when needed), and the totals block.
' BtnQuote_Click_1 picks the bill printer and the A5 paper size, then prints PrintDocument2.
' PrintDocument2_PrintPage draws only the header and patient details, with a fixed footer. Both
' page handlers read the form's controls directly and share the fonts, tMargin, IsChild and
' mdiform's lab details.
Imports System.Data.SqlClient
Imports System.Drawing
Imports System.Drawing.Color
Imports System.Drawing.Drawing2D
Imports System.Drawing.Graphics
Imports System.Drawing.Printing
Partial Public Class Clinic_Billing
    Inherits System.Windows.Forms.Form

    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage


        Dim strSex, strAge, strAges, strMonth As String
        Dim nfontHeight As Single
        Dim nPos As Single
        Dim StrLen As Integer
        Dim x, y, RowLimit, I As Integer
        Dim size As SizeF
        ' Nothing is drawn until a bill number exists, so printing before a bill is saved gives a
        ' blank page.
        If ActBillNumber <> "" Then
            Dim PageCenter As Single = 300
            size = e.Graphics.MeasureString(mdiform.LabName, NFont)
            ' Centres each header line on x = 300: a string 200 units wide starts at 300 - 100 =
            ' 200.
            nPos = Convert.ToSingle(PageCenter - (size.Width / 2))
            e.Graphics.DrawString(mdiform.LabName, NFont, Brushes.Black, nPos, tMargin)


            Dim PageCenter1 As Single = 300
            size = e.Graphics.MeasureString(mdiform.LabAddress, pFont)
            nPos = Convert.ToSingle(PageCenter1 - (size.Width / 2))
            e.Graphics.DrawString(mdiform.LabAddress, pFont, Brushes.Black, nPos, tMargin + 25)


            Dim PageCenter2 As Single = 300
            size = e.Graphics.MeasureString(mdiform.LabTel, pFont)
            nPos = Convert.ToSingle(PageCenter2 - (size.Width / 2))
            e.Graphics.DrawString(mdiform.LabTel, pFont, Brushes.Black, nPos, tMargin + 45)

            e.Graphics.DrawRectangle(Pens.Black, 40, tMargin + 70, 480, 655)

            e.Graphics.DrawString("BILL NO", pFont, Brushes.Black, 40, tMargin + 80)
            e.Graphics.DrawString("Name", pFont, Brushes.Black, 40, tMargin + 100)
            e.Graphics.DrawString("Ref.Dr.", pFont, Brushes.Black, 40, tMargin + 120)
            e.Graphics.DrawString(":", pFont, Brushes.Black, 100, tMargin + 80)
            e.Graphics.DrawString(":", pFont, Brushes.Black, 100, tMargin + 100)
            e.Graphics.DrawString(":", pFont, Brushes.Black, 100, tMargin + 120)

            e.Graphics.DrawString(ActBillNumber, bFont, Brushes.Black, 106, tMargin + 80)
            e.Graphics.DrawString(CusName.Text, bFont, Brushes.Black, 106, tMargin + 100)
            e.Graphics.DrawString(cbodr.Text, pFont, Brushes.Black, 106, tMargin + 120)

            e.Graphics.DrawString(Format(Now, "dd-MMM-yyyy hh:mm tt"), pFont, Brushes.Black, 350, tMargin + 80)
            e.Graphics.DrawString("Age/Sex ", pFont, Brushes.Black, 350, tMargin + 100)
            e.Graphics.DrawString("PID NO", pFont, Brushes.Black, 350, tMargin + 120)

            If male.Checked = True Then
                strSex = "Male"
            Else
                strSex = "Female"
            End If
            If Val(Trim(CusAge.Text)) <> 0 Then
                strAges = Trim(CusAge.Text) & "Yrs"
            Else
                strAges = ""
            End If
            If Trim(CusMonth.Text) <> "" Then
                strMonth = " " & Trim(CusMonth.Text)
            Else
                strMonth = ""
            End If
            ' Long Age/Sex strings move left and use the smaller sFont. For example, "35Yrs/Male"
            ' has 10 characters and is drawn at x 420 in pFont. "35Yrs 6/Female" has 14
            ' characters, so its colon goes at 400 and the text at 405, three units lower to line
            ' up with the smaller font.
            If Len(strAges & strMonth & "/" & strSex) > 12 Then
                e.Graphics.DrawString(":", pFont, Brushes.Black, 400, tMargin + 100)
                e.Graphics.DrawString(strAges & strMonth & "/" & strSex, sFont, Brushes.Black, 405, tMargin + 103)
                e.Graphics.DrawString(":" & CusID.Text, pFont, Brushes.Black, 400, tMargin + 120)
            Else
                e.Graphics.DrawString(":" & strAges & strMonth & "/" & strSex, pFont, Brushes.Black, 420, tMargin + 100)
                e.Graphics.DrawString(":" & CusID.Text, pFont, Brushes.Black, 420, tMargin + 120)
            End If
            ' Val returns 0 for an empty or non-numeric age, so a blank age also marks the patient
            ' as a child.
            If Val(CusAge.Text) <= 10 Then
                IsChild = True
            End If
            e.Graphics.DrawLine(Pens.Black, 40, tMargin + 140, 520, tMargin + 140)
            e.Graphics.DrawString("SN", bFont, Brushes.Black, 55, tMargin + 145)
            ' The column rules run down to y 677, which is the line that closes the table above
            ' the totals block.
            e.Graphics.DrawLine(Pens.Black, 100, tMargin + 140, 100, 677)
            e.Graphics.DrawString("TEST NAME", bFont, Brushes.Black, 120, tMargin + 145)
            e.Graphics.DrawLine(Pens.Black, 420, tMargin + 140, 420, 677)
            e.Graphics.DrawString("AMOUNT", bFont, Brushes.Black, 440, tMargin + 145)
            e.Graphics.DrawLine(Pens.Black, 40, tMargin + 170, 520, tMargin + 170)
            Dim PageCenter3 As Single = 290
            size = e.Graphics.MeasureString(mdiform.LabTime, bFont)
            nPos = Convert.ToSingle(PageCenter3 - (size.Width / 2))
            e.Graphics.DrawString(mdiform.LabTime, bFont, Brushes.Black, nPos, 750)

            ' y starts 10 units above the header rule. Each row first adds RowLimit, so with 8
            ' rows the first row sits at tMargin + 160 + 18 = tMargin + 178.
            y = tMargin + 160
            ' Row spacing shrinks as the test count grows: fewer than 6 rows use 25, 7 to 9 use
            ' 18, and more than 10 use 15. A count of exactly 6 or 10 matches neither range test
            ' and falls to the final branch, which uses 25.
            If DGW1.RowCount < 6 Then
                RowLimit = 25
            ElseIf DGW1.RowCount > 6 And DGW1.RowCount < 10 Then
                RowLimit = 18
            ElseIf DGW1.RowCount > 10 Then
                RowLimit = 15
            Else
                RowLimit = 25
            End If
            x = 0
            ' StartTest carries the resume row between PrintPage calls, so it must hold the first
            ' row index to print when the job starts. Each later page continues from where the
            ' previous one stopped.
            For I = StartTest To DGW1.RowCount - 1
                x = x + 1
                y = y + RowLimit

                ' Cells 1, 2 and 3 feed the SN, TEST NAME and AMOUNT columns.
                e.Graphics.DrawString(DGW1.Rows(I).Cells(1).Value, pFont, Brushes.Black, 50, y)
                e.Graphics.DrawString(DGW1.Rows(I).Cells(2).Value, pFont, Brushes.Black, 120, y)
                ' The amount is right-aligned by subtracting its measured width from x 500, so
                ' every amount ends at the same edge.
                e.Graphics.DrawString(DGW1.Rows(I).Cells(3).Value, pFont, Brushes.Black, 500 - (e.Graphics.MeasureString(DGW1.Rows(I).Cells(3).Value, pFont).Width), y)

                ' The page breaks after the 31st row drawn on it. StartTest moves to the next row
                ' and HasMorePages makes the print engine call this handler again. The totals
                ' below are still drawn on this page.
                If x > 30 Then
                    x = 0
                    StartTest = I + 1
                    e.HasMorePages = True
                    Exit For
                End If

            Next
            e.Graphics.DrawLine(Pens.Black, 40, 677, 520, 677)

            y = 680
            e.Graphics.DrawString("Total", bFont, Brushes.Black, 320, y)
            e.Graphics.DrawString(TxtTotal.Text, bFont, Brushes.Black, 500 - (e.Graphics.MeasureString(TxtTotal.Text, bFont).Width), y)
            ' With a discount, Total, Discount and G.Total fill the right column, so Advance and
            ' Balance move left and right-align at x 280. Without one, Advance and Balance stack
            ' under Total on the right.
            If Val(TxtDiscount.Text) > 0 Then


                e.Graphics.DrawString("Discount", bFont, Brushes.Black, 320, y + 20)
                e.Graphics.DrawString(TxtDiscount.Text, bFont, Brushes.Black, 500 - (e.Graphics.MeasureString(TxtDiscount.Text, bFont).Width), y + 20)

                e.Graphics.DrawString("G.Total", bFont, Brushes.Black, 320, y + 40)
                e.Graphics.DrawString(GTotal.Text, bFont, Brushes.Black, 500 - (e.Graphics.MeasureString(GTotal.Text, bFont).Width), y + 40)

                e.Graphics.DrawString("Advance", bFont, Brushes.Black, 100, y + 20)
                e.Graphics.DrawString(txtAdv.Text, bFont, Brushes.Black, 280 - (e.Graphics.MeasureString(txtAdv.Text, bFont).Width), y + 20)

                e.Graphics.DrawString("Balance", bFont, Brushes.Black, 100, y + 40)
                e.Graphics.DrawString(TxtBalance.Text, bFont, Brushes.Black, 280 - (e.Graphics.MeasureString(TxtBalance.Text, bFont).Width), y + 40)
            Else

                e.Graphics.DrawString("Advance", bFont, Brushes.Black, 320, y + 20)
                e.Graphics.DrawString(txtAdv.Text, bFont, Brushes.Black, 500 - (e.Graphics.MeasureString(txtAdv.Text, bFont).Width), y + 20)

                e.Graphics.DrawString("Balance", bFont, Brushes.Black, 320, y + 40)
                e.Graphics.DrawString(TxtBalance.Text, bFont, Brushes.Black, 500 - (e.Graphics.MeasureString(TxtBalance.Text, bFont).Width), y + 40)
            End If

            ' All drawing above uses the unit that was in effect before this line, because the
            ' change comes after the last draw call.
            e.Graphics.PageUnit() = GraphicsUnit.Inch
        End If
    End Sub


    Private Sub GrdHistory_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles GrdHistory.CellContentClick

    End Sub

    Private Sub BtnQuote_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnQuote.Click
        ' The printer is chosen by the name stored in mdiform.BillPrinter. If that printer offers
        ' no paper named "A5", the loop leaves its default size unchanged.
        PrintDocument2.PrinterSettings.PrinterName = mdiform.BillPrinter
        Dim I As Integer
        For I = 0 To PrintDocument2.PrinterSettings.PaperSizes.Count - 1
            If PrintDocument2.PrinterSettings.PaperSizes(I).PaperName = "A5" Then
                PrintDocument2.DefaultPageSettings.PaperSize = PrintDocument2.PrinterSettings.PaperSizes(I)
                Exit For
            End If
        Next
        PrintDocument2.DefaultPageSettings.Landscape = False
        ' Print raises PrintDocument2.PrintPage, so the quote layout is drawn synchronously here,
        ' before the log entry is written.
        PrintDocument2.Print()
        ' The log call passes at most the first 10 characters of the technician's name.
        mdiform.UpdateLog(Mid(mdiform.Technician, 1, 10), mdiform.TechID, 122)
    End Sub

    Private Sub PrintDocument2_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument2.PrintPage
        Dim strSex, strAge, strAges, strMonth As String
        Dim nfontHeight As Single
        Dim nPos As Single
        Dim StrLen As Integer
        Dim x, y, RowLimit, I As Integer
        Dim size As SizeF
        ' This handler checks for a patient name rather than a bill number, so it can print before
        ' any bill exists. It draws no test rows or totals.
        If CusName.Text <> "" Then
            Dim PageCenter As Single = 300
            size = e.Graphics.MeasureString(mdiform.LabName, NFont)
            nPos = Convert.ToSingle(PageCenter - (size.Width / 2))
            e.Graphics.DrawString(mdiform.LabName, NFont, Brushes.Black, nPos, tMargin)


            Dim PageCenter1 As Single = 300
            size = e.Graphics.MeasureString(mdiform.LabAddress, pFont)
            nPos = Convert.ToSingle(PageCenter1 - (size.Width / 2))
            e.Graphics.DrawString(mdiform.LabAddress, pFont, Brushes.Black, nPos, tMargin + 25)


            Dim PageCenter2 As Single = 300
            size = e.Graphics.MeasureString(mdiform.LabTel, pFont)
            nPos = Convert.ToSingle(PageCenter2 - (size.Width / 2))
            e.Graphics.DrawString(mdiform.LabTel, pFont, Brushes.Black, nPos, tMargin + 45)

            ' The frame is 15 units shorter than the full bill's frame, and PID NO takes the first
            ' detail row in place of BILL NO.
            e.Graphics.DrawRectangle(Pens.Black, 40, tMargin + 70, 480, 640)

            e.Graphics.DrawString("PID NO", pFont, Brushes.Black, 40, tMargin + 80)
            e.Graphics.DrawString("Name", pFont, Brushes.Black, 40, tMargin + 100)
            e.Graphics.DrawString("Ref.Dr.", pFont, Brushes.Black, 40, tMargin + 120)
            e.Graphics.DrawString(":", pFont, Brushes.Black, 90, tMargin + 80)
            e.Graphics.DrawString(":", pFont, Brushes.Black, 90, tMargin + 100)
            e.Graphics.DrawString(":", pFont, Brushes.Black, 90, tMargin + 120)

            e.Graphics.DrawString(CusID.Text, bFont, Brushes.Black, 96, tMargin + 80)
            e.Graphics.DrawString(CusName.Text, bFont, Brushes.Black, 96, tMargin + 100)
            e.Graphics.DrawString(cbodr.Text, pFont, Brushes.Black, 96, tMargin + 120)

            e.Graphics.DrawString(Format(Now, "dd-MMM-yyyy hh:mm tt"), pFont, Brushes.Black, 350, tMargin + 80)
            e.Graphics.DrawString("Age/Sex ", pFont, Brushes.Black, 350, tMargin + 100)

            If male.Checked = True Then
                strSex = "Male"
            Else
                strSex = "Female"
            End If
            If Val(Trim(CusAge.Text)) <> 0 Then
                strAge = Trim(CusAge.Text) & "Yrs"
            Else
                strAge = ""
            End If
            If Trim(CusMonth.Text) <> "" Then
                strMonth = " " & Trim(CusMonth.Text)
            Else
                strMonth = ""
            End If

            If Val(CusAge.Text) <= 10 Then
                IsChild = True
            End If
            ' The Age/Sex text always goes at x 410 in pFont, with no length check as in the full
            ' bill.
            e.Graphics.DrawString(":" & strAge & strMonth & "/" & strSex, pFont, Brushes.Black, 410, tMargin + 100)

            e.Graphics.DrawLine(Pens.Black, 40, tMargin + 140, 520, tMargin + 140)

            Dim PageCenter3 As Single = 290
            size = e.Graphics.MeasureString("CLINIC | LAB | PHARMACY", bFont)
            nPos = Convert.ToSingle(PageCenter3 - (size.Width / 2))
            ' A fixed footer is centred on x 290 at y 760, the same centre the full bill uses for
            ' mdiform.LabTime.
            e.Graphics.DrawString("CLINIC | LAB | PHARMACY", bFont, Brushes.Black, nPos, 760)

            e.Graphics.PageUnit() = GraphicsUnit.Inch
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Closing the form ends this billing session; any unsaved input on the form is discarded.
        Me.Close()
    End Sub



    Private Sub btnSaveCus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveCus.Click
        ' Routes the save through BtnSave's Click handler, so customer saves run the same code as
        ' the main save button.
        BtnSave.PerformClick()
    End Sub

    Private Sub pnlEdit_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlEdit.Paint

    End Sub
End Class
