Partial Public Class frmDrBooking
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Both date pickers start at the current time, so the day, month and ten-day filters begin on
    ''' today until the user changes them.
    ''' </summary>
    Private Sub frmDrBooking_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.MdiParent = mdiform
        Me.Left = 0
        Me.Top = 0
        dtVDate.Value = Now()
        dtpMonth.Value = Now()
        ' Only the doctor names are filled here. The booking grid stays empty until
        ' loadCDoctorsData runs for a chosen name.
        loadCDoctors()
    End Sub

    Private Sub loadCDoctors()
        ' The list is cleared first so a reload does not add the names twice. The query returns
        ' the names in alphabetical order.
        CboDr.Items.Clear()
        Query = "SELECT `Name` FROM `" & mdiform.ClientID & "`.`cDoctors` ORDER BY `Name`;"
        Try
            cn.Open()
            Dim cmd As New MySqlCommand(Query, cn)
            read = cmd.ExecuteReader
            While read.Read
                CboDr.Items.Add(read("Name"))
            End While
            cn.Close()
        Catch myerror As MySqlException
            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Warning)
        Finally
            cn.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Shows the doctor's details and lists the doctor's bookings by token: of dtVDate's day
    ''' (chkDate), of dtpMonth's month (chkMonth), of the ten days from dtVDate's day (chk10Days), or
    ''' all of them. lblTotal is the sum of the listed fees.
    ''' </summary>
    Private Sub loadCDoctorsData(ByVal DoctorName As String)
        Dim Total As Decimal
        ' The grid and lblDID are cleared first. An unknown doctor name then gives an empty DID,
        ' and the booking query lists nothing.
        DGW1.Rows.Clear()
        lblDID.Text = ""
        Query1 = "SELECT * FROM `" & mdiform.ClientID & "`.`cDoctors` WHERE `Name` = @Name;"
        Try
            cn1.Open()
            Dim cmd As New MySqlCommand(Query1, cn1)
            cmd.Parameters.AddWithValue("@Name", DoctorName)
            read1 = cmd.ExecuteReader
            ' Only the first matching doctor row is read. If none matches, the fee, room, interval
            ' and other labels keep their previous values.
            If read1.Read Then
                lblDID.Text = read1("ID")
                txtfee.Text = read1("Fees")
                lblVdays.Text = read1("VDays") & " / " & read1("Timing")
                LblRoom.Text = read1("Room")
                lblInterval.Text = read1("FCDays")
                lblDept.Text = read1("Department")
                lblDegree.Text = read1("Degree")
                lblRegNo.Text = read1("RegNo")
            End If
            ' The first reader is closed before the second command runs, because a MySQL
            ' connection can hold only one open reader.
            read1.Close()
            Query1 = "SELECT `ID`, `TNO`, `CNAME`, `CID`, `Date`, `Fees`, `Status` FROM `" & mdiform.ClientID & "`.`dbooking` WHERE `DID` = @DID"
            ' The filters are tested in this order. If several boxes are ticked, the day filter
            ' beats the month filter, and the month filter beats the ten-day filter. With none
            ' ticked, every booking of the doctor is listed.
            If chkDate.Checked Then
                Query1 &= " and date(`Date`) = date(@Date)"
            ElseIf chkMonth.Checked Then
                Query1 &= " and year(`Date`) = year(@Month) and month(`Date`) = month(@Month)"
            ElseIf chk10Days.Checked Then
                ' Both ends of the range are included. Starting on day 1, the range runs to day 1
                ' + 9 = day 10, which is ten days.
                Query1 &= " and date(`Date`) between date(@Date) and date(@Date) + interval 9 day"
            End If
            Query1 &= " ORDER BY date(`Date`), `TNO`;"
            cmd = New MySqlCommand(Query1, cn1)
            cmd.Parameters.AddWithValue("@DID", lblDID.Text)
            ' Both date parameters are sent whatever filter is active, as date-only text. Of
            ' @Month, only its year and month are used.
            cmd.Parameters.AddWithValue("@Date", Format(dtVDate.Value, "yyyy-MM-dd"))
            cmd.Parameters.AddWithValue("@Month", Format(dtpMonth.Value, "yyyy-MM-dd"))
            read1 = cmd.ExecuteReader
            While read1.Read
                ' Each grid row holds the token, name, formatted date and time, patient ID,
                ' booking ID, fee and status, in that order.
                raw = New String() {read1("TNO"), read1("CNAME"), Format(read1("Date"), "dd-MMM-yyyy hh:mm tt"), read1("CID"), read1("ID"), read1("Fees"), read1("Status")}
                DGW1.Rows.Add(raw)
                Total += read1("Fees")
            End While
            ' Total starts at zero, so an empty list shows 0.00. The two-decimal result is grouped
            ' by the regional settings, so 1250.5 shows as 1,250.50 in an English locale.
            lblTotal.Text = FormatNumber(Total, 2)
            cn1.Close()
        Catch myerror As MySqlException
            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Warning)
        Finally
            cn1.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Puts the booking's token, patient, date, fee and visited state on the form.
    ''' </summary>
    Private Sub loadBookingData(ByVal BookingID As String)
        ' PatientID stays empty when no booking matches, and the customer lookup at the end is
        ' then skipped.
        Dim PatientID As String = ""
        Query1 = "SELECT * FROM `" & mdiform.ClientID & "`.`dbooking` WHERE `ID` = @ID;"
        Try
            cn1.Open()
            Dim cmd As New MySqlCommand(Query1, cn1)
            cmd.Parameters.AddWithValue("@ID", BookingID)
            read1 = cmd.ExecuteReader
            If read1.Read Then
                ' Loaded is cleared while the status box takes the stored state, so that is not
                ' saved back.
                Loaded = False
                txtTocken.Text = read1("TNO")
                PatientID = read1("CID")
                CusName.Text = read1("CNAME")
                dtVDate.Value = read1("Date")
                txtfee.Text = read1("Fees")
                ' The box is ticked only for the exact value Y. Any other stored value shows as
                ' pending.
                chkStatus.Checked = (read1("Status") = "Y")
                Loaded = True
            End If
            cn1.Close()
        Catch myerror As MySqlException
            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Warning)
        Finally
            cn1.Dispose()
        End Try
        ' loadData runs only after the booking read has finished with cn1, because it opens the
        ' same connection.
        If PatientID <> "" Then loadData("CiD", PatientID)
    End Sub

    ''' <summary>
    ''' This returns True when the patient had at least one other confirmed booking with the same
    ''' doctor within Interval days before ThisDate.
    ''' </summary>
    Private Function CheckVisitHistory(ByVal DoctorID As String, ByVal PatientID As String, ByVal ThisDate As Date, ByVal ThisID As String, ByVal Interval As String) As Boolean
        Dim Valid As Boolean = False
        ' Both date comparisons are strict, and ThisDate is cut to its day. Bookings made on
        ' ThisDate itself never count. With Interval 7, a booking seven days earlier counts only
        ' if its time is after midnight.
        Query2 = "SELECT COUNT(`ID`) AS VisitCount FROM `" & mdiform.ClientID & "`.`dbooking` WHERE `DID` =@DoctorID and  `CID` =@PatientID and `Date` > DATE_SUB('" & Format(ThisDate, "yyyy-MM-dd") & "'  , INTERVAL @Interval DAY ) AND `Date` < '" & Format(ThisDate, "yyyy-MM-dd") & "' and `ID`<> @ThisID and `Status`='Y';"
        Try
            cn2.Open()
            Dim cm As MySqlCommand = New MySqlCommand(Query2, cn2)
            cm.Parameters.AddWithValue("@DoctorID", DoctorID)
            cm.Parameters.AddWithValue("@PatientID", PatientID)
            cm.Parameters.AddWithValue("@Interval", Interval)
            cm.Parameters.AddWithValue("@ThisID", ThisID)
            read2 = cm.ExecuteReader
            ' COUNT returns a single row, so Valid is set once. After a database error, Valid
            ' stays False.
            While read2.Read
                If read2.Item("VisitCount") = 0 Then
                    Valid = False
                Else
                    Valid = True
                End If
            End While
            cn2.Close()
        Catch myerror As MySqlException
            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)
        Finally
            cn2.Dispose()
        End Try
        Return Valid
    End Function

    ''' <summary>
    ''' Fills the patient fields from the customer whose Field column equals Value.
    ''' </summary>
    Private Sub loadData(ByVal Field As String, ByVal Value As String)
        ' Field is joined into the text as a column name, because a parameter can carry only a
        ' value. MySQL matches column names without regard to case, so the "CiD" passed by
        ' loadBookingData finds cID.
        Query1 = "SELECT * FROM `" & mdiform.ClientID & "`.`customer` WHERE `" & Field & "` = @Value;"
        Try
            cn1.Open()
            Dim cmd As New MySqlCommand(Query1, cn1)
            cmd.Parameters.AddWithValue("@Value", Value)
            read1 = cmd.ExecuteReader
            If read1.Read Then
                CusID.Text = read1("cID")
                CusName.Text = read1("NAME")
                txtTel.Text = read1("Phone")
                ' RegDate, CustAge and CusGender are form-level values rather than controls.
                ' RegDate is printed on the patient card.
                RegDate = Format(read1("Date"), "dd-MMM-yyyy")
                ' CustAge joins the AGE and Month columns with a space between them.
                CustAge = read1("AGE") & " " & read1("Month")
                ' Only a value equal to True gives Male. Every other value gives Female.
                If read1("Sex") = "True" Then CusGender = "Male" Else CusGender = "Female"
            End If
            cn1.Close()
        Catch myerror As MySqlException
            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Warning)
        Finally
            cn1.Dispose()
        End Try
    End Sub
End Class
