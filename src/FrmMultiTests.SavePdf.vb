' Builds one PDF lab report covering every bill checked in lstBills, then saves it under a name
' made from the selected lab and the bill or the time. For each bill it opens its own MySQL
' connection, reads the bill's test rows in order, and draws them on A4 pages with PdfSharp. Each
' page gets an optional header and footer image, the patient block, an image from Bcc1 and a
' column header. Rows are laid out downward from a running Y position, and a new page starts when
' a row asks for one or the position passes the bottom limit. The shared form fields for the
' customer, signature, header and footer are refilled by the Set... calls for each bill, so they
' must run before anything for that bill is drawn.
Imports MySql.Data.MySqlClient
Imports Spire.Barcode
Imports PdfSharp
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf


Partial Public Class FrmMultiTests
    Inherits System.Windows.Forms.Form

    Private Sub btnSavePDF_Click(sender As System.Object, e As System.EventArgs) Handles btnSavePDF.Click
        ' An empty lab name stops the whole export, because the lab name is the first part of
        ' every file name built below.
        If cboLoc.Text <> "" Then
            ' Answering No to "save without header" means the header and footer images are drawn;
            ' Yes leaves that space blank but keeps the same margins.
            If MsgBox("Do You Want to Save Without Header ? ", MsgBoxStyle.Critical + MsgBoxStyle.YesNo, "Save Without Header") = MsgBoxResult.No Then
                ShowHead = True
            Else
                ShowHead = False
            End If
            Dim vRes As String = ""
            Dim vz As String = ""
            Dim obsValues As String = ""
            Dim myValue As String = ""
            Dim vUnit As String = ""
            Dim unitw As Integer
            ' Only rotation is reset here; Bcc1.Data is set again for every page drawn below.
            Bcc1.Rotate = 0.0F
            Dim FontName As String = easyLAB1.mdiform.rptFontname
            Dim FontSize As Integer = easyLAB1.mdiform.rptFontsize
            Dim PageNo As Integer = 0

            ' Sizes are relative to the configured size. With FontSize = 10, f7, f7b, f8 and f8i
            ' are 8, and the 9-named fonts are 10.
            Dim fNormal As XFont = New XFont(FontName, FontSize)
            Dim f7 As XFont = New XFont(FontName, FontSize - 2)
            Dim f7b As XFont = New XFont(FontName, FontSize - 2, FontStyle.Bold)

            Dim f8 As XFont = New XFont(FontName, FontSize - 2)
            Dim f8i As XFont = New XFont(FontName, FontSize - 2, FontStyle.Italic)

            Dim f9b As XFont = New XFont(FontName, FontSize, FontStyle.Bold)
            Dim f9u As XFont = New XFont(FontName, FontSize, FontStyle.Underline)
            Dim fs As XFont = New XFont(FontName, FontSize, FontStyle.Bold Or FontStyle.Underline)
            Dim f9i As XFont = New XFont(FontName, FontSize, FontStyle.Italic)


            Dim PreHeight As Integer

            Dim AllHei As Integer
            Dim ALMaxH As Integer
            Dim strsize1 As XSize = New XSize()
            Dim strsize2 As XSize = New XSize()
            Dim strsize3 As XSize = New XSize()
            ' Create a new PDF document
            Dim document As PdfDocument = New PdfDocument
            document.Info.Title = "Created with EasyLab"
            Try
                ' Each checked bill adds its pages to the same document, so several bills end up
                ' in one file, each starting on a fresh page.
                For Each itemChecked In lstBills.CheckedItems
                    ' The bill number is the item text up to its first space, e.g. "1234 | Smith"
                    ' gives "1234".
                    ThisBillNo = itemChecked.ToString.Split(" ")(0)
                    PageNo = 0
                    ' A fresh connection is made per bill and disposed in the Finally below, so a
                    ' failure on one bill is reported and the loop carries on with the next.
                    Dim sqlConn As MySqlConnection = New MySqlConnection("server=" & mdiform.IPAddress & ";Port=" & mdiform.MySQLPort & ";user id=laboratory;password=YOUR_DB_PASSWORD;database=labsoft_out")
                    Try
                        sqlConn.Open()
                        ' Rows with an empty Value are left out by the query, and `Order` fixes
                        ' the drawing sequence, including where "NewPage" breaks fall.
                        Dim Sql As String = "SELECT `Value`,`Unit`,`Range` ,`Next`,`TestId`,`TestName` ,`Comments`,`Methord`,`Tech`  FROM labsoft_out.tests where BillNo=@BillNo and `Value` <>''  Order by `Order` Asc;"
                        Dim sqlC As New MySqlCommand(Sql, sqlConn)
                        sqlC.Parameters.AddWithValue("@BillNo", ThisBillNo)
                        Dim rr As MySqlDataReader = sqlC.ExecuteReader
                        ' A bill with no qualifying rows adds no page, which is what lets the
                        ' PageCount check after the loop detect an empty export.
                        If rr.HasRows Then
                            Dim page As PdfPage = document.AddPage
                            page.Size = PageSize.A4
                            Dim gfx As XGraphics = XGraphics.FromPdfPage(page)

                            ' Margins are read again for each bill, and every vertical position
                            ' below is an offset from TMargin or BMargin.
                            TMargin = mdiform.PDFTopMargin
                            BMargin = mdiform.PDFBottomMargin
                            ' These calls fill RefNum, CustomerName, LabName, the dates and
                            ' TechSign, which are drawn just below, so they must come before any
                            ' drawing.
                            SetCustomerDetails(ThisBillNo)
                            SetSignDetails()
                            If ShowHead = True Then
                                SetHeaderNFooter()

                                If Not IsNothing(Header) Then
                                    Using hImg As Image = Image.FromStream(Header)
                                        ' The header is stretched to 600 wide and stops 15 points
                                        ' above TMargin, leaving a gap before the patient name
                                        ' line.
                                        gfx.DrawImage(hImg, 0, 0, 600, TMargin - 15)
                                    End Using

                                End If
                                If Not IsNothing(Footer) Then
                                    Using fImg As Image = Image.FromStream(Footer)
                                        ' The footer fills the band from 850 - BMargin down to
                                        ' 850.
                                        gfx.DrawImage(fImg, 0, 850 - BMargin, 600, BMargin)
                                    End Using
                                End If
                            End If

                            ' The patient block uses four rows at TMargin, +18, +36 and +54, with
                            ' labels at x 35 and values at x 115; the right-hand labels at x 360
                            ' reuse the +36 and +54 rows.
                            gfx.DrawString("Ref. Number", fNormal, XBrushes.Black, 35, +TMargin + 54)
                            gfx.DrawString("Patient Name    ", fNormal, XBrushes.Black, 35, +TMargin)
                            gfx.DrawString("Collected at", fNormal, XBrushes.Black, 35, TMargin + 36)
                            gfx.DrawString("Referred By", fNormal, XBrushes.Black, 35, TMargin + 18)

                            gfx.DrawString(":  " & RefNum, f9b, XBrushes.Black, 115, TMargin + 54)
                            gfx.DrawString(":  " & CustomerName & " (" & cAge & " / " & cSex & ")", f9b, XBrushes.Black, 115, TMargin)
                            gfx.DrawString(":  " & LabName, fNormal, XBrushes.Black, 115, TMargin + 36)
                            gfx.DrawString(":  " & DoctorName, fNormal, XBrushes.Black, 115, TMargin + 18)

                            gfx.DrawString("Sample ID : " & ThisBillNo, f7b, XBrushes.Black, 450, TMargin - 3)

                            gfx.DrawString("Received On", fNormal, XBrushes.Black, 360, TMargin + 36)
                            gfx.DrawString("Approved On", fNormal, XBrushes.Black, 360, TMargin + 54)
                            gfx.DrawString(":  " & RegDate, fNormal, XBrushes.Black, 440, TMargin + 36)
                            gfx.DrawString(":  " & ReportDate, fNormal, XBrushes.Black, 440, TMargin + 54)

                            ' Bcc1 is fed five zeros followed by the bill number, e.g.
                            ' "000001234", and its image sits at the right edge of the first
                            ' patient row.
                            Bcc1.Data = "00000" & ThisBillNo
                            Dim img As Image = Bcc1.GenerateImage
                            gfx.DrawImage(img, 430, TMargin, 143, 25)
                            img.Dispose()

                            ' Rows start 25 points below the second rule line (TMargin + 90), so a
                            ' TMargin of 150 puts the first row at 265.
                            Dim YPos As Integer = 115 + TMargin

                            ' The two rules at TMargin + 70 and + 90 frame the column titles,
                            ' whose x positions (40, 250, 380) roughly match the row columns (40,
                            ' 270, 380).
                            gfx.DrawLine(Pens.Black, 25, TMargin + 70, 570, TMargin + 70)
                            gfx.DrawLine(Pens.Black, 25, TMargin + 90, 570, TMargin + 90)
                            gfx.DrawString("Test Name", f9b, XBrushes.Black, 40, TMargin + 85)
                            gfx.DrawString("Observed Values", f9b, XBrushes.Black, 250, TMargin + 85)
                            gfx.DrawString("Normal Value ", f9b, XBrushes.Black, 380, TMargin + 85)
                            Dim testllLines As String()
                            Dim valueLines As String()
                            While rr.Read
                                ' The break is checked before the current row is drawn, so that
                                ' row goes at the top of the new page. With BMargin 100, any row
                                ' reached at YPos above 640 breaks. VB's Or evaluates both sides.
                                If rr("Next") = "NewPage" Or YPos > 740 - BMargin Then
                                    ' Signatures are drawn at fixed positions, not relative to
                                    ' BMargin, on every page a break closes.
                                    gfx.DrawImage(My.Resources.a_velnozo_sign, 450, 720, 120, 40)
                                    If Not IsNothing(TechSign) Then
                                        Using sImg As Image = Image.FromStream(TechSign)
                                            gfx.DrawImage(sImg, 25, 700, 100, 55)
                                        End Using

                                    End If

                                    ' Because + binds tighter than & in VB, this prints "Page " &
                                    ' (PageNo + 1). Numbers are drawn only when a break closes a
                                    ' page, and PageNo is reset for each bill, so each bill's
                                    ' report numbers its pages from 1.
                                    gfx.DrawString("Page " & PageNo + 1, f8, XBrushes.Black, Convert.ToSingle(gfx.PageSize.Width / 2 - gfx.MeasureString("Page " & PageNo + 1, f8).Width / 2), 860 - BMargin)
                                    page = document.AddPage
                                    ' Clearing SectionName lets per-page state start fresh;
                                    ' nothing else in this handler reads it.
                                    SectionName = ""
                                    page.Size = PageSize.A4
                                    ' Everything after this point draws on the new page through
                                    ' the replaced gfx, and the old page keeps what was drawn on
                                    ' it.
                                    gfx = XGraphics.FromPdfPage(page)
                                    PageNo = PageNo + 1
                                    If ShowHead = True Then
                                        SetHeaderNFooter()
                                        If Not IsNothing(Header) Then
                                            Using hImg As Image = Image.FromStream(Header)
                                                gfx.DrawImage(hImg, 0, 0, 600, TMargin - 15)
                                            End Using

                                        End If
                                        If Not IsNothing(Footer) Then
                                            Using fImg As Image = Image.FromStream(Footer)
                                                gfx.DrawImage(fImg, 0, 850 - BMargin, 600, BMargin)
                                            End Using
                                        End If
                                    End If
                                    ' This block repeats the first-page layout line for line, so
                                    ' any change to the page heading has to be made in both
                                    ' places.
                                    gfx.DrawString("Ref. Number", fNormal, XBrushes.Black, 35, +TMargin + 54)
                                    gfx.DrawString("Patient Name    ", fNormal, XBrushes.Black, 35, +TMargin)
                                    gfx.DrawString("Collected at", fNormal, XBrushes.Black, 35, TMargin + 36)
                                    gfx.DrawString("Referred By", fNormal, XBrushes.Black, 35, TMargin + 18)

                                    gfx.DrawString(":  " & RefNum, f9b, XBrushes.Black, 115, TMargin + 54)
                                    gfx.DrawString(":  " & CustomerName & " (" & cAge & " / " & cSex & ")", f9b, XBrushes.Black, 115, TMargin)
                                    gfx.DrawString(":  " & LabName, fNormal, XBrushes.Black, 115, TMargin + 36)
                                    gfx.DrawString(":  " & DoctorName, fNormal, XBrushes.Black, 115, TMargin + 18)

                                    gfx.DrawString("Sample ID : " & ThisBillNo, f7b, XBrushes.Black, 450, TMargin - 3)

                                    gfx.DrawString("Received On", fNormal, XBrushes.Black, 360, TMargin + 36)
                                    gfx.DrawString("Approved On", fNormal, XBrushes.Black, 360, TMargin + 54)
                                    gfx.DrawString(":  " & RegDate, fNormal, XBrushes.Black, 440, TMargin + 36)
                                    gfx.DrawString(":  " & ReportDate, fNormal, XBrushes.Black, 440, TMargin + 54)

                                    Bcc1.Data = "00000" & ThisBillNo
                                    img = Bcc1.GenerateImage
                                    gfx.DrawImage(img, 430, TMargin, 143, 25)
                                    img.Dispose()

                                    YPos = 115 + TMargin

                                    gfx.DrawLine(Pens.Black, 25, TMargin + 70, 570, TMargin + 70)
                                    gfx.DrawLine(Pens.Black, 25, TMargin + 90, 570, TMargin + 90)
                                    gfx.DrawString("Test Name", f9b, XBrushes.Black, 40, TMargin + 85)
                                    gfx.DrawString("Observed Values", f9b, XBrushes.Black, 250, TMargin + 85)
                                    gfx.DrawString("Normal Value ", f9b, XBrushes.Black, 380, TMargin + 85)

                                End If
                                ' A TestId starting with "G" marks a group heading: its name is
                                ' underlined and its Comments are printed as plain lines under it,
                                ' with no value, unit or range.
                                If Mid(rr("TestId"), 1, 1) = "G" Then
                                    ' Rows marked "HideThis" draw nothing and take no vertical
                                    ' space.
                                    If rr("Next") <> "HideThis" Then
                                        PreHeight = YPos

                                        strsize1 = gfx.MeasureString(rr("TestName"), fNormal)

                                        gfx.DrawString(rr("TestName"), f9u, XBrushes.Black, 40, YPos)
                                        YPos = YPos + 15

                                        If rr("Comments") <> "" Then

                                            testllLines = CStr(rr("Comments").Replace(",,", vbLf & vbCr)).Split(vbLf)
                                            Dim LineCount As Integer = 0
                                            For Each line In testllLines
                                                gfx.DrawString(line.Replace(vbCr, ""), fNormal, XBrushes.Black, 40, YPos + LineCount * 15)
                                                LineCount = LineCount + 1
                                            Next


                                            ' The cursor moves down 15 points per comment line, so
                                            ' the next row starts below the last line.
                                            YPos = YPos + LineCount * 15
                                            ALMaxH = AllHei + LineCount * 15 + 10
                                        End If

                                        YPos = YPos + 10
                                    End If

                                ElseIf rr("TestName") <> "" And rr("Next") <> "HideThis" Then

                                    PreHeight = YPos - 10
                                    strsize1 = gfx.MeasureString(rr("TestName"), fNormal)
                                    strsize2 = gfx.MeasureString(rr("Value"), fNormal)
                                    strsize3 = gfx.MeasureString(rr("Range"), fNormal)

                                    AllHei = Math.Max(strsize1.Height, strsize2.Height)
                                    AllHei = Math.Max(AllHei, strsize3.Height)

                                    ' The name and first value line share the same baseline YPos,
                                    ' which the value, unit and range columns all start from.
                                    gfx.DrawString(rr("TestName"), fNormal, XBrushes.Black, 40, YPos)
                                    If rr("Methord") <> "" Then
                                        ' The method text sits one name height below the name in
                                        ' the smaller font and does not move YPos, so it can
                                        ' overlap with what follows if the value and range are
                                        ' both one line.
                                        gfx.DrawString(rr("Methord"), f8, XBrushes.Black, 40, YPos + strsize1.Height)
                                    End If
                                    ' "Bold" in Next only changes the value's font; the layout is
                                    ' the same as the normal branch.
                                    If rr("Next") = "Bold" Then
                                        obsValues = rr("Value").replace(",,", vbLf & vbCr)

                                        testllLines = obsValues.Split(vbLf)
                                        For Each line In testllLines
                                            gfx.DrawString(line.Replace(vbCr, ""), f9b, XBrushes.Black, 270, YPos)
                                            YPos = YPos + 15
                                        Next
                                        ' Stepping back 15 leaves YPos on the last value line's
                                        ' baseline, e.g. a three-line value ends at the start +
                                        ' 30, so the unit and range start level with that line.
                                        YPos = YPos - 15
                                    Else
                                        myValue = rr("Value").replace(",,", vbLf & vbCr)

                                        testllLines = myValue.Split(vbLf)
                                        For Each line In testllLines
                                            gfx.DrawString(line.Replace(vbCr, ""), fNormal, XBrushes.Black, 270, YPos)
                                            YPos = YPos + 15
                                        Next
                                        YPos = YPos - 15
                                    End If

                                    ' A Unit starting with "^" is drawn without the caret in the
                                    ' smaller f7 font; otherwise it uses the normal font.
                                    If Mid(rr("Unit"), 1, 1) = "^" Then

                                        vUnit = rr("Unit").Replace(",,", vbLf & vbCr)
                                        Dim vu As String = Mid(vUnit, 2, Len(vUnit))
                                        valueLines = vu.Split(vbLf)
                                        unitw = 0
                                        For Each line In valueLines
                                            ' The unit's x position comes from the width of the
                                            ' whole raw Value string measured above, not of any
                                            ' single line, placed 5 points after it.
                                            gfx.DrawString(line.Replace(vbCr, ""), f7, XBrushes.Black, 270 + strsize2.Width + 5, YPos + unitw * 15)
                                            unitw = unitw + 1
                                        Next
                                    Else
                                        vUnit = rr("Unit").Replace(",,", vbLf & vbCr)

                                        valueLines = vUnit.Split(vbLf)
                                        unitw = 0
                                        For Each line In valueLines
                                            gfx.DrawString(line.Replace(vbCr, ""), fNormal, XBrushes.Black, 270 + strsize2.Width + 5, YPos + unitw * 15)
                                            unitw = unitw + 1
                                        Next
                                    End If

                                    ' Range lines start at the current YPos and, unlike the value,
                                    ' are not stepped back, so after this loop YPos sits one line
                                    ' below the last range line.
                                    vRes = rr("Range").replace(",,", vbLf & vbCr)

                                    testllLines = vRes.Split(vbLf)
                                    For Each line In testllLines
                                        gfx.DrawString(line.Replace(vbCr, ""), fNormal, XBrushes.Black, 380, YPos)
                                        YPos = YPos + 15
                                    Next
                                    ALMaxH = AllHei + 10

                                    If rr("Comments") <> "" Then

                                        vz = rr("Comments").Replace(",,", vbLf & vbCr)
                                        Dim z As String() = vz.Split(vbLf)
                                        Dim LineCount As Integer = 0
                                        For Each line In z
                                            gfx.DrawString(line.Replace(vbCr, ""), f8i, XBrushes.Black, 40, YPos + LineCount * 15)
                                            LineCount = LineCount + 1
                                        Next

                                        YPos = YPos + LineCount * 15
                                        ALMaxH = AllHei + LineCount * 15 + 10
                                    End If
                                    ' The 10-point gap separates rows, and the next row's
                                    ' page-break check sees this updated YPos.
                                    YPos = YPos + 10

                                End If


                            End While
                            ' The last page of each bill gets the signatures and the end marker
                            ' but, as no break closes it, no page number.
                            gfx.DrawImage(My.Resources.a_velnozo_sign, 450, 720, 120, 40)
                            If Not IsNothing(TechSign) Then
                                Using sImg As Image = Image.FromStream(TechSign)
                                    gfx.DrawImage(sImg, 25, 700, 100, 55)
                                End Using

                            End If

                            ' The end marker is centred horizontally by subtracting half its
                            ' measured width from half the page width.
                            gfx.DrawString("***End of Report***", f9b, XBrushes.Black, Convert.ToSingle(gfx.PageSize.Width / 2 - gfx.MeasureString("***End of Report***", f9b).Width / 2), 750 - BMargin)
                        End If
                    Catch Exp As Exception

                        ' The error is only shown; pages already added for this bill stay in the
                        ' document.
                        MsgBox(Exp.Message)

                    Finally
                        sqlConn.Dispose()
                    End Try

                Next
            Finally
            End Try
            ' If no bill produced any rows, PDFFileName is cleared and nothing is saved.
            If document.PageCount = 0 Then
                PDFFileName = ""
                MsgBox("No Results To Save")
                Exit Sub
            End If
            ' When SaveOnly is False the file goes to the application folder, and its path and
            ' subject are kept in PDFFileName and PDFSubject.
            If SaveOnly = False Then
                If lstBills.CheckedItems.Count = 1 Then
                    ' For a single bill the name comes from the list item: lab "Main" and item
                    ' "1234 | Smith" give "Main_1234_Smith.pdf", with slashes removed so the item
                    ' text cannot add folders.
                    PDFFileName = Application.StartupPath & "\" & cboLoc.Text & "_" & lstBills.CheckedItems(0).ToString.Replace(" | ", "_").Replace("/", "").Replace("\", "") & ".pdf"
                    ' The subject uses the same text as the file name but keeps any slashes.
                    PDFSubject = cboLoc.Text & "_" & lstBills.CheckedItems(0).ToString.Replace(" | ", "_")
                    document.Save(PDFFileName)
                Else
                    ' For several bills the name uses day, month abbreviation and 12-hour hour and
                    ' minute, so exports made in the same minute produce the same name.
                    PDFFileName = Application.StartupPath & "\" & cboLoc.Text & "_" & Format(Now, "dd_MMM_hh_mm") & ".pdf"
                    PDFSubject = cboLoc.Text & "_" & Format(Now, "dd_MMM_hh_mm")
                    document.Save(PDFFileName)
                End If

            Else
                ' When SaveOnly is True the file is saved to the desktop with the same naming
                ' rules, and Process.Start opens it in the program that handles .pdf files.
                If lstBills.CheckedItems.Count = 1 Then
                    Dim tempPath As String = My.Computer.FileSystem.SpecialDirectories.Desktop & "\" & cboLoc.Text & "_" & lstBills.CheckedItems(0).ToString.Replace(" | ", "_").Replace("/", "").Replace("\", "") & ".pdf"

                    document.Save(tempPath)
                    Process.Start(tempPath)
                Else
                    Dim tempPath As String = My.Computer.FileSystem.SpecialDirectories.Desktop & "\" & cboLoc.Text & "_" & Format(Now, "dd_MMM_hh_mm") & ".pdf"
                    document.Save(tempPath)
                    Process.Start(tempPath)

                End If
            End If

        Else
            ' Nothing is built without a lab, and focus goes back to the lab box so it can be
            ' picked.
            MsgBox("Please Select a The LAB Name to Save Results To PDF")
            cboLoc.Focus()
        End If
    End Sub

End Class
