' Draws one page of a customer bill on the PrintLaserBill document. It pulls caption text and
' layout settings from mdiform, and patient fields, test rows from DGW1 and totals from this form.
' Each call draws an optional text or image header and footer, a bordered box with patient
' details, a table of test rows, and the total, discount, advance and balance lines. StartTest,
' tMargin and BMargin are form fields that carry over between calls, so the row loop resumes where
' the previous page stopped. StartTest must hold the first row index before printing begins.
Imports System.IO
Partial Public Class customer1
    Inherits System.Windows.Forms.Form

    Private Sub PrintLaserBill_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintLaserBill.PrintPage
        ' Every x coordinate below is offset by lMargin, so one setting shifts the whole bill
        ' sideways.
        Dim lMargin As Integer = mdiform.BillLeftMargin
        ' With no bill number nothing is drawn and HasMorePages stays False, so the print job ends
        ' with a blank page.
        If ActBillNumber <> "" Then
            Dim AgeSex As String, Sex As String, Month As String
            Dim FontWidth As Single
            Dim cSize As SizeF
            If mdiform.BillHeader = "yes" Then
                cSize = e.Graphics.MeasureString(mdiform.LabName.Replace("|", " "), NFont)
                FontWidth = cSize.Width
                ' If the name measures over 500 units, NFont is replaced by a bold HFontName font
                ' of FontSize + 4. NFont is a field, so the replacement stays in use on later
                ' pages and later bills, and the old font is disposed.
                If FontWidth > 500 Then
                    Dim OldFont As Font = NFont
                    NFont = New Font(HFontName, FontSize + 4, FontStyle.Bold)
                    If Not IsNothing(OldFont) Then OldFont.Dispose()
                End If
                cSize = e.Graphics.MeasureString(mdiform.LabName.Replace("|", " "), NFont)
                ' Text is centred on x = lMargin + 292, so for a name 200 units wide it starts at
                ' lMargin + 192.
                FontWidth = 292 - (cSize.Width / 2)
                e.Graphics.DrawString(mdiform.LabName.Replace("|", " "), NFont, Brushes.Black, lMargin + FontWidth, tMargin)
                cSize = e.Graphics.MeasureString(mdiform.LabAddress, pFont)
                FontWidth = 292 - (cSize.Width / 2)
                e.Graphics.DrawString(mdiform.LabAddress, pFont, Brushes.Black, lMargin + FontWidth, tMargin + 25)

                cSize = e.Graphics.MeasureString(mdiform.LabTel, pFont)
                FontWidth = 292 - (cSize.Width / 2)
                e.Graphics.DrawString(mdiform.LabTel, pFont, Brushes.Black, lMargin + FontWidth, tMargin + 45)
            ElseIf mdiform.BillHeader = "image" Then
                ' SetHeaderNFooter is called before Header is read. If Header is still Nothing, no
                ' header is drawn and tMargin keeps its previous value.
                SetHeaderNFooter()
                If Not IsNothing(Header) Then
                    Using HeaderImage As System.Drawing.Image = System.Drawing.Image.FromStream(Header)
                        e.Graphics.DrawImage(HeaderImage, lMargin + 40, 20, 480, tMargin + 50)
                    End Using
                End If
            Else
                ' Only when no header is printed is tMargin reloaded from the setting; Val turns
                ' non-numeric text into 0.
                tMargin = Val(mdiform.BillTopMargin)
            End If
            If mdiform.BillFooter = "yes" Then
                ' LabTime is split on "|". The first part is centred at 743 - BMargin in bFont, a
                ' second part goes at 760 - BMargin in sFont, and any further parts are ignored.
                FontWidth = 292 - (e.Graphics.MeasureString(mdiform.LabTime.Split("|")(0), bFont).Width / 2)
                e.Graphics.DrawString(mdiform.LabTime.Split("|")(0), bFont, Brushes.Black, lMargin + FontWidth, 743 - BMargin)
                If mdiform.LabTime.Split("|").Count > 1 Then
                    FontWidth = 292 - (e.Graphics.MeasureString(mdiform.LabTime.Split("|")(1), sFont).Width / 2)
                    e.Graphics.DrawString(mdiform.LabTime.Split("|")(1), sFont, Brushes.Black, lMargin + FontWidth, 760 - BMargin)
                End If

            ElseIf mdiform.BillFooter = "image" Then
                SetHeaderNFooter()
                If Not IsNothing(Footer) Then
                    Using FooterImage As System.Drawing.Image = System.Drawing.Image.FromStream(Footer)
                        e.Graphics.DrawImage(FooterImage, lMargin + 40, 740, 480, 50)
                    End Using
                End If
            Else
                ' As with the header, BMargin is reloaded from the setting only in this branch;
                ' otherwise it keeps its earlier value.
                BMargin = Val(mdiform.BillBottomMargin)
            End If
            ' The box starts at tMargin + 70 and is 670 - tMargin - BMargin tall, so its bottom
            ' edge always lands at 740 - BMargin whatever tMargin is.
            e.Graphics.DrawRectangle(Pens.Black, lMargin + 40, tMargin + 70, 480, 670 - tMargin - BMargin)
            ' Captions sit at x 40, colons at x 100 and values at x 106 in three rows 20 units
            ' apart.
            e.Graphics.DrawString(mdiform.BillNo, pFont, Brushes.Black, lMargin + 40, tMargin + 80) 'Bill No
            e.Graphics.DrawString(mdiform.PName, pFont, Brushes.Black, lMargin + 40, tMargin + 100) 'Patient Name
            e.Graphics.DrawString(mdiform.RefBy, pFont, Brushes.Black, lMargin + 40, tMargin + 120) 'Referred by

            e.Graphics.DrawString(":", pFont, Brushes.Black, lMargin + 100, tMargin + 80)
            e.Graphics.DrawString(":", pFont, Brushes.Black, lMargin + 100, tMargin + 100)
            e.Graphics.DrawString(":", pFont, Brushes.Black, lMargin + 100, tMargin + 120)

            e.Graphics.DrawString(ActBillNumber, bFont, Brushes.Black, lMargin + 106, tMargin + 80) 'Bill No
            e.Graphics.DrawString(CusName.Text, bFont, Brushes.Black, lMargin + 106, tMargin + 100) 'Patient Name
            e.Graphics.DrawString(cbodr.Text, pFont, Brushes.Black, lMargin + 106, tMargin + 120) 'Referred by

            e.Graphics.DrawString(mdiform.PidNo, pFont, Brushes.Black, lMargin + 200, tMargin + 80) 'Pateint Number
            e.Graphics.DrawString(":", pFont, Brushes.Black, lMargin + 250, tMargin + 80)
            e.Graphics.DrawString(CusID.Text, bFont, Brushes.Black, lMargin + 256, tMargin + 80) 'Pateint Number

            ' The date and time printed are those at drawing time, so each page of one bill can
            ' show a different minute.
            e.Graphics.DrawString(Format(Now, "dd-MMM-yyyy hh:mm tt"), pFont, Brushes.Black, lMargin + 360, tMargin + 80) 'DateTime
            e.Graphics.DrawString(mdiform.AgeSex, pFont, Brushes.Black, lMargin + 360, tMargin + 100) 'AgeSex
            e.Graphics.DrawString(mdiform.Phone, pFont, Brushes.Black, lMargin + 360, tMargin + 120) 'Mobile
            If male.Checked = True Then
                Sex = "Male"
            Else
                Sex = "Female"
            End If
            ' A blank or zero age gives no "Yrs" part, which leaves e.g. "/Male" alone.
            If Val(Trim(CusAge.Text)) <> 0 Then
                AgeSex = Trim(CusAge.Text) & "Yrs"
            Else
                AgeSex = ""
            End If
            If Trim(CusMonth.Text) <> "" Then
                Month = " " & Trim(CusMonth.Text)
            Else
                Month = ""
            End If
            ' "25Yrs 3/Male" is 12 characters and uses pFont. "25Yrs 3/Female" is 14 characters,
            ' so it switches to sFont, nudged down 3 units, and the colons move to x 415.
            If Len(AgeSex & Month & "/" & Sex) > 12 Then
                e.Graphics.DrawString(": ", pFont, Brushes.Black, lMargin + 415, tMargin + 100) 'AgeSex
                e.Graphics.DrawString(AgeSex & Month & "/" & Sex, sFont, Brushes.Black, lMargin + 420, tMargin + 103) 'AgeSex
                e.Graphics.DrawString(": " & CusMob.Text, pFont, Brushes.Black, lMargin + 415, tMargin + 120) 'Mobile
            Else
                e.Graphics.DrawString(": " & AgeSex & Month & "/" & Sex, pFont, Brushes.Black, lMargin + 420, tMargin + 100) 'AgeSex
                e.Graphics.DrawString(": " & CusMob.Text, pFont, Brushes.Black, lMargin + 420, tMargin + 120) 'Mobile
            End If
            ' A blank age also has Val 0, so it sets IsChild. The flag is only ever set here,
            ' never cleared.
            If Val(CusAge.Text) <= 10 Then
                IsChild = True
            End If
            e.Graphics.DrawLine(Pens.Black, lMargin + 40, tMargin + 140, lMargin + 520, tMargin + 140)
            e.Graphics.DrawString("SN", bFont, Brushes.Black, lMargin + 55, tMargin + 145)
            ' The column dividers at x 100 and 420 run down to the totals line at 677 - BMargin.
            e.Graphics.DrawLine(Pens.Black, lMargin + 100, tMargin + 140, lMargin + 100, 677 - BMargin)
            e.Graphics.DrawString(mdiform.TestName, bFont, Brushes.Black, lMargin + 120, tMargin + 145)
            e.Graphics.DrawLine(Pens.Black, lMargin + 420, tMargin + 140, lMargin + 420, 677 - BMargin)
            e.Graphics.DrawString(mdiform.Amount, bFont, Brushes.Black, lMargin + 440, tMargin + 145)
            e.Graphics.DrawLine(Pens.Black, lMargin + 40, tMargin + 170, lMargin + 520, tMargin + 170)
            ' height starts at tMargin + 160 and grows before each row is drawn, so the first row
            ' sits at tMargin + 160 + lheight.
            Dim SN As Integer, count As Integer, height As Integer = tMargin + 160, lheight As Integer
            ' Counts 7 to 9 use 18 units per row and 11 or more use 15. Every other count uses 25,
            ' including 6 and 10.
            If DGW1.RowCount < 6 Then
                lheight = 25
            ElseIf DGW1.RowCount > 6 And DGW1.RowCount < 10 Then
                lheight = 18
            ElseIf DGW1.RowCount > 10 Then
                lheight = 15
            Else
                lheight = 25
            End If
            SN = 0
            ' SN counts rows drawn on this page only. Cells 1, 2 and 3 of each grid row are
            ' printed, and cell 0 is not.
            For count = StartTest To DGW1.RowCount - 1
                SN = SN + 1
                height = height + lheight
                e.Graphics.DrawString(DGW1.Rows(count).Cells(1).Value, pFont, Brushes.Black, lMargin + 50, height)
                e.Graphics.DrawString(DGW1.Rows(count).Cells(2).Value, pFont, Brushes.Black, lMargin + 120, height)
                ' The amount is right-aligned to lMargin + 500 by subtracting its measured width.
                e.Graphics.DrawString(DGW1.Rows(count).Cells(3).Value, pFont, Brushes.Black, lMargin + 500 - e.Graphics.MeasureString(DGW1.Rows(count).Cells(3).Value, pFont).Width, height)

                ' The break comes after the 31st row on the page, or when the next row would reach
                ' the totals line at 677 - BMargin, if rows remain. The next PrintPage call resumes
                ' at count + 1, and the totals below are still drawn on this page.
                If (SN > 30 OrElse height + 2 * lheight > 677 - BMargin) And count < DGW1.RowCount - 1 Then
                    SN = 0
                    StartTest = count + 1
                    e.HasMorePages = True
                    Exit For
                End If
            Next

            ' Whatever the number of rows, the totals block is anchored to the bottom of the box,
            ' starting at 680 - BMargin.
            e.Graphics.DrawLine(Pens.Black, lMargin + 40, 677 - BMargin, lMargin + 520, 677 - BMargin)
            height = 680 - BMargin
            e.Graphics.DrawString(mdiform.Total, bFont, Brushes.Black, lMargin + 320, height)
            e.Graphics.DrawString(TxtTotal.Text, bFont, Brushes.Black, lMargin + 500 - e.Graphics.MeasureString(TxtTotal.Text, bFont).Width, height)
            ' When there is a discount, the right column holds total, discount and grand total.
            ' Advance and balance then move left and are right-aligned at lMargin + 280. Without a
            ' discount all four stack in the right column.
            If Val(TxtDiscount.Text) > 0 Then
                e.Graphics.DrawString(mdiform.Discount, bFont, Brushes.Black, lMargin + 320, height + 20) 'Discount
                e.Graphics.DrawString(TxtDiscount.Text, bFont, Brushes.Black, lMargin + 500 - e.Graphics.MeasureString(TxtDiscount.Text, bFont).Width, height + 20) 'Discount
                e.Graphics.DrawString(mdiform.GTotal, bFont, Brushes.Black, lMargin + 320, height + 40)
                e.Graphics.DrawString(GTotal.Text, bFont, Brushes.Black, lMargin + 500 - e.Graphics.MeasureString(GTotal.Text, bFont).Width, height + 40)
                e.Graphics.DrawString(mdiform.Advance, bFont, Brushes.Black, lMargin + 100, height + 20) 'Advance
                ' The advance shown is txtAdv plus txtCard with commas stripped before Val,
                ' formatted to two decimals. For example, "1,000" and "500" print as 1500 with two
                ' decimals and the culture's grouping.
                e.Graphics.DrawString(FormatNumber(Val(txtAdv.Text.Replace(",", "")) + Val(txtCard.Text.Replace(",", "")), 2), bFont, Brushes.Black, lMargin + 280 - e.Graphics.MeasureString(FormatNumber(Val(txtAdv.Text.Replace(",", "")) + Val(txtCard.Text.Replace(",", "")), 2), bFont).Width, height + 20) 'Advance
                e.Graphics.DrawString(mdiform.Balance, bFont, Brushes.Black, lMargin + 100, height + 40)
                e.Graphics.DrawString(TxtBalance.Text, bFont, Brushes.Black, lMargin + 280 - e.Graphics.MeasureString(TxtBalance.Text, bFont).Width, height + 40)
            Else
                e.Graphics.DrawString(mdiform.Advance, bFont, Brushes.Black, lMargin + 320, height + 20) 'Advance
                e.Graphics.DrawString(FormatNumber(Val(txtAdv.Text.Replace(",", "")) + Val(txtCard.Text.Replace(",", "")), 2), bFont, Brushes.Black, lMargin + 500 - e.Graphics.MeasureString(FormatNumber(Val(txtAdv.Text.Replace(",", "")) + Val(txtCard.Text.Replace(",", "")), 2), bFont).Width, height + 20) 'Advance
                e.Graphics.DrawString(mdiform.Balance, bFont, Brushes.Black, lMargin + 320, height + 40)
                e.Graphics.DrawString(TxtBalance.Text, bFont, Brushes.Black, lMargin + 500 - e.Graphics.MeasureString(TxtBalance.Text, bFont).Width, height + 40)
            End If
            ' The setting is compared case-insensitively, so "Yes" and "YES" also print the
            ' technician line.
            If mdiform.PrintTechInBill.ToLower = "yes" Then
                e.Graphics.DrawString(mdiform.Technician, sFont, Brushes.Black, lMargin + 40, height + 55)

            End If
            ' Every coordinate above is drawn in the unit in effect before this line; the Inch
            ' setting applies only to drawing done on this Graphics afterwards.
            e.Graphics.PageUnit = System.Drawing.GraphicsUnit.Inch
        End If
    End Sub
End Class
