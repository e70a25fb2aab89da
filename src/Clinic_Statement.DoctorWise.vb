' Builds a booking statement for a chosen date range in DataGridView1 from the client's dbooking
' table. It writes a banner row, a column header row, one row per booking and a closing total row.
' Three radio buttons pick the bookings: all of them, only Status 'Y', or only Status 'N'. Each
' branch otherwise repeats the same steps. For each booking, CheckVisitHistory (fed by
' load_doctordetails) decides whether the fee is shown as zero and left out of the total. The code
' shares the class-level cn connection, read reader, Query text and raw row array with the rest of
' the form.
Imports MySql.Data.MySqlClient
Imports Spire.Barcode
Imports System.Drawing.Printing
Imports System.Drawing
Partial Public Class Clinic_Statement
    Inherits Form

    ''' <summary>
    ''' Rebuilds the grid from scratch on each call. It does nothing if none of RdoAll, RdoVisitted
    ''' or RdoNotVisitted is checked, and it adds no rows at all when the query returns no bookings.
    ''' </summary>
    Private Sub loaddata()
        ' The three totals are locals with no initializer, so VB starts each at 0 on every call;
        ' each branch fills only its own one.
        Dim GTotal As Decimal
        Dim GTotalTreated As Decimal
        Dim GTotalNotVisitted As Decimal
        Dim didValue As String
        ' Clearing first is what lets the code below address the banner as Rows(0) and the column
        ' header as Rows(1) by fixed index.
        DataGridView1.Rows.Clear()
        ' Branch for all bookings: the query has no Status filter, so the total can include any
        ' row whose Status is 'Y'.
        If RdoAll.Checked = True Then
            Try
                cn.Open()
                ' A non-empty cboParty selects the single-doctor layout, which has six columns and
                ' no doctor name column.
                If cboParty.Text <> "" Then

                    Query = "SELECT Date(`Date`) as `Date`,`TNO`, `CID`," +
                        " `CNAME`, `Status`, `Fees`,`DID`,`ID` FROM `" + mdiform.ClientID + "`.`dbooking` "
                    ' The combo text is expected in a "label|id" shape, and the part after the
                    ' first bar becomes the DID filter. For example, "Name|12" gives "12". Text
                    ' without a bar makes index 1 out of range, and that error is not a
                    ' MySqlException, so the Catch below does not handle it.
                    didValue = cboParty.Text.Split("|")(1)
                    ' Both pickers are formatted as yyyy-MM-dd inside date(), and the stored value
                    ' is also cut to its day part, so BETWEEN covers every booking on the From day
                    ' through every booking on the To day inclusive.
                    Query += "  where `DID`= @DID and  date(`Date`) between date('" +
                             Format(DtpFromDate.Value, "yyyy-MM-dd") + "') and date('" + Format(DtpToDate.Value, "yyyy-MM-dd") + "');"
                Else
                    Query = "SELECT Date(`Date`) as `Date`,`TNO`, `CID`," +
                        " `CNAME`, `Status`, `Fees`,`DID`,`ID` FROM `" + mdiform.ClientID + "`.`dbooking` "
                    ' With the combo empty, its raw text is bound to @DID as it is, and the
                    ' seven-column layout with a doctor name column is used.
                    didValue = cboParty.Text
                    Query += "  where `DID`= @DID and  date(`Date`) between date('" +
                             Format(DtpFromDate.Value, "yyyy-MM-dd") + "') and date('" + Format(DtpToDate.Value, "yyyy-MM-dd") + "');"
                End If
                Dim cmd As MySqlCommand
                cmd = New MySqlCommand(Query, cn)
                ' Only DID goes through a parameter; the schema name and the dates are spliced
                ' straight into the SQL text.
                cmd.Parameters.AddWithValue("@DID", didValue)
                ' Allows up to 300 seconds for the query before the provider raises a timeout.
                cmd.CommandTimeout = 300
                Dim docr As Boolean
                read = cmd.ExecuteReader
                ' HasRows gates all grid output, so an empty result leaves the grid empty rather
                ' than showing a banner with a zero total.
                If read.HasRows Then
                    ' Banner row: four values fill the first four cells, with the range shown in
                    ' dd-MMM-yyyy form, for example "FROM : 01-Mar-2024".
                    raw = {" ",
                           "Bookings",
                           "FROM : " & Format(DtpFromDate.Value, "dd-MMM-yyyy"),
                           " TO: " & Format(DtpToDate.Value, "dd-MMM-yyyy")}
                    DataGridView1.Rows.Add(raw)
                    DataGridView1.Rows(DataGridView1.Rows.Count - 1).DefaultCellStyle.BackColor = Color.DimGray
                    DataGridView1.Rows(DataGridView1.Rows.Count - 1).DefaultCellStyle.ForeColor = Color.White
                    ' Rows(0) is the banner row just added, because the grid was cleared at the
                    ' start.
                    DataGridView1.Rows(0).DefaultCellStyle.Font = New Drawing.Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                    ' The header must match the width of the data rows added in the loop below:
                    ' six values with a doctor selected, seven otherwise.
                    If cboParty.Text <> "" Then
                        raw = {"Date", "Token", "CID", "CNAME", "Status", "Fees"}
                    Else
                        raw = {"Date", "Token", "CID", "CNAME", "Status", "Doctor Name", "Fees"}
                    End If

                    DataGridView1.Rows.Add(raw)
                    DataGridView1.Rows(1).DefaultCellStyle.BackColor = Color.AliceBlue
                    DataGridView1.Rows(1).DefaultCellStyle.ForeColor = Color.Black
                    DataGridView1.Rows(1).DefaultCellStyle.Font = New Drawing.Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                    ' Declared once per branch and overwritten on every row, so it never carries a
                    ' value over from one booking to the next.
                    Dim ShownFee As Decimal = 0
                    Do While (read.Read())
                        If cboParty.Text <> "" Then
                            ' When CheckVisitHistory returns True for this booking, the row shows
                            ' a fee of 0. For example, with Fees 300, a True result shows "0" and
                            ' a False result shows "300".
                            docr = CheckVisitHistory(read("DID"), read("CID"), CDate(read("Date")), read("ID"), load_doctordetails(read("DID")))
                            If docr = True Then
                                ShownFee = 0
                            Else
                                ShownFee = CDec(read("Fees"))
                            End If
                            raw = {Format((read("Date")), "dd-MMM-yyyy"), CStr(read("TNO")), CStr(read("CID")), CStr(read("CNAME")), CStr(read("Status")), CStr(ShownFee)}
                            ' CheckVisitHistory runs a second time with the same arguments. The
                            ' stored fee counts toward the total only when Status is "Y" and that
                            ' check is False, so a row shown as 0 is never added. For example,
                            ' rows with Fees 300/Y/False and 200/Y/True give a total of 300.
                            docr = (read("Status") = "Y") And (CheckVisitHistory(read("DID"), read("CID"), CDate(read("Date")), read("ID"), load_doctordetails(read("DID"))) = False)
                            If docr = True Then
                                GTotal = GTotal + read("Fees")
                            End If
                            DataGridView1.Rows.Add(raw)
                        Else
                            docr = CheckVisitHistory(read("DID"), read("CID"), CDate(read("Date")), read("ID"), load_doctordetails(read("DID")))
                            If docr = True Then
                                ShownFee = 0
                            Else
                                ShownFee = CDec(read("Fees"))
                            End If
                            ' The doctor-wide layout inserts load_doctorName(DID) before the fee,
                            ' so the fee moves to index 6 to line up with the seven-column header.
                            raw = {Format((read("Date")), "dd-MMM-yyyy"), CStr(read("TNO")), CStr(read("CID")), CStr(read("CNAME")), CStr(read("Status")), load_doctorName(read("DID")), CStr(ShownFee)}
                            docr = (read("Status") = "Y") And (CheckVisitHistory(read("DID"), read("CID"), CDate(read("Date")), read("ID"), load_doctordetails(read("DID"))) = False)
                            If docr = True Then
                                GTotal = GTotal + read("Fees")
                            End If
                            DataGridView1.Rows.Add(raw)
                        End If

                    Loop
                    ' The total row puts its label one cell before the fee column. In the
                    ' six-column layout that is "TOTAL :" at index 4 with the sum at index 5. In
                    ' the seven-column layout it is "TOTAL : " at index 5 with the sum at index 6.
                    If cboParty.Text <> "" Then
                        raw = {"", "",
                       "", "", "TOTAL :",
                       CStr(GTotal), ""}
                    Else
                        raw = {"", "",
                       "", "", "",
                       "TOTAL : ", CStr(GTotal)}
                    End If

                    ' Appended after the loop, so it is always the last row. The styling below
                    ' addresses it as Rows.Count - 1.
                    DataGridView1.Rows.Add(raw)

                    DataGridView1.Rows(DataGridView1.Rows.Count - 1).DefaultCellStyle.BackColor = Color.AliceBlue
                    ' Bolds cells 3 to 7 of the total row one at a time, covering both the label
                    ' cell and the sum cell of both layouts.
                    DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(3).Style.Font = New Drawing.Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                    DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Style.Font = New Drawing.Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                    DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Style.Font = New Drawing.Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                    DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Style.Font = New Drawing.Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                    DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Style.Font = New Drawing.Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                End If
                ' Reached only when no exception occurs; on an error, the Finally block below
                ' still disposes the connection.
                cn.Close()
            Catch myerror As MySqlException
                ' Only MySqlException is caught and reported here. The RetryCancel buttons are
                ' shown, but the result of the dialog is not read, so no retry takes place.
                MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)

            Finally
                ' Runs on every exit path of this branch, including after a caught database error.
                cn.Dispose()
            End Try
        ElseIf RdoVisitted.Checked = True Then
            Try
                cn.Open()
                ' A reader left open from an earlier call is closed before the new query, because
                ' one MySQL connection serves only one open reader at a time.
                If read IsNot Nothing Then read.Close()

                ' Same doctor selection as in the all-bookings branch: the id after the bar when
                ' cboParty has text, otherwise the raw combo text.
                If cboParty.Text <> "" Then
                    Query = "SELECT Date(`Date`) as `Date`,`TNO`, `CID`," +
                        " `CNAME`, `Status`, `Fees`,`DID`,`ID` FROM `" + mdiform.ClientID + "`.`dbooking` "
                    didValue = cboParty.Text.Split("|")(1)
                    ' Same date range as the all-bookings query, plus a filter that keeps only
                    ' bookings with Status 'Y'.
                    Query += "  where `DID`= @DID and  date(`Date`) between date('" +
                             Format(DtpFromDate.Value, "yyyy-MM-dd") + "') and date('" + Format(DtpToDate.Value, "yyyy-MM-dd") + "') and `Status`='Y';"
                Else
                    Query = "SELECT Date(`Date`) as `Date`,`TNO`, `CID`," +
                        " `CNAME`, `Status`, `Fees`,`DID`,`ID` FROM `" + mdiform.ClientID + "`.`dbooking` "
                    didValue = cboParty.Text
                    Query += "  where `DID`= @DID and  date(`Date`) between date('" +
                             Format(DtpFromDate.Value, "yyyy-MM-dd") + "') and date('" + Format(DtpToDate.Value, "yyyy-MM-dd") + "') and `Status`='Y';"
                End If
                Dim cmd As MySqlCommand
                cmd = New MySqlCommand(Query, cn)
                cmd.Parameters.AddWithValue("@DID", didValue)
                cmd.CommandTimeout = 300
                Dim docr As Boolean

                read = cmd.ExecuteReader
                If read.HasRows Then
                    raw = {" ",
                           "Bookings",
                           "FROM : " & Format(DtpFromDate.Value, "dd-MMM-yyyy"),
                           " TO: " & Format(DtpToDate.Value, "dd-MMM-yyyy")}
                    DataGridView1.Rows.Add(raw)
                    DataGridView1.Rows(DataGridView1.Rows.Count - 1).DefaultCellStyle.BackColor = Color.DimGray
                    DataGridView1.Rows(DataGridView1.Rows.Count - 1).DefaultCellStyle.ForeColor = Color.White
                    DataGridView1.Rows(0).DefaultCellStyle.Font = New Drawing.Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                    If cboParty.Text <> "" Then
                        raw = {"Date", "Token", "CID", "CNAME", "Status", "Fees"}
                    Else
                        ' In this branch the doctor column header reads "Doctor ID", but the loop
                        ' still fills that column from load_doctorName.
                        raw = {"Date", "Token", "CID", "CNAME", "Status", "Doctor ID", "Fees"}
                    End If

                    DataGridView1.Rows.Add(raw)
                    DataGridView1.Rows(1).DefaultCellStyle.BackColor = Color.AliceBlue
                    DataGridView1.Rows(1).DefaultCellStyle.ForeColor = Color.Black
                    DataGridView1.Rows(1).DefaultCellStyle.Font = New Drawing.Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                    Dim ShownFee As Decimal = 0
                    Do While (read.Read())
                        If cboParty.Text <> "" Then
                            docr = CheckVisitHistory(read("DID"), read("CID"), CDate(read("Date")), read("ID"), load_doctordetails(read("DID")))
                            If docr = True Then
                                ShownFee = 0
                            Else
                                ShownFee = CDec(read("Fees"))
                            End If
                            raw = {Format((read("Date")), "dd-MMM-yyyy"), CStr(read("TNO")), CStr(read("CID")), CStr(read("CNAME")), CStr(read("Status")), CStr(ShownFee)}
                            ' The same two-step test as in the all-bookings branch decides whether
                            ' the fee is added to GTotalTreated: Status "Y" and a False second
                            ' CheckVisitHistory result.
                            docr = (read("Status") = "Y") And (CheckVisitHistory(read("DID"), read("CID"), CDate(read("Date")), read("ID"), load_doctordetails(read("DID"))) = False)
                            If docr = True Then
                                GTotalTreated = GTotalTreated + read("Fees")
                            End If
                            DataGridView1.Rows.Add(raw)
                        Else
                            docr = CheckVisitHistory(read("DID"), read("CID"), CDate(read("Date")), read("ID"), load_doctordetails(read("DID")))
                            If docr = True Then
                                ShownFee = 0
                            Else
                                ShownFee = CDec(read("Fees"))
                            End If
                            raw = {Format((read("Date")), "dd-MMM-yyyy"), CStr(read("TNO")), CStr(read("CID")), CStr(read("CNAME")), CStr(read("Status")), load_doctorName(read("DID")), CStr(ShownFee)}
                            docr = (read("Status") = "Y") And (CheckVisitHistory(read("DID"), read("CID"), CDate(read("Date")), read("ID"), load_doctordetails(read("DID"))) = False)
                            If docr = True Then
                                GTotalTreated = GTotalTreated + read("Fees")
                            End If
                            DataGridView1.Rows.Add(raw)
                        End If
                    Loop
                    If cboParty.Text <> "" Then
                        raw = {"", "",
                       "", "", "TOTAL :",
                       CStr(GTotalTreated), ""}
                    Else
                        raw = {"", "",
                       "", "", "",
                       "TOTAL : ", CStr(GTotalTreated)}
                    End If

                    DataGridView1.Rows.Add(raw)

                    DataGridView1.Rows(DataGridView1.Rows.Count - 1).DefaultCellStyle.BackColor = Color.AliceBlue
                    DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(3).Style.Font = New Drawing.Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                    DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Style.Font = New Drawing.Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                    DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Style.Font = New Drawing.Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                    DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Style.Font = New Drawing.Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                    DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Style.Font = New Drawing.Font("Microsoft Sans Serif", 10, FontStyle.Bold)

                End If
                cn.Close()
            Catch myerror As MySqlException
                MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)

            Finally
                cn.Dispose()
            End Try
        ElseIf RdoNotVisitted.Checked = True Then
            ' Branch for the Status 'N' bookings. Its grid layout and per-row fee handling follow
            ' the other two branches.
            Try
                cn.Open()
                ' Closes any reader still open on the shared read field before ExecuteReader
                ' assigns a new one.
                If read IsNot Nothing Then read.Close()


                If cboParty.Text <> "" Then
                    Query = "SELECT Date(`Date`) as `Date`,`TNO`, `CID`," +
                        " `CNAME`, `Status`, `Fees`,`DID`,`ID` FROM `" + mdiform.ClientID + "`.`dbooking` "
                    didValue = cboParty.Text.Split("|")(1)
                    ' Keeps only bookings whose Status is 'N' within the inclusive date range.
                    Query += "  where `DID`= @DID and  date(`Date`) between date('" +
                             Format(DtpFromDate.Value, "yyyy-MM-dd") + "') and date('" + Format(DtpToDate.Value, "yyyy-MM-dd") + "')and `Status`='N';"
                Else
                    Query = "SELECT Date(`Date`) as `Date`,`TNO`, `CID`," +
                        " `CNAME`, `Status`, `Fees`,`DID`,`ID` FROM `" + mdiform.ClientID + "`.`dbooking` "
                    didValue = cboParty.Text
                    Query += "  where `DID`= @DID and  date(`Date`) between date('" +
                             Format(DtpFromDate.Value, "yyyy-MM-dd") + "') and date('" + Format(DtpToDate.Value, "yyyy-MM-dd") + "') and `Status`='N';"
                End If
                Dim cmd As MySqlCommand
                cmd = New MySqlCommand(Query, cn)
                cmd.Parameters.AddWithValue("@DID", didValue)
                cmd.CommandTimeout = 300
                Dim docr As Boolean

                read = cmd.ExecuteReader
                If read.HasRows Then
                    raw = {" ",
                           "Bookings",
                           "FROM : " & Format(DtpFromDate.Value, "dd-MMM-yyyy"),
                           " TO: " & Format(DtpToDate.Value, "dd-MMM-yyyy")}
                    DataGridView1.Rows.Add(raw)
                    DataGridView1.Rows(DataGridView1.Rows.Count - 1).DefaultCellStyle.BackColor = Color.DimGray
                    DataGridView1.Rows(DataGridView1.Rows.Count - 1).DefaultCellStyle.ForeColor = Color.White
                    DataGridView1.Rows(0).DefaultCellStyle.Font = New Drawing.Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                    If cboParty.Text <> "" Then
                        raw = {"Date", "Token", "CID", "CNAME", "Status", "Fees"}
                    Else
                        raw = {"Date", "Token", "CID", "CNAME", "Status", "Doctor ID", "Fees"}
                    End If

                    DataGridView1.Rows.Add(raw)
                    DataGridView1.Rows(1).DefaultCellStyle.BackColor = Color.AliceBlue
                    DataGridView1.Rows(1).DefaultCellStyle.ForeColor = Color.Black
                    DataGridView1.Rows(1).DefaultCellStyle.Font = New Drawing.Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                    Dim ShownFee As Decimal = 0
                    Do While (read.Read())
                        If cboParty.Text <> "" Then
                            ' A booking for which CheckVisitHistory returns True again shows a fee
                            ' of 0 instead of its stored Fees.
                            docr = CheckVisitHistory(read("DID"), read("CID"), CDate(read("Date")), read("ID"), load_doctordetails(read("DID")))
                            If docr = True Then
                                ShownFee = 0
                            Else
                                ShownFee = CDec(read("Fees"))
                            End If
                            raw = {Format((read("Date")), "dd-MMM-yyyy"), CStr(read("TNO")), CStr(read("CID")), CStr(read("CNAME")), CStr(read("Status")), CStr(ShownFee)}
                            ' GTotalNotVisitted grows only by the Fees of rows whose Status reads
                            ' "Y" and whose second CheckVisitHistory call returns False.
                            docr = (read("Status") = "Y") And (CheckVisitHistory(read("DID"), read("CID"), CDate(read("Date")), read("ID"), load_doctordetails(read("DID"))) = False)
                            If docr = True Then
                                GTotalNotVisitted = GTotalNotVisitted + read("Fees")
                            End If
                            DataGridView1.Rows.Add(raw)
                        Else
                            docr = CheckVisitHistory(read("DID"), read("CID"), CDate(read("Date")), read("ID"), load_doctordetails(read("DID")))
                            If docr = True Then
                                ShownFee = 0
                            Else
                                ShownFee = CDec(read("Fees"))
                            End If
                            raw = {Format((read("Date")), "dd-MMM-yyyy"), CStr(read("TNO")), CStr(read("CID")), CStr(read("CNAME")), CStr(read("Status")), load_doctorName(read("DID")), CStr(ShownFee)}
                            docr = (read("Status") = "Y") And (CheckVisitHistory(read("DID"), read("CID"), CDate(read("Date")), read("ID"), load_doctordetails(read("DID"))) = False)
                            If docr = True Then
                                GTotalNotVisitted = GTotalNotVisitted + read("Fees")
                            End If
                            DataGridView1.Rows.Add(raw)
                        End If
                    Loop
                    ' Uses the same label and sum positions as the other branches, so the sum sits
                    ' under the Fees header of whichever layout is active.
                    If cboParty.Text <> "" Then
                        raw = {"", "",
                           "", "", "TOTAL :",
                           CStr(GTotalNotVisitted), ""}
                    Else
                        raw = {"", "",
                           "", "", "",
                           "TOTAL : ", CStr(GTotalNotVisitted)}
                    End If

                    DataGridView1.Rows.Add(raw)

                    DataGridView1.Rows(DataGridView1.Rows.Count - 1).DefaultCellStyle.BackColor = Color.AliceBlue
                    DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(3).Style.Font = New Drawing.Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                    DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(4).Style.Font = New Drawing.Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                    DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(5).Style.Font = New Drawing.Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                    DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(6).Style.Font = New Drawing.Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                    DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(7).Style.Font = New Drawing.Font("Microsoft Sans Serif", 10, FontStyle.Bold)

                End If
                cn.Close()
            Catch myerror As MySqlException
                ' Reports the database error message with the same dialog as the other two
                ' branches.
                MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)

            Finally
                ' Disposes the shared connection whether this branch finished or failed.
                cn.Dispose()
            End Try
        End If

    End Sub

End Class
