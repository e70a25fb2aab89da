' Prints the bill shown on this form in several layouts and builds a pipe-separated list of
' requested tests. The test-request handler walks the grid, expands group codes through
' GetTestsFromGroup and GetTestName into TestsToRequest, and prints PrintDocument3 on A5 paper.
' PrintSmall resets StartTest and chooses A4 before printing PrintDocument2, whose PrintPage
' handler draws a narrow receipt from the form's labels, grid rows and totals. PrintNew drives
' PrintLaserBill with a custom paper size, and PrintRawData writes printer-control text to a file
' and sends it raw. SetHeaderNFooter loads header and footer image bytes into streams on the form.
Imports System.IO
Imports MySql.Data.MySqlClient

Partial Public Class Clinic_Billdetails
    Inherits System.Windows.Forms.Form



    '---Test Request part------------------
    Private Sub btnTR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTR.Click
        Dim row As Object
        Dim Seg As String
        Dim Seg1 As String
        Dim Seg2 As String
        Dim Seg3 As String
        Dim scShowSampleCollection As String
        Dim scSample2 As String
        Dim s2() As String
        Dim b() As String
        Dim b2() As String
        Dim i As Integer

        ' Cleared first so a second click builds a fresh list instead of appending to the last
        ' one.
        TestsToRequest = ""

        For Each row In Me.DGW1.Rows

            ' A code in cell 0 that begins with "G" marks a group, and the rest of the code is its
            ' id. Groups become "name^G" entries, single tests become "name^T", and entries are
            ' joined with "|".
            If Mid(row.cells(0).value, 1, 1) = "G" Then
                ' Only the first entry is written without a leading separator.
                If TestsToRequest = "" Then TestsToRequest = row.cells(2).value + "^G" Else TestsToRequest = TestsToRequest + "|" + row.cells(2).value + "^G"
                ' Mid from position 2 with the full length as count takes everything after the
                ' "G", because Mid stops at the end of the string.
                scShowSampleCollection = GetTestsFromGroup(Mid(row.cells(0).value, 2, Len(row.cells(0).value)))
                ' Members come back comma-separated. Empty items, such as one after a trailing
                ' comma, are skipped at the next check.
                s2 = scShowSampleCollection.Split(",")

                For Each scSample2 In s2
                    If scSample2 <> "" Then
                        If Mid(scSample2, 1, 1) = "G" Then
                            ' Chr(94) & Chr(71) is "^G", and Chr(84) below gives "^T". For
                            ' example, group "Lipid" with members "T1,G7," where G7 holds "T2"
                            ' yields "Lipid^G|name-of-T1^T|name-of-G7^G|name-of-T2^T".
                            TestsToRequest += "|" & GetTestName(scSample2) & Chr(94) & Chr(71)
                            Seg = GetTestsFromGroup(Mid(scSample2, 2, Len(scSample2)))
                            b = Seg.Split(",")
                            For Each Seg1 In b
                                If Seg1 <> "" Then
                                    If Mid(Seg1, 1, 1) = "G" Then
                                        TestsToRequest += "|" & GetTestName(Seg1) & Chr(94) & Chr(71)
                                        Seg2 = GetTestsFromGroup(Mid(Seg1, 2, Len(Seg1)))
                                        b2 = Seg2.Split(",")
                                        For Each Seg3 In b2
                                            If Seg3 <> "" Then
                                                ' At this third level a group is listed with "^G"
                                                ' but not expanded, so members nested any deeper
                                                ' never reach the list.
                                                If Mid(Seg3, 1, 1) = "G" Then TestsToRequest += "|" & GetTestName(Seg3) & Chr(94) & Chr(71) Else TestsToRequest += "|" & GetTestName(Seg3) & Chr(94) & Chr(84)
                                            End If
                                        Next
                                    Else
                                        TestsToRequest += "|" & GetTestName(Seg1) & Chr(94) & Chr(84)
                                    End If
                                End If
                            Next
                        Else
                            TestsToRequest += "|" & GetTestName(scSample2) & Chr(94) & Chr(84)
                        End If
                    End If
                Next
            Else
                If TestsToRequest = "" Then TestsToRequest = row.cells(2).value + "^T" Else TestsToRequest = TestsToRequest + "|" + row.cells(2).value + "^T"
            End If
        Next

        ' The request sheet is printed only when the grid produced at least one entry.
        If TestsToRequest <> "" Then
            ' print the page

            PrintDocument3.PrinterSettings.PrinterName = mdiform.BillPrinter

            ' Takes the first paper size named "A5" that the printer reports. If none is listed,
            ' the printer's default size stays.
            For i = 0 To PrintDocument3.PrinterSettings.PaperSizes.Count - 1
                If PrintDocument3.PrinterSettings.PaperSizes(i).PaperName = "A5" Then
                    PrintDocument3.DefaultPageSettings.PaperSize = PrintDocument3.PrinterSettings.PaperSizes(i)
                    Exit For
                End If
            Next
            PrintDocument3.DefaultPageSettings.Landscape = False

            PrintDocument3.Print()
            ' Logs the print with the technician name cut to its first 10 characters.
            mdiform.UpdateLog(Mid(mdiform.Technician, 1, 10), mdiform.TechID, 125)

        End If

    End Sub
    '-------------------------------------------

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Both values are set before the SMS form is shown, so it opens with this bill number and
        ' the "THANKS" type.
        mdiform.SMSType = "THANKS"
        SMSStatus.SMSBillNo = TxtBill.Text
        SMSStatus.Show()
    End Sub

    Private Sub LblName_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LblName.Click

    End Sub

    Private Sub cbodr_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbodr.Enter

    End Sub

    Private Sub cbodr_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles cbodr.GotFocus

    End Sub

    Private Sub cbodr_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cbodr.TextChanged

    End Sub

    Private Sub PrnLaser_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrnLaser.CheckedChanged, ChkCbc.CheckedChanged

    End Sub

    ''' <summary>
    ''' Every vertical position comes from the running counters tMargin and Mtop. Centred lines
    ''' start at x = 140 minus half their width, so text 100 units wide starts at 90. Rates and
    ''' totals end at x = 280.
    ''' </summary>
    Private Sub PrintDocument2_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument2.PrintPage

        Dim PosX As Single
        Dim Mtop, rh, gap, i As Integer
        Dim Seg As String


        ' With no bill number nothing is drawn. HasMorePages is never set, so the output is always
        ' a single page.
        If ActBillNumber <> "" Then
            'print report compressed
            tMargin = 0

            'print Name of LAB
            PosX = Convert.ToSingle((140 - (e.Graphics.MeasureString(mdiform.LabName, NFont).Width / 2)))
            e.Graphics.DrawString(mdiform.LabName, NFont, Brushes.Black, PosX, tMargin)
            tMargin += 25

            ' LabAddress holds several lines separated by "|". Each one is centred on its own
            ' line, 15 units below the previous.
            Dim parts() As String = mdiform.LabAddress.Split("|"c)
            For Each Seg In parts
                PosX = Convert.ToSingle((140 - (e.Graphics.MeasureString(Seg, pFont).Width / 2)))
                e.Graphics.DrawString(Seg, pFont, Brushes.Black, PosX, tMargin)
                tMargin += 15
            Next Seg

            PosX = Convert.ToSingle((140 - (e.Graphics.MeasureString(mdiform.LabTel, pFont).Width / 2)))
            e.Graphics.DrawString(mdiform.LabTel, pFont, Brushes.Black, PosX, tMargin)
            tMargin += 25
            e.Graphics.DrawLine(Pens.Black, 0, tMargin, 300, tMargin)


            tMargin += 5
            e.Graphics.DrawString("BILL NO", pFont, Brushes.Black, 0, tMargin)
            e.Graphics.DrawString(": ", pFont, Brushes.Black, 60, tMargin)
            e.Graphics.DrawString(ActBillNumber, bFont, Brushes.Black, 66, tMargin)
            e.Graphics.DrawString(LblDate.Text, sFont, Brushes.Black, 160, tMargin)

            tMargin += 20
            'print Patient NAme
            e.Graphics.DrawString("Name", pFont, Brushes.Black, 0, tMargin)
            e.Graphics.DrawString(": ", pFont, Brushes.Black, 60, tMargin)
            ' Name plus age longer than 26 characters switches to sbFont, drawn 2 units lower. For
            ' example, a 20-character name with age "35Y" makes 26 characters and still uses
            ' bFont.
            If Len(LblName.Text & " (" & LblAge.Text & ")") > 26 Then
                e.Graphics.DrawString(LblName.Text & " (" & LblAge.Text & ")", sbFont, Brushes.Black, 66, tMargin + 2)
            Else
                e.Graphics.DrawString(LblName.Text & " (" & LblAge.Text & ")", bFont, Brushes.Black, 66, tMargin)
            End If
            If LblPhone.Text <> "" Then
                tMargin += 20
                e.Graphics.DrawString("Phone", pFont, Brushes.Black, 0, tMargin)
                e.Graphics.DrawString(": ", pFont, Brushes.Black, 60, tMargin)
                e.Graphics.DrawString(LblPhone.Text, bFont, Brushes.Black, 66, tMargin)
            End If

            tMargin += 20
            e.Graphics.DrawString("Ref.Dr.", pFont, Brushes.Black, 0, tMargin)
            e.Graphics.DrawString(": ", pFont, Brushes.Black, 60, tMargin)
            If Len(cbodr.Text) > 26 Then
                e.Graphics.DrawString(cbodr.Text, sFont, Brushes.Black, 66, tMargin + 2)
            Else
                e.Graphics.DrawString(cbodr.Text, pFont, Brushes.Black, 66, tMargin)
            End If

            tMargin += 20
            e.Graphics.DrawLine(Pens.Black, 0, tMargin, 300, tMargin)


            tMargin += 5
            e.Graphics.DrawString("TEST NAME", bFont, Brushes.Black, 0, tMargin)
            e.Graphics.DrawString("RATE", bFont, Brushes.Black, 230, tMargin)

            tMargin += 25
            e.Graphics.DrawLine(Pens.Black, 0, tMargin, 300, tMargin)
            'Draw your table here

            Mtop = tMargin - 20
            gap = 25
            rh = 0
            ' Rows start at StartTest. There is no page break, so a long list keeps going down the
            ' same page.
            For i = StartTest To DGW1.RowCount - 1

                Mtop += gap
                If Len(DGW1.Rows(i).Cells(2).Value) > 30 Then
                    e.Graphics.DrawString(DGW1.Rows(i).Cells(2).Value, sFont, Brushes.Black, 0, Mtop + 2)
                Else
                    e.Graphics.DrawString(DGW1.Rows(i).Cells(2).Value, pFont, Brushes.Black, 0, Mtop)
                End If
                e.Graphics.DrawString(DGW1.Rows(i).Cells(3).Value, pFont, Brushes.Black, 280 - e.Graphics.MeasureString(DGW1.Rows(i).Cells(3).Value, pFont).Width, Mtop)
            Next

            ' Leaves 15 units below the last row before the rule above the totals.
            Mtop += gap + 15


            'horizontal line above Totals
            e.Graphics.DrawLine(Pens.Black, 0, Mtop, 300, Mtop)

            Mtop += 5
            e.Graphics.DrawString("Total", bFont, Brushes.Black, 80, Mtop)
            e.Graphics.DrawString(TxtTotal.Text, bFont, Brushes.Black, 280 - e.Graphics.MeasureString(TxtTotal.Text, bFont).Width, Mtop)
            ' With a discount, Discount and G.Total lines are added, making the block 100 units
            ' tall instead of 60.
            If Val(TxtDiscount.Text) > 0 Then
                e.Graphics.DrawString("Discount", bFont, Brushes.Black, 80, Mtop + 20)
                e.Graphics.DrawString(TxtDiscount.Text, bFont, Brushes.Black, 280 - e.Graphics.MeasureString(TxtDiscount.Text, bFont).Width, Mtop + 20)

                e.Graphics.DrawString("G.Total", bFont, Brushes.Black, 80, Mtop + 40)
                e.Graphics.DrawString(Gtotal.Text, bFont, Brushes.Black, 280 - e.Graphics.MeasureString(Gtotal.Text, bFont).Width, Mtop + 40)

                e.Graphics.DrawString("Advance", bFont, Brushes.Black, 80, Mtop + 60)
                e.Graphics.DrawString(txtAdv.Text, bFont, Brushes.Black, 280 - e.Graphics.MeasureString(txtAdv.Text, bFont).Width, Mtop + 60)

                e.Graphics.DrawString("Balance", bFont, Brushes.Black, 80, Mtop + 80)
                e.Graphics.DrawString(TxtBalance.Text, bFont, Brushes.Black, 280 - e.Graphics.MeasureString(TxtBalance.Text, bFont).Width, Mtop + 80)

                Mtop += 100

            Else
                e.Graphics.DrawString("Advance", bFont, Brushes.Black, 80, Mtop + 20)
                e.Graphics.DrawString(txtAdv.Text, bFont, Brushes.Black, 280 - e.Graphics.MeasureString(txtAdv.Text, bFont).Width, Mtop + 20)

                e.Graphics.DrawString("Balance", bFont, Brushes.Black, 80, Mtop + 40)
                e.Graphics.DrawString(TxtBalance.Text, bFont, Brushes.Black, 280 - e.Graphics.MeasureString(TxtBalance.Text, bFont).Width, Mtop + 40)

                Mtop += 60
            End If

            e.Graphics.DrawLine(Pens.Black, 0, Mtop, 300, Mtop)

            e.Graphics.PageUnit = GraphicsUnit.Inch

        End If

    End Sub

    Private Sub PrintSmall()

        ' Resetting StartTest makes the receipt begin at the first grid row.
        StartTest = 0 ' change this to start testing in a diff page
        RepTest = 1 ' repeat the page after the next repeat number of rows

        Dim i As Integer


        If ActBillNumber = "" Then Exit Sub

        PrintDocument2.PrinterSettings.PrinterName = mdiform.BillPrinter

        ' Uses the printer's "A4" entry if it reports one; otherwise the default paper size stays.
        For i = 0 To PrintDocument2.PrinterSettings.PaperSizes.Count - 1
            If PrintDocument2.PrinterSettings.PaperSizes(i).PaperName = "A4" Then
                PrintDocument2.DefaultPageSettings.PaperSize = PrintDocument2.PrinterSettings.PaperSizes(i)
                Exit For
            End If
        Next
        PrintDocument2.DefaultPageSettings.Landscape = False

        PrintDocument2.Print()


    End Sub

    ''' <summary>
    ''' The laser bill on the bill printer, A5 or A4 by BillPaperSize.
    ''' </summary>
    Private Sub PrintNew()
        Dim Doc As Printing.PrintDocument = PrintLaserBill
        Try
            StartTest = 0
            RepTest = 1
            If ActBillNumber <> "" Then
                Doc.PrinterSettings.PrinterName = mdiform.BillPrinter
                Doc.DefaultPageSettings.Landscape = mdiform.BillLandScape
                ' Only the exact lowercase "a5" selects 580 x 830; any other value gives 830 x
                ' 1170. PaperSize takes hundredths of an inch, so these are about 5.8 x 8.3 and
                ' 8.3 x 11.7 inches.
                If mdiform.BillPaperSize = "a5" Then
                    Doc.DefaultPageSettings.PaperSize = New Printing.PaperSize("custom", 580, 830)
                Else
                    Doc.DefaultPageSettings.PaperSize = New Printing.PaperSize("custom", 830, 1170)
                End If
                Doc.Print()
            End If
        Catch ex As Exception
            ' Any exception raised while printing, not only a missing printer, ends up in this
            ' printer message.
            MsgBox("The Selected Printer " & mdiform.BillPrinter & " Not Find" & vbCrLf & vbCrLf & "Please go to Tools > Application Settings > Bill Printer" & vbCrLf & vbCrLf & "Select your Printer Name", MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the bill as printer text (ESC/P, 52 columns) to xFileName and sends it raw to the
    ''' bill printer.
    ''' </summary>
    Public Sub PrintRawData()
        xPrinterName = mdiform.BillPrinter
        ' The file sits in the application folder and is overwritten on every call.
        xFileName = Path.Combine(Application.StartupPath, "ClinicBill.txt")
        Dim w As New StreamWriter(xFileName)
        w.WriteLine(Chr(27) & Chr(106) & Chr(216) & Chr(27))
        w.WriteLine("")
        w.WriteLine("")
        ' ESC E ... ESC F print the bill number emphasised.
        w.WriteLine("BillNo    : " & Chr(27) & "E" & ActBillNumber.PadRight(15) & Chr(27) & "F" & LblDate.Text)
        w.WriteLine("Patient   : " & LblName.Text & " (" & LblAge.Text & ")")
        w.WriteLine("Ref By Dr.: " & cbodr.Text)
        ' The rule lines are 52 dashes, the width the header and row layout are built around.
        w.WriteLine(StrDup(52, "-"))
        w.WriteLine("Sl.No Test Name                             Amount")
        w.WriteLine(StrDup(52, "-"))
        For i As Integer = 0 To DGW1.Rows.Count - 1
            ' Str puts a leading space before positive numbers, and the serial is padded to 7
            ' columns. The name is padded to 43 minus the amount's length so the amount ends at
            ' column 50. For example, "250.00" pads the name to 37, giving 7 + 37 + 6 = 50. A
            ' longer name pushes the amount to the right.
            w.WriteLine(Str(DGW1.Rows(i).Cells(1).Value).PadRight(7) & CStr(DGW1.Rows(i).Cells(2).Value).PadRight(43 - Len(DGW1.Rows(i).Cells(3).Value)) & DGW1.Rows(i).Cells(3).Value)
        Next
        ' The list is padded to 10 rows so the totals keep their place.
        For i As Integer = DGW1.Rows.Count To 9
            w.WriteLine("")
        Next
        w.WriteLine(StrDup(52, "-"))
        ' With a discount, total and grand total share one line and discount and paid share the
        ' next. Otherwise only total and paid are shown, right-aligned.
        If Val(TxtDiscount.Text) > 0 Then
            w.WriteLine(Chr(27) & "E" & "     Total: " & TxtTotal.Text.PadLeft(10) & "        Grand Total: " & Gtotal.Text.PadLeft(8) & Chr(27) & "F")
            w.WriteLine(Chr(27) & "E" & "  Discount: " & TxtDiscount.Text.PadLeft(10) & "               Paid: " & txtAdv.Text.PadLeft(8) & Chr(27) & "F")
        Else
            w.WriteLine(Chr(27) & "E" & "                                    Total: " & TxtTotal.Text.PadLeft(8) & Chr(27) & "F")
            w.WriteLine(Chr(27) & "E" & "                                     Paid: " & txtAdv.Text.PadLeft(8) & Chr(27) & "F")
        End If
        ' Balance is printed unless its text is exactly "0.00", so "0" or an empty box still
        ' prints a line.
        If TxtBalance.Text <> "0.00" Then w.WriteLine(Chr(27) & "E" & "                                  Balance: " & TxtBalance.Text.PadLeft(8) & Chr(27) & "F")
        w.WriteLine(StrDup(52, "-"))
        ' Blank lines feed the paper on past the bill.
        For i As Integer = 1 To 20
            w.WriteLine("")
        Next
        ' The writer is closed before the file is read back, so all buffered text is in the file
        ' that gets sent.
        w.Close()
        RawPrinter.SendToPrinter("Bill " & ActBillNumber, File.ReadAllText(xFileName), xPrinterName)
    End Sub

    Private Sub SetHeaderNFooter()

        ' ClientID is used as the schema name, with backticks doubled so it stays inside the
        ' quoted identifier. Only the row with ID 'A01' is read.
        Query1 = "SELECT `Header`, `Footer` FROM `" & Replace(mdiform.ClientID, "`", "``") & "`.`Client` WHERE `ID` ='A01';"

        ' The Using block disposes the shared cn1 when the retry loop ends.
        Using cn1
            Dim retry As Boolean
            Do
            retry = False
            Try
                cn1.Open()
                Dim Cmd1 As New MySqlCommand(Query1, cn1)
                Me.read1 = Cmd1.ExecuteReader
                If read1.HasRows Then
                    Do While read1.Read
                        ' If several rows come back, the last one wins. A NULL column leaves
                        ' whatever stream was already in Header or Footer.
                        If Not IsDBNull(read1("Header")) Then Dim imgData1() As Byte = DirectCast(read1("Header"), Byte()) : Me.Header = New IO.MemoryStream(imgData1)
                        If Not IsDBNull(read1("Footer")) Then Dim imgData2() As Byte = DirectCast(read1("Footer"), Byte()) : Me.Footer = New IO.MemoryStream(imgData2)
                    Loop
                Else
                    ' With no matching row, both images are cleared.
                    Me.Header = Nothing
                    Me.Footer = Nothing
                End If
                cn1.Close()
            Catch myerror As MySql.Data.MySqlClient.MySqlException
                cn1.Close()
                ' Retry runs the whole open-and-read sequence again. Cancel leaves Header and
                ' Footer as they were before the call.
                retry = MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation) = DialogResult.Retry
            End Try
            Loop While retry
        End Using

    End Sub

End Class
