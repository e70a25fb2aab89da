' Draws a patient's lab report onto printed pages with System.Drawing, working in hundredths of an
' inch. Each page starts with the margins reloaded from mdiform's settings, then the header and
' footer (image or lab text), the patient and date block, and the column headings. The rows of
' DGW1 are then placed one under another until a break row or a full page. During a full run
' PageSE collects each page's first row, so a later single-page print can restart at that row.
' FindEnd reads culture group sizes from MySQL into BiogramStart and CultureEnd for the print
' loop, and PrintPageFooter closes every page.
Imports MySql.Data.MySqlClient
Imports System.IO
Imports System.Drawing.Printing
Imports System.Web.HttpUtility
Imports System.Web.HttpServerUtility
Partial Public Class tech
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads the test list of group TestId from the client's testgroup table and, for the first
    ''' nested group ("G" entry) found, sets BiogramStart and CultureEnd for the culture block in
    ''' PrintDocument1_PrintPage. If the group has no row, Tests stays empty and both fields keep
    ''' their previous values.
    ''' </summary>
    Private Sub FindEnd(ByVal TestId As String)
        Dim con2 As New MySqlConnection("server=" & mdiform.IPAddress & ";Port=" & mdiform.MySQLPort & ";user id=laboratory;password=YOUR_DB_PASSWORD;database=Labsoft")
        Dim cmd2 As MySqlCommand
        Dim read2 As MySqlDataReader
        Dim Query2, Tests2 As String
        Dim Tests() As String = {}
        Dim TestBio() As String
        Try
            con2.Open()
            ' The schema name is mdiform.ClientID, so each client's groups live in their own
            ' database; only the ID goes in as a parameter.
            Query2 = "SELECT `Tests` FROM `" & mdiform.ClientID & "`.`testgroup` WHERE ID = @id;"
            cmd2 = New MySqlCommand(Query2, con2)
            ' Mid drops the leading letter, so "G40" looks up ID "40".
            cmd2.Parameters.AddWithValue("@id", Mid(TestId, 2, Len(TestId) - 1))
            read2 = cmd2.ExecuteReader
            If (read2.HasRows) = True Then
                read2.Read()
                Tests2 = read2.Item("Tests")
                Tests = Tests2.Split(",")
            End If
            read2.Close()

            ' For each "G" entry the loop overwrites both fields, so with several nested groups
            ' the last one wins.
            For i = 0 To Tests.Count - 1
                If Mid(Tests(i), 1, 1) = "G" Then
                    ' BiogramStart is the nested group's offset from the culture title row: with
                    ' Tests "T1,T2,G45", the "G" sits at index 2 and BiogramStart is 3, matching
                    ' row temprow + 3 in the print loop.
                    BiogramStart = i + 1
                    Query2 = "SELECT `Tests` FROM `" & mdiform.ClientID & "`.`testgroup` WHERE ID = @id;"
                    cmd2 = New MySqlCommand(Query2, con2)
                    cmd2.Parameters.AddWithValue("@id", Mid(Tests(i), 2, Len(Tests(i)) - 1))
                    read2 = cmd2.ExecuteReader
                    If (read2.HasRows) = True Then
                        read2.Read()
                        Tests2 = read2.Item("Tests")
                        TestBio = Tests2.Split(",")
                        ' Both counts are reduced by one: 3 outer entries and 5 nested tests give
                        ' CultureEnd = 2 + 4 = 6. The print loop compares this value with row
                        ' indexes of DGW1.
                        CultureEnd = (Tests.Count - 1) + (TestBio.Count - 1)
                    End If
                    read2.Close()
                End If
            Next
            con2.Close()

        Catch myerror As MySqlException
            ' Only MySqlException is caught here; the connection is disposed in Finally on every
            ' path.
            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Warning)
        Finally
            con2.Dispose()
        End Try
    End Sub
    
    ''' <summary>
    ''' Draws the patient block at the top left, the sample id, barcode and dates at the right, and
    ''' the boxed or plain column headings between TMargin + 100 and TMargin + 130. The result rows
    ''' in PrintDocument1_PrintPage start just below, at TMargin + 140.
    ''' </summary>
    Private Sub PrintHeading(ByVal e As System.Drawing.Printing.PrintPageEventArgs)

        ' Captions sit at LMargin on rows 20 apart: name at TMargin, age/sex +20, referrer +40, id
        ' +60, location +80. The values use the same rows.
        e.Graphics.DrawString(mdiform.PidNo, pFont, Brushes.Black, LMargin, TMargin + 60)
        e.Graphics.DrawString(mdiform.PName, pFont, Brushes.Black, LMargin, TMargin)
        e.Graphics.DrawString(mdiform.AgeSex, pFont, Brushes.Black, LMargin, TMargin + 20)
        e.Graphics.DrawString(mdiform.RefBy, pFont, Brushes.Black, LMargin, TMargin + 40)
        If mdiform.LocationInReport = "Yes" Then
            ' The location value is the text after the first ")" of lblName with spaces removed:
            ' "Ann (Ward 3) Bed4" gives "Bed4". lblName needs a ")" here, or arrayName(1) has no
            ' element.
            Dim Name As String = lblName.Text.Replace(" ", "")
            Dim arrayName() As String = Name.Split(")")
            e.Graphics.DrawString(mdiform.PLocation, pFont, Brushes.Black, LMargin, TMargin + 80)
            ' When any caption is longer than 8 characters, every value shifts 30 right, from
            ' LMargin + 80 to LMargin + 110, so the colons clear the captions.
            If Len(mdiform.RefBy) > 8 Or Len(mdiform.AgeSex) > 8 Or Len(mdiform.PName) > 8 Or Len(mdiform.PidNo) > 8 Or Len(mdiform.PLocation) > 8 Then
                Dim AdjustLoc As Integer = 30
                e.Graphics.DrawString(":  " & CustomerId, bFont, Brushes.Black, LMargin + 80 + AdjustLoc, TMargin + 60)
                e.Graphics.DrawString(":  " & CustomerName, bFont, Brushes.Black, LMargin + 80 + AdjustLoc, TMargin)
                e.Graphics.DrawString(":  " & cAge & " / " & cSex, pFont, Brushes.Black, LMargin + 80 + AdjustLoc, TMargin + 20)
                e.Graphics.DrawString(":  " & DoctorName, pFont, Brushes.Black, LMargin + 80 + AdjustLoc, TMargin + 40)
                e.Graphics.DrawString(":  " & arrayName(1), pFont, Brushes.Black, LMargin + 80 + AdjustLoc, TMargin + 80)
            Else
                e.Graphics.DrawString(":  " & CustomerId, bFont, Brushes.Black, LMargin + 80, TMargin + 60)
                e.Graphics.DrawString(":  " & CustomerName, bFont, Brushes.Black, LMargin + 80, TMargin)
                e.Graphics.DrawString(":  " & cAge & " / " & cSex, pFont, Brushes.Black, LMargin + 80, TMargin + 20)
                e.Graphics.DrawString(":  " & DoctorName, pFont, Brushes.Black, LMargin + 80, TMargin + 40)
                e.Graphics.DrawString(":  " & arrayName(1), pFont, Brushes.Black, LMargin + 80, TMargin + 80)
            End If
        Else
            If Len(mdiform.RefBy) > 8 Or Len(mdiform.AgeSex) > 8 Or Len(mdiform.PName) > 8 Or Len(mdiform.PidNo) > 8 Then
                Dim AdjustLoc As Integer = 30
                e.Graphics.DrawString(":  " & CustomerId, bFont, Brushes.Black, LMargin + 80 + AdjustLoc, TMargin + 60)
                e.Graphics.DrawString(":  " & CustomerName, bFont, Brushes.Black, LMargin + 80 + AdjustLoc, TMargin)
                e.Graphics.DrawString(":  " & cAge & " / " & cSex, pFont, Brushes.Black, LMargin + 80 + AdjustLoc, TMargin + 20)
                e.Graphics.DrawString(":  " & DoctorName, pFont, Brushes.Black, LMargin + 80 + AdjustLoc, TMargin + 40)
            Else
                e.Graphics.DrawString(":  " & CustomerId, bFont, Brushes.Black, LMargin + 80, TMargin + 60)
                e.Graphics.DrawString(":  " & CustomerName, bFont, Brushes.Black, LMargin + 80, TMargin)
                e.Graphics.DrawString(":  " & cAge & " / " & cSex, pFont, Brushes.Black, LMargin + 80, TMargin + 20)
                e.Graphics.DrawString(":  " & DoctorName, pFont, Brushes.Black, LMargin + 80, TMargin + 40)
            End If
        End If
        If mdiform.BarcodeInReport = "Yes" Then
            Dim PrintImage As System.Drawing.Image
            ' The barcode is read from SampleID.jpg in the user's app data folder and drawn 170 by
            ' 60 at the right. The image is disposed so the file is not held open between pages.
            PrintImage = Bitmap.FromFile(Application.UserAppDataPath & "\" & "SampleID.jpg")
            e.Graphics.DrawImage(PrintImage, LMargin + 540, TMargin + 40, 170, 60)
            PrintImage.Dispose()

            ' These two rules frame the column heading band; "Normal With Boxes" later draws its
            ' rectangle over the same band.
            e.Graphics.DrawLine(Pens.Black, LMargin - 10, TMargin + 100, 800, TMargin + 100)
            e.Graphics.DrawLine(Pens.Black, LMargin - 10, TMargin + 130, 800, TMargin + 130)

            Dim BarcodeSize, DateSize, ReportSize As SizeF
            Dim FontNo As Single

            DateSize = e.Graphics.MeasureString(mdiform.SampleDate, pFont)
            ReportSize = e.Graphics.MeasureString(mdiform.ReportDate, pFont)
            BarcodeSize = e.Graphics.MeasureString(mdiform.PBarcode, pFont)

            ' FontNo is the wider of the two date captions, so LMargin + 530 - FontNo right-aligns
            ' both captions against the colons at LMargin + 540.
            FontNo = Math.Max(DateSize.Width, ReportSize.Width)

            ' HideReportTime other than "no" moves the date block 70 right and keeps only the
            ' first 11 characters of each date, dropping any time after them.
            If mdiform.HideReportTime = "no" Then
                ' HideApproveTime "no" prints both sample and report dates; otherwise only the
                ' sample date prints, one row lower.
                If mdiform.HideApproveTime = "no" Then
                    e.Graphics.DrawString(mdiform.SampleDate, pFont, Brushes.Black, LMargin + 530 - FontNo, TMargin)
                    e.Graphics.DrawString(":  " & RegDate, pFont, Brushes.Black, LMargin + 540, TMargin)
                    e.Graphics.DrawString(mdiform.ReportDate, pFont, Brushes.Black, LMargin + 530 - FontNo, TMargin + 20)
                    e.Graphics.DrawString(":  " & ReportDate, pFont, Brushes.Black, LMargin + 540, TMargin + 20)
                Else
                    e.Graphics.DrawString(mdiform.SampleDate, pFont, Brushes.Black, LMargin + 530 - FontNo, TMargin + 20)
                    e.Graphics.DrawString(":  " & RegDate, pFont, Brushes.Black, LMargin + 540, TMargin + 20)
                End If
            Else
                If mdiform.HideApproveTime = "no" Then
                    e.Graphics.DrawString(mdiform.SampleDate, pFont, Brushes.Black, LMargin + 600 - FontNo, TMargin)
                    e.Graphics.DrawString(":  " & Mid(RegDate, 1, 11), pFont, Brushes.Black, LMargin + 610, TMargin)
                    e.Graphics.DrawString(mdiform.ReportDate, pFont, Brushes.Black, LMargin + 600 - FontNo, TMargin + 20)
                    e.Graphics.DrawString(":  " & Mid(ReportDate, 1, 11), pFont, Brushes.Black, LMargin + 610, TMargin + 20)
                Else
                    e.Graphics.DrawString(mdiform.SampleDate, pFont, Brushes.Black, LMargin + 600 - FontNo, TMargin + 20)
                    e.Graphics.DrawString(":  " & Mid(RegDate, 1, 11), pFont, Brushes.Black, LMargin + 610, TMargin + 20)
                End If
            End If
        Else
            ' Without the barcode image, the sample id takes the top row at the right and the
            ' dates move down 20.
            Dim BarcodeSize, DateSize, ReportSize As SizeF
            Dim FontNo As Single

            DateSize = e.Graphics.MeasureString(mdiform.SampleDate, pFont)
            ReportSize = e.Graphics.MeasureString(mdiform.ReportDate, pFont)
            BarcodeSize = e.Graphics.MeasureString(mdiform.PBarcode, pFont)

            FontNo = Math.Max(DateSize.Width, ReportSize.Width)
            ' Here the sample id caption is also measured, so all three captions right-align to
            ' the same edge.
            FontNo = Math.Max(FontNo, BarcodeSize.Width)
            ' Only "No" draws this block; a BarcodeInReport that is neither "Yes" nor "No" leaves
            ' the right side and the heading rules empty.
            If mdiform.BarcodeInReport = "No" Then
                e.Graphics.DrawString(mdiform.PBarcode, pFont, Brushes.Black, LMargin + 530 - FontNo, TMargin)
                e.Graphics.DrawString(":  " & Me.TxtSid.Text, bFont, Brushes.Black, LMargin + 540, TMargin)

                e.Graphics.DrawLine(Pens.Black, LMargin - 10, TMargin + 100, 800, TMargin + 100)
                e.Graphics.DrawLine(Pens.Black, LMargin - 10, TMargin + 130, 800, TMargin + 130)

                If mdiform.HideReportTime = "no" Then
                    If mdiform.HideApproveTime = "no" Then
                        e.Graphics.DrawString(mdiform.SampleDate, pFont, Brushes.Black, LMargin + 530 - FontNo, TMargin + 20)
                        e.Graphics.DrawString(":  " & RegDate, pFont, Brushes.Black, LMargin + 540, TMargin + 20)
                        e.Graphics.DrawString(mdiform.ReportDate, pFont, Brushes.Black, LMargin + 530 - FontNo, TMargin + 40)
                        e.Graphics.DrawString(":  " & ReportDate, pFont, Brushes.Black, LMargin + 540, TMargin + 40)
                    Else
                        e.Graphics.DrawString(mdiform.SampleDate, pFont, Brushes.Black, LMargin + 530 - FontNo, TMargin + 40)
                        e.Graphics.DrawString(":  " & RegDate, pFont, Brushes.Black, LMargin + 540, TMargin + 40)
                    End If
                Else
                    If mdiform.HideApproveTime = "no" Then
                        e.Graphics.DrawString(mdiform.SampleDate, pFont, Brushes.Black, LMargin + 600 - FontNo, TMargin + 20)
                        e.Graphics.DrawString(":  " & Mid(RegDate, 1, 11), pFont, Brushes.Black, LMargin + 610, TMargin + 20)
                        e.Graphics.DrawString(mdiform.ReportDate, pFont, Brushes.Black, LMargin + 600 - FontNo, TMargin + 40)
                        e.Graphics.DrawString(":  " & Mid(ReportDate, 1, 11), pFont, Brushes.Black, LMargin + 610, TMargin + 40)
                    Else
                        e.Graphics.DrawString(mdiform.SampleDate, pFont, Brushes.Black, LMargin + 600 - FontNo, TMargin + 40)
                        e.Graphics.DrawString(":  " & Mid(RegDate, 1, 11), pFont, Brushes.Black, LMargin + 610, TMargin + 40)
                    End If
                End If
            End If
        End If

        ' The box spans the heading band (770 wide, 30 high), and its dividers sit 10 left of each
        ' column's text so the headings clear the lines.
        If mdiform.ResultStyle = "Normal With Boxes" Then
            e.Graphics.DrawRectangle(Pens.Black, LMargin - 10, TMargin + 100, 770, 30)
            e.Graphics.DrawLine(Pens.Black, LMargin + CInt(mdiform.ValuePosition) - 10, TMargin + 100, LMargin + CInt(mdiform.ValuePosition) - 10, TMargin + 130)
            e.Graphics.DrawLine(Pens.Black, LMargin + CInt(mdiform.NormalPosition) - 10, TMargin + 100, LMargin + CInt(mdiform.NormalPosition) - 10, TMargin + 130)
        End If
        ' The position settings are offsets from LMargin and are used again for the result
        ' columns, keeping headings and values aligned.
        e.Graphics.DrawString(mdiform.TestHeading, bFont, Brushes.Black, LMargin + CDbl(mdiform.TestPosition), TMargin + 105)
        e.Graphics.DrawString(mdiform.ValueHeading, bFont, Brushes.Black, LMargin + CDbl(mdiform.ValuePosition), TMargin + 105)
        ' A blank unit heading drops both the unit column divider and its heading; units then
        ' print beside the value.
        If Not Trim(mdiform.UnitHeading) = "" Then
            If mdiform.ResultStyle = "Normal With Boxes" Then
                e.Graphics.DrawLine(Pens.Black, LMargin + CInt(mdiform.UnitPosition) - 10, TMargin + 100, LMargin + CInt(mdiform.UnitPosition) - 10, TMargin + 130)
            End If
            e.Graphics.DrawString(mdiform.UnitHeading, bFont, Brushes.Black, LMargin + CDbl(mdiform.UnitPosition), TMargin + 105)
        End If
        e.Graphics.DrawString(mdiform.NormalHeading, bFont, Brushes.Black, LMargin + CDbl(mdiform.NormalPosition), TMargin + 105)
    End Sub
    ''' <summary>
    ''' With a Header stream the image is stretched to 820 wide and TMargin - 20 high, so it always
    ''' ends 20 above the patient block.
    ''' </summary>
    Private Sub PrintHeader(ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        If Not IsNothing(Header) Then
            Using HeaderImage As Image = Image.FromStream(Header)
                e.Graphics.DrawImage(HeaderImage, 0, 0, 820, TMargin - 20)
            End Using
        Else
            ' Each line is centred on x = 420 by subtracting half its measured width: a 300-wide
            ' name starts at 270.
            Dim Xern As Single = 420 - (e.Graphics.MeasureString(mdiform.LabName.Replace("|", " "), NFont).Width / 2)
            e.Graphics.DrawString(mdiform.LabName.Replace("|", " "), NFont, Brushes.Black, Xern, 40)
            Xern = 420 - (e.Graphics.MeasureString(mdiform.LabAddress, AFont).Width / 2)
            e.Graphics.DrawString(mdiform.LabAddress, AFont, Brushes.Black, Xern, 80)
            Xern = 420 - (e.Graphics.MeasureString(mdiform.LabTel, AFont).Width / 2)
            e.Graphics.DrawString(mdiform.LabTel, AFont, Brushes.Black, Xern, 115)
            ' Without an image the header ends in a full-width rule at y = 140.
            e.Graphics.DrawLine(Pens.Black, 0, 140, 1000, 140)
        End If
    End Sub
    ''' <summary>
    ''' With a Footer stream the image fills the bottom margin, from 1140 - BMargin down, BMargin
    ''' high.
    ''' </summary>
    Private Sub PrintFooter(ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        If Not IsNothing(Footer) Then
            Using FooterImage As Image = Image.FromStream(Footer)
                e.Graphics.DrawImage(FooterImage, 0, 1140 - BMargin, 820, BMargin)
            End Using
        Else
            ' Only the part of LabTime before the first "|" prints, centred on 420 just below a
            ' rule at 1120 - BMargin; with BMargin 100 the rule is at 1020 and the text at 1030.
            Dim Xern As Single = 420 - (e.Graphics.MeasureString(mdiform.LabTime.Split("|")(0), bFont).Width / 2)
            e.Graphics.DrawString(mdiform.LabTime.Split("|")(0), bFont, Brushes.Black, Xern, 1130 - BMargin)
            e.Graphics.DrawLine(Pens.Black, 0, 1120 - BMargin, 1000, 1120 - BMargin)
        End If
    End Sub

    ''' <summary>
    ''' Prints one page of the report from the rows of DGW1, with PdfReport's layout rules on
    ''' e.Graphics (hundredths of an inch). StartTest is the page's first row and PageSE records
    ''' it, so that PrintSingle prints page PrintPage alone. A row starts a new page when its Next
    ''' holds "NewPage" or "NP", it is a "PAGE BREAK" row, or the page is full past 960 - BMargin.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        ' Margins and gap are reloaded on every page, so a settings change applies from the next
        ' page printed.
        TMargin = mdiform.TopMargin
        BMargin = mdiform.BottomMargin
        LMargin = mdiform.ReportLeftMargin
        tGap = mdiform.TestGap
        ' PageSE(n - 1) holds the first row of page n. With PageSE {0, 14, 30} and PrintPage 2,
        ' StartTest becomes 14 and PageNumber 1, which the increment below turns into 2.
        If PrintSingle Then
            StartTest = PageSE(PrintPage - 1)
            PageNumber = PrintPage - 1
        Else
            ' A full run records each page's first row before printing it; this list is what
            ' single-page printing later reads.
            PageSE.Add(StartTest)
        End If
        PageNumber = PageNumber + 1
        ' Patient, signature, header and footer data are reloaded for each page before any
        ' drawing.
        SetCustomerDetails(TxtSid.Text)
        SetSignDetails()
        SetHeaderNFooter()
        If ShowHead Then
            PrintHeader(e)
            PrintFooter(e)
        End If
        PrintHeading(e)

        Dim tx As Single = LMargin + CDbl(mdiform.TestPosition)
        Dim vx As Single = LMargin + CDbl(mdiform.ValuePosition)
        Dim nx As Single = LMargin + CDbl(mdiform.NormalPosition)
        ' Results start at TMargin + 140, just below the heading band that ends at TMargin + 130.
        Dim topos As Single = TMargin + 140
        Dim heading As String = ""
        For i As Integer = StartTest To DGW1.Rows.Count - 1
            ' A culture block (groups G40 to G44 with EnableCulture "yes") prints its title, its
            ' results and the sensitivity columns of the nested group, as in PdfReport.
            If mdiform.EnableCulture = "yes" And Split("G40 G41 G42 G43 G44").Contains(Convert.ToString(DGW1.Rows(i).Cells(9).Value)) Then
                ' FindEnd is called before the drawing because the layout below depends on
                ' BiogramStart and CultureEnd.
                Dim temprow As Integer = i
                FindEnd(DGW1.Rows(i).Cells(9).Value)
                e.Graphics.DrawString(DGW1.Rows(temprow).Cells(1).Value, buFont, Brushes.Black, tx, topos)
                topos = topos + 45
                ' When the row two below the title has no value, only the first test prints: its
                ' value is split on commas, part 0 follows the colon and part 2, if present,
                ' prints one line lower.
                If DGW1.Rows(temprow + 2).Cells(2).Value = "" Then
                    Dim Parts() As String = DGW1.Rows(temprow + 1).Cells(2).Value.ToString.Split(",")
                    topos = topos + 10
                    e.Graphics.DrawString(DGW1.Rows(temprow + 1).Cells(1).Value, pFont, Brushes.Black, tx, topos)
                    e.Graphics.DrawString(":  " & Parts(0), bFont, Brushes.Black, vx - 20, topos)
                    If Parts.Count > 2 Then e.Graphics.DrawString(Parts(2), bFont, Brushes.Black, vx, topos + 20)
                Else
                    ' Rows between the title and the nested group are the culture's own results,
                    ' each with value and unit.
                    For k As Integer = temprow + 1 To temprow + BiogramStart - 1
                        e.Graphics.DrawString(DGW1.Rows(k).Cells(1).Value, pFont, Brushes.Black, tx, topos)
                        e.Graphics.DrawString(":  " & DGW1.Rows(k).Cells(2).Value & " " & DGW1.Rows(k).Cells(4).Value, bFont, Brushes.Black, vx - 20, topos)
                        topos = topos + tGap
                    Next
                    ' Sense(0), (1) and (2) collect rows whose value is "HS", "MS" and "RS"; any
                    ' other value is left out.
                    Dim Sense() As List(Of String) = {New List(Of String), New List(Of String), New List(Of String)}
                    For j As Integer = temprow + BiogramStart + 1 To CultureEnd
                        Dim c As Integer = Array.IndexOf(Split("HS MS RS"), DGW1.Rows(j).Cells(2).Value)
                        If c >= 0 Then Sense(c).Add(DGW1.Rows(j).Cells(1).Value & " " & DGW1.Rows(j).Cells(4).Value)
                    Next
                    ' Most is the longest column, and the block's height is based on it: with 4
                    ' sensitive, 2 moderate and 0 resistant, topos advances tGap + 140.
                    Dim Most As Integer = Math.Max(Sense(0).Count, Math.Max(Sense(1).Count, Sense(2).Count))
                    ' With no graded row, neither the nested group title nor the column headings
                    ' print.
                    If Most > 0 Then
                        e.Graphics.DrawString(DGW1.Rows(temprow + BiogramStart).Cells(1).Value, buFont, Brushes.Black, tx, topos)
                        topos = topos + tGap
                        Dim Cols() As Single = {tx, vx, nx}
                        Dim Titles() As String = {"Sensitive", "Moderately Sensitive", "Resistant"}
                        For c As Integer = 0 To 2
                            e.Graphics.DrawString(Titles(c), buFont, Brushes.Black, Cols(c), topos)
                            For k As Integer = 0 To Sense(c).Count - 1
                                e.Graphics.DrawString(Sense(c)(k), pFont, Brushes.Black, Cols(c), topos + tGap * (k + 1))
                            Next
                        Next
                        topos = topos + tGap + Most * 35
                    End If
                End If
                ' Processing continues at row CultureEnd + 1 in the normal row code below; if
                ' there are no more rows the loop ends and the page closes as the last page.
                If DGW1.Rows.Count - 1 > CultureEnd Then
                    i = CultureEnd + 1
                Else
                    Exit For
                End If
            End If

            Dim Row As DataGridViewRow = DGW1.Rows(i)
            ' The row that breaks the page opens the next one; the first row of a page never breaks.
            If i <> StartTest And (Row.Cells(3).Value = "NewPage" Or Row.Cells(3).Value.contains("NP") Or Row.Cells(1).Value = "PAGE BREAK" Or topos > 960 - BMargin) Then
                PrintPageFooter(e, topos, False)
                ' The breaking row becomes the next page's first row, and in a full run PageSE
                ' records it when that page starts.
                StartTest = i
                ' Single-page printing stops after this page even when rows remain.
                e.HasMorePages = Not PrintSingle
                Exit Sub
            End If
            ' Group rows print their name; other rows print only with a value. "HideThis" hides a row.
            If Row.Cells(3).Value <> "HideThis" And (Row.DefaultCellStyle.BackColor = Color.DarkSeaGreen Or Row.Cells(2).Value <> "") Then
                ' A section heading prints once, when column 6 changes between printed rows;
                ' hidden and empty rows do not reset it.
                If Trim(Row.Cells(6).Value) <> heading Then
                    heading = Row.Cells(6).Value
                    ' Any SectionPrintCenter other than "yes" or "no" tracks the section but
                    ' prints nothing.
                    If heading <> "" And (mdiform.SectionPrintCenter = "yes" Or mdiform.SectionPrintCenter = "no") Then
                        Dim sx As Single = LMargin + CDbl(mdiform.SectionPosition)
                        ' Centred headings use 415 as the centre and add SectionPosition as an
                        ' offset.
                        If mdiform.SectionPrintCenter = "yes" Then sx = 415 - e.Graphics.MeasureString(heading, bFont).Width / 2 + CDbl(mdiform.SectionPosition)
                        e.Graphics.DrawString(heading, bFont, Brushes.Black, sx, topos)
                        topos = topos + e.Graphics.MeasureString(heading, bFont).Height + 10
                    End If
                End If
                ' In the lines styles each printed row gets a silver rule 5 above its top.
                If mdiform.ResultStyle = "Normal With Lines" Or mdiform.ResultStyle = "Elegant With Lines" Then
                    e.Graphics.DrawLine(Pens.Silver, LMargin - 10, topos - 5, 800, topos - 5)
                End If
                If Row.DefaultCellStyle.BackColor = Color.DarkSeaGreen Then
                    ' A GroupHeading outside the four known values prints no group name, but the
                    ' group still takes a tGap of space.
                    Dim GroupFont As Font = Nothing
                    If mdiform.GroupHeading = "underline" Then GroupFont = uFont
                    If mdiform.GroupHeading = "bold" Then GroupFont = bFont
                    If mdiform.GroupHeading = "boldunderline" Then GroupFont = buFont
                    If mdiform.GroupHeading = "normal" Then GroupFont = pFont
                    If Not IsNothing(GroupFont) Then e.Graphics.DrawString(Row.Cells(1).Value, GroupFont, Brushes.Black, tx, topos)
                    topos = topos + tGap
                    If Row.Cells(8).Value <> "" Then
                        Dim GroupNotes As String = Row.Cells(8).Value.Replace(",,", vbNewLine)
                        e.Graphics.DrawString(GroupNotes, pFont, Brushes.Black, tx, topos + 10)
                        topos = topos + 10 + e.Graphics.MeasureString(GroupNotes, pFont).Height
                    End If
                Else
                    e.Graphics.DrawString(Row.Cells(1).Value, pFont, Brushes.Black, tx, topos)
                    If Row.Cells(7).Value <> "" Then
                        ' Column 7 is a small caption under the test name, one pFont line lower;
                        ' it adds only 10 to topos.
                        e.Graphics.DrawString(Row.Cells(7).Value, sFont, Brushes.Black, tx, topos + pFont.GetHeight(e.Graphics))
                        topos = topos + 10
                    End If
                    ' A Next holding "Bold" marks an abnormal value, printed in the AbnormalPrint style.
                    Dim ValueFont As Font = pFont
                    Dim ValueBrush As Brush = Brushes.Black
                    If Row.Cells(3).Value.contains("Bold") Then
                        ValueFont = bFont
                        If mdiform.AbnormalPrint = "underline" Or mdiform.AbnormalPrint = "underlinered" Then ValueFont = uFont
                        If mdiform.AbnormalPrint = "boldunderline" Or mdiform.AbnormalPrint = "boldunderlinered" Then ValueFont = buFont
                        If mdiform.AbnormalPrint = "boldred" Or mdiform.AbnormalPrint = "underlinered" Or mdiform.AbnormalPrint = "boldunderlinered" Then ValueBrush = Brushes.Red
                    End If
                    ' ",," breaks a value, unit, range or comment into lines.
                    For Each Line As String In Split(Row.Cells(2).Value, ",,")
                        e.Graphics.DrawString(Line, ValueFont, ValueBrush, vx, topos)
                        topos = topos + tGap
                    Next
                    ' Each value line adds tGap, and one tGap is taken back so the unit and range
                    ' start on the last value line: a two-line value leaves topos one tGap lower.
                    topos = topos - tGap
                    ' A blank unit heading puts the unit after the value; a leading "^" prints it small.
                    Dim UnitText As String = Row.Cells(4).Value
                    Dim UnitFont As Font = pFont
                    If Mid(UnitText, 1, 1) = "^" Then
                        UnitFont = sFont
                        UnitText = Mid(UnitText, 2)
                    End If
                    ' The unit's x is measured from the whole value text, ",," included, plus 5.
                    Dim ux As Single = vx + e.Graphics.MeasureString(Row.Cells(2).Value, pFont).Width + 5
                    ' A unit heading overrides this with the fixed unit column.
                    If Trim(mdiform.UnitHeading) <> "" Then ux = LMargin + CDbl(mdiform.UnitPosition)
                    e.Graphics.DrawString(UnitText.Replace(",,", vbNewLine), UnitFont, Brushes.Black, ux, topos)
                    For Each Line As String In Split(Row.Cells(5).Value, ",,")
                        e.Graphics.DrawString(Line, pFont, Brushes.Black, nx, topos)
                        topos = topos + tGap
                    Next
                    If Row.Cells(8).Value <> "" Then
                        Dim Notes As String = Row.Cells(8).Value.Replace(",,", vbNewLine)
                        e.Graphics.DrawString(Notes, CommentFont, Brushes.Black, tx, topos + 10)
                        topos = topos + 10 + e.Graphics.MeasureString(Notes, CommentFont).Height
                    End If
                End If
                topos = topos + 10
            End If
        Next
        ' The loop ends only when rows run out, so this page is the last one.
        PrintPageFooter(e, topos, True)
        e.HasMorePages = False
    End Sub

    ''' <summary>
    ''' Notes, signatures, End of Report and page number at the foot of a page. Final notes print on
    ''' the last page only, page notes too there when PrintBothNotes is "yes". "endofpage"
    ''' signatures sit above the notes, "aftertests" ones hang below the last row.
    ''' </summary>
    Private Sub PrintPageFooter(ByVal e As System.Drawing.Printing.PrintPageEventArgs, ByVal topos As Single, ByVal LastPage As Boolean)
        ' Bottom starts at the footer rule and moves up as notes are stacked above it; "endofpage"
        ' signatures use its final value.
        Dim tx As Single = LMargin + CDbl(mdiform.TestPosition)
        Dim Bottom As Single = 1120 - BMargin
        If LastPage And mdiform.FinalNotes <> "" Then
            ' Space is reserved for the notes' height plus 10: with BMargin 100 and 40-high notes,
            ' Bottom is 1020 - 50 = 970 and the text starts at 975.
            Bottom = Bottom - e.Graphics.MeasureString(mdiform.FinalNotes, sFont).Height - 10
            ' The rule above the final notes is skipped when page notes will also print above
            ' them, since those draw their own rule.
            If mdiform.PrintBothNotes = "no" Or mdiform.PageNotes = "" Then e.Graphics.DrawLine(Pens.Silver, 0, Bottom, 830, Bottom)
            e.Graphics.DrawString(mdiform.FinalNotes, sFont, Brushes.Black, tx, Bottom + 5)
        End If
        ' Page notes print on every page but the last, and on the last page as well when there are
        ' no final notes or PrintBothNotes is "yes".
        If mdiform.PageNotes <> "" And (Not LastPage Or mdiform.FinalNotes = "" Or mdiform.PrintBothNotes = "yes") Then
            Bottom = Bottom - e.Graphics.MeasureString(mdiform.PageNotes, sFont).Height - 10
            e.Graphics.DrawLine(Pens.Silver, 0, Bottom, 830, Bottom)
            e.Graphics.DrawString(mdiform.PageNotes, sFont, Brushes.Black, tx, Bottom + 5)
        End If
        If mdiform.PrintTechDetails = "endofpage" Then
            ' 125 leaves room for the 75-high signature image and its caption above the notes.
            PrintSigns(e, Bottom - 125)
        ElseIf mdiform.PrintTechDetails = "aftertests" Then
            PrintSigns(e, topos + 40)
        End If
        If LastPage And (mdiform.EndOfReport = "bold" Or mdiform.EndOfReport = "normal") Then
            Dim EndFont As Font = pFont
            If mdiform.EndOfReport = "bold" Then EndFont = bFont
            ' End of Report uses the same y as "aftertests" signatures, 40 below the last row.
            e.Graphics.DrawString("***End of Report***", EndFont, Brushes.Black, 415 - e.Graphics.MeasureString("***End of Report***", EndFont).Width / 2, topos + 40)
        End If
        ' TotalPages is known once the preview has counted the pages.
        If TotalPages <> 0 And mdiform.PageNumPrint = "yes" Then
            ' The page number moves 10 lower when a middle signature exists.
            Dim py As Single = 1100 - BMargin
            If Not IsNothing(MidSignature) Then py = 1110 - BMargin
            e.Graphics.DrawString("Page " & PageNumber & " of " & TotalPages, pageNumFont, Brushes.Black, LMargin + 350, py)
        End If
    End Sub

    ''' <summary>
    ''' The left, middle and technician signatures with their captions; the technician block is
    ''' right-aligned to LMargin + 680 by its wider first two lines and never starts right of 620.
    ''' </summary>
    Private Sub PrintSigns(ByVal e As System.Drawing.Printing.PrintPageEventArgs, ByVal y As Single)
        ' A one-line TechDetails keeps the technician block at x = 620.
        Dim tPos As Single = 620
        If TechDetails.Split(vbCr).Count > 1 Then
            ' Example: with LMargin 40 and a widest line of 150, tPos is min(620, 40 + 680 - 150)
            ' = 570.
            tPos = Math.Min(620, LMargin + 680 - Math.Max(e.Graphics.MeasureString(TechDetails.Split(vbCr)(0), pFont).Width, e.Graphics.MeasureString(TechDetails.Split(vbCr)(1), pFont).Width))
        End If
        PrintSign(e, LeftSignature, LeftDetails, LMargin + CDbl(mdiform.TestPosition), y)
        PrintSign(e, MidSignature, MidDetails, LMargin + 285, y)
        PrintSign(e, TechSign, TechDetails, tPos, y)
    End Sub

    Private Sub PrintSign(ByVal e As System.Drawing.Printing.PrintPageEventArgs, ByVal Sign As MemoryStream, ByVal Details As String, ByVal x As Single, ByVal y As Single)
        ' Without a signature image nothing prints; a one-line caption prints the image alone.
        If IsNothing(Sign) Then Exit Sub
        ' Every signature image is drawn 140 by 75, and its caption starts right under it at y +
        ' 75.
        Using SignImage As Image = Image.FromStream(Sign)
            e.Graphics.DrawImage(SignImage, x, y, 140, 75)
        End Using
        ' Only captions of two or more lines print, in bold when PrintTechBold is "yes".
        If Details.Split(vbCr).Count > 1 Then
            If mdiform.PrintTechBold = "yes" Then
                e.Graphics.DrawString(Details, bFont, Brushes.Black, x, y + 75)
            Else
                e.Graphics.DrawString(Details, pFont, Brushes.Black, x, y + 75)
            End If
        End If
    End Sub
End Class
