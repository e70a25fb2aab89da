' Draws the rows of DataGridView1 into a landscape A4 PDF with PdfSharp and saves it to the
' desktop. It also handles the statement form's export, print and detail-toggle buttons.
' PDFStatment walks the grid row by row and picks a fill and font from each row's
' DefaultCellStyle.BackColor. It places each cell at a fixed x position and opens a new page when
' yPos reaches 540. BtnExport_Click runs that export and then logs through mdiform.UpdateLog,
' while BtnPrint_Click resets x and then prints PrintDocument1. xPos and yPos are form fields that
' every row overwrites rather than locals.
Imports MySql.Data.MySqlClient
Imports System.Drawing.Printing
Imports PdfSharp
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf
Imports PdfSharp.Fonts
Imports System.IO
Imports System.Drawing.Imaging
Imports System.Data.OleDb


Partial Public Class Clinic_Statement
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Positions in PDF points; yPos is the text baseline of the current row and grows by 15 per
    ''' row.
    ''' </summary>
    Dim xPos, yPos As Single
    Dim x As Integer

    Friend WithEvents BtnView As System.Windows.Forms.Button
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument

    Private Sub PDFStatment()
        ' Starting at 20 puts the first row, after its 15 increment, at baseline 35 with its band
        ' top at 25.
        yPos = 20 'Row counter
        Dim objBsh As XSolidBrush
        Dim objDoc As PdfDocument = New PdfDocument() 'Create a pdf doc.
        objDoc.Info.Title = "Created with EasyLab"
        Dim pdfFilename As String
        Dim rptFontname As String = mdiform.rptFontname  'Font for the report
        ' Table text is two points smaller than the report size; objFontBig adds the two points
        ' back for the title line.
        Dim rptFontsize As Integer = mdiform.rptFontsize - 2 'Font size for the report
        Dim msgTitle As String
        Dim objFont As XFont = New XFont(rptFontname, rptFontsize)
        Dim objFontBig As XFont = New XFont(rptFontname, rptFontsize + 2)
        Dim objPage As PdfPage = objDoc.AddPage()
        objPage.Size = PdfSharp.PageSize.A4
        objPage.Orientation = PdfSharp.PageOrientation.Landscape
        Dim xGraphic As XGraphics = XGraphics.FromPdfPage(objPage)
        ' Each row gets a band 780 wide from x 25 and from yPos-10 to yPos+5, so it ends at 805,
        ' inside the roughly 842-point width of landscape A4.
        For i As Integer = 0 To DataGridView1.Rows.Count - 1
            yPos = yPos + 15
            Dim rectF As XRect
            Dim StringSize As XSize
            Dim xTextPos As Single
            ' DimGray rows are shaded light gray, and only when such a row is the first one are
            ' cells 0 to 4 joined into a title; a DimGray row further down gets the shading but no
            ' title.
            If DataGridView1.Rows(i).DefaultCellStyle.BackColor = Color.DimGray Then
                objFont = New XFont(rptFontname, rptFontsize, XFontStyle.Bold)
                rectF = New XRect(25, yPos - 10, 780, 15)
                objBsh = New XSolidBrush(XColor.FromArgb(Color.LightGray))
                xGraphic.DrawRectangle(Pens.Silver, objBsh, rectF)
                If i = 0 Then
                    msgTitle = DataGridView1.Rows(i).Cells(0).Value & "  " & DataGridView1.Rows(i).Cells(1).Value & "  " & DataGridView1.Rows(i).Cells(2).Value & "  " & DataGridView1.Rows(i).Cells(3).Value & " " & DataGridView1.Rows(i).Cells(4).Value
                    StringSize = xGraphic.MeasureString(msgTitle, objFont)
                    xTextPos = 300 - ((StringSize.Width) / 2)
                Else
                    msgTitle = ""
                End If
            ElseIf DataGridView1.Rows(i).DefaultCellStyle.BackColor = Color.AliceBlue Then
                objFont = New XFont(rptFontname, rptFontsize, XFontStyle.Bold)
                rectF = New XRect(25, yPos - 10, 780, 15)
                objBsh = New XSolidBrush(XColor.FromArgb(Color.AliceBlue))
                xGraphic.DrawRectangle(Pens.Silver, objBsh, rectF)
                msgTitle = ""
            ElseIf DataGridView1.Rows(i).DefaultCellStyle.BackColor = Color.Beige Then
                objFont = New XFont(rptFontname, rptFontsize, XFontStyle.Regular)
                rectF = New XRect(25, yPos - 10, 780, 15)
                objBsh = New XSolidBrush(XColor.FromArgb(Color.Beige))
                xGraphic.DrawRectangle(Pens.Silver, objBsh, rectF)
                msgTitle = ""
            Else
                objFont = New XFont(rptFontname, rptFontsize)
                xGraphic.DrawRectangle(Pens.Silver, 25, yPos - 10, 780, 15)
                msgTitle = ""
            End If

            For j As Integer = 0 To DataGridView1.ColumnCount - 1
                ' A title row skips per-cell placement; otherwise columns 0 to 3 are left-aligned
                ' at x 30, 90, 150 and 300.
                If msgTitle <> "" Then
                    xGraphic.DrawString(msgTitle, objFontBig, Brushes.Black, 30, yPos)
                ElseIf j = 0 Then 'Date
                    xPos = 30
                    If DataGridView1.Rows(i).Cells(j).Value <> Nothing Then
                        xGraphic.DrawString(DataGridView1.Rows(i).Cells(j).Value, objFont, Brushes.Black, xPos, yPos)
                    End If
                ElseIf j = 1 Then 'code
                    xPos = 90
                    If DataGridView1.Rows(i).Cells(j).Value <> Nothing Then
                        xGraphic.DrawString(DataGridView1.Rows(i).Cells(j).Value, objFont, Brushes.Black, xPos, yPos)
                    End If
                ElseIf j = 2 Then  'Reference
                    xPos = 150
                    If DataGridView1.Rows(i).Cells(j).Value <> Nothing Then
                        xGraphic.DrawString(DataGridView1.Rows(i).Cells(j).Value, objFont, Brushes.Black, xPos, yPos)
                    End If
                ElseIf j = 3 Then 'Details
                    xPos = 300
                    If DataGridView1.Rows(i).Cells(j).Value <> Nothing Then
                        xGraphic.DrawString(DataGridView1.Rows(i).Cells(j).Value, objFont, Brushes.Black, xPos, yPos)
                    End If
                ElseIf j = 4 Then
                    ' Columns 4 to 7 are right-aligned: the measured text width is subtracted so
                    ' the text ends at xPos. For example, if "1,250.00" measures 40 wide, it is
                    ' drawn from 510 and ends at 550.
                    xPos = 550
                    ' Only values that Val reads as positive are reformatted with two decimals;
                    ' "0", "-5" or non-numeric text fall to the next branch and are drawn exactly
                    ' as stored.
                    If Val(DataGridView1.Rows(i).Cells(j).Value) > 0 Then
                        xGraphic.DrawString(FormatNumber(Val(DataGridView1.Rows(i).Cells(j).Value), 2), objFont, Brushes.Black, xPos - (xGraphic.MeasureString(FormatNumber(Val(DataGridView1.Rows(i).Cells(j).Value), 2), objFont).Width), yPos)
                    ElseIf DataGridView1.Rows(i).Cells(j).Value <> Nothing Then
                        xGraphic.DrawString(DataGridView1.Rows(i).Cells(j).Value, objFont, Brushes.Black, xPos - (xGraphic.MeasureString(DataGridView1.Rows(i).Cells(j).Value, objFont).Width), yPos)
                    End If
                ElseIf j = 5 Then
                    xPos = 630
                    If Val(DataGridView1.Rows(i).Cells(j).Value) > 0 Then
                        xGraphic.DrawString(FormatNumber(Val(DataGridView1.Rows(i).Cells(j).Value), 2), objFont, Brushes.Black, xPos - (xGraphic.MeasureString(FormatNumber(Val(DataGridView1.Rows(i).Cells(j).Value), 2), objFont).Width), yPos)
                    ElseIf DataGridView1.Rows(i).Cells(j).Value <> Nothing Then
                        xGraphic.DrawString(DataGridView1.Rows(i).Cells(j).Value, objFont, Brushes.Black, xPos - (xGraphic.MeasureString(DataGridView1.Rows(i).Cells(j).Value, objFont).Width), yPos)
                    End If
                ElseIf j = 6 Then
                    xPos = 710
                    If Val(DataGridView1.Rows(i).Cells(j).Value) > 0 Then
                        xGraphic.DrawString(FormatNumber(Val(DataGridView1.Rows(i).Cells(j).Value), 2), objFont, Brushes.Black, xPos - (xGraphic.MeasureString(FormatNumber(Val(DataGridView1.Rows(i).Cells(j).Value), 2), objFont).Width), yPos)
                    ElseIf DataGridView1.Rows(i).Cells(j).Value <> Nothing Then
                        xGraphic.DrawString(DataGridView1.Rows(i).Cells(j).Value, objFont, Brushes.Black, xPos - (xGraphic.MeasureString(DataGridView1.Rows(i).Cells(j).Value, objFont).Width), yPos)
                    End If
                ElseIf j = 7 Then
                    xPos = 780
                    If Val(DataGridView1.Rows(i).Cells(j).Value) > 0 Then
                        xGraphic.DrawString(FormatNumber(Val(DataGridView1.Rows(i).Cells(j).Value), 2), objFont, Brushes.Black, xPos - (xGraphic.MeasureString(FormatNumber(Val(DataGridView1.Rows(i).Cells(j).Value), 2), objFont).Width), yPos)
                    ElseIf DataGridView1.Rows(i).Cells(j).Value <> Nothing Then
                        xGraphic.DrawString(DataGridView1.Rows(i).Cells(j).Value, objFont, Brushes.Black, xPos - (xGraphic.MeasureString(DataGridView1.Rows(i).Cells(j).Value, objFont).Width), yPos)
                    End If
                End If
            Next j

            ' Rows sit at 35+15i, so the first page breaks after row 34 at 545 and holds 35 rows.
            ' Later pages restart at 40 (first row 55) and hold 34 rows. No page is added after
            ' the last row.
            If yPos >= 540 AndAlso i < DataGridView1.Rows.Count - 1 Then 'Footer
                yPos = 40 'Row counter
                objPage = objDoc.AddPage()
                objPage.Size = PdfSharp.PageSize.A4
                objPage.Orientation = PdfSharp.PageOrientation.Landscape
                xGraphic = XGraphics.FromPdfPage(objPage)
            End If
        Next 'i

        ' With a party chosen, the name is the party text before the first "|", with each invalid
        ' file-name character turned into "_", followed by both dates as dd-MMM-yyyy; otherwise
        ' the cboType text before the first "|" is used as it stands.
        If cboParty.Text <> "" Then
            pdfFilename = My.Computer.FileSystem.SpecialDirectories.Desktop & "\" & String.Join("_", cboParty.Text.Split("|")(0).Split(Path.GetInvalidFileNameChars())) & "-" & Format(DtpFromDate.Value, "dd-MMM-yyyy") & "-To-" & Format(DtpToDate.Value, "dd-MMM-yyyy") & ".pdf"
            objDoc.Save(pdfFilename)
        Else
            pdfFilename = My.Computer.FileSystem.SpecialDirectories.Desktop & "\" & cboType.Text.Split("|")(0) & "-" & Format(DtpFromDate.Value, "dd-MMM-yyyy") & "-To-" & Format(DtpToDate.Value, "dd-MMM-yyyy") & ".pdf"
            objDoc.Save(pdfFilename)
        End If
        ' Only the folder is shown, not the generated file name.
        MsgBox("File Saved to - " & My.Computer.FileSystem.SpecialDirectories.Desktop, vbOKOnly)
    End Sub
    Private Sub BtnExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnExport.Click
        Call PDFStatment()
        ' At most the first 10 characters of the technician name are logged, with code 128 here
        ' against 126 for printing.
        mdiform.UpdateLog(Mid(mdiform.Technician, 1, 10), mdiform.TechID, 128)
    End Sub
    ''' <summary>
    ''' Releases a COM wrapper, swallows any failure and forces a garbage collection in every case;
    ''' setting obj to Nothing only clears this ByVal copy, not the caller's variable.
    ''' </summary>
    Private Sub releaseObject(ByVal obj As Object)
        Try
            System.Runtime.InteropServices.Marshal.ReleaseComObject(obj)
            obj = Nothing
        Catch ex As Exception
            obj = Nothing

        Finally
            GC.Collect()
        End Try
    End Sub
    ''' <summary>
    ''' Returns sLen minus Len(Value) spaces, so "abc" with sLen 8 gives five spaces; if Value is as
    ''' long or longer, the loop never runs and the result is "".
    ''' </summary>
    Public Function vSpace(ByVal Value As String, ByVal sLen As Integer) As String
        vSpace = ""
        For i = 1 To sLen - Len(Value)
            vSpace = vSpace + " "
        Next i
    End Function
    Private Sub BtnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnPrint.Click
        ' x goes back to 0 before each print job starts.
        x = 0
        PrintDocument1.Print()
        mdiform.UpdateLog(Mid(mdiform.Technician, 1, 10), mdiform.TechID, 126)
    End Sub

    ''' <summary>
    ''' Late-binds the WScript.Network COM object to change the system default printer, and returns
    ''' False instead of raising if creating it or the call fails.
    ''' </summary>
    Public Function SetDefaultPrinter(ByVal strPrinterName As String) As Boolean
        Dim objApp As Object
        Try
            objApp = CreateObject("WScript.Network")
            objApp.SetDefaultPrinter(strPrinterName)

            SetDefaultPrinter = True
        Catch ex As Exception
            SetDefaultPrinter = False
        End Try
    End Function

    Private Sub chkDetailed_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDetailed.CheckedChanged
        ' Toggling the checkbox runs BtnView's Click handlers, so it follows the same path as
        ' pressing View.
        BtnView.PerformClick()
    End Sub
End Class
