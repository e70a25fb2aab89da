' Prints two documents for the selected booking and keeps its status in step with the MySQL
' `dbooking` table. PrintDocument2 draws a patient card: labels sit at fixed coordinates below a
' top margin taken from mdiform, and blank boxes are left for vitals. PrintDocument3 draws an A5
' token slip in which each line is centred on x = 150 by measuring its width. Toggling chkStatus
' writes Y or N for the booking ID held in lblBookingID and then reloads the doctor's data through
' loadCDoctorsData. Typing in CusName drives a suggestion grid through searchname and the
' KeySender/NextKey fields.
Imports MySql.Data.MySqlClient
Imports System.IO

Partial Public Class frmDrBooking
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Renders the patient ID as a barcode image for the token slip; only its Data and SaveToFile
    ''' are used here.
    ''' </summary>
    Private WithEvents Bcc1 As Spire.Barcode.Forms.BarCodeControl

    Private Sub PrintDocument2_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument2.PrintPage
        ' Both margins are re-read from mdiform on every page, so a change in the main form's
        ' settings applies to the next print.
        tMargin = mdiform.TopMargin
        BMargin = mdiform.BottomMargin
        ' An empty patient name skips all drawing, so the page prints blank.
        If CusName.Text <> "" Then
            SetHeaderNFooter()
            If ShowHead = True Then
                PrintHeader(e)
                PrintFooter(e)
            End If
            e.Graphics.DrawString("ID No", pFont, Brushes.Black, 40, tMargin)
            e.Graphics.DrawString("Name", pFont, Brushes.Black, 40, tMargin + 20)
            e.Graphics.DrawString(":", pFont, Brushes.Black, 100, tMargin)
            e.Graphics.DrawString(":", pFont, Brushes.Black, 100, tMargin + 20)
            e.Graphics.DrawString("Doctor", pFont, Brushes.Black, 40, tMargin + 40)
            e.Graphics.DrawString(":", pFont, Brushes.Black, 100, tMargin + 40)

            ' With chkblank ticked only the labels are printed, leaving the values to be written
            ' by hand.
            If chkblank.Checked = False Then
                e.Graphics.DrawString(CusID.Text, bFont, Brushes.Black, 120, tMargin)
                e.Graphics.DrawString(CusName.Text, bFont, Brushes.Black, 120, tMargin + 20)
                e.Graphics.DrawString("Dr." + CboDr.Text, bFont, Brushes.Black, 120, tMargin + 40)

                e.Graphics.DrawString(RegDate, pFont, Brushes.Black, 680, tMargin)

                e.Graphics.DrawString(Format(dtVDate.Value, "dd-MMM-yyyy"), pFont, Brushes.Black, 680, tMargin + 20)
                ' Validity is the visit date plus lblInterval days; Val gives 0 for non-numeric
                ' text, so "15" on 01-Jan-2024 prints 16-Jan-2024, and a blank interval prints the
                ' visit date again.
                e.Graphics.DrawString(Format(dtVDate.Value.AddDays(Val(lblInterval.Text)), "dd-MMM-yyyy"), pFont, Brushes.Black, 680, tMargin + 40)

            End If
            e.Graphics.DrawString("Date", pFont, Brushes.Black, 570, tMargin + 20)
            e.Graphics.DrawString(":", pFont, Brushes.Black, 660, tMargin)
            e.Graphics.DrawString("Reg. Date", pFont, Brushes.Black, 570, tMargin)
            e.Graphics.DrawString(":", pFont, Brushes.Black, 660, tMargin + 20)
            e.Graphics.DrawString("Validity", pFont, Brushes.Black, 570, tMargin + 40)
            e.Graphics.DrawString(":", pFont, Brushes.Black, 660, tMargin + 40)

            e.Graphics.DrawLine(Pens.Black, 10, tMargin + 70, 800, tMargin + 70)
            ' Each vitals box is 170 by 30 and starts 40 below the previous one; only the unit is
            ' printed, so the reading is filled in by hand.
            e.Graphics.DrawRectangle(Pens.Black, 10, tMargin + 90, 170, 30)
            e.Graphics.DrawString("Token No ", suFont, Brushes.Black, 15, tMargin + 95)
            e.Graphics.DrawString(":", suFont, Brushes.Black, 68, tMargin + 95)
            e.Graphics.DrawString(txtTocken.Text, bFont, Brushes.Black, 130, tMargin + 95)

            e.Graphics.DrawRectangle(Pens.Black, 10, tMargin + 130, 170, 30)
            e.Graphics.DrawString("Weight ", suFont, Brushes.Black, 15, tMargin + 135)
            e.Graphics.DrawString(":", suFont, Brushes.Black, 68, tMargin + 135)
            e.Graphics.DrawString("kg", suFont, Brushes.Black, 130, tMargin + 135)

            e.Graphics.DrawRectangle(Pens.Black, 10, tMargin + 170, 170, 30)
            e.Graphics.DrawString("Temp ", suFont, Brushes.Black, 15, tMargin + 175)
            e.Graphics.DrawString(":", suFont, Brushes.Black, 68, tMargin + 175)
            e.Graphics.DrawString("F", suFont, Brushes.Black, 130, tMargin + 175)

            e.Graphics.DrawRectangle(Pens.Black, 10, tMargin + 210, 170, 30)
            e.Graphics.DrawString("BP ", suFont, Brushes.Black, 15, tMargin + 215)
            e.Graphics.DrawString(":", suFont, Brushes.Black, 68, tMargin + 215)
            e.Graphics.DrawString("mm/Hg", suFont, Brushes.Black, 130, tMargin + 215)

            ' PageUnit is changed after all drawing, so every coordinate above is in the default
            ' page units.
            e.Graphics.PageUnit = GraphicsUnit.Inch
        End If
    End Sub
    Private Sub chkStatus_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkStatus.CheckedChanged
        ' The update runs only when a token is selected and the Loaded flag is True.
        If txtTocken.Text = "" Then Exit Sub
        If Loaded = False Then Exit Sub
        Dim A As String
        If chkStatus.Checked = True Then A = "Y" Else A = "N"
        ' The schema name comes from mdiform.ClientID and is concatenated into the SQL, while the
        ' status and ID values are bound as parameters.
        Query = "UPDATE  `" & mdiform.ClientID & "`.`dbooking` SET `Status`=@Status Where `ID`=@ID;"
        Try
            cn.Open()
            Dim cmd As MySqlCommand
            cmd = New MySqlCommand(Query, cn)
            cmd.Parameters.AddWithValue("@Status", A)
            cmd.Parameters.AddWithValue("@ID", lblBookingID.Text)
            Dim a2 As Integer = cmd.ExecuteNonQuery()
            ' Zero affected rows means no booking matched the ID in lblBookingID.
            If a2 > 0 Then
            Else
                MsgBox("Record is not updated", MsgBoxStyle.OkOnly)
            End If
            cn.Close()
        Catch myerror As MySqlException

            MessageBox.Show("Cannot connect to database: " & myerror.Message, _
                            "Error Connection", MessageBoxButtons.RetryCancel, _
                            MessageBoxIcon.Exclamation)
        Finally
            ' The connection is disposed in Finally whether the update succeeded or failed.
            cn.Dispose()
        End Try
        ' The doctor's data is reloaded even after a failed update, so the grid shows what the
        ' database actually holds.
        loadCDoctorsData(CboDr.Text)
    End Sub
    Private Sub Button3_Click(sender As System.Object, e As System.EventArgs)
        Me.Close()
    End Sub

    Private Sub CusName_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CusName.KeyDown
        ' Enter accepts the typed name, hides the suggestions and moves on to the phone field.
        If e.KeyCode = Keys.Return Then
            DataGridView1.Visible = False
            txtTel.Focus()
        ElseIf e.KeyCode = Keys.Up Then
            CusID.Focus()
        Else
            If DataGridView1.Visible = True Then
                If e.KeyCode = Keys.Down Then
                    ' Down moves focus into the suggestion grid and selects its first row,
                    ' recording CusName as the sender and txtTel as the next field.
                    KeySender = CusName
                    NextKey = txtTel
                    DataGridView1.Select()
                    DataGridView1.Rows(0).Selected = True

                ElseIf e.KeyCode = Keys.Escape Then
                    DataGridView1.Visible = False
                    ' Escape dismisses the suggestions and also clears the typed name.
                    CusName.Text = ""
                End If
            End If
        End If
    End Sub

    Private Sub chk10Days_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chk10Days.CheckedChanged
        ' The token and booking ID are cleared before the reload, so no earlier selection stays on
        ' screen.
        txtTocken.Text = ""
        lblBookingID.Text = ""
        loadCDoctorsData(CboDr.Text)
    End Sub

    Private Sub btnToken_Click(sender As System.Object, e As System.EventArgs) Handles btnToken.Click
        If txtTocken.Text <> "" Then
            PrintDocument3.PrinterSettings.PrinterName = mdiform.BillPrinter
            ' Searches the bill printer's paper sizes for one named "A5"; if none is found, the
            ' printer's default size is kept.
            For i As Integer = 0 To PrintDocument3.PrinterSettings.PaperSizes.Count - 1
                If PrintDocument3.PrinterSettings.PaperSizes(i).PaperName = "A5" Then
                    PrintDocument3.DefaultPageSettings.PaperSize = PrintDocument3.PrinterSettings.PaperSizes(i)
                    Exit For
                End If
            Next
            PrintDocument3.DefaultPageSettings.Landscape = False
            PrintDocument3.Print()
            ' Logs action code 113 against the technician, whose name is cut to its first 10
            ' characters.
            mdiform.UpdateLog(Mid(mdiform.Technician, 1, 10), CInt(mdiform.TechID), 113)
        Else
            MsgBox("Please Select the token to Print", MsgBoxStyle.Information)
        End If
    End Sub
    Private Sub PrintDocument3_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument3.PrintPage
        ' The slip ignores mdiform's margins and starts at the very top of the page.
        tMargin = 0
        Dim pd As Single
        ' Centring rule used throughout: x = 150 − width / 2, so a 60-unit-wide string starts at
        ' 120.
        pd = Convert.ToSingle((150 - e.Graphics.MeasureString("OP ", NFont).Width / 2))
        e.Graphics.DrawString("OP", NFont, Brushes.Black, pd, tMargin)

        pd = Convert.ToSingle((150 - e.Graphics.MeasureString("_________________________________", bFont).Width / 2))
        e.Graphics.DrawString("_________________________________", bFont, Brushes.Black, pd, tMargin + 12)
        ' Everything from the PID line down is placed relative to this shifted margin.
        tMargin = tMargin + 35
        pd = Convert.ToSingle((150 - e.Graphics.MeasureString("PID :  " & CusID.Text, bFont).Width / 2))
        e.Graphics.DrawString("PID :  " & CusID.Text, bFont, Brushes.Black, pd, tMargin)
        Bcc1.Data = CusID.Text
        ' The barcode reaches the page through a temporary JPEG in the user's app data folder.
        Bcc1.SaveToFile(Application.UserAppDataPath + "\SampleID.jpg")
        Dim imgpic As Image = Image.FromFile(Application.UserAppDataPath + "\SampleID.jpg")
        e.Graphics.DrawImage(imgpic, 40, tMargin + 25, 200, 50)
        ' The image is disposed before File.Delete because Image.FromFile keeps the file open
        ' until then.
        imgpic.Dispose()
        File.Delete(Application.UserAppDataPath + "\SampleID.jpg")
        pd = Convert.ToSingle((150 - e.Graphics.MeasureString(CusName.Text, bFont).Width / 2))
        ' A name wider than 300 units would get a negative x, so it is drawn from the left edge
        ' instead.
        If pd < 0 Then
            e.Graphics.DrawString(CusName.Text, bFont, Brushes.Black, 0, tMargin + 80)
        Else
            e.Graphics.DrawString(CusName.Text, bFont, Brushes.Black, pd, tMargin + 80)
        End If

        pd = Convert.ToSingle((150 - e.Graphics.MeasureString("TOKEN NO", bFont).Width / 2))
        e.Graphics.DrawString("TOKEN NO", bFont, Brushes.Black, pd, tMargin + 100)

        ' The room and token number are drawn in the larger NFont as the slip's main figure.
        pd = Convert.ToSingle((150 - e.Graphics.MeasureString(LblRoom.Text + " - " + txtTocken.Text, NFont).Width / 2))
        e.Graphics.DrawString(LblRoom.Text + " - " + txtTocken.Text, NFont, Brushes.Black, pd, tMargin + 130)
        pd = Convert.ToSingle((150 - e.Graphics.MeasureString("Dr. " + CboDr.Text, bFont).Width / 2))
        If pd < 0 Then
            e.Graphics.DrawString("Dr. " + CboDr.Text, bFont, Brushes.Black, 0, tMargin + 190)
        Else
            e.Graphics.DrawString("Dr. " + CboDr.Text, bFont, Brushes.Black, pd, tMargin + 190)
        End If

        ' The consultation time includes hours and AM/PM, unlike the card, which prints only
        ' dates.
        pd = Convert.ToSingle((150 - e.Graphics.MeasureString("Consultation Time: " + Format(dtVDate.Value, "dd-MMM-yyyy hh:mm tt"), pFont).Width / 2))
        e.Graphics.DrawString("Consultation Time: " + Format(dtVDate.Value, "dd-MMM-yyyy hh:mm tt"), pFont, Brushes.Black, pd, tMargin + 210)
        pd = Convert.ToSingle((150 - e.Graphics.MeasureString("Consultation Fee", pFont).Width / 2))
        e.Graphics.DrawString("Consultation Fee", pFont, Brushes.Black, pd, tMargin + 230)
        pd = Convert.ToSingle((150 - e.Graphics.MeasureString("Rs. " + txtfee.Text, NFont).Width / 2))
        e.Graphics.DrawString("Rs. " + txtfee.Text, NFont, Brushes.Black, pd, tMargin + 250)

        pd = Convert.ToSingle((150 - e.Graphics.MeasureString("---------------------------------", bFont).Width / 2))
        e.Graphics.DrawString("---------------------------------", bFont, Brushes.Black, pd, tMargin + 275)
        e.Graphics.PageUnit = GraphicsUnit.Inch
    End Sub

    Private Sub CusName_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CusName.KeyUp
        ' Every key release with text present reruns the name search; clearing the field hides the
        ' grid.
        If Len(CusName.Text) > 0 Then
            searchname(CusName)
        Else
            DataGridView1.Visible = False
        End If
    End Sub
End Class
