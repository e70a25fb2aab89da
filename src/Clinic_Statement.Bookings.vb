' Builds a bookings statement in DataGridView1 for the date range in DtpFromDate and DtpToDate,
' and rebuilds it when the party combo box or a radio button is used. load_Booking reads rows from
' the client schema's dbooking table over the form connection cn. For each row it calls
' load_doctordetails, load_doctorName and CheckVisitHistory, and CheckVisitHistory's result
' decides whether that row's fee is shown and counted. The two lookups query cDoctors over a
' second connection, cn1, because the main reader stays open on cn while they run. The handlers
' only act when cboType reads DOCTOR WISE STATEMENT: they call loaddata when a party is selected,
' and the radio handlers call load_Booking when none is.
Imports MySql.Data.MySqlClient
Partial Public Class Clinic_Statement
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds the SQL text for whichever doctor lookup ran last; it is overwritten on every call.
    ''' </summary>
    Dim Query1 As String
    ''' <summary>
    ''' Second connection, built once with the form from mdiform.IPAddress and mdiform.MySQLPort and
    ''' used only by the doctor lookups. A MySQL connection allows one open reader at a time, so
    ''' these lookups cannot use cn while load_Booking's reader is still reading.
    ''' </summary>
    Dim cn1 As New MySqlConnection("server=" & mdiform.IPAddress & ";Port=" & mdiform.MySQLPort & ";user id=laboratory;password=YOUR_DB_PASSWORD;database=Labsoft")


    ''' <summary>
    ''' Shared by both lookups. Each lookup closes it before closing cn1, so the next lookup on the
    ''' same connection can open its own reader.
    ''' </summary>
    Dim read1 As MySqlDataReader

    ''' <summary>
    ''' Declared WithEvents so the Handles clauses on the Click handlers below can bind to these
    ''' buttons.
    ''' </summary>
    Friend WithEvents RdoAll As System.Windows.Forms.RadioButton
    Friend WithEvents RdoNotVisitted As System.Windows.Forms.RadioButton


#Region "BOOKING"

    ''' <summary>
    ''' Fills the grid with four kinds of rows in order: a title row (index 0), a column-title row
    ''' (index 1), one row per booking, and a total row. The three branches differ only in the
    ''' Status filter added to the WHERE clause. If no radio button is checked, nothing is loaded
    ''' after the grid is cleared.
    ''' </summary>
    Private Sub load_Booking()
        Dim Total As Decimal
        ' Cleared first, so when the query returns no rows the grid ends up empty instead of still
        ' showing the previous statement.
        DataGridView1.Rows.Clear()
        ' An empty report type loads nothing; the grid is simply left cleared.
        If cboType.Text <> "" Then
            If RdoAll.Checked = True Then
                Try
                    cn.Open()
                    Query = "SELECT Date(`Date`) as `Date`,`TNO`, `CID`, `CNAME`, `Status`, `Fees`,`DID`,`ID` FROM `" & mdiform.ClientID & "`.`dbooking` "
                    ' Both sides are compared with date(), so the range includes whole days at
                    ' each end; a booking at 18:30 on the To day still qualifies. Selecting
                    ' Date(`Date`) drops the time, so the dd-MMM-yyyy format below shows the day
                    ' only. mdiform.ClientID supplies the schema name.
                    Query = Query & "  where   date(`Date`) between date('" & Format(DtpFromDate.Value, "yyyy-MM-dd") & "') and date('" & Format(DtpToDate.Value, "yyyy-MM-dd") & "') ;"
                    Dim cmd As MySqlCommand = New MySqlCommand(Query, cn)
                    ' Allows the query up to 300 seconds before the provider gives up.
                    cmd.CommandTimeout = 300
                    read = cmd.ExecuteReader
                    If read.HasRows Then
                        ' Title row with four cells. It lands at index 0 because the grid was just
                        ' cleared, which is why Rows(0) and the last row are the same here.
                        raw = {" ", "Bookings", "FROM : " & Format(DtpFromDate.Value, "dd-MMM-yyyy"), " TO: " & Format(DtpToDate.Value, "dd-MMM-yyyy")}
                        DataGridView1.Rows.Add(raw)
                        DataGridView1.Rows(DataGridView1.Rows.Count - 1).DefaultCellStyle.BackColor = Color.DimGray
                        DataGridView1.Rows(DataGridView1.Rows.Count - 1).DefaultCellStyle.ForeColor = Color.White
                        DataGridView1.Rows(0).DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)

                        ' Column titles. The column labelled Doctor ID is filled with the name
                        ' returned by load_doctorName, not the DID value.
                        raw = {"Date", "Token", "CID", "CNAME", "Status", "Doctor ID", "Fees"}
                        DataGridView1.Rows.Add(raw)
                        DataGridView1.Rows(1).DefaultCellStyle.BackColor = Color.AliceBlue
                        DataGridView1.Rows(1).DefaultCellStyle.ForeColor = Color.Black
                        DataGridView1.Rows(1).DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                        Dim DocFee As Decimal
                        While read.Read
                            ' CheckVisitHistory gets the doctor ID, client ID, booking date,
                            ' booking ID and the doctor's FCDays value. When it returns True the
                            ' row shows a fee of 0; otherwise the row shows its stored Fees. Each
                            ' row therefore runs two cn1 lookups here and one for the name.
                            If CheckVisitHistory(read("DID"), read("CID"), read("Date"), read("ID"), load_doctordetails(read("DID"))) = True Then
                                DocFee = 0
                            Else
                                DocFee = read("Fees")
                            End If
                            raw = {Format(read("Date"), "dd-MMM-yyyy"), read("TNO"), read("CID"), read("CNAME"), read("Status"), load_doctorName(read("DID")), DocFee}
                            ' And, unlike AndAlso, evaluates both sides, so CheckVisitHistory runs
                            ' a second time for every row. Example: row A has Status Y, fee 200,
                            ' check False, so it adds 200. Row B has Y, 150, check True, so it
                            ' shows 0 and adds nothing. Row C has N, 100, check False, so it shows
                            ' 100 but adds nothing. The total is 200.
                            If read("Status") = "Y" And CheckVisitHistory(read("DID"), read("CID"), read("Date"), read("ID"), load_doctordetails(read("DID"))) = False Then
                                Total = Total + read("Fees")
                            End If
                            DataGridView1.Rows.Add(raw)
                        End While
                        ' Total row: the label sits in cell 5 and the sum in cell 6, under the
                        ' Doctor ID and Fees titles.
                        raw = {"", "", "", "", "", "TOTAL : ", Total}
                        DataGridView1.Rows.Add(raw)
                        DataGridView1.Rows(DataGridView1.Rows.Count - 1).DefaultCellStyle.BackColor = Color.AliceBlue
                        ' These lines style cells 3 through 7, so the grid must have at least
                        ' eight columns, or Cells(7) throws.
                        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(3).Style.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Style.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Style.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Style.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Style.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                    End If
                    ' Only reached after the rows are added. A MySqlException skips it and shows
                    ' the message box instead. Any other exception, such as a failed conversion of
                    ' Fees, is not caught here and passes to the caller after Finally runs.
                    cn.Close()
                Catch ex As MySqlException
                    MessageBox.Show("Cannot connect to database: " & ex.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)
                Finally
                    cn.Dispose()
                End Try

            ElseIf RdoVisitted.Checked = True Then
                Try
                    cn.Open()
                    Query = "SELECT Date(`Date`) as `Date`,`TNO`, `CID`, `CNAME`, `Status`, `Fees`,`DID`,`ID` FROM `" & mdiform.ClientID & "`.`dbooking` "
                    ' Restricts the branch to Status 'Y'. Rows whose CheckVisitHistory result is
                    ' True are still listed, but with fee 0 and left out of the total.
                    Query = Query & "  where   date(`Date`) between date('" & Format(DtpFromDate.Value, "yyyy-MM-dd") & "') and date('" & Format(DtpToDate.Value, "yyyy-MM-dd") & "')and `Status`='Y';"
                    Dim cmd As MySqlCommand = New MySqlCommand(Query, cn)
                    cmd.CommandTimeout = 300
                    read = cmd.ExecuteReader
                    If read.HasRows Then
                        raw = {" ", "Bookings", "FROM : " & Format(DtpFromDate.Value, "dd-MMM-yyyy"), " TO: " & Format(DtpToDate.Value, "dd-MMM-yyyy")}
                        DataGridView1.Rows.Add(raw)
                        DataGridView1.Rows(DataGridView1.Rows.Count - 1).DefaultCellStyle.BackColor = Color.DimGray
                        DataGridView1.Rows(DataGridView1.Rows.Count - 1).DefaultCellStyle.ForeColor = Color.White
                        DataGridView1.Rows(0).DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)

                        raw = {"Date", "Token", "CID", "CNAME", "Status", "Doctor ID", "Fees"}
                        DataGridView1.Rows.Add(raw)
                        DataGridView1.Rows(1).DefaultCellStyle.BackColor = Color.AliceBlue
                        DataGridView1.Rows(1).DefaultCellStyle.ForeColor = Color.Black
                        DataGridView1.Rows(1).DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                        Dim DocFee As Decimal
                        While read.Read
                            If CheckVisitHistory(read("DID"), read("CID"), read("Date"), read("ID"), load_doctordetails(read("DID"))) = True Then
                                DocFee = 0
                            Else
                                DocFee = read("Fees")
                            End If
                            raw = {Format(read("Date"), "dd-MMM-yyyy"), read("TNO"), read("CID"), read("CNAME"), read("Status"), load_doctorName(read("DID")), DocFee}
                            If read("Status") = "Y" And CheckVisitHistory(read("DID"), read("CID"), read("Date"), read("ID"), load_doctordetails(read("DID"))) = False Then
                                Total = Total + read("Fees")
                            End If
                            DataGridView1.Rows.Add(raw)
                        End While
                        raw = {"", "", "", "", "", "TOTAL : ", Total}
                        DataGridView1.Rows.Add(raw)
                        DataGridView1.Rows(DataGridView1.Rows.Count - 1).DefaultCellStyle.BackColor = Color.AliceBlue
                        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(3).Style.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Style.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Style.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Style.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Style.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                    End If
                    cn.Close()
                Catch ex As MySqlException
                    MessageBox.Show("Cannot connect to database: " & ex.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)
                Finally
                    cn.Dispose()
                End Try

            ElseIf RdoNotVisitted.Checked = True Then
                Try
                    cn.Open()
                    Query = "SELECT Date(`Date`) as `Date`,`TNO`, `CID`, `CNAME`, `Status`, `Fees`,`DID`,`ID` FROM `" & mdiform.ClientID & "`.`dbooking` "
                    ' Restricts the branch to Status 'N'. The Status = "Y" test in the loop below
                    ' therefore never passes, so every row still shows its fee or 0 while the
                    ' total row stays 0.
                    Query = Query & "  where   date(`Date`) between date('" & Format(DtpFromDate.Value, "yyyy-MM-dd") & "') and date('" & Format(DtpToDate.Value, "yyyy-MM-dd") & "')and `Status`='N';"
                    Dim cmd As MySqlCommand = New MySqlCommand(Query, cn)
                    cmd.CommandTimeout = 300
                    read = cmd.ExecuteReader
                    If read.HasRows Then
                        raw = {" ", "Bookings", "FROM : " & Format(DtpFromDate.Value, "dd-MMM-yyyy"), " TO: " & Format(DtpToDate.Value, "dd-MMM-yyyy")}
                        DataGridView1.Rows.Add(raw)
                        DataGridView1.Rows(DataGridView1.Rows.Count - 1).DefaultCellStyle.BackColor = Color.DimGray
                        DataGridView1.Rows(DataGridView1.Rows.Count - 1).DefaultCellStyle.ForeColor = Color.White
                        DataGridView1.Rows(0).DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)

                        raw = {"Date", "Token", "CID", "CNAME", "Status", "Doctor ID", "Fees"}
                        DataGridView1.Rows.Add(raw)
                        DataGridView1.Rows(1).DefaultCellStyle.BackColor = Color.AliceBlue
                        DataGridView1.Rows(1).DefaultCellStyle.ForeColor = Color.Black
                        DataGridView1.Rows(1).DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                        Dim DocFee As Decimal
                        While read.Read
                            If CheckVisitHistory(read("DID"), read("CID"), read("Date"), read("ID"), load_doctordetails(read("DID"))) = True Then
                                DocFee = 0
                            Else
                                DocFee = read("Fees")
                            End If
                            raw = {Format(read("Date"), "dd-MMM-yyyy"), read("TNO"), read("CID"), read("CNAME"), read("Status"), load_doctorName(read("DID")), DocFee}
                            If read("Status") = "Y" And CheckVisitHistory(read("DID"), read("CID"), read("Date"), read("ID"), load_doctordetails(read("DID"))) = False Then
                                Total = Total + read("Fees")
                            End If
                            DataGridView1.Rows.Add(raw)
                        End While
                        raw = {"", "", "", "", "", "TOTAL : ", Total}
                        DataGridView1.Rows.Add(raw)
                        DataGridView1.Rows(DataGridView1.Rows.Count - 1).DefaultCellStyle.BackColor = Color.AliceBlue
                        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(3).Style.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Style.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Style.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Style.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                        DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Style.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                    End If
                    cn.Close()
                Catch ex As MySqlException
                    MessageBox.Show("Cannot connect to database: " & ex.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)
                Finally
                    cn.Dispose()
                End Try
            End If
        End If
    End Sub
#End Region

#Region "Load Doctor Data"
    Private Function load_doctordetails(ByVal DoctorID As String)
        Dim FCType As String = ""

        Query1 = "SELECT * FROM `" & mdiform.ClientID & "`.`cDoctors` where `ID`=@ID;"
        Try
            cn1.Open()
            Dim cmd As MySqlCommand = New MySqlCommand(Query1, cn1)
            cmd.Parameters.AddWithValue("@ID", DoctorID)
            read1 = cmd.ExecuteReader
            If read1.HasRows Then
                ' If several rows share the ID, the last one read wins.
                While read1.Read
                    FCType = read1("FCDays")
                End While
            End If
            ' The reader must be closed before the connection so the next lookup on cn1 can open a
            ' new reader.
            read1.Close()
            cn1.Close()
        Catch ex As MySqlException
            MessageBox.Show("Cannot connect to database: " & ex.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)
        Finally
            cn1.Dispose()
        End Try
        ' Returns an empty string when no doctor matches or when a MySqlException was shown.
        load_doctordetails = FCType
    End Function

#End Region

#Region "Load Doctor"
    ''' <summary>
    ''' Same lookup as load_doctordetails, but returns the Name column. It returns an empty string
    ''' for an unknown ID or after a MySqlException, and that value appears in the grid's Doctor ID
    ''' column.
    ''' </summary>
    Private Function load_doctorName(ByVal DoctorID As String)
        Dim FCType As String = ""

        Query1 = "SELECT * FROM `" & mdiform.ClientID & "`.`cDoctors` where `ID`=@ID;"
        Try
            cn1.Open()
            Dim cmd As MySqlCommand = New MySqlCommand(Query1, cn1)
            cmd.Parameters.AddWithValue("@ID", DoctorID)
            read1 = cmd.ExecuteReader
            If read1.HasRows Then
                While read1.Read
                    FCType = read1("Name")
                End While
            End If
            read1.Close()
            cn1.Close()
        Catch ex As MySqlException
            MessageBox.Show("Cannot connect to database: " & ex.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)
        Finally
            cn1.Dispose()
        End Try
        load_doctorName = FCType
    End Function
#End Region

#Region "ComboBox Event"

    ''' <summary>
    ''' Reloads only for the doctor-wise report with a party chosen. Clearing the party selection
    ''' leaves the grid as it was.
    ''' </summary>
    Private Sub cboParty_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cboParty.SelectedIndexChanged
        If cboType.Text = "DOCTOR WISE STATEMENT" Then
            If cboParty.Text <> "" Then
                loaddata()
            End If
        End If
    End Sub
#End Region

#Region "Radio Button Event"

    ''' <summary>
    ''' This handler and the two CheckedChanged handlers after it carry no Handles clause, so they
    ''' run only if attached with AddHandler. Each calls loaddata when a party is selected and
    ''' load_Booking otherwise, and only for the doctor-wise report. load_Booking's non-empty
    ''' cboType check always holds on this path.
    ''' </summary>
    Private Sub RdoVisitted_CheckedChanged(sender As System.Object, e As System.EventArgs)
        If cboType.Text = "DOCTOR WISE STATEMENT" Then
            If cboParty.Text <> "" Then
                loaddata()
            Else
                load_Booking()
            End If
        End If
    End Sub

    Private Sub RdoNotVisitted_CheckedChanged(sender As System.Object, e As System.EventArgs)
        If cboType.Text = "DOCTOR WISE STATEMENT" Then
            If cboParty.Text <> "" Then
                loaddata()
            Else
                load_Booking()
            End If
        End If
    End Sub

    Private Sub RdoAll_CheckedChanged(sender As System.Object, e As System.EventArgs)
        If cboType.Text = "DOCTOR WISE STATEMENT" Then
            If cboParty.Text <> "" Then
                loaddata()
            Else
                load_Booking()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Click also fires when the button is already checked, so clicking it again rebuilds the
    ''' statement with the current dates.
    ''' </summary>
    Private Sub RdoVisitted_Click(sender As System.Object, e As System.EventArgs) Handles RdoVisitted.Click
        If cboType.Text = "DOCTOR WISE STATEMENT" Then
            If cboParty.Text <> "" Then
                loaddata()
            Else
                load_Booking()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same routing as the Visited button; load_Booking then lists every status in the range.
    ''' </summary>
    Private Sub RdoAll_Click(sender As System.Object, e As System.EventArgs) Handles RdoAll.Click
        If cboType.Text = "DOCTOR WISE STATEMENT" Then
            If cboParty.Text <> "" Then
                loaddata()
            Else
                load_Booking()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same routing; load_Booking then lists only Status 'N' bookings, whose total row reads 0.
    ''' </summary>
    Private Sub RdoNotVisitted_Click(sender As System.Object, e As System.EventArgs) Handles RdoNotVisitted.Click
        If cboType.Text = "DOCTOR WISE STATEMENT" Then
            If cboParty.Text <> "" Then
                loaddata()
            Else
                load_Booking()
            End If
        End If
    End Sub
#End Region
End Class
