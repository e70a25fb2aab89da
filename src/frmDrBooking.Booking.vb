' Books patients against a doctor for a day, assigns each booking a token number, edits or cancels
' the selected booking, and prints the day's booking chart and a quote page. Each database method
' builds its SQL in the shared Query, opens the shared cn, and disposes it in Finally. Clicking a
' grid row sets Loaded and the booking ID, which loads that booking and makes the next save an
' update instead of an insert. Changing the doctor, date or month filter clears the token and
' booking ID, so the next save inserts a fresh booking. The field x carries the next grid row to
' print from one chart page to the next, and the Header and Footer streams from SetHeaderNFooter
' feed PrintHeader and PrintFooter.
Imports MySql.Data.MySqlClient

Partial Public Class frmDrBooking
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Returns one more than the highest token already booked for the doctor on the given day, e.g.
    ''' tokens 1, 2 and 5 give "6". With no bookings MAX yields NULL, so the default "1" stands. On
    ''' a database error it returns Nothing, which makes btnBook_Click abort the save. BDate must
    ''' use the same day-month-abbreviation-year form as the '%d-%b-%Y' pattern.
    ''' </summary>
    Private Function GetNextTocken(ByVal DID As String, ByVal BDate As String)
        Dim NextTNO As String = "1"
        ' The stored datetime is compared as formatted text, so its time of day is ignored and
        ' every booking on the same calendar day counts toward the maximum.
        Query = "SELECT max(`TNO`)+1 as `NTNO` FROM `" & mdiform.ClientID & "`.`dbooking` WHERE `DID` =@DID and date_format(`Date`, _utf8'%d-%b-%Y')=@BDate;"
        Try
            cn.Open()
            Dim sqlcomm As New MySqlCommand(Query, cn)
            sqlcomm.Parameters.AddWithValue("@DID", DID)
            sqlcomm.Parameters.AddWithValue("@BDate", BDate)
            read = sqlcomm.ExecuteReader()

            If read.HasRows Then
                While read.Read
                    If Not IsDBNull(read("NTNO")) Then NextTNO = Trim(read("NTNO"))
                End While
            End If
            cn.Close()

        Catch myerror As MySqlException
            ' On a database error Nothing is returned.
            NextTNO = Nothing
            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Warning)
        Finally
            cn.Dispose()
        End Try
        Return NextTNO
    End Function

    Private Sub btnBook_Click(sender As System.Object, e As System.EventArgs) Handles btnBook.Click
        ' A save needs a patient ID, a patient name and a chosen doctor, otherwise nothing
        ' happens.
        If CusID.Text = "" Or CusName.Text = "" Or CboDr.Text = "" Then
            Exit Sub
        End If
        ' When chkStatus is unchecked and CheckVisitHistory reports a repeat visit, the fee box is
        ' zeroed here, so the "0.00" is what gets saved below.
        If Not chkStatus.Checked Then
            Dim repeatcustomer As Boolean = CheckVisitHistory(lblDID.Text, CusID.Text, dtVDate.Value, lblBookingID.Text, lblInterval.Text)
            If repeatcustomer = True Then
                lblFeeStatus.Text = "For Review, No CF Needed"
                txtfee.Text = "0.00"
            Else
                lblFeeStatus.Text = ""
            End If
        Else
            lblFeeStatus.Text = ""
        End If

        Dim NextTocken As String = "1"
        ' The token is computed on every save. The INSERT uses @TNO; the reschedule UPDATE takes it
        ' only when the day or doctor changes, otherwise (and in a patient-only update) the booking
        ' keeps its token.
        NextTocken = GetNextTocken(lblDID.Text, dtVDate.Value.ToString("dd-MMM-yyyy", System.Globalization.CultureInfo.InvariantCulture))
        ' Nothing means the token lookup hit a database error, so no write is attempted.
        If NextTocken Is Nothing Then Exit Sub
        ' A token in txtTocken means an existing booking is selected, so its row is updated by
        ' @ID. An empty token means a new row is inserted.
        If txtTocken.Text <> "" Then
            ' With chkToken checked, only the patient ID and name on the booking change, and its
            ' date, doctor, fee and token stay as they are.
            If chkToken.Checked Then
                CusName.Enabled = True
                Query = "UPDATE `" & mdiform.ClientID & "`.`dbooking` SET `CID` =@CID, `CName`= @CName"
                Query = Query & " WHERE `ID` = @ID;"
            Else
                CusName.Enabled = False
                ' TNO must stay first in the SET list. MySQL applies single-table assignments left
                ' to right, so after Date and DID the IF would see the new values and keep the old
                ' token. Example: token 3 moved to another day whose highest token is 7 becomes 8,
                ' while an update on the same day and doctor keeps 3.
                Query = "UPDATE `" & mdiform.ClientID & "`.`dbooking` SET `TNO` = IF(date(`Date`) = date(@Date) AND `DID` = @DID, `TNO`, @TNO), `Date` =@Date, `DID`= @DID, `Fees`= @Fees"
                Query = Query & " WHERE `ID` = @ID;"
            End If
            mdiform.UpdateLog(Mid(mdiform.Technician, 1, 10), mdiform.TechID, 110)
        Else
            Query = "INSERT INTO  `" & mdiform.ClientID & "`.`dbooking`(`Date`,`TNO`,`CNAME`,`CID`,`DID`,`Fees`)" & _
                    "VALUES(@Date,@TNO,@CName,@CID,@DID,@Fees)"
            mdiform.UpdateLog(Mid(mdiform.Technician, 1, 10), mdiform.TechID, 109)
        End If
        Try
            cn.Open()
            Dim sqlcomm As New MySqlCommand(Query, cn)
            ' The picker's time is stored as well.
            sqlcomm.Parameters.AddWithValue("@Date", Format(dtVDate.Value, "yyyy-MM-dd H:mm:ss"))
            sqlcomm.Parameters.AddWithValue("@TNO", NextTocken)
            sqlcomm.Parameters.AddWithValue("@CName", CusName.Text)
            sqlcomm.Parameters.AddWithValue("@CID", CusID.Text)
            sqlcomm.Parameters.AddWithValue("@DID", lblDID.Text)
            sqlcomm.Parameters.AddWithValue("@Fees", txtfee.Text)
            sqlcomm.Parameters.AddWithValue("@ID", lblBookingID.Text)
            Dim response As Integer = sqlcomm.ExecuteNonQuery

            ' After an insert the new token is shown. chkToken is reset and btnBook stays disabled
            ' until a grid row is clicked again.
            If response > 0 Then
                If txtTocken.Text = "" Then
                    txtTocken.Text = NextTocken
                End If
                chkToken.Checked = False
                btnBook.Enabled = False
            Else
                MsgBox("Record is not Inserted")
            End If
            cn.Close()
        Catch myerror As MySqlException
            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Warning)
        Finally
            cn.Dispose()
        End Try
        ' The grid is reloaded and the patient fields are cleared whether or not the write
        ' succeeded.
        loadCDoctorsData(CboDr.Text)
        Clear_patient()
    End Sub

    Private Sub btnClose_Click(sender As System.Object, e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub CboDr_TextChanged(sender As Object, e As System.EventArgs) Handles CboDr.TextChanged
        ' Clearing the booking ID fires lblBookingID_TextChanged, which disables Cancel, and the
        ' empty token makes the next save an insert.
        txtTocken.Text = ""
        lblBookingID.Text = ""
        loadCDoctorsData(CboDr.Text)
    End Sub

    Private Sub dtVDate_ValueChanged(sender As System.Object, e As System.EventArgs)
    End Sub

    Private Sub DGW1_CellClick(sender As System.Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DGW1.CellClick
        On Error Resume Next
        ' Loaded is set before the booking ID changes so that lblBookingID_TextChanged loads the
        ' clicked booking's details.
        Loaded = True
        ' Grid column 3 holds the patient ID and column 4 the booking ID. The patient fields are
        ' locked because the booking's details come from loadBookingData.
        CusID.Text = DGW1.CurrentRow.Cells(3).Value
        lblBookingID.Text = DGW1.CurrentRow.Cells(4).Value
        btnBook.Enabled = True
        CusID.ReadOnly = True
        CusName.ReadOnly = True
        txtTel.ReadOnly = True
    End Sub

    Private Sub btnCancel_Click(sender As System.Object, e As System.EventArgs) Handles btnCancel.Click
        ' The row is matched on the shown booking ID. limit 1 removes at most one row.
        If lblBookingID.Text = "" Or txtTocken.Text = "" Then Exit Sub
        Query = "DELETE FROM `" & mdiform.ClientID & "`.`dbooking` WHERE `ID` =@ID limit 1"
        Try
            cn.Open()
            Dim sqlcomm As New MySqlCommand(Query, cn)
            sqlcomm.Parameters.AddWithValue("@Date", Format(dtVDate.Value, "yyyy-MM-dd H:mm:ss"))
            sqlcomm.Parameters.AddWithValue("@TNO", txtTocken.Text)
            sqlcomm.Parameters.AddWithValue("@ID", lblBookingID.Text)
            Dim response As Integer = sqlcomm.ExecuteNonQuery

            If response > 0 Then
                MsgBox("Booking Has Been Cancelled")
                ' Clearing the token and booking ID drops the selection and disables Cancel before
                ' the grid is reloaded.
                txtTocken.Text = ""
                lblBookingID.Text = ""
                loadCDoctorsData(CboDr.Text)
            Else
                MsgBox("Unable to Cancel the Booking Due to Error. Please try after restarting Software")
            End If
            cn.Close()
        Catch myerror As MySqlException
            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Warning)
        Finally
            cn.Dispose()
        End Try
    End Sub

    Private Sub chkDate_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkDate.CheckedChanged
        txtTocken.Text = ""
        lblBookingID.Text = ""
        loadCDoctorsData(CboDr.Text)

    End Sub

    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs)
        MsgBox("   This Advanced Feature Not Availiable." & vbCrLf & "   Please Upgrade The Software To Get This Feature" & vbCrLf & vbCrLf & "   Contact : 555 0100 200, 555 0100 201", MsgBoxStyle.Exclamation, "FEATURE NOT ACTIVATED")
    End Sub

    Private Sub lblBookingID_Click(sender As System.Object, e As System.EventArgs)

    End Sub

    Private Sub lblBookingID_TextChanged(sender As System.Object, e As System.EventArgs) Handles lblBookingID.TextChanged
        If lblBookingID.Text <> "" Then
            btnCancel.Enabled = True
            ' The booking's details are loaded only after a grid click has set Loaded. A cleared
            ' ID only disables Cancel.
            If Loaded = True Then
                loadBookingData(lblBookingID.Text)
            End If
        Else
            btnCancel.Enabled = False
        End If
    End Sub

    Private Sub PrintDocument1_PrintPage(sender As Object, e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        Dim NX As Single
        tMargin = 0
        BMargin = 0
        PageNumber = PageNumber + 1

        NX = 300 - (e.Graphics.MeasureString(mdiform.LabName, NFont).Width / 2)
        e.Graphics.DrawString(mdiform.LabName, NFont, Brushes.Black, NX, tMargin)
        NX = 300 - (e.Graphics.MeasureString(mdiform.LabAddress, pFont).Width / 2)
        e.Graphics.DrawString(mdiform.LabAddress, pFont, Brushes.Black, NX, tMargin + 45)
        NX = 300 - (e.Graphics.MeasureString(mdiform.LabTel, pFont).Width / 2)
        e.Graphics.DrawString(mdiform.LabTel, pFont, Brushes.Black, NX, tMargin + 65)

        e.Graphics.DrawRectangle(Pens.Black, 40, tMargin + 85, 480, 655)

        NX = 300 - (e.Graphics.MeasureString("DOCTOR BOOKING CHART", hFont).Width / 2)
        e.Graphics.DrawString("DOCTOR BOOKING CHART", hFont, Brushes.Black, NX, tMargin + 90)

        e.Graphics.DrawLine(Pens.Black, 40, tMargin + 120, 520, tMargin + 120)
        e.Graphics.DrawString("Doctor Name :", pFont, Brushes.Black, 60, tMargin + 125)
        e.Graphics.DrawString(CboDr.Text, pFont, Brushes.Black, 160, tMargin + 125)

        e.Graphics.DrawString("FEES :", pFont, Brushes.Black, 380, tMargin + 125)
        e.Graphics.DrawString("Rs." & txtfee.Text, bFont, Brushes.Black, 420, tMargin + 125)

        e.Graphics.DrawString("Day  / Time    :", pFont, Brushes.Black, 60, tMargin + 140)
        e.Graphics.DrawString(lblVdays.Text, pFont, Brushes.Black, 160, tMargin + 140)

        e.Graphics.DrawLine(Pens.Black, 40, tMargin + 190, 520, tMargin + 190)
        e.Graphics.DrawString("TOKEN      PATIENT NAME                                    CONSULTATION TIME", bFont, Brushes.Black, 40, tMargin + 200)
        e.Graphics.DrawLine(Pens.Black, 40, tMargin + 220, 520, tMargin + 220)


        ' y starts at the column-heading row and is advanced before each row is drawn, so the
        ' first row sits one lineMargin below it.
        Dim y As Integer = tMargin + 200
        Dim lineMargin As Integer
        ' Row spacing shrinks as the chart grows: fewer than 6 rows use 30, 7 to 9 use 25, and 11
        ' to 29 use 20. Exactly 6, exactly 10, or 30 and more fall to the Else and use 30.
        If DGW1.RowCount < 6 Then
            lineMargin = 30
        ElseIf DGW1.RowCount > 6 And DGW1.RowCount < 10 Then
            lineMargin = 25
        ElseIf DGW1.RowCount > 10 And DGW1.RowCount < 30 Then
            lineMargin = 20
        Else
            lineMargin = 30
        End If
        Dim c As Integer = 0
        ' x is the first row for this page (BtnPrint sets it to 0). When y reaches 700 the current
        ' row index is saved in x and another page is requested, so the next call resumes there.
        ' With a spacing of 20 that is 25 rows per page, and with 30 it is 17.
        For i As Integer = x To DGW1.RowCount - 1
            If (y >= 700) Then
                x = i
                e.HasMorePages = True
                Exit For
            Else
                ' HasMorePages is reset to False on every drawn row, so a page that draws all
                ' remaining rows ends the print job.
                e.HasMorePages = False
            End If
            c = c + 1
            y = y + lineMargin
            e.Graphics.DrawString(DGW1.Rows(i).Cells(0).Value, pFont, Brushes.Black, 50, y)
            e.Graphics.DrawString(DGW1.Rows(i).Cells(1).Value, pFont, Brushes.Black, 100, y)
            e.Graphics.DrawString(DGW1.Rows(i).Cells(2).Value, pFont, Brushes.Black, 350, y)
        Next

        e.Graphics.PageUnit = Drawing.GraphicsUnit.Inch
    End Sub

    Private Sub BtnPrint_Click(sender As System.Object, e As System.EventArgs) Handles BtnPrint.Click
        ' The chart restarts from the first grid row on each print.
        x = 0
        Dim i As Integer
        PrintDocument1.PrinterSettings.PrinterName = mdiform.BillPrinter
        ' A5 is used only if the bill printer lists a paper named "A5". Otherwise the printer's
        ' default size stays.
        For i = 0 To PrintDocument1.PrinterSettings.PaperSizes.Count - 1
            If PrintDocument1.PrinterSettings.PaperSizes(i).PaperName = "A5" Then
                PrintDocument1.DefaultPageSettings.PaperSize = PrintDocument1.PrinterSettings.PaperSizes(i)
                Exit For
            End If
        Next
        PrintDocument1.DefaultPageSettings.Landscape = False
        PrintDocument1.Print()
        mdiform.UpdateLog(Mid(mdiform.Technician, 1, 10), mdiform.TechID, 111)
    End Sub

    Private Sub chkMonth_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkMonth.CheckedChanged
        txtTocken.Text = ""
        lblBookingID.Text = ""
        loadCDoctorsData(CboDr.Text)
    End Sub

    Private Sub BtnQuote_Click(sender As System.Object, e As System.EventArgs) Handles BtnQuote.Click
        If CusID.Text = "" Or txtTocken.Text = "" Then
            Exit Sub
        End If
        ' A Features value of "1" shows the upgrade notice instead of printing, but the log entry
        ' below is still written.
        If mdiform.Features = "1" Then
            MsgBox("   This Advanced Feature Not Availiable." & vbCrLf & "   Please Upgrade The Software To Get This Feature" & vbCrLf & vbCrLf & "   Contact : 555 0100 200, 555 0100 201", MsgBoxStyle.Exclamation, "FEATURE NOT ACTIVATED")
        Else
            If MsgBox("Do You Want to Export With Header ? ", MsgBoxStyle.YesNo Or MsgBoxStyle.Critical, "Export With Header") = MsgBoxResult.Yes Then
                ' ShowHead records the answer for PrintDocument2's page drawing. Apart from it,
                ' both branches set A4 portrait, when the printer lists A4, and print.
                ShowHead = True
                Dim i As Integer
                For i = 0 To PrintDocument2.PrinterSettings.PaperSizes.Count - 1
                    If PrintDocument2.PrinterSettings.PaperSizes(i).PaperName = "A4" Then
                        PrintDocument2.DefaultPageSettings.PaperSize = PrintDocument2.PrinterSettings.PaperSizes(i)
                        Exit For
                    End If
                Next
                PrintDocument2.DefaultPageSettings.Landscape = False
                PrintDocument2.Print()
            Else
                ShowHead = False
                Dim i As Integer
                For i = 0 To PrintDocument2.PrinterSettings.PaperSizes.Count - 1
                    If PrintDocument2.PrinterSettings.PaperSizes(i).PaperName = "A4" Then
                        PrintDocument2.DefaultPageSettings.PaperSize = PrintDocument2.PrinterSettings.PaperSizes(i)
                        Exit For
                    End If
                Next
                PrintDocument2.DefaultPageSettings.Landscape = False
                PrintDocument2.Print()
            End If
        End If
        mdiform.UpdateLog(Mid(mdiform.Technician, 1, 10), mdiform.TechID, 112)
    End Sub

    ''' <summary>
    ''' Loads the header and footer images stored on client row 'A01' into the Header and Footer
    ''' memory streams. No row sets both to Nothing, while a NULL column leaves its stream as it
    ''' was. Choosing Retry on a database error calls the method again.
    ''' </summary>
    Private Sub SetHeaderNFooter()
        Query1 = "SELECT `Header`, `Footer` FROM `" & mdiform.ClientID & "`.`Client` WHERE `ID` ='A01';"
        Dim retry As Boolean = False
        Try
            cn1.Open()
            Dim sqlcomm As New MySqlCommand(Query1, cn1)
            Dim FRead As Byte()
            Dim LRead As Byte()
            read1 = sqlcomm.ExecuteReader()

            If read1.HasRows Then
                While read1.Read
                    If Not IsDBNull(read1("Header")) Then
                        FRead = read1("Header")
                        Header = New System.IO.MemoryStream(FRead)
                    End If
                    If Not IsDBNull(read1("Footer")) Then
                        LRead = read1("Footer")
                        Footer = New System.IO.MemoryStream(LRead)
                    End If
                End While
            Else
                Header = Nothing
                Footer = Nothing
            End If
            cn1.Close()
        Catch myerror As MySqlException
            If MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Warning) = DialogResult.Retry Then retry = True
        Finally
            cn1.Dispose()
        End Try
        If retry Then SetHeaderNFooter()
    End Sub

    ''' <summary>
    ''' A stored header image is stretched to 820 wide and tMargin - 20 tall at the top of the page,
    ''' so tMargin must exceed 20 for it to show. Without one, the lab name (with "|" shown as a
    ''' space), the address and the phone are centred on x = 420 above a rule at 140.
    ''' </summary>
    Private Sub PrintHeader(ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        'Print Header
        If Not IsNothing(Header) Then
            Using img As Drawing.Image = Drawing.Image.FromStream(Header)
                e.Graphics.DrawImage(img, 0, 0, 820, tMargin - 20)
            End Using
        Else
            Dim NX As Single
            NX = 420 - (e.Graphics.MeasureString(mdiform.LabName.Replace("|", " "), NFont).Width / 2)
            e.Graphics.DrawString(mdiform.LabName.Replace("|", " "), NFont, Brushes.Black, NX, 40)
            NX = 420 - (e.Graphics.MeasureString(mdiform.LabAddress, AFont).Width / 2)
            e.Graphics.DrawString(mdiform.LabAddress, AFont, Brushes.Black, NX, 80)
            NX = 420 - (e.Graphics.MeasureString(mdiform.LabTel, AFont).Width / 2)
            e.Graphics.DrawString(mdiform.LabTel, AFont, Brushes.Black, NX, 115)
            e.Graphics.DrawLine(Pens.Black, 0, 140, 1000, 140)
        End If
    End Sub

    ''' <summary>
    ''' A stored footer image fills the BMargin-high band ending at 1140. Without one, only the text
    ''' before the first "|" in LabTime is centred on x = 420, below a rule drawn 10 units above it.
    ''' </summary>
    Private Sub PrintFooter(ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        'Print Footer
        If Not IsNothing(Footer) Then
            Using img As Drawing.Image = Drawing.Image.FromStream(Footer)
                e.Graphics.DrawImage(img, 0, 1140 - BMargin, 820, BMargin)
            End Using
        Else
            Dim NX As Single
            NX = 420 - (e.Graphics.MeasureString(mdiform.LabTime.Split("|")(0), bFont).Width / 2)
            e.Graphics.DrawString(mdiform.LabTime.Split("|")(0), bFont, Brushes.Black, NX, 1130 - BMargin)
            e.Graphics.DrawLine(Pens.Black, 0, 1120 - BMargin, 1000, 1120 - BMargin)
        End If
    End Sub

End Class
