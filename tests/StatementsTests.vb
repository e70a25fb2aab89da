''' <summary>CLINIC > Clinic_Statement and Reports > Daily Collection (FrmStatements), on bills of 10-12 March 2025.</summary>
Public Class StatementsTests

    ''' <summary>
    ''' This flag is shared across instances because xUnit builds a new instance for every test, so
    ''' the bills, receipts and bookings below are inserted only once per run.
    ''' </summary>
    Private Shared seeded As Boolean

    Public Sub New()
        Ui.Start()
        ' The expected totals in the tests come from these rows. Clinic bill 910001 (500, discount
        ' 50) is paid in two receipts: 300 on 10 March leaving 150, then 150 on 12 March. Clinic
        ' bill 910003 and lab bill 920002 have Status '-1' and appear only under CANCELLED BILLS.
        If Not seeded Then
            seeded = True
            Ui.Exec("INSERT INTO customer (cID, NAME, Phone, Location) VALUES (910001, 'RAVI KUMAR', '5550100911', 'CITY REFERENCE LAB'), (910002, 'ANITA ROY', '5550100912', 'TESTVILLE');" &
                    "INSERT INTO clinic_bill (BillNo, cID, Date, Doctor, Amount, Discount, Status) VALUES (910001, 910001, '2025-03-10 10:00', 'DR. B MENON', 500, 50, '0'), (910002, 910002, '2025-03-11 11:00', 'DR. B MENON', 1000, 0, '0'), (910003, 910001, '2025-03-11 12:00', 'DR. B MENON', 300, 0, '-1');" &
                    "INSERT INTO clinic_bill_items (BillNo, Name, Section) VALUES (910001, 'CONSULTATION', 'OP'), (910002, 'USG ABDOMEN', 'SCAN'), (910003, 'CONSULTATION', 'OP');" &
                    "INSERT INTO clinic_billreceipt (BillNo, cID, Date, Amount, Discount, Recieved, Balance) VALUES (910001, 910001, '2025-03-10', 500, 50, 300, 150), (910001, 910001, '2025-03-12', 500, 50, 150, 0), (910002, 910002, '2025-03-11', 1000, 0, 1000, 0), (910003, 910001, '2025-03-11', 300, 0, 300, 0);" &
                    "INSERT INTO dbooking (Date, TNO, CNAME, CID, DID, Fees, Status) VALUES ('2025-03-10 10:00', 1, 'RAVI KUMAR', 910001, 1, 300, 'Y'), ('2025-03-12 10:00', 1, 'RAVI KUMAR', 910001, 1, 300, 'Y'), ('2025-03-12 10:30', 2, 'ANITA ROY', 910002, 1, 300, 'N');" &
                    "INSERT INTO bill (BillNo, cID, Date, Doctor, Amount, Discount, Status) VALUES (920001, 910001, '2025-03-10 09:00', 'DR. A KUMAR', 700, 0, '0'), (920002, 910002, '2025-03-11 09:00', 'DR. A KUMAR', 400, 0, '-1');" &
                    "INSERT INTO tests (BillNo, TestName, Rate, Section, Value) VALUES (920001, 'CBC', 200, 'HAEMATOLOGY', '12'), (920001, 'LFT', 500, 'BIOCHEMISTRY', ''), (920002, 'TSH', 400, 'BIOCHEMISTRY', '');" &
                    "INSERT INTO billreceipt (BillNo, cID, Date, Amount, Discount, Recieved, Balance) VALUES (920001, 910001, '2025-03-10', 700, 0, 500, 200), (920002, 910002, '2025-03-11', 400, 0, 400, 0);" &
                    "INSERT INTO payments (Date, Party, Amount) VALUES ('2025-03-10', 'POWER', 1200); INSERT INTO receipts (Date, Party, Amount) VALUES ('2025-03-11', 'RENT', 800);" &
                    "INSERT INTO purchases (ID, Date, Party, Amount) VALUES (91, '2025-03-10', 'SUPPLIER', 900); INSERT INTO purchaseitems (PurchaseID, Date, Party, Product, Qty, Rate, Amount) VALUES (91, '2025-03-10', 'SUPPLIER', 'TUBES', 10, 90, 900);")
        End If
        Ui.TakeMessages()
    End Sub

    ''' <summary>Opens the form from its menu item (the one already open comes to the front).</summary>
    Private Function Open(Of T As Form)(ByVal menu As Func(Of ToolStripMenuItem)) As T
        ' The click and the lookup run in one Ui.Run call. Single throws if the click leaves zero
        ' forms, or more than one form, of type T open, so each form type must have exactly one
        ' instance.
        Return Ui.Run(Function()
                          menu().PerformClick()
                          Return Application.OpenForms.OfType(Of T).Single()
                      End Function)
    End Function

    ''' <summary>Clinic_Statement from its menu, for 10-12 March 2025.</summary>
    Private Function Clinic() As Clinic_Statement
        ' Every seeded bill, receipt and booking is dated 10, 11 or 12 March 2025, so this range
        ' covers all of them.
        Dim f = Open(Of Clinic_Statement)(Function() MyProject.Forms.mdiform.Tlsmenu_ClinicStatement)
        Ui.Run(Sub()
                   f.DtpFromDate.Value = #3/10/2025#
                   f.DtpToDate.Value = #3/12/2025#
               End Sub)
        Return f
    End Function

    ''' <summary>FrmStatements from Reports > Daily Collection, for 10-12 March 2025.</summary>
    Private Function Lab() As FrmStatements
        ' The last test reads the lab opening balance dated 2025-03-01 and sets no date of its
        ' own, so it relies on this March 2025 range.
        Dim f = Open(Of FrmStatements)(Function() MyProject.Forms.mdiform.dailycollection)
        Ui.Run(Sub()
                   f.DtpFromDate.Value = #3/10/2025#
                   f.DtpToDate.Value = #3/12/2025#
               End Sub)
        Return f
    End Function

    Private Function Cells(ByVal grid As DataGridView, ByVal row As Integer) As String
        ' A negative row counts back from the end, so -1 is the last row, the total row in these
        ' reports. For example, with 6 rows, -1 becomes 5.
        If row < 0 Then row += grid.Rows.Count
        ' Convert.ToString turns Nothing and DBNull into an empty string, so a blank column shows
        ' as two adjacent pipes in the expected strings.
        Return String.Join("|", grid.Rows(row).Cells.Cast(Of DataGridViewCell).Select(Function(c) Convert.ToString(c.Value)))
    End Function

    <Fact>
    Public Sub ClinicDailyStatementCountsALaterReceiptOnlyAsReceived()
        Dim f = Clinic()
        Ui.Run(Sub()
                   f.cboType.Text = "DAILY STATEMENT"
                   f.BtnView.PerformClick()
               End Sub)
        ' Row 4 is the 12 March receipt of bill 910001. The bill's amount and discount were
        ' already counted on 10 March, so this row shows 0.00 for both and only the 150.00
        ' received.
        Assert.Equal("12-Mar-2025|910001|RAVI KUMAR|DR. B MENON|0.00|0.00|150.00|0.00", Cells(f.DataGridView1, 4))
        ' Trace of the totals: amount 500 + 1000 = 1500, discount 50, received 300 + 1000 + 150 =
        ' 1450, balance 150. Cancelled bill 910003 (300) adds nothing.
        Assert.Equal("|||TOTAL : |1500.00|50.00|1450.00|150.00", Cells(f.DataGridView1, -1))
        Ui.Run(Sub()
                   f.DtpFromDate.Value = #1/1/2025#
                   f.DtpToDate.Value = #1/2/2025#
                   f.BtnView.PerformClick()
               End Sub)
        ' No bill falls in early January 2025, so the grid must be emptied rather than keep the
        ' March rows.
        Assert.Equal(0, f.DataGridView1.Rows.Count)
    End Sub

    <Fact>
    Public Sub ClinicCancelledBillsShortViewKeepsEachAmountUnderItsHeader()
        Dim f = Clinic()
        Ui.Run(Sub()
                   f.chkDetailed.Checked = False
                   f.cboType.Text = "CANCELLED BILLS"
                   f.BtnView.PerformClick()
               End Sub)
        ' With the detailed box unchecked, the name and doctor columns are blank, yet amount
        ' 300.00, discount 0.00, received 300.00 and balance 0.00 must stay in the same columns as
        ' in the detailed view.
        Assert.Equal("11-Mar-2025|910003|||300.00|0.00|300.00|0.00", Cells(f.DataGridView1, 2))
        ' No BtnView click follows, so checking the box by itself must refill the grid, now with
        ' name and doctor.
        Ui.Run(Sub() f.chkDetailed.Checked = True)
        Assert.Equal("11-Mar-2025|910003|RAVI KUMAR|DR. B MENON|300.00|0.00|300.00|0.00", Cells(f.DataGridView1, 2))
    End Sub

    <Fact>
    Public Sub ClinicPendingAndDepartmentLoad()
        Dim f = Clinic()
        Ui.Run(Sub()
                   f.cboType.Text = "PENDING"
                   f.BtnView.PerformClick()
               End Sub)
        ' Loading the PENDING view must show no message at all.
        Assert.Equal("", Ui.TakeMessages())
        ' Only bill 910001 is pending. Its first receipt gives amount 500, discount 50, received
        ' 300 and balance 150, while bill 910002 was paid in full on its bill date.
        Assert.Equal("|||TOTAL : |500.00|50.00|300.00|150.00", Cells(f.DataGridView1, -1))
        Ui.Run(Sub()
                   f.cboType.Text = "DEPARTMENT"
                   f.cboParty.Text = "SCAN"
                   f.BtnView.PerformClick()
               End Sub)
        ' Only bill 910002 has an item in the SCAN section, so it is the only bill row. Bills
        ' whose items are all in OP are left out.
        Assert.Equal("11-Mar-2025|910002|ANITA ROY|DR. B MENON|1000.00|0.00|1000.00|0.00", Cells(f.DataGridView1, 2))
    End Sub

    <Fact>
    Public Sub ClinicDoctorWiseChargesAFollowUpNothingAndFiltersVisits()
        Dim f = Clinic()
        Ui.Run(Sub()
                   f.cboType.Text = "DOCTOR WISE STATEMENT"
                   ' The party text carries the doctor name and, after the pipe, the id 1 that
                   ' matches DID in all three seeded bookings.
                   f.cboParty.Text = "DR. B MENON|1"
                   ' Clicking the radio button loads the bookings without a BtnView click.
                   f.RdoAll.PerformClick()
               End Sub)
        Assert.Equal(6, f.DataGridView1.Rows.Count)
        ' This 12 March visit of customer 910001 follows the 10 March visit, so its fee shows 0
        ' although the booking row stores 300.
        Assert.Equal("12-Mar-2025|1|910001|RAVI KUMAR|Y|0||", Cells(f.DataGridView1, 3))
        ' The total is 300.00, not the 900.00 that the three stored fees add up to.
        Assert.Equal("||||TOTAL :|300.00||", Cells(f.DataGridView1, -1))
        Ui.Run(Sub() f.RdoNotVisitted.PerformClick())
        ' The booking with Status 'N' keeps its full 300.00 fee.
        Assert.Equal("12-Mar-2025|2|910002|ANITA ROY|N|300.00||", Cells(f.DataGridView1, 2))
        ' Six rows drop to four: the two visited bookings are removed and the not-visited one
        ' stays.
        Assert.Equal(4, f.DataGridView1.Rows.Count)
    End Sub

    <Fact>
    Public Sub ClinicExportsThePdfToTheDesktop()
        Dim f = Clinic()
        ' The expected file name is the report type followed by the from and to dates in
        ' dd-MMM-yyyy form.
        Dim file As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Desktop), "DAILY STATEMENT-10-Mar-2025-To-12-Mar-2025.pdf")
        IO.Directory.CreateDirectory(Path.GetDirectoryName(file))
        ' File.Delete does not throw on a missing file. Deleting first means the existence check
        ' can only pass if this export wrote the file.
        IO.File.Delete(file)
        Ui.Run(Sub()
                   f.cboType.Text = "DAILY STATEMENT"
                   f.BtnView.PerformClick()
                   f.BtnExport.PerformClick()
               End Sub)
        Assert.Contains("File Saved to", Ui.TakeMessages())
        Assert.True(IO.File.Exists(file))
    End Sub

    <Fact>
    Public Sub ClinicPrintsTheStatement()
        Dim f = Clinic()
        ' The count of log rows with this Trans value is taken before printing, and the print must
        ' add exactly one row.
        Dim printed As Long = Convert.ToInt64(Ui.Scalar("SELECT COUNT(*) FROM logs WHERE Trans = 126"))
        Ui.Run(Sub()
                   f.cboType.Text = "DAILY STATEMENT"
                   f.BtnView.PerformClick()
                   f.BtnPrint.PerformClick()
               End Sub)
        Assert.Equal("", Ui.TakeMessages())
        Assert.Equal(printed + 1, Convert.ToInt64(Ui.Scalar("SELECT COUNT(*) FROM logs WHERE Trans = 126")))
    End Sub

    <Fact>
    Public Sub ClinicExportsTheStatementToExcel()
        Dim f = Clinic()
        Dim file As String = Path.Combine(Path.GetTempPath(), "clinic-daily.xlsx")
        ' The file is deleted beforehand so that the final existence check proves btnXL wrote it.
        IO.File.Delete(file)
        Ui.Run(Sub()
                   f.cboType.Text = "DAILY STATEMENT"
                   f.BtnView.PerformClick()
               End Sub)
        ' The path is handed over before the click, because the export runs inside the single
        ' Ui.Run that follows.
        Ui.Answer(file)
        Ui.Run(Sub() f.btnXL.PerformClick())
        Assert.Contains("Data Exported Successfully", Ui.TakeMessages())
        Assert.True(IO.File.Exists(file))
    End Sub

    <Fact>
    Public Sub ClinicSavesTheOpeningBalanceOfTheMonth()
        ' Clinic() is not used here. Only the from date is set, to today, so the saved row is
        ' keyed to the first day of the current month, the date the final query builds with
        ' DATE_FORMAT(CURDATE(), '%Y-%m-01').
        Dim f = Open(Of Clinic_Statement)(Function() MyProject.Forms.mdiform.Tlsmenu_ClinicStatement)
        Ui.Run(Sub()
                   f.DtpFromDate.Value = Date.Today
                   f.btnOpBalance.PerformClick()
                   ' The sequence under test: "abc" must be rejected with "Enter a valid amount",
                   ' 2500.75 is then saved, and after another click 3000 is saved over it.
                   f.TxtOpBalance.Text = "abc"
                   f.btnOpBalance.PerformClick()
                   f.TxtOpBalance.Text = "2500.75"
                   f.btnOpBalance.PerformClick()
                   f.btnOpBalance.PerformClick()
                   f.TxtOpBalance.Text = "3000"
                   f.btnOpBalance.PerformClick()
               End Sub)
        Dim shown As String = Ui.TakeMessages()
        Assert.Contains("Enter a valid amount", shown)
        Assert.Contains("Opening Balance is Successfully Updated", shown)
        ' After a successful save the text box is expected to be read-only again.
        Assert.True(f.TxtOpBalance.ReadOnly)
        ' COUNT 1 with MAX 3000.00 shows that the second save replaced the month's row instead of
        ' adding a second one.
        Assert.Equal("1|3000.00", Ui.Scalar("SELECT CONCAT(COUNT(*), '|', MAX(Amount)) FROM clinic_opbalance WHERE Date = DATE_FORMAT(CURDATE(), '%Y-%m-01')"))
    End Sub

    <Fact>
    Public Sub DoubleClickOnABillNumberOpensTheBill()
        Dim f = Clinic()
        Ui.Run(Sub()
                   f.cboType.Text = "CANCELLED BILLS"
                   f.chkDetailed.Checked = True
                   f.DataGridView1.CurrentCell = f.DataGridView1.Rows(2).Cells(1)
                   ' DataGridView has no public way to raise a double-click, so the protected
                   ' OnCellDoubleClick is invoked by reflection. Column 1 of row 2 is the
                   ' bill-number cell of cancelled bill 910003.
                   GetType(DataGridView).GetMethod("OnCellDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f.DataGridView1, {New DataGridViewCellEventArgs(1, 2)})
               End Sub)
        ' The double-click is expected to open the bill-details form with that bill number.
        Assert.Equal("910003", Ui.Run(Function() MyProject.Forms.Clinic_Billdetails.TxtBill.Text))
    End Sub

    <Fact>
    Public Sub NoteCounterTotalsTheNotesAndClearEmptiesTheStatement()
        Dim f = Clinic()
        Ui.Run(Sub()
                   f.cboType.Text = "DAILY STATEMENT"
                   f.BtnView.PerformClick()
                   f.btnCount.PerformClick()
                   ' txtCount is indexed by position. Counts of 3 in entry 1 and 2 in entry 3 must
                   ' give a total of 1,700.00.
                   MyProject.Forms.NoteCount.txtCount(1).Text = "3"
                   MyProject.Forms.NoteCount.txtCount(3).Text = "2"
                   f.btnclear.PerformClick()
               End Sub)
        ' The note counter keeps its total after btnclear, because clearing only empties the
        ' statement grid and the report type.
        Assert.Equal("1,700.00", Ui.Run(Function() MyProject.Forms.NoteCount.lblTotal.Text))
        Assert.Equal(0, f.DataGridView1.Rows.Count)
        Assert.Equal("", f.cboType.Text)
    End Sub

    <Fact>
    Public Sub DailyCollectionLoadsEveryReportType()
        Dim f = Lab()
        ' Each total comes from the two lab bills: 920001 (700 billed, 500 received, 200 due) and
        ' the cancelled 920002 (400). TESTS BILLED counts CBC and LFT of bill 920001, 2 tests for
        ' 200 + 500 = 700. TESTS PROCESSED counts only CBC, the one test with a value, for 1 test
        ' at 200.
        Dim totals As New Dictionary(Of String, String) From {
            {"DAILY STATEMENT", "|||TOTAL : |700.00|0.00|500.00|200.00"},
            {"CANCELLED BILLS", "|||TOTAL : |400.00|0.00|400.00|0.00"},
            {"PENDING", "|||TOTAL : |700.00|0.00|500.00|200.00"},
            {"DOCTORWISE STATEMENT", "|||TOTAL : |700.00|0.00|500.00|200.00"},
            {"AGENT WISE", "|||TOTAL : |700.00|0.00|500.00|200.00"},
            {"PAYMENTS", "|||TOTAL : |1200.00|||"},
            {"PURCHASES", "|||TOTAL : |900.00|||"},
            {"PURCHASES - DETAILED", "||||||TOTAL : |900.00"},
            {"RECEIPTS", "|||TOTAL : |800.00|||"},
            {"TESTS BILLED", "|||TOTAL : |2.00|700.00||"},
            {"TESTS PROCESSED", "|||TOTAL : |1.00|200.00||"}}
        ' All report types run one after another on the same form, so each BtnView click must
        ' replace the rows of the report before it.
        For Each report In totals
            Ui.Run(Sub()
                       f.cboType.Text = report.Key
                       f.BtnView.PerformClick()
                   End Sub)
            ' The report type is prefixed on both sides so that a failure names the type whose
            ' total differed.
            Assert.Equal(report.Key & "=" & report.Value, report.Key & "=" & Cells(f.DataGridView1, -1))
        Next
        Ui.Run(Sub()
                   f.cboType.Text = "DEPARTMENT"
                   f.cboParty.Text = "HAEMATOLOGY"
                   f.BtnView.PerformClick()
               End Sub)
        ' HAEMATOLOGY matches the CBC of bill 920001, and the row shows the whole bill: 700
        ' billed, 500 received and 200 due.
        Assert.Equal("10-Mar-2025|920001|RAVI KUMAR|DR. A KUMAR|700.00|0.00|500.00|200.00", Cells(f.DataGridView1, 2))
        ' After a DEPARTMENT view, the party list must include LAB among its items.
        Assert.Contains("LAB", Ui.Run(Function() f.cboParty.Items.Cast(Of Object).Select(Function(i) i.ToString()).ToList()))
    End Sub

    <Fact>
    Public Sub DailyCollectionSavesTheOpeningBalance()
        Dim f = Lab()
        Ui.Run(Sub()
                   ' This repeats the clinic test's click sequence. The month comes from Lab(), so
                   ' exactly one row dated 2025-03-01 must hold 1500.00.
                   f.btnOpBalance.PerformClick()
                   f.TxtOpBalance.Text = "abc"
                   f.btnOpBalance.PerformClick()
                   f.TxtOpBalance.Text = "1000"
                   f.btnOpBalance.PerformClick()
                   f.btnOpBalance.PerformClick()
                   f.TxtOpBalance.Text = "1500"
                   f.btnOpBalance.PerformClick()
               End Sub)
        Dim shown As String = Ui.TakeMessages()
        Assert.Contains("Enter a valid amount", shown)
        Assert.Contains("Opening Balance is Successfully Updated", shown)
        Assert.Equal("1|1500.00", Ui.Scalar("SELECT CONCAT(COUNT(*), '|', MAX(Amount)) FROM opbalance WHERE Date = '2025-03-01'"))
    End Sub

End Class
