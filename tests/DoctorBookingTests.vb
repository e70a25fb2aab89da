''' <summary>CLINIC > Doctor Booking, with DR. B MENON of the seed (ID 1, fee 300, 7 free days, ROOM 1).</summary>
Public Class DoctorBookingTests

    ''' <summary>
    ''' Shared across the per-test instances, so the booking seed is inserted once; repeated rows
    ''' would change the counts and totals asserted below.
    ''' </summary>
    Private Shared seeded As Boolean

    Public Sub New()
        Ui.Start()
        If Not seeded Then
            seeded = True
            ' Doctor 1 gets bookings on 1, 5 and 20 April, 2 June and 1 July. The day, ten-day and
            ' month views over April are expected to list 1, 2 and 3 of them.
            Ui.Exec("INSERT INTO customer (cID, NAME, AGE, Phone, Email, Location) VALUES (930001, 'MEERA NAIR', 30, '5550100931', 'meera@localhost', 'TESTVILLE'), (930002, 'JOHN MATHEW', 41, '5550100932', '', 'TESTVILLE');" &
                    "INSERT INTO dbooking (Date, TNO, CNAME, CID, DID, Fees, Status) VALUES ('2025-04-01 10:00', 1, 'MEERA NAIR', 930001, 1, 300, 'N'), ('2025-04-05 10:00', 1, 'MEERA NAIR', 930001, 1, 300, 'N'), ('2025-04-20 10:00', 1, 'JOHN MATHEW', 930002, 1, 300, 'N')," &
                    "('2025-06-02 10:00', 1, 'MEERA NAIR', 930001, 1, 300, 'N'), ('2025-07-01 10:00', 1, 'JOHN MATHEW', 930002, 1, 300, 'N');")
        End If
        Ui.TakeMessages()
    End Sub

    ''' <summary>The booking form from the menu, listing the doctor's bookings of the given day.</summary>
    Private Function Open(ByVal day As Date) As frmDrBooking
        Return Ui.Run(Function()
                          MyProject.Forms.mdiform.BookingToolStripMenuItem.PerformClick()
                          ' Single throws if the menu click left more than one booking form open.
                          Dim form As frmDrBooking = Application.OpenForms.OfType(Of frmDrBooking).Single()
                          form.CboDr.Text = "DR. B MENON"
                          ' Both range boxes are cleared, so only the single-day view is active.
                          form.chkMonth.Checked = False
                          form.chk10Days.Checked = False
                          form.dtVDate.Value = day
                          form.chkDate.Checked = False
                          ' CheckedChanged fires only on a change. Unchecking and then checking
                          ' forces the list to reload for the new date even when the box was
                          ' already checked.
                          form.chkDate.Checked = True
                          Return form
                      End Function)
    End Function

    Private Sub Raise(ByVal target As Control, ByVal method As String, ByVal e As EventArgs)
        ' Invokes the control's non-public On... method with exactly the runtime type of e, so the
        ' form's handlers run as for real input. If no such overload exists, the Invoke call
        ' throws.
        target.GetType().GetMethod(method, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance, Nothing, {e.GetType()}, Nothing).Invoke(target, {e})
    End Sub

    ''' <summary>Clicks the grid row, as the user picks a booking.</summary>
    Private Sub PickRow(ByVal f As frmDrBooking, ByVal row As Integer)
        ' CurrentCell is set before the click, so the handler finds the picked row whether it
        ' reads the event row or the current cell.
        f.DGW1.CurrentCell = f.DGW1.Rows(row).Cells(0)
        Raise(f.DGW1, "OnCellClick", New DataGridViewCellEventArgs(0, row))
    End Sub

    <Fact>
    Public Sub ListsTheDoctorsBookingsForADayAMonthAndTenDays()
        Dim f = Open(#4/1/2025 9:00:00 AM#)
        ' Setting the doctor in Open fills in the doctor's ID, room, free-day interval and fee.
        Assert.Equal("1|ROOM 1|7|300.00", Ui.Run(Function() f.lblDID.Text & "|" & f.LblRoom.Text & "|" & f.lblInterval.Text & "|" & f.txtfee.Text))
        Assert.Equal(1, f.DGW1.Rows.Count)
        Ui.Run(Sub()
                   f.chkDate.Checked = False
                   f.chk10Days.Checked = True
               End Sub)
        ' Ten days from 1 April take in the 5 April booking but not the one on 20 April.
        Assert.Equal(2, f.DGW1.Rows.Count)
        Ui.Run(Sub()
                   f.dtpMonth.Value = #4/15/2025#
                   f.chk10Days.Checked = False
                   f.chkMonth.Checked = True
               End Sub)
        Assert.Equal(3, f.DGW1.Rows.Count)
        ' All three April bookings at 300 each give a total of 900.00.
        Assert.Equal("900.00", f.lblTotal.Text)
    End Sub

    <Fact>
    Public Sub BookingGivesRisingTokensAndAFollowUpWithinTheFreeDaysIsFree()
        Dim f = Open(#5/2/2025 10:00:00 AM#)
        Ui.Run(Sub()
                   f.CusID.Text = "930001"
                   f.CusName.Text = "MEERA NAIR"
                   ' The first booking of the day gets token 1, and the second patient gets token
                   ' 2.
                   f.btnBook.PerformClick()
                   f.dtVDate.Value = #5/2/2025 10:30:00 AM#
                   f.CusID.Text = "930002"
                   f.CusName.Text = "JOHN MATHEW"
                   f.btnBook.PerformClick()
               End Sub)
        ' Marks the 2 May booking as visited before the follow-up is made.
        Ui.Exec("UPDATE dbooking SET Status = 'Y' WHERE CID = 930001 AND date(Date) = '2025-05-02'")
        Ui.Run(Sub()
                   f.dtVDate.Value = #5/5/2025 10:00:00 AM#
                   f.CusID.Text = "930001"
                   f.CusName.Text = "MEERA NAIR"
                   ' 5 May is three days after the visit, within the doctor's seven free days. The
                   ' booking takes token 1 on that day with a fee of 0.00.
                   f.btnBook.PerformClick()
               End Sub)
        Assert.Equal("1:930001:300.00,2:930002:300.00,1:930001:0.00", Convert.ToString(Ui.Scalar("SELECT GROUP_CONCAT(CONCAT(TNO, ':', CID, ':', Fees) ORDER BY ID) FROM dbooking WHERE date(Date) BETWEEN '2025-05-02' AND '2025-05-05'")))
    End Sub

    <Fact>
    Public Sub ABookingIsMarkedVisitedRescheduledAndCancelled()
        Dim f = Open(#6/2/2025 9:00:00 AM#)
        Ui.Run(Sub()
                   PickRow(f, 0)
                   ' Checking the status box marks the picked booking visited ("Y") and shows its
                   ' token.
                   f.chkStatus.Checked = True
               End Sub)
        Assert.Equal("1", f.txtTocken.Text)
        Assert.Equal("Y", Ui.Scalar("SELECT Status FROM dbooking WHERE CID = 930001 AND date(Date) = '2025-06-02'"))
        Ui.Run(Sub()
                   PickRow(f, 0)
                   f.dtVDate.Value = #6/3/2025 11:00:00 AM#
                   ' Booking again with a booking picked moves it to the new date and time instead
                   ' of adding a second one.
                   f.btnBook.PerformClick()
               End Sub)
        Assert.Equal(1L, Convert.ToInt64(Ui.Scalar("SELECT COUNT(*) FROM dbooking WHERE CID = 930001 AND Date = '2025-06-03 11:00:00'")))
        Ui.Run(Sub()
                   f.dtVDate.Value = #6/3/2025 9:00:00 AM#
                   f.chkDate.Checked = False
                   f.chkDate.Checked = True
                   PickRow(f, 0)
                   f.btnCancel.PerformClick()
               End Sub)
        Assert.Contains("Booking Has Been Cancelled", Ui.TakeMessages())
        ' No rows remain on either day after the cancel, so the earlier step moved the booking
        ' rather than copying it.
        Assert.Equal(0L, Convert.ToInt64(Ui.Scalar("SELECT COUNT(*) FROM dbooking WHERE CID = 930001 AND date(Date) BETWEEN '2025-06-02' AND '2025-06-03'")))
    End Sub

    <Fact>
    Public Sub RescheduleTakesTheNewDaysNextTokenAndCancelTakesOnlyThePickedBooking()
        ' Another doctor (99) has the same time and token as JOHN MATHEW's booking on 5 Aug.
        Ui.Exec("INSERT INTO dbooking (Date, TNO, CNAME, CID, DID, Fees, Status) VALUES ('2025-08-05 09:00', 1, 'JOHN MATHEW', 930002, 99, 300, 'N'), ('2025-08-05 09:00', 1, 'JOHN MATHEW', 930002, 1, 300, 'N'), ('2025-08-04 10:00', 1, 'MEERA NAIR', 930001, 1, 300, 'N');")
        Dim f = Open(#8/4/2025 9:00:00 AM#)
        Ui.Run(Sub()
                   PickRow(f, 0)
                   f.dtVDate.Value = #8/5/2025 10:00:00 AM#
                   ' 5 August already holds token 1 for doctor 1, so the moved booking takes token
                   ' 2 instead of keeping its old token 1.
                   f.btnBook.PerformClick()
               End Sub)
        Assert.Equal("2", Convert.ToString(Ui.Scalar("SELECT TNO FROM dbooking WHERE CID = 930001 AND date(Date) = '2025-08-05'")))
        Ui.Run(Sub()
                   f.dtVDate.Value = #8/5/2025 9:00:00 AM#
                   f.chkDate.Checked = False
                   f.chkDate.Checked = True
                   PickRow(f, 0)
                   f.btnCancel.PerformClick()
               End Sub)
        Assert.Contains("Booking Has Been Cancelled", Ui.TakeMessages())
        ' Only doctor 99's booking at the same time and token remains, so the cancel removed just
        ' the picked row.
        Assert.Equal("99", Convert.ToString(Ui.Scalar("SELECT GROUP_CONCAT(DID) FROM dbooking WHERE CID = 930002 AND date(Date) = '2025-08-05'")))
    End Sub

    <Fact>
    Public Sub PrintsTheChartTheTokenSlipAndTheOpCardOnlyWithTheFeature()
        Dim f = Open(#7/1/2025 9:00:00 AM#)
        ' Counts rows in logs with the given Trans value. Before and after counts show that each
        ' print added exactly one row.
        Dim logged As Func(Of Integer, Long) = Function(trans) Convert.ToInt64(Ui.Scalar("SELECT COUNT(*) FROM logs WHERE Trans = " & trans))
        Dim chart As Long = logged(111), token As Long = logged(113)
        Ui.Run(Sub()
                   PickRow(f, 0)
                   f.BtnPrint.PerformClick()
                   f.btnToken.PerformClick()
                   ' Under the default Features value, this button reports that the feature is not
                   ' activated.
                   f.BtnQuote.PerformClick()
               End Sub)
        Assert.Equal(chart + 1, logged(111))
        Assert.Equal(token + 1, logged(113))
        Assert.Contains("FEATURE NOT ACTIVATED", Ui.TakeMessages())
        Dim features As String = Ui.Run(Function() MyProject.Forms.mdiform.Features)
        Try
            ' Features "2" enables the export, which then asks about a header. The original value
            ' is restored in Finally because mdiform is shared.
            Ui.Run(Sub() MyProject.Forms.mdiform.Features = "2")
            Ui.Answer(DialogResult.Yes)
            Ui.Run(Sub() f.BtnQuote.PerformClick())
            Dim shown As String = Ui.TakeMessages()
            Assert.Contains("Export With Header", shown)
            Assert.DoesNotContain("FEATURE NOT ACTIVATED", shown)
        Finally
            Ui.Run(Sub() MyProject.Forms.mdiform.Features = features)
        End Try
    End Sub

    <Fact>
    Public Sub SearchesAPatientByNameAndAddsANewOne()
        Dim f = Open(#8/1/2025 9:00:00 AM#)
        Ui.Run(Sub()
                   f.CusName.Text = "MEERA"
                   Raise(f.CusName, "OnKeyUp", New KeyEventArgs(Keys.A))
               End Sub)
        Assert.True(f.DataGridView1.Visible)
        ' Column 3 of the search grid holds the email and column 4 the location.
        Assert.Equal("meera@localhost|TESTVILLE", f.DataGridView1.Rows(0).Cells(3).Value & "|" & f.DataGridView1.Rows(0).Cells(4).Value)
        Ui.Run(Sub() Raise(f.DataGridView1, "OnCellClick", New DataGridViewCellEventArgs(0, 0)))
        Assert.Equal("930001|MEERA NAIR|5550100931", f.CusID.Text & "|" & f.CusName.Text & "|" & f.txtTel.Text)
        Ui.Run(Sub()
                   f.btnAddpatient.PerformClick()
                   Dim p As frmAddPatient = MyProject.Forms.frmAddPatient
                   p.CusName.Text = "NEW PATIENT"
                   p.CusAge.Text = "40"
                   p.CusMob.Text = "5550100999"
                   ' Saving the new patient hands the new cID and name back to the booking form.
                   p.BtnSave.PerformClick()
               End Sub)
        Assert.Equal(Convert.ToString(Ui.Scalar("SELECT cID FROM customer WHERE NAME = 'NEW PATIENT'")) & "|NEW PATIENT", f.CusID.Text & "|" & f.CusName.Text)
        ' The new customer row is given an 8-character Password value.
        Assert.Equal(8, Convert.ToString(Ui.Scalar("SELECT Password FROM customer WHERE NAME = 'NEW PATIENT'")).Length)
    End Sub

End Class
