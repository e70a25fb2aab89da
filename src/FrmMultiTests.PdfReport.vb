' Builds a PDF lab report for the current bill from the rows of grid DGW1, using PdfSharp for
' layout and output. PdfReport first sets up the fonts and the first A4 page. It then draws the
' header block chosen by mdiform.ResultStyle and walks the grid rows top to bottom, drawing group
' headings, ordinary results and culture blocks while tracking the vertical pen position Oy. It
' starts a new page when a row asks for one or Oy passes the bottom limit, draws a sign-off block
' on the last page, and saves the file. Form-level fields such as ThisBillNo, ShowHead, Header,
' Footer, TechSign, TechDetails, PageNumber and TotalPages must be set before the call.
Partial Public Class FrmMultiTests
    Inherits System.Windows.Forms.Form
#Region "Pdf Report"
    ''' <summary>
    ''' SaveOnly chooses where the file goes: False writes it beside the executable without any
    ''' message, True writes it to the desktop and tells the user.
    ''' </summary>
    Private Sub PdfReport(ByVal SaveOnly As Boolean)

        Dim pdfDoc As New PdfSharp.Pdf.PdfDocument
        pdfDoc.Info.Title = "Created with EasyLab"
        Dim RptFont As String = mdiform.rptFontname
        Dim RptFontSize As Integer = mdiform.rptFontsize
        Dim gfx As PdfSharp.Drawing.XGraphics
        Dim myFont3 As PdfSharp.Drawing.XFont
        Dim myFont As PdfSharp.Drawing.XFont
        Dim myFont1 As PdfSharp.Drawing.XFont
        Dim myFont2 As PdfSharp.Drawing.XFont
        Dim myFont5 As PdfSharp.Drawing.XFont
        Dim myFont6 As PdfSharp.Drawing.XFont
        Dim myFont7 As PdfSharp.Drawing.XFont
        Dim myFont8 As PdfSharp.Drawing.XFont
        Dim myFont4 As PdfSharp.Drawing.XFont
        Dim myFont9 As PdfSharp.Drawing.XFont
        Dim HL9 As String
        Dim HL10 As String
        Dim page As PdfSharp.Pdf.PdfPage
        Dim PageCount As Integer = 0
        ' Fonts are derived from the configured report font and size: myFont2 is plain body text,
        ' myFont1 bold, myFont4 underlined group headings, myFont bold underlined culture
        ' headings, myFont5 italic remarks, myFont6 bold small, and myFont7 and myFont8 plain at
        ' two points smaller. For a size of 10 the small fonts are 8 points and myFont3 is 14.
        myFont2 = New PdfSharp.Drawing.XFont(RptFont, RptFontSize)
        myFont8 = New PdfSharp.Drawing.XFont(RptFont, RptFontSize - 2)
        myFont6 = New PdfSharp.Drawing.XFont(RptFont, RptFontSize - 2, PdfSharp.Drawing.XFontStyle.Bold)
        myFont7 = New PdfSharp.Drawing.XFont(RptFont, RptFontSize - 2)
        myFont5 = New PdfSharp.Drawing.XFont(RptFont, RptFontSize - 2, PdfSharp.Drawing.XFontStyle.Italic)
        myFont1 = New PdfSharp.Drawing.XFont(RptFont, RptFontSize, PdfSharp.Drawing.XFontStyle.Bold)
        myFont4 = New PdfSharp.Drawing.XFont(RptFont, RptFontSize, PdfSharp.Drawing.XFontStyle.Underline)
        myFont = New PdfSharp.Drawing.XFont(RptFont, RptFontSize, PdfSharp.Drawing.XFontStyle.Bold Or PdfSharp.Drawing.XFontStyle.Underline)
        myFont9 = New PdfSharp.Drawing.XFont(RptFont, RptFontSize, PdfSharp.Drawing.XFontStyle.Italic)
        myFont3 = New PdfSharp.Drawing.XFont(RptFont, RptFontSize + 4)
        ' At least one page always exists, so the save at the end has a page to write even when no
        ' bill is set.
        page = pdfDoc.AddPage()
        page.Size = PdfSharp.PageSize.A4
        gfx = PdfSharp.Drawing.XGraphics.FromPdfPage(page)
        PageCount = PageCount + 1
        ' The margins are copied into form-level fields, and every vertical position below is
        ' measured from them. With TMargin = 150, for example, the header image is 135 high and
        ' the first result row starts at Oy = 265.
        TMargin = mdiform.PDFTopMargin
        BMargin = mdiform.PDFBottomMargin
        ' With no bill number, nothing is drawn and a blank one-page report named Report_.pdf is
        ' still saved.
        If ThisBillNo <> "" Then
            ' This runs before any header text is drawn, and the patient and sample fields drawn
            ' below are read after it.
            SetCustomerDetails(ThisBillNo)

            ' The header image fills the band above the top margin, leaving 15 points of space.
            ' The footer image fills the bottom BMargin points, measured up from y = 850.
            If ShowHead = True Then
                SetHeaderNFooter()
                If Not IsNothing(Header) Then
                    ' Using disposes each decoded image once it has been drawn onto the page.
                    Using HeaderImage As System.Drawing.Image = System.Drawing.Image.FromStream(Header)
                        gfx.DrawImage(HeaderImage, 0, 0, 600, TMargin - 15)
                    End Using
                End If
                If Not IsNothing(Footer) Then
                    Using FooterImage As System.Drawing.Image = System.Drawing.Image.FromStream(Footer)
                        gfx.DrawImage(FooterImage, 0, 850 - BMargin, 600, BMargin)
                    End Using
                End If
            End If
            ' Only the four named styles draw a patient header. For any other style value, the
            ' column headings and results are still drawn but the header block is not.
            If mdiform.ResultStyle = "Normal" Or mdiform.ResultStyle = "Normal With Lines" Then
                gfx.DrawString("Ref. Number", myFont2, Brushes.Black, 35, TMargin)
                gfx.DrawString("Patient Name    ", myFont2, Brushes.Black, 35, TMargin + 18)
                gfx.DrawString("Collected at", myFont2, Brushes.Black, 35, TMargin + 54)
                gfx.DrawString("Referred By", myFont2, Brushes.Black, 35, TMargin + 36)
                gfx.DrawString(":  " + RefNum, myFont1, Brushes.Black, 115, TMargin)
                gfx.DrawString(":  " + CustomerName + " (" + cAge + " / " + cSex + ")", myFont1, Brushes.Black, 115, TMargin + 18)
                gfx.DrawString(":  " + LabName, myFont2, Brushes.Black, 115, TMargin + 54)
                gfx.DrawString(":  " + DoctorName, myFont2, Brushes.Black, 115, TMargin + 36)
                gfx.DrawString("Sample ID : " + ThisBillNo, myFont6, Brushes.Black, 450, TMargin - 3)
                gfx.DrawString("Received On", myFont2, Brushes.Black, 360, TMargin + 36)
                gfx.DrawString("Approved On", myFont2, Brushes.Black, 360, TMargin + 54)
                gfx.DrawString(":  " + RegDate, myFont2, Brushes.Black, 440, TMargin + 36)
                gfx.DrawString(":  " + ReportDate, myFont2, Brushes.Black, 440, TMargin + 54)
                Dim myImage7 As System.Drawing.Image
                ' SampleID.jpg must already exist in the user application-data folder, and
                ' Image.FromFile throws if it is missing.
                myImage7 = System.Drawing.Image.FromFile(Application.UserAppDataPath & "\SampleID.jpg")
                gfx.DrawImage(myImage7, 430, TMargin, 143, 25)
                myImage7.Dispose()
                System.IO.File.Delete(Application.StartupPath & "\SampleID.jpg")
                ' The two rules at TMargin+70 and TMargin+90 frame the column-heading row that is
                ' drawn at TMargin+85.
                gfx.DrawLine(System.Drawing.Pens.Black, 25, TMargin + 70, 570, TMargin + 70)
                gfx.DrawLine(System.Drawing.Pens.Black, 25, TMargin + 90, 570, TMargin + 90)
            ElseIf mdiform.ResultStyle = "Elegant" Or mdiform.ResultStyle = "Elegant With Lines" Then
                ' The Elegant layout packs its rows 15 points apart, compared with 18 for Normal,
                ' and shows the customer id in place of the reference number and lab.
                gfx.DrawString("SID No   ", myFont2, Brushes.Black, 55, TMargin)
                gfx.DrawString("Name    ", myFont2, Brushes.Black, 55, TMargin + 15)
                gfx.DrawString("Age/Sex ", myFont2, Brushes.Black, 55, TMargin + 30)
                gfx.DrawString("Ref. By", myFont2, Brushes.Black, 55, TMargin + 45)
                gfx.DrawString(":  " + ThisBillNo, myFont1, Brushes.Black, 95, TMargin)
                gfx.DrawString(":  " + CustomerName, myFont1, Brushes.Black, 95, TMargin + 15)
                gfx.DrawString(":  " + cAge + " / " + cSex, myFont2, Brushes.Black, 95, TMargin + 30)
                gfx.DrawString(":  " + DoctorName, myFont2, Brushes.Black, 95, TMargin + 45)
                gfx.DrawString("Sample Received On", myFont2, Brushes.Black, 310, TMargin)
                gfx.DrawString("Report Released On", myFont2, Brushes.Black, 310, TMargin + 15)
                gfx.DrawString("CID No", myFont2, Brushes.Black, 310, TMargin + 30)
                gfx.DrawString(":  " + RegDate, myFont2, Brushes.Black, 420, TMargin)
                gfx.DrawString(":  " + ReportDate, myFont2, Brushes.Black, 420, TMargin + 15)
                gfx.DrawString(":  " + CustomerId, myFont1, Brushes.Black, 420, TMargin + 30)
                Dim myImage7 As System.Drawing.Image
                myImage7 = System.Drawing.Image.FromFile(Application.UserAppDataPath & "\SampleID.jpg")
                gfx.DrawImage(myImage7, 25, TMargin, 25, 65)
                myImage7.Dispose()
                System.IO.File.Delete(Application.StartupPath & "\SampleID.jpg")
                ' The silver bar spans TMargin+60 to TMargin+80, so it sits behind the column
                ' headings drawn at TMargin+85.
                Dim rect1 As System.Drawing.Rectangle = New System.Drawing.Rectangle(25, TMargin + 60, 545, 20)
                gfx.DrawRectangle(System.Drawing.Brushes.Silver, rect1)
                gfx.DrawLine(System.Drawing.Pens.Silver, 25, TMargin + 82, 570, TMargin + 82)
            End If
            ' Column x positions used for every row below: names at 40, values at 270, units just
            ' right of the measured value, and normal ranges at 380.
            gfx.DrawString("Test Name", myFont1, Brushes.Black, 40, TMargin + 85)
            gfx.DrawString("Observed Values", myFont1, Brushes.Black, 250, TMargin + 85)
            gfx.DrawString("Normal Value ", myFont1, Brushes.Black, 380, TMargin + 85)
            Dim textHeight As Single = 0
            Dim Oy As Single = 0
            Dim DtH As Integer = 0
            Dim SplitLines As String = Nothing
            Dim FontStyle As Integer = 5
            Dim p As String = ""
            Dim LineHeight As Single = 5
            Dim w1 As Integer
            ' Results start 30 points below the column headings. Every row type below advances Oy
            ' as it draws, and the page-break test reads Oy.
            Oy = TMargin + 115
            ' Column 9 holds a group code, column 1 the name, column 2 the value, column 3 a
            ' display flag, column 4 the unit, column 5 the normal range, column 7 a sub-note and
            ' column 8 remarks.
            For i5 = 0 To DGW1.Rows.Count - 1
                HL9 = DGW1.Rows(i5).Cells(9).Value
                ' Rows with one of these group codes start a culture block that is drawn by hand
                ' here instead of row by row.
                If DGW1.Rows(i5).Cells(9).Value = "G29" Or DGW1.Rows(i5).Cells(9).Value = "G30" Or DGW1.Rows(i5).Cells(9).Value = "G31" Or DGW1.Rows(i5).Cells(9).Value = "G66" Or DGW1.Rows(i5).Cells(9).Value = "G99" Or DGW1.Rows(i5).Cells(9).Value = "G100" Then
                    Dim p5 As Integer = i5
                    ' BiogramStart and CultureEnd are read below right after this call, relative
                    ' to row p5, so the call has to come first for each culture block.
                    FindEnd(DGW1.Rows(i5).Cells(9).Value)
                    gfx.DrawString(DGW1.Rows(p5).Cells(1).Value, myFont, Brushes.Black, 35, Oy)
                    Oy = Oy + 35
                    ' When row p5+2 has no value, the block is treated as a single result on row
                    ' p5+1. Its value is split on commas, part 0 is shown, and part 2 is shown one
                    ' line below when there are at least three parts. For "A,B,C" the lines are
                    ' "A" and "C". Row p5+2 must exist, or the index throws.
                    If DGW1.Rows(p5 + 2).Cells(2).Value = "" Then
                        Oy = Oy + 10
                        gfx.DrawString(DGW1.Rows(p5 + 1).Cells(1).Value, myFont2, Brushes.Black, 35, Oy)
                        gfx.DrawString(":", myFont1, Brushes.Black, 200, Oy)
                        gfx.DrawString(DGW1.Rows(p5 + 1).Cells(2).Value.ToString.Split(",")(0), myFont1, Brushes.Black, 240, Oy)
                        If DGW1.Rows(p5 + 1).Cells(2).Value.ToString.Split(",").Count > 2 Then gfx.DrawString(DGW1.Rows(p5 + 1).Cells(2).Value.ToString.Split(",")(2), myFont1, Brushes.Black, 240, Oy + 15)
                    Else
                        ' Rows between the culture heading and the biogram heading are printed 20
                        ' points apart as name, colon, then value and unit.
                        For I = p5 + 1 To p5 + BiogramStart - 1
                            gfx.DrawString(DGW1.Rows(I).Cells(1).Value, myFont2, Brushes.Black, 35, Oy)
                            gfx.DrawString(":", myFont1, Brushes.Black, 200, Oy)
                            gfx.DrawString(DGW1.Rows(I).Cells(2).Value & " " & DGW1.Rows(I).Cells(4).Value, myFont1, Brushes.Black, 250, Oy)
                            Oy = Oy + 20
                        Next
                        ' Biogram rows are sorted into three lists by the code in column 2 (HS, MS
                        ' or RS), and each list is drawn in its own column under the Sensitive,
                        ' Moderately Sensitive and Resistant headings. Rows with any other code
                        ' are dropped.
                        Dim HS As New ArrayList
                        Dim MS As New ArrayList
                        Dim RS As New ArrayList
                        For i6 = p5 + BiogramStart + 1 To CultureEnd
                            If DGW1.Rows(i6).Cells(2).Value = "HS" Then HS.Add(DGW1.Rows(i6).Cells(1).Value & " " & DGW1.Rows(i6).Cells(4).Value)
                            If DGW1.Rows(i6).Cells(2).Value = "MS" Then MS.Add(DGW1.Rows(i6).Cells(1).Value & " " & DGW1.Rows(i6).Cells(4).Value)
                            If DGW1.Rows(i6).Cells(2).Value = "RS" Then RS.Add(DGW1.Rows(i6).Cells(1).Value & " " & DGW1.Rows(i6).Cells(4).Value)
                        Next
                        If HS.Count > 0 Or MS.Count > 0 Or RS.Count > 0 Then
                            gfx.DrawString(DGW1.Rows(p5 + BiogramStart).Cells(1).Value, myFont, Brushes.Black, 35, Oy)
                            Oy = Oy + 20
                            gfx.DrawString("Sensitive", myFont, Brushes.Black, 35, Oy)
                            gfx.DrawString("Moderately Sensitive", myFont, Brushes.Black, 200, Oy)
                            gfx.DrawString("Resistant", myFont, Brushes.Black, 360, Oy)
                            Oy = Oy + 20
                            ' Each column restarts from the same y, so the three lists print side
                            ' by side, 20 points per line.
                            Dim oy1 As Integer = Oy
                            For Each item In HS
                                gfx.DrawString(item, myFont2, Brushes.Black, 35, oy1)
                                oy1 = oy1 + 20
                            Next
                            oy1 = Oy
                            For Each item In MS
                                gfx.DrawString(item, myFont2, Brushes.Black, 200, oy1)
                                oy1 = oy1 + 20
                            Next
                            oy1 = Oy
                            For Each item In RS
                                gfx.DrawString(item, myFont2, Brushes.Black, 360, oy1)
                                oy1 = oy1 + 20
                            Next
                            ' Oy moves down by the longest list times 25. With 3, 1 and 4 items it
                            ' moves 100 points, which leaves space below the 80 points the longest
                            ' column used.
                            Dim nos = New Integer() {HS.Count, MS.Count, RS.Count}
                            Dim nosList As New List(Of Integer)(nos)
                            Oy = Oy + nosList.Max * 25
                        End If
                    End If
                    ' When rows follow the culture block, the index jumps to CultureEnd+1. The
                    ' rest of this pass then draws that row through the normal path below, and
                    ' Next moves on to CultureEnd+2, so rows p5 to CultureEnd are never drawn as
                    ' ordinary results.
                    If DGW1.Rows.Count - 1 > CultureEnd Then
                        i5 = CultureEnd + 1
                    Else
                        ' A culture block that ends the grid closes the page itself and jumps
                        ' straight to saving, so the sign-off after the loop is not drawn a second
                        ' time.
                        If PageNumber = TotalPages Then
                            gfx.DrawString("Authorised  By :", myFont2, Brushes.Black, 440, 670)
                            gfx.DrawImage(My.Resources.a_velnozo_sign, 430, 690, 120, 40)
                            If Not IsNothing(TechSign) Then gfx.DrawImage(System.Drawing.Image.FromStream(TechSign), 25, 670, 100, 55)
                            gfx.DrawString("Checked By :", myFont2, Brushes.Black, 40, 670)
                            ' TechDetails must contain at least one carriage return, or index 1
                            ' throws. The first line and the second line are drawn at y 730 and
                            ' 745.
                            gfx.DrawString(TechDetails.Split(vbCr)(0), myFont2, Brushes.Black, 40, 730)
                            gfx.DrawString(TechDetails.Split(vbCr)(1), myFont2, Brushes.Black, 30, 745)
                            ' Centred text starts at half the page width minus half the text
                            ' width. On A4, about 595 points wide, a 120-point label starts near x
                            ' = 237.
                            gfx.DrawString("***End of Report***", myFont1, Brushes.Black, Convert.ToSingle(gfx.PageSize.Width / 2 - gfx.MeasureString("***End of Report***", myFont1).Width / 2), 750 - BMargin)
                        Else
                            gfx.DrawString("Authorised  By :", myFont2, Brushes.Black, 440, 670)
                            gfx.DrawImage(My.Resources.a_velnozo_sign, 430, 690, 120, 40)
                            If Not IsNothing(TechSign) Then gfx.DrawImage(System.Drawing.Image.FromStream(TechSign), 25, 670, 100, 55)
                            gfx.DrawString("Checked By :", myFont2, Brushes.Black, 40, 670)
                            gfx.DrawString(TechDetails.Split(vbCr)(0), myFont2, Brushes.Black, 40, 730)
                            gfx.DrawString(TechDetails.Split(vbCr)(1), myFont2, Brushes.Black, 30, 745)
                            ' When TotalPages is zero, no page label is drawn.
                            If TotalPages <> 0 Then gfx.DrawString("Page " & PageCount & " of " & TotalPages, myFont7, Brushes.Black, 240, 830 - BMargin)
                        End If
                        GoTo SaveReport
                    End If
                End If
                ' This is checked before the current row is drawn, so a row flagged NewPage, or
                ' any row reached after Oy passed the limit, lands on the new page. With BMargin =
                ' 100, the limit is y 640.
                If DGW1.Rows(i5).Cells(3).Value = "NewPage" Or Oy > 740 - BMargin Then
                    ' The page number is written on the page being closed, before the next one is
                    ' added.
                    If TotalPages <> 0 Then gfx.DrawString("Page " & PageCount & " of " & TotalPages, myFont7, Brushes.Black, 240, 850 - BMargin)
                    page = pdfDoc.AddPage()
                    HL10 = ""
                    page.Size = PdfSharp.PageSize.A4
                    ' gfx now draws on the new page, and everything after this goes there.
                    gfx = PdfSharp.Drawing.XGraphics.FromPdfPage(page)
                    PageCount = PageCount + 1
                    If ShowHead = True Then
                        If Not IsNothing(Header) Then
                            Using HeaderImage As System.Drawing.Image = System.Drawing.Image.FromStream(Header)
                                gfx.DrawImage(HeaderImage, 0, 0, 600, TMargin - 15)
                            End Using
                        End If
                        If Not IsNothing(Footer) Then
                            Using FooterImage As System.Drawing.Image = System.Drawing.Image.FromStream(Footer)
                                gfx.DrawImage(FooterImage, 0, 850 - BMargin, 600, BMargin)
                            End Using
                        End If
                    End If
                    ' This repeats the first-page header so that every page carries the same
                    ' patient block and column headings.
                    If mdiform.ResultStyle = "Normal" Or mdiform.ResultStyle = "Normal With Lines" Then

                        gfx.DrawString("Ref. Number", myFont2, Brushes.Black, 35, TMargin)
                        gfx.DrawString("Patient Name    ", myFont2, Brushes.Black, 35, TMargin + 18)
                        gfx.DrawString("Collected at", myFont2, Brushes.Black, 35, TMargin + 54)
                        gfx.DrawString("Referred By", myFont2, Brushes.Black, 35, TMargin + 36)
                        gfx.DrawString(":  " + RefNum, myFont1, Brushes.Black, 115, TMargin)
                        gfx.DrawString(":  " + CustomerName + " (" + cAge + " / " + cSex + ")", myFont1, Brushes.Black, 115, TMargin + 18)
                        gfx.DrawString(":  " + LabName, myFont2, Brushes.Black, 115, TMargin + 54)
                        gfx.DrawString(":  " + DoctorName, myFont2, Brushes.Black, 115, TMargin + 36)
                        gfx.DrawString("Sample ID : " + ThisBillNo, myFont6, Brushes.Black, 450, TMargin - 3)
                        gfx.DrawString("Received On", myFont2, Brushes.Black, 360, TMargin + 36)
                        gfx.DrawString("Approved On", myFont2, Brushes.Black, 360, TMargin + 54)
                        gfx.DrawString(":  " + RegDate, myFont2, Brushes.Black, 440, TMargin + 36)
                        gfx.DrawString(":  " + ReportDate, myFont2, Brushes.Black, 440, TMargin + 54)
                        Dim myImage7 As System.Drawing.Image
                        myImage7 = System.Drawing.Image.FromFile(Application.UserAppDataPath & "\SampleID.jpg")
                        gfx.DrawImage(myImage7, 430, TMargin, 143, 25)
                        myImage7.Dispose()
                        System.IO.File.Delete(Application.StartupPath & "\SampleID.jpg")
                        gfx.DrawLine(System.Drawing.Pens.Black, 25, TMargin + 70, 570, TMargin + 70)
                        gfx.DrawLine(System.Drawing.Pens.Black, 25, TMargin + 90, 570, TMargin + 90)
                    ElseIf mdiform.ResultStyle = "Elegant" Or mdiform.ResultStyle = "Elegant With Lines" Then
                        gfx.DrawString("SID No   ", myFont2, Brushes.Black, 55, TMargin)
                        gfx.DrawString("Name    ", myFont2, Brushes.Black, 55, TMargin + 15)
                        gfx.DrawString("Age/Sex ", myFont2, Brushes.Black, 55, TMargin + 30)
                        gfx.DrawString("Ref. By", myFont2, Brushes.Black, 55, TMargin + 45)
                        gfx.DrawString(":  " + ThisBillNo, myFont1, Brushes.Black, 95, TMargin)
                        gfx.DrawString(":  " + CustomerName, myFont1, Brushes.Black, 95, TMargin + 15)
                        gfx.DrawString(":  " + cAge + " / " + cSex, myFont2, Brushes.Black, 95, TMargin + 30)
                        gfx.DrawString(":  " + DoctorName, myFont2, Brushes.Black, 95, TMargin + 45)
                        gfx.DrawString("Sample Received On", myFont2, Brushes.Black, 310, TMargin)
                        gfx.DrawString("Report Released On", myFont2, Brushes.Black, 310, TMargin + 15)
                        gfx.DrawString("CID No", myFont2, Brushes.Black, 310, TMargin + 30)
                        gfx.DrawString(":  " + RegDate, myFont2, Brushes.Black, 420, TMargin)
                        gfx.DrawString(":  " + ReportDate, myFont2, Brushes.Black, 420, TMargin + 15)
                        gfx.DrawString(":  " + CustomerId, myFont1, Brushes.Black, 420, TMargin + 30)
                        Dim myImage7 As System.Drawing.Image
                        myImage7 = System.Drawing.Image.FromFile(Application.UserAppDataPath & "\SampleID.jpg")
                        gfx.DrawImage(myImage7, 25, TMargin - 12, 25, 65)
                        myImage7.Dispose()
                        System.IO.File.Delete(Application.StartupPath & "\SampleID.jpg")
                        Dim rect1 As System.Drawing.Rectangle = New System.Drawing.Rectangle(25, TMargin + 60, 545, 20)
                        gfx.DrawRectangle(System.Drawing.Brushes.Silver, rect1)
                        gfx.DrawLine(System.Drawing.Pens.Silver, 25, TMargin + 82, 570, TMargin + 82)
                    End If
                    gfx.DrawString("Test Name", myFont1, Brushes.Black, 40, TMargin + 85)
                    gfx.DrawString("Observed Values", myFont1, Brushes.Black, 250, TMargin + 85)
                    gfx.DrawString("Normal Value ", myFont1, Brushes.Black, 380, TMargin + 85)
                    ' Results on the new page restart at the same offset as on the first page.
                    Oy = TMargin + 115
                End If
                Dim SizeHL9b As PdfSharp.Drawing.XSize = Nothing
                Dim SizeHL10b As PdfSharp.Drawing.XSize = Nothing
                Dim SizeNVb As PdfSharp.Drawing.XSize = Nothing
                ' A row with this background colour is a group heading. It is drawn underlined,
                ' with its remarks below, and takes no value, unit or range.
                If DGW1.Rows(i5).DefaultCellStyle.BackColor = Color.DarkSeaGreen Then
                    ' A HideThis flag skips the row's drawing, but the ruling step after this If
                    ' still runs for it.
                    If DGW1.Rows(i5).Cells(3).Value <> "HideThis" Then
                        DtH = Oy
                        SizeHL9b = gfx.MeasureString(DGW1.Rows(i5).Cells(1).Value, myFont2)
                        If mdiform.ResultStyle = "Normal With Lines" Or mdiform.ResultStyle = "Elegant With Lines" Then
                            ' A separator is only drawn below the column-heading line at
                            ' TMargin+82, so the first row on a page does not get a rule through
                            ' the headings.
                            If Oy - 15 > TMargin + 82 Then
                                gfx.DrawLine(System.Drawing.Pens.Silver, 25, Oy - 15, 570, Oy - 15)
                            End If
                        End If
                        gfx.DrawString(DGW1.Rows(i5).Cells(1).Value, myFont4, Brushes.Black, 40, Oy)
                        Oy = Oy + 15
                        If DGW1.Rows(i5).Cells(8).Value <> "" Then
                            ' Every ",," marks a line break. Replacing it with LF+CR, splitting on
                            ' LF and stripping CR turns "a,,b" into the two lines "a" and "b".
                            Dim HL9bText As String = DGW1.Rows(i5).Cells(8).Value.Replace(",,", Chr(10) + Chr(13))
                            Dim myHL9b As String() = HL9bText.Split(Chr(10))
                            Dim Z1 As Integer = 0
                            For Each item In myHL9b
                                gfx.DrawString(item.Replace(vbCr, ""), myFont2, Brushes.Black, 40, Oy + Z1 * 15)
                                Z1 = Z1 + 1
                            Next
                            Oy = Oy + Z1 * 15
                            LineHeight = w1 + (Z1 * 15) + 10
                        End If
                        Oy = Oy + 10

                    End If
                ElseIf DGW1.Rows(i5).Cells(2).Value <> "" And DGW1.Rows(i5).Cells(3).Value <> "HideThis" Then
                    ' Rows with an empty value, and rows flagged HideThis, draw nothing here.
                    DtH = Oy - 10
                    SizeHL9b = gfx.MeasureString(DGW1.Rows(i5).Cells(1).Value, myFont2)
                    SizeHL10b = gfx.MeasureString(DGW1.Rows(i5).Cells(2).Value, myFont2)
                    SizeNVb = gfx.MeasureString(DGW1.Rows(i5).Cells(5).Value, myFont2)
                    ' w1 is the tallest measured height of name, value and range, and it feeds
                    ' LineHeight only.
                    w1 = Math.Max(SizeHL9b.Height, SizeHL10b.Height)
                    w1 = Math.Max(w1, SizeNVb.Height)
                    If mdiform.ResultStyle = "Normal With Lines" Or mdiform.ResultStyle = "Elegant With Lines" Then
                        If Oy - 15 > TMargin + 82 Then
                            gfx.DrawLine(System.Drawing.Pens.Silver, 25, Oy - 15, 570, Oy - 15)
                        End If
                    End If
                    gfx.DrawString(DGW1.Rows(i5).Cells(1).Value, myFont2, Brushes.Black, 40, Oy)
                    ' The sub-note from column 7 goes directly under the name, one name height
                    ' lower, and does not move Oy.
                    If DGW1.Rows(i5).Cells(7).Value <> "" Then gfx.DrawString(DGW1.Rows(i5).Cells(7).Value, myFont7, Brushes.Black, 40, Oy + SizeHL9b.Height)
                    ' A Bold flag draws the value in the bold font. Either way, each value line
                    ' adds 15, and the final subtraction leaves Oy on the last value line so the
                    ' unit and range start level with it.
                    If DGW1.Rows(i5).Cells(3).Value = "Bold" Then
                        Dim BoldText As String = DGW1.Rows(i5).Cells(2).Value.replace(",,", Chr(10) + Chr(13))
                        For Each o In BoldText.Split(Chr(10))
                            gfx.DrawString(o.Replace(vbCr, ""), myFont1, Brushes.Black, 270, Oy)
                            Oy = Oy + 15
                        Next
                        Oy = Oy - 15
                    Else
                        Dim ValueText As String = DGW1.Rows(i5).Cells(2).Value.replace(",,", Chr(10) + Chr(13))
                        For Each o In ValueText.Split(Chr(10))
                            gfx.DrawString(o.Replace(vbCr, ""), myFont2, Brushes.Black, 270, Oy)
                            Oy = Oy + 15
                        Next
                        Oy = Oy - 15
                    End If
                    ' A unit starting with "^" is drawn in the smaller font with the caret
                    ' removed, so "^x,,y" gives the lines "x" and "y". Unit lines are offset from
                    ' Oy without moving it.
                    If Mid(DGW1.Rows(i5).Cells(4).Value, 1, 1) = "^" Then
                        Dim UnitText As String = DGW1.Rows(i5).Cells(4).Value.Replace(",,", Chr(10) + Chr(13))
                        Dim ii As Integer = 0
                        ' Mid from position 2 with the full length returns everything after the
                        ' first character.
                        For Each iii In Mid(UnitText, 2, Len(UnitText)).Split(Chr(10))
                            gfx.DrawString(iii.Replace(vbCr, ""), myFont8, Brushes.Black, 270 + SizeHL10b.Width + 5, Oy + ii * 15)
                            ii = ii + 1
                        Next
                    Else
                        Dim UnitText As String = DGW1.Rows(i5).Cells(4).Value.Replace(",,", Chr(10) + Chr(13))
                        Dim ii As Integer = 0
                        For Each iii In UnitText.Split(Chr(10))
                            gfx.DrawString(iii.Replace(vbCr, ""), myFont2, Brushes.Black, 270 + SizeHL10b.Width + 5, Oy + ii * 15)
                            ii = ii + 1
                        Next
                    End If
                    ' The normal range is the only column that advances Oy one line at a time. A
                    ' one-line value and range with no remarks moves Oy down 15 and then 10, 25 in
                    ' total.
                    Dim NormalText As String = DGW1.Rows(i5).Cells(5).Value.replace(",,", Chr(10) + Chr(13))
                    For Each l In NormalText.Split(Chr(10))
                        gfx.DrawString(l.Replace(vbCr, ""), myFont2, Brushes.Black, 380, Oy)
                        Oy = Oy + 15
                    Next
                    LineHeight = w1 + 10
                    ' Remarks are drawn in italics under the row at column 40, and Oy moves past
                    ' them.
                    If DGW1.Rows(i5).Cells(8).Value <> "" Then
                        Dim RemarkText As String = DGW1.Rows(i5).Cells(8).Value.Replace(",,", Chr(10) + Chr(13))
                        Dim ib As Integer = 0
                        For Each ieb In RemarkText.Split(Chr(10))
                            gfx.DrawString(ieb.Replace(vbCr, ""), myFont5, Brushes.Black, 40, Oy + ib * 15)
                            ib = ib + 1
                        Next
                        Oy = Oy + ib * 15
                        LineHeight = w1 + (ib * 15) + 10
                    End If
                    ' The extra 10 points separate this row from the next.
                    Oy = Oy + 10
                End If

                ' In the With Lines styles, a rule is drawn under every row, including hidden
                ' rows.
                If mdiform.ResultStyle = "Normal With Lines" Or mdiform.ResultStyle = "Elegant With Lines" Then
                    If Oy - 15 > TMargin + 82 Then
                        gfx.DrawLine(System.Drawing.Pens.Silver, 25, Oy - 15, 570, Oy - 15)
                    End If
                End If
            Next i5
            ' The sign-off block sits at fixed page positions from y 670 to 750, whatever Oy has
            ' reached. The end-of-report line appears only when PageNumber equals TotalPages.
            If PageNumber = TotalPages Then
                gfx.DrawString("Authorised  By :", myFont2, Brushes.Black, 440, 670)
                gfx.DrawImage(My.Resources.a_velnozo_sign, 430, 690, 120, 40)
                If Not IsNothing(TechSign) Then gfx.DrawImage(System.Drawing.Image.FromStream(TechSign), 25, 670, 100, 55)
                gfx.DrawString("Checked By :", myFont2, Brushes.Black, 40, 670)
                gfx.DrawString(TechDetails.Split(vbCr)(0), myFont2, Brushes.Black, 40, 730)
                gfx.DrawString(TechDetails.Split(vbCr)(1), myFont2, Brushes.Black, 30, 745)
                gfx.DrawString("***End of Report***", myFont1, Brushes.Black, Convert.ToSingle(gfx.PageSize.Width / 2 - gfx.MeasureString("***End of Report***", myFont1).Width / 2), 750 - BMargin)
            Else
                gfx.DrawString("Authorised  By :", myFont2, Brushes.Black, 440, 670)
                gfx.DrawImage(My.Resources.a_velnozo_sign, 430, 690, 120, 40)
                If Not IsNothing(TechSign) Then gfx.DrawImage(System.Drawing.Image.FromStream(TechSign), 25, 670, 100, 55)
                gfx.DrawString("Checked By :", myFont2, Brushes.Black, 40, 670)
                gfx.DrawString(TechDetails.Split(vbCr)(0), myFont2, Brushes.Black, 40, 730)
                gfx.DrawString(TechDetails.Split(vbCr)(1), myFont2, Brushes.Black, 30, 745)
                ' On pages that are not last, the label sits 20 points higher than the label
                ' written at a page break.
                If TotalPages <> 0 Then gfx.DrawString("Page " & PageCount & " of " & TotalPages, myFont7, Brushes.Black, 240, 830 - BMargin)
            End If
        End If
' A culture block at the end of the grid arrives here through GoTo, with its sign-off already
' drawn.
SaveReport:
        ' The file name is built from the bill number, and Save overwrites any earlier report for
        ' the same bill in that folder.
        If SaveOnly = False Then
            Dim filepath As String = Application.StartupPath & "\" + "Report_" & ThisBillNo & ".pdf"
            pdfDoc.Save(filepath)

        Else

            ' This path writes to the current user's desktop, then reports the folder but not the
            ' file name.
            Dim filepath As String = My.Computer.FileSystem.SpecialDirectories.Desktop & "\" + "Report_" & ThisBillNo & ".pdf"
            pdfDoc.Save(filepath)
            MsgBox("File Saved to - " + My.Computer.FileSystem.SpecialDirectories.Desktop)
        End If

    End Sub

#End Region


End Class
