' Prints this form's paper output: a test request form in a narrow thermal layout and in a
' multi-column page layout, a prescription sheet, the bill, and sample barcode stickers.
' PrintBill, PrintTestRequest and PrintBarcode pick a PrintDocument, set its printer and paper
' from mdiform settings and call Print, which raises the matching PrintPage handler that draws
' from the form's controls. The handlers share the tMargin field as a running vertical position.
' The test lists read TestsToRequest, a "|"-separated list of "name^flag" entries in which flag
' "G" selects suFont. PrintBar_PrintPage reads an image file that PrintBarcode writes before
' printing and deletes afterwards.
Imports System.Data.OleDb
Imports System.IO.File
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.IO
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Partial Public Class customer1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Lays out a test request on a roll about 300 units wide: the title is centred on x = 140 and
    ''' each further row moves tMargin down by 20.
    ''' </summary>
    Private Sub PrintTrThermal_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintTrThermal.PrintPage
        ' tMargin is a shared field that other handlers leave at other values, so it is reset
        ' before the layout starts.
        tMargin = 0

        Dim CusGender As String
        Dim AgeText, MonthText As String
        If male.Checked = True Then
            CusGender = "Male"
        Else : CusGender = "Female"
        End If
        ' Val gives 0 for blank or non-numeric text, so no age text is printed then. For example,
        ' age "35" with month "6" gives "35Yrs 6".
        If Val(Trim(CusAge.Text)) <> 0 Then
            AgeText = Trim(CusAge.Text) & "Yrs" : Else : AgeText = ""
        End If
        If Trim(CusMonth.Text) <> "" Then : MonthText = " " & Trim(CusMonth.Text) : Else : MonthText = ""
        End If

        ' Centres the title: x = 140 - width / 2, so a title 120 units wide starts at x = 80.
        e.Graphics.DrawString("TEST REQUEST FORM", NFont, Brushes.Black, Convert.ToSingle(140 - CSng(e.Graphics.MeasureString("TEST REQUEST FORM", NFont).Width / 2)), tMargin + 10)

        tMargin = tMargin + 40 : e.Graphics.DrawLine(Pens.Black, 0, tMargin, 300, tMargin)
        tMargin = tMargin + 5

        e.Graphics.DrawString(mdiform.BillNo, pFont, Brushes.Black, 0, tMargin)
        e.Graphics.DrawString(": ", pFont, Brushes.Black, 60, tMargin)
        e.Graphics.DrawString(TxtBill.Text, bFont, Brushes.Black, 66, tMargin)
        e.Graphics.DrawString(Format(Now, "dd-MMM-yyyy hh:mm tt"), sFont, Brushes.Black, 160, tMargin)

        tMargin = tMargin + 20 : e.Graphics.DrawString(mdiform.PName, pFont, Brushes.Black, 0, tMargin)
        e.Graphics.DrawString(": ", pFont, Brushes.Black, 60, tMargin)
        ' Longer than 26 characters switches to the smaller sbFont, drawn 2 units lower. For
        ' example, a 10-character name gives 10 + " (" + "35Yrs" + "/" + "Male" + ")" = 23
        ' characters, so bFont is used.
        If Len(CusName.Text & " (" & AgeText & MonthText & "/" & CusGender & ")") > 26 Then
            e.Graphics.DrawString(CusName.Text & " (" & AgeText & MonthText & "/" & CusGender & ")", sbFont, Brushes.Black, 66, tMargin + 2)
            Else : e.Graphics.DrawString(CusName.Text & " (" & AgeText & MonthText & "/" & CusGender & ")", bFont, Brushes.Black, 66, tMargin)
        End If

        ' The phone row is drawn only when a mobile number is entered; without it, every later row
        ' sits 20 units higher.
        If CusMob.Text <> "" Then
            tMargin = tMargin + 20 : e.Graphics.DrawString(mdiform.Phone, pFont, Brushes.Black, 0, tMargin)
            e.Graphics.DrawString(": ", pFont, Brushes.Black, 60, tMargin)
            e.Graphics.DrawString(CusMob.Text, bFont, Brushes.Black, 66, tMargin)
        End If

        tMargin = tMargin + 20 : e.Graphics.DrawString(mdiform.RefBy, pFont, Brushes.Black, 0, tMargin)
        e.Graphics.DrawString(": ", pFont, Brushes.Black, 60, tMargin)
        If Len(cbodr.Text) > 26 Then
            e.Graphics.DrawString(cbodr.Text, sFont, Brushes.Black, 66, tMargin + 2)
            Else : e.Graphics.DrawString(cbodr.Text, pFont, Brushes.Black, 66, tMargin)
        End If

        tMargin = tMargin + 20 : e.Graphics.DrawLine(Pens.Black, 0, tMargin, 300, tMargin)


        tMargin = tMargin + 25
        ' lmargin starts 20 above tMargin, so the first test lands 5 units below the rule drawn
        ' just before it (+25 - 20).
        Dim lmargin As Integer = tMargin - 20
        Dim vMargin As Integer = 20
        Dim hMargin As Integer = 0
        ' Each entry must contain "^". Without it, Split("^")(1) throws an
        ' IndexOutOfRangeException.
        For Each testtoget As String In TestsToRequest.Split("|")
            If testtoget.Split("^")(1) = "G" Then
                e.Graphics.DrawString(testtoget.Split("^")(0), suFont, Brushes.Black, 0, lmargin)
            Else : e.Graphics.DrawString(testtoget.Split("^")(0), sFont, Brushes.Black, 0, lmargin)
            End If

            ' A light rule 15 units under each test name gives the form ruled writing lines.
            e.Graphics.DrawLine(Pens.Silver, 0, lmargin + 15, 300, lmargin + 15)

            lmargin = lmargin + vMargin
        Next
        e.Graphics.PageUnit = GraphicsUnit.Inch
    End Sub

    ''' <summary>
    ''' Lays out the page version of the test request. It draws nothing while ActBillNumber is
    ''' empty.
    ''' </summary>
    Private Sub PrintTR_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintTR.PrintPage
        If ActBillNumber <> "" Then
            Dim CusGender, AgeText, MonthText As String
            Dim lMargin As Integer = mdiform.BillLeftMargin ' Initializing the lef margin
            ' adding the report header
            If mdiform.BillHeader = "yes" Then
                ' With a header, rows start from tMargin = 20. Otherwise tMargin = BillTopMargin -
                ' 30, so a top margin of 100 puts the first row (tMargin + 40) at 110.
                tMargin = 20
                ' Centres the title on x = 300 from the left margin.
                Dim TitleX As Single = Convert.ToSingle(300 - e.Graphics.MeasureString("TEST REQUEST FORM", NFont).Width / 2)
                e.Graphics.DrawString("TEST REQUEST FORM", NFont, Brushes.Black, lMargin + TitleX, tMargin)
                e.Graphics.DrawLine(Pens.Black, lMargin + 20, tMargin + 30, lMargin + 560, tMargin + 30)
            Else : tMargin = Val(mdiform.BillTopMargin - 30) : End If
            e.Graphics.DrawString(mdiform.BillNo, pFont, Brushes.Black, lMargin + 40, tMargin + 40)
            e.Graphics.DrawString(mdiform.PName, pFont, Brushes.Black, lMargin + 40, tMargin + 60)
            e.Graphics.DrawString(":", pFont, Brushes.Black, lMargin + 100, tMargin + 40)
            e.Graphics.DrawString(":", pFont, Brushes.Black, lMargin + 100, tMargin + 60)
            e.Graphics.DrawString(TxtBill.Text, bFont, Brushes.Black, lMargin + 106, tMargin + 40)
            e.Graphics.DrawString(CusName.Text, bFont, Brushes.Black, lMargin + 106, tMargin + 60)
            e.Graphics.DrawString(Format(Now, "dd-MMM-yyyy hh:mm tt"), pFont, Brushes.Black, lMargin + 350, tMargin + 40)
            e.Graphics.DrawString(mdiform.AgeSex, pFont, Brushes.Black, lMargin + 350, tMargin + 60)

            If male.Checked = True Then
                CusGender = "Male"
            Else : CusGender = "Female"
            End If
            If Val(Trim(CusAge.Text)) <> 0 Then : AgeText = Trim(CusAge.Text) & "Yrs" : Else : AgeText = ""
            End If
            If Trim(CusMonth.Text) <> "" Then : MonthText = " " & Trim(CusMonth.Text) : Else : MonthText = ""
            End If
            ' Only ever sets IsChild to True. A blank age also counts as a child, because Val
            ' returns 0 for it.
            If Val(CusAge.Text) <= 10 Then IsChild = True
            e.Graphics.DrawString(":" & AgeText & MonthText & "/" & CusGender, pFont, Brushes.Black, lMargin + 410, tMargin + 60)
            e.Graphics.DrawLine(Pens.Black, lMargin + 20, tMargin + 80, lMargin + 560, tMargin + 80)

            Dim HMarrgin As Integer = lMargin + 60

            ' Split always returns at least one element, so an empty TestsToRequest counts as one
            ' test.
            Dim totaltests As Integer = TestsToRequest.Split("|").Count
            Dim ColumnHeight As Integer = 750
            Dim ColumnWidth As Integer = 180
            Dim vmargin As Integer = tMargin + 110 ' vertical margin which is used to print the tst names one below the other
            Dim vInterval As Integer = 25 ' used to increment vertical margin

            ' Fewer than 50 tests use wider 240-unit columns starting at 60. More than 75 tests
            ' start at 20, with a 20-unit step and columns 800 tall. Counts from 50 to 75 keep 60,
            ' 180, 25 and 750.
            If totaltests < 50 Then : HMarrgin = lMargin + 60 : ColumnWidth = 240
            ElseIf totaltests > 75 Then : HMarrgin = lMargin + 20 : vInterval = 20 : ColumnHeight = 800
            Else : End If

            For Each test As String In TestsToRequest.Split("|")
                If test.Split("^")(1) = "G" Then
                    e.Graphics.DrawString(test.Split("^")(0), suFont, Brushes.Black, HMarrgin, vmargin)
                Else : e.Graphics.DrawString(test.Split("^")(0), sFont, Brushes.Black, HMarrgin, vmargin)
                End If
                ' The separator spans the full page width whatever the column, so rows in later
                ' columns draw over the same lines.
                e.Graphics.DrawLine(Pens.Silver, lMargin + 20, vmargin + 15, lMargin + 560, vmargin + 15)
                vmargin = vmargin + vInterval
                ' When the next row would pass ColumnHeight, it returns to the top and starts the
                ' next column. With a header (tMargin 20), rows run from 130 to 730 in steps of
                ' 25; the next value, 755, exceeds 750, so each column holds 25 tests.
                If vmargin > ColumnHeight Then
                    vmargin = tMargin + 110
                    HMarrgin = HMarrgin + ColumnWidth
                End If
            Next
            e.Graphics.PageUnit = GraphicsUnit.Inch
        End If

    End Sub

    ''' <summary>
    ''' Draws the prescription sheet. The header is drawn as lab text ("yes"), as a stored image
    ''' ("image"), or replaced by the configured top margin. The footer works the same way, and the
    ''' patient block is drawn below tMargin.
    ''' </summary>
    Private Sub PrintPresc_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintPresc.PrintPage
        Dim lMargin As Integer = mdiform.BillLeftMargin ' Initializing the left margin
        Dim ts As Single

        If mdiform.PrescriptionHeader = "yes" Then
            ' A lab name wider than 500 units replaces the shared NFont with a bold font at
            ' FontSize + 4. The field keeps the new font for later prints. The "|" characters in
            ' LabName print as spaces.
            ts = CSng(e.Graphics.MeasureString(mdiform.LabName.Replace("|", " "), NFont).Width) : If ts > 500 Then NFont.Dispose() : NFont = New Font(HFontName, FontSize + 4, FontStyle.Bold)
            ' The header lines are centred on x = 292 from the left margin.
            e.Graphics.DrawString(mdiform.LabName.Replace("|", " "), NFont, Brushes.Black, lMargin + Convert.ToSingle(292 - e.Graphics.MeasureString(mdiform.LabName.Replace("|", " "), NFont).Width / 2), tMargin)
            e.Graphics.DrawString(mdiform.LabAddress, pFont, Brushes.Black, lMargin + Convert.ToSingle(292 - e.Graphics.MeasureString(mdiform.LabAddress, pFont).Width / 2), tMargin + 25)
            e.Graphics.DrawString(mdiform.LabTel, pFont, Brushes.Black, lMargin + Convert.ToSingle(292 - (e.Graphics.MeasureString(mdiform.LabTel, pFont)).Width / 2), tMargin + 45)
        ElseIf mdiform.PrescriptionHeader = "image" Then
            ' SetHeaderNFooter runs before Header is checked, and Header is read as a stream. The
            ' image is stretched to 480 units wide and tMargin + 50 units tall.
            SetHeaderNFooter() : If Not IsNothing(Header) Then
                Using HeaderImage As Image = Image.FromStream(Header)
                    e.Graphics.DrawImage(HeaderImage, lMargin + 40, 20, 480, tMargin + 50)
                End Using
            End If
        Else : tMargin = Val(mdiform.BillTopMargin)
        End If

        If mdiform.PrescriptionFooter = "yes" Then
            ' The part of LabTime before the first "|" is printed bold at 743 - BMargin. A second
            ' part, if present, is printed smaller at 760 - BMargin.
            e.Graphics.DrawString(mdiform.LabTime.Split("|")(0), bFont, Brushes.Black, lMargin + Convert.ToSingle(292 - e.Graphics.MeasureString(mdiform.LabTime.Split("|")(0), bFont).Width / 2), 743 - BMargin)
            If mdiform.LabTime.Split("|").Count > 1 Then
                e.Graphics.DrawString(mdiform.LabTime.Split("|")(1), sFont, Brushes.Black, lMargin + Convert.ToSingle(292 - (e.Graphics.MeasureString(mdiform.LabTime.Split("|")(1), sFont)).Width / 2), 760 - BMargin)
            End If
        ElseIf mdiform.PrescriptionFooter = "image" Then
            SetHeaderNFooter() : If Not IsNothing(Footer) Then
                Using FooterImage As Image = Image.FromStream(Footer)
                    ' The footer image is drawn at a fixed y of 740 in a 480 by 50 box, whatever
                    ' the bottom margin.
                    e.Graphics.DrawImage(FooterImage, lMargin + 40, 740, 480, 50)
                End Using
            End If
        Else : BMargin = Val(mdiform.BillBottomMargin)
        End If

        ' The patient block uses rows at tMargin + 80, + 100 and + 120, with labels at x 60,
        ' colons at 115 and values at 126.
        e.Graphics.DrawString(mdiform.PName, pFont, Brushes.Black, lMargin + 60, tMargin + 100)
        e.Graphics.DrawString(mdiform.RefBy, pFont, Brushes.Black, lMargin + 60, tMargin + 120)
        e.Graphics.DrawString(":", pFont, Brushes.Black, lMargin + 115, tMargin + 100)
        e.Graphics.DrawString(":", pFont, Brushes.Black, lMargin + 115, tMargin + 120)
        e.Graphics.DrawString(CusName.Text, bFont, Brushes.Black, lMargin + 126, tMargin + 100)
        e.Graphics.DrawString(cbodr.Text, pFont, Brushes.Black, lMargin + 126, tMargin + 120)
        e.Graphics.DrawString(mdiform.PidNo, pFont, Brushes.Black, lMargin + 60, tMargin + 80)
        e.Graphics.DrawString(":", pFont, Brushes.Black, lMargin + 115, tMargin + 80)
        e.Graphics.DrawString(CusID.Text, bFont, Brushes.Black, lMargin + 126, tMargin + 80)
        e.Graphics.DrawString(Format(Now, "dd-MMM-yyyy hh:mm tt"), pFont, Brushes.Black, lMargin + 370, tMargin + 80)
        e.Graphics.DrawString(mdiform.AgeSex, pFont, Brushes.Black, lMargin + 370, tMargin + 100)
        Dim CusGender, AgeText, MonthText As String
        If male.Checked = True Then
            CusGender = "Male"
        Else : CusGender = "Female"
        End If
        If Val(Trim(CusAge.Text)) <> 0 Then
            AgeText = Trim(CusAge.Text) & "Yrs" : Else : AgeText = ""
        End If
        If Trim(CusMonth.Text) <> "" Then : MonthText = " " & Trim(CusMonth.Text) : Else : MonthText = ""
        End If
        ' Over 12 characters switches to sFont, drawn 3 units lower. For example, "35Yrs 6/Female"
        ' is 14 characters, so it prints small.
        If Len(AgeText & MonthText & "/" & CusGender) > 12 Then
            e.Graphics.DrawString(" : ", pFont, Brushes.Black, lMargin + 430, tMargin + 100)
            e.Graphics.DrawString(AgeText & MonthText & "/" & CusGender, sFont, Brushes.Black, lMargin + 440, tMargin + 103)
        Else
            e.Graphics.DrawString(" : " & AgeText & MonthText & "/" & CusGender, pFont, Brushes.Black, lMargin + 440, tMargin + 100)
        End If

        e.Graphics.DrawLine(Pens.Black, lMargin + 50, tMargin + 140, lMargin + 550, tMargin + 140)

        e.Graphics.PageUnit = GraphicsUnit.Inch
    End Sub

    ''' <summary>
    ''' Prints the saved bill on the bill printer: the laser layout (or the double-rate one when
    ''' DoubleRates is not "no") when Print Laser is ticked, else the thermal receipt.
    ''' </summary>
    Private Sub PrintBill()
        ' Any exception while setting up or printing is caught and reported as a printer-selection
        ' message.
        Try
            ' Resets StartTest to 0 and RepTest to 1 before every print run.
            StartTest = 0
            RepTest = 1
            If PrnLaser.Checked = True Then
                Dim Doc As PrintDocument = PrintLaserBill
                ' The laser layout is the default. Any DoubleRates value other than "no" switches
                ' to the double-rate layout.
                If mdiform.DoubleRates <> "no" Then Doc = PrintBillDoubleRate
                Doc.PrinterSettings.PrinterName = mdiform.BillPrinter
                Doc.DefaultPageSettings.Landscape = mdiform.BillLandScape
                ' PaperSize is measured in hundredths of an inch, so 580 by 830 is an A5-sized
                ' sheet and 830 by 1170 an A4-sized one. The "a5" test is case-sensitive.
                If mdiform.BillPaperSize = "a5" Then
                    Doc.DefaultPageSettings.PaperSize = New PaperSize("custom", 580, 830)
                Else
                    Doc.DefaultPageSettings.PaperSize = New PaperSize("custom", 830, 1170)
                End If
                Doc.Print()
            ElseIf mdiform.PrinterType.ToLower = "thermal" Then
                ' When Print Laser is unticked and the printer type is not thermal, nothing prints
                ' and no message appears.
                PrintThermalBill.PrinterSettings.PrinterName = mdiform.BillPrinter
                PrintThermalBill.DefaultPageSettings.Landscape = False
                ' The roll length grows 25 units per grid row, so 4 rows give 350 + 100 = 450.
                PrintThermalBill.DefaultPageSettings.PaperSize = New PaperSize("custom", 320, 350 + (DGW1.RowCount * 25))
                PrintThermalBill.Print()
            End If
        Catch ex As Exception
            MsgBox("The Selected Printer " & mdiform.BillPrinter & " Not Find" & vbCrLf & vbCrLf & "Please go to Tools > Application Settings > Bill Printer" & vbCrLf & vbCrLf & "Select your Printer Name", MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub PrintTestRequest()
        Try
            If PrnLaser.Checked Then
                PrintTR.PrinterSettings.PrinterName = mdiform.BillPrinter
                PrintTR.DefaultPageSettings.Landscape = mdiform.BillLandScape
                If mdiform.BillPaperSize = "a5" Then
                    PrintTR.DefaultPageSettings.PaperSize = New PaperSize("custom", 580, 830)
                Else
                    PrintTR.DefaultPageSettings.PaperSize = New PaperSize("custom", 830, 1170)
                End If
                PrintTR.Print()
            ElseIf mdiform.PrinterType.ToLower = "thermal" Then
                PrintTrThermal.PrinterSettings.PrinterName = mdiform.BillPrinter
                PrintTrThermal.DefaultPageSettings.Landscape = False
                ' The length matches the 20-unit row step of the thermal layout, so 10 tests give
                ' 150 + 200 = 350.
                PrintTrThermal.DefaultPageSettings.PaperSize = New PaperSize("custom", 320, 150 + (TestsToRequest.Split("|").Count * 20))
                PrintTrThermal.Print()
            End If
        Catch ex As Exception
            MsgBox("The Selected Printer " & mdiform.BillPrinter & " Not Find" & vbCrLf & vbCrLf & "Please go to Tools > Application Settings > Bill Printer" & vbCrLf & vbCrLf & "Select your Printer Name", MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Prints sCount sample stickers of the saved bill (its number as a barcode) on the barcode
    ''' printer.
    ''' </summary>
    Private Sub PrintBarcode(ByVal sCount As Integer)
        ' A zero or negative count returns before any file is written.
        If sCount <= 0 Then Exit Sub
        Bcc1.Data = TxtBill.Text
        ' Writes the barcode image to the path that PrintBar_PrintPage reads. This call sits
        ' outside the Try, so a failure here propagates to the caller.
        Bcc1.SaveToFile(Application.UserAppDataPath + "\SampleID.jpg")
        Try
            PrintBar.PrinterSettings.PrinterName = mdiform.BcodePrinter
            ' Copies repeats the same sticker sCount times in one job.
            PrintBar.PrinterSettings.Copies = sCount
            PrintBar.Print()
        Catch ex As Exception
            MsgBox("The Selected Printer " & mdiform.BcodePrinter & " Not Find", MsgBoxStyle.Critical)
        End Try
        ' Runs even after a printer failure, because the Catch only shows a message.
        System.IO.File.Delete(Application.UserAppDataPath + "\SampleID.jpg")
    End Sub

    Private Sub PrintBar_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintBar.PrintPage
        e.Graphics.DrawString(CusName.Text, bFont, Brushes.Black, 10, 10)
        e.Graphics.DrawString(Trim(CusAge.Text & " " & CusMonth.Text), pFont, Brushes.Black, 10, 25)
        ' The image is disposed right after drawing, which releases the file so PrintBarcode can
        ' delete it.
        Dim img As Image = Image.FromFile(Application.UserAppDataPath + "\SampleID.jpg")
        e.Graphics.DrawImage(img, 0, 40, 170, 40)
        img.Dispose()
        e.Graphics.DrawString(mdiform.SIDNo, sFont, Brushes.Black, 10, 80)
        e.Graphics.DrawString(TxtBill.Text, bFont, Brushes.Black, 50, 77)
        ' Only the day and month are printed, to fit the small label.
        e.Graphics.DrawString(Format(Now, "dd-MMM"), sFont, Brushes.Black, 120, 80)
    End Sub

End Class
