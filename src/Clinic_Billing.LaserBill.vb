' Draws the clinic's bills onto printed pages and sends raw text straight to a spooled printer.
' The laser layout and the wide Rate/Discount/Amount layout each draw one page per PrintPage
' event, using the form's patient fields, the DGW1 grid and the total boxes, with layout settings
' read from mdiform. Both layouts share the StartTest field. A page that fills up stores the next
' grid row there and sets HasMorePages, so the next event continues from that row. When the laser
' bill's header or footer mode is "image", SetHeaderNFooter first loads both pictures from the
' client database into the Header and Footer streams. RawPrinter wraps the spooler API in an open,
' start, write, end, close sequence.
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices
Imports MySql.Data.MySqlClient
Partial Public Class Clinic_Billing
    Inherits System.Windows.Forms.Form

#Region "Print"
    ''LASER PRINT ROUTINE STARTS HERE

    Private Sub SetHeaderNFooter()
        ' Loads the header and footer pictures of the client row with ID A01 into the Header and
        ' Footer streams. The client ID names the schema, so each backtick in it is doubled to
        ' keep the name inside the quoted identifier.
        Query = "SELECT `Header`, `Footer` FROM `" & Replace(mdiform.ClientID, "`", "``") & "`.`Client` WHERE `ID` ='A01';"
        ' Set when the user picks Retry. The method then calls itself again only after Finally has
        ' run, so each attempt finishes its own cleanup first.
        Dim retry As Boolean = False
        Try
            cn.Open()
            Dim cmd As New MySqlCommand(Query, cn)
            read = cmd.ExecuteReader
            ' With no matching row, both streams are cleared and the print handler skips the
            ' picture. If rows exist, a NULL column leaves that stream holding whatever an earlier
            ' call stored, and with several rows the last non-null value wins.
            If read.HasRows Then
                Do While read.Read
                    If Not IsDBNull(read.Item("Header")) Then
                        Dim img As Byte() = read.Item("Header")
                        ' The stream wraps the raw column bytes, which Image.FromStream in the
                        ' print handler decodes as a picture.
                        Header = New IO.MemoryStream(img)
                    End If

                    If Not IsDBNull(read.Item("Footer")) Then
                        Dim img As Byte() = read.Item("Footer")
                        Footer = New IO.MemoryStream(img)
                    End If
                Loop
            Else
                Header = Nothing : Footer = Nothing
            End If
            cn.Close()
        Catch myerror As MySqlException
            ' Only MySqlException is caught here; any other error leaves the method.
            If MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation) = DialogResult.Retry Then retry = True
        Finally
            cn.Dispose()
        End Try
        If retry Then SetHeaderNFooter()
    End Sub

    ''' <summary>
    ''' Draws one page of the laser bill, and prints nothing while ActBillNumber is empty. Every x
    ''' position is offset by the configured left margin LM, and the table spans LM+40 to LM+520.
    ''' </summary>
    Private Sub PrintLaserBill_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintLaserBill.PrintPage
        Dim LM As Integer = mdiform.BillLeftMargin
        Dim CusSex$ = "", ThisAge$ = "", intMth$ = "", a As Single, b As Integer, c As Integer
        If Not ActBillNumber = "" Then

            If mdiform.BillHeader = "yes" Then
                ' A lab name wider than 500 units makes the code swap the shared NFont for a bold
                ' HFontName font at FontSize + 4 and dispose the old one. The new font stays in
                ' use for later pages and bills.
                Dim size As SizeF = e.Graphics.MeasureString(mdiform.LabName.Replace("|", " "), NFont)
                a = Convert.ToSingle(size.Width)
                If a > 500 Then
                    Dim OldFont As Font = NFont
                    NFont = New Font(HFontName, FontSize + 4, FontStyle.Bold)
                    If Not IsNothing(OldFont) Then OldFont.Dispose()
                End If
                ' Text is centred on LM + 292 by starting half its width to the left. For a name
                ' 300 units wide, a = 142, so the name spans LM+142 to LM+442.
                a = Convert.ToSingle(292 - e.Graphics.MeasureString(mdiform.LabName.Replace("|", " "), NFont).Width / 2)
                e.Graphics.DrawString(mdiform.LabName.Replace("|", " "), NFont, Brushes.Black, LM + a, CSng(tMargin))
                a = Convert.ToSingle(292 - e.Graphics.MeasureString(mdiform.LabAddress, pFont).Width / 2)
                e.Graphics.DrawString(mdiform.LabAddress, pFont, Brushes.Black, LM + a, CSng(tMargin + 25))
                a = Convert.ToSingle(292 - e.Graphics.MeasureString(mdiform.LabTel, pFont).Width / 2)
                e.Graphics.DrawString(mdiform.LabTel, pFont, Brushes.Black, LM + a, CSng(tMargin + 45))
            ElseIf mdiform.BillHeader = "image" Then
                ' The pictures are reloaded from the database on every page that uses image mode,
                ' and the footer branch below does the same.
                SetHeaderNFooter()
                If Not IsNothing(Header) Then
                    Using img As Image = Image.FromStream(Header)
                        ' The header image is stretched to 480 wide and tMargin + 50 tall, so a
                        ' larger top margin gives a taller header.
                        e.Graphics.DrawImage(img, LM + 40, 20, 480, tMargin + 50)
                    End Using
                End If
            Else
                ' tMargin is taken from the settings only when the header is neither text nor
                ' image; otherwise it keeps its current value.
                tMargin = Val(mdiform.BillTopMargin)
            End If

            If mdiform.BillFooter = "yes" Then

                ' LabTime may hold two lines separated by |. The first goes in bold at 743 -
                ' BMargin, and the second, if present, goes in the small font 17 units lower.
                a = Convert.ToSingle(292 - e.Graphics.MeasureString(mdiform.LabTime.Split("|")(0), bFont).Width / 2)
                e.Graphics.DrawString(mdiform.LabTime.Split("|")(0), bFont, Brushes.Black, LM + a, CSng(743 - BMargin))
                If mdiform.LabTime.Split("|").Count > 1 Then
                    a = Convert.ToSingle(292 - e.Graphics.MeasureString(mdiform.LabTime.Split("|")(1), sFont).Width / 2)
                    e.Graphics.DrawString(mdiform.LabTime.Split("|")(1), sFont, Brushes.Black, LM + a, CSng(760 - BMargin))
                End If
            ElseIf mdiform.BillFooter = "image" Then
                SetHeaderNFooter()
                If Not IsNothing(Footer) Then
                    Using img As Image = Image.FromStream(Footer)
                        e.Graphics.DrawImage(img, LM + 40, 740, 480, 50)
                    End Using
                End If
            Else
                ' As with tMargin, BMargin comes from the settings only in the no-footer case.
                BMargin = Val(mdiform.BillBottomMargin)
            End If
            ' The frame's bottom is tMargin + 70 + (670 - tMargin) - BMargin = 740 - BMargin, so
            ' it ends at the same height whatever the top margin.
            e.Graphics.DrawRectangle(Pens.Black, LM + 40, tMargin + 70, 480, (670 - tMargin) - BMargin)

            'Bdata
            e.Graphics.DrawString("BillNo", pFont, Brushes.Black, LM + 40, tMargin + 80)
            e.Graphics.DrawString("Name", pFont, Brushes.Black, LM + 40, tMargin + 100)
            e.Graphics.DrawString("Ref.By", pFont, Brushes.Black, LM + 40, tMargin + 120)

            e.Graphics.DrawString(":", pFont, Brushes.Black, LM + 100, tMargin + 80)
            e.Graphics.DrawString(":", pFont, Brushes.Black, LM + 100, tMargin + 100)
            e.Graphics.DrawString(":", pFont, Brushes.Black, LM + 100, tMargin + 120)

            ' Labels at LM+40, colons at LM+100 and values at LM+106 form three aligned columns;
            ' the bill number and name are bold.
            e.Graphics.DrawString(ActBillNumber, bFont, Brushes.Black, LM + 106, tMargin + 80)
            e.Graphics.DrawString(CusName.Text, bFont, Brushes.Black, LM + 106, tMargin + 100)
            e.Graphics.DrawString(cbodr.Text, pFont, Brushes.Black, LM + 106, tMargin + 120)

            'RightBdata
            e.Graphics.DrawString(mdiform.PidNo, pFont, Brushes.Black, LM + 200, tMargin + 80)
            e.Graphics.DrawString(":", pFont, Brushes.Black, LM + 250, tMargin + 80)
            e.Graphics.DrawString(CusID.Text, bFont, Brushes.Black, LM + 256, tMargin + 80)

            e.Graphics.DrawString(Format(Now(), "dd-MMM-yyyy hh:mm tt"), pFont, Brushes.Black, LM + 360, tMargin + 80)
            e.Graphics.DrawString("Age/Sex", pFont, Brushes.Black, LM + 360, tMargin + 100)
            e.Graphics.DrawString(mdiform.Phone, pFont, Brushes.Black, LM + 360, tMargin + 120)
            ' Sex prints as Male only when the male option is checked; any other state prints
            ' Female.
            If male.Checked Then
                CusSex = "Male"
            Else
                CusSex = "Female"
            End If

            ' An age of 0 or non-numeric text prints no years. The month text is appended with a
            ' leading space when present.
            If Not Val(Trim(CusAge.Text)) = 0 Then
                ThisAge = Trim(CusAge.Text) & "Yrs"
            Else
                ThisAge = ""
            End If

            If Not Trim(CusMonth.Text) = "" Then
                intMth = " " & Trim(CusMonth.Text)
            Else
                intMth = ""
            End If

            ' Long age/sex strings switch to the small font, drawn 3 units lower with a separate
            ' colon at LM+415. For example, 45Yrs/Female is exactly 12 characters and stays in
            ' pFont, while 45Yrs 6/Female (14 characters) uses sFont.
            If Len(ThisAge & intMth & "/" & CusSex) > 12 Then
                e.Graphics.DrawString(": ", pFont, Brushes.Black, LM + 415, tMargin + 100)
                e.Graphics.DrawString(ThisAge & intMth & "/" & CusSex, sFont, Brushes.Black, LM + 420, tMargin + 103)
                e.Graphics.DrawString(": " & CusMob.Text, pFont, Brushes.Black, LM + 415, tMargin + 120)
            Else
                e.Graphics.DrawString(": " & ThisAge & intMth & "/" & CusSex, pFont, Brushes.Black, LM + 420, tMargin + 100)
                e.Graphics.DrawString(": " & CusMob.Text, pFont, Brushes.Black, LM + 420, tMargin + 120)
            End If


            ' Val of an empty age is 0, so a blank age also marks the patient as a child. The flag
            ' is only ever set here, never cleared.
            If Val(CusAge.Text) <= 10 Then IsChild = True
            e.Graphics.DrawLine(Pens.Black, LM + 40, tMargin + 140, LM + 520, tMargin + 140)

            'table header
            e.Graphics.DrawString(mdiform.SIDNo, bFont, Brushes.Black, LM + 55, tMargin + 145)
            ' Column dividers run from the header rule down to the totals line at 677 - BMargin.
            e.Graphics.DrawLine(Pens.Black, LM + 110, tMargin + 140, LM + 110, (677 - BMargin))
            e.Graphics.DrawString(mdiform.TestName, bFont, Brushes.Black, LM + 120, tMargin + 145)
            e.Graphics.DrawLine(Pens.Black, LM + 420, tMargin + 140, LM + 420, (677 - BMargin))
            e.Graphics.DrawString(mdiform.Amount, bFont, Brushes.Black, LM + 440, tMargin + 145)

            e.Graphics.DrawLine(Pens.Black, LM + 40, tMargin + 170, LM + 520, tMargin + 170)

            ' tMgn starts 10 units above the header rule at tMargin + 170. Each row first adds the
            ' spacing r, so the first row lands at tMargin + 160 + r.
            Dim tMgn As Integer = tMargin + 160
            Dim r As Integer
            ' Row spacing shrinks as the row count grows: under 6 rows gives 25, 7 to 9 gives 18,
            ' and 11 or more gives 15. Counts of exactly 6 or 10 use 25.
            If DGW1.RowCount < 6 Then
                r = 25
            ElseIf DGW1.RowCount > 6 And DGW1.RowCount < 10 Then
                r = 18
            ElseIf DGW1.RowCount > 10 Then
                r = 15
            Else
                r = 25
            End If
            b = 0
            ' StartTest is the first grid row for this page. A page holds at most 31 rows, fewer
            ' when the next row would reach the totals line at 677 - BMargin. When the limit is
            ' reached and rows remain, the next index is saved and another page is requested.
            For c = StartTest To DGW1.RowCount - 1
                b += 1
                tMgn += r
                e.Graphics.DrawString(DGW1.Rows(c).Cells(1).Value, pFont, Brushes.Black, LM + 50, tMgn)
                e.Graphics.DrawString(DGW1.Rows(c).Cells(2).Value, pFont, Brushes.Black, LM + 120, tMgn)
                ' The amount is right-aligned on LM+500 by subtracting its measured width.
                e.Graphics.DrawString(DGW1.Rows(c).Cells(3).Value, pFont, Brushes.Black, LM + 500 - e.Graphics.MeasureString(DGW1.Rows(c).Cells(3).Value, pFont).Width, tMgn)

                ' The height test reserves two row spacings. With tMargin 100, BMargin 0 and r 25,
                ' rows land at 285, 310 and so on. The fifteenth row, at 635, makes 635 + 50
                ' exceed 677, so 15 rows fit. The test on c keeps the last row from starting an
                ' empty page.
                If (b > 30 OrElse tMgn + 2 * r > 677 - BMargin) AndAlso c < DGW1.RowCount - 1 Then
                    b = 0
                    StartTest = c + 1
                    e.HasMorePages = True
                    Exit For
                End If
            Next

            ' The totals block is drawn on every page, including pages that continue onto another.
            e.Graphics.DrawLine(Pens.Black, LM + 40, 677 - BMargin, LM + 520, 677 - BMargin)

            tMgn = 680 - BMargin
            e.Graphics.DrawString(mdiform.Total, bFont, Brushes.Black, LM + 320, tMgn)
            e.Graphics.DrawString(TxtTotal.Text, bFont, Brushes.Black, LM + 500 - e.Graphics.MeasureString(TxtTotal.Text, bFont).Width, tMgn)
            ' With a discount, Total, Discount and Grand Total fill the right column, and Advance
            ' and Balance move to the left column, right-aligned on LM+280. Without a discount,
            ' Advance and Balance sit under Total on the right.
            If Val(TxtDiscount.Text) > 0 Then
                e.Graphics.DrawString(mdiform.Discount, bFont, Brushes.Black, LM + 320, tMgn + 20)
                e.Graphics.DrawString(TxtDiscount.Text, bFont, Brushes.Black, LM + 500 - e.Graphics.MeasureString(TxtDiscount.Text, bFont).Width, tMgn + 20)

                e.Graphics.DrawString(mdiform.GTotal, bFont, Brushes.Black, LM + 320, tMgn + 40)
                e.Graphics.DrawString(GTotal.Text, bFont, Brushes.Black, LM + 500 - e.Graphics.MeasureString(GTotal.Text, bFont).Width, tMgn + 40)

                e.Graphics.DrawString(mdiform.Advance, bFont, Brushes.Black, LM + 100, tMgn + 20)
                e.Graphics.DrawString(txtAdv.Text, bFont, Brushes.Black, LM + 280 - e.Graphics.MeasureString(txtAdv.Text, bFont).Width, tMgn + 20)

                e.Graphics.DrawString(mdiform.Balance, bFont, Brushes.Black, LM + 100, tMgn + 40)
                e.Graphics.DrawString(TxtBalance.Text, bFont, Brushes.Black, LM + 280 - e.Graphics.MeasureString(TxtBalance.Text, bFont).Width, tMgn + 40)

            Else

                e.Graphics.DrawString(mdiform.Advance, bFont, Brushes.Black, LM + 320, tMgn + 20)
                e.Graphics.DrawString(txtAdv.Text, bFont, Brushes.Black, LM + 500 - e.Graphics.MeasureString(txtAdv.Text, bFont).Width, tMgn + 20)

                e.Graphics.DrawString(mdiform.Balance, bFont, Brushes.Black, LM + 320, tMgn + 40)
                e.Graphics.DrawString(TxtBalance.Text, bFont, Brushes.Black, LM + 500 - e.Graphics.MeasureString(TxtBalance.Text, bFont).Width, tMgn + 40)
            End If

            ' The technician line is printed when the setting reads yes in any letter case.
            If mdiform.PrintTechInBill.ToLower = "yes" Then e.Graphics.DrawString(mdiform.Technician, sFont, Brushes.Black, LM + 40, tMgn + 55)

            ' PageUnit is changed only after all drawing, so every coordinate above is in the
            ' event's default page units.
            e.Graphics.PageUnit = GraphicsUnit.Inch


        End If

    End Sub

    ''' <summary>
    ''' The wide bill with Rate, Discount and Amount columns. A clinic item has one rate, so Rate
    ''' and Amount both come from the rate column and the per-item discount is 0.00.
    ''' </summary>
    Private Sub PrintBillDoubleRate_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintBillDoubleRate.PrintPage
        ' Unlike the laser bill, positions here are absolute, and headings are centred on the page
        ' width from PageBounds rather than on a fixed offset.
        If ActBillNumber <> "" Then
            Dim X As Single
            Dim y, TotHt, count, i As Integer
            ' AgeSex builds text such as 45Yrs 6/Male; a blank age still yields /Male or /Female.
            Dim AgeSex As String = Trim(CusAge.Text)
            If AgeSex <> "" Then AgeSex = AgeSex & "Yrs"
            If Trim(CusMonth.Text) <> "" Then AgeSex = AgeSex & " " & Trim(CusMonth.Text)
            If male.Checked Then AgeSex = AgeSex & "/Male" Else AgeSex = AgeSex & "/Female"

            X = e.PageBounds.Width / 2 - (e.Graphics.MeasureString(mdiform.LabName, hFont)).Width / 2
            e.Graphics.DrawString(mdiform.LabName, hFont, Brushes.Black, X, tMargin)
            X = e.PageBounds.Width / 2 - (e.Graphics.MeasureString(mdiform.LabAddress, pFont)).Width / 2
            e.Graphics.DrawString(mdiform.LabAddress, pFont, Brushes.Black, X, tMargin + 25)
            X = e.PageBounds.Width / 2 - (e.Graphics.MeasureString(mdiform.LabTel, pFont)).Width / 2
            e.Graphics.DrawString(mdiform.LabTel, pFont, Brushes.Black, X, tMargin + 45)

            ' The frame and column dividers have fixed bottoms (the rule at 460 and the box ending
            ' at tMargin + 520), so only the upper part shifts with tMargin.
            e.Graphics.DrawRectangle(Pens.Black, 40, tMargin + 70, 730, 450)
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

            ' LabTime is centred whole at y 540, below the totals, without splitting on |.
            X = e.PageBounds.Width / 2 - (e.Graphics.MeasureString(mdiform.LabTime, bFont)).Width / 2
            e.Graphics.DrawString(mdiform.LabTime, bFont, Brushes.Black, X, 540)
            y = tMargin + 160
            ' Spacing is 25 for under 6 rows, 18 for 6 to 9 rows and 15 for 10 or more. For 8
            ' rows, TotHt = 18, so rows fall at tMargin + 178, tMargin + 196 and onward.
            If DGW1.RowCount < 6 Then
                TotHt = 25
            ElseIf DGW1.RowCount >= 6 And DGW1.RowCount < 10 Then
                TotHt = 18
            Else
                TotHt = 15
            End If

            count = 0
            For i = StartTest To DGW1.RowCount - 1
                count += 1
                y = y + TotHt
                e.Graphics.DrawString(DGW1.Rows(i).Cells(1).Value, pFont, Brushes.Black, 60, y)
                e.Graphics.DrawString(DGW1.Rows(i).Cells(2).Value, pFont, Brushes.Black, 130, y)
                ' Each row prints Amount right-aligned on 760, a fixed 0.00 discount on 670, and
                ' the same rate again as Rate on 580.
                e.Graphics.DrawString(DGW1.Rows(i).Cells(3).Value, pFont, Brushes.Black, 760 - (e.Graphics.MeasureString(DGW1.Rows(i).Cells(3).Value, pFont)).Width, y)
                e.Graphics.DrawString("0.00", pFont, Brushes.Black, 670 - (e.Graphics.MeasureString("0.00", pFont)).Width, y)
                e.Graphics.DrawString(DGW1.Rows(i).Cells(3).Value, pFont, Brushes.Black, 580 - (e.Graphics.MeasureString(DGW1.Rows(i).Cells(3).Value, pFont)).Width, y)
                ' 17 rows go on a page; the rest continue on the next one.
                If count > 16 And i < DGW1.RowCount - 1 Then
                    count = 0
                    StartTest = i + 1
                    e.HasMorePages = True
                    Exit For
                End If
            Next

            ' Totals start at the fixed 460 rule whatever tMargin is. The total is printed under
            ' both Amount and Rate, with a 0.00 discount between them.
            e.Graphics.DrawLine(Pens.Black, 40, 460, 770, 460)
            y = 470
            e.Graphics.DrawString(mdiform.Total, bFont, Brushes.Black, 430, y)
            e.Graphics.DrawString(TxtTotal.Text, bFont, Brushes.Black, 750 - (e.Graphics.MeasureString(TxtTotal.Text, bFont)).Width, y)
            e.Graphics.DrawString(TxtTotal.Text, bFont, Brushes.Black, 580 - (e.Graphics.MeasureString(TxtTotal.Text, bFont)).Width, y)
            e.Graphics.DrawString("0.00", bFont, Brushes.Black, 670 - (e.Graphics.MeasureString("0.00", bFont)).Width, y)
            ' A special discount adds its own line and Grand Total on the right. It also moves
            ' Advance and Balance to a left block right-aligned on 360 and draws two vertical
            ' dividers, at 260 and 380, between 460 and 540.
            If Val(TxtDiscount.Text) > 0 Then
                e.Graphics.DrawString("Special Discount", bFont, Brushes.Black, 540, y + 20)
                e.Graphics.DrawString(TxtDiscount.Text, bFont, Brushes.Black, 750 - (e.Graphics.MeasureString(TxtDiscount.Text, bFont)).Width, y + 20)
                e.Graphics.DrawString(mdiform.GTotal, bFont, Brushes.Black, 430, y + 40)
                e.Graphics.DrawString(GTotal.Text, bFont, Brushes.Black, 750 - (e.Graphics.MeasureString(GTotal.Text, bFont)).Width, y + 40)
                e.Graphics.DrawString(mdiform.Advance, bFont, Brushes.Black, 150, y + 20)
                e.Graphics.DrawString(txtAdv.Text, bFont, Brushes.Black, 360 - (e.Graphics.MeasureString(txtAdv.Text, bFont)).Width, y + 20)
                e.Graphics.DrawString(mdiform.Balance, bFont, Brushes.Black, 150, y + 40)
                e.Graphics.DrawString(TxtBalance.Text, bFont, Brushes.Black, 360 - (e.Graphics.MeasureString(TxtBalance.Text, bFont)).Width, y + 40)
                e.Graphics.DrawLine(Pens.Black, 260, 460, 260, 540)
                e.Graphics.DrawLine(Pens.Black, 380, 460, 380, 540)
            Else
                e.Graphics.DrawString(mdiform.Advance, bFont, Brushes.Black, 430, y + 20)
                e.Graphics.DrawString(txtAdv.Text, bFont, Brushes.Black, 750 - (e.Graphics.MeasureString(txtAdv.Text, bFont)).Width, y + 20)
                e.Graphics.DrawString(mdiform.Balance, bFont, Brushes.Black, 430, y + 40)
                e.Graphics.DrawString(TxtBalance.Text, bFont, Brushes.Black, 750 - (e.Graphics.MeasureString(TxtBalance.Text, bFont)).Width, y + 40)
            End If
            ' As in the laser bill, the technician line follows a case-insensitive yes setting and
            ' sits 55 units below the totals start.
            If mdiform.PrintTechInBill.ToLower = "yes" Then e.Graphics.DrawString(mdiform.Technician, sFont, Brushes.Black, 40, y + 55)
            e.Graphics.PageUnit = GraphicsUnit.Inch
        End If
    End Sub
    'RAW for POS70/80
#End Region

#Region "Form1.designer.vb"
    Partial Public Class RawPrinter
        ' API declarations:
        <DllImport("winspool.drv", CharSet:=CharSet.Unicode, SetLastError:=True, CallingConvention:=CallingConvention.StdCall)> _
        Private Shared Function OpenPrinter(ByVal pPrinterName As String, ByRef phPrinter As IntPtr, ByVal pDefault As Int32) As Int64
        End Function

        ''' <summary>
        ''' Level 1 passes the DOCINFO structure declared under Clinic_Billdetails.RawPrinter, which
        ''' carries the document name, output file and data type.
        ''' </summary>
        <DllImport("winspool.drv", CharSet:=CharSet.Unicode, CallingConvention:=CallingConvention.StdCall)> _
        Private Shared Function StartDocPrinter(ByVal hPrinter As IntPtr, ByVal Level As Int32, ByRef pDocInfo As Clinic_Billdetails.RawPrinter.DOCINFO) As Int64
        End Function

        <DllImport("winspool.drv", ExactSpelling:=True, CharSet:=CharSet.Unicode, CallingConvention:=CallingConvention.StdCall)> _
        Private Shared Function StartPagePrinter(ByVal hPrinter As IntPtr) As Int64
        End Function
        ''' <summary>
        ''' Only WritePrinter marshals the string as ANSI. In a single-byte code page each character
        ''' becomes one byte, so the character count passed as the buffer length matches the bytes
        ''' sent.
        ''' </summary>
        <DllImport("winspool.drv", ExactSpelling:=True, CharSet:=CharSet.Ansi, CallingConvention:=CallingConvention.StdCall)> _
        Private Shared Function WritePrinter(ByVal hPrinter As IntPtr, ByVal data As String, ByVal buf As Int32, ByRef pcWritten As Int32) As Int64
        End Function
        <DllImport("winspool.drv", ExactSpelling:=True, CharSet:=CharSet.Unicode, CallingConvention:=CallingConvention.StdCall)> _
        Private Shared Function EndPagePrinter(ByVal hPrinter As IntPtr) As Int64
        End Function
        <DllImport("winspool.drv", ExactSpelling:=True, CharSet:=CharSet.Unicode, CallingConvention:=CallingConvention.StdCall)> _
        Private Shared Function EndDocPrinter(ByVal hPrinter As IntPtr) As Int64
        End Function

        <DllImport("winspool.drv", ExactSpelling:=True, CharSet:=CharSet.Unicode, CallingConvention:=CallingConvention.StdCall)> _
        Private Shared Function ClosePrinter(ByVal hPrinter As IntPtr) As Int64
        End Function

        ''' <summary>
        ''' Sends a string to the named printer as one raw spooler job. The text reaches the printer
        ''' unchanged, so any printer control codes must already be in it.
        ''' </summary>
        Public Shared Sub SendToPrinter(ByVal printerJobName As String, ByVal rawStringToSendToThePrinter As String, ByVal printerNameAsDescribedByPrintManager As String)
            Dim hPrinter As IntPtr = New IntPtr
            Dim di As New Clinic_Billdetails.RawPrinter.DOCINFO()
            Dim dwBytesWritten As Int32 = 0
            di.DocumentName = printerJobName
            ' Leaving DataType empty lets the spooler use its default data type for the job.
            di.DataType = Nothing
            di.OutputFile = Nothing

            ' The spooler calls must run in this nesting order: open, start document, start page,
            ' write, then close each in reverse. A failed open raises a Win32Exception.
            If (OpenPrinter(printerNameAsDescribedByPrintManager, hPrinter, 0) And &HFFFFFFFFL) = 0 Then Throw New System.ComponentModel.Win32Exception(Marshal.GetLastWin32Error())
            Call StartDocPrinter(hPrinter, 1, di)
            Call StartPagePrinter(hPrinter)
            Call WritePrinter(hPrinter, rawStringToSendToThePrinter, rawStringToSendToThePrinter.Length, dwBytesWritten)
            Call EndPagePrinter(hPrinter)
            Call EndDocPrinter(hPrinter)
            Call ClosePrinter(hPrinter)
        End Sub
    End Class
#End Region
End Class
