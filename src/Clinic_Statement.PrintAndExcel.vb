' Prints the statement grid page by page, exports it to an Excel workbook, saves a monthly opening
' balance to MySQL, and opens linked forms from the grid and a button. Printing and export both
' read the first eight grid columns and treat row back colours as row kinds: DimGray and AliceBlue
' rows come out bold and shaded, and Beige rows are also shaded in the workbook. The
' opening-balance button works as a two-step toggle: the first click unlocks the text box and the
' second click writes the value. The HasOpening flag decides whether that write is an UPDATE or an
' INSERT.
Imports MySql.Data.MySqlClient
Imports Spire.Barcode
Imports System.Drawing.Printing
Partial Public Class Clinic_Statement
    Inherits System.Windows.Forms.Form

    Friend WithEvents BtnPrint As System.Windows.Forms.Button
    Friend WithEvents btnOpBalance As System.Windows.Forms.Button
    Friend WithEvents TxtOpBalance As System.Windows.Forms.TextBox

    ''' <summary>
    ''' True once an opening-balance row is known to exist; a successful save sets it, so a later
    ''' save for the same month updates instead of inserting.
    ''' </summary>
    Private HasOpening As Boolean
    ''' <summary>
    ''' Font family and size used to build the per-row print font; they must hold a usable family
    ''' and a positive size before printing starts.
    ''' </summary>
    Private FontName As String
    Private FontSize As Integer
    ''' <summary>
    ''' Holds the font for the row being printed; the previous one is disposed before each
    ''' replacement, so only one is alive at a time.
    ''' </summary>
    Private pFont As Font
    ''' <summary>
    ''' Incremented once per PrintPage call, so it counts pages printed since it was last cleared.
    ''' </summary>
    Private PageNumber As Integer

    ''' <summary>
    ''' Draws one page per call. Rows resume from x, so x must point at the first row to print when
    ''' a job starts. Each row adds 18 to yPos before drawing, starting from 40, so the first row
    ''' sits at 58. The row that would reach 1020 is left for the next page: 40 + 18 × 55 = 1030,
    ''' which means 54 rows fit on a page.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage

        PageNumber += 1
        yPos = 40

        Dim rec As Rectangle

        For I = x To DataGridView1.Rows.Count - 1
            yPos += 18

            ' On overflow the current row index is saved in x and the handler returns without
            ' drawing it, so the next page starts with that same row.
            If yPos >= 1020 Then

                x = I
                e.HasMorePages = True
                Return
            Else
                ' Cleared on each drawn row, so when the loop ends normally the job stops. With no
                ' rows the flag keeps its default of False.
                e.HasMorePages = False
            End If

            If pFont IsNot Nothing Then pFont.Dispose()

            ' DimGray rows are drawn bold on a DimGray band. The band starts 2 pixels above the
            ' text so the 18-pixel frame encloses the glyphs.
            If DataGridView1.Rows(I).DefaultCellStyle.BackColor = Color.DimGray Then
                pFont = New Font(FontName, FontSize, FontStyle.Bold)
                rec = New Rectangle(20, CInt(yPos - 2), 740, 18)

                e.Graphics.FillRectangle(Brushes.DimGray, rec)
                e.Graphics.DrawRectangle(Pens.Black, 20, yPos - 2, 740, 18)

            ElseIf DataGridView1.Rows(I).DefaultCellStyle.BackColor = Color.AliceBlue Then
                pFont = New Font(FontName, FontSize, FontStyle.Bold)
                rec = New Rectangle(20, CInt(yPos - 2), 740, 18)

                e.Graphics.FillRectangle(Brushes.AliceBlue, rec)
                e.Graphics.DrawRectangle(Pens.Black, 20, yPos - 2, 740, 18)
            Else
                ' Ordinary rows get a regular-weight font and only the outline frame, with no
                ' fill.
                pFont = New Font(FontName, FontSize)

                e.Graphics.DrawRectangle(Pens.Black, 20, yPos - 2, 740, 18)
            End If

            ' Columns past index 7 are not printed. Columns 0 to 3 are left-aligned at fixed x
            ' positions, and columns 4 to 7 are right-aligned.
            For J = 0 To DataGridView1.ColumnCount - 1

                If (J = 0) Then
                    xPos = 40

                    e.Graphics.DrawString(DataGridView1.Rows(I).Cells(J).Value, pFont, Brushes.Black, xPos, yPos)

                ElseIf J = 1 Then
                    xPos = 120
                    e.Graphics.DrawString(DataGridView1.Rows(I).Cells(J).Value, pFont, Brushes.Black, xPos, yPos)

                ElseIf J = 2 Then
                    xPos = 190
                    ' Column 2 is cut to its first 20 characters, and column 3 to 15, so long text
                    ' stays inside the gap before the next column.
                    e.Graphics.DrawString(Mid(DataGridView1.Rows(I).Cells(J).Value, 1, 20), pFont, Brushes.Black, xPos, yPos)

                ElseIf J = 3 Then
                    xPos = 340
                    e.Graphics.DrawString(Mid(DataGridView1.Rows(I).Cells(J).Value, 1, 15), pFont, Brushes.Black, xPos, yPos)

                ElseIf J = 4 Then
                    ' Right alignment works by subtracting the measured text width from the
                    ' column's right edge. For example, "1,250.50" measuring 50 pixels is drawn
                    ' from x 480 so it ends at 530.
                    xPos = 530
                    ' Only values that Val reads as greater than zero are reformatted with two
                    ' decimals. Zero, negative or non-numeric text is drawn as stored, still
                    ' right-aligned.
                    If Val(DataGridView1.Rows(I).Cells(J).Value) > 0 Then
                        e.Graphics.DrawString(FormatNumber(Val(DataGridView1.Rows(I).Cells(J).Value), 2), pFont, Brushes.Black, xPos - e.Graphics.MeasureString(FormatNumber(Val(DataGridView1.Rows(I).Cells(J).Value), 2), pFont).Width, yPos)
                    Else
                        e.Graphics.DrawString(DataGridView1.Rows(I).Cells(J).Value, pFont, Brushes.Black, xPos - e.Graphics.MeasureString(DataGridView1.Rows(I).Cells(J).Value, pFont).Width, yPos)

                    End If
                ElseIf J = 5 Then
                    xPos = 600
                    If Val(DataGridView1.Rows(I).Cells(J).Value) > 0 Then
                        e.Graphics.DrawString(FormatNumber(Val(DataGridView1.Rows(I).Cells(J).Value), 2), pFont, Brushes.Black, xPos - e.Graphics.MeasureString(FormatNumber(Val(DataGridView1.Rows(I).Cells(J).Value), 2), pFont).Width, yPos)
                    Else
                        e.Graphics.DrawString(DataGridView1.Rows(I).Cells(J).Value, pFont, Brushes.Black, xPos - e.Graphics.MeasureString(DataGridView1.Rows(I).Cells(J).Value, pFont).Width, yPos)

                    End If
                ElseIf J = 6 Then
                    xPos = 680
                    If Val(DataGridView1.Rows(I).Cells(J).Value) > 0 Then
                        e.Graphics.DrawString(FormatNumber(Val(DataGridView1.Rows(I).Cells(J).Value), 2), pFont, Brushes.Black, xPos - e.Graphics.MeasureString(FormatNumber(Val(DataGridView1.Rows(I).Cells(J).Value), 2), pFont).Width, yPos)
                    Else
                        e.Graphics.DrawString(DataGridView1.Rows(I).Cells(J).Value, pFont, Brushes.Black, xPos - e.Graphics.MeasureString(DataGridView1.Rows(I).Cells(J).Value, pFont).Width, yPos)

                    End If
                ElseIf J = 7 Then
                    xPos = 760
                    If Val(DataGridView1.Rows(I).Cells(J).Value) > 0 Then
                        e.Graphics.DrawString(FormatNumber(Val(DataGridView1.Rows(I).Cells(J).Value), 2), pFont, Brushes.Black, xPos - e.Graphics.MeasureString(FormatNumber(Val(DataGridView1.Rows(I).Cells(J).Value), 2), pFont).Width, yPos)
                    Else
                        e.Graphics.DrawString(DataGridView1.Rows(I).Cells(J).Value, pFont, Brushes.Black, xPos - e.Graphics.MeasureString(DataGridView1.Rows(I).Cells(J).Value, pFont).Width, yPos)

                    End If
                End If
            Next
        Next

    End Sub

    ''' <summary>
    ''' Opens the bill detail form only for a double-click on column 1 whose value reads as a
    ''' positive number, and only while the detailed checkbox is ticked.
    ''' </summary>
    Private Sub DataGridView1_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView1.CellDoubleClick
        If (DataGridView1.CurrentCell.ColumnIndex = 1) And Val(DataGridView1.CurrentCell.Value) > 0 _
            Then
            If chkDetailed.Checked Then
                Clinic_Billdetails.MdiParent = mdiform
                Clinic_Billdetails.Show()
                Clinic_Billdetails.BringToFront()
                ' The bill number is copied into the form's text box after the form is shown and
                ' brought to the front.
                Clinic_Billdetails.TxtBill.Text = DataGridView1.CurrentCell.Value
            End If


        End If
    End Sub

    Private Sub btnXL_Click(sender As Object, e As EventArgs) Handles btnXL.Click

        ' The package is built entirely in memory. The Using block disposes it on every path,
        ' including a cancelled dialog, and nothing is written until SaveAs.
        Using excelPackage As New OfficeOpenXml.ExcelPackage

        With excelPackage.Workbook.Properties
            .Author = "Northwind Labware"
            .Title = "EXPORTED Numbers"
            .Subject = "NORTHWIND LABWARE"
            .Created = Date.Now
        End With

        Dim worksheet As OfficeOpenXml.ExcelWorksheet = excelPackage.Workbook.Worksheets.Add("Numbers")

        Dim saveFile As New SaveFileDialog()
        saveFile.Filter = "Excel  File (*.xls)|*.xls*|All files (*.*)|*.*"
        saveFile.Title = "SELECT EXCEL FILE NAME AND PATH"
        saveFile.DefaultExt = "xlsx"
        ' The suggested file name joins the type, the party and the date in dd-MMM-yyyy form. When
        ' the from and to dates differ, both dates are added, joined by a hyphen.
        If DtpFromDate.Value = DtpToDate.Value Then
            saveFile.FileName = cboType.Text & "-" & cboParty.Text & "-" & Format(DtpFromDate.Value, "dd-MMM-yyyy") & ".xlsx"
        Else
            saveFile.FileName = cboType.Text & "-" & cboParty.Text & "-" & Format(DtpFromDate.Value, "dd-MMM-yyyy") & "-" & Format(DtpToDate.Value, "dd-MMM-yyyy") & ".xlsx"


        End If

        If saveFile.ShowDialog() = DialogResult.OK Then

            If saveFile.FileName <> "" Then
                ' Grid row i maps to worksheet row i + 1 because worksheet rows and columns count
                ' from 1. The grid's column j likewise goes to worksheet column j + 1.
                For i = 0 To DataGridView1.RowCount - 1
                    ' DimGray rows are exported with a LightGray fill and bold text, AliceBlue
                    ' rows keep their colour and are bold, and Beige rows keep their fill without
                    ' bold.
                    If DataGridView1.Rows(i).DefaultCellStyle.BackColor = Color.DimGray Then
                        worksheet.Row(i + 1).Style.Fill.PatternType = OfficeOpenXml.Style.ExcelFillStyle.Solid
                        worksheet.Row(i + 1).Style.Fill.BackgroundColor.SetColor(Color.LightGray)
                        worksheet.Row(i + 1).Style.Font.Bold = True
                    ElseIf DataGridView1.Rows(i).DefaultCellStyle.BackColor = Color.AliceBlue Then
                        worksheet.Row(i + 1).Style.Fill.PatternType = OfficeOpenXml.Style.ExcelFillStyle.Solid
                        worksheet.Row(i + 1).Style.Fill.BackgroundColor.SetColor(Color.AliceBlue)
                        worksheet.Row(i + 1).Style.Font.Bold = True
                    ElseIf DataGridView1.Rows(i).DefaultCellStyle.BackColor = Color.Beige Then
                        worksheet.Row(i + 1).Style.Fill.PatternType = OfficeOpenXml.Style.ExcelFillStyle.Solid
                        worksheet.Row(i + 1).Style.Fill.BackgroundColor.SetColor(Color.Beige)

                    End If
                    ' Column 0 is always written as text. Empty (Nothing) cells are skipped and
                    ' leave the worksheet cell blank.
                    If Not IsNothing(DataGridView1.Item(0, i).Value) Then
                        worksheet.Cells(i + 1, 1).Value = DataGridView1.Item(0, i).Value.ToString()
                    End If
                    If Not IsNothing(DataGridView1.Item(1, i).Value) Then
                        ' A value whose text contains ".00" is stored as a number through Val with
                        ' a "0.00" format, so "450.00" becomes 450 shown as 450.00. Any other
                        ' value is stored as text.
                        If DataGridView1.Item(1, i).Value.ToString.Contains(".00") Then
                            worksheet.Cells(i + 1, 2).Value = Val(DataGridView1.Item(1, i).Value)
                            worksheet.Cells(i + 1, 2).Style.Numberformat.Format = "0.00"
                        Else
                            worksheet.Cells(i + 1, 2).Value = DataGridView1.Item(1, i).Value.ToString
                        End If
                    End If
                    If Not IsNothing(DataGridView1.Item(2, i).Value) Then
                        If DataGridView1.Item(2, i).Value.ToString.Contains(".00") Then
                            worksheet.Cells(i + 1, 3).Value = Val(DataGridView1.Item(2, i).Value)
                            worksheet.Cells(i + 1, 3).Style.Numberformat.Format = "0.00"
                        Else
                            worksheet.Cells(i + 1, 3).Value = DataGridView1.Item(2, i).Value.ToString
                        End If
                    End If
                    If Not IsNothing(DataGridView1.Item(3, i).Value) Then
                        If DataGridView1.Item(3, i).Value.ToString.Contains(".00") Then
                            worksheet.Cells(i + 1, 4).Value = Val(DataGridView1.Item(3, i).Value)
                            worksheet.Cells(i + 1, 4).Style.Numberformat.Format = "0.00"
                        Else
                            worksheet.Cells(i + 1, 4).Value = DataGridView1.Item(3, i).Value.ToString
                        End If
                    End If
                    If Not IsNothing(DataGridView1.Item(4, i).Value) Then
                        If DataGridView1.Item(4, i).Value.ToString.Contains(".00") Then
                            worksheet.Cells(i + 1, 5).Value = Val(DataGridView1.Item(4, i).Value)
                            worksheet.Cells(i + 1, 5).Style.Numberformat.Format = "0.00"
                        Else
                            worksheet.Cells(i + 1, 5).Value = DataGridView1.Item(4, i).Value.ToString
                        End If
                    End If
                    If Not IsNothing(DataGridView1.Item(5, i).Value) Then

                        If DataGridView1.Item(5, i).Value.ToString.Contains(".00") Then
                            worksheet.Cells(i + 1, 6).Value = Val(DataGridView1.Item(5, i).Value)
                            worksheet.Cells(i + 1, 6).Style.Numberformat.Format = "0.00"
                        Else
                            worksheet.Cells(i + 1, 6).Value = DataGridView1.Item(5, i).Value.ToString
                        End If
                    End If
                    If Not IsNothing(DataGridView1.Item(6, i).Value) Then

                        If DataGridView1.Item(6, i).Value.ToString.Contains(".00") Then
                            worksheet.Cells(i + 1, 7).Value = Val(DataGridView1.Item(6, i).Value)
                            worksheet.Cells(i + 1, 7).Style.Numberformat.Format = "0.00"
                        Else
                            worksheet.Cells(i + 1, 7).Value = DataGridView1.Item(6, i).Value.ToString
                        End If
                    End If
                    If Not IsNothing(DataGridView1.Item(7, i).Value) Then

                        If DataGridView1.Item(7, i).Value.ToString.Contains(".00") Then
                            worksheet.Cells(i + 1, 8).Value = Val(DataGridView1.Item(7, i).Value)
                            worksheet.Cells(i + 1, 8).Style.Numberformat.Format = "0.00"
                        Else
                            worksheet.Cells(i + 1, 8).Value = DataGridView1.Item(7, i).Value.ToString
                        End If
                    End If
                Next
                ' Column widths are fitted after every row is written, so they reflect the longest
                ' content exported.
                worksheet.Cells.AutoFitColumns()
                ' When the chosen name does not contain "xlsx", that extension is appended before
                ' saving. Action 127 is then logged only after SaveAs returns.
                If (saveFile.FileName.Contains("xlsx") = True) Then
                    Dim P As New System.IO.FileInfo(saveFile.FileName)
                    excelPackage.SaveAs(P)
                    mdiform.UpdateLog(Mid(mdiform.Technician, 1, 10), mdiform.TechID, 127)
                    MsgBox("Data Exported Successfully", MsgBoxStyle.Information)
                Else
                    Dim P As New System.IO.FileInfo(saveFile.FileName & ".xlsx")
                    excelPackage.SaveAs(P)
                    mdiform.UpdateLog(Mid(mdiform.Technician, 1, 10), mdiform.TechID, 127)
                    MsgBox("Data Exported Successfully", MsgBoxStyle.Information)
                End If
            Else
                MsgBox("No File Name Selected")
            End If
        End If
        End Using

    End Sub


    Private Sub btnOpBalance_Click(sender As Object, e As EventArgs) Handles btnOpBalance.Click
        ' The opening balance is keyed to the first day of the from-date's month. The month is not
        ' zero-padded, so March gives year-3-01.
        Dim Bdate As String = DtpFromDate.Value.Year & "-" & DtpFromDate.Value.Month & "-01"
        Dim Amount As String
        ' The first click only unlocks the box and relabels the button. The save happens on the
        ' next click, when the label reads "SAVE Opening".
        If btnOpBalance.Text = "EDIT Opening" Then
            btnOpBalance.Text = "SAVE Opening"
            TxtOpBalance.ReadOnly = False
        Else
            If HasOpening = True Then
                ' The table lives in the schema named by the client ID. LIMIT 1 caps the update at
                ' one row for that month's date.
                Query = "UPDATE `" & mdiform.ClientID & "`.`clinic_opbalance` set `Amount` = @Amount WHERE `Date` = @Date Limit 1;"
                ' On the update path the box text is sent without a numeric check. Action 130 is
                ' logged before the statement runs, whatever its outcome.
                Amount = TxtOpBalance.Text
                mdiform.UpdateLog(Mid(mdiform.Technician, 1, 10), mdiform.TechID, 130)
            Else
                Query = "INSERT INTO  `" & mdiform.ClientID & "`.`clinic_opbalance`(`Date`,`Amount`)VALUES(@Date,@Amount)"
                ' Non-numeric text is refused here and the box stays in edit mode. Str puts a
                ' leading space before a positive value, for example 250 becomes " 250".
                Dim OpAmount As Decimal
                If Not Decimal.TryParse(TxtOpBalance.Text, OpAmount) Then
                    MsgBox("Enter a valid amount", MsgBoxStyle.OkOnly)
                    Return
                End If
                Amount = Str(OpAmount)
                ' Action 129 is logged for the insert path, likewise before execution.
                mdiform.UpdateLog(Mid(mdiform.Technician, 1, 10), mdiform.TechID, 129)
            End If
            Try
                cn.Open()
                Dim cmd As New MySqlCommand(Query, cn)
                cmd.Parameters.AddWithValue("@Amount", Amount)
                cmd.Parameters.AddWithValue("@Date", Bdate)
                Dim RowsAffected As Integer = cmd.ExecuteNonQuery()

                ' Zero affected rows is reported as not updated and leaves HasOpening unchanged.
                ' An update that matches no date row ends here too.
                If RowsAffected > 0 Then
                    HasOpening = True
                    BtnPrint.Focus()
                    MsgBox("Opening Balance is Successfully Updated", MsgBoxStyle.Information)
                Else
                    MsgBox("Record is not Updated", MsgBoxStyle.OkOnly)
                End If
                cn.Close()
            Catch myerror As MySql.Data.MySqlClient.MySqlException
                MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)
            Finally
                cn.Dispose()
            End Try
            ' Edit mode is ended after any save attempt, including a failed one. Only the
            ' invalid-amount return above leaves the box unlocked.
            btnOpBalance.Text = "EDIT Opening"
            TxtOpBalance.ReadOnly = True
        End If
    End Sub


    ''' <summary>
    ''' Restores the note-count form to the normal window state before showing it, so a minimised
    ''' instance becomes visible, then logs action 192.
    ''' </summary>
    Private Sub btnCount_Click(sender As Object, e As EventArgs) Handles btnCount.Click
        Dim form = NoteCount
        form.WindowState = FormWindowState.Normal
        form.Show()
        form.BringToFront()

        mdiform.UpdateLog(Mid(mdiform.Technician, 1, 10), mdiform.TechID, 192)
    End Sub
End Class
