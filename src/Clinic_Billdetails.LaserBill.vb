' Prints a clinic bill for the form and sends raw text to a printer through the Windows spooler.
' The PrintPage handler draws one page from the form's labels, text boxes and the DGW1 grid: a
' header (lab text or an image), a footer, a framed block of patient details, the test rows and a
' totals block. It reads layout text and settings from mdiform, and it uses the form fields
' tMargin, BMargin, the fonts and StartTest. StartTest carries the next grid row from one page to
' the next when a bill runs over several pages. The nested RawPrinter class opens a named printer,
' writes a single string as one document and closes the printer.
Imports MySql.Data.MySqlClient
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Web


Partial Public Class Clinic_Billdetails
    Inherits System.Windows.Forms.Form

    'Printing Fonts

    Private Sub PrintLaserBill_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintLaserBill.PrintPage
        Dim lm = mdiform.BillLeftMargin, x As Single
        ' With no bill number nothing is drawn and HasMorePages stays false, so the page comes out
        ' blank.
        If ActBillNumber <> "" Then
            Dim Sze As SizeF
            ''Print Report With Header and Footer - not image wise - Manual
            If mdiform.BillHeader = "yes" Then
                ' The name is measured with each "|" replaced by a space, the same text that is
                ' drawn below.
                Sze = e.Graphics.MeasureString(mdiform.LabName.Replace("|", " "), NFont)
                x = Sze.Width
                ' A name wider than 500 units causes NFont to be rebuilt from HFontName at
                ' FontSize + 4 bold, and the old font is disposed; the name is measured again
                ' before it is drawn.
                If x > 500 Then
                    Dim OldFont As Font = NFont
                    NFont = New Font(HFontName, FontSize + 4, FontStyle.Bold)
                    If Not IsNothing(OldFont) Then OldFont.Dispose()
                End If
                Sze = e.Graphics.MeasureString(mdiform.LabName.Replace("|", " "), NFont)
                ' Centres the text in a 585-unit band, because 585 \ 2 is 292. For example, a
                ' width of 200 gives x = 292 - 100 = 192, so the text starts at lm + 192.
                x = (585 \ 2) - (Sze.Width / 2)
                e.Graphics.DrawString(mdiform.LabName.Replace("|", " "), NFont, Brushes.Black, lm + x, tMargin)
                Sze = e.Graphics.MeasureString(mdiform.LabAddress, pFont)
                x = (585 \ 2) - (Sze.Width / 2)
                e.Graphics.DrawString(mdiform.LabAddress, pFont, Brushes.Black, lm + x, tMargin + 25)
                Sze = e.Graphics.MeasureString(mdiform.LabTel, pFont)
                x = (585 \ 2) - (Sze.Width / 2)
                e.Graphics.DrawString(mdiform.LabTel, pFont, Brushes.Black, lm + x, tMargin + 45)
            ElseIf mdiform.BillHeader = "image" Then
                SetHeaderNFooter()
                If Not IsNothing(Header) Then
                    Using img As Image = Image.FromStream(Header)
                        ' The header image is drawn at a fixed top of 20, and its height grows
                        ' with tMargin, so it fills the space above the frame at tMargin + 70.
                        e.Graphics.DrawImage(img, lm + 40, 20, 480, tMargin + 50)
                    End Using
                End If
            Else
                ' tMargin is set from settings only when there is no header; in the "yes" and
                ' "image" branches it keeps its current value.
                tMargin = Val(mdiform.BillTopMargin)
            End If
            If mdiform.BillFooter = "yes" Then
                ' LabTime holds up to two footer lines separated by "|". The first is drawn in
                ' bFont, and the second, if there is one, is drawn 17 units lower in sFont.
                Sze = e.Graphics.MeasureString(mdiform.LabTime.Split("|")(0), bFont)
                x = (585 \ 2) - (Sze.Width / 2)
                e.Graphics.DrawString(mdiform.LabTime.Split("|")(0), bFont, Brushes.Black, lm + x, 743 - BMargin)
                If mdiform.LabTime.Split("|").Count > 1 Then
                    Sze = e.Graphics.MeasureString(mdiform.LabTime.Split("|")(1), sFont)
                    x = (585 \ 2) - (Sze.Width / 2)
                    e.Graphics.DrawString(mdiform.LabTime.Split("|")(1), sFont, Brushes.Black, lm + x, 760 - BMargin)
                End If
            ElseIf mdiform.BillFooter = "image" Then
                SetHeaderNFooter()
                If Not IsNothing(Footer) Then
                    Using img As Image = Image.FromStream(Footer)
                        e.Graphics.DrawImage(img, lm + 40, 740, 480, 50)
                    End Using
                End If
            Else
                ' BMargin is read from settings only when there is no footer; otherwise its
                ' current value raises every bottom edge below.
                BMargin = Val(mdiform.BillBottomMargin)
            End If

            ' The frame runs from tMargin + 70 down to 740 - BMargin. For example, tMargin 50 and
            ' BMargin 0 give a box from y 120 to y 740.
            e.Graphics.DrawRectangle(Pens.Black, lm + 40, tMargin + 70, 480, 670 - tMargin - BMargin)
            e.Graphics.DrawString("BillNo", pFont, Brushes.Black, lm + 40, tMargin + 80)
            e.Graphics.DrawString("Name", pFont, Brushes.Black, lm + 40, tMargin + 100)
            e.Graphics.DrawString("Ref.By", pFont, Brushes.Black, lm + 40, tMargin + 120)
            e.Graphics.DrawString(":", pFont, Brushes.Black, lm + 100, tMargin + 80)
            e.Graphics.DrawString(":", pFont, Brushes.Black, lm + 100, tMargin + 100)
            e.Graphics.DrawString(":", pFont, Brushes.Black, lm + 100, tMargin + 120)
            e.Graphics.DrawString(ActBillNumber, bFont, Brushes.Black, lm + 106, tMargin + 80)
            e.Graphics.DrawString(LblName.Text, bFont, Brushes.Black, lm + 106, tMargin + 100)
            e.Graphics.DrawString(cbodr.Text, pFont, Brushes.Black, lm + 106, tMargin + 120)
            e.Graphics.DrawString(mdiform.PidNo, pFont, Brushes.Black, lm + 200, tMargin + 80)
            e.Graphics.DrawString(":", pFont, Brushes.Black, lm + 250, tMargin + 80)
            e.Graphics.DrawString(LblCid.Text, bFont, Brushes.Black, lm + 256, tMargin + 80)
            e.Graphics.DrawString(LblDate.Text, pFont, Brushes.Black, lm + 360, tMargin + 80)
            e.Graphics.DrawString("Age/Sex", pFont, Brushes.Black, lm + 360, tMargin + 100)
            e.Graphics.DrawString(mdiform.Phone, pFont, Brushes.Black, lm + 360, tMargin + 120)
            ' Ages longer than 12 characters switch to the smaller sFont, shifted 5 units right
            ' and 3 down, so they stay inside the frame.
            If Len(LblAge.Text) > 12 Then
                e.Graphics.DrawString(": ", pFont, Brushes.Black, lm + 415, tMargin + 100)
                e.Graphics.DrawString(LblAge.Text, sFont, Brushes.Black, lm + 420, tMargin + 103)
                e.Graphics.DrawString(": " + LblPhone.Text, pFont, Brushes.Black, lm + 415, tMargin + 120)
            Else
                e.Graphics.DrawString(": " + LblAge.Text, pFont, Brushes.Black, lm + 420, tMargin + 100)
                e.Graphics.DrawString(": " + LblPhone.Text, pFont, Brushes.Black, lm + 420, tMargin + 120)
            End If

            e.Graphics.DrawLine(Pens.Black, lm + 40, tMargin + 140, lm + 520, tMargin + 140)
            e.Graphics.DrawString(mdiform.SIDNo, bFont, Brushes.Black, lm + 55, tMargin + 145)
            ' The two column separators at lm + 110 and lm + 420 stop at the totals line, 677 -
            ' BMargin.
            e.Graphics.DrawLine(Pens.Black, lm + 110, tMargin + 140, lm + 110, 677 - BMargin)
            e.Graphics.DrawString(mdiform.TestName, bFont, Brushes.Black, lm + 120, tMargin + 145)
            e.Graphics.DrawLine(Pens.Black, lm + 420, tMargin + 140, lm + 420, 677 - BMargin)
            e.Graphics.DrawString(mdiform.Amount, bFont, Brushes.Black, lm + 440, tMargin + 145)
            e.Graphics.DrawLine(Pens.Black, lm + 40, tMargin + 170, lm + 520, tMargin + 170)
            ' ystart is moved forward before each row is drawn, so the first row lands at tMargin
            ' + 160 + rInc.
            Dim ystart As Integer = tMargin + 160, rInc As Integer
            ' Row spacing depends on the row count: under 6 rows use 25, 6 to 9 use 18, and 10 or
            ' more use 15. With 30 or more rows the bill runs over pages at the same spacing.
            If DGW1.RowCount < 6 Then
                rInc = 25
            ElseIf (DGW1.RowCount >= 6) And (DGW1.RowCount < 10) Then
                rInc = 18
            ElseIf (DGW1.RowCount >= 10) And (DGW1.RowCount < 30) Then
                rInc = 15
            Else
                rInc = 15
            End If
            Dim RowsOnPage As Integer = 0
            ' Each call starts at StartTest and moves it past the last drawn row. The handler
            ' never sets it back to zero, so it must point at the first row before a print starts.
            For i As Integer = StartTest To DGW1.RowCount - 1
                RowsOnPage += 1
                ystart += rInc
                e.Graphics.DrawString(DGW1.Rows(i).Cells(1).Value, pFont, Brushes.Black, lm + 50, ystart)
                e.Graphics.DrawString(DGW1.Rows(i).Cells(2).Value, pFont, Brushes.Black, lm + 120, ystart)
                ' The amount is right-aligned to lm + 500 by subtracting its measured width.
                e.Graphics.DrawString(DGW1.Rows(i).Cells(3).Value, pFont, Brushes.Black, lm + 500 - e.Graphics.MeasureString(DGW1.Rows(i).Cells(3).Value, pFont).Width, ystart)
                ' After the 31st row of a page, or when the next row would reach the totals line
                ' at 677 - BMargin, the loop stops if rows remain, and the next page starts at row
                ' i + 1. The frame, column lines and totals after the loop are still drawn on every
                ' page.
                If (RowsOnPage > 30 OrElse ystart + 2 * rInc > 677 - BMargin) AndAlso i < DGW1.RowCount - 1 Then
                    RowsOnPage = 0
                    StartTest = i + 1
                    e.HasMorePages = True
                    Exit For
                End If
            Next
            e.Graphics.DrawLine(Pens.Black, lm + 40, 677 - BMargin, lm + 520, 677 - BMargin)
            ' The totals block starts 3 units under the closing line and uses rows at +0, +20 and
            ' +40.
            ystart = 680 - BMargin
            e.Graphics.DrawString(mdiform.Total, bFont, Brushes.Black, lm + 320, ystart)
            e.Graphics.DrawString(TxtTotal.Text, bFont, Brushes.Black, lm + 500 - e.Graphics.MeasureString(TxtTotal.Text, bFont).Width, ystart)
            ' With a discount, discount and grand total take the right column, and advance and
            ' balance move to a left column right-aligned at lm + 280. Without one, advance and
            ' balance use the right column.
            If Val(TxtDiscount.Text) > 0 Then
                e.Graphics.DrawString(mdiform.Discount, bFont, Brushes.Black, lm + 320, ystart + 20)
                e.Graphics.DrawString(TxtDiscount.Text, bFont, Brushes.Black, lm + 500 - e.Graphics.MeasureString(TxtDiscount.Text, bFont).Width, ystart + 20)
                e.Graphics.DrawString(mdiform.GTotal, bFont, Brushes.Black, lm + 320, ystart + 40)
                e.Graphics.DrawString(Gtotal.Text, bFont, Brushes.Black, lm + 500 - e.Graphics.MeasureString(Gtotal.Text, bFont).Width, ystart + 40)
                e.Graphics.DrawString(mdiform.Advance, bFont, Brushes.Black, lm + 100, ystart + 20)
                e.Graphics.DrawString(txtAdv.Text, bFont, Brushes.Black, lm + 280 - e.Graphics.MeasureString(txtAdv.Text, bFont).Width, ystart + 20)
                e.Graphics.DrawString(mdiform.Balance, bFont, Brushes.Black, lm + 100, ystart + 40)
                e.Graphics.DrawString(TxtBalance.Text, bFont, Brushes.Black, lm + 280 - e.Graphics.MeasureString(TxtBalance.Text, bFont).Width, ystart + 40)
            Else
                e.Graphics.DrawString(mdiform.Advance, bFont, Brushes.Black, lm + 320, ystart + 20)
                e.Graphics.DrawString(txtAdv.Text, bFont, Brushes.Black, lm + 500 - e.Graphics.MeasureString(txtAdv.Text, bFont).Width, ystart + 20)
                e.Graphics.DrawString(mdiform.Balance, bFont, Brushes.Black, lm + 320, ystart + 40)
                e.Graphics.DrawString(TxtBalance.Text, bFont, Brushes.Black, lm + 500 - e.Graphics.MeasureString(TxtBalance.Text, bFont).Width, ystart + 40)
            End If
            ' The comparison ignores case, so "Yes" or "YES" also prints the technician.
            If mdiform.PrintTechInBill.ToLower = "yes" Then e.Graphics.DrawString(mdiform.Technician, sFont, Brushes.Black, lm + 40, ystart + 55)
            e.Graphics.PageUnit = GraphicsUnit.Inch
        End If
    End Sub
#Region "Printer 80mm"
''' <summary>
''' Sends a string to a printer as raw data, so the printer receives the bytes unchanged instead of
''' GDI drawing.
''' </summary>
Public Class RawPrinter

    ''' <summary>
    ''' The fields follow the order of the spooler's level-1 document info: name, output file, data
    ''' type. Each is marshalled as a wide string.
    ''' </summary>
    Public Structure DOCINFO
        <MarshalAs(UnmanagedType.LPWStr)>
        Public DocumentName As String

        <MarshalAs(UnmanagedType.LPWStr)>
        Public OutputFile As String

        <MarshalAs(UnmanagedType.LPWStr)>
        Public DataType As String

    End Structure

    ''' <summary>
    ''' Only OpenPrinter and StartDocPrinter set SetLastError, so GetLastWin32Error means something
    ''' only after these two calls.
    ''' </summary>
    <DllImport("winspool.drv", EntryPoint:="OpenPrinter", CharSet:=CharSet.Unicode, SetLastError:=True,
       ExactSpelling:=False, CallingConvention:=CallingConvention.StdCall)>
    Private Shared Function OpenPrinter(ByVal pPrinterName As String, ByRef phPrinter As IntPtr,
      ByVal pDefault As Int32) As Int64
    End Function

    <DllImport("winspool.drv", EntryPoint:="StartDocPrinter", CharSet:=CharSet.Unicode, SetLastError:=True,
       ExactSpelling:=False, CallingConvention:=CallingConvention.StdCall)>
    Private Shared Function StartDocPrinter(ByVal hPrinter As IntPtr, ByVal Level As Int32,
      ByRef pDocInfo As DOCINFO) As Int64
    End Function

    <DllImport("winspool.drv", EntryPoint:="StartPagePrinter", CharSet:=CharSet.Unicode,
       ExactSpelling:=True, CallingConvention:=CallingConvention.StdCall)>
    Private Shared Function StartPagePrinter(ByVal hPrinter As IntPtr) As Int64
    End Function

    ''' <summary>
    ''' With CharSet.Ansi the string is marshalled as an ANSI byte buffer, and the caller passes its
    ''' character count as the byte count.
    ''' </summary>
    <DllImport("winspool.drv", EntryPoint:="WritePrinter", CharSet:=CharSet.Ansi,
       ExactSpelling:=True, CallingConvention:=CallingConvention.StdCall)>
    Private Shared Function WritePrinter(ByVal hPrinter As IntPtr, ByVal data As String, ByVal buf As Int32,
      ByRef pcWritten As Int32) As Int64
    End Function

    <DllImport("winspool.drv", EntryPoint:="EndPagePrinter", CharSet:=CharSet.Unicode,
       ExactSpelling:=True, CallingConvention:=CallingConvention.StdCall)>
    Private Shared Function EndPagePrinter(ByVal hPrinter As IntPtr) As Int64
    End Function

    <DllImport("winspool.drv", EntryPoint:="EndDocPrinter", CharSet:=CharSet.Unicode,
       ExactSpelling:=True, CallingConvention:=CallingConvention.StdCall)>
    Private Shared Function EndDocPrinter(ByVal hPrinter As IntPtr) As Int64
    End Function

    <DllImport("winspool.drv", EntryPoint:="ClosePrinter", CharSet:=CharSet.Unicode,
       ExactSpelling:=True, CallingConvention:=CallingConvention.StdCall)>
    Private Shared Function ClosePrinter(ByVal hPrinter As IntPtr) As Int64
    End Function


    ''' <summary>
    ''' The calls must keep this order: open, start document, start page, write, end page, end
    ''' document, close. A failed open or start document raises a Win32Exception; later results
    ''' are not checked.
    ''' </summary>
    Public Shared Sub SendToPrinter(ByVal printerJobName As String, ByVal rawStringToSendToThePrinter As String,
      ByVal printerNameAsDescribedByPrintManager As String)

        Dim docInfo As New DOCINFO
        Dim dataExternalPrinterAPI As IntPtr
        Dim lngFile As Integer = 0
        docInfo.DocumentName = printerJobName
        ' A null data type leaves the choice to the spooler's default, and a null output file
        ' sends the job to the printer rather than to a file.
        docInfo.DataType = Nothing
        docInfo.OutputFile = Nothing

        ' The results are declared as Int64, so they are masked to the low 32 bits, where the
        ' Win32 BOOL sits; zero means failure.
        If (OpenPrinter(printerNameAsDescribedByPrintManager, dataExternalPrinterAPI, 0) And &HFFFFFFFFL) = 0 Then
            Throw New System.ComponentModel.Win32Exception(Marshal.GetLastWin32Error())
        End If
        If (StartDocPrinter(dataExternalPrinterAPI, 1, docInfo) And &HFFFFFFFFL) = 0 Then
            ' The error code is read before ClosePrinter, since that call could replace the
            ' thread's last error.
            Dim errCode As Integer = Marshal.GetLastWin32Error()
            ClosePrinter(dataExternalPrinterAPI)
            Throw New System.ComponentModel.Win32Exception(errCode)
        End If
        ' From here on the return values and the byte count in lngFile are ignored, so a partial
        ' write goes unreported.
        StartPagePrinter(dataExternalPrinterAPI)
        WritePrinter(dataExternalPrinterAPI, rawStringToSendToThePrinter, rawStringToSendToThePrinter.Length, lngFile)
        EndPagePrinter(dataExternalPrinterAPI)
        EndDocPrinter(dataExternalPrinterAPI)
        ClosePrinter(dataExternalPrinterAPI)

    End Sub

End Class
#End Region
End Class
