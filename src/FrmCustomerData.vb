' A customer report form inside the MDI window. It loads bills from a date range, joined to
' customer details and filtered by name, into DataGridView1. It can export that grid as a paged A4
' PDF on the desktop or as an Excel workbook at a path the user picks. Both exports read only the
' grid and never query the database, so they hold whatever LoadCustomers last put there. The
' form-level fields cn, read and raw serve the query, and Xpos and Ypos serve the PDF layout.
Imports MySql.Data.MySqlClient
Imports System.IO
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf
Public Class FrmCustomerData
    Dim Query As String
    ''' <summary>
    ''' The connection string is built once, when the form is created, from the MDI parent's address
    ''' and port, so later changes to those settings are not seen by this form.
    ''' </summary>
    Dim cn As New MySqlConnection("server=" & mdiform.IPAddress & ";Port=" & mdiform.MySQLPort & ";user id=laboratory;password=YOUR_DB_PASSWORD;database=Labsoft")
    Dim read As MySqlDataReader
    ''' <summary>
    ''' Row buffer holding seven values, in the same order as the grid's columns and the export
    ''' headers.
    ''' </summary>
    Dim raw() As String
    ''' <summary>
    ''' Drawing cursor in PDF points for the export; Ypos is reset to 20 at the start of each export
    ''' and on each new page.
    ''' </summary>
    Dim Xpos, Ypos As Integer

    Private Sub FrmCustomerData_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.MdiParent = mdiform
        Me.Left = 0
        Me.Top = 0
        ' Sizes the form to fill the MDI area left of Panel1 and above the status strip, leaving a
        ' small margin.
        Me.Width = mdiform.Panel1.Left - 15
        Me.Height = mdiform.StatusStrip1.Top - 40
        LoadCustomers()
    End Sub

    ''' <summary>
    ''' Rebuilds the grid from scratch, so each call replaces the previous results instead of adding
    ''' to them.
    ''' </summary>
    Private Sub LoadCustomers()
        DataGridView1.Rows.Clear()
        Try
            cn.Open()
            ' The query starts from Bill with a left join, so a customer appears once for every
            ' bill in range, not once per customer.
            Query = "Select  `Bill`.`cid`,  date_format(`Bill`.`Date`, _utf8'%d-%b-%Y %r'), `customer`.`title`,`customer`.`name`,`customer`.`age`,`customer`.`month`,`customer`.`Sex`,`customer`.`Phone`,`customer`.`Email`,`customer`.`Location` "
            ' Only the date part of each picker is sent, and date() is applied to the stored
            ' timestamp, so both end days are included whatever their times are.
            Query = Query & " from `Labsoft`.`Bill` left join `labsoft`.`customer` on `Bill`.`cid`= `customer`.`cid`" & " where date(`bill`.`Date`) between date('" & Format(DtpFromDate.Value, "yyyy-MM-dd") & "') and date('" & Format(DtpToDate.Value, "yyyy-MM-dd") & "') "
            ' NULL names fail LIKE, so bills with no matching customer row are dropped even when
            ' the name box is empty.
            Query = Query & "and `Name` Like @name order by `bill`.`Date` ;"

            Dim command As New MySqlCommand(Query, cn)
            ' The name is passed as a parameter and wrapped in % on both sides, so typing "ann"
            ' matches "Joanne", and an empty box matches every non-null name.
            command.Parameters.AddWithValue("@name", "%" & txtName.Text & "%")
            Dim i As Integer = 0
            Dim gender As String

            read = command.ExecuteReader

            If read.HasRows Then

                While (read.Read())
                    gender = "Male"

                    ' Only a value whose text is "true" in any case gives Male; any other value,
                    ' including DBNull, gives Female.
                    If read.Item("Sex").ToString.ToLower = "true" Then gender = "Male" Else gender = "Female"
                    ' Age and Month are joined with a space, so an age of 5 and a month of 3 show
                    ' as "5 3".
                    raw = {CStr(read.Item("CID")), CStr(read.Item("Title") & " " & read.Item("Name")), read.Item("Age") & " " & read.Item("Month"), gender, CStr(read.Item("Phone")), CStr(read.Item("Email")), CStr(read.Item("Location"))}
                    i = i + 1
                    DataGridView1.Rows.Add(raw)

                End While

            End If

            ' i counts the rows added, so the label shows 0 when nothing matched.
            lblCount.Text = i

            read.Close()
            cn.Close()

        Catch myerror As MySqlException
            ' Only MySqlException is handled here; the Retry/Cancel choice is not read, and the
            ' user retries with View.
            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)
        Finally
            cn.Dispose()
        End Try
    End Sub

    Private Sub BtnView_Click(sender As Object, e As EventArgs) Handles BtnView.Click
        LoadCustomers()
    End Sub

    Private Sub cboParty_SelectedIndexChanged(sender As Object, e As EventArgs)

    End Sub

    ''' <summary>
    ''' Enter in the name box runs the same search as the View button.
    ''' </summary>
    Private Sub txtName_KeyDown(sender As Object, e As KeyEventArgs) Handles txtName.KeyDown
        If e.KeyCode = Keys.Enter Then
            BtnView.PerformClick()
        End If
    End Sub

    Private Sub txtName_TextChanged(sender As Object, e As EventArgs) Handles txtName.TextChanged

    End Sub

    ''' <summary>
    ''' Draws the grid as a table on A4 pages (595 by 842 points). Column borders sit at x = 25, 65,
    ''' 215, 265, 305, 365, 485 and 565, with each text placed 5 points right of its border. Rows
    ''' are 15 points apart.
    ''' </summary>
    Private Sub BtnExport_Click(sender As Object, e As EventArgs) Handles BtnExport.Click
        Ypos = 20

        Dim Pdf As PdfDocument = New PdfDocument
        Pdf.Info.Title = "Created with EasyLab"

        Dim fontname As String = mdiform.rptFontname
        ' Table text is two points smaller than the report font set on the MDI parent.
        Dim fontSize As Integer = mdiform.rptFontsize - 2

        Dim Font As XFont = New XFont(fontname, fontSize)
        Dim FontHead As XFont = New XFont(fontname, fontSize, XFontStyle.Bold)
        Dim i, intCount As Integer
        Dim gfx As XGraphics
        Dim objSplit() As String
        Dim strHeader As String
        Dim page As PdfPage = Pdf.AddPage
        page.Size = PdfSharp.PageSize.A4

        gfx = XGraphics.FromPdfPage(page)

        strHeader = "CUS_ID,PATIENT NAME,AGE,GENDER,PHONE,EMAIL ID,LOCATION"

        ' The header band runs from y=10 to y=25, so its bottom edge is also the line above the
        ' first data row.
        gfx.DrawRectangle(Pens.Silver, 25, Ypos - 10, 540, 15)

        ' Splitting gives seven labels, indexed 0 to 6 in grid column order.
        objSplit = strHeader.Split(","c)
        gfx.DrawString(objSplit(0), FontHead, Brushes.Black, 30, Ypos)
        gfx.DrawString(objSplit(1), FontHead, Brushes.Black, 70, Ypos)
        gfx.DrawString(objSplit(2), FontHead, Brushes.Black, 220, Ypos)
        gfx.DrawString(objSplit(3), FontHead, Brushes.Black, 270, Ypos)
        gfx.DrawString(objSplit(4), FontHead, Brushes.Black, 310, Ypos)
        gfx.DrawString(objSplit(5), FontHead, Brushes.Black, 370, Ypos)
        gfx.DrawString(objSplit(6), FontHead, Brushes.Black, 490, Ypos)

        ' Vertical borders are drawn to y=820 on every page, however few rows the page holds.
        gfx.DrawLine(Pens.Silver, 25, 10, 25, 820)
        gfx.DrawLine(Pens.Silver, 65, 10, 65, 820)
        gfx.DrawLine(Pens.Silver, 215, 10, 215, 820)
        gfx.DrawLine(Pens.Silver, 265, 10, 265, 820)
        gfx.DrawLine(Pens.Silver, 305, 10, 305, 820)
        gfx.DrawLine(Pens.Silver, 365, 10, 365, 820)
        gfx.DrawLine(Pens.Silver, 485, 10, 485, 820)
        gfx.DrawLine(Pens.Silver, 565, 10, 565, 820)

        ' Tracing the steps: the first row sits at Ypos 35 and each later row 15 lower. Row 53
        ' lands at 815, and row 54 would reach 830. That passes 820, so it moves to a new page at
        ' Ypos 35. Each page therefore holds 53 rows.
        For i = 0 To DataGridView1.Rows.Count - 1
            Ypos = Ypos + 15
            gfx.DrawLine(Pens.Silver, 25, Ypos - 10, 565, Ypos - 10)

            If Ypos >= 820 Then
                ' gfx still points at the old page here, so this line closes that page's table at
                ' y=820 before the switch.
                gfx.DrawLine(Pens.Silver, 25, Ypos - 10, 565, Ypos - 10)
                Ypos = 20
                page = Pdf.AddPage
                page.Size = PdfSharp.PageSize.A4
                gfx = XGraphics.FromPdfPage(page)
                gfx.DrawRectangle(Pens.Silver, 25, Ypos - 10, 540, 15)
                gfx.DrawString(objSplit(0), FontHead, Brushes.Black, 30, Ypos)
                gfx.DrawString(objSplit(1), FontHead, Brushes.Black, 70, Ypos)
                gfx.DrawString(objSplit(2), FontHead, Brushes.Black, 220, Ypos)
                gfx.DrawString(objSplit(3), FontHead, Brushes.Black, 270, Ypos)
                gfx.DrawString(objSplit(4), FontHead, Brushes.Black, 310, Ypos)
                gfx.DrawString(objSplit(5), FontHead, Brushes.Black, 370, Ypos)
                gfx.DrawString(objSplit(6), FontHead, Brushes.Black, 490, Ypos)
                gfx.DrawLine(Pens.Silver, 25, 10, 25, 820)
                gfx.DrawLine(Pens.Silver, 65, 10, 65, 820)
                gfx.DrawLine(Pens.Silver, 215, 10, 215, 820)
                gfx.DrawLine(Pens.Silver, 265, 10, 265, 820)
                gfx.DrawLine(Pens.Silver, 305, 10, 305, 820)
                gfx.DrawLine(Pens.Silver, 365, 10, 365, 820)
                gfx.DrawLine(Pens.Silver, 485, 10, 485, 820)
                gfx.DrawLine(Pens.Silver, 565, 10, 565, 820)
                ' After the header is redrawn at 20, the pending row is placed at 35 on the new
                ' page.
                Ypos = Ypos + 15
            End If
            ' Each column index picks a fixed x position that matches the header label above it.
            For intCount = 0 To DataGridView1.ColumnCount - 1
                If intCount = 0 Then
                    Xpos = 30
                    If DataGridView1.Rows(i).Cells(intCount).Value <> Nothing Then gfx.DrawString(DataGridView1.Rows(i).Cells(intCount).Value, Font, Brushes.Black, Xpos, Ypos)
                ElseIf intCount = 1 Then
                    Xpos = 70
                    If DataGridView1.Rows(i).Cells(intCount).Value <> Nothing Then gfx.DrawString(DataGridView1.Rows(i).Cells(intCount).Value, Font, Brushes.Black, Xpos, Ypos)
                ElseIf intCount = 2 Then
                    Xpos = 220
                    ' Age and gender are cut to their first 20 characters with Mid so they stay
                    ' inside their narrow columns.
                    If DataGridView1.Rows(i).Cells(intCount).Value <> Nothing Then gfx.DrawString(Mid(DataGridView1.Rows(i).Cells(intCount).Value, 1, 20), Font, Brushes.Black, Xpos, Ypos)
                ElseIf intCount = 3 Then
                    Xpos = 270
                    If DataGridView1.Rows(i).Cells(intCount).Value <> Nothing Then gfx.DrawString(Mid(DataGridView1.Rows(i).Cells(intCount).Value, 1, 20), Font, Brushes.Black, Xpos, Ypos)
                ElseIf intCount = 4 Then
                    Xpos = 310
                    ' Phone, email and location are drawn without the empty-value check used for
                    ' the first four columns.
                    gfx.DrawString(DataGridView1.Rows(i).Cells(intCount).Value, Font, Brushes.Black, Xpos, Ypos)
                ElseIf intCount = 5 Then
                    Xpos = 370
                    gfx.DrawString(DataGridView1.Rows(i).Cells(intCount).Value, Font, Brushes.Black, Xpos, Ypos)
                ElseIf intCount = 6 Then
                    Xpos = 490
                    gfx.DrawString(DataGridView1.Rows(i).Cells(intCount).Value, Font, Brushes.Black, Xpos, Ypos)
                End If
            Next intCount
        Next i
        ' The bottom border is drawn at y=820 on the last page, even when the rows end higher up.
        gfx.DrawLine(Pens.Silver, 25, 820, 565, 820)

        ' The file goes to the current user's desktop, named after both picker dates.
        Dim filename = My.Computer.FileSystem.SpecialDirectories.Desktop & "\Customer_Data " & Format(DtpFromDate.Value, "dd-MMMyyyy") & "-To-" & Format(DtpToDate.Value, "dd-MMM-yyyy") & ".pdf"

        Pdf.Save(filename)
        MsgBox("File Saved to - " + My.Computer.FileSystem.SpecialDirectories.Desktop)

    End Sub

    ''' <summary>
    ''' Builds the workbook in memory with EPPlus; the Using block disposes it whether or not the
    ''' user saves.
    ''' </summary>
    Private Sub btnXL_Click(sender As Object, e As EventArgs) Handles btnXL.Click
        Using xlPackage As New OfficeOpenXml.ExcelPackage
        xlPackage.Workbook.Properties.Author = "Contoso Systems"
        xlPackage.Workbook.Properties.Title = "EXPORTED Numbers"
        xlPackage.Workbook.Properties.Subject = "CONTOSO SYSTEMS"
        xlPackage.Workbook.Properties.Created = DateTime.Now

        Dim xlSheet As OfficeOpenXml.ExcelWorksheet = xlPackage.Workbook.Worksheets.Add("Numbers")
        Dim rowCount As Integer = DataGridView1.RowCount
        Dim i As Integer

        Dim fbd As New SaveFileDialog
        ' The pattern *.xls* lists both .xls and .xlsx files in the dialog.
        fbd.Filter = "Excel  File (*.xls)|*.xls*|All files (*.*)|*.*"
        fbd.Title = "SELECT EXCEL FILE NAME AND PATH"
        fbd.DefaultExt = "xlsx"
        fbd.FileName = "CUSTOMER DATA-" & Format(DtpFromDate.Value, "dd-MMM-yyyy") & "-" & Format(DtpToDate.Value, "dd-MMM-yyyy") & ".xlsx"

        If fbd.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' An OK with a blank name shows a message and writes nothing.
            If fbd.FileName <> "" Then

                xlSheet.Cells(1, 1).Value = "CUS_ID"
                xlSheet.Cells(1, 2).Value = "NAME"
                xlSheet.Cells(1, 3).Value = "AGE"
                xlSheet.Cells(1, 4).Value = "GENDER"
                xlSheet.Cells(1, 5).Value = "PHONE"
                xlSheet.Cells(1, 6).Value = "EMAIL"
                xlSheet.Cells(1, 7).Value = "LOCATION"

                xlSheet.Row(1).Style.Fill.PatternType = OfficeOpenXml.Style.ExcelFillStyle.Solid
                xlSheet.Row(1).Style.Fill.BackgroundColor.SetColor(Drawing.Color.Gray)

                xlSheet.Row(1).Style.Font.Bold = True

                ' Sheet row 1 holds the headers, so grid cell (column c, row r) goes to sheet cell
                ' (r+2, c+1); for example, grid (0,0) becomes A2.
                For i = 1 To rowCount

                    For J = 1 To 7
                        xlSheet.Cells(i + 1, J).Value = DataGridView1(J - 1, i - 1).Value.ToString()
                    Next
                Next
                xlSheet.Cells.AutoFitColumns()

                ' The test looks for "xlsx" anywhere in the path, not just at the end; otherwise
                ' ".xlsx" is appended, so "report.xls" is saved as "report.xls.xlsx".
                If fbd.FileName.Contains("xlsx") Then
                    Dim fi As New FileInfo(fbd.FileName)
                    xlPackage.SaveAs(fi)
                    MsgBox("Data Exported Successfully", MsgBoxStyle.Information)
                Else
                    Dim fi As New FileInfo(fbd.FileName + ".xlsx")
                    xlPackage.SaveAs(fi)
                    MsgBox("Data Exported Successfully", MsgBoxStyle.Information)
                End If


            Else
                MsgBox("No File Name Selected")
            End If
        End If
        End Using
    End Sub
End Class
