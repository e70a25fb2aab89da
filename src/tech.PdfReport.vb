' Renders the customer details and result rows held in the DGW1 grid into an A4 PDF with PdfSharp,
' then saves the file to a folder chosen by the SaveOnly flag and the settings on mdiform. The
' single method walks the grid from top to bottom. It keeps a running baseline, topos, and a page
' counter, PageNo, and before each row it decides whether to close the page with a footer and open
' a new one with the header repeated. Layout settings come from mdiform and are copied into the
' class fields TMargin, BMargin, LMargin and tGap, which every coordinate below builds on.
' Customer, signature and letterhead values are read only after SetCustomerDetails, SetSignDetails
' and SetHeaderNFooter have run, and culture blocks read CultureEnd and BiogramStart right after
' calling FindEnd.
Imports MySql.Data.MySqlClient
Imports Spire.Barcode
Imports System.Media
Imports System.IO
Imports PdfSharp
Imports PdfSharp.Drawing
Imports PdfSharp.Drawing.Layout
Imports PdfSharp.Pdf

Partial Public Class tech
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' SaveOnly only picks the destination at SavePdf. False writes the file to My Documents
    ''' without a message. True uses BackupPDF and mdiform.PDFFolder, and shows a message box for
    ''' every save that is not a backup. When TxtSid is empty the whole drawing block is skipped and
    ''' a single blank page is saved under the customer name and an empty SID.
    ''' </summary>
    Private Sub PdfReport(ByVal SaveOnly As Boolean)
        Dim pdf As PdfDocument = New PdfDocument       'creating new PDF document
        pdf.Info.Title = "Created with EasyLab"
        Dim rptFont As String = mdiform.rptFontname 'setting fontname and font size to a variable
        Dim rptFontSize As Int32 = mdiform.rptFontsize
        Dim currentPage As PdfPage
        Dim gfx As XGraphics
        Dim PageNo As Integer = 0 'for setting page number

        ' All fonts share the report font family. The small, page and italic variants are two
        ' points below rptFontSize and the heading font is four points above it, so a setting of
        ' 10 gives 8-point and 14-point fonts. fontNormal is the base for every measurement used
        ' to place text.
        Dim fontNormal As XFont = New XFont(rptFont, rptFontSize) 'setting fonts
        ' fontNormalPage and fontNormalSmall are built the same way, regular style at rptFontSize
        ' - 2. The page font is used for note lines and caret-marked units, and the small font for
        ' page numbers and the line under a test name.
        Dim fontNormalPage As XFont = New XFont(rptFont, rptFontSize - 2)
        Dim fontNormalSmall As XFont = New XFont(rptFont, rptFontSize - 2)
        Dim fontNormalItalic As XFont = New XFont(rptFont, rptFontSize - 2, XFontStyle.Italic)
        Dim fontBold As XFont = New XFont(rptFont, rptFontSize, XFontStyle.Bold)
        Dim fontUnderline As XFont = New XFont(rptFont, rptFontSize, XFontStyle.Underline)
        Dim fontBoldUnderline As XFont = New XFont(rptFont, rptFontSize, XFontStyle.Bold Or XFontStyle.Underline)
        Dim fontItalic As XFont = New XFont(rptFont, rptFontSize, XFontStyle.Italic)
        Dim fontHeading As XFont = New XFont(rptFont, rptFontSize + 4)

        ' The first page is created before any drawing so the header can go on it; later pages are
        ' added only inside the row loop. gfx is replaced whenever a page is added, so all drawing
        ' after a page change lands on the newest page.
        currentPage = pdf.AddPage 'add new page
        currentPage.Size = PageSize.A4 'setting as A4 size
        gfx = XGraphics.FromPdfPage(currentPage)
        ' PageNo is raised after every AddPage, so it always equals the number of pages in pdf so
        ' far and is the n in the "Page n of m" text.
        PageNo = PageNo + 1

        'setting Margins
        TMargin = mdiform.PDFTopMargin
        ' From here on, TMargin is the top of the customer block, BMargin the height kept for the
        ' footer image and the reference for everything drawn near the bottom, LMargin the left
        ' edge that the column offsets are added to, and tGap the step between result lines.
        BMargin = mdiform.PDFBottomMargin
        LMargin = mdiform.PDFLeftMargin
        tGap = mdiform.PDFTestGap

        'Printing Header --- Start
        If TxtSid.Text <> "" Then
            ' CustomerName, cAge, cSex, RegDate, ReportDate, the signature streams and the Header
            ' and Footer streams are all read after these three calls, so the calls must stay
            ' ahead of any drawing.
            SetCustomerDetails(TxtSid.Text) ' setting patient details from sid number
            SetSignDetails()
            SetHeaderNFooter()
            ' ShowHead controls the letterhead images. The header is stretched to 600 by TMargin -
            ' 15 points from the top-left corner, which leaves a 15-point gap above the customer
            ' block. The footer fills BMargin points upward from y = 850 - BMargin. Each Using
            ' disposes only the decoded image; the Header and Footer streams stay as they are and
            ' are read again for every later page.
            If ShowHead Then
                If Not IsNothing(Header) Then
                    Using headImg As Image = Image.FromStream(Header)
                        gfx.DrawImage(headImg, 0, 0, 600, TMargin - 15)
                    End Using
                End If
                If Not IsNothing(Footer) Then
                    Using footImg As Image = Image.FromStream(Footer)
                        gfx.DrawImage(footImg, 0, 850 - BMargin, 600, BMargin)
                    End Using
                End If
            End If

            ' Normal layout puts labels at LMargin and values at LMargin + 60, on rows at TMargin,
            ' +15, +30 and +45. Dates go at LMargin + 275 for the label and LMargin + 385 for the
            ' value. Both "Normal" and "Normal With Lines" take this branch; the two differ only
            ' in the row rules drawn later.
            If mdiform.ResultStyle = "Normal" Or mdiform.ResultStyle = "Normal With Lines" Then
                'printing customer details
                gfx.DrawString("Name    ", fontNormal, Brushes.Black, LMargin, TMargin)
                gfx.DrawString("Age/Sex ", fontNormal, Brushes.Black, LMargin, TMargin + 15)
                gfx.DrawString(mdiform.RefBy, fontNormal, Brushes.Black, LMargin, TMargin + 30)
                gfx.DrawString(mdiform.PidNo, fontNormal, Brushes.Black, LMargin, TMargin + 45)
                gfx.DrawString(":  " & CustomerName, fontBold, Brushes.Black, LMargin + 60, TMargin)
                gfx.DrawString(":  " & cAge & " / " & cSex, fontNormal, Brushes.Black, LMargin + 60, TMargin + 15)
                gfx.DrawString(":  " & DoctorName, fontNormal, Brushes.Black, LMargin + 60, TMargin + 30)
                ' HideReportTime and HideApproveTime are compared with the exact text "no". With
                ' HideReportTime "no" the dates print in full. With any other value each date is
                ' cut to its first 11 characters and both date columns move 60 points right, to
                ' 335 and 445. A HideApproveTime other than "no" drops the release-date line and
                ' moves the received date down to the second row.
                If mdiform.HideReportTime = "no" Then
                    If mdiform.HideApproveTime = "no" Then
                        gfx.DrawString("Sample Received On", fontNormal, Brushes.Black, LMargin + 275, TMargin)
                        gfx.DrawString("Report Released On", fontNormal, Brushes.Black, LMargin + 275, TMargin + 15)
                        gfx.DrawString(":  " & RegDate, fontNormal, Brushes.Black, LMargin + 385, TMargin)
                        gfx.DrawString(":  " & ReportDate, fontNormal, Brushes.Black, LMargin + 385, TMargin + 15)
                    Else
                        gfx.DrawString("Sample Received On", fontNormal, Brushes.Black, LMargin + 275, TMargin + 15)
                        gfx.DrawString(":  " & RegDate, fontNormal, Brushes.Black, LMargin + 385, TMargin + 15)
                    End If

                Else
                    If mdiform.HideApproveTime = "no" Then
                        gfx.DrawString("Sample Received On", fontNormal, Brushes.Black, LMargin + 335, TMargin)
                        gfx.DrawString("Report Released On", fontNormal, Brushes.Black, LMargin + 335, TMargin + 15)
                        ' Mid(..., 1, 11) keeps at most the first 11 characters of the stored date
                        ' text; a shorter text is returned whole.
                        gfx.DrawString(":  " & Mid(RegDate, 1, 11), fontNormal, Brushes.Black, LMargin + 445, TMargin)
                        gfx.DrawString(":  " & Mid(ReportDate, 1, 11), fontNormal, Brushes.Black, LMargin + 445, TMargin + 15)
                    Else
                        gfx.DrawString("Sample Received On", fontNormal, Brushes.Black, LMargin + 335, TMargin + 15)
                        gfx.DrawString(":  " & Mid(RegDate, 1, 11), fontNormal, Brushes.Black, LMargin + 445, TMargin + 15)
                    End If
                End If
                ' On the first page this row shows the mdiform.PidNo label with CustomerId. Pages
                ' added later print a fixed "SID NO" label with TxtSid.Text in the same place.
                gfx.DrawString(":  " & CustomerId, fontBold, Brushes.Black, LMargin + 60, TMargin + 45)
                ' The barcode picture is loaded from SampleID.jpg in the user application-data
                ' folder for every header. Image.FromFile throws if that file does not exist, so
                ' the file must be in place before this method runs. Disposing right after drawing
                ' releases the file handle before the next page reads it.
                Dim barcode2 As Image = Image.FromFile(Application.UserAppDataPath + "\SampleID.jpg")
                ' The Normal barcode is drawn 140 by 40 at LMargin + 385, TMargin + 20. That puts
                ' it below the date rows at TMargin and TMargin + 15, and it ends at TMargin + 60,
                ' where the first rule is drawn.
                gfx.DrawImage(barcode2, LMargin + 385, TMargin + 20, 140, 40)
                barcode2.Dispose()

                ' The two black rules at TMargin + 60 and TMargin + 80 enclose the column-heading
                ' band, whose text is drawn at TMargin + 75.
                gfx.DrawLine(Pens.Black, LMargin - 10, TMargin + 60, 570, TMargin + 60)
                gfx.DrawLine(Pens.Black, LMargin - 10, TMargin + 80, 570, TMargin + 80)
            ElseIf mdiform.ResultStyle = "Elegant" Or mdiform.ResultStyle = "Elegant With Lines" Then
                ' Elegant layout ignores LMargin for the customer block and uses the fixed x
                ' positions 55, 95, 310 and 420. It prints the SID from TxtSid as its first row,
                ' and PidNo with CustomerId on the third row of the right-hand column.
                gfx.DrawString("SID No   ", fontNormal, Brushes.Black, 55, TMargin)
                gfx.DrawString("Name    ", fontNormal, Brushes.Black, 55, TMargin + 15)
                gfx.DrawString("Age/Sex ", fontNormal, Brushes.Black, 55, TMargin + 30)
                gfx.DrawString(mdiform.RefBy, fontNormal, Brushes.Black, 55, TMargin + 45)
                gfx.DrawString(":  " & TxtSid.Text, fontBold, Brushes.Black, 95, TMargin)
                gfx.DrawString(":  " & CustomerName, fontBold, Brushes.Black, 95, TMargin + 15)
                gfx.DrawString(":  " & cAge & " / " & cSex, fontNormal, Brushes.Black, 95, TMargin + 30)
                gfx.DrawString(":  " & DoctorName, fontNormal, Brushes.Black, 95, TMargin + 45)
                gfx.DrawString("Sample Received On", fontNormal, Brushes.Black, 310, TMargin)
                gfx.DrawString("Report Released On", fontNormal, Brushes.Black, 310, TMargin + 15)
                gfx.DrawString(mdiform.PidNo, fontNormal, Brushes.Black, 310, TMargin + 30)
                gfx.DrawString(":  " & RegDate, fontNormal, Brushes.Black, 420, TMargin)
                gfx.DrawString(":  " & ReportDate, fontNormal, Brushes.Black, 420, TMargin + 15)
                gfx.DrawString(":  " & CustomerId, fontBold, Brushes.Black, 420, TMargin + 30)
                Dim barcode2 As Image = Image.FromFile(Application.UserAppDataPath + "\SampleID.jpg")
                ' In this layout the barcode is a narrow upright strip, 25 wide by 65 high, at the
                ' far left. It starts 12 points above TMargin so it lines up with the customer
                ' rows.
                gfx.DrawImage(barcode2, 25, TMargin - 12, 25, 65)
                barcode2.Dispose()

                ' The silver rectangle is filled and spans TMargin + 60 to TMargin + 80 behind the
                ' column headings. The silver rule at TMargin + 82 closes it, and the row rules of
                ' the "With Lines" styles are only drawn below that y.
                Dim rect As New Rectangle(25, (TMargin + 60), 545, 20)
                gfx.DrawRectangle(Brushes.Silver, rect)

                gfx.DrawLine(Pens.Silver, 25, TMargin + 82, 570, TMargin + 82)

            End If
            'Printing Header --- End

            'Printing Test Heading
            gfx.DrawString(mdiform.TestHeading, fontBold, Brushes.Black, LMargin + mdiform.PDFTestPosition, TMargin + 75)
            ' Each column heading's x is LMargin plus its own mdiform offset. The same offsets
            ' place the matching cell of every row, so changing an offset moves the heading and
            ' its data together.
            gfx.DrawString(mdiform.ValueHeading, fontBold, Brushes.Black, LMargin + mdiform.PDFValuePosition, TMargin + 75)
            gfx.DrawString(mdiform.NormalHeading, fontBold, Brushes.Black, LMargin + mdiform.PDFNormalPosition, TMargin + 75)
            ' The unit heading prints only when UnitHeading is not blank after trimming. The same
            ' test later decides whether units get a column of their own or are drawn straight
            ' after the value.
            If Trim(mdiform.UnitHeading) <> "" Then
                gfx.DrawString(mdiform.UnitHeading, fontBold, Brushes.Black, LMargin + mdiform.PDFUnitPosition, TMargin + 75)
            End If

            ' topos is the baseline for the next thing drawn in the result area. It only increases
            ' within a page and goes back to TMargin + 105 on each new page.
            Dim topos As Single = 0.0
            ' heading holds the last section title printed on the current page, so a title appears
            ' once for a run of rows that share it. It is cleared on every new page so that the
            ' title is printed again at the top of the next page.
            Dim heading As String = ""

            ' The first result row starts 30 points under the column headings, which sit at
            ' TMargin + 75.
            topos = TMargin + 105

            ' Each pass handles row i in three steps. First comes an optional culture block, which
            ' may move i forward or jump to saving. Next comes an optional page break, with a
            ' footer and a fresh header. Last, the row itself is drawn. Cell roles follow from
            ' where they are drawn: 1 goes in the test column, 2 in the value column, 4 in the
            ' unit column and 5 in the normal column. Cell 6 is the section title, 7 a small line
            ' under the name and 8 notes. Cell 3 holds flags and cell 9 a code.
            For i = 0 To DGW1.Rows.Count - 1

                ' Culture handling runs only when EnableCulture is exactly "yes". It starts at a
                ' row whose cell 9 holds one of the five codes G40 to G44; any other row goes
                ' straight to the page-break test.
                If mdiform.EnableCulture = "yes" Then
                    If DGW1.Rows(i).Cells(9).Value = "G40" Or DGW1.Rows(i).Cells(9).Value = "G41" Or DGW1.Rows(i).Cells(9).Value = "G42" Or DGW1.Rows(i).Cells(9).Value = "G43" Or DGW1.Rows(i).Cells(9).Value = "G44" Then
                        Dim temprow As Integer = i
                        ' temprow keeps the block's first row. FindEnd is called with that row's
                        ' code, and the lines after it treat CultureEnd as the index of the
                        ' block's last row and BiogramStart as the offset from temprow to the
                        ' sensitivity title row.
                        FindEnd(DGW1.Rows(i).Cells(9).Value)

                        ' The block's first row is printed as a bold underlined title. The
                        ' 35-point drop after it is larger than tGap, so the result lines start
                        ' well below the title.
                        gfx.DrawString(DGW1.Rows(temprow).Cells(1).Value(), fontBoldUnderline, Brushes.Black, LMargin + mdiform.PDFTestPosition, topos)
                        topos = topos + 35
                        ' An empty value two rows below the title selects the short form, in which
                        ' only row temprow + 1 is printed. Its value is split on commas: part 0
                        ' goes beside the colon at x = 240 and, when there are more than two
                        ' parts, part 2 goes one 15-point line lower. Part 1 is not printed, so
                        ' "A,B,C" shows A and then C. The short form does not move topos past
                        ' these lines.
                        If DGW1.Rows(temprow + 2).Cells(2).Value = "" Then
                            topos = topos + 10
                            gfx.DrawString(DGW1.Rows(temprow + 1).Cells(1).Value(), fontNormal, Brushes.Black, LMargin + mdiform.PDFTestPosition, topos)
                            gfx.DrawString(":", fontBold, Brushes.Black, 200, topos)
                            gfx.DrawString(DGW1.Rows(temprow + 1).Cells(2).Value.ToString.Split(",")(0), fontBold, Brushes.Black, 240, topos)
                            If DGW1.Rows(temprow + 1).Cells(2).Value.ToString.Split(",").Count > 2 Then
                                gfx.DrawString(DGW1.Rows(temprow + 1).Cells(2).Value.ToString.Split(",")(2), fontBold, Brushes.Black, 240, topos + 15)
                            End If

                        Else
                            ' Long form: every row between the title and the sensitivity title,
                            ' temprow + 1 to temprow + BiogramStart - 1, prints as a name, a colon
                            ' at x = 200, and the value plus cell 4 at x = 250, each tGap lower.
                            ' With BiogramStart = 4 these are rows temprow + 1, + 2 and + 3.
                            For k = temprow + 1 To temprow + BiogramStart - 1
                                gfx.DrawString(DGW1.Rows(k).Cells(1).Value(), fontNormal, Brushes.Black, LMargin + mdiform.PDFTestPosition, topos)
                                gfx.DrawString(":", fontBold, Brushes.Black, 200, topos)
                                gfx.DrawString(DGW1.Rows(k).Cells(2).Value & " " & DGW1.Rows(k).Cells(4).Value, fontBold, Brushes.Black, 250, topos)
                                topos = topos + tGap

                            Next
                            ' Rows after the sensitivity title, up to and including CultureEnd,
                            ' are sorted by cell 2. "HS" rows go under the Sensitive heading, "MS"
                            ' rows under Moderately Sensitive and "RS" rows under Resistant; rows
                            ' with any other value are not printed. Each entry is the row's cell 1
                            ' and cell 4 joined by a space.
                            Dim Ssense, Msense, Rsense As ArrayList
                            Ssense = New ArrayList
                            Msense = New ArrayList
                            Rsense = New ArrayList

                            For j = temprow + BiogramStart + 1 To CultureEnd

                                If DGW1.Rows(j).Cells(2).Value = "HS" Then
                                    Ssense.Add(DGW1.Rows(j).Cells(1).Value() & " " & DGW1.Rows(j).Cells(4).Value())
                                End If
                                If DGW1.Rows(j).Cells(2).Value = "MS" Then
                                    Msense.Add(DGW1.Rows(j).Cells(1).Value() & " " & DGW1.Rows(j).Cells(4).Value())
                                End If
                                If DGW1.Rows(j).Cells(2).Value = "RS" Then
                                    Rsense.Add(DGW1.Rows(j).Cells(1).Value() & " " & DGW1.Rows(j).Cells(4).Value())
                                End If

                            Next
                            ' The sensitivity title and the three column titles print only when at
                            ' least one row fell into a list. Otherwise nothing is drawn after the
                            ' result lines and topos stays where the long form left it.
                            If Ssense.Count > 0 Or Msense.Count > 0 Or Rsense.Count > 0 Then
                                gfx.DrawString(DGW1.Rows(temprow + BiogramStart).Cells(1).Value(), fontBoldUnderline, Brushes.Black, LMargin + mdiform.PDFTestPosition, topos)
                                topos = topos + tGap
                                ' The first column follows the test-column offset, while the
                                ' second and third use the fixed x positions 200 and 360. An entry
                                ' wider than the gap between columns runs into the next column.
                                gfx.DrawString("Sensitive", fontBoldUnderline, Brushes.Black, LMargin + mdiform.PDFTestPosition, topos)
                                gfx.DrawString("Moderately Sensitive", fontBoldUnderline, Brushes.Black, 200, topos)
                                gfx.DrawString("Resistant", fontBoldUnderline, Brushes.Black, 360, topos)
                                topos = topos + tGap
                                'Print
                                Dim ykeep As Integer = topos
                                ' ykeep goes back to the same y before each list, so the three
                                ' columns start level and each grows by tGap on its own. Because
                                ' ykeep is an Integer, that shared start is topos rounded to a
                                ' whole point.
                                For Each row In Ssense
                                    gfx.DrawString(row, fontNormal, Brushes.Black, LMargin + mdiform.PDFTestPosition, ykeep)
                                    ykeep = ykeep + tGap
                                Next
                                ykeep = topos
                                For Each row In Msense
                                    gfx.DrawString(row, fontNormal, Brushes.Black, 200, ykeep)
                                    ykeep = ykeep + tGap
                                Next
                                ykeep = topos
                                For Each row In Rsense
                                    gfx.DrawString(row, fontNormal, Brushes.Black, 360, ykeep)
                                    ykeep = ykeep + tGap
                                Next
                                'done Print
                                Dim ItemCount() As Integer = New Integer(2) {Ssense.Count, Msense.Count, Rsense.Count}
                                ' After the columns the block moves down 25 points for each entry
                                ' in the longest list, not by tGap. With counts 4, 2 and 1 that is
                                ' 4 × 25 = 100 points. With tGap above 25 the columns reach
                                ' further down than this step.
                                Dim ListItemCount As New List(Of Integer)(ItemCount)
                                topos = topos + ListItemCount.Max() * 25
                            End If

                        End If

                        'Footer start

                        If DGW1.Rows.Count - 1 > CultureEnd Then
                            ' If rows remain after the block, i is set to CultureEnd + 1. The rest
                            ' of this same pass, the page-break test and the normal drawing, then
                            ' handles that row, and Next moves on to CultureEnd + 2. For a block
                            ' from row 10 to row 20 in a 30-row grid, row 21 is drawn in this pass
                            ' and row 22 in the next.
                            i = CultureEnd + 1
                        Else
                            ' When the block reaches the end of the grid, the report is closed
                            ' here instead of after the loop. On the page where PageNumber equals
                            ' TotalPages the signatures and the end marker are drawn. On any other
                            ' page the signatures and the page number are drawn. Either way
                            ' control then jumps to SavePdf.
                            If PageNumber = TotalPages Then
                                ' tPos is the x of the right-hand signature slot and starts at
                                ' 440. If TechDetails has at least two CR-separated lines, the
                                ' wider of the first two sets tPos to LMargin + 485 minus that
                                ' width, capped at 440. With LMargin 30, a 60-point line gives
                                ' 455, capped to 440, while a 120-point line gives 395, so longer
                                ' text moves the slot left.
                                Dim tPos = 440
                                If TechDetails.Split(vbCr).Count > 1 Then
                                    ' Widths are measured in the normal font even when the lines
                                    ' will be printed bold, so bold text can be slightly wider
                                    ' than the space this leaves.
                                    If gfx.MeasureString(TechDetails.Split(vbCr)(0), fontNormal).Width > gfx.MeasureString(TechDetails.Split(vbCr)(1), fontNormal).Width Then
                                        tPos = LMargin + 485 - gfx.MeasureString(TechDetails.Split(vbCr)(0), fontNormal).Width
                                    Else
                                        tPos = LMargin + 485 - gfx.MeasureString(TechDetails.Split(vbCr)(1), fontNormal).Width
                                    End If
                                    If tPos > 440 Then tPos = 440
                                End If

                                ' With "endofpage" the signature slots sit at fixed heights above
                                ' the footer: images of 100 by 55 at 770 - BMargin, and up to
                                ' three text lines at 825, 835 and 845 - BMargin. With BMargin 60
                                ' an image covers 710 to 765 and its text falls at 765, 775 and
                                ' 785.
                                If mdiform.PrintTechDetails = "endofpage" Then
                                    ' There are three slots: LeftSignature at the test column,
                                    ' MidSignature at LMargin + 205 and TechSign at tPos. A slot
                                    ' is skipped when its stream is Nothing. Its text prints only
                                    ' when splitting the details on CR gives more than one piece,
                                    ' and then exactly pieces 0, 1 and 2 are drawn.
                                    If Not IsNothing(LeftSignature) Then
                                        Using SignImage As Image = Image.FromStream(LeftSignature)
                                            gfx.DrawImage(SignImage, LMargin + mdiform.PDFTestPosition, 770 - BMargin, 100, 55)
                                        End Using
                                        If LeftDetails.Split(vbCr).Count > 1 Then
                                            If mdiform.PrintTechBold = "yes" Then
                                                ' Each detail piece has CR and LF removed, so text
                                                ' stored with CR LF line ends prints without the LF
                                                ' that starts every piece after the first.
                                                ' PrintTechBold "yes" makes all three lines of every
                                                ' slot bold; any other value keeps them in the
                                                ' normal font.
                                                gfx.DrawString(LeftDetails.Split(vbCr)(0).Replace(vbCr, "").Replace(vbLf, ""), fontBold, Brushes.Black, LMargin + mdiform.PDFTestPosition, 825 - BMargin)
                                                gfx.DrawString(LeftDetails.Split(vbCr)(1).Replace(vbCr, "").Replace(vbLf, ""), fontBold, Brushes.Black, LMargin + mdiform.PDFTestPosition, 835 - BMargin)
                                                gfx.DrawString(LeftDetails.Split(vbCr)(2).Replace(vbCr, "").Replace(vbLf, ""), fontBold, Brushes.Black, LMargin + mdiform.PDFTestPosition, 845 - BMargin)
                                            Else
                                                gfx.DrawString(LeftDetails.Split(vbCr)(0).Replace(vbCr, "").Replace(vbLf, ""), fontNormal, Brushes.Black, LMargin + mdiform.PDFTestPosition, 825 - BMargin)
                                                gfx.DrawString(LeftDetails.Split(vbCr)(1).Replace(vbCr, "").Replace(vbLf, ""), fontNormal, Brushes.Black, LMargin + mdiform.PDFTestPosition, 835 - BMargin)
                                                gfx.DrawString(LeftDetails.Split(vbCr)(2).Replace(vbCr, "").Replace(vbLf, ""), fontNormal, Brushes.Black, LMargin + mdiform.PDFTestPosition, 845 - BMargin)
                                            End If

                                        End If
                                    End If
                                    ' The middle slot uses the same image size and the same three
                                    ' text heights as the left one, only shifted to x = LMargin +
                                    ' 205.
                                    If Not IsNothing(MidSignature) Then
                                        Using SignImage As Image = Image.FromStream(MidSignature)
                                            gfx.DrawImage(SignImage, LMargin + 205, 770 - BMargin, 100, 55)
                                        End Using
                                        If MidDetails.Split(vbCr).Count > 1 Then
                                            If mdiform.PrintTechBold = "yes" Then
                                                gfx.DrawString(MidDetails.Split(vbCr)(0).Replace(vbCr, "").Replace(vbLf, ""), fontBold, Brushes.Black, LMargin + 205, 825 - BMargin)
                                                gfx.DrawString(MidDetails.Split(vbCr)(1).Replace(vbCr, "").Replace(vbLf, ""), fontBold, Brushes.Black, LMargin + 205, 835 - BMargin)
                                                gfx.DrawString(MidDetails.Split(vbCr)(2).Replace(vbCr, "").Replace(vbLf, ""), fontBold, Brushes.Black, LMargin + 205, 845 - BMargin)
                                            Else
                                                gfx.DrawString(MidDetails.Split(vbCr)(0).Replace(vbCr, "").Replace(vbLf, ""), fontNormal, Brushes.Black, LMargin + 205, 825 - BMargin)
                                                gfx.DrawString(MidDetails.Split(vbCr)(1).Replace(vbCr, "").Replace(vbLf, ""), fontNormal, Brushes.Black, LMargin + 205, 835 - BMargin)
                                                gfx.DrawString(MidDetails.Split(vbCr)(2).Replace(vbCr, "").Replace(vbLf, ""), fontNormal, Brushes.Black, LMargin + 205, 845 - BMargin)
                                            End If
                                        End If
                                    End If
                                    ' The right slot's image and text both start at tPos, so the
                                    ' text width measured earlier decides where the picture goes
                                    ' too.
                                    If Not IsNothing(TechSign) Then
                                        Using SignImage As Image = Image.FromStream(TechSign)
                                            gfx.DrawImage(SignImage, tPos, 770 - BMargin, 100, 55)
                                        End Using
                                        If TechDetails.Split(vbCr).Count > 1 Then
                                            If mdiform.PrintTechBold = "yes" Then
                                                gfx.DrawString(TechDetails.Split(vbCr)(0).Replace(vbCr, "").Replace(vbLf, ""), fontBold, Brushes.Black, tPos, 825 - BMargin)
                                                gfx.DrawString(TechDetails.Split(vbCr)(1).Replace(vbCr, "").Replace(vbLf, ""), fontBold, Brushes.Black, tPos, 835 - BMargin)
                                                gfx.DrawString(TechDetails.Split(vbCr)(2).Replace(vbCr, "").Replace(vbLf, ""), fontBold, Brushes.Black, tPos, 845 - BMargin)
                                            Else
                                                gfx.DrawString(TechDetails.Split(vbCr)(0).Replace(vbCr, "").Replace(vbLf, ""), fontNormal, Brushes.Black, tPos, 825 - BMargin)
                                                gfx.DrawString(TechDetails.Split(vbCr)(1).Replace(vbCr, "").Replace(vbLf, ""), fontNormal, Brushes.Black, tPos, 835 - BMargin)
                                                gfx.DrawString(TechDetails.Split(vbCr)(2).Replace(vbCr, "").Replace(vbLf, ""), fontNormal, Brushes.Black, tPos, 845 - BMargin)
                                            End If
                                        End If
                                    End If
                                ElseIf mdiform.PrintTechDetails = "aftertests" Then
                                    ' With "aftertests" the slots follow the last row instead of
                                    ' the footer: images at topos + 30 and text at topos + 85, 95
                                    ' and 105. With topos = 500 an image covers 530 to 585 and its
                                    ' text falls at 585, 595 and 605.
                                    If Not IsNothing(LeftSignature) Then
                                        Using SignImage As Image = Image.FromStream(LeftSignature)
                                            gfx.DrawImage(SignImage, LMargin + mdiform.PDFTestPosition, topos + 30, 100, 55)
                                        End Using
                                        If LeftDetails.Split(vbCr).Count > 1 Then
                                            If mdiform.PrintTechBold = "yes" Then
                                                gfx.DrawString(LeftDetails.Split(vbCr)(0).Replace(vbCr, "").Replace(vbLf, ""), fontBold, Brushes.Black, LMargin + mdiform.PDFTestPosition, topos + 85)
                                                gfx.DrawString(LeftDetails.Split(vbCr)(1).Replace(vbCr, "").Replace(vbLf, ""), fontBold, Brushes.Black, LMargin + mdiform.PDFTestPosition, topos + 95)
                                                gfx.DrawString(LeftDetails.Split(vbCr)(2).Replace(vbCr, "").Replace(vbLf, ""), fontBold, Brushes.Black, LMargin + mdiform.PDFTestPosition, topos + 105)
                                            Else
                                                gfx.DrawString(LeftDetails.Split(vbCr)(0).Replace(vbCr, "").Replace(vbLf, ""), fontNormal, Brushes.Black, LMargin + mdiform.PDFTestPosition, topos + 85)
                                                gfx.DrawString(LeftDetails.Split(vbCr)(1).Replace(vbCr, "").Replace(vbLf, ""), fontNormal, Brushes.Black, LMargin + mdiform.PDFTestPosition, topos + 95)
                                                gfx.DrawString(LeftDetails.Split(vbCr)(2).Replace(vbCr, "").Replace(vbLf, ""), fontNormal, Brushes.Black, LMargin + mdiform.PDFTestPosition, topos + 105)
                                            End If

                                        End If
                                    End If
                                    If Not IsNothing(MidSignature) Then
                                        Using SignImage As Image = Image.FromStream(MidSignature)
                                            gfx.DrawImage(SignImage, LMargin + 205, topos + 30, 100, 55)
                                        End Using
                                        If MidDetails.Split(vbCr).Count > 1 Then

                                            If mdiform.PrintTechBold = "yes" Then
                                                gfx.DrawString(MidDetails.Split(vbCr)(0).Replace(vbCr, "").Replace(vbLf, ""), fontBold, Brushes.Black, LMargin + 205, topos + 85)
                                                gfx.DrawString(MidDetails.Split(vbCr)(1).Replace(vbCr, "").Replace(vbLf, ""), fontBold, Brushes.Black, LMargin + 205, topos + 95)
                                                gfx.DrawString(MidDetails.Split(vbCr)(2).Replace(vbCr, "").Replace(vbLf, ""), fontBold, Brushes.Black, LMargin + 205, topos + 105)
                                            Else
                                                gfx.DrawString(MidDetails.Split(vbCr)(0).Replace(vbCr, "").Replace(vbLf, ""), fontNormal, Brushes.Black, LMargin + 205, topos + 85)
                                                gfx.DrawString(MidDetails.Split(vbCr)(1).Replace(vbCr, "").Replace(vbLf, ""), fontNormal, Brushes.Black, LMargin + 205, topos + 95)
                                                gfx.DrawString(MidDetails.Split(vbCr)(2).Replace(vbCr, "").Replace(vbLf, ""), fontNormal, Brushes.Black, LMargin + 205, topos + 105)
                                            End If
                                        End If
                                    End If
                                    If Not IsNothing(TechSign) Then
                                        Using SignImage As Image = Image.FromStream(TechSign)
                                            gfx.DrawImage(SignImage, tPos, topos + 30, 100, 55)
                                        End Using
                                        If TechDetails.Split(vbCr).Count > 1 Then
                                            If mdiform.PrintTechBold = "yes" Then
                                                gfx.DrawString(TechDetails.Split(vbCr)(0).Replace(vbCr, "").Replace(vbLf, ""), fontBold, Brushes.Black, tPos, topos + 85)
                                                gfx.DrawString(TechDetails.Split(vbCr)(1).Replace(vbCr, "").Replace(vbLf, ""), fontBold, Brushes.Black, tPos, topos + 95)
                                                gfx.DrawString(TechDetails.Split(vbCr)(2).Replace(vbCr, "").Replace(vbLf, ""), fontBold, Brushes.Black, tPos, topos + 105)
                                            Else
                                                gfx.DrawString(TechDetails.Split(vbCr)(0).Replace(vbCr, "").Replace(vbLf, ""), fontNormal, Brushes.Black, tPos, topos + 85)
                                                gfx.DrawString(TechDetails.Split(vbCr)(1).Replace(vbCr, "").Replace(vbLf, ""), fontNormal, Brushes.Black, tPos, topos + 95)
                                                gfx.DrawString(TechDetails.Split(vbCr)(2).Replace(vbCr, "").Replace(vbLf, ""), fontNormal, Brushes.Black, tPos, topos + 105)
                                            End If
                                        End If
                                    End If
                                End If
                                ' The end marker is centred by taking half its measured width away
                                ' from half the page width, and it goes 30 points below topos.
                                ' EndOfReport values other than "bold" and "normal" print no
                                ' marker.
                                If mdiform.EndOfReport = "bold" Then
                                    gfx.DrawString("***End of Report***", fontBold, Brushes.Black, Convert.ToSingle((gfx.PageSize.Width / 2) - (gfx.MeasureString("***End of Report***", fontBold).Width / 2)), topos + 30)
                                ElseIf mdiform.EndOfReport = "normal" Then
                                    gfx.DrawString("***End of Report***", fontNormal, Brushes.Black, Convert.ToSingle((gfx.PageSize.Width / 2) - (gfx.MeasureString("***End of Report***", fontNormal).Width / 2)), topos + 30)
                                End If
                            Else
                                ' This branch handles a culture block that ends the grid on a page
                                ' that is not the last. The signatures are placed the same way as
                                ' above, but the page number is drawn instead of the end marker.
                                Dim tPos = 440
                                If TechDetails.Split(vbCr).Count > 1 Then
                                    If gfx.MeasureString(TechDetails.Split(vbCr)(0), fontNormal).Width > gfx.MeasureString(TechDetails.Split(vbCr)(1), fontNormal).Width Then
                                        tPos = LMargin + 485 - gfx.MeasureString(TechDetails.Split(vbCr)(0), fontNormal).Width
                                    Else
                                        tPos = LMargin + 485 - gfx.MeasureString(TechDetails.Split(vbCr)(1), fontNormal).Width
                                    End If
                                    ' The cap keeps the right-hand slot from moving further right
                                    ' than x = 440 when both detail lines are short.
                                    If tPos > 440 Then tPos = 440
                                End If

                                ' The "endofpage" and "aftertests" placements here match the
                                ' final-page branch above, so a change to one copy has to be made
                                ' in the other for the pages to agree.
                                If mdiform.PrintTechDetails = "endofpage" Then
                                    If Not IsNothing(LeftSignature) Then
                                        Using SignImage As Image = Image.FromStream(LeftSignature)
                                            gfx.DrawImage(SignImage, LMargin + mdiform.PDFTestPosition, 770 - BMargin, 100, 55)
                                        End Using
                                        If LeftDetails.Split(vbCr).Count > 1 Then
                                            If mdiform.PrintTechBold = "yes" Then
                                                gfx.DrawString(LeftDetails.Split(vbCr)(0).Replace(vbCr, "").Replace(vbLf, ""), fontBold, Brushes.Black, LMargin + mdiform.PDFTestPosition, 825 - BMargin)
                                                gfx.DrawString(LeftDetails.Split(vbCr)(1).Replace(vbCr, "").Replace(vbLf, ""), fontBold, Brushes.Black, LMargin + mdiform.PDFTestPosition, 835 - BMargin)
                                                gfx.DrawString(LeftDetails.Split(vbCr)(2).Replace(vbCr, "").Replace(vbLf, ""), fontBold, Brushes.Black, LMargin + mdiform.PDFTestPosition, 845 - BMargin)
                                            Else
                                                gfx.DrawString(LeftDetails.Split(vbCr)(0).Replace(vbCr, "").Replace(vbLf, ""), fontNormal, Brushes.Black, LMargin + mdiform.PDFTestPosition, 825 - BMargin)
                                                gfx.DrawString(LeftDetails.Split(vbCr)(1).Replace(vbCr, "").Replace(vbLf, ""), fontNormal, Brushes.Black, LMargin + mdiform.PDFTestPosition, 835 - BMargin)
                                                gfx.DrawString(LeftDetails.Split(vbCr)(2).Replace(vbCr, "").Replace(vbLf, ""), fontNormal, Brushes.Black, LMargin + mdiform.PDFTestPosition, 845 - BMargin)
                                            End If

                                        End If
                                    End If
                                    If Not IsNothing(MidSignature) Then
                                        Using SignImage As Image = Image.FromStream(MidSignature)
                                            gfx.DrawImage(SignImage, LMargin + 205, 770 - BMargin, 100, 55)
                                        End Using
                                        If MidDetails.Split(vbCr).Count > 1 Then
                                            If mdiform.PrintTechBold = "yes" Then
                                                gfx.DrawString(MidDetails.Split(vbCr)(0).Replace(vbCr, "").Replace(vbLf, ""), fontBold, Brushes.Black, LMargin + 205, 825 - BMargin)
                                                gfx.DrawString(MidDetails.Split(vbCr)(1).Replace(vbCr, "").Replace(vbLf, ""), fontBold, Brushes.Black, LMargin + 205, 835 - BMargin)
                                                gfx.DrawString(MidDetails.Split(vbCr)(2).Replace(vbCr, "").Replace(vbLf, ""), fontBold, Brushes.Black, LMargin + 205, 845 - BMargin)
                                            Else
                                                gfx.DrawString(MidDetails.Split(vbCr)(0).Replace(vbCr, "").Replace(vbLf, ""), fontNormal, Brushes.Black, LMargin + 205, 825 - BMargin)
                                                gfx.DrawString(MidDetails.Split(vbCr)(1).Replace(vbCr, "").Replace(vbLf, ""), fontNormal, Brushes.Black, LMargin + 205, 835 - BMargin)
                                                gfx.DrawString(MidDetails.Split(vbCr)(2).Replace(vbCr, "").Replace(vbLf, ""), fontNormal, Brushes.Black, LMargin + 205, 845 - BMargin)
                                            End If
                                        End If
                                    End If
                                    If Not IsNothing(TechSign) Then
                                        Using SignImage As Image = Image.FromStream(TechSign)
                                            gfx.DrawImage(SignImage, tPos, 770 - BMargin, 100, 55)
                                        End Using
                                        If TechDetails.Split(vbCr).Count > 1 Then
                                            If mdiform.PrintTechBold = "yes" Then
                                                gfx.DrawString(TechDetails.Split(vbCr)(0).Replace(vbCr, "").Replace(vbLf, ""), fontBold, Brushes.Black, tPos, 825 - BMargin)
                                                gfx.DrawString(TechDetails.Split(vbCr)(1).Replace(vbCr, "").Replace(vbLf, ""), fontBold, Brushes.Black, tPos, 835 - BMargin)
                                                gfx.DrawString(TechDetails.Split(vbCr)(2).Replace(vbCr, "").Replace(vbLf, ""), fontBold, Brushes.Black, tPos, 845 - BMargin)
                                            Else
                                                gfx.DrawString(TechDetails.Split(vbCr)(0).Replace(vbCr, "").Replace(vbLf, ""), fontNormal, Brushes.Black, tPos, 825 - BMargin)
                                                gfx.DrawString(TechDetails.Split(vbCr)(1).Replace(vbCr, "").Replace(vbLf, ""), fontNormal, Brushes.Black, tPos, 835 - BMargin)
                                                gfx.DrawString(TechDetails.Split(vbCr)(2).Replace(vbCr, "").Replace(vbLf, ""), fontNormal, Brushes.Black, tPos, 845 - BMargin)
                                            End If
                                        End If
                                    End If
                                ElseIf mdiform.PrintTechDetails = "aftertests" Then
                                    If Not IsNothing(LeftSignature) Then
                                        Using SignImage As Image = Image.FromStream(LeftSignature)
                                            gfx.DrawImage(SignImage, LMargin + mdiform.PDFTestPosition, topos + 30, 100, 55)
                                        End Using
                                        If LeftDetails.Split(vbCr).Count > 1 Then
                                            If mdiform.PrintTechBold = "yes" Then
                                                gfx.DrawString(LeftDetails.Split(vbCr)(0).Replace(vbCr, "").Replace(vbLf, ""), fontBold, Brushes.Black, LMargin + mdiform.PDFTestPosition, topos + 85)
                                                gfx.DrawString(LeftDetails.Split(vbCr)(1).Replace(vbCr, "").Replace(vbLf, ""), fontBold, Brushes.Black, LMargin + mdiform.PDFTestPosition, topos + 95)
                                                gfx.DrawString(LeftDetails.Split(vbCr)(2).Replace(vbCr, "").Replace(vbLf, ""), fontBold, Brushes.Black, LMargin + mdiform.PDFTestPosition, topos + 105)
                                            Else
                                                gfx.DrawString(LeftDetails.Split(vbCr)(0).Replace(vbCr, "").Replace(vbLf, ""), fontNormal, Brushes.Black, LMargin + mdiform.PDFTestPosition, topos + 85)
                                                gfx.DrawString(LeftDetails.Split(vbCr)(1).Replace(vbCr, "").Replace(vbLf, ""), fontNormal, Brushes.Black, LMargin + mdiform.PDFTestPosition, topos + 95)
                                                gfx.DrawString(LeftDetails.Split(vbCr)(2).Replace(vbCr, "").Replace(vbLf, ""), fontNormal, Brushes.Black, LMargin + mdiform.PDFTestPosition, topos + 105)
                                            End If

                                        End If
                                    End If
                                    If Not IsNothing(MidSignature) Then
                                        Using SignImage As Image = Image.FromStream(MidSignature)
                                            gfx.DrawImage(SignImage, LMargin + 205, topos + 30, 100, 55)
                                        End Using
                                        If MidDetails.Split(vbCr).Count > 1 Then
                                            If mdiform.PrintTechBold = "yes" Then
                                                gfx.DrawString(MidDetails.Split(vbCr)(0).Replace(vbCr, "").Replace(vbLf, ""), fontBold, Brushes.Black, LMargin + 205, topos + 85)
                                                gfx.DrawString(MidDetails.Split(vbCr)(1).Replace(vbCr, "").Replace(vbLf, ""), fontBold, Brushes.Black, LMargin + 205, topos + 95)
                                                gfx.DrawString(MidDetails.Split(vbCr)(2).Replace(vbCr, "").Replace(vbLf, ""), fontBold, Brushes.Black, LMargin + 205, topos + 105)
                                            Else
                                                gfx.DrawString(MidDetails.Split(vbCr)(0).Replace(vbCr, "").Replace(vbLf, ""), fontNormal, Brushes.Black, LMargin + 205, topos + 85)
                                                gfx.DrawString(MidDetails.Split(vbCr)(1).Replace(vbCr, "").Replace(vbLf, ""), fontNormal, Brushes.Black, LMargin + 205, topos + 95)
                                                gfx.DrawString(MidDetails.Split(vbCr)(2).Replace(vbCr, "").Replace(vbLf, ""), fontNormal, Brushes.Black, LMargin + 205, topos + 105)
                                            End If
                                        End If
                                    End If
                                    If Not IsNothing(TechSign) Then
                                        Using SignImage As Image = Image.FromStream(TechSign)
                                            gfx.DrawImage(SignImage, tPos, topos + 30, 100, 55)
                                        End Using
                                        If TechDetails.Split(vbCr).Count > 1 Then
                                            If mdiform.PrintTechBold = "yes" Then
                                                gfx.DrawString(TechDetails.Split(vbCr)(0).Replace(vbCr, "").Replace(vbLf, ""), fontBold, Brushes.Black, tPos, topos + 85)
                                                gfx.DrawString(TechDetails.Split(vbCr)(1).Replace(vbCr, "").Replace(vbLf, ""), fontBold, Brushes.Black, tPos, topos + 95)
                                                gfx.DrawString(TechDetails.Split(vbCr)(2).Replace(vbCr, "").Replace(vbLf, ""), fontBold, Brushes.Black, tPos, topos + 105)
                                            Else
                                                gfx.DrawString(TechDetails.Split(vbCr)(0).Replace(vbCr, "").Replace(vbLf, ""), fontNormal, Brushes.Black, tPos, topos + 85)
                                                gfx.DrawString(TechDetails.Split(vbCr)(1).Replace(vbCr, "").Replace(vbLf, ""), fontNormal, Brushes.Black, tPos, topos + 95)
                                                gfx.DrawString(TechDetails.Split(vbCr)(2).Replace(vbCr, "").Replace(vbLf, ""), fontNormal, Brushes.Black, tPos, topos + 105)
                                            End If
                                        End If
                                    End If
                                End If

                                'printing page number
                                If TotalPages <> 0 Then
                                    ' The page number pairs the local PageNo with the TotalPages
                                    ' field. It goes to 855 - BMargin when a middle signature
                                    ' exists, 10 points below that slot's third text line at 845 -
                                    ' BMargin, and to 845 - BMargin otherwise.
                                    If mdiform.PageNumPrint = "yes" Then
                                        If Not IsNothing(MidSignature) Then
                                            gfx.DrawString("Page " & PageNo & " of " & TotalPages, fontNormalSmall, Brushes.Black, LMargin + 250, 855 - BMargin)
                                        Else
                                            gfx.DrawString("Page " & PageNo & " of " & TotalPages, fontNormalSmall, Brushes.Black, LMargin + 250, 845 - BMargin)
                                        End If
                                    End If
                                End If

                            End If
                            ' GoTo leaves the loop straight for SavePdf. No further rows are read,
                            ' and the footer after the loop is not drawn for this report.
                            GoTo SavePdf
                        End If
                        'footer end

                    End If
                End If
                ' A new page starts before row i is drawn when cell 3 is "NewPage" or contains
                ' "NP", when cell 1 is "PAGE BREAK", or when topos has passed 740 - BMargin (680
                ' with BMargin 60). Because this test comes first, the row that triggers it is
                ' printed on the new page. The Contains call needs a value in cell 3.
                If DGW1.Rows(i).Cells(3).Value = "NewPage" Or DGW1.Rows(i).Cells(3).Value.contains("NP") Or DGW1.Rows(i).Cells(1).Value = "PAGE BREAK" Or topos > 740 - BMargin Then

                    'footer start

                    'checking if total page can print.... can change totalpages to 0 if u wish to suppress footer
                    If TotalPages <> 0 Then

                        ' The page-break footer follows the same slot rules as the final one but
                        ' can add page notes. In "endofpage" mode everything above the footer is
                        ' shifted up by pnotesLinesNum so the notes fit under the signatures.
                        Dim tPos = 440
                        ' pnotesLinesNum stays 0 when PageNotes is empty, so without notes this
                        ' footer lines up with the others.
                        Dim pnotesLinesNum As Single = 0.0
                        If mdiform.PageNotes <> "" Then
                            Dim NoteLines As String() = mdiform.PageNotes.Split(vbCr)
                            ' Each note line takes 10 points, plus one 10-point gap, so three
                            ' lines give 40. With BMargin 60 the silver separator is at 850 - 100
                            ' = 750 and the notes start at 765.
                            pnotesLinesNum = 10 * NoteLines.Count + 10
                            gfx.DrawLine(Pens.Silver, 0, 850 - (BMargin + pnotesLinesNum), 800, 850 - (BMargin + pnotesLinesNum))
                            ' NoteY is an Integer, so the start is rounded to a whole point; each
                            ' note line is 10 points below the last.
                            Dim NoteY As Integer = 865 - (BMargin + pnotesLinesNum)
                            For Each NoteLine As String In NoteLines
                                ' Notes are split on CR and each piece has CR and LF removed.
                                ' Unlike the final notes, they start at LMargin and not at the
                                ' test-column offset.
                                gfx.DrawString(NoteLine.Replace(vbCr, "").Replace(vbLf, ""), fontNormalPage, Brushes.Black, LMargin, NoteY)
                                NoteY = NoteY + 10
                            Next
                        End If

                        ' tPos is worked out again for each page footer from TechDetails, using
                        ' the same 485-point rule and the 440 cap.
                        If TechDetails.Split(vbCr).Count > 1 Then
                            If gfx.MeasureString(TechDetails.Split(vbCr)(0), fontNormal).Width > gfx.MeasureString(TechDetails.Split(vbCr)(1), fontNormal).Width Then
                                tPos = LMargin + 485 - gfx.MeasureString(TechDetails.Split(vbCr)(0), fontNormal).Width
                            Else
                                tPos = LMargin + 485 - gfx.MeasureString(TechDetails.Split(vbCr)(1), fontNormal).Width
                            End If
                            If tPos > 440 Then tPos = 440
                        End If

                        ' Signatures on a page-break footer move up by pnotesLinesNum. With three
                        ' note lines (40) and BMargin 60 the images sit at 670 and their text at
                        ' 725, 735 and 745, just above the separator at 750.
                        If mdiform.PrintTechDetails = "endofpage" Then
                            If Not IsNothing(LeftSignature) Then
                                Using SignImage As Image = Image.FromStream(LeftSignature)
                                    ' The left image's x follows PDFTestPosition, so moving the
                                    ' test column also moves this signature.
                                    gfx.DrawImage(SignImage, LMargin + mdiform.PDFTestPosition, 770 - (BMargin + pnotesLinesNum), 100, 55)
                                End Using
                                If LeftDetails.Split(vbCr).Count > 1 Then
                                    If mdiform.PrintTechBold = "yes" Then
                                        gfx.DrawString(LeftDetails.Split(vbCr)(0).Replace(vbCr, "").Replace(vbLf, ""), fontBold, Brushes.Black, LMargin + mdiform.PDFTestPosition, 825 - (BMargin + pnotesLinesNum))
                                        gfx.DrawString(LeftDetails.Split(vbCr)(1).Replace(vbCr, "").Replace(vbLf, ""), fontBold, Brushes.Black, LMargin + mdiform.PDFTestPosition, 835 - (BMargin + pnotesLinesNum))
                                        gfx.DrawString(LeftDetails.Split(vbCr)(2).Replace(vbCr, "").Replace(vbLf, ""), fontBold, Brushes.Black, LMargin + mdiform.PDFTestPosition, 845 - (BMargin + pnotesLinesNum))
                                    Else
                                        gfx.DrawString(LeftDetails.Split(vbCr)(0).Replace(vbCr, "").Replace(vbLf, ""), fontNormal, Brushes.Black, LMargin + mdiform.PDFTestPosition, 825 - (BMargin + pnotesLinesNum))
                                        gfx.DrawString(LeftDetails.Split(vbCr)(1).Replace(vbCr, "").Replace(vbLf, ""), fontNormal, Brushes.Black, LMargin + mdiform.PDFTestPosition, 835 - (BMargin + pnotesLinesNum))
                                        gfx.DrawString(LeftDetails.Split(vbCr)(2).Replace(vbCr, "").Replace(vbLf, ""), fontNormal, Brushes.Black, LMargin + mdiform.PDFTestPosition, 845 - (BMargin + pnotesLinesNum))
                                    End If

                                End If
                            End If
                            If Not IsNothing(MidSignature) Then
                                Using SignImage As Image = Image.FromStream(MidSignature)
                                    gfx.DrawImage(SignImage, LMargin + 205, 770 - (BMargin + pnotesLinesNum), 100, 55)
                                End Using
                                If MidDetails.Split(vbCr).Count > 1 Then
                                    If mdiform.PrintTechBold = "yes" Then
                                        gfx.DrawString(MidDetails.Split(vbCr)(0).Replace(vbCr, "").Replace(vbLf, ""), fontBold, Brushes.Black, LMargin + 205, 825 - (BMargin + pnotesLinesNum))
                                        gfx.DrawString(MidDetails.Split(vbCr)(1).Replace(vbCr, "").Replace(vbLf, ""), fontBold, Brushes.Black, LMargin + 205, 835 - (BMargin + pnotesLinesNum))
                                        gfx.DrawString(MidDetails.Split(vbCr)(2).Replace(vbCr, "").Replace(vbLf, ""), fontBold, Brushes.Black, LMargin + 205, 845 - (BMargin + pnotesLinesNum))
                                    Else
                                        gfx.DrawString(MidDetails.Split(vbCr)(0).Replace(vbCr, "").Replace(vbLf, ""), fontNormal, Brushes.Black, LMargin + 205, 825 - (BMargin + pnotesLinesNum))
                                        gfx.DrawString(MidDetails.Split(vbCr)(1).Replace(vbCr, "").Replace(vbLf, ""), fontNormal, Brushes.Black, LMargin + 205, 835 - (BMargin + pnotesLinesNum))
                                        gfx.DrawString(MidDetails.Split(vbCr)(2).Replace(vbCr, "").Replace(vbLf, ""), fontNormal, Brushes.Black, LMargin + 205, 845 - (BMargin + pnotesLinesNum))
                                    End If
                                End If
                            End If
                            If Not IsNothing(TechSign) Then
                                Using SignImage As Image = Image.FromStream(TechSign)
                                    gfx.DrawImage(SignImage, tPos, 770 - (BMargin + pnotesLinesNum), 100, 55)
                                End Using
                                If TechDetails.Split(vbCr).Count > 1 Then
                                    If mdiform.PrintTechBold = "yes" Then
                                        gfx.DrawString(TechDetails.Split(vbCr)(0).Replace(vbCr, "").Replace(vbLf, ""), fontBold, Brushes.Black, tPos, 825 - (BMargin + pnotesLinesNum))
                                        gfx.DrawString(TechDetails.Split(vbCr)(1).Replace(vbCr, "").Replace(vbLf, ""), fontBold, Brushes.Black, tPos, 835 - (BMargin + pnotesLinesNum))
                                        gfx.DrawString(TechDetails.Split(vbCr)(2).Replace(vbCr, "").Replace(vbLf, ""), fontBold, Brushes.Black, tPos, 845 - (BMargin + pnotesLinesNum))
                                    Else
                                        gfx.DrawString(TechDetails.Split(vbCr)(0).Replace(vbCr, "").Replace(vbLf, ""), fontNormal, Brushes.Black, tPos, 825 - (BMargin + pnotesLinesNum))
                                        gfx.DrawString(TechDetails.Split(vbCr)(1).Replace(vbCr, "").Replace(vbLf, ""), fontNormal, Brushes.Black, tPos, 835 - (BMargin + pnotesLinesNum))
                                        gfx.DrawString(TechDetails.Split(vbCr)(2).Replace(vbCr, "").Replace(vbLf, ""), fontNormal, Brushes.Black, tPos, 845 - (BMargin + pnotesLinesNum))
                                    End If
                                End If
                            End If
                        ElseIf mdiform.PrintTechDetails = "aftertests" Then
                            ' In "aftertests" mode the slots are placed from topos and ignore
                            ' pnotesLinesNum, so page notes do not shift them.
                            If Not IsNothing(LeftSignature) Then
                                Using SignImage As Image = Image.FromStream(LeftSignature)
                                    gfx.DrawImage(SignImage, LMargin + mdiform.PDFTestPosition, topos + 30, 100, 55)
                                End Using
                                If LeftDetails.Split(vbCr).Count > 1 Then
                                    If mdiform.PrintTechBold = "yes" Then
                                        gfx.DrawString(LeftDetails.Split(vbCr)(0).Replace(vbCr, "").Replace(vbLf, ""), fontBold, Brushes.Black, LMargin + mdiform.PDFTestPosition, topos + 85)
                                        gfx.DrawString(LeftDetails.Split(vbCr)(1).Replace(vbCr, "").Replace(vbLf, ""), fontBold, Brushes.Black, LMargin + mdiform.PDFTestPosition, topos + 95)
                                        gfx.DrawString(LeftDetails.Split(vbCr)(2).Replace(vbCr, "").Replace(vbLf, ""), fontBold, Brushes.Black, LMargin + mdiform.PDFTestPosition, topos + 105)
                                    Else
                                        gfx.DrawString(LeftDetails.Split(vbCr)(0).Replace(vbCr, "").Replace(vbLf, ""), fontNormal, Brushes.Black, LMargin + mdiform.PDFTestPosition, topos + 85)
                                        gfx.DrawString(LeftDetails.Split(vbCr)(1).Replace(vbCr, "").Replace(vbLf, ""), fontNormal, Brushes.Black, LMargin + mdiform.PDFTestPosition, topos + 95)
                                        gfx.DrawString(LeftDetails.Split(vbCr)(2).Replace(vbCr, "").Replace(vbLf, ""), fontNormal, Brushes.Black, LMargin + mdiform.PDFTestPosition, topos + 105)
                                    End If

                                End If
                            End If
                            If Not IsNothing(MidSignature) Then
                                Using SignImage As Image = Image.FromStream(MidSignature)
                                    gfx.DrawImage(SignImage, LMargin + 205, topos + 30, 100, 55)
                                End Using
                                If MidDetails.Split(vbCr).Count > 1 Then
                                    If mdiform.PrintTechBold = "yes" Then
                                        gfx.DrawString(MidDetails.Split(vbCr)(0).Replace(vbCr, "").Replace(vbLf, ""), fontBold, Brushes.Black, LMargin + 205, topos + 85)
                                        gfx.DrawString(MidDetails.Split(vbCr)(1).Replace(vbCr, "").Replace(vbLf, ""), fontBold, Brushes.Black, LMargin + 205, topos + 95)
                                        gfx.DrawString(MidDetails.Split(vbCr)(2).Replace(vbCr, "").Replace(vbLf, ""), fontBold, Brushes.Black, LMargin + 205, topos + 105)
                                    Else
                                        gfx.DrawString(MidDetails.Split(vbCr)(0).Replace(vbCr, "").Replace(vbLf, ""), fontNormal, Brushes.Black, LMargin + 205, topos + 85)
                                        gfx.DrawString(MidDetails.Split(vbCr)(1).Replace(vbCr, "").Replace(vbLf, ""), fontNormal, Brushes.Black, LMargin + 205, topos + 95)
                                        gfx.DrawString(MidDetails.Split(vbCr)(2).Replace(vbCr, "").Replace(vbLf, ""), fontNormal, Brushes.Black, LMargin + 205, topos + 105)
                                    End If
                                End If
                            End If
                            If Not IsNothing(TechSign) Then
                                Using SignImage As Image = Image.FromStream(TechSign)
                                    gfx.DrawImage(SignImage, tPos, topos + 30, 100, 55)
                                End Using
                                If TechDetails.Split(vbCr).Count > 1 Then
                                    If mdiform.PrintTechBold = "yes" Then
                                        gfx.DrawString(TechDetails.Split(vbCr)(0).Replace(vbCr, "").Replace(vbLf, ""), fontBold, Brushes.Black, tPos, topos + 85)
                                        gfx.DrawString(TechDetails.Split(vbCr)(1).Replace(vbCr, "").Replace(vbLf, ""), fontBold, Brushes.Black, tPos, topos + 95)
                                        gfx.DrawString(TechDetails.Split(vbCr)(2).Replace(vbCr, "").Replace(vbLf, ""), fontBold, Brushes.Black, tPos, topos + 105)
                                    Else
                                        gfx.DrawString(TechDetails.Split(vbCr)(0).Replace(vbCr, "").Replace(vbLf, ""), fontNormal, Brushes.Black, tPos, topos + 85)
                                        gfx.DrawString(TechDetails.Split(vbCr)(1).Replace(vbCr, "").Replace(vbLf, ""), fontNormal, Brushes.Black, tPos, topos + 95)
                                        gfx.DrawString(TechDetails.Split(vbCr)(2).Replace(vbCr, "").Replace(vbLf, ""), fontNormal, Brushes.Black, tPos, topos + 105)
                                    End If
                                End If
                            End If
                        End If

                        'printing page number
                        If mdiform.PageNumPrint = "yes" Then
                            ' This page number does not take the page notes into account. It stays
                            ' at 855 or 845 - BMargin whatever the note height is.
                            If Not IsNothing(MidSignature) Then
                                gfx.DrawString("Page " & PageNo & " of " & TotalPages, fontNormalSmall, Brushes.Black, LMargin + 250, 855 - BMargin)
                            Else
                                gfx.DrawString("Page " & PageNo & " of " & TotalPages, fontNormalSmall, Brushes.Black, LMargin + 250, 845 - BMargin)
                            End If
                        End If
                    End If
                    'footer end

                    'adding a new page
                    currentPage = pdf.AddPage
                    ' Clearing heading makes the first section title on the new page print again,
                    ' even when it matches the last title on the previous page.
                    heading = ""
                    currentPage.Size = PageSize.A4
                    ' From here on gfx draws on the new page; the previous page's XGraphics is not
                    ' used again.
                    gfx = XGraphics.FromPdfPage(currentPage)
                    PageNo = PageNo + 1
                    'printing header...here
                    If ShowHead Then
                        ' The letterhead images are drawn again from the same Header and Footer
                        ' streams, with the same sizes as on the first page, whenever ShowHead is
                        ' set.
                        If Not IsNothing(Header) Then
                            Using headImg As Image = Image.FromStream(Header)
                                gfx.DrawImage(headImg, 0, 0, 600, TMargin - 15)
                            End Using
                        End If
                        If Not IsNothing(Footer) Then
                            Using footImg As Image = Image.FromStream(Footer)
                                gfx.DrawImage(footImg, 0, 850 - BMargin, 600, BMargin)
                            End Using
                        End If
                    End If

                    ' The customer block is drawn again on each added page with the first page's
                    ' rules, including the HideReportTime and HideApproveTime choices and the
                    ' 11-character date cut.
                    If mdiform.ResultStyle = "Normal" Or mdiform.ResultStyle = "Normal With Lines" Then
                        'headers
                        gfx.DrawString("Name    ", fontNormal, Brushes.Black, LMargin, TMargin)
                        gfx.DrawString("Age/Sex ", fontNormal, Brushes.Black, LMargin, TMargin + 15)
                        gfx.DrawString(mdiform.RefBy, fontNormal, Brushes.Black, LMargin, TMargin + 30)
                        gfx.DrawString("SID NO ", fontNormal, Brushes.Black, LMargin, TMargin + 45)
                        gfx.DrawString(":  " & CustomerName, fontBold, Brushes.Black, LMargin + 60, TMargin)
                        gfx.DrawString(":  " & cAge & " / " & cSex, fontNormal, Brushes.Black, LMargin + 60, TMargin + 15)
                        gfx.DrawString(":  " & DoctorName, fontNormal, Brushes.Black, LMargin + 60, TMargin + 30)
                        If mdiform.HideReportTime = "no" Then
                            If mdiform.HideApproveTime = "no" Then
                                gfx.DrawString("Sample Received On", fontNormal, Brushes.Black, LMargin + 275, TMargin)
                                gfx.DrawString("Report Released On", fontNormal, Brushes.Black, LMargin + 275, TMargin + 15)
                                gfx.DrawString(":  " & RegDate, fontNormal, Brushes.Black, LMargin + 385, TMargin)
                                gfx.DrawString(":  " & ReportDate, fontNormal, Brushes.Black, LMargin + 385, TMargin + 15)
                            Else
                                gfx.DrawString("Sample Received On", fontNormal, Brushes.Black, LMargin + 275, TMargin + 15)
                                gfx.DrawString(":  " & RegDate, fontNormal, Brushes.Black, LMargin + 385, TMargin + 15)
                            End If

                        Else
                            If mdiform.HideApproveTime = "no" Then
                                gfx.DrawString("Sample Received On", fontNormal, Brushes.Black, LMargin + 335, TMargin)
                                gfx.DrawString("Report Released On", fontNormal, Brushes.Black, LMargin + 335, TMargin + 15)
                                gfx.DrawString(":  " & Mid(RegDate, 1, 11), fontNormal, Brushes.Black, LMargin + 445, TMargin)
                                gfx.DrawString(":  " & Mid(ReportDate, 1, 11), fontNormal, Brushes.Black, LMargin + 445, TMargin + 15)
                            Else
                                gfx.DrawString("Sample Received On", fontNormal, Brushes.Black, LMargin + 335, TMargin + 15)
                                gfx.DrawString(":  " & Mid(RegDate, 1, 11), fontNormal, Brushes.Black, LMargin + 445, TMargin + 15)
                            End If
                        End If
                        gfx.DrawString(":  " & TxtSid.Text, fontBold, Brushes.Black, LMargin + 60, TMargin + 45)
                        ' The barcode file is opened again for every added page and disposed right
                        ' after drawing, so it is not held open between pages.
                        Dim barcode2 As Image = Image.FromFile(Application.UserAppDataPath + "\SampleID.jpg")
                        gfx.DrawImage(barcode2, LMargin + 385, TMargin + 20, 140, 40)
                        barcode2.Dispose()
                        gfx.DrawLine(Pens.Black, LMargin - 10, TMargin + 60, 570, TMargin + 60)
                        gfx.DrawLine(Pens.Black, LMargin - 10, TMargin + 80, 570, TMargin + 80)

                    ElseIf mdiform.ResultStyle = "Elegant" Or mdiform.ResultStyle = "Elegant With Lines" Then

                        ' The Elegant block matches the first page's one, so the two copies need
                        ' to change together to keep the pages alike.
                        gfx.DrawString("SID No   ", fontNormal, Brushes.Black, 55, TMargin)
                        gfx.DrawString("Name    ", fontNormal, Brushes.Black, 55, TMargin + 15)
                        gfx.DrawString("Age/Sex ", fontNormal, Brushes.Black, 55, TMargin + 30)
                        gfx.DrawString(mdiform.RefBy, fontNormal, Brushes.Black, 55, TMargin + 45)
                        gfx.DrawString(":  " & TxtSid.Text, fontBold, Brushes.Black, 95, TMargin)
                        gfx.DrawString(":  " & CustomerName, fontBold, Brushes.Black, 95, TMargin + 15)
                        gfx.DrawString(":  " & cAge & " / " & cSex, fontNormal, Brushes.Black, 95, TMargin + 30)
                        gfx.DrawString(":  " & DoctorName, fontNormal, Brushes.Black, 95, TMargin + 45)
                        gfx.DrawString("Sample Received On", fontNormal, Brushes.Black, 310, TMargin)
                        gfx.DrawString("Report Released On", fontNormal, Brushes.Black, 310, TMargin + 15)
                        gfx.DrawString(mdiform.PidNo, fontNormal, Brushes.Black, 310, TMargin + 30)

                        gfx.DrawString(":  " & RegDate, fontNormal, Brushes.Black, 420, TMargin)
                        gfx.DrawString(":  " & ReportDate, fontNormal, Brushes.Black, 420, TMargin + 15)
                        gfx.DrawString(":  " & CustomerId, fontBold, Brushes.Black, 420, TMargin + 30)
                        Dim barcode2 As Image = Image.FromFile(Application.UserAppDataPath + "\SampleID.jpg")
                        gfx.DrawImage(barcode2, 25, TMargin - 12, 25, 65)
                        barcode2.Dispose()
                        Dim rect As New Rectangle(25, (TMargin + 60), 545, 20)
                        gfx.DrawRectangle(Brushes.Silver, rect)

                        gfx.DrawLine(Pens.Silver, 25, TMargin + 82, 570, TMargin + 82)

                    End If
                    ' Column headings repeat at TMargin + 75 and topos goes back to TMargin + 105,
                    ' so every page's rows start at the same height.
                    gfx.DrawString(mdiform.TestHeading, fontBold, Brushes.Black, LMargin + mdiform.PDFTestPosition, TMargin + 75)
                    gfx.DrawString(mdiform.ValueHeading, fontBold, Brushes.Black, LMargin + mdiform.PDFValuePosition, TMargin + 75)
                    gfx.DrawString(mdiform.NormalHeading, fontBold, Brushes.Black, LMargin + mdiform.PDFNormalPosition, TMargin + 75)
                    If Trim(mdiform.UnitHeading) <> "" Then
                        gfx.DrawString(mdiform.UnitHeading, fontBold, Brushes.Black, LMargin + mdiform.PDFUnitPosition, TMargin + 75)
                    End If
                    'set top posttion in new page
                    topos = TMargin + 105
                End If

                ' Both sizes are measured again for each row. TestSize sets the drop under a
                ' section title and the y of the cell 7 line, and ValueSize sets the x of a unit
                ' printed after the value.
                Dim TestSize As New XSize, ValueSize As New XSize
                ' Rows with a DarkSeaGreen background are group headings. They print their name in
                ' the GroupHeading style and any notes, but no value, unit or range. In both
                ' branches a row flagged "HideThis" in cell 3 is not drawn.
                If DGW1.Rows(i).DefaultCellStyle.BackColor = Color.DarkSeaGreen Then
                    If DGW1.Rows(i).Cells(3).Value <> "HideThis" Then
                        ' A section title from cell 6 prints only when it differs from the last
                        ' one remembered in heading. An empty title updates heading but prints
                        ' nothing.
                        If Trim(DGW1.Rows(i).Cells(6).Value) <> heading Then
                            heading = DGW1.Rows(i).Cells(6).Value
                            If heading <> "" Then
                                'print section in this area
                                If mdiform.SectionPrintCenter = "yes" Then
                                    ' SectionPrintCenter "yes" centres the title on the page and
                                    ' then shifts it by SectionPosition; "no" places it at LMargin
                                    ' + SectionPosition. On a page 595 points wide, a centred
                                    ' 100-point title starts at 247.5 plus SectionPosition. With
                                    ' any other value the title is remembered but not drawn, and
                                    ' topos does not move.
                                    TestSize = gfx.MeasureString(DGW1.Rows(i).Cells(6).Value, fontBold)
                                    gfx.DrawString(DGW1.Rows(i).Cells(6).Value, fontBold, Brushes.Black, Convert.ToSingle((gfx.PageSize.Width / 2) - (gfx.MeasureString(DGW1.Rows(i).Cells(6).Value, fontBold).Width / 2)) + mdiform.SectionPosition, topos)
                                    topos = topos + TestSize.Height + 10
                                ElseIf mdiform.SectionPrintCenter = "no" Then
                                    TestSize = gfx.MeasureString(DGW1.Rows(i).Cells(6).Value, fontBold)
                                    gfx.DrawString(DGW1.Rows(i).Cells(6).Value, fontBold, Brushes.Black, LMargin + mdiform.SectionPosition, topos)
                                    topos = topos + TestSize.Height + 10
                                End If
                            End If
                        End If
                        ' In the "With Lines" styles a silver rule goes one tGap above the current
                        ' baseline. It is drawn only when that y is below the header band's bottom
                        ' line at TMargin + 82, so the first row on a page never draws over the
                        ' header.
                        If (mdiform.ResultStyle = "Normal With Lines" Or mdiform.ResultStyle = "Elegant With Lines") Then
                            If topos - tGap > TMargin + 82 Then
                                gfx.DrawLine(Pens.Silver, LMargin - 10, topos - tGap, 570, topos - tGap)
                            End If
                        End If
                        ' GroupHeading values other than the four listed leave the group name
                        ' undrawn, but the spacing below still applies.
                        If mdiform.GroupHeading = "underline" Then
                            gfx.DrawString(DGW1.Rows(i).Cells(1).Value, fontUnderline, Brushes.Black, LMargin + mdiform.PDFTestPosition, topos)
                        ElseIf mdiform.GroupHeading = "bold" Then
                            gfx.DrawString(DGW1.Rows(i).Cells(1).Value, fontBold, Brushes.Black, LMargin + mdiform.PDFTestPosition, topos)
                        ElseIf mdiform.GroupHeading = "boldunderline" Then
                            gfx.DrawString(DGW1.Rows(i).Cells(1).Value, fontBoldUnderline, Brushes.Black, LMargin + mdiform.PDFTestPosition, topos)
                        ElseIf mdiform.GroupHeading = "normal" Then
                            gfx.DrawString(DGW1.Rows(i).Cells(1).Value, fontNormal, Brushes.Black, LMargin + mdiform.PDFTestPosition, topos)
                        End If

                        topos = topos + tGap
                        ' Group notes in cell 8 use ",," as a line break. Each pair becomes LF
                        ' followed by CR, the text is split on LF, and the leading CR is removed
                        ' from each piece, so "a,,b" prints a and b on separate lines.
                        If DGW1.Rows(i).Cells(8).Value <> "" Then
                            topos = topos + 10
                            Dim NotesSech As String = DGW1.Rows(i).Cells(8).Value.Replace(",,", vbLf & vbCr)

                            Dim NotesDetailsSplit() As String = NotesSech.Split(vbLf)
                            Dim im As Integer = 0
                            For Each row In NotesDetailsSplit
                                ' Group notes print 15 points apart in the normal font, and
                                ' topos moves past all of them.
                                gfx.DrawString(row.Replace(vbCr, ""), fontNormal, Brushes.Black, LMargin + mdiform.PDFTestPosition, topos + (im * 15))
                                im = im + 1
                            Next
                            ' After the notes topos moves past the last note line plus one tGap.
                            ' With three lines and tGap 15 that is 15 + 2 × 15 = 45 points, on top
                            ' of the 10-point lead-in.
                            topos = topos + tGap + (im - 1) * 15
                        End If
                        ' Every group heading row ends with a further 10-point gap before the next
                        ' row.
                        topos = topos + 10
                    End If
                ElseIf DGW1.Rows(i).Cells(2).Value <> "" And DGW1.Rows(i).Cells(3).Value <> "HideThis" Then
                    ' This branch is reached only for rows with a non-empty value that are not
                    ' flagged "HideThis"; other rows draw nothing here. The title check works as
                    ' in the group branch. Here, though, a non-empty title always moves topos by
                    ' its height plus 10, even when SectionPrintCenter is neither "yes" nor "no".
                    If Trim(DGW1.Rows(i).Cells(6).Value) <> heading Then
                        heading = DGW1.Rows(i).Cells(6).Value

                        'print section in this area
                        If heading <> "" Then
                            ' The title is measured in the bold font it is printed in, so the drop
                            ' below it follows the real text height.
                            TestSize = gfx.MeasureString(DGW1.Rows(i).Cells(6).Value, fontBold)
                            If mdiform.SectionPrintCenter = "yes" Then
                                TestSize = gfx.MeasureString(DGW1.Rows(i).Cells(6).Value, fontBold)
                                gfx.DrawString(DGW1.Rows(i).Cells(6).Value, fontBold, Brushes.Black, Convert.ToSingle((gfx.PageSize.Width / 2) - (gfx.MeasureString(DGW1.Rows(i).Cells(6).Value, fontBold).Width / 2)) + mdiform.SectionPosition, topos)
                            ElseIf mdiform.SectionPrintCenter = "no" Then
                                TestSize = gfx.MeasureString(DGW1.Rows(i).Cells(6).Value, fontBold)
                                gfx.DrawString(DGW1.Rows(i).Cells(6).Value, fontBold, Brushes.Black, LMargin + mdiform.SectionPosition, topos)
                            End If
                            ' In this branch the rule is drawn above the section title, before
                            ' topos moves past it.
                            If (mdiform.ResultStyle = "Normal With Lines" Or mdiform.ResultStyle = "Elegant With Lines") Then
                                If topos - tGap > TMargin + 82 Then
                                    gfx.DrawLine(Pens.Silver, LMargin - 10, topos - tGap, 570, topos - tGap)
                                End If
                            End If
                            topos = topos + TestSize.Height + 10
                        End If
                    End If
                    ' Both sizes use the normal font. ValueSize covers the whole cell 2 text, ",,"
                    ' markers included, because it is taken before the text is split into lines.
                    TestSize = gfx.MeasureString(DGW1.Rows(i).Cells(1).Value, fontNormal)
                    ValueSize = gfx.MeasureString(DGW1.Rows(i).Cells(2).Value, fontNormal)

                    If mdiform.ResultStyle = "Normal With Lines" Or mdiform.ResultStyle = "Elegant With Lines" Then
                        If topos - tGap > TMargin + 82 Then
                            gfx.DrawLine(Pens.Silver, LMargin - 10, topos - tGap, 570, topos - tGap)
                        End If
                    End If
                    gfx.DrawString(DGW1.Rows(i).Cells(1).Value, fontNormal, Brushes.Black, LMargin + mdiform.PDFTestPosition, topos)

                    ' The cell 7 line prints in the small font directly under the name, at topos
                    ' plus the name's measured height. It adds 10 points so the next row clears
                    ' it.
                    If DGW1.Rows(i).Cells(7).Value <> "" Then
                        gfx.DrawString(DGW1.Rows(i).Cells(7).Value, fontNormalSmall, Brushes.Black, LMargin + mdiform.PDFTestPosition, topos + TestSize.Height)
                        topos = topos + 10
                    End If

                    ' A cell 3 flag containing "Bold" prints the value in the AbnormalPrint style:
                    ' the red variants use a red brush, and any unknown style falls back to plain
                    ' bold black. Rows without the flag print the value in the normal font.
                    If DGW1.Rows(i).Cells(3).Value.contains("Bold") Then
                        ' Multi-line values use the ",," break. Each line moves down tGap, and one
                        ' tGap is taken back after the loop so topos ends on the last value line.
                        ' A two-line value with tGap 15 leaves topos 15 points lower than it
                        ' started.
                        Dim Ans As String = DGW1.Rows(i).Cells(2).Value.replace(",,", vbLf & vbCr)
                        Dim TestDetailsSplit() As String = Ans.Split(vbLf)
                        For Each row In TestDetailsSplit
                            If mdiform.AbnormalPrint = "bold" Then
                                gfx.DrawString(row.Replace(vbCr, ""), fontBold, Brushes.Black, LMargin + mdiform.PDFValuePosition, topos)
                            ElseIf mdiform.AbnormalPrint = "underline" Then
                                gfx.DrawString(row.Replace(vbCr, ""), fontUnderline, Brushes.Black, LMargin + mdiform.PDFValuePosition, topos)
                            ElseIf mdiform.AbnormalPrint = "boldunderline" Then
                                gfx.DrawString(row.Replace(vbCr, ""), fontBoldUnderline, Brushes.Black, LMargin + mdiform.PDFValuePosition, topos)
                            ElseIf mdiform.AbnormalPrint = "boldred" Then
                                gfx.DrawString(row.Replace(vbCr, ""), fontBold, Brushes.Red, LMargin + mdiform.PDFValuePosition, topos)
                            ElseIf mdiform.AbnormalPrint = "underlinered" Then
                                gfx.DrawString(row.Replace(vbCr, ""), fontUnderline, Brushes.Red, LMargin + mdiform.PDFValuePosition, topos)
                            ElseIf mdiform.AbnormalPrint = "boldunderlinered" Then
                                gfx.DrawString(row.Replace(vbCr, ""), fontBoldUnderline, Brushes.Red, LMargin + mdiform.PDFValuePosition, topos)
                            Else
                                gfx.DrawString(row.Replace(vbCr, ""), fontBold, Brushes.Black, LMargin + mdiform.PDFValuePosition, topos)
                            End If
                            topos = topos + tGap
                        Next
                        topos = topos - tGap
                    Else
                        ' Unflagged values go through the same split and the same step-back, only
                        ' in the normal font and black.
                        Dim Ans As String = DGW1.Rows(i).Cells(2).Value.replace(",,", vbLf & vbCr)
                        Dim TestDetailsSplit() As String = Ans.Split(vbLf)
                        For Each row In TestDetailsSplit
                            gfx.DrawString(row.Replace(vbCr, ""), fontNormal, Brushes.Black, LMargin + mdiform.PDFValuePosition, topos)
                            topos = topos + tGap
                        Next
                        topos = topos - tGap
                    End If

                    ' With a unit heading present, units print in their own column at LMargin +
                    ' PDFUnitPosition. Otherwise they follow the value at its measured width plus
                    ' 5 points.
                    If Trim(mdiform.UnitHeading) <> "" Then

                        ' A unit that starts with "^" loses that first character and prints in the
                        ' smaller page font; other units use the normal font. Unit lines are
                        ' spaced 15 points down from the current topos and do not change it, so a
                        ' row's height comes from its value, range and notes.
                        If Mid(DGW1.Rows(i).Cells(4).Value, 1, 1) = "^" Then
                            Dim UnitSech As String = DGW1.Rows(i).Cells(4).Value.Replace(",,", vbLf & vbCr)
                            ' Mid from position 2 skips the caret. The length passed is the full
                            ' length, which Mid accepts and cuts at the end of the string.
                            Dim TestDetailsSplit() As String = Mid(UnitSech, 2, Len(UnitSech)).Split(vbLf)
                            Dim im As Integer = 0
                            For Each row In TestDetailsSplit
                                gfx.DrawString(row.Replace(vbCr, ""), fontNormalPage, Brushes.Black, LMargin + mdiform.PDFUnitPosition, topos + (im * 15))
                                im = im + 1
                            Next
                        Else
                            Dim UnitSech As String = DGW1.Rows(i).Cells(4).Value.Replace(",,", vbLf & vbCr)
                            Dim TestDetailsSplit() As String = UnitSech.Split(vbLf)
                            Dim im As Integer = 0
                            For Each row In TestDetailsSplit
                                gfx.DrawString(row.Replace(vbCr, ""), fontNormal, Brushes.Black, LMargin + mdiform.PDFUnitPosition, topos + (im * 15))
                                im = im + 1
                            Next
                        End If

                    Else
                        If Mid(DGW1.Rows(i).Cells(4).Value, 1, 1) = "^" Then
                            Dim UnitSech As String = DGW1.Rows(i).Cells(4).Value.Replace(",,", vbLf & vbCr)
                            Dim TestDetailsSplit() As String = Mid(UnitSech, 2, Len(UnitSech)).Split(vbLf)
                            Dim im As Integer = 0
                            For Each row In TestDetailsSplit
                                ' Trailing units start at the value's x, plus its measured width,
                                ' plus 5. With LMargin + PDFValuePosition at 300 and a 40-point
                                ' value, that is x = 345.
                                gfx.DrawString(row.Replace(vbCr, ""), fontNormalPage, Brushes.Black, LMargin + mdiform.PDFValuePosition + ValueSize.Width + 5, topos + (im * 15))
                                im = im + 1
                            Next
                        Else
                            Dim UnitSech As String = DGW1.Rows(i).Cells(4).Value.Replace(",,", vbLf & vbCr)
                            Dim TestDetailsSplit() As String = UnitSech.Split(vbLf)
                            Dim im As Integer = 0
                            For Each row In TestDetailsSplit
                                gfx.DrawString(row.Replace(vbCr, ""), fontNormal, Brushes.Black, LMargin + mdiform.PDFValuePosition + ValueSize.Width + 5, topos + (im * 15))
                                im = im + 1
                            Next
                        End If

                    End If

                    ' Range lines from cell 5 start at the baseline of the value's last line. Each
                    ' one adds tGap with no step back, so after this loop topos sits one tGap
                    ' below the last range line, which gives the normal spacing between rows. A
                    ' one-line range with tGap 15 moves topos down 15.
                    Dim RangeSech As String = DGW1.Rows(i).Cells(5).Value.replace(",,", vbLf & vbCr)
                    Dim RangeDetailsSplit() As String = RangeSech.Split(vbLf)
                    For Each row In RangeDetailsSplit
                        gfx.DrawString(row.Replace(vbCr, ""), fontNormal, Brushes.Black, LMargin + mdiform.PDFNormalPosition, topos)
                        topos = topos + tGap
                    Next

                    ' Row notes print in the small italic font at 12-point steps, after a 10-point
                    ' lead-in. topos moves past all of them, so three lines add 10 + 36 = 46
                    ' points.
                    If DGW1.Rows(i).Cells(8).Value <> "" Then
                        topos = topos + 10
                        Dim NotesSech As String = DGW1.Rows(i).Cells(8).Value.Replace(",,", vbLf & vbCr)

                        Dim NotesDetailsSplit() As String = NotesSech.Split(vbLf)
                        Dim im As Integer = 0
                        For Each row In NotesDetailsSplit
                            gfx.DrawString(row.Replace(vbCr, ""), fontNormalItalic, Brushes.Black, LMargin + mdiform.PDFTestPosition, topos + (im * 12))
                            im = im + 1
                        Next
                        topos = topos + (im * 12)

                    End If
                    ' Each value row ends with a 10-point gap.
                    topos = topos + 10
                End If
                ' This rule is drawn after every row, whichever branch ran, so in the "With Lines"
                ' styles a line also follows hidden or empty rows as long as it lies below TMargin
                ' + 82.
                If mdiform.ResultStyle = "Normal With Lines" Or mdiform.ResultStyle = "Elegant With Lines" Then
                    If topos - tGap > TMargin + 82 Then
                        gfx.DrawLine(Pens.Silver, LMargin - 10, topos - tGap, 570, topos - tGap)
                    End If
                End If
            Next

            'footer start

            'checking if total page can print.... can change totalpages to 0 if u wish to supress footer
            If PageNumber = TotalPages Then

                ' After the loop the footer depends on whether PageNumber equals TotalPages. On
                ' that final page the notes, signatures and end marker are drawn, and no page
                ' number. On any other page only the signatures and the page number are drawn.
                ' Unlike the page-break footer, the final one supports both final notes and page
                ' notes.
                Dim tPos = 440
                If mdiform.PrintTechDetails = "endofpage" Then
                    ' Both note heights start at 0, so with no notes the "endofpage" slots fall at
                    ' the same heights as on other pages.
                    Dim pnotesLinesNum As Single = 0.0
                    Dim tnotesLinesNum As Single = 0.0

                    ' Final notes sit nearest the footer. They take 10 points per CR-separated
                    ' line plus a 10-point gap, so two lines give tnotesLinesNum = 30.
                    If mdiform.FinalNotes <> "" Then
                        Dim NoteLines As String() = mdiform.FinalNotes.Split(vbCr)
                        tnotesLinesNum = 10 * NoteLines.Count + 10
                        ' Their separator is drawn only when page notes will not sit above them,
                        ' that is when PrintBothNotes is "no" or PageNotes is empty. When both
                        ' sets print, the only separator is the one above the page notes.
                        If mdiform.PrintBothNotes = "no" Or mdiform.PageNotes = "" Then
                            gfx.DrawLine(Pens.Silver, 0, 850 - (BMargin + tnotesLinesNum), 800, 850 - (BMargin + tnotesLinesNum))
                        End If

                        ' The final notes start 15 points below their separator and step down 10
                        ' points per line, at the test-column offset.
                        Dim NoteY As Integer = 865 - (BMargin + tnotesLinesNum)
                        For Each NoteLine As String In NoteLines
                            gfx.DrawString(NoteLine.Replace(vbCr, "").Replace(vbLf, ""), fontNormalPage, Brushes.Black, LMargin + mdiform.PDFTestPosition, NoteY)
                            NoteY = NoteY + 10
                        Next
                    End If

                    ' On the final page, page notes print when there are no final notes, or when
                    ' PrintBothNotes is exactly "yes".
                    If mdiform.PageNotes <> "" Then
                        Dim printpnotes As Boolean = False
                        If mdiform.FinalNotes <> "" Then
                            If mdiform.PrintBothNotes = "yes" Then
                                printpnotes = True
                            Else
                                printpnotes = False
                            End If
                        Else
                            printpnotes = True
                        End If

                        If printpnotes = True Then
                            Dim NoteLines As String() = mdiform.PageNotes.Split(vbCr)
                            ' When final notes exist they already include the 10-point gap, so the
                            ' page notes take only 10 points per line. With two final lines, three
                            ' page lines and BMargin 60, the separator is at 730, the page notes
                            ' at 745, 755 and 765, and the final notes at 775 and 785.
                            If tnotesLinesNum > 0 Then
                                pnotesLinesNum = 10 * NoteLines.Count
                            Else
                                pnotesLinesNum = 10 * NoteLines.Count + 10
                            End If

                            gfx.DrawLine(Pens.Silver, 0, 850 - (BMargin + pnotesLinesNum + tnotesLinesNum), 800, 850 - (BMargin + pnotesLinesNum + tnotesLinesNum))
                            Dim NoteY As Integer = 865 - (BMargin + pnotesLinesNum + tnotesLinesNum)
                            For Each NoteLine As String In NoteLines
                                gfx.DrawString(NoteLine.Replace(vbCr, "").Replace(vbLf, ""), fontNormalPage, Brushes.Black, LMargin + mdiform.PDFTestPosition, NoteY)
                                NoteY = NoteY + 10
                            Next
                        End If
                    End If

                    If TechDetails.Split(vbCr).Count > 1 Then
                        If gfx.MeasureString(TechDetails.Split(vbCr)(0), fontNormal).Width > gfx.MeasureString(TechDetails.Split(vbCr)(1), fontNormal).Width Then
                            tPos = LMargin + 485 - gfx.MeasureString(TechDetails.Split(vbCr)(0), fontNormal).Width
                        Else
                            tPos = LMargin + 485 - gfx.MeasureString(TechDetails.Split(vbCr)(1), fontNormal).Width
                        End If
                        If tPos > 440 Then tPos = 440
                    End If

                    ' In "endofpage" mode the signatures move up by both note heights together. In
                    ' the example above, 60 points of notes put the images at 770 - 120 = 650 and
                    ' their text at 705, 715 and 725.
                    If Not IsNothing(LeftSignature) Then
                        Using SignImage As Image = Image.FromStream(LeftSignature)
                            gfx.DrawImage(SignImage, LMargin + mdiform.PDFTestPosition, 770 - (BMargin + pnotesLinesNum + tnotesLinesNum), 100, 55)
                        End Using
                        If LeftDetails.Split(vbCr).Count > 1 Then
                            If mdiform.PrintTechBold = "yes" Then
                                gfx.DrawString(LeftDetails.Split(vbCr)(0).Replace(vbCr, "").Replace(vbLf, ""), fontBold, Brushes.Black, LMargin + mdiform.PDFTestPosition, 825 - (BMargin + pnotesLinesNum + tnotesLinesNum))
                                gfx.DrawString(LeftDetails.Split(vbCr)(1).Replace(vbCr, "").Replace(vbLf, ""), fontBold, Brushes.Black, LMargin + mdiform.PDFTestPosition, 835 - (BMargin + pnotesLinesNum + tnotesLinesNum))
                                gfx.DrawString(LeftDetails.Split(vbCr)(2).Replace(vbCr, "").Replace(vbLf, ""), fontBold, Brushes.Black, LMargin + mdiform.PDFTestPosition, 845 - (BMargin + pnotesLinesNum + tnotesLinesNum))
                            Else
                                gfx.DrawString(LeftDetails.Split(vbCr)(0).Replace(vbCr, "").Replace(vbLf, ""), fontNormal, Brushes.Black, LMargin + mdiform.PDFTestPosition, 825 - (BMargin + pnotesLinesNum + tnotesLinesNum))
                                gfx.DrawString(LeftDetails.Split(vbCr)(1).Replace(vbCr, "").Replace(vbLf, ""), fontNormal, Brushes.Black, LMargin + mdiform.PDFTestPosition, 835 - (BMargin + pnotesLinesNum + tnotesLinesNum))
                                gfx.DrawString(LeftDetails.Split(vbCr)(2).Replace(vbCr, "").Replace(vbLf, ""), fontNormal, Brushes.Black, LMargin + mdiform.PDFTestPosition, 845 - (BMargin + pnotesLinesNum + tnotesLinesNum))
                            End If

                        End If
                    End If
                    If Not IsNothing(MidSignature) Then
                        Using SignImage As Image = Image.FromStream(MidSignature)
                            gfx.DrawImage(SignImage, LMargin + 205, 770 - (BMargin + pnotesLinesNum + tnotesLinesNum), 100, 55)
                        End Using
                        If MidDetails.Split(vbCr).Count > 1 Then
                            If mdiform.PrintTechBold = "yes" Then
                                gfx.DrawString(MidDetails.Split(vbCr)(0).Replace(vbCr, "").Replace(vbLf, ""), fontBold, Brushes.Black, LMargin + 205, 825 - (BMargin + pnotesLinesNum + tnotesLinesNum))
                                gfx.DrawString(MidDetails.Split(vbCr)(1).Replace(vbCr, "").Replace(vbLf, ""), fontBold, Brushes.Black, LMargin + 205, 835 - (BMargin + pnotesLinesNum + tnotesLinesNum))
                                gfx.DrawString(MidDetails.Split(vbCr)(2).Replace(vbCr, "").Replace(vbLf, ""), fontBold, Brushes.Black, LMargin + 205, 845 - (BMargin + pnotesLinesNum + tnotesLinesNum))
                            Else
                                gfx.DrawString(MidDetails.Split(vbCr)(0).Replace(vbCr, "").Replace(vbLf, ""), fontNormal, Brushes.Black, LMargin + 205, 825 - (BMargin + pnotesLinesNum + tnotesLinesNum))
                                gfx.DrawString(MidDetails.Split(vbCr)(1).Replace(vbCr, "").Replace(vbLf, ""), fontNormal, Brushes.Black, LMargin + 205, 835 - (BMargin + pnotesLinesNum + tnotesLinesNum))
                                gfx.DrawString(MidDetails.Split(vbCr)(2).Replace(vbCr, "").Replace(vbLf, ""), fontNormal, Brushes.Black, LMargin + 205, 845 - (BMargin + pnotesLinesNum + tnotesLinesNum))
                            End If
                        End If
                    End If
                    If Not IsNothing(TechSign) Then
                        Using SignImage As Image = Image.FromStream(TechSign)
                            gfx.DrawImage(SignImage, tPos, 770 - (BMargin + pnotesLinesNum + tnotesLinesNum), 100, 55)
                        End Using
                        If TechDetails.Split(vbCr).Count > 1 Then
                            If mdiform.PrintTechBold = "yes" Then
                                gfx.DrawString(TechDetails.Split(vbCr)(0).Replace(vbCr, "").Replace(vbLf, ""), fontBold, Brushes.Black, tPos, 825 - (BMargin + pnotesLinesNum + tnotesLinesNum))
                                gfx.DrawString(TechDetails.Split(vbCr)(1).Replace(vbCr, "").Replace(vbLf, ""), fontBold, Brushes.Black, tPos, 835 - (BMargin + pnotesLinesNum + tnotesLinesNum))
                                gfx.DrawString(TechDetails.Split(vbCr)(2).Replace(vbCr, "").Replace(vbLf, ""), fontBold, Brushes.Black, tPos, 845 - (BMargin + pnotesLinesNum + tnotesLinesNum))
                            Else
                                gfx.DrawString(TechDetails.Split(vbCr)(0).Replace(vbCr, "").Replace(vbLf, ""), fontNormal, Brushes.Black, tPos, 825 - (BMargin + pnotesLinesNum + tnotesLinesNum))
                                gfx.DrawString(TechDetails.Split(vbCr)(1).Replace(vbCr, "").Replace(vbLf, ""), fontNormal, Brushes.Black, tPos, 835 - (BMargin + pnotesLinesNum + tnotesLinesNum))
                                gfx.DrawString(TechDetails.Split(vbCr)(2).Replace(vbCr, "").Replace(vbLf, ""), fontNormal, Brushes.Black, tPos, 845 - (BMargin + pnotesLinesNum + tnotesLinesNum))
                            End If
                        End If
                    End If
                ElseIf mdiform.PrintTechDetails = "aftertests" Then
                    ' In "aftertests" mode the notes are drawn at the bottom in the same way, but
                    ' the signatures still follow topos and are not moved by the note heights.
                    Dim pnotesLinesNum As Single = 0.0
                    Dim tnotesLinesNum As Single = 0.0

                    If mdiform.FinalNotes <> "" Then
                        Dim NoteLines As String() = mdiform.FinalNotes.Split(vbCr)
                        tnotesLinesNum = 10 * NoteLines.Count + 10
                        If mdiform.PrintBothNotes = "no" Or mdiform.PageNotes = "" Then
                            gfx.DrawLine(Pens.Silver, 0, 850 - (BMargin + tnotesLinesNum), 800, 850 - (BMargin + tnotesLinesNum))
                        End If

                        Dim NoteY As Integer = 865 - (BMargin + tnotesLinesNum)
                        For Each NoteLine As String In NoteLines
                            gfx.DrawString(NoteLine.Replace(vbCr, "").Replace(vbLf, ""), fontNormalPage, Brushes.Black, LMargin + mdiform.PDFTestPosition, NoteY)
                            NoteY = NoteY + 10
                        Next
                    End If

                    If mdiform.PageNotes <> "" Then
                        Dim printpnotes As Boolean = False
                        If mdiform.FinalNotes <> "" Then
                            If mdiform.PrintBothNotes = "yes" Then
                                printpnotes = True
                            Else
                                printpnotes = False
                            End If
                        Else
                            printpnotes = True
                        End If

                        If printpnotes = True Then
                            Dim NoteLines As String() = mdiform.PageNotes.Split(vbCr)
                            If tnotesLinesNum > 0 Then
                                pnotesLinesNum = 10 * NoteLines.Count
                            Else
                                pnotesLinesNum = 10 * NoteLines.Count + 10
                            End If

                            gfx.DrawLine(Pens.Silver, 0, 850 - (BMargin + pnotesLinesNum + tnotesLinesNum), 800, 850 - (BMargin + pnotesLinesNum + tnotesLinesNum))
                            Dim NoteY As Integer = 865 - (BMargin + pnotesLinesNum + tnotesLinesNum)
                            For Each NoteLine As String In NoteLines
                                gfx.DrawString(NoteLine.Replace(vbCr, "").Replace(vbLf, ""), fontNormalPage, Brushes.Black, LMargin + mdiform.PDFTestPosition, NoteY)
                                NoteY = NoteY + 10
                            Next
                        End If
                    End If

                    If TechDetails.Split(vbCr).Count > 1 Then
                        If gfx.MeasureString(TechDetails.Split(vbCr)(0), fontNormal).Width > gfx.MeasureString(TechDetails.Split(vbCr)(1), fontNormal).Width Then
                            tPos = LMargin + 485 - gfx.MeasureString(TechDetails.Split(vbCr)(0), fontNormal).Width
                        Else
                            tPos = LMargin + 485 - gfx.MeasureString(TechDetails.Split(vbCr)(1), fontNormal).Width
                        End If
                        If tPos > 440 Then tPos = 440
                    End If

                    ' Here the images start 30 points under the last row, the same y as the end
                    ' marker drawn below.
                    If Not IsNothing(LeftSignature) Then
                        Using SignImage As Image = Image.FromStream(LeftSignature)
                            gfx.DrawImage(SignImage, LMargin + mdiform.PDFTestPosition, topos + 30, 100, 55)
                        End Using
                        If LeftDetails.Split(vbCr).Count > 1 Then
                            If mdiform.PrintTechBold = "yes" Then
                                gfx.DrawString(LeftDetails.Split(vbCr)(0).Replace(vbCr, "").Replace(vbLf, ""), fontBold, Brushes.Black, LMargin + mdiform.PDFTestPosition, topos + 85)
                                gfx.DrawString(LeftDetails.Split(vbCr)(1).Replace(vbCr, "").Replace(vbLf, ""), fontBold, Brushes.Black, LMargin + mdiform.PDFTestPosition, topos + 95)
                                gfx.DrawString(LeftDetails.Split(vbCr)(2).Replace(vbCr, "").Replace(vbLf, ""), fontBold, Brushes.Black, LMargin + mdiform.PDFTestPosition, topos + 105)
                            Else
                                gfx.DrawString(LeftDetails.Split(vbCr)(0).Replace(vbCr, "").Replace(vbLf, ""), fontNormal, Brushes.Black, LMargin + mdiform.PDFTestPosition, topos + 85)
                                gfx.DrawString(LeftDetails.Split(vbCr)(1).Replace(vbCr, "").Replace(vbLf, ""), fontNormal, Brushes.Black, LMargin + mdiform.PDFTestPosition, topos + 95)
                                gfx.DrawString(LeftDetails.Split(vbCr)(2).Replace(vbCr, "").Replace(vbLf, ""), fontNormal, Brushes.Black, LMargin + mdiform.PDFTestPosition, topos + 105)
                            End If

                        End If
                    End If
                    If Not IsNothing(MidSignature) Then
                        Using SignImage As Image = Image.FromStream(MidSignature)
                            gfx.DrawImage(SignImage, LMargin + 205, topos + 30, 100, 55)
                        End Using
                        If MidDetails.Split(vbCr).Count > 1 Then
                            If mdiform.PrintTechBold = "yes" Then
                                gfx.DrawString(MidDetails.Split(vbCr)(0).Replace(vbCr, "").Replace(vbLf, ""), fontBold, Brushes.Black, LMargin + 205, topos + 85)
                                gfx.DrawString(MidDetails.Split(vbCr)(1).Replace(vbCr, "").Replace(vbLf, ""), fontBold, Brushes.Black, LMargin + 205, topos + 95)
                                gfx.DrawString(MidDetails.Split(vbCr)(2).Replace(vbCr, "").Replace(vbLf, ""), fontBold, Brushes.Black, LMargin + 205, topos + 105)
                            Else
                                gfx.DrawString(MidDetails.Split(vbCr)(0).Replace(vbCr, "").Replace(vbLf, ""), fontNormal, Brushes.Black, LMargin + 205, topos + 85)
                                gfx.DrawString(MidDetails.Split(vbCr)(1).Replace(vbCr, "").Replace(vbLf, ""), fontNormal, Brushes.Black, LMargin + 205, topos + 95)
                                gfx.DrawString(MidDetails.Split(vbCr)(2).Replace(vbCr, "").Replace(vbLf, ""), fontNormal, Brushes.Black, LMargin + 205, topos + 105)
                            End If
                        End If
                    End If
                    If Not IsNothing(TechSign) Then
                        Using SignImage As Image = Image.FromStream(TechSign)
                            gfx.DrawImage(SignImage, tPos, topos + 30, 100, 55)
                        End Using
                        If TechDetails.Split(vbCr).Count > 1 Then
                            If mdiform.PrintTechBold = "yes" Then
                                gfx.DrawString(TechDetails.Split(vbCr)(0).Replace(vbCr, "").Replace(vbLf, ""), fontBold, Brushes.Black, tPos, topos + 85)
                                gfx.DrawString(TechDetails.Split(vbCr)(1).Replace(vbCr, "").Replace(vbLf, ""), fontBold, Brushes.Black, tPos, topos + 95)
                                gfx.DrawString(TechDetails.Split(vbCr)(2).Replace(vbCr, "").Replace(vbLf, ""), fontBold, Brushes.Black, tPos, topos + 105)
                            Else
                                gfx.DrawString(TechDetails.Split(vbCr)(0).Replace(vbCr, "").Replace(vbLf, ""), fontNormal, Brushes.Black, tPos, topos + 85)
                                gfx.DrawString(TechDetails.Split(vbCr)(1).Replace(vbCr, "").Replace(vbLf, ""), fontNormal, Brushes.Black, tPos, topos + 95)
                                gfx.DrawString(TechDetails.Split(vbCr)(2).Replace(vbCr, "").Replace(vbLf, ""), fontNormal, Brushes.Black, tPos, topos + 105)
                            End If
                        End If
                    End If
                End If
                ' The end marker is drawn on the final page whatever PrintTechDetails holds, 30
                ' points below the last row.
                If mdiform.EndOfReport = "bold" Then
                    gfx.DrawString("***End of Report***", fontBold, Brushes.Black, Convert.ToSingle((gfx.PageSize.Width / 2) - (gfx.MeasureString("***End of Report***", fontBold).Width / 2)), topos + 30)
                ElseIf mdiform.EndOfReport = "normal" Then
                    gfx.DrawString("***End of Report***", fontNormal, Brushes.Black, Convert.ToSingle((gfx.PageSize.Width / 2) - (gfx.MeasureString("***End of Report***", fontNormal).Width / 2)), topos + 30)
                End If
            Else
                ' Non-final pages that reach the end of the grid get signatures and the page
                ' number, but no notes and no end marker.
                Dim tPos = 440
                If TechDetails.Split(vbCr).Count > 1 Then
                    If gfx.MeasureString(TechDetails.Split(vbCr)(0), fontNormal).Width > gfx.MeasureString(TechDetails.Split(vbCr)(1), fontNormal).Width Then
                        tPos = LMargin + 485 - gfx.MeasureString(TechDetails.Split(vbCr)(0), fontNormal).Width
                    Else
                        tPos = LMargin + 485 - gfx.MeasureString(TechDetails.Split(vbCr)(1), fontNormal).Width
                    End If
                    If tPos > 440 Then tPos = 440
                End If

                ' These slots use the unshifted footer heights, 770 and 825 to 845 minus BMargin,
                ' because this footer draws no notes.
                If mdiform.PrintTechDetails = "endofpage" Then
                    If Not IsNothing(LeftSignature) Then
                        Using SignImage As Image = Image.FromStream(LeftSignature)
                            gfx.DrawImage(SignImage, LMargin + mdiform.PDFTestPosition, 770 - BMargin, 100, 55)
                        End Using
                        If LeftDetails.Split(vbCr).Count > 1 Then
                            If mdiform.PrintTechBold = "yes" Then
                                gfx.DrawString(LeftDetails.Split(vbCr)(0).Replace(vbCr, "").Replace(vbLf, ""), fontBold, Brushes.Black, LMargin + mdiform.PDFTestPosition, 825 - BMargin)
                                gfx.DrawString(LeftDetails.Split(vbCr)(1).Replace(vbCr, "").Replace(vbLf, ""), fontBold, Brushes.Black, LMargin + mdiform.PDFTestPosition, 835 - BMargin)
                                gfx.DrawString(LeftDetails.Split(vbCr)(2).Replace(vbCr, "").Replace(vbLf, ""), fontBold, Brushes.Black, LMargin + mdiform.PDFTestPosition, 845 - BMargin)
                            Else
                                gfx.DrawString(LeftDetails.Split(vbCr)(0).Replace(vbCr, "").Replace(vbLf, ""), fontNormal, Brushes.Black, LMargin + mdiform.PDFTestPosition, 825 - BMargin)
                                gfx.DrawString(LeftDetails.Split(vbCr)(1).Replace(vbCr, "").Replace(vbLf, ""), fontNormal, Brushes.Black, LMargin + mdiform.PDFTestPosition, 835 - BMargin)
                                gfx.DrawString(LeftDetails.Split(vbCr)(2).Replace(vbCr, "").Replace(vbLf, ""), fontNormal, Brushes.Black, LMargin + mdiform.PDFTestPosition, 845 - BMargin)
                            End If

                        End If
                    End If
                    If Not IsNothing(MidSignature) Then
                        Using SignImage As Image = Image.FromStream(MidSignature)
                            gfx.DrawImage(SignImage, LMargin + 205, 770 - BMargin, 100, 55)
                        End Using
                        If MidDetails.Split(vbCr).Count > 1 Then
                            If mdiform.PrintTechBold = "yes" Then
                                gfx.DrawString(MidDetails.Split(vbCr)(0).Replace(vbCr, "").Replace(vbLf, ""), fontBold, Brushes.Black, LMargin + 205, 825 - BMargin)
                                gfx.DrawString(MidDetails.Split(vbCr)(1).Replace(vbCr, "").Replace(vbLf, ""), fontBold, Brushes.Black, LMargin + 205, 835 - BMargin)
                                gfx.DrawString(MidDetails.Split(vbCr)(2).Replace(vbCr, "").Replace(vbLf, ""), fontBold, Brushes.Black, LMargin + 205, 845 - BMargin)
                            Else
                                gfx.DrawString(MidDetails.Split(vbCr)(0).Replace(vbCr, "").Replace(vbLf, ""), fontNormal, Brushes.Black, LMargin + 205, 825 - BMargin)
                                gfx.DrawString(MidDetails.Split(vbCr)(1).Replace(vbCr, "").Replace(vbLf, ""), fontNormal, Brushes.Black, LMargin + 205, 835 - BMargin)
                                gfx.DrawString(MidDetails.Split(vbCr)(2).Replace(vbCr, "").Replace(vbLf, ""), fontNormal, Brushes.Black, LMargin + 205, 845 - BMargin)
                            End If
                        End If
                    End If
                    If Not IsNothing(TechSign) Then
                        Using SignImage As Image = Image.FromStream(TechSign)
                            gfx.DrawImage(SignImage, tPos, 770 - BMargin, 100, 55)
                        End Using
                        If TechDetails.Split(vbCr).Count > 1 Then
                            If mdiform.PrintTechBold = "yes" Then
                                gfx.DrawString(TechDetails.Split(vbCr)(0).Replace(vbCr, "").Replace(vbLf, ""), fontBold, Brushes.Black, tPos, 825 - BMargin)
                                gfx.DrawString(TechDetails.Split(vbCr)(1).Replace(vbCr, "").Replace(vbLf, ""), fontBold, Brushes.Black, tPos, 835 - BMargin)
                                gfx.DrawString(TechDetails.Split(vbCr)(2).Replace(vbCr, "").Replace(vbLf, ""), fontBold, Brushes.Black, tPos, 845 - BMargin)
                            Else
                                gfx.DrawString(TechDetails.Split(vbCr)(0).Replace(vbCr, "").Replace(vbLf, ""), fontNormal, Brushes.Black, tPos, 825 - BMargin)
                                gfx.DrawString(TechDetails.Split(vbCr)(1).Replace(vbCr, "").Replace(vbLf, ""), fontNormal, Brushes.Black, tPos, 835 - BMargin)
                                gfx.DrawString(TechDetails.Split(vbCr)(2).Replace(vbCr, "").Replace(vbLf, ""), fontNormal, Brushes.Black, tPos, 845 - BMargin)
                            End If
                        End If
                    End If
                ElseIf mdiform.PrintTechDetails = "aftertests" Then
                    If Not IsNothing(LeftSignature) Then
                        Using SignImage As Image = Image.FromStream(LeftSignature)
                            gfx.DrawImage(SignImage, LMargin + mdiform.PDFTestPosition, topos + 30, 100, 55)
                        End Using
                        If LeftDetails.Split(vbCr).Count > 1 Then
                            If mdiform.PrintTechBold = "yes" Then
                                gfx.DrawString(LeftDetails.Split(vbCr)(0).Replace(vbCr, "").Replace(vbLf, ""), fontBold, Brushes.Black, LMargin + mdiform.PDFTestPosition, topos + 85)
                                gfx.DrawString(LeftDetails.Split(vbCr)(1).Replace(vbCr, "").Replace(vbLf, ""), fontBold, Brushes.Black, LMargin + mdiform.PDFTestPosition, topos + 95)
                                gfx.DrawString(LeftDetails.Split(vbCr)(2).Replace(vbCr, "").Replace(vbLf, ""), fontBold, Brushes.Black, LMargin + mdiform.PDFTestPosition, topos + 105)
                            Else
                                gfx.DrawString(LeftDetails.Split(vbCr)(0).Replace(vbCr, "").Replace(vbLf, ""), fontNormal, Brushes.Black, LMargin + mdiform.PDFTestPosition, topos + 85)
                                gfx.DrawString(LeftDetails.Split(vbCr)(1).Replace(vbCr, "").Replace(vbLf, ""), fontNormal, Brushes.Black, LMargin + mdiform.PDFTestPosition, topos + 95)
                                gfx.DrawString(LeftDetails.Split(vbCr)(2).Replace(vbCr, "").Replace(vbLf, ""), fontNormal, Brushes.Black, LMargin + mdiform.PDFTestPosition, topos + 105)
                            End If

                        End If
                    End If
                    If Not IsNothing(MidSignature) Then
                        Using SignImage As Image = Image.FromStream(MidSignature)
                            gfx.DrawImage(SignImage, LMargin + 205, topos + 30, 100, 55)
                        End Using
                        If MidDetails.Split(vbCr).Count > 1 Then
                            If mdiform.PrintTechBold = "yes" Then
                                gfx.DrawString(MidDetails.Split(vbCr)(0).Replace(vbCr, "").Replace(vbLf, ""), fontBold, Brushes.Black, LMargin + 205, topos + 85)
                                gfx.DrawString(MidDetails.Split(vbCr)(1).Replace(vbCr, "").Replace(vbLf, ""), fontBold, Brushes.Black, LMargin + 205, topos + 95)
                                gfx.DrawString(MidDetails.Split(vbCr)(2).Replace(vbCr, "").Replace(vbLf, ""), fontBold, Brushes.Black, LMargin + 205, topos + 105)
                            Else
                                gfx.DrawString(MidDetails.Split(vbCr)(0).Replace(vbCr, "").Replace(vbLf, ""), fontNormal, Brushes.Black, LMargin + 205, topos + 85)
                                gfx.DrawString(MidDetails.Split(vbCr)(1).Replace(vbCr, "").Replace(vbLf, ""), fontNormal, Brushes.Black, LMargin + 205, topos + 95)
                                gfx.DrawString(MidDetails.Split(vbCr)(2).Replace(vbCr, "").Replace(vbLf, ""), fontNormal, Brushes.Black, LMargin + 205, topos + 105)
                            End If
                        End If
                    End If
                    If Not IsNothing(TechSign) Then
                        Using SignImage As Image = Image.FromStream(TechSign)
                            gfx.DrawImage(SignImage, tPos, topos + 30, 100, 55)
                        End Using
                        If TechDetails.Split(vbCr).Count > 1 Then
                            If mdiform.PrintTechBold = "yes" Then
                                gfx.DrawString(TechDetails.Split(vbCr)(0).Replace(vbCr, "").Replace(vbLf, ""), fontBold, Brushes.Black, tPos, topos + 85)
                                gfx.DrawString(TechDetails.Split(vbCr)(1).Replace(vbCr, "").Replace(vbLf, ""), fontBold, Brushes.Black, tPos, topos + 95)
                                gfx.DrawString(TechDetails.Split(vbCr)(2).Replace(vbCr, "").Replace(vbLf, ""), fontBold, Brushes.Black, tPos, topos + 105)
                            Else
                                gfx.DrawString(TechDetails.Split(vbCr)(0).Replace(vbCr, "").Replace(vbLf, ""), fontNormal, Brushes.Black, tPos, topos + 85)
                                gfx.DrawString(TechDetails.Split(vbCr)(1).Replace(vbCr, "").Replace(vbLf, ""), fontNormal, Brushes.Black, tPos, topos + 95)
                                gfx.DrawString(TechDetails.Split(vbCr)(2).Replace(vbCr, "").Replace(vbLf, ""), fontNormal, Brushes.Black, tPos, topos + 105)
                            End If
                        End If
                    End If
                End If
                'printing page number
                If TotalPages <> 0 Then
                    ' The page number prints only when TotalPages is not zero and PageNumPrint is
                    ' "yes", with the same 855 or 845 - BMargin placement as the other footers.
                    If mdiform.PageNumPrint = "yes" Then
                        If Not IsNothing(MidSignature) Then
                            gfx.DrawString("Page " & PageNo & " of " & TotalPages, fontNormalSmall, Brushes.Black, LMargin + 250, 855 - BMargin)
                        Else
                            gfx.DrawString("Page " & PageNo & " of " & TotalPages, fontNormalSmall, Brushes.Black, LMargin + 250, 845 - BMargin)
                        End If
                    End If
                End If
            End If

            'footer end
        End If

' Every path ends here: normal completion, the jump out of a culture block, and an empty TxtSid
' that skips all drawing.
SavePdf:
        ' With SaveOnly False the file goes to My Documents with no message. The file name is the
        ' customer name with forward and back slashes removed, an underscore, the SID text and
        ' ".pdf".
        If SaveOnly = False Then
            Dim PdfFile = My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\" & CustomerName.Replace("/", "").Replace("\", "") & "_" & TxtSid.Text & ".pdf"       'setting pdf file
            pdf.Save(PdfFile)
        Else
            ' With BackupPDF set, files go into a subfolder of PDFFolder named after the first 11
            ' characters of RegDate. The folder is created when it does not exist, and no message
            ' is shown.
            If BackupPDF = True Then
                ' CreateDirectory also builds any missing parent folders, so PDFFolder itself does
                ' not need to exist beforehand.
                If System.IO.Directory.Exists(mdiform.PDFFolder & "\" & Mid(RegDate, 1, 11)) = False Then
                    System.IO.Directory.CreateDirectory(mdiform.PDFFolder & "\" & Mid(RegDate, 1, 11))
                End If
                Dim PdfFile = mdiform.PDFFolder & "\" & Mid(RegDate, 1, 11) & "\" & CustomerName.Replace("/", "").Replace("\", "") & "_" & TxtSid.Text & ".pdf"
                pdf.Save(PdfFile)
            Else
                ' Otherwise a PDFFolder of "desktop", in any letter case, means the user's
                ' Desktop. The message then repeats the setting text and not the real path.
                If mdiform.PDFFolder.ToLower = "desktop" Then
                    Dim DesktopPdfFile = My.Computer.FileSystem.SpecialDirectories.Desktop + "\" + CustomerName.Replace("/", "").Replace("\", "") + "_" + TxtSid.Text + ".pdf"       'setting pdf file
                    pdf.Save(DesktopPdfFile)
                    MsgBox("PDF File Saved to " & mdiform.PDFFolder & " !!!", vbInformation)
                Else
                    ' An existing folder is used as given. A missing one falls back to the
                    ' Desktop, with a message that names the Desktop.
                    If System.IO.Directory.Exists(mdiform.PDFFolder) Then
                        Dim PdfFile = mdiform.PDFFolder & "\" & CustomerName.Replace("/", "").Replace("\", "") & "_" & TxtSid.Text & ".pdf"
                        pdf.Save(PdfFile)
                        MsgBox("PDF File Saved to " & mdiform.PDFFolder & " !!!", vbInformation)
                    Else
                        Dim PdfFile = My.Computer.FileSystem.SpecialDirectories.Desktop + "\" + CustomerName.Replace("/", "").Replace("\", "") + "_" + TxtSid.Text + ".pdf"       'setting pdf file
                        pdf.Save(PdfFile)
                        MsgBox("PDF File Saved to the Desktop !!!", vbInformation)

                    End If
                End If

            End If

        End If
    End Sub

End Class
