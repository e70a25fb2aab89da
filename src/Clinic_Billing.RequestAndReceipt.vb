' Prints two pages from the billing form's current patient fields: a test request form from the
' pipe-delimited TestsToRequest string, and a narrow bill receipt from the rows of DGW1 and the
' total text boxes. PrintSmall prepares PrintDocument4 and starts the receipt print. Both page
' handlers draw nothing while ActBillNumber is empty, and both set IsChild when the numeric value
' of the age field is at most 10. Both also read and move the shared vertical offset tMargin. Key
' handlers move focus between the address, referring doctor and tests fields, and the booking
' button opens frmDrBooking once the customer is in edit mode.
Imports System
Imports MySql.Data.MySqlClient
Imports System.Drawing.Printing

Partial Public Class Clinic_Billing
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Draws a single page, since HasMorePages is never set. The header sits at tMargin, which
    ''' keeps whatever value it last held, including a value left by the receipt handler.
    ''' </summary>
    Private Sub PrintDocument3_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument3.PrintPage

        If ActBillNumber <> "" Then
            Dim xx, W As Single
            Dim SH As Integer
            Dim AgeSx, AgeYr, AgeMth As String
            ' xx is the horizontal centre of the title, so W is the centre minus half the measured
            ' width. For example, a 200-wide title starts at x=200.
            xx = 300
            Dim Sx As SizeF

            Sx = e.Graphics.MeasureString("TEST REQUEST FORM", NFont)
            W = xx - (Sx.Width / 2)

            e.Graphics.DrawString("TEST REQUEST FORM", NFont, Brushes.Black, W, tMargin)
            e.Graphics.DrawLine(Pens.Black, 20, tMargin + 30, 560, tMargin + 30)

            e.Graphics.DrawString("BILL NO", pFont, Brushes.Black, 40, tMargin + 40)
            e.Graphics.DrawString("Name", pFont, Brushes.Black, 40, tMargin + 60)

            e.Graphics.DrawString(":", pFont, Brushes.Black, 100, tMargin + 40)
            e.Graphics.DrawString(":", pFont, Brushes.Black, 100, tMargin + 60)

            e.Graphics.DrawString(ActBillNumber, bFont, Brushes.Black, 106, tMargin + 40)
            e.Graphics.DrawString(CusName.Text, bFont, Brushes.Black, 106, tMargin + 60)

            e.Graphics.DrawString(Format(Now, "dd-MMM-yyyy hh:mm tt"), pFont, Brushes.Black, 350, tMargin + 40)

            e.Graphics.DrawString("Age/Sex ", pFont, Brushes.Black, 350, tMargin + 60)

            If male.Checked Then
                AgeSx = "Male"
            Else
                AgeSx = "Female"
            End If
            ' Val reads only the leading number, so an empty, zero or non-numeric age leaves the
            ' year part blank.
            If Val(Trim(CusAge.Text)) <> 0 Then
                AgeYr = Trim(CusAge.Text)
            Else
                AgeYr = ""
            End If
            If Trim(CusMonth.Text) <> "" Then
                AgeMth = Trim(CusMonth.Text)
            Else
                AgeMth = ""
            End If

            ' An empty or non-numeric age gives Val 0, which also sets IsChild. Nothing in this
            ' file resets it to False.
            If Val(CusAge.Text) <= 10 Then
                IsChild = True
            End If

            ' The year and month texts are joined directly with no separator or unit, followed by
            ' "/" and the sex.
            e.Graphics.DrawString(":" & AgeYr & AgeMth & "/" & AgeSx, pFont, Brushes.Black, 410, tMargin + 60)
            e.Graphics.DrawLine(Pens.Black, 20, tMargin + 80, 560, tMargin + 80)

            ' SH counts the pipe-separated entries and chooses the layout. Under 50 entries,
            ' columns start at x=60 and are 240 apart. From 50 to 75, G1 stays at its default of 0
            ' with 180 between columns. Above 75, columns start at x=20, rows are 20 apart and a
            ' column runs down to y=800.
            SH = TestsToRequest.Split("|").Count

            Dim Ts As Integer
            Ts = 750
            Dim t As Integer = 180 'width
            Dim TypeY As Integer = tMargin + 110
            Dim Tp As Integer = 25
            Dim G1 As Integer

            If SH < 50 Then
                G1 = 60
                t = 240
            ElseIf SH > 75 Then
                G1 = 20
                Tp = 20

                Ts = 800
            End If

            ' Each entry is expected as name^type. An entry without a caret, including the single
            ' empty entry produced by an empty string, makes index 1 out of range.
            For Each Rep As String In TestsToRequest.Split("|")

                ' Entries whose second field is "G" are drawn in suFont, and all others in sFont.
                ' Each row gets a silver rule 15 below it.
                If Rep.Split("^")(1) = "G" Then
                    e.Graphics.DrawString(Rep.Split("^")(0), suFont, Brushes.Black, G1, TypeY)

                Else
                    e.Graphics.DrawString(Rep.Split("^")(0), sFont, Brushes.Black, G1, TypeY)

                End If
                e.Graphics.DrawLine(Pens.Silver, 15, TypeY + 15, 560, TypeY + 15)

                TypeY = TypeY + Tp

                ' Wraps to a new column when the next row would pass Ts. With tMargin 0 and fewer
                ' than 50 tests, rows fall at 110, 135 and so on. After 26 rows TypeY reaches 760,
                ' which is over 750, so drawing restarts at y=110 with x moved from 60 to 300.
                If TypeY > Ts Then
                    TypeY = tMargin + 110
                    G1 = G1 + t

                End If

            Next

            ' This is set after all drawing, so every coordinate above used the default page unit.
            e.Graphics.PageUnit = Drawing.GraphicsUnit.Inch

        End If

    End Sub

    Private Sub cusAdd_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cusAdd.GotFocus
        cusAdd.SelectAll()
    End Sub

    Private Sub cusAdd_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cusAdd.KeyDown
        ' Enter moves forward to the doctor box, and Up moves back to the email box.
        If e.KeyCode = Keys.Enter Then
            cbodr.Focus()

        ElseIf e.KeyCode = Keys.Up Then
            CusEmail.Focus()
        End If
    End Sub
    Private Sub cusAdd_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cusAdd.KeyUp
    End Sub
    Private Sub cusAdd_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cusAdd.TextChanged
    End Sub

    Private Sub cbodr_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbodr.GotFocus
        cbodr.SelectAll()
    End Sub

    ''' <summary>
    ''' A lone "." in the doctor box stands for "SELF". On Enter it is replaced before focus moves
    ''' to TxtTests. On other keys, KeyDown runs before the typed character is inserted, so a
    ''' freshly typed "." is replaced only on the next key down.
    ''' </summary>
    Private Sub cbodr_KeyDown1(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cbodr.KeyDown
        If e.KeyCode = Keys.Enter Then
            If cbodr.Text = "." Then
                cbodr.Text = "SELF"
            End If
            TxtTests.Focus()
        ElseIf e.KeyCode = Keys.Up Then
            cusAdd.Focus()

        ElseIf cbodr.Text = "." Then
            cbodr.Text = "SELF"

        End If
    End Sub
    Private Sub cbodr_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cbodr.KeyPress
    End Sub
    Private Sub cbodr_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbodr.TextChanged
    End Sub

    Private Sub CusAge_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CusAge.TextChanged
    End Sub

    Private Sub PrnLaser_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrnLaser.CheckedChanged
    End Sub

    Private Sub CusTitle_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CusTitle.SelectedIndexChanged
        ' Only these four titles change the sex option. Any other title leaves it as it was.
        If CusTitle.Text = "Mr." Or CusTitle.Text = "Master." Then
            male.Checked = True
        ElseIf CusTitle.Text = "Mrs." Or CusTitle.Text = "Miss." Then
            female.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' Lays out the receipt top-down by resetting tMargin to 0 and advancing it after each line.
    ''' The shared field is left at the offset of the last header rule.
    ''' </summary>
    Private Sub PrintDocument4_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument4.PrintPage

        If ActBillNumber <> "" Then
            Dim xx, W As Single
            Dim AgeSx, AgeYr, AgeMth As String
            tMargin = 0
            ' 140 is the centre line for the centred header texts. The ruled lines span x=0 to
            ' x=300.
            xx = 140
            Dim Sx As SizeF

            Sx = e.Graphics.MeasureString(mdiform.LabName, NFont)
            W = xx - (Sx.Width / 2)
            e.Graphics.DrawString(mdiform.LabName, NFont, Brushes.Black, W, tMargin)

            xx = 140
            Sx = e.Graphics.MeasureString(mdiform.LabAddress, pFont)
            W = xx - (Sx.Width / 2)
            tMargin = tMargin + 25
            ' Each pipe-separated part of LabAddress is centred on its own line, 15 units apart.
            For Each ab As String In mdiform.LabAddress.Split("|")
                xx = 140
                Sx = e.Graphics.MeasureString(ab, pFont)
                W = xx - (Sx.Width / 2)
                e.Graphics.DrawString(ab, pFont, Brushes.Black, W, tMargin)
                tMargin = tMargin + 15
            Next

            xx = 140
            Sx = e.Graphics.MeasureString(mdiform.LabTel, pFont)
            W = xx - (Sx.Width / 2)

            e.Graphics.DrawString(mdiform.LabTel, pFont, Brushes.Black, W, tMargin)
            tMargin = tMargin + 25

            e.Graphics.DrawLine(Pens.Black, 0, tMargin, 300, tMargin)

            tMargin = tMargin + 5

            e.Graphics.DrawString("BILL NO", pFont, Brushes.Black, 0, tMargin)
            e.Graphics.DrawString(": ", pFont, Brushes.Black, 60, tMargin)


            e.Graphics.DrawString(ActBillNumber, bFont, Brushes.Black, 66, tMargin)

            e.Graphics.DrawString(Format(Now, "dd-MMM-yyyy hh:mm tt"), sFont, Brushes.Black, 160, tMargin)
            tMargin = tMargin + 20

            e.Graphics.DrawString("Name", pFont, Brushes.Black, 0, tMargin)
            e.Graphics.DrawString(": ", pFont, Brushes.Black, 60, tMargin)

            If male.Checked Then
                AgeSx = "Male"
            Else
                AgeSx = "Female"
            End If
            If Val(Trim(CusAge.Text)) <> 0 Then
                ' Unlike the request form, the receipt adds "Yrs" after the years.
                AgeYr = Trim(CusAge.Text) & "Yrs"
            Else
                AgeYr = ""
            End If
            If Trim(CusMonth.Text) <> "" Then
                AgeMth = Trim(CusMonth.Text)
            Else
                AgeMth = ""
            End If

            If Val(CusAge.Text) <= 10 Then
                IsChild = True
            End If


            ' A combined label longer than 26 characters switches to the smaller sbFont, lowered
            ' by 2. For example, a 20-character name plus " (5Yrs/Male)", which is 12 characters,
            ' gives 32, so sbFont is used.
            If Len(CusName.Text & " (" & AgeYr & AgeMth & "/" & AgeSx & ")") > 26 Then
                e.Graphics.DrawString(CusName.Text & " (" & AgeYr & AgeMth & "/" & AgeSx & ")", sbFont, Brushes.Black, 66, tMargin + 2)
            Else
                e.Graphics.DrawString(CusName.Text & " (" & AgeYr & AgeMth & "/" & AgeSx & ")", bFont, Brushes.Black, 66, tMargin)

            End If

            ' The phone row is drawn only when a mobile number is present. Without it, every later
            ' row sits 20 higher.
            If CusMob.Text <> "" Then
                tMargin = tMargin + 20
                e.Graphics.DrawString("Phone", pFont, Brushes.Black, 0, tMargin)
                e.Graphics.DrawString(": ", pFont, Brushes.Black, 60, tMargin)
                e.Graphics.DrawString(CusMob.Text, bFont, Brushes.Black, 66, tMargin)
            End If

            tMargin = tMargin + 20
            e.Graphics.DrawString("Ref.Dr.", pFont, Brushes.Black, 0, tMargin)
            e.Graphics.DrawString(": ", pFont, Brushes.Black, 60, tMargin)


            If Len(cbodr.Text) > 26 Then
                e.Graphics.DrawString(cbodr.Text, sFont, Brushes.Black, 66, tMargin + 2)
            Else
                e.Graphics.DrawString(cbodr.Text, pFont, Brushes.Black, 66, tMargin)
            End If

            tMargin = tMargin + 20

            e.Graphics.DrawLine(Pens.Black, 0, tMargin, 300, tMargin)
            tMargin = tMargin + 5

            e.Graphics.DrawString("TEST NAME", bFont, Brushes.Black, 0, tMargin)
            e.Graphics.DrawString("RATE", bFont, Brushes.Black, 230, tMargin)
            tMargin = tMargin + 25
            e.Graphics.DrawLine(Pens.Black, 0, tMargin, 300, tMargin)




            Dim G1, i, Tp As Integer
            ' G1 starts 20 above the rule so that, after the first Tp is added, the first row
            ' lands 5 below the rule.
            G1 = tMargin - 20
            Tp = 25
            i = 0

            ' Starts at StartTest, which PrintSmall sets to 0. Column 2 is drawn at the left and
            ' column 3 is right-aligned to end at x=280.
            For r As Integer = StartTest To DGW1.RowCount - 1
                G1 = G1 + Tp

                ' Texts in column 2 longer than 30 characters use the smaller sFont, lowered by 2.
                If Len(DGW1.Rows(r).Cells(2).Value) > 30 Then
                    e.Graphics.DrawString(DGW1.Rows(r).Cells(2).Value, sFont, Brushes.Black, 0, G1 + 2)
                Else
                    e.Graphics.DrawString(DGW1.Rows(r).Cells(2).Value, pFont, Brushes.Black, 0, G1)
                End If
                e.Graphics.DrawString(DGW1.Rows(r).Cells(3).Value, pFont, Brushes.Black, 280 - e.Graphics.MeasureString(DGW1.Rows(r).Cells(3).Value, pFont).Width, G1)
            Next
            ' This leaves a 40-unit gap below the last row before the closing rule.
            G1 = G1 + Tp + 15

            e.Graphics.DrawLine(Pens.Black, 0, G1, 300, G1)

            G1 = G1 + 5
            e.Graphics.DrawString("Total", bFont, Brushes.Black, 80, G1)
            e.Graphics.DrawString(TxtTotal.Text, bFont, Brushes.Black, 280 - e.Graphics.MeasureString(TxtTotal.Text, bFont).Width, G1)

            ' With a positive discount, five amount rows are drawn 20 apart and G1 moves on 100.
            ' Otherwise only Total, Advance and Balance are drawn and G1 moves on 60. Each amount
            ' is right-aligned to x=280 by subtracting its measured width.
            If Val(TxtDiscount.Text) > 0 Then
                e.Graphics.DrawString("Discount", bFont, Brushes.Black, 80, G1 + 20)
                e.Graphics.DrawString(TxtDiscount.Text, bFont, Brushes.Black, 280 - e.Graphics.MeasureString(TxtDiscount.Text, bFont).Width, G1 + 20)

                e.Graphics.DrawString("G.Total", bFont, Brushes.Black, 80, G1 + 40)
                e.Graphics.DrawString(GTotal.Text, bFont, Brushes.Black, 280 - e.Graphics.MeasureString(GTotal.Text, bFont).Width, G1 + 40)

                e.Graphics.DrawString("Advance", bFont, Brushes.Black, 80, G1 + 60)
                e.Graphics.DrawString(txtAdv.Text, bFont, Brushes.Black, 280 - e.Graphics.MeasureString(txtAdv.Text, bFont).Width, G1 + 60)

                e.Graphics.DrawString("Balance", bFont, Brushes.Black, 80, G1 + 80)
                e.Graphics.DrawString(TxtBalance.Text, bFont, Brushes.Black, 280 - e.Graphics.MeasureString(TxtBalance.Text, bFont).Width, G1 + 80)
                G1 = G1 + 100

            Else

                e.Graphics.DrawString("Advance", bFont, Brushes.Black, 80, G1 + 20)
                e.Graphics.DrawString(txtAdv.Text, bFont, Brushes.Black, 280 - e.Graphics.MeasureString(txtAdv.Text, bFont).Width, G1 + 20)

                e.Graphics.DrawString("Balance", bFont, Brushes.Black, 80, G1 + 40)
                e.Graphics.DrawString(TxtBalance.Text, bFont, Brushes.Black, 280 - e.Graphics.MeasureString(TxtBalance.Text, bFont).Width, G1 + 40)
                G1 = G1 + 60

            End If

            e.Graphics.DrawLine(Pens.Black, 0, G1, 300, G1)

            e.Graphics.PageUnit = Drawing.GraphicsUnit.Inch

        End If
    End Sub
    ''' <summary>
    ''' Resets StartTest to 0 and RepTest to 1 before the bill check, so both are reset even when
    ''' nothing prints. The page uses the first paper size named "A4" on the bill printer, and the
    ''' printer's default paper is kept if none matches. Print raises PrintDocument4_PrintPage.
    ''' </summary>
    Private Sub PrintSmall()


        StartTest = 0
        RepTest = 1

        If ActBillNumber <> "" Then

            PrintDocument4.PrinterSettings.PrinterName = mdiform.BillPrinter
            For P As Integer = 0 To PrintDocument4.PrinterSettings.PaperSizes.Count - 1
                If PrintDocument4.PrinterSettings.PaperSizes(P).PaperName = "A4" Then
                    PrintDocument4.DefaultPageSettings.PaperSize = PrintDocument4.PrinterSettings.PaperSizes(P)
                    Exit For
                End If
            Next
            PrintDocument4.DefaultPageSettings.Landscape = False
            PrintDocument4.Print()

        End If
    End Sub
    Private Sub btnBooking_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBooking.Click


        Dim f As frmDrBooking

        ' The caption "&Edit Customer" is treated as meaning the customer is already saved.
        ' Otherwise the save button is clicked first, and the booking form opens only if that
        ' click switched the caption.
        If BtnSave.Text = "&Edit Customer" Then
            ' Uses the form's default instance, so its ID, name and phone fields are filled before
            ' it is shown as an MDI child of mdiform. Clearing f releases only the local
            ' reference.
            f = frmDrBooking
            f.CusID.Text = CusID.Text
            f.CusName.Text = CusName.Text
            f.txtTel.Text = CusMob.Text

            f.WindowState = FormWindowState.Normal
            f.MdiParent = mdiform
            f.Show()
            f.BringToFront()
            f = Nothing

        Else
            BtnSave.PerformClick()

            If BtnSave.Text = "&Edit Customer" Then
                f = frmDrBooking


                f.CusID.Text = CusID.Text
                f.CusName.Text = CusName.Text
                f.txtTel.Text = CusMob.Text

                f.WindowState = FormWindowState.Normal
                f.MdiParent = mdiform
                f.Show()
                f.BringToFront()
                f = Nothing
            End If
        End If
    End Sub

End Class
