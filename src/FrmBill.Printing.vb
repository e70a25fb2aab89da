' Handles the bill form's buttons for saving, cancelling, PDF export, bill printing, test request
' forms and sample barcode stickers, together with the page handlers that draw them. btnTR_Click
' flattens the grid's tests and groups into the shared TestsToRequest string. PrintTR_PrintPage,
' PrintTrThermal_PrintPage and PrintRawData then read that string back. LaserBill picks and sizes
' the bill document that both btnPrint_Click and PrintNewToFile print, resetting StartTest and
' RepTest first. PrnLaser chooses laser or thermal/dot-matrix output, and printer names and layout
' options come from mdiform.
Partial Public Class FrmBill
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds TestsToRequest as "Name^G" or "Name^T" entries joined by "|", where G marks a group
    ''' and T a test, then prints it on the chosen printer type. Grid column 0 holds the code ("G"
    ''' plus a group id for groups) and column 2 the display name.
    ''' </summary>
    Private Sub btnTR_Click(sender As Object, e As EventArgs) Handles btnTR.Click
        TestsToRequest = ""
        For Each row In DGW1.Rows
            If Mid(CStr(row.cells(0).value), 1, 1) = "G" Then
                If TestsToRequest = "" Then
                    TestsToRequest = row.cells(2).value + "^G"
                Else
                    TestsToRequest = TestsToRequest + "|" + row.cells(2).value + "^G"
                End If
                ' Group contents come back as a comma list. Entries starting with "G" are
                ' subgroups, expanded here up to three levels deep; a group found at the third
                ' level is listed but not opened. Empty entries, such as after a trailing comma,
                ' are skipped. Example: a row coded "G4" whose group holds "G9,15," gives its name
                ' ^G, then GetTestName("G9") ^G, the members of group 9, and GetTestName("15") ^T.
                Dim Test1 As String = GetTestsFromGroup(Mid(CStr(row.cells(0).value), 2, Len(row.cells(0).value)))
                Dim Tests1() As String = Test1.Split(",")
                For Each Detail1 In Tests1
                    If Detail1 <> "" Then
                        If Mid(Detail1, 1, 1) = "G" Then
                            TestsToRequest = TestsToRequest + "|" + GetTestName(Detail1) + "^G"
                            Dim Test2 As String = GetTestsFromGroup(Mid(Detail1, 2, Len(Detail1)))
                            Dim Tests2() As String = Test2.Split(",")
                            For Each Detail2 In Tests2
                                If Detail2 <> "" Then
                                    If Mid(Detail2, 1, 1) = "G" Then
                                        TestsToRequest = TestsToRequest + "|" + GetTestName(Detail2) + "^G"
                                        Dim Test3 As String = GetTestsFromGroup(Mid(Detail2, 2, Len(Detail2)))
                                        Dim Tests3() As String = Test3.Split(",")
                                        For Each Detail3 In Tests3
                                            If Detail3 <> "" Then
                                                If Mid(Detail3, 1, 1) = "G" Then
                                                    TestsToRequest = TestsToRequest + "|" + GetTestName(Detail3) + "^G"
                                                Else
                                                    TestsToRequest = TestsToRequest + "|" + GetTestName(Detail3) + "^T"
                                                End If
                                            End If
                                        Next
                                    Else
                                        TestsToRequest = TestsToRequest + "|" + GetTestName(Detail2) + "^T"

                                    End If
                                End If
                            Next
                        Else
                            TestsToRequest = TestsToRequest + "|" + GetTestName(Detail1) + "^T"
                        End If
                    End If
                Next
            Else
                ' Plain tests use the grid's own name, not GetTestName.
                If TestsToRequest = "" Then
                    TestsToRequest = row.cells(2).value + "^T"
                Else
                    TestsToRequest = TestsToRequest + "|" + row.cells(2).value + "^T"
                End If
            End If
        Next
        ' Nothing prints when the grid gave no entries.
        If TestsToRequest <> "" Then
            If PrnLaser.Checked Then
                PrintTR.PrinterSettings.PrinterName = mdiform.BillPrinter
                PrintTR.DefaultPageSettings.Landscape = mdiform.BillLandScape
                If mdiform.BillPaperSize = "a5" Then
                    ' PaperSize is in hundredths of an inch: 580 x 830 is about A5 and 830 x 1170
                    ' about A4.
                    PrintTR.DefaultPageSettings.PaperSize = New Printing.PaperSize("custom", 580, 830)
                Else
                    PrintTR.DefaultPageSettings.PaperSize = New Printing.PaperSize("custom", 830, 1170)
                End If
                PrintTR.Print()
            Else
                If mdiform.PrinterType.ToLower = "thermal" Then
                    ' The thermal paper length grows by 20 per entry, matching the 20 step in
                    ' PrintTrThermal_PrintPage; 10 entries give 150 + 200 = 350.
                    StartTest = 0
                    RepTest = 1
                    PrintTrThermal.PrinterSettings.PrinterName = mdiform.BillPrinter
                    PrintTrThermal.DefaultPageSettings.Landscape = False
                    PrintTrThermal.DefaultPageSettings.PaperSize = New Printing.PaperSize("custom", 320, 150 + (TestsToRequest.Split("|").Count * 20))
                    PrintTrThermal.Print()
                ElseIf mdiform.PrinterType.ToLower = "dotmatrix" Then
                    ' Any failure while sending the raw text is reported as the printer not being
                    ' found. Printer types other than thermal or dotmatrix print nothing on this
                    ' path.
                    Try
                        PrintRawData()
                    Catch ex As Exception
                        MsgBox("The Selected Printer " & mdiform.BillPrinter & " Not Find", MsgBoxStyle.Critical)
                    End Try
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens the SMS status window for this bill with the THANKS message type.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        mdiform.SMSType = "THANKS"
        SMSStatus.SMSBillNo = TxtBill.Text
        SMSStatus.Show()
    End Sub

    Private Sub btnExportPDF_Click(sender As Object, e As EventArgs) Handles btnExportPDF.Click
        If DGW1.RowCount > 0 Then
            ' TOrder is reset before every save. Bill numbers longer than five characters are
            ' resaved under the same number; otherwise only a new bill is saved, and the form then
            ' shows the number it was given. When neither holds, nothing is saved but the PDF is
            ' still written.
            TOrder = 0
            If Len(TxtBill.Text) > 5 Then
                SaveBILL(TxtBill.Text)
                TxtBill.Text = TxtBill.Text
            ElseIf newBill = True Then
                SaveBILL("NewBill")
                TxtBill.Text = NewBillNo

            End If
            mdiform.PopulateTree()
            PrintNewToFile()
            Exit Sub
        Else
            MsgBox("No Tests Selected")
        End If
    End Sub

    Private Sub BtnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.Click
        ' Saves as btnExportPDF_Click does, without the PDF.
        If DGW1.RowCount > 0 Then
            TOrder = 0
            If Len(TxtBill.Text) > 5 Then
                SaveBILL(TxtBill.Text)
            ElseIf newBill = True Then
                SaveBILL("NewBill")
                TxtBill.Text = NewBillNo
            End If
            mdiform.PopulateTree()
        Else
            MsgBox("No Tests Selected")
        End If
    End Sub

    Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click
        ' The document PrintNewToFile prints, or the thermal bill, on the bill printer.
        Dim Doc As Printing.PrintDocument = LaserBill()
        ' LaserBill is called first even for thermal output, so StartTest and RepTest are reset
        ' either way. The thermal length is 350 plus 25 per grid row: 8 rows give 550.
        If Not PrnLaser.Checked Then
            Doc = PrintThermalBill
            Doc.DefaultPageSettings.PaperSize = New Printing.PaperSize("custom", 320, 350 + (DGW1.RowCount * 25))
        End If
        Try
            Doc.PrinterSettings.PrinterName = mdiform.BillPrinter
            Doc.Print()
        Catch ex As Exception
            MsgBox("The Selected Printer " & mdiform.BillPrinter & " Not Find" & vbCrLf & vbCrLf & "Please go to Tools > Application Settings > Bill Printer" & vbCrLf & vbCrLf & "Select your Printer Name", MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub BtnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnNext.Click
        ' Val reads non-numeric text as 0, so "abc" becomes "1"; "1005" becomes "1006".
        TxtBill.Text = Val(TxtBill.Text) + 1
    End Sub

    Private Sub BtnPre_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnPre.Click
        TxtBill.Text = Val(TxtBill.Text) - 1
    End Sub

    Private Sub btnTRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTRemove.Click
        If MsgBox("Do you want to Cancel the Bill " & TxtBill.Text & " ?", MsgBoxStyle.YesNo, "Cancel Bill") = MsgBoxResult.Yes Then
            ' Status "-1" marks a cancelled bill, locked as loadCustomerData locks one.
            UpdateBillStatus(TxtBill.Text, "-1")
            ' Only the PDF and test-request buttons are disabled; saving and printing stay
            ' available.
            mdiform.BillStatus = "-1"
            CancelledBill = True
            btnExportPDF.Enabled = False
            btnTR.Enabled = False
        End If
    End Sub

    Private Sub BtnBarcode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnBarcode.Click
        Dim a
        a = InputBox("How many Stickers needed to print?", "Print Sample Barcode", "0")
        ' As Clinic Bills and Patient Entry: only 1 to 5 stickers print.
        If Val(a) < 1 Or Val(a) > 5 Then Exit Sub
        Bcc1.Data = TxtBill.Text
        ' The barcode travels through a temporary image that PrintBar_PrintPage reads back. Print
        ' raises PrintPage before returning, so the delete below runs after drawing, and it runs
        ' even when printing failed.
        Bcc1.SaveToFile(Application.UserAppDataPath + "\SampleID.jpg")
        Try
            PrintBar.PrinterSettings.PrinterName = mdiform.BcodePrinter
            PrintBar.PrinterSettings.Copies = Val(a)
            PrintBar.Print()
        Catch ex As Exception
            MsgBox("The Selected Printer " & mdiform.BcodePrinter & " Not Find", MsgBoxStyle.Critical)
        End Try
        System.IO.File.Delete(Application.UserAppDataPath + "\SampleID.jpg")
    End Sub

    Private Sub btnEditCustomer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEditCustomer.Click
        ' Patient Entry on the bill's patient, as the main window's search opens one.
        If LblCid.Text <> "" Then mdiform.OpenPatient(LblCid.Text)
    End Sub

    Private Sub PrintBar_PrintPage(ByVal sender As Object, _
          ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintBar.PrintPage

        e.Graphics.DrawString(LblName.Text, bFont, Brushes.Black, 10, 10)
        e.Graphics.DrawString(LblAge.Text, pFont, Brushes.Black, 10, 25)
        ' Disposing releases the file lock that Image.FromFile holds, so the later delete can
        ' succeed.
        Dim img As Image = Image.FromFile(Application.UserAppDataPath + "\SampleID.jpg")
        e.Graphics.DrawImage(img, 0, 40, 170, 40)
        img.Dispose()
        System.IO.File.Delete(Application.StartupPath + "\SampleID.jpg")

        ' The bottom row holds the SIDNo label, the bill number in the bold font, then the first
        ' six characters of the date.
        e.Graphics.DrawString(mdiform.SIDNo, sFont, Brushes.Black, 10, 80)
        e.Graphics.DrawString(TxtBill.Text, bFont, Brushes.Black, 50, 77)
        e.Graphics.DrawString(Mid(LblDate.Text, 1, 6), sFont, Brushes.Black, 120, 80)
    End Sub

    Private Sub PrnLaser_Click(sender As Object, e As EventArgs) Handles PrnLaser.Click
        ' Stored so the laser or thermal choice persists across sessions.
        My.Settings.LaserPrint = PrnLaser.CheckState
        My.Settings.Save()
    End Sub

    Private Sub PrintTR_PrintPage(sender As Object, e As Drawing.Printing.PrintPageEventArgs) Handles PrintTR.PrintPage
        Dim Lpos As Integer, Cx, TWidth, TStartPos As Single
        ' The title is centred on x = 300 from the left margin, so a 200-wide title starts at Lpos
        ' + 200. Without the header, the block is moved up to the top margin less 30.
        Lpos = mdiform.BillLeftMargin
        If mdiform.BillHeader = "yes" Then
            tMargin = 20
            TWidth = 300
            Cx = e.Graphics.MeasureString("TEST REQUEST FORM", NFont).Width
            TStartPos = Convert.ToSingle(TWidth - (Cx / 2))
            e.Graphics.DrawString("TEST REQUEST FORM", NFont, Brushes.Black, Lpos + TStartPos, tMargin)
            e.Graphics.DrawLine(Pens.Black, Lpos + 20, tMargin + 30, Lpos + 560, tMargin + 30)
        Else
            tMargin = Val(mdiform.BillTopMargin - 30)
        End If

        e.Graphics.DrawString(mdiform.BillNo, pFont, Brushes.Black, Lpos + 40, tMargin + 40)
        e.Graphics.DrawString(mdiform.PName, pFont, Brushes.Black, Lpos + 40, tMargin + 60)
        e.Graphics.DrawString(":", pFont, Brushes.Black, Lpos + 100, tMargin + 40)
        e.Graphics.DrawString(":", pFont, Brushes.Black, Lpos + 100, tMargin + 60)
        e.Graphics.DrawString(TxtBill.Text, bFont, Brushes.Black, Lpos + 106, tMargin + 40)
        e.Graphics.DrawString(LblName.Text, bFont, Brushes.Black, Lpos + 106, tMargin + 60)
        e.Graphics.DrawString(LblDate.Text, pFont, Brushes.Black, Lpos + 350, tMargin + 40)
        e.Graphics.DrawString(mdiform.AgeSex, pFont, Brushes.Black, Lpos + 350, tMargin + 60)
        e.Graphics.DrawString(":" + LblAge.Text, pFont, Brushes.Black, Lpos + 420, tMargin + 60)

        e.Graphics.DrawLine(Pens.Black, Lpos + 20, tMargin + 80, Lpos + 560, tMargin + 80)

        ' Tests fill columns top-down: each entry moves down by XMax, and passing tMax starts a
        ' new column tHSpace to the right. Under 50 entries, columns are 240 apart; over 75, rows
        ' are 20 apart and run to 800; otherwise columns are 180 apart with rows 25 apart.
        Dim tCount, tStart, tMax, tHSpace, tTMargin, XMax As Integer
        tStart = Lpos + 60
        tCount = TestsToRequest.Split("|").Count
        tMax = 750
        tHSpace = 180
        tTMargin = tMargin + 110
        XMax = 25
        If tCount < 50 Then
            tStart = Lpos + 60
            tHSpace = 240
        ElseIf tCount > 75 Then
            tStart = Lpos + 20
            XMax = 20
            tMax = 800
        End If

        For Each ThisTest In TestsToRequest.Split("|")
            ' Groups use suFont and tests sFont; every entry carries "^" because btnTR_Click
            ' builds each one that way.
            If ThisTest.Split("^")(1) = "G" Then
                e.Graphics.DrawString(ThisTest.Split("^")(0), suFont, Brushes.Black, tStart, tTMargin)
            Else
                e.Graphics.DrawString(ThisTest.Split("^")(0), sFont, Brushes.Black, tStart, tTMargin)
            End If
            e.Graphics.DrawLine(Pens.Silver, Lpos + 20, tTMargin + 15, Lpos + 560, tTMargin + 15)
            tTMargin = tTMargin + XMax
            ' With tMargin 20 the first row is at 130 and the 25th is drawn at 730; the next step
            ' reaches 755 > 750, so each column holds 25 entries at the default spacing.
            If tTMargin > tMax Then
                tTMargin = tMargin + 110
                tStart = tStart + tHSpace
            End If
        Next

        e.Graphics.PageUnit = GraphicsUnit.Inch

    End Sub

    Private Sub PrintTrThermal_PrintPage(sender As Object, e As Drawing.Printing.PrintPageEventArgs) Handles PrintTrThermal.PrintPage
        Dim Cx, Spc As Single
        ' The whole form goes on one page, whose length btnTR_Click sized from the entry count.
        ' The title is centred on x = 140.
        tMargin = 0
        Cx = e.Graphics.MeasureString("TEST REQUEST FORM", NFont).Width
        Spc = Convert.ToSingle(140 - (Cx / 2))
        e.Graphics.DrawString("TEST REQUEST FORM", NFont, Brushes.Black, Spc, tMargin + 10)

        tMargin = tMargin + 40
        e.Graphics.DrawLine(Pens.Black, 0, tMargin, 300, tMargin)

        tMargin = tMargin + 5
        e.Graphics.DrawString(mdiform.BillNo, pFont, Brushes.Black, 0, tMargin)
        e.Graphics.DrawString(": ", pFont, Brushes.Black, 60, tMargin)
        e.Graphics.DrawString(TxtBill.Text, bFont, Brushes.Black, 66, tMargin)
        e.Graphics.DrawString(LblDate.Text, sFont, Brushes.Black, 160, tMargin)
        tMargin = tMargin + 20
        e.Graphics.DrawString(mdiform.PName, pFont, Brushes.Black, 0, tMargin)
        e.Graphics.DrawString(": ", pFont, Brushes.Black, 60, tMargin)
        ' A name plus age over 26 characters uses the other font, nudged down by 2.
        If Len(LblName.Text + " (" + LblAge.Text + ")") > 26 Then
            e.Graphics.DrawString(LblName.Text + " (" + LblAge.Text + ")", sbFont, Brushes.Black, 66, tMargin + 2)
        Else
            e.Graphics.DrawString(LblName.Text + " (" + LblAge.Text + ")", bFont, Brushes.Black, 66, tMargin)
        End If
        ' The phone row appears only when there is a phone. With it the first test lands at 130,
        ' without it at 110, both inside the 150 base length.
        If LblPhone.Text <> "" Then
            tMargin = tMargin + 20
            e.Graphics.DrawString(mdiform.Phone, pFont, Brushes.Black, 0, tMargin)
            e.Graphics.DrawString(": ", pFont, Brushes.Black, 60, tMargin)
            e.Graphics.DrawString(LblPhone.Text, bFont, Brushes.Black, 66, tMargin)
        End If
        tMargin = tMargin + 20
        e.Graphics.DrawString(mdiform.RefBy, pFont, Brushes.Black, 0, tMargin)
        e.Graphics.DrawString(": ", pFont, Brushes.Black, 60, tMargin)
        If Len(cbodr.Text) > 26 Then
            e.Graphics.DrawString(cbodr.Text, sFont, Brushes.Black, 66, tMargin + 2)
        Else
            e.Graphics.DrawString(cbodr.Text, pFont, Brushes.Black, 66, tMargin)
        End If
        tMargin = tMargin + 20
        e.Graphics.DrawLine(Pens.Black, 0, tMargin, 300, tMargin)

        tMargin = tMargin + 25
        ' Tests start 5 below the rule and step down 20 each, in a single column.
        Dim TMargin2 As Integer = tMargin - 20
        Dim TSpace, LPos As Integer
        TSpace = 20
        LPos = 0
        For Each ThisTest In TestsToRequest.Split("|")
            If ThisTest.Split("^")(1) = "G" Then
                e.Graphics.DrawString(ThisTest.Split("^")(0), suFont, Brushes.Black, 0, TMargin2)
            Else
                e.Graphics.DrawString(ThisTest.Split("^")(0), sFont, Brushes.Black, 0, TMargin2)
            End If
            e.Graphics.DrawLine(Pens.Silver, 0, TMargin2 + 15, 300, TMargin2 + 15)

            TMargin2 = TMargin2 + TSpace
        Next

        e.Graphics.PageUnit = GraphicsUnit.Inch

    End Sub

    ''' <summary>
    ''' The laser bill (the double-rate one when DoubleRates is not "no"), on A5 or A4 by BillPaperSize.
    ''' </summary>
    Private Function LaserBill() As Printing.PrintDocument
        ' Assigning to the function name sets its return value, and the page settings are set on
        ' the chosen document on every call.
        StartTest = 0
        RepTest = 1
        LaserBill = PrintLaserBill
        If mdiform.DoubleRates <> "no" Then LaserBill = PrintBillDoubleRate
        LaserBill.DefaultPageSettings.Landscape = mdiform.BillLandScape
        If mdiform.BillPaperSize = "a5" Then
            LaserBill.DefaultPageSettings.PaperSize = New Printing.PaperSize("custom", 580, 830)
        Else
            LaserBill.DefaultPageSettings.PaperSize = New Printing.PaperSize("custom", 830, 1170)
        End If
    End Function

    ''' <summary>
    ''' Prints the laser bill to a PDF file named after the patient and the bill, in PDFFolder, or on
    ''' the Desktop when that is "desktop" or does not exist, as the report's PrintToPDF does.
    ''' </summary>
    Private Sub PrintNewToFile()
        Dim Doc As Printing.PrintDocument = LaserBill()
        Dim Folder As String = mdiform.PDFFolder
        ' A missing or non-existent folder falls back to the Desktop.
        If Folder Is Nothing OrElse Folder.ToLower = "desktop" OrElse Not System.IO.Directory.Exists(Folder) Then Folder = My.Computer.FileSystem.SpecialDirectories.Desktop
        ' Path.Combine, as the printer (not .NET) writes the file.
        Dim filefullpath As String = System.IO.Path.Combine(Folder, LblName.Text.Replace("/", "").Replace("\", "") & "_" & ActBillNumber & ".pdf")
        ' Without the platform's PDF printer, the bill printer receives the print-to-file request.
        If Printing.PrinterSettings.InstalledPrinters.Cast(Of String)().Contains("Microsoft Print to PDF") Then
            Doc.PrinterSettings.PrinterName = "Microsoft Print to PDF"
        Else
            Doc.PrinterSettings.PrinterName = mdiform.BillPrinter
        End If
        Doc.PrinterSettings.PrintToFile = True
        Doc.PrinterSettings.PrintFileName = filefullpath
        Doc.Print()
        ' Turned off again because btnPrint_Click prints the same document to paper.
        Doc.PrinterSettings.PrintToFile = False
        MsgBox("PDF File Saved to " & filefullpath & " !!!", MsgBoxStyle.Information, Nothing)
    End Sub

    ''' <summary>
    ''' The test request as plain text, one line per test or group, for a dot-matrix bill printer.
    ''' </summary>
    Public Sub PrintRawData()
        ' Expects TestsToRequest as built by btnTR_Click; an entry without "^" would throw. Groups
        ' are printed flush left and tests indented three spaces, between 52-dash rules.
        Dim sText As New System.Text.StringBuilder()
        sText.AppendLine("TEST REQUEST FORM")
        sText.AppendLine(mdiform.BillNo & " : " & TxtBill.Text & "    " & LblDate.Text)
        sText.AppendLine(mdiform.PName & " : " & LblName.Text & " (" & LblAge.Text & ")")
        sText.AppendLine(mdiform.RefBy & " : " & cbodr.Text)
        sText.AppendLine(New String("-"c, 52))
        For Each ThisTest In TestsToRequest.Split("|")
            If ThisTest.Split("^")(1) = "G" Then
                sText.AppendLine(ThisTest.Split("^")(0))
            Else
                sText.AppendLine("   " & ThisTest.Split("^")(0))
            End If
        Next
        sText.AppendLine(New String("-"c, 52))
        RawPrinter.SendToPrinter("Test Request", sText.ToString(), mdiform.BillPrinter)
    End Sub
End Class
