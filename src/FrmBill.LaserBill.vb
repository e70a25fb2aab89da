' Prints a lab bill onto a page and also offers a helper that sends raw text straight to a Windows
' printer spooler. The PrintPage handler draws a header (text, image or blank margin), then a
' footer, a bordered box of patient details, a table of tests read from the DGW1 grid and a totals
' block. Everything is placed at fixed coordinates offset by the configured left margin. Settings
' and captions come from mdiform, and values come from the form's labels and text boxes. A bill
' that spans several pages relies on the StartTest field, which the handler moves forward when it
' sets HasMorePages so that the next PrintPage call resumes at the following grid row. RawPrinter
' does not depend on the handler and wraps the winspool open, start, write, end and close calls.
Imports System.IO
Imports System.Data.OleDb
Imports System.Runtime.InteropServices

Partial Public Class FrmBill
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each call draws one page and draws nothing when ActBillNumber is empty. tMargin and BMargin
    ''' are fields used by every later coordinate, so the header and footer branches decide where
    ''' the box, table and totals land.
    ''' </summary>
    Private Sub PrintLaserBill_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintLaserBill.PrintPage
        Dim LeftMargin As Integer = mdiform.BillLeftMargin
        If ActBillNumber <> "" Then
            Dim Pwidth As Single
            ' BillHeader and BillFooter are compared with "yes" and "image" case-sensitively; any
            ' other value leaves the area blank and reads the margin from settings instead.
            If mdiform.BillHeader = "yes" Then
                Dim sizeOfString As SizeF
                sizeOfString = e.Graphics.MeasureString(mdiform.LabName.Replace("|", " "), NFont)
                Pwidth = Convert.ToSingle(sizeOfString.Width)
                ' When the name measures wider than 500, NFont is replaced by a bold HFontName
                ' font at FontSize + 4 and the old font is disposed; the new font stays in the
                ' field for later pages and prints.
                If Pwidth > 500 Then
                    Dim OldFont As Font = NFont
                    NFont = New Font(HFontName, FontSize + 4, FontStyle.Bold)
                    If Not IsNothing(OldFont) Then OldFont.Dispose()
                End If
                sizeOfString = e.Graphics.MeasureString(mdiform.LabName.Replace("|", " "), NFont)
                ' Centres the text on LeftMargin + 292: a name 200 wide gives Pwidth 192, so it
                ' spans LeftMargin + 192 to LeftMargin + 392.
                Pwidth = Convert.ToSingle(292 - (sizeOfString.Width / 2))
                e.Graphics.DrawString(mdiform.LabName.Replace("|", " "), NFont, Brushes.Black, LeftMargin + Pwidth, tMargin)
                sizeOfString = e.Graphics.MeasureString(mdiform.LabAddress, pFont)
                Pwidth = Convert.ToSingle(292 - (sizeOfString.Width / 2))
                e.Graphics.DrawString(mdiform.LabAddress, pFont, Brushes.Black, LeftMargin + Pwidth, tMargin + 25)
                sizeOfString = e.Graphics.MeasureString(mdiform.LabTel, pFont)
                Pwidth = Convert.ToSingle(292 - (sizeOfString.Width / 2))
                e.Graphics.DrawString(mdiform.LabTel, pFont, Brushes.Black, LeftMargin + Pwidth, tMargin + 45)
            ElseIf mdiform.BillHeader = "image" Then
                SetHeaderNFooter()
                If Not IsNothing(Header) Then
                    Using HeaderImage As Image = Image.FromStream(Header)
                        ' The image is stretched to 480 wide and tMargin + 50 high, so a larger
                        ' top margin gives a taller header.
                        e.Graphics.DrawImage(HeaderImage, (LeftMargin + 40), 20, 480, tMargin + 50)
                    End Using
                End If
            Else
                ' Only this branch sets tMargin; with a "yes" or "image" header, tMargin keeps
                ' whatever value it already held.
                tMargin = Val(mdiform.BillTopMargin)
            End If
            If mdiform.BillFooter = "yes" Then
                ' LabTime is split on "|": the first part is drawn in bFont at 743 - BMargin and
                ' an optional second part in sFont 17 lower.
                Pwidth = Convert.ToSingle(292 - (e.Graphics.MeasureString(mdiform.LabTime.Split("|")(0), bFont).Width / 2))
                e.Graphics.DrawString(mdiform.LabTime.Split("|")(0), bFont, Brushes.Black, LeftMargin + Pwidth, 743 - BMargin)
                If mdiform.LabTime.Split("|").Count > 1 Then
                    Pwidth = Convert.ToSingle(292 - (e.Graphics.MeasureString(mdiform.LabTime.Split("|")(1), sFont).Width / 2))
                    e.Graphics.DrawString(mdiform.LabTime.Split("|")(1), sFont, Brushes.Black, LeftMargin + Pwidth, 760 - BMargin)
                End If
            ElseIf mdiform.BillFooter = "image" Then
                SetHeaderNFooter()
                If Not IsNothing(Footer) Then
                    Using FooterImage As Image = Image.FromStream(Footer)
                        e.Graphics.DrawImage(FooterImage, (LeftMargin + 40), 740, 480, 50)
                    End Using
                End If
            Else
                ' As with the header, BMargin is read from settings only when no footer is drawn.
                BMargin = Val(mdiform.BillBottomMargin)
            End If
            ' The height 670 - tMargin - BMargin puts the bottom edge at 740 - BMargin whatever
            ' tMargin is; with BMargin 0 that is 740, where the footer image starts.
            e.Graphics.DrawRectangle(Pens.Black, LeftMargin + 40, tMargin + 70, 480, 670 - tMargin - BMargin)
            e.Graphics.DrawString(mdiform.BillNo, pFont, Brushes.Black, LeftMargin + 40, tMargin + 80)
            e.Graphics.DrawString(mdiform.PName, pFont, Brushes.Black, LeftMargin + 40, tMargin + 100)
            e.Graphics.DrawString(mdiform.RefBy, pFont, Brushes.Black, LeftMargin + 40, tMargin + 120)
            e.Graphics.DrawString(":", pFont, Brushes.Black, LeftMargin + 100, tMargin + 80)
            e.Graphics.DrawString(":", pFont, Brushes.Black, LeftMargin + 100, tMargin + 100)
            e.Graphics.DrawString(":", pFont, Brushes.Black, LeftMargin + 100, tMargin + 120)
            e.Graphics.DrawString(ActBillNumber, bFont, Brushes.Black, LeftMargin + 106, tMargin + 80)
            e.Graphics.DrawString(LblName.Text, bFont, Brushes.Black, LeftMargin + 106, tMargin + 100)
            e.Graphics.DrawString(cbodr.Text, pFont, Brushes.Black, LeftMargin + 106, tMargin + 120)
            e.Graphics.DrawString(mdiform.PidNo, pFont, Brushes.Black, LeftMargin + 200, tMargin + 80)
            e.Graphics.DrawString(":", pFont, Brushes.Black, LeftMargin + 250, tMargin + 80)
            e.Graphics.DrawString(LblCid.Text, bFont, Brushes.Black, LeftMargin + 256, tMargin + 80)
            e.Graphics.DrawString(LblDate.Text, pFont, Brushes.Black, LeftMargin + 360, tMargin + 80)
            e.Graphics.DrawString(mdiform.AgeSex, pFont, Brushes.Black, LeftMargin + 360, tMargin + 100)
            e.Graphics.DrawString(mdiform.Phone, pFont, Brushes.Black, LeftMargin + 360, tMargin + 120)
            ' An age text longer than 12 characters is drawn in the smaller sFont, 3 lower and
            ' with its colon drawn separately, so that it fits before the right edge of the box.
            If Len(LblAge.Text) > 12 Then
                e.Graphics.DrawString(": ", pFont, Brushes.Black, LeftMargin + 415, tMargin + 100)
                e.Graphics.DrawString(LblAge.Text, sFont, Brushes.Black, LeftMargin + 420, tMargin + 103)
                e.Graphics.DrawString(": " + LblPhone.Text, pFont, Brushes.Black, LeftMargin + 415, tMargin + 120)
            Else
                e.Graphics.DrawString(": " + LblAge.Text, pFont, Brushes.Black, LeftMargin + 420, tMargin + 100)
                e.Graphics.DrawString(": " + LblPhone.Text, pFont, Brushes.Black, LeftMargin + 420, tMargin + 120)
            End If
            ' The table header sits between the lines at tMargin + 140 and tMargin + 170. Its
            ' column dividers at +100 and +420 run down to the totals line at 677 - BMargin.
            e.Graphics.DrawLine(Pens.Black, LeftMargin + 40, tMargin + 140, LeftMargin + 520, tMargin + 140)
            e.Graphics.DrawString(mdiform.SIDNo, bFont, Brushes.Black, LeftMargin + 55, tMargin + 145)
            e.Graphics.DrawLine(Pens.Black, LeftMargin + 100, tMargin + 140, LeftMargin + 100, 677 - BMargin)
            e.Graphics.DrawString(mdiform.TestName, bFont, Brushes.Black, LeftMargin + 120, tMargin + 145)
            e.Graphics.DrawLine(Pens.Black, LeftMargin + 420, tMargin + 140, LeftMargin + 420, 677 - BMargin)
            e.Graphics.DrawString(mdiform.Amount, bFont, Brushes.Black, LeftMargin + 440, tMargin + 145)
            e.Graphics.DrawLine(Pens.Black, LeftMargin + 40, tMargin + 170, LeftMargin + 520, tMargin + 170)
            ' y is increased before each row is drawn, so with spacing 25 the first row lands at
            ' tMargin + 185, below the header line.
            Dim y As Integer = tMargin + 160, rowCount As Integer, TestNo As Integer
            ' Row spacing depends on the number of tests: under 6 gives 25, 7 to 9 gives 18, and
            ' 11 and more gives 15. Counts of exactly 6 or 10 fall through to 25.
            If DGW1.RowCount < 6 Then
                rowCount = 25
            ElseIf DGW1.RowCount > 6 And DGW1.RowCount < 10 Then
                rowCount = 18
            ElseIf DGW1.RowCount > 10 Then
                rowCount = 15
            Else
                rowCount = 25
            End If
            TestNo = 0
            ' Starts at StartTest rather than 0, so a continuation page picks up the rows left
            ' over from the previous call.
            For n = StartTest To DGW1.RowCount - 1
                TestNo = TestNo + 1
                y = y + rowCount
                e.Graphics.DrawString(DGW1.Rows(n).Cells(1).Value, pFont, Brushes.Black, LeftMargin + 50, y)
                e.Graphics.DrawString(DGW1.Rows(n).Cells(2).Value, pFont, Brushes.Black, LeftMargin + 120, y)
                ' Right-aligns the amount so that it ends at LeftMargin + 500, 20 inside the box
                ' edge.
                e.Graphics.DrawString(DGW1.Rows(n).Cells(3).Value, pFont, Brushes.Black, (LeftMargin + 500) - e.Graphics.MeasureString(DGW1.Rows(n).Cells(3).Value, pFont).Width, y)
                ' The page breaks after its 31st row, or when the next row would reach the totals
                ' line at 677 - BMargin, if rows remain; the next page starts at row n + 1.
                If (TestNo > 30 OrElse y + 2 * rowCount > 677 - BMargin) AndAlso n < DGW1.RowCount - 1 Then
                    TestNo = 0
                    StartTest = n + 1
                    e.HasMorePages = True
                    Exit For
                End If
            Next
            ' The totals block below is drawn on every page, including pages that set
            ' HasMorePages.
            e.Graphics.DrawLine(Pens.Black, LeftMargin + 40, 677 - BMargin, LeftMargin + 520, 677 - BMargin)
            y = 680 - BMargin
            e.Graphics.DrawString(mdiform.Total, bFont, Brushes.Black, LeftMargin + 320, y)
            e.Graphics.DrawString(TxtTotal.Text, bFont, Brushes.Black, (LeftMargin + 500) - e.Graphics.MeasureString(TxtTotal.Text, bFont).Width, y)
            ' With a discount, the discount and grand total take the right column and advance and
            ' balance move left, right-aligned at LeftMargin + 280. Without one, advance and
            ' balance take the right column.
            If Val(TxtDiscount.Text) > 0 Then
                e.Graphics.DrawString(mdiform.Discount, bFont, Brushes.Black, LeftMargin + 320, y + 20)
                e.Graphics.DrawString(TxtDiscount.Text, bFont, Brushes.Black, (LeftMargin + 500) - e.Graphics.MeasureString(TxtDiscount.Text, bFont).Width, y + 20)
                e.Graphics.DrawString(mdiform.GTotal, bFont, Brushes.Black, LeftMargin + 320, y + 40)
                e.Graphics.DrawString(Gtotal.Text, bFont, Brushes.Black, (LeftMargin + 500) - e.Graphics.MeasureString(Gtotal.Text, bFont).Width, y + 40)
                e.Graphics.DrawString(mdiform.Advance, bFont, Brushes.Black, LeftMargin + 100, y + 20)
                e.Graphics.DrawString(txtAdv.Text, bFont, Brushes.Black, (LeftMargin + 280) - e.Graphics.MeasureString(txtAdv.Text, bFont).Width, y + 20)
                e.Graphics.DrawString(mdiform.Balance, bFont, Brushes.Black, LeftMargin + 100, y + 40)
                e.Graphics.DrawString(TxtBalance.Text, bFont, Brushes.Black, (LeftMargin + 280) - e.Graphics.MeasureString(TxtBalance.Text, bFont).Width, y + 40)
            Else
                e.Graphics.DrawString(mdiform.Advance, bFont, Brushes.Black, LeftMargin + 320, y + 20)
                e.Graphics.DrawString(txtAdv.Text, bFont, Brushes.Black, (LeftMargin + 500) - e.Graphics.MeasureString(txtAdv.Text, bFont).Width, y + 20)
                e.Graphics.DrawString(mdiform.Balance, bFont, Brushes.Black, LeftMargin + 320, y + 40)
                e.Graphics.DrawString(TxtBalance.Text, bFont, Brushes.Black, (LeftMargin + 500) - e.Graphics.MeasureString(TxtBalance.Text, bFont).Width, y + 40)
            End If
            ' Unlike the header and footer settings, this flag is compared case-insensitively.
            If mdiform.PrintTechInBill.ToLower = "yes" Then e.Graphics.DrawString(mdiform.Technician, sFont, Brushes.Black, LeftMargin + 40, y + 55)
            e.Graphics.PageUnit = GraphicsUnit.Inch
        End If
    End Sub

    ''' <summary>
    ''' Writes a string directly to a named printer through the Win32 spooler, without going through
    ''' a PrintDocument.
    ''' </summary>
    Public Class RawPrinter
        ''' <summary>
        ''' Level-1 document info passed to StartDocPrinter; each field is marshalled as a pointer
        ''' to a wide string.
        ''' </summary>
        Structure DOCINFO
            <MarshalAs(UnmanagedType.LPWStr)> Public DocumentName As String
            <MarshalAs(UnmanagedType.LPWStr)> Public OutputFile As String
            <MarshalAs(UnmanagedType.LPWStr)> Public DataType As String
        End Structure

        ''' <summary>
        ''' SetLastError lets SendToPrinter read the failure code with Marshal.GetLastWin32Error.
        ''' The result is tested only on its low 32 bits there.
        ''' </summary>
        <DllImport("winspool.drv", CharSet:=CharSet.Unicode, SetLastError:=True)>
        Private Shared Function OpenPrinter(ByVal pPrinterName As String, ByRef phPrinter As IntPtr, ByVal pDefault As Int32) As Int64
        End Function
        <DllImport("winspool.drv", CharSet:=CharSet.Unicode)>
        Private Shared Function StartDocPrinter(ByVal hPrinter As IntPtr, ByVal Level As Int32, ByRef pDocInfo As DOCINFO) As Int64
        End Function
        Private Declare Unicode Function StartPagePrinter Lib "winspool.drv" (ByVal hPrinter As IntPtr) As Int64
        ''' <summary>
        ''' Declared Ansi, so the string is marshalled as 8-bit text, and the count passed is the
        ''' string's character count.
        ''' </summary>
        Private Declare Ansi Function WritePrinter Lib "winspool.drv" (ByVal hPrinter As IntPtr, ByVal data As String, ByVal buf As Int32, ByRef pcWritten As Int32) As Int64
        Private Declare Unicode Function EndPagePrinter Lib "winspool.drv" (ByVal hPrinter As IntPtr) As Int64
        Private Declare Unicode Function EndDocPrinter Lib "winspool.drv" (ByVal hPrinter As IntPtr) As Int64
        Private Declare Unicode Function ClosePrinter Lib "winspool.drv" (ByVal hPrinter As IntPtr) As Int64

        ''' <summary>
        ''' printerJobName names the spooled document, and the printer is looked up by the name
        ''' given in the last argument.
        ''' </summary>
        Public Shared Sub SendToPrinter(ByVal printerJobName As String, ByVal rawStringToSendToThePrinter As String, ByVal printerNameAsDescribedByPrintManager As String)
            Dim nHandle As IntPtr
            Dim bytesWritten As Int32
            Dim docInfo As New DOCINFO

            bytesWritten = 0

            docInfo.DocumentName = printerJobName
            ' Nothing marshals as a null pointer for both fields.
            docInfo.DataType = Nothing
            docInfo.OutputFile = Nothing

            ' The calls must run in this order, each End matching its Start. ClosePrinter releases
            ' the handle opened here. A failed open raises a Win32Exception.
            If (OpenPrinter(printerNameAsDescribedByPrintManager, nHandle, 0) And &HFFFFFFFFL) = 0 Then Throw New System.ComponentModel.Win32Exception(Marshal.GetLastWin32Error())
            StartDocPrinter(nHandle, 1, docInfo)
            StartPagePrinter(nHandle)
            WritePrinter(nHandle, rawStringToSendToThePrinter, rawStringToSendToThePrinter.Length, bytesWritten)
            EndPagePrinter(nHandle)
            EndDocPrinter(nHandle)
            ClosePrinter(nHandle)
        End Sub
    End Class
End Class
