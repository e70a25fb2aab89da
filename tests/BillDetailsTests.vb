
''' <summary>
''' Bill Details (FrmBill), opened as Patient Entry's history and the statements open it: Show, then the bill number.
''' 940301 has a test and a group (its test stored at no rate) and 100 paid today; 940302 a test and nothing paid;
''' 940306 and 940307 a test each, for Save Bill and Cancel Bill.
''' </summary>
Public Class BillDetailsTests

    ''' <summary>
    ''' The flag is Shared because xUnit builds a new instance for every test. The INSERTs below
    ''' therefore run once per test process, and every test reads the same seeded bills.
    ''' </summary>
    Private Shared seeded As Boolean

    Public Sub New()
        Ui.Start()
        If Not seeded Then
            seeded = True
            ' Bill 940301 totals 450: HAEMOGLOBIN at 150 plus the CBC group at 300. The zero-rate
            ' HAEMOGLOBIN row is the group's member. Bill 940303 has status '3' (approved), 940304
            ' a fixed past date (old), and 940305 status '-1' (cancelled). Sex 'False' shows as
            ' Female.
            Ui.Exec("INSERT INTO customer (cID, Title, NAME, AGE, Sex, Phone, Location) VALUES (940301, 'Mrs.', 'NEHA BILLDETAILS', 30, 'False', '5550100943', 'TESTVILLE'), (940302, 'Mr.', 'ARUN EXPORT', 45, 'True', '5550100944', 'TESTVILLE');" &
                    "INSERT INTO bill (BillNo, cID, Date, Doctor, Amount, Status) VALUES (940301, 940301, NOW(), 'DR. A KUMAR', 450, '0'), (940302, 940302, NOW(), 'SELF', 150, '0'), (940303, 940302, NOW(), 'SELF', 150, '3'), (940304, 940302, '2025-01-01 10:00', 'SELF', 150, '0'), (940305, 940302, NOW(), 'SELF', 150, '-1'), (940306, 940301, NOW(), 'SELF', 150, '0'), (940307, 940302, NOW(), 'SELF', 150, '0');" &
                    "INSERT INTO tests (BillNo, TestID, TestName, Rate, Section, `Order`) VALUES (940301, '1', 'HAEMOGLOBIN', 150, 'HAEMATOLOGY', 1), (940301, 'G1', 'CBC', 300, 'HAEMATOLOGY', 2), (940301, '1', 'HAEMOGLOBIN', 0, 'HAEMATOLOGY', 3), (940302, '1', 'HAEMOGLOBIN', 150, 'HAEMATOLOGY', 1), (940306, '1', 'HAEMOGLOBIN', 150, 'HAEMATOLOGY', 1), (940307, '1', 'HAEMOGLOBIN', 150, 'HAEMATOLOGY', 1);" &
                    "INSERT INTO billreceipt (Date, cID, Amount, Recieved, Balance, BillNo) VALUES (CURDATE(), 940301, 450, 100, 350, 940301), (CURDATE(), 940302, 150, 0, 150, 940302), (CURDATE(), 940301, 150, 0, 150, 940306);")
        End If
        Ui.TakeMessages()
    End Sub

    ''' <summary>
    ''' Closing the default instance disposes it, so the next access to MyProject.Forms.FrmBill
    ''' builds a fresh form. Tests added to an earlier bill therefore never carry over. The bill
    ''' number is set only after Show, in that order.
    ''' </summary>
    Private Function Open(ByVal bill As String) As FrmBill
        Return Ui.Run(Function()
                          MyProject.Forms.FrmBill.Close()
                          MyProject.Forms.FrmBill.MdiParent = MyProject.Forms.mdiform
                          MyProject.Forms.FrmBill.Show()
                          MyProject.Forms.FrmBill.TxtBill.Text = bill
                          Return MyProject.Forms.FrmBill
                      End Function)
    End Function

    ''' <summary>
    ''' This calls the control's protected OnXxx method by reflection, as user input would. The
    ''' lookup matches the exact runtime type of e, so a subclass of the declared argument type
    ''' finds no method and Invoke fails on Nothing.
    ''' </summary>
    Private Sub Raise(ByVal target As Control, ByVal method As String, ByVal e As EventArgs)
        target.GetType().GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, {e.GetType()}, Nothing).Invoke(target, {e})
    End Sub

    ''' <summary>
    ''' Typing the search and raising key-up fills DgwTests. First throws if no row has the exact
    ''' name in column 1. The double-click on column 0 of the current row is what adds the test to
    ''' the bill.
    ''' </summary>
    Private Sub AddTest(ByVal f As FrmBill, ByVal search As String, ByVal name As String)
        f.TxtTests.Text = search
        Raise(f.TxtTests, "OnKeyUp", New KeyEventArgs(Keys.End))
        Dim row As DataGridViewRow = f.DgwTests.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells(1).Value) = name)
        f.DgwTests.CurrentCell = row.Cells(0)
        Raise(f.DgwTests, "OnCellDoubleClick", New DataGridViewCellEventArgs(0, row.Index))
    End Sub

    ''' <summary>The printout in the PDF queue, since the given time, whose text (pdftotext) holds all the given texts; waited for.</summary>
    Private Function Printout(ByVal since As DateTime, ByVal ParamArray texts As String()) As String
        ' The queue folder is "pdf" under EASYLAB_RUN, or under /tmp/easylab when that variable is
        ' unset.
        Dim queue As String = Path.Combine(If(Environment.GetEnvironmentVariable("EASYLAB_RUN"), "/tmp/easylab"), "pdf")
        ' The queue is polled 60 times, 500 ms apart, so a printout is waited for about 30
        ' seconds.
        For i As Integer = 1 To 60
            ' Only files written at or after since are read, which keeps printouts from earlier
            ' tests from matching.
            For Each pdf As String In Directory.GetFiles(queue, "*.pdf").Where(Function(p) File.GetLastWriteTime(p) >= since)
                ' pdftotext must be on the PATH. With -layout, words that sit on one printed line
                ' stay on one text line, which the thermal check relies on.
                Dim p As Diagnostics.Process = Diagnostics.Process.Start(New Diagnostics.ProcessStartInfo("pdftotext", "-layout """ & pdf & """ -") With {.UseShellExecute = False, .RedirectStandardOutput = True})
                Dim text As String = p.StandardOutput.ReadToEnd()
                If texts.All(Function(t) text.Contains(t)) Then Return pdf
            Next
            Thread.Sleep(500)
        Next
        ' After the timeout the result is Nothing. Assert.NotNull then fails, and File.ReadAllText
        ' throws.
        Return Nothing
    End Function

    <Fact>
    Public Sub LoadsTheBillsPatientTestsAndPayments()
        Dim f = Open("940301")
        ' Title and name are joined with no space, and the age gets "Yrs".
        Assert.Equal("Mrs.NEHA BILLDETAILS|30Yrs/Female|5550100943|DR. A KUMAR", Ui.Run(Function() f.LblName.Text & "|" & f.LblAge.Text & "|" & f.LblPhone.Text & "|" & f.cbodr.Text))
        ' Only two rows show, although three tests rows are stored: the group's zero-rate member
        ' is not listed.
        Assert.Equal("HAEMOGLOBIN,CBC", Ui.Run(Function() String.Join(",", f.DGW1.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(2).Value)))))
        ' The seeded receipt is dated CURDATE(), so today's date is expected, shown as dd-MM-yyyy
        ' with the amount to two places.
        Assert.Equal(Format(Now, "dd-MM-yyyy") & "|100.00", Ui.Run(Function() f.DgPAY.Rows(0).Cells(0).Value & "|" & f.DgPAY.Rows(0).Cells(1).Value))
        ' Total 450 less 100 paid leaves a balance of 350.
        Assert.Equal("450.00|100.00|350.00", Ui.Run(Function() f.TxtTotal.Text & "|" & f.txtAdv.Text & "|" & f.TxtBalance.Text))
    End Sub

    <Fact>
    Public Sub RefusesTestsOnApprovedOldAndCancelledBillsAndDuplicates()
        ' Bill 940303 carries status '3'.
        Dim f = Open("940303")
        Ui.Run(Sub() AddTest(f, "CHOL", "TOTAL CHOLESTEROL"))
        Assert.Contains("Cannot Add Tests to an Approved Bill", Ui.TakeMessages())
        ' Bill 940304 is refused because of its past date, not its status, which is '0'.
        f = Open("940304")
        Ui.Run(Sub() AddTest(f, "CHOL", "TOTAL CHOLESTEROL"))
        Assert.Contains("Cannot Modify Old Bills", Ui.TakeMessages())
        ' Enter on the single match of the search.
        Ui.Run(Sub()
                   f.TxtTests.Text = "TOTAL CH"
                   Raise(f.TxtTests, "OnKeyUp", New KeyEventArgs(Keys.End))
                   Raise(f.TxtTests, "OnKeyDown", New KeyEventArgs(Keys.Enter))
               End Sub)
        Assert.Contains("Cannot Modify Old Bills", Ui.TakeMessages())
        ' Bill 940304 was seeded with no tests, so zero rows means neither path added anything.
        Assert.Equal(0, Ui.Run(Function() f.DGW1.Rows.Count))
        f = Open("940301")
        ' HAEMOGLOBIN is already on 940301, so it counts as a duplicate.
        Ui.Run(Sub() AddTest(f, "HGB", "HAEMOGLOBIN"))
        Assert.Contains("The Test already added before", Ui.TakeMessages())
        ' Enter with the match chosen in the search.
        Ui.Run(Sub()
                   f.TxtTests.Text = "HGB"
                   Raise(f.TxtTests, "OnKeyUp", New KeyEventArgs(Keys.End))
                   f.DgwTests.CurrentCell = f.DgwTests.Rows(0).Cells(0)
                   Raise(f.TxtTests, "OnKeyDown", New KeyEventArgs(Keys.Enter))
               End Sub)
        Assert.Contains("The Test already added before", Ui.TakeMessages())
        ' The grid still holds the two loaded rows, HAEMOGLOBIN and CBC.
        Assert.Equal(2, Ui.Run(Function() f.DGW1.Rows.Count))
        f = Open("940305")
        ' Cancelled bill 940305 opens with both export and test request disabled.
        Assert.False(Ui.Run(Function() f.btnExportPDF.Enabled Or f.btnTR.Enabled))
    End Sub

    <Fact>
    Public Sub ExportSavesTheAddedTestAndPaymentAndWritesThePdf()
        ' The file name is title, name and bill number. It is deleted first so File.Exists proves
        ' a new write, and the folder is created in case the desktop does not exist.
        Dim pdf As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Desktop), "Mr.ARUN EXPORT_940302.pdf")
        Directory.CreateDirectory(Path.GetDirectoryName(pdf))
        File.Delete(pdf)
        Dim f = Open("940302")
        Ui.Run(Sub()
                   AddTest(f, "CHOL", "TOTAL CHOLESTEROL")
                   ' The payment is 300: the old 150 plus 150 for the added cholesterol test.
                   f.DgPAY.Rows(0).Cells(1).Value = "300.00"
                   f.btnExportPDF.PerformClick()
               End Sub)
        Assert.Contains("PDF File Saved", Ui.TakeMessages())
        Assert.Equal("300.00|1", Ui.Scalar("SELECT CONCAT(Amount,'|',Status) FROM bill WHERE BillNo = 940302"))
        ' The added test is stored as TestID 417 at Order 2, after the existing row.
        Assert.Equal("1:150.00:1,417:150.00:2", Ui.Scalar("SELECT GROUP_CONCAT(CONCAT(TestID,':',Rate,':',`Order`) ORDER BY `Order`) FROM tests WHERE BillNo = 940302"))
        ' There is still one receipt row for the bill, now with 300 received and nothing owed.
        Assert.Equal("1|300.00|0.00", Ui.Scalar("SELECT CONCAT(COUNT(*),'|',MAX(Recieved),'|',MAX(Balance)) FROM billreceipt WHERE BillNo = 940302"))
        Assert.True(File.Exists(pdf))
    End Sub

    <Fact>
    Public Sub PrintsTheTestRequestOnLaserAndThermal()
        Dim printed As New List(Of String)
        ' Features and PrinterType belong to the shared main form, so they are put back in Finally
        ' for the tests that follow.
        Dim features As String = Ui.Run(Function() MyProject.Forms.mdiform.Features)
        Try
            Ui.Run(Sub() MyProject.Forms.mdiform.Features = "3")
            Dim f = Open("940301")
            Ui.Run(Sub()
                       ' The handlers record each PrintPage, so the order of the list shows which
                       ' document printed first.
                       AddHandler f.PrintTR.PrintPage, Sub() printed.Add("laser")
                       AddHandler f.PrintTrThermal.PrintPage, Sub() printed.Add("thermal")
                       f.PrnLaser.Checked = True
                       f.btnTR.PerformClick()
                       MyProject.Forms.mdiform.PrinterType = "thermal"
                       f.PrnLaser.Checked = False
                       f.btnTR.PerformClick()
                   End Sub)
            ' The private field lists every stored row in order, the zero-rate member included: ^T
            ' marks a test and ^G a group.
            Assert.Equal("HAEMOGLOBIN^T|CBC^G|HAEMOGLOBIN^T", GetType(FrmBill).GetField("TestsToRequest", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f))
        Finally
            Ui.Run(Sub()
                       MyProject.Forms.mdiform.Features = features
                       MyProject.Forms.mdiform.PrinterType = "laser"
                   End Sub)
        End Try
        Assert.Equal("laser,thermal", String.Join(",", printed))
    End Sub

    <Fact>
    Public Sub SendsTheThankYouSms()
        Dim f = Open("940301")
        Dim status As String = Ui.Run(Function()
                                          ' The status form is read and closed in the same UI
                                          ' call, before another test can open it.
                                          f.Button1.PerformClick()
                                          Dim text As String = MyProject.Forms.SMSStatus.LblStatus.Text
                                          MyProject.Forms.SMSStatus.Close()
                                          Return text
                                      End Function)
        ' The number is the patient's phone from the seeded customer row.
        Assert.StartsWith("SMS Sent to 5550100943", status)
        Assert.Contains("Your Bill No is 940301", status)
    End Sub

    <Fact>
    Public Sub OpensTheBillsReport()
        Dim f = Open("940301")
        Ui.Run(Sub() f.BtnReport.PerformClick())
        Assert.Equal("940301", Ui.Run(Function() MyProject.Forms.tech.TxtSid.Text))
        ' Opening the report disposes Bill Details, and tech gets the bill number as its SID.
        Assert.True(Ui.Run(Function() f.IsDisposed))
        Ui.Run(Sub() MyProject.Forms.tech.Close())
    End Sub

    <Fact>
    Public Sub SaveBillWritesTheTestAndPaymentMarksItPaidAndListsIt()
        Dim f = Open("940306")
        Ui.Run(Sub()
                   AddTest(f, "CHOL", "TOTAL CHOLESTEROL")
                   f.DgPAY.Rows(0).Cells(1).Value = "300.00"
                   f.BtnSave.PerformClick()
               End Sub)
        ' An empty result means Save raised no message box.
        Assert.Equal("", Ui.TakeMessages())
        Assert.Equal("300.00|1", Ui.Scalar("SELECT CONCAT(Amount,'|',Status) FROM bill WHERE BillNo = 940306"))
        Assert.Equal("1,417", Ui.Scalar("SELECT GROUP_CONCAT(TestID ORDER BY `Order`) FROM tests WHERE BillNo = 940306"))
        Assert.Equal("1|300.00|0.00", Ui.Scalar("SELECT CONCAT(COUNT(*),'|',MAX(Recieved),'|',MAX(Balance)) FROM billreceipt WHERE BillNo = 940306"))
        ' The bill's row in the main form's list turns green.
        Assert.Equal(Color.Green, Ui.Run(Function() MyProject.Forms.mdiform.DGW1.Rows.Cast(Of DataGridViewRow).Single(Function(r) CStr(r.Cells(0).Value) = "940306").Cells(0).Style.ForeColor))
        ' A cleared discount box is saved as no discount.
        Ui.Run(Sub()
                   ' An empty discount box must give 0.00, not an error.
                   f.TxtDiscount.Text = ""
                   f.BtnSave.PerformClick()
               End Sub)
        Assert.Equal("0.00", Ui.Scalar("SELECT Discount FROM bill WHERE BillNo = 940306"))
    End Sub

    <Fact>
    Public Sub PrintPutsTheLaserAndTheThermalBillInThePdfQueue()
        Dim f = Open("940301")
        ' The time is taken before either print, so both printouts count as new.
        Dim since As DateTime = Now
        Ui.Run(Sub()
                   f.PrnLaser.Checked = True
                   f.btnPrint.PerformClick()
                   f.PrnLaser.Checked = False
                   f.btnPrint.PerformClick()
               End Sub)
        ' Only the laser bill has "Patient ID", only the thermal one the name and age on one line; the test request has no "Test Name".
        Assert.NotNull(Printout(since, "Mrs.NEHA BILLDETAILS", "Patient ID", "Test Name", "HAEMOGLOBIN", "CBC"))
        ' The thermal bill is matched by name and age on one line.
        Assert.NotNull(Printout(since, "Mrs.NEHA BILLDETAILS (30Y", "Test Name", "HAEMOGLOBIN", "CBC"))
    End Sub

    <Fact>
    Public Sub NextAndPreviousBillStep()
        Dim f = Open("940301")
        ' Next moves to the next seeded bill number, and Previous comes back to 940301.
        Ui.Run(Sub() f.BtnNext.PerformClick())
        Assert.Equal("940302|Mr.ARUN EXPORT", Ui.Run(Function() f.TxtBill.Text & "|" & f.LblName.Text))
        Ui.Run(Sub() f.BtnPre.PerformClick())
        Assert.Equal("940301|Mrs.NEHA BILLDETAILS", Ui.Run(Function() f.TxtBill.Text & "|" & f.LblName.Text))
    End Sub

    <Fact>
    Public Sub CancelBillCancelsOnlyAfterYes()
        Dim f = Open("940307")
        ' The first No must leave the status at '0'. Only the later Yes sets it to '-1' and
        ' disables the same buttons as on a cancelled bill.
        Ui.Answer(DialogResult.No)
        Ui.Run(Sub() f.btnTRemove.PerformClick())
        Assert.Contains("Do you want to Cancel the Bill 940307", Ui.TakeMessages())
        Assert.Equal("0", Ui.Scalar("SELECT Status FROM bill WHERE BillNo = 940307"))
        Ui.Answer(DialogResult.Yes)
        Ui.Run(Sub() f.btnTRemove.PerformClick())
        Assert.Equal("-1", Ui.Scalar("SELECT Status FROM bill WHERE BillNo = 940307"))
        Assert.False(Ui.Run(Function() f.btnExportPDF.Enabled Or f.btnTR.Enabled))
    End Sub

    <Fact>
    Public Sub PrintsTheBarcodeSticker()
        Dim features As String = Ui.Run(Function() MyProject.Forms.mdiform.Features)
        Dim since As DateTime = Now
        Try
            Ui.Run(Sub() MyProject.Forms.mdiform.Features = "3")
            Dim f = Open("940301")
            ' The answer "2" goes to the sticker count prompt.
            Ui.Answer("2")
            Ui.Run(Sub() f.BtnBarcode.PerformClick())
        Finally
            Ui.Run(Sub() MyProject.Forms.mdiform.Features = features)
        End Try
        Assert.Contains("How many Stickers", Ui.TakeMessages())
        ' Two pages, one sticker each, with the barcode image.
        Dim sticker As String = File.ReadAllText(Printout(since, "Mrs.NEHA BILLDETAILS", "30Yrs/Female", "SID No 940301"))
        ' The raw PDF text is searched for an image object and a page count of 2.
        Assert.Contains("/Subtype/Image", sticker)
        Assert.Contains("/Count 2", sticker)
    End Sub

    <Fact>
    Public Sub EditCustomerOpensPatientEntryOnThePatient()
        Dim f = Open("940301")
        Ui.Run(Sub() f.btnEditCustomer.PerformClick())
        ' The name comes without its title, and the save button reads "&Edit Customer", its
        ' ampersand marking the access key.
        Assert.Equal("940301|NEHA BILLDETAILS|&Edit Customer", Ui.Run(Function() MyProject.Forms.customer1.CusID.Text & "|" & MyProject.Forms.customer1.CusName.Text & "|" & MyProject.Forms.customer1.BtnSave.Text))
        Ui.Run(Sub() MyProject.Forms.customer1.Close())
    End Sub

End Class
