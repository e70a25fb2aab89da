' Prints the current clinic bill in one of two ways: through the form's PrintDocument components
' on a page printer, or as a fixed-width text file sent raw to the bill printer. The laser path
' picks a document by the double-rate setting, sets printer name, orientation and paper size from
' mdiform, then calls Print. The raw path writes ClinicBill.txt beside the executable and then
' previews it or sends it to xPrinterName. Both paths need ActBillNumber, and the raw path needs
' xPrinterName set before the file is written.
Imports System.Drawing.Imaging
Imports System.Drawing.Printing
Imports System.IO
Imports easyLAB1.DB

Partial Public Class Clinic_Billing
    Inherits System.Windows.Forms.Form

    ' Default printer set
    Public Function SetDefaultPrinter(ByVal strPrinterName As String) As Boolean
        ' Uses the WScript.Network COM object through late binding, so any failure, such as an
        ' unknown printer name or a missing COM component, returns False instead of throwing.
        Try
            Dim objWShell As Object = CreateObject("WScript.Network")
            objWShell.SetDefaultPrinter(strPrinterName)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Private Sub BtnQuote_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Delegates to PrintBill, which chooses the laser or raw output path.
        PrintBill()
    End Sub
    Private Sub PrintBill()
        Try
            ' A checked PrnLaser selects the PrintDocument path; otherwise the bill goes out as
            ' raw text, and raw-path errors land in the catch below.
            If PrnLaser.Checked = True Then
                PrintNew()
            Else : PrintRawData()
            End If
        Catch ex As Exception
            MsgBox("The Selected Printer " & mdiform.BillPrinter & " Not Find" & vbCrLf & vbCrLf & "Please go to Tools > Application Settings > Bill Printer" & vbCrLf & vbCrLf & "Select your Printer Name", MsgBoxStyle.Critical)
        End Try

    End Sub

    'print laser bill
    Private Sub PrintNew()
        ' Only the exact lowercase text "no" selects PrintLaserBill; any other value prints
        ' through PrintBillDoubleRate with the same settings.
        If mdiform.DoubleRates = "no" Then
            Try
                ' StartTest and RepTest are reset to 0 and 1 before each print run.
                StartTest = 0
                RepTest = 1
                ' With no bill number, nothing is printed and no message is shown.
                If ActBillNumber <> "" Then
                    PrintLaserBill.PrinterSettings.PrinterName = mdiform.BillPrinter
                    PrintLaserBill.DefaultPageSettings.Landscape = mdiform.BillLandScape
                    ' PaperSize takes hundredths of an inch, so 580 x 830 is 5.8 x 8.3 inches and
                    ' 830 x 1170 is 8.3 x 11.7 inches. The match is case-sensitive, so "A5" gets
                    ' the larger size.
                    If mdiform.BillPaperSize = "a5" Then
                        PrintLaserBill.DefaultPageSettings.PaperSize = New System.Drawing.Printing.PaperSize("custom", 580, 830)
                    Else
                        PrintLaserBill.DefaultPageSettings.PaperSize = New System.Drawing.Printing.PaperSize("custom", 830, 1170)
                    End If
                    PrintLaserBill.Print()
                End If
            Catch ex As Exception
                MsgBox("The Selected Printer " & mdiform.BillPrinter & " Not Find" & vbCrLf & vbCrLf & "Please go to Tools > Application Settings > Bill Printer" & vbCrLf & vbCrLf & "Select your Printer Name", MsgBoxStyle.Critical)
            End Try
        Else
            Try
                StartTest = 0
                RepTest = 1
                ' Same guard and page setup as the branch above, applied to the double-rate
                ' document.
                If ActBillNumber <> "" Then
                    PrintBillDoubleRate.PrinterSettings.PrinterName = mdiform.BillPrinter
                    PrintBillDoubleRate.DefaultPageSettings.Landscape = mdiform.BillLandScape
                    If mdiform.BillPaperSize = "a5" Then
                        PrintBillDoubleRate.DefaultPageSettings.PaperSize = New System.Drawing.Printing.PaperSize("custom", 580, 830)
                    Else
                        PrintBillDoubleRate.DefaultPageSettings.PaperSize = New System.Drawing.Printing.PaperSize("custom", 830, 1170)
                    End If
                    PrintBillDoubleRate.Print()
                End If
            Catch ex As Exception
                MsgBox("The Selected Printer " & mdiform.BillPrinter & " Not Find" & vbCrLf & vbCrLf & "Please go to Tools > Application Settings > Bill Printer" & vbCrLf & vbCrLf & "Select your Printer Name", MsgBoxStyle.Critical)
            End Try
        End If
    End Sub

    Private Sub PrintTestRequest()
        Try
            If ActBillNumber <> "" Then
                PrintDocument3.PrinterSettings.PrinterName = mdiform.BillPrinter
                Dim i As Integer
                ' Looks for a paper whose name is exactly "A5" among the printer's sizes and keeps
                ' the document's default size if none matches.
                For i = 0 To PrintDocument3.PrinterSettings.PaperSizes.Count - 1
                    If PrintDocument3.PrinterSettings.PaperSizes(i).PaperName = "A5" Then : PrintDocument3.DefaultPageSettings.PaperSize = PrintDocument3.PrinterSettings.PaperSizes(i) : Exit For
                    End If
                Next
                ' The test request is always portrait, whatever BillLandScape says.
                PrintDocument3.DefaultPageSettings.Landscape = False

                PrintDocument3.Print()
            End If
        Catch ex As Exception
            MsgBox("The Selected Printer " & mdiform.BillPrinter & " Not Find" & vbCrLf & vbCrLf & "Please go to Tools > Application Settings > Bill Printer" & vbCrLf & vbCrLf & "Select your Printer Name", MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Returns enough spaces to pad Value out to sLen columns. For example, vSpace("12.50", 8)
    ''' gives 3 spaces, so the text right-aligns in 8 columns. A Value as long as or longer than
    ''' sLen gives an empty string.
    ''' </summary>
    Public Function vSpace(ByVal Value As String, ByVal sLen As Integer) As String
        vSpace = ""
        For i As Integer = 1 To sLen - Len(Value)
            vSpace = vSpace & " "
        Next i
        Return vSpace
    End Function


    Public Sub PrintRawData()
        ' xPrinterName must be set first because WriteRawDataToTxtFile sends to that field.
        xPrinterName = mdiform.BillPrinter
        WriteRawDataToTxtFile(False)
    End Sub

    ''' <summary>
    ''' Writes the bill's printer text to xFileName, then opens that file (Preview) or sends it raw
    ''' to xPrinterName.
    ''' </summary>
    Private Sub WriteRawDataToTxtFile(ByVal Preview As Boolean)
        ' The file is overwritten on every call, so a preview and a later print share the same
        ' path.
        xFileName = Path.Combine(Application.StartupPath, "ClinicBill.txt")
        Dim xFileWriter As New StreamWriter(xFileName)
        WriteIntoTextFile(xFileWriter, 0, DGW1.Rows.Count - 1)
        ' The writer is closed before the file is read back or opened, so every written line is
        ' flushed to disk first.
        xFileWriter.Close()
        If Preview Then
            Process.Start(xFileName)
        Else
            RawPrinter.SendToPrinter("Bill " & ActBillNumber, File.ReadAllText(xFileName), xPrinterName)
        End If
    End Sub


    Protected Sub WriteIntoTextFile(ByRef xFileWriter As StreamWriter, ByVal FirstIndex As Integer, ByVal LastIndex As Integer)
        ' The format "{0,0}" has width 0, so each argument is written unpadded. This first line
        ' sends an escape sequence to the printer before the header.
        xFileWriter.WriteLine("{0,0}", Chr(27) & Chr(106) & Chr(216) & Chr(27))
        xFileWriter.WriteLine("")
        xFileWriter.WriteLine("")

        Dim Age As String
        Dim Gen As String
        ' An age of 0 is left blank, so the patient line shows only the month text and gender.
        If CusAge.Text <> 0 Then Age = CusAge.Text Else Age = ""
        If male.Checked = True Then Gen = "Male" Else Gen = "Female"

        If ActBillNumber <> "" Then
            ' The Chr(27) "E" and Chr(27) "F" pair brackets the bill number; the same pair wraps
            ' the totals lines below.
            xFileWriter.WriteLine("{0,0}", "BillNo    " & vSpace("   BillNo    ", 10) & ": " & Chr(27) & "E" & ActBillNumber & vSpace(ActBillNumber, 15) & Chr(27) & "F" & Format(Now, "dd-MMM-yyyy hh:mm tt"))
        Else
            ' Without a bill number, the header reads as a test quotation and uses no escape
            ' codes.
            xFileWriter.WriteLine("{0,0}", "BillNo    " & vSpace("   BillNo    ", 10) & ": " & "Quotation for Tests" & vSpace("Quotation for Tests", 15) & Format(Now, "dd-MMM-yyyy hh:mm tt"))
        End If
        xFileWriter.WriteLine("{0,0}", "Patient   " & vSpace("   Patient   ", 10) & ": " & CusName.Text & " (" & Age & CusMonth.Text & "/" & Gen & ")")
        xFileWriter.WriteLine("{0,0}", "Ref By Dr." & vSpace("   Ref By Dr.", 10) & ": " & cbodr.Text)
        xFileWriter.WriteLine("{0,0}", DrawLine(52, "-"))
        xFileWriter.WriteLine("{0,0}", "Sl.No Test Name                             Amount")

        xFileWriter.WriteLine("{0,0}", DrawLine(52, "-"))

        For i As Integer = 0 To DGW1.Rows.Count - 1
            ' Str adds a leading space to non-negative numbers, so serial 1 becomes " 1" and is
            ' padded to 7 columns. The name is padded by the combined length of name and amount,
            ' so the amount ends at column 43 of that field.
            xFileWriter.WriteLine("{0,0}", Str(DGW1.Rows(i).Cells(1).Value) + vSpace(Str(DGW1.Rows(i).Cells(1).Value), 7) + DGW1.Rows(i).Cells(2).Value + vSpace(DGW1.Rows(i).Cells(2).Value + DGW1.Rows(i).Cells(3).Value, 43) + DGW1.Rows(i).Cells(3).Value)
        Next


        ' Pads the table to 10 rows. For example, 3 rows add 7 blank lines, and 10 or more rows
        ' add none.
        For i As Integer = 0 To 10 - DGW1.Rows.Count - 1
            xFileWriter.WriteLine("")
        Next
        xFileWriter.WriteLine("{0,0}", DrawLine(52, "-"))
        ' With a discount, totals print in two columns: Total with Grand Total, and Discount with
        ' Paid. Otherwise Total and Paid stand alone on the right.
        If Val(TxtDiscount.Text) > 0 Then
            xFileWriter.WriteLine("{0,0}", Chr(27) & "E" & "     Total: " & vSpace(TxtTotal.Text, 10) & TxtTotal.Text & "        Grand Total: " & vSpace(GTotal.Text, 8) & GTotal.Text & Chr(27) & "F")
            xFileWriter.WriteLine("{0,0}", Chr(27) & "E" & "  Discount: " & vSpace(TxtDiscount.Text, 10) & TxtDiscount.Text & "               Paid: " & vSpace(txtAdv.Text, 8) & txtAdv.Text & Chr(27) & "F")
            ' The balance line is left out only when the text is exactly "0.00"; "0" or "0.0"
            ' still print.
            If TxtBalance.Text <> "0.00" Then
                xFileWriter.WriteLine("{0,0}", Chr(27) & "E" & "                                  Balance: " & vSpace(TxtBalance.Text, 8) & TxtBalance.Text & Chr(27) & "F")
            End If
        Else
            xFileWriter.WriteLine("{0,0}", Chr(27) & "E" & "                                    Total: " & vSpace(TxtTotal.Text, 8) & TxtTotal.Text & Chr(27) & "F")
            xFileWriter.WriteLine("{0,0}", Chr(27) & "E" & "                                     Paid: " & vSpace(txtAdv.Text, 8) & txtAdv.Text & Chr(27) & "F")
            If TxtBalance.Text <> "0.00" Then
                xFileWriter.WriteLine("{0,0}", Chr(27) & "E" & "                                  Balance: " & vSpace(TxtBalance.Text, 8) & TxtBalance.Text & Chr(27) & "F")
            End If
        End If

        xFileWriter.WriteLine("{0,0}", DrawLine(52, "-"))

        ' Twenty blank lines advance the paper after the closing rule.
        xFileWriter.WriteLine("")
        xFileWriter.WriteLine("")
        xFileWriter.WriteLine("")
        xFileWriter.WriteLine("")
        xFileWriter.WriteLine("")
        xFileWriter.WriteLine("")
        xFileWriter.WriteLine("")
        xFileWriter.WriteLine("")
        xFileWriter.WriteLine("")
        xFileWriter.WriteLine("")
        xFileWriter.WriteLine("")
        xFileWriter.WriteLine("")
        xFileWriter.WriteLine("")
        xFileWriter.WriteLine("")
        xFileWriter.WriteLine("")
        xFileWriter.WriteLine("")
        xFileWriter.WriteLine("")
        xFileWriter.WriteLine("")
        xFileWriter.WriteLine("")
        xFileWriter.WriteLine("")


    End Sub

    ''' <summary>
    ''' Replaces each listed accented letter with its plain ASCII letter, keeping case, and copies
    ''' every other character unchanged. Nothing returns an empty string.
    ''' </summary>
    Protected Function ChangeTurkishCharacters(ByVal sTurkishString As String) As String
        ChangeTurkishCharacters = ""
        If sTurkishString Is Nothing Then Exit Function

        Dim i As Int16
        ' The Int16 counter makes CType throw an OverflowException for strings longer than 32,768
        ' characters.
        For i = 0 To CType(sTurkishString.Length - 1, Int16)
            Select Case sTurkishString.Chars(i)
                Case "ý"c
                    ChangeTurkishCharacters = ChangeTurkishCharacters & "i"c
                Case "Ý"c
                    ChangeTurkishCharacters = ChangeTurkishCharacters & "I"c
                Case "ç"c
                    ChangeTurkishCharacters = ChangeTurkishCharacters & "c"c
                Case "Ç"c
                    ChangeTurkishCharacters = ChangeTurkishCharacters & "C"c
                Case "þ"c
                    ChangeTurkishCharacters = ChangeTurkishCharacters & "s"c
                Case "Þ"c
                    ChangeTurkishCharacters = ChangeTurkishCharacters & "S"c
                Case "ö"c
                    ChangeTurkishCharacters = ChangeTurkishCharacters & "o"c
                Case "Ö"c
                    ChangeTurkishCharacters = ChangeTurkishCharacters & "O"c
                Case "ü"c
                    ChangeTurkishCharacters = ChangeTurkishCharacters & "u"c
                Case "Ü"c
                    ChangeTurkishCharacters = ChangeTurkishCharacters & "U"c
                Case "ð"c
                    ChangeTurkishCharacters = ChangeTurkishCharacters & "g"c
                Case "Ð"c
                    ChangeTurkishCharacters = ChangeTurkishCharacters & "G"c
                Case Else
                    ChangeTurkishCharacters = ChangeTurkishCharacters & sTurkishString.Chars(i)
            End Select
        Next
    End Function

    ''' <summary>
    ''' Repeats lineCharacter length times, so DrawLine(52, "-") gives the 52-dash rules used above.
    ''' A length of zero or less returns an empty string.
    ''' </summary>
    Protected Function DrawLine(ByVal length As Short, ByVal lineCharacter As Char) As String
        DrawLine = ""
        Dim i As Int16
        For i = 1 To length
            DrawLine = DrawLine & lineCharacter
        Next
    End Function


    Private Sub DGW1_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DGW1.KeyUp, DgwTests.KeyUp
    End Sub

    Private Sub DGW1_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DGW1.CellContentClick
    End Sub

End Class
