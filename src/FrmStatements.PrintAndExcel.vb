' Prints, exports to Excel and edits the opening balance for the statement rows shown in
' DataGridView1. Printing walks the grid from the shared row index x, and keeps x, yPos, xPos,
' pFont and PageNumber between PrintPage calls so that each new page resumes at the first row left
' unprinted. The Excel export copies the same eight grid columns into an EPPlus worksheet,
' carrying row colours across and storing cells that contain ".00" as numbers. The opening-balance
' button switches between an edit state and a save state, and HasOpening decides whether a save
' updates or inserts the month's row. Double-clicking a positive value in column 1 opens FrmBill,
' and btnCount brings up NoteCount.
Imports System.Drawing.Printing
Imports System.IO
Imports System.Data.SqlClient
Imports OfficeOpenXml
Imports OfficeOpenXml.Style
Imports MySql.Data.MySqlClient
Imports Spire.Barcode
Partial Public Class FrmStatements
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' True once an opbalance row is known to exist for the month; it chooses UPDATE over INSERT on
    ''' save and is set after any save that changes a row.
    ''' </summary>
    Dim HasOpening As Boolean
    ''' <summary>
    ''' Face name and size used to build pFont again for every printed row.
    ''' </summary>
    Dim FontName As String
    Dim FontSize As Integer
    ''' <summary>
    ''' Font for the row being printed; PrintPage disposes it and creates a new one for each row.
    ''' </summary>
    Dim pFont As Font
    ''' <summary>
    ''' Counts the pages of the current print job, going up by one at the start of each PrintPage
    ''' call.
    ''' </summary>
    Dim PageNumber As Integer

    Friend WithEvents BtnPrint As System.Windows.Forms.Button
    Friend WithEvents chkDetailed As System.Windows.Forms.CheckBox
    Friend WithEvents btnOpBalance As System.Windows.Forms.Button
    Friend WithEvents TxtOpBalance As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Draws one page of grid rows starting at row x. yPos starts at 40 and grows by 18 before each
    ''' row, so the first row lands at 58 and the k-th row on a page at 58 + 18k. The last row that
    ''' fits is k = 53 (yPos 1012), which gives 54 rows per page. x must hold the first row to print
    ''' when the job starts.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        Dim j As Integer
        Dim rect As Rectangle

        PageNumber += 1
        yPos = 40

        For i = x To DataGridView1.Rows.Count - 1
            yPos += 18

            ' The row that reaches 1020 gets no text or box on this page; x keeps its index, so
            ' the next page starts with that row.
            If yPos >= 1020.0F Then

                x = i
                e.HasMorePages = True
                Return
            Else
                ' Set to False for every row drawn, so it stays False when the loop runs out of
                ' rows and the job ends. If x is already past the last row, the page prints empty.
                e.HasMorePages = False
            End If

            ' Only one Font is alive at a time; the one from the previous row or page is released
            ' before a new one is made.
            If pFont IsNot Nothing Then pFont.Dispose()

            ' Row background colours set on the grid decide the print style. DimGray and AliceBlue
            ' rows are bold and filled with their colour, and every other row gets only the
            ' outline. Each box runs from x 20 to 760, 18 high, starting 2 points above the text.
            If DataGridView1.Rows(i).DefaultCellStyle.BackColor = Color.DimGray Then
                pFont = New Font(FontName, FontSize, FontStyle.Bold)
                rect = New Rectangle(20, CInt(yPos - 2.0F), 740, 18)
                e.Graphics.FillRectangle(Brushes.DimGray, rect)
                e.Graphics.DrawRectangle(Pens.Black, 20.0F, (yPos - 2.0F), 740.0F, (18.0F))


            ElseIf DataGridView1.Rows(i).DefaultCellStyle.BackColor = Color.AliceBlue Then
                pFont = New Font(FontName, FontSize, FontStyle.Bold)
                rect = New Rectangle(20, CInt(yPos - 2.0F), 740, 18)
                e.Graphics.FillRectangle(Brushes.AliceBlue, rect)
                e.Graphics.DrawRectangle(Pens.Black, 20.0F, (yPos - 2.0F), 740.0F, (18.0F))
            Else
                pFont = New Font(FontName, FontSize)
                e.Graphics.DrawRectangle(Pens.Black, 20.0F, (yPos - 2.0F), 740.0F, (18.0F))
            End If

            ' Columns 0 to 3 are left-aligned at 40, 120, 190 and 340. Column 2 is cut to 20
            ' characters and column 3 to 15 so they don't run into the next column. Columns past 7
            ' are not printed.
            For j = 0 To DataGridView1.ColumnCount - 1

                If j = 0 Then
                    xPos = 40.0F
                    e.Graphics.DrawString(CType(DataGridView1.Rows(i).Cells(j).Value(), String), pFont, Brushes.Black, xPos, yPos)

                ElseIf j = 1 Then
                    xPos = 120.0F
                    e.Graphics.DrawString(CType(DataGridView1.Rows(i).Cells(j).Value(), String), pFont, Brushes.Black, xPos, yPos)
                ElseIf j = 2 Then
                    xPos = 190.0F
                    e.Graphics.DrawString(Mid(CType(DataGridView1.Rows(i).Cells(j).Value(), String), 1, 20), pFont, Brushes.Black, xPos, yPos)
                ElseIf j = 3 Then
                    xPos = 340.0F
                    e.Graphics.DrawString(Mid(CType(DataGridView1.Rows(i).Cells(j).Value(), String), 1, 15), pFont, Brushes.Black, xPos, yPos)
                ElseIf j = 4 Then
                    ' Columns 4 to 7 are right-aligned by subtracting the measured text width, so
                    ' their text ends at 530, 600, 680 and 760.
                    xPos = 530.0F

                    ' Positive values are reformatted with two decimals and regional grouping; for
                    ' example 1234.5 becomes "1,234.50" where the comma is the group separator.
                    ' Zero, negative or non-numeric cells are printed as stored.
                    If Val(DataGridView1.Rows(i).Cells(j).Value) > 0 Then
                        e.Graphics.DrawString(FormatNumber(Val(DataGridView1.Rows(i).Cells(j).Value), 2, , , ), pFont, Brushes.Black, xPos - ((e.Graphics.MeasureString(FormatNumber(Val(DataGridView1.Rows(i).Cells(j).Value), 2, , , ), pFont)).Width), yPos)
                    Else
                        e.Graphics.DrawString(CType(DataGridView1.Rows(i).Cells(j).Value(), String), pFont, Brushes.Black, xPos - ((e.Graphics.MeasureString(CType(DataGridView1.Rows(i).Cells(j).Value(), String), pFont)).Width), yPos)
                    End If
                ElseIf j = 5 Then
                    xPos = 600.0F

                    If Val(DataGridView1.Rows(i).Cells(j).Value) > 0 Then
                        e.Graphics.DrawString(FormatNumber(Val(DataGridView1.Rows(i).Cells(j).Value), 2, , , ), pFont, Brushes.Black, xPos - ((e.Graphics.MeasureString(FormatNumber(Val(DataGridView1.Rows(i).Cells(j).Value), 2, , , ), pFont)).Width), yPos)
                    Else
                        e.Graphics.DrawString(CType(DataGridView1.Rows(i).Cells(j).Value(), String), pFont, Brushes.Black, xPos - ((e.Graphics.MeasureString(CType(DataGridView1.Rows(i).Cells(j).Value(), String), pFont)).Width), yPos)
                    End If
                ElseIf j = 6 Then
                    xPos = 680.0F


                    If Val(DataGridView1.Rows(i).Cells(j).Value) > 0 Then
                        e.Graphics.DrawString(FormatNumber(Val(DataGridView1.Rows(i).Cells(j).Value), 2, , , ), pFont, Brushes.Black, xPos - ((e.Graphics.MeasureString(FormatNumber(Val(DataGridView1.Rows(i).Cells(j).Value), 2, , , ), pFont)).Width), yPos)
                    Else
                        e.Graphics.DrawString(CType(DataGridView1.Rows(i).Cells(j).Value(), String), pFont, Brushes.Black, xPos - ((e.Graphics.MeasureString(CType(DataGridView1.Rows(i).Cells(j).Value(), String), pFont)).Width), yPos)
                    End If
                ElseIf j = 7 Then
                    xPos = 760.0F
                    If Val(DataGridView1.Rows(i).Cells(j).Value) > 0 Then
                        e.Graphics.DrawString(FormatNumber(Val(DataGridView1.Rows(i).Cells(j).Value), 2, , , ), pFont, Brushes.Black, xPos - ((e.Graphics.MeasureString(FormatNumber(Val(DataGridView1.Rows(i).Cells(j).Value), 2, , , ), pFont)).Width), yPos)
                    Else
                        e.Graphics.DrawString(CType(DataGridView1.Rows(i).Cells(j).Value(), String), pFont, Brushes.Black, xPos - ((e.Graphics.MeasureString(CType(DataGridView1.Rows(i).Cells(j).Value(), String), pFont)).Width), yPos)
                    End If

                End If
            Next j

        Next i
    End Sub
    ''' <summary>
    ''' Acts only on column 1 when Val of the cell is above zero and the detailed view is ticked. It
    ''' opens FrmBill inside the MDI parent and then writes the cell value into its TxtBill box.
    ''' </summary>
    Private Sub DataGridView1_CellDoubleClick(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellDoubleClick
        If DataGridView1.CurrentCell.ColumnIndex = 1 And Val(DataGridView1.CurrentCell.Value) > 0 Then
            If chkDetailed.Checked = True Then
                FrmBill.MdiParent = mdiform
                FrmBill.Show()
                FrmBill.BringToFront()
                FrmBill.TxtBill.Text = DataGridView1.CurrentCell.Value
            End If
        End If

    End Sub
    ''' <summary>
    ''' The package sits in a Using block, so it is released whether the user saves, cancels or
    ''' leaves the name blank. Grid row i goes to worksheet row i + 1 because EPPlus rows and
    ''' columns start at 1.
    ''' </summary>
    Private Sub btnXL_Click(sender As System.Object, e As System.EventArgs) Handles btnXL.Click
        Using pck As New OfficeOpenXml.ExcelPackage
        With pck.Workbook.Properties
            .Author = "Contoso Labs"
            .Title = "EXPORTED Numbers"
            .Subject = "CONTOSO LABS"
            .Created = DateTime.Now
        End With
        Dim ws As ExcelWorksheet
        Dim fd As SaveFileDialog
        ws = pck.Workbook.Worksheets.Add("Salary Slip")
        fd = New SaveFileDialog

        fd.Filter = "Excel  File (*.xls)|*.xls*|All files (*.*)|*.*"

        fd.Title = "SELECT EXCEL FILE NAME AND PATH"

        ''Set default extension name
        fd.DefaultExt = "xlsx"

        ' The suggested file name is type-party-fromdate, with "-todate" added only when the two
        ' pickers differ.
        If DtpFromDate.Value = DtpToDate.Value Then
            fd.FileName = cboType.Text & "-" & cboParty.Text & "-" & Format(DtpFromDate.Value, "dd-MMM-yyyy") & ".xlsx"
        Else
            fd.FileName = cboType.Text & "-" & cboParty.Text & "-" & Format(DtpFromDate.Value, "dd-MMM-yyyy") & "-" & Format(DtpToDate.Value, "dd-MMM-yyyy") & ".xlsx"
        End If

        If fd.ShowDialog() = Windows.Forms.DialogResult.OK Then
            If Not fd.FileName = "" Then
                For i = 0 To DataGridView1.RowCount - 1

                    ' DimGray rows are written as LightGray fills, while AliceBlue and Beige keep
                    ' their colour. Only the first two are made bold.
                    If DataGridView1.Rows(i).DefaultCellStyle.BackColor = Color.DimGray Then
                        ws.Row(i + 1).Style.Fill.PatternType = ExcelFillStyle.Solid
                        ws.Row(i + 1).Style.Fill.BackgroundColor.SetColor(Color.LightGray)
                        ws.Row(i + 1).Style.Font.Bold = True
                    ElseIf DataGridView1.Rows(i).DefaultCellStyle.BackColor = Color.AliceBlue Then
                        ws.Row(i + 1).Style.Fill.PatternType = ExcelFillStyle.Solid
                        ws.Row(i + 1).Style.Fill.BackgroundColor.SetColor(Color.AliceBlue)
                        ws.Row(i + 1).Style.Font.Bold = True
                    ElseIf DataGridView1.Rows(i).DefaultCellStyle.BackColor = Color.Beige Then
                        ws.Row(i + 1).Style.Fill.PatternType = ExcelFillStyle.Solid
                        ws.Row(i + 1).Style.Fill.BackgroundColor.SetColor(Color.Beige)
                    End If
                    ' Null cells are skipped and leave the sheet cell empty. Column 0 is always
                    ' written as text.
                    If Not IsNothing(DataGridView1.Item(0, i).Value) Then
                        ws.Cells(i + 1, 1).Value = (DataGridView1.Item(0, i).Value.ToString())
                    End If
                    If Not IsNothing(DataGridView1.Item(1, i).Value) Then
                        ' Text containing ".00" is stored as a number shown with two decimals, so
                        ' "1500.00" becomes the number 1500 displayed as 1500.00. Any other text,
                        ' including other decimals, is kept as a string.
                        If DataGridView1.Item(1, i).Value.ToString.Contains(".00") Then
                            ws.Cells(i + 1, 2).Value = (Val(DataGridView1.Item(1, i).Value))
                            ws.Cells(i + 1, 2).Style.Numberformat.Format = "0.00"
                        Else
                            ws.Cells(i + 1, 2).Value = (DataGridView1.Item(1, i).Value.ToString())
                        End If
                    End If
                    If Not IsNothing(DataGridView1.Item(2, i).Value) Then
                        If DataGridView1.Item(2, i).Value.ToString.Contains(".00") Then
                            ws.Cells(i + 1, 3).Value = (Val(DataGridView1.Item(2, i).Value))
                            ws.Cells(i + 1, 3).Style.Numberformat.Format = "0.00"

                        Else
                            ws.Cells(i + 1, 3).Value = (DataGridView1.Item(2, i).Value.ToString())
                        End If
                    End If
                    If Not IsNothing(DataGridView1.Item(3, i).Value) Then
                        If DataGridView1.Item(3, i).Value.ToString.Contains(".00") Then
                            ws.Cells(i + 1, 4).Value = (Val(DataGridView1.Item(3, i).Value))
                            ws.Cells(i + 1, 4).Style.Numberformat.Format = "0.00"

                        Else
                            ws.Cells(i + 1, 4).Value = (DataGridView1.Item(3, i).Value.ToString())
                        End If
                    End If
                    If Not IsNothing(DataGridView1.Item(4, i).Value) Then
                        If DataGridView1.Item(4, i).Value.ToString.Contains(".00") Then
                            ws.Cells(i + 1, 5).Value = (Val(DataGridView1.Item(4, i).Value))
                            ws.Cells(i + 1, 5).Style.Numberformat.Format = "0.00"
                        Else
                            ws.Cells(i + 1, 5).Value = (DataGridView1.Item(4, i).Value.ToString())
                        End If
                    End If
                    If Not IsNothing(DataGridView1.Item(5, i).Value) Then
                        If DataGridView1.Item(5, i).Value.ToString.Contains(".00") Then
                            ws.Cells(i + 1, 6).Value = (Val(DataGridView1.Item(5, i).Value))
                            ws.Cells(i + 1, 6).Style.Numberformat.Format = "0.00"
                        Else
                            ws.Cells(i + 1, 6).Value = (DataGridView1.Item(5, i).Value.ToString())
                        End If
                    End If
                    If Not IsNothing(DataGridView1.Item(6, i).Value) Then
                        If DataGridView1.Item(6, i).Value.ToString.Contains(".00") Then
                            ws.Cells(i + 1, 7).Value = (Val(DataGridView1.Item(6, i).Value))
                            ws.Cells(i + 1, 7).Style.Numberformat.Format = "0.00"
                        Else
                            ws.Cells(i + 1, 7).Value = (DataGridView1.Item(6, i).Value.ToString())
                        End If
                    End If
                    If Not IsNothing(DataGridView1.Item(7, i).Value) Then
                        If DataGridView1.Item(7, i).Value.ToString.Contains(".00") Then
                            ws.Cells(i + 1, 8).Value = (Val(DataGridView1.Item(7, i).Value))
                            ws.Cells(i + 1, 8).Style.Numberformat.Format = "0.00"
                        Else
                            ws.Cells(i + 1, 8).Value = (DataGridView1.Item(7, i).Value.ToString())
                        End If
                    End If
                Next i
                ' Runs after all rows are written, so column widths fit the full contents.
                ws.Cells.AutoFitColumns()
                ' A name that does not contain "xlsx" gets ".xlsx" added, so "report.xls" is saved
                ' as "report.xls.xlsx".
                If fd.FileName.Contains("xlsx") Then
                    Dim fi = New FileInfo(fd.FileName)
                    pck.SaveAs(fi)
                    MsgBox("Data Exported Successfully", MsgBoxStyle.Information)
                Else
                    Dim fi = New FileInfo(fd.FileName & ".xlsx")
                    pck.SaveAs(fi)
                    MsgBox("Data Exported Successfully", MsgBoxStyle.Information)
                End If

            Else
                MsgBox("No File Name Selected")
            End If
        End If
        End Using
    End Sub
    ''' <summary>
    ''' The first click switches to edit mode and unlocks the text box. The next click saves the
    ''' balance and locks the box again.
    ''' </summary>
    Private Sub btnOpBalance_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpBalance.Click
        Dim query1 As String
        Dim cmd As MySqlCommand
        Dim rowAffected As Integer
        Dim amount As String
        ' Date key for the month's row, built without zero padding: month 3 gives year-3-01.
        query1 = DtpFromDate.Value.Year & "-" & DtpFromDate.Value.Month & "-01"
        If btnOpBalance.Text = "EDIT Opening" Then
            btnOpBalance.Text = "SAVE Opening"
            TxtOpBalance.ReadOnly = False
        Else
            If HasOpening = True Then
                ' The update path sends the box text without checking that it is numeric. LIMIT 1
                ' stops it from changing more than one row with that date.
                amount = TxtOpBalance.Text
                ' The schema name comes from mdiform.ClientID and is placed inside backticks,
                ' while the date and amount are passed as parameters.
                Query = "UPDATE `" & mdiform.ClientID & "`.`opbalance` set `Amount` = @Amount WHERE `Date` = @Date Limit 1;"
            Else
                ' Non-numeric text is refused here and the box stays in edit mode. Str adds a
                ' leading space to positive numbers, for example " 1500".
                Dim OpAmount As Decimal
                If Not Decimal.TryParse(TxtOpBalance.Text, OpAmount) Then
                    MsgBox("Enter a valid amount", MsgBoxStyle.OkOnly)
                    Return
                End If
                amount = Str(OpAmount)
                Query = "INSERT INTO  `" & mdiform.ClientID & "`.`opbalance`(`Date`,`Amount`)VALUES(@Date,@Amount)"
            End If
            Try
                ' cn is opened only for this command. It is closed after the command runs and
                ' disposed in Finally on every path.
                cn.Open()
                cmd = New MySqlCommand(Query, cn)
                cmd.Parameters.AddWithValue("@Date", query1)
                cmd.Parameters.AddWithValue("@Amount", amount)
                rowAffected = cmd.ExecuteNonQuery

                ' Setting HasOpening here makes the next save in this session update the row it
                ' just wrote instead of inserting a second one.
                If rowAffected > 0 Then
                    HasOpening = True
                    BtnPrint.Focus()
                    MsgBox("Opening Balance is Successfully Updated", MsgBoxStyle.Information)
                Else
                    MsgBox("Record is not Updated")
                End If

                cn.Close()
            Catch ex As MySql.Data.MySqlClient.MySqlException
                MessageBox.Show("Cannot connect to database: " & ex.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)
            Finally
                cn.Dispose()

            End Try
            ' Reached after every save attempt that passed validation, whether it succeeded or hit
            ' a database error.
            btnOpBalance.Text = "EDIT Opening"
            TxtOpBalance.ReadOnly = True

        End If

    End Sub
    ''' <summary>
    ''' Restores NoteCount from minimised or maximised before showing it and bringing it to the
    ''' front.
    ''' </summary>
    Private Sub btnCount_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCount.Click
        With NoteCount
            .WindowState = FormWindowState.Normal
            .Show()
            .BringToFront()
        End With
    End Sub
End Class
