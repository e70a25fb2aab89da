
''' <summary>Patient Entry (F3): patients, the bill on screen, saving and printing it, the history.</summary>
Public Class PatientEntryTests

    ''' <summary>
    ''' The field is shared, so the seed inserts run only once per test process, even though xUnit
    ''' builds an instance for every test. A second insert would repeat the same keys.
    ''' </summary>
    Private Shared seeded As Boolean

    Public Sub New()
        Ui.Start()
        If Not seeded Then
            seeded = True
            ' Customer 944001 has two bills and is used for the history checks. Customer 944002,
            ' with an empty Title and Password, has one bill.
            Ui.Exec("INSERT INTO customer (cID, Title, NAME, AGE, Sex, Phone, Location, Password, Referrer) VALUES (944001, 'Mr.', 'VIJAY HISTORY', 52, 'True', '5550100941', 'TESTVILLE', 'pw944001', 'DR. A KUMAR')," &
                    "(944002, '', 'KIRAN OLDBILL', 40, 'True', '5550100942', 'TESTVILLE', '', '');" &
                    "INSERT INTO bill (BillNo, cID, Date, Doctor, Amount) VALUES (944101, 944001, '2025-01-05 10:00', 'SELF', 150), (944102, 944001, '2025-02-05 10:00', 'SELF', 150), (944201, 944002, '2025-03-05 10:00', 'SELF', 150);")
        End If
        Ui.TakeMessages()
    End Sub

    ''' <summary>A fresh Patient Entry from the menu.</summary>
    Private Function Open() As customer1
        Return Ui.Run(Function()
                          ' Closing the default instance lets the menu click open a new form with
                          ' empty fields. That new instance is the one returned.
                          MyProject.Forms.customer1.Close()
                          MyProject.Forms.mdiform.CustomerEntryToolStripMenuItem.PerformClick()
                          Return MyProject.Forms.customer1
                      End Function)
    End Function

    Private Sub Raise(ByVal target As Control, ByVal method As String, ByVal e As EventArgs)
        ' The protected On… method is found by reflection and invoked, acting as the user's key or
        ' mouse input. The parameter-type array selects the overload that matches e's runtime
        ' type.
        target.GetType().GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, {e.GetType()}, Nothing).Invoke(target, {e})
    End Sub

    ''' <summary>Types a test's code or name and picks the suggestion with that name.</summary>
    Private Sub AddTest(ByVal f As customer1, ByVal search As String, ByVal name As String)
        f.TxtTests.Text = search
        ' Releasing a key in the test box fills DgwTests with suggestions. The suggestion is then
        ' found by its name in column 1, and First throws if it is missing.
        Raise(f.TxtTests, "OnKeyUp", New KeyEventArgs(Keys.End))
        Dim row As DataGridViewRow = f.DgwTests.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells(1).Value) = name)
        f.DgwTests.CurrentCell = row.Cells(0)
        ' Double-clicking the suggestion adds the test to the bill grid DGW1.
        Raise(f.DgwTests, "OnCellDoubleClick", New DataGridViewCellEventArgs(0, row.Index))
    End Sub

    Private Sub NewPatient(ByVal f As customer1, ByVal name As String)
        f.CusTitle.Text = "Mrs."
        f.CusName.Text = name
        f.CusAge.Text = "34"
        ' The mobile number depends on the name's length. For example, "ANITA REGISTER" has 14
        ' characters, which gives 555010014.
        f.CusMob.Text = "5550100" & name.Length
        f.CusEmail.Text = "patient@example.com"
        f.cusAdd.Text = "TESTVILLE"
    End Sub

    <Fact>
    Public Sub RegistersANewPatient()
        Dim f = Open()
        Ui.Run(Sub()
                   NewPatient(f, "ANITA REGISTER")
                   f.BtnSave.PerformClick()
               End Sub)
        ' An empty result means the save raised no message or question at all.
        Assert.Equal("", Ui.TakeMessages())
        Dim id As String = Ui.Run(Function() f.CusID.Text)
        ' The stored row shows Sex as False for this patient and a password of 8 characters, which
        ' the test never typed.
        Assert.Equal("Mrs.|ANITA REGISTER|34|False|TESTVILLE|8", Ui.Scalar("SELECT CONCAT(Title,'|',NAME,'|',AGE,'|',Sex,'|',Location,'|',LENGTH(Password)) FROM customer WHERE cID = " & id))
        ' After a save, the button turns into Edit and the age box is locked.
        Assert.Equal("&Edit Customer", Ui.Run(Function() f.BtnSave.Text))
        Assert.False(Ui.Run(Function() f.CusAge.Enabled))
    End Sub

    <Fact>
    Public Sub RefusesAPatientWithoutNameAgeOrAGoodEmail()
        Dim f = Open()
        Dim count As Object = Ui.Scalar("SELECT COUNT(*) FROM customer")
        Ui.Run(Sub()
                   NewPatient(f, "")
                   ' Three saves are each refused: one without a name, one with an e-mail address
                   ' ending in "@", and one with no age. The customer count must not change.
                   f.BtnSave.PerformClick()
                   NewPatient(f, "RAVI REFUSED")
                   f.CusEmail.Text = "ravi@"
                   f.BtnSave.PerformClick()
                   f.CusEmail.Text = ""
                   f.CusAge.Text = ""
                   f.BtnSave.PerformClick()
               End Sub)
        Dim shown As String = Ui.TakeMessages()
        Assert.Contains("Please enter the Customer Name", shown)
        Assert.Contains("The Email ID entered Seems Wrong", shown)
        Assert.Contains("Please Enter The Age / Months / Days", shown)
        Assert.Equal(count, Ui.Scalar("SELECT COUNT(*) FROM customer"))
        ' The missing age is marked by the orange-red background of its box.
        Assert.Equal(Color.OrangeRed, Ui.Run(Function() f.CusAge.BackColor))
    End Sub

    <Fact>
    Public Sub PhoneAndLocationAreAskedForOrRequiredAsSet()
        Dim f = Open()
        Dim count As Object = Ui.Scalar("SELECT COUNT(*) FROM customer")
        ' The No answers the question about saving without a mobile number, so nothing is saved.
        Ui.Answer(DialogResult.No)
        Ui.Run(Sub()
                   NewPatient(f, "MEENA NOPHONE")
                   f.CusMob.Text = ""
                   f.BtnSave.PerformClick()
               End Sub)
        Assert.Contains("Press yes to proceed without Mobile Number", Ui.TakeMessages())
        Try
            Ui.Run(Sub()
                       ' PatientLocation lives on the shared main form. "restrict" makes the
                       ' location required, and the Finally block puts back "alert" so later tests
                       ' see the usual setting.
                       MyProject.Forms.mdiform.PatientLocation = "restrict"
                       f.CusMob.Text = "5550100777"
                       f.cusAdd.Text = ""
                       f.BtnSave.PerformClick()
                   End Sub)
            Assert.Contains("Please Enter The Location", Ui.TakeMessages())
            Assert.Equal(count, Ui.Scalar("SELECT COUNT(*) FROM customer"))
        Finally
            Ui.Run(Sub() MyProject.Forms.mdiform.PatientLocation = "alert")
        End Try
    End Sub

    <Fact>
    Public Sub FindsAPatientWithHistoryAndSavesAnEdit()
        Dim f = Open()
        Ui.Run(Sub()
                   f.CusName.Text = "VIJAY HIST"
                   ' A part of the name followed by a key release opens the search list
                   ' DataGridView1. Its rows read as the name and the age in brackets.
                   Raise(f.CusName, "OnKeyUp", New KeyEventArgs(Keys.T))
               End Sub)
        Assert.True(Ui.Run(Function() f.DataGridView1.Visible))
        Assert.Equal("VIJAY HISTORY ( 52)", Ui.Run(Function() f.DataGridView1.Rows(0).Cells(1).Value))
        Ui.Run(Sub() Raise(f.DataGridView1, "OnCellClick", New DataGridViewCellEventArgs(1, 0)))
        Assert.Equal("944001|52|5550100941|DR. A KUMAR|True", Ui.Run(Function() f.CusID.Text & "|" & f.CusAge.Text & "|" & f.CusMob.Text & "|" & f.cbodr.Text & "|" & f.male.Checked))
        ' The history lists the newest bill first: the February bill 944102 comes before the
        ' January bill 944101.
        Assert.Equal("944102,944101", Ui.Run(Function() String.Join(",", f.GrdHistory.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(0).Value)))))
        Ui.Run(Sub()
                   ' Only the second click writes the changed mobile number. The stored password
                   ' stays as it was seeded.
                   f.BtnSave.PerformClick()
                   f.CusMob.Text = "5550100999"
                   f.BtnSave.PerformClick()
               End Sub)
        Assert.Equal("5550100999|pw944001", Ui.Scalar("SELECT CONCAT(Phone,'|',Password) FROM customer WHERE cID = 944001"))
        Assert.Equal("&Edit Customer", Ui.Run(Function() f.BtnSave.Text))
    End Sub

    <Fact>
    Public Sub FindsAPatientByTheFirstDigitsOfTheMobile()
        Dim f = Open()
        Ui.Run(Sub()
                   ' These nine digits begin both seeded numbers, so both patients are listed. The
                   ' row for 944002 is picked by the id in column 0.
                   f.CusMob.Text = "555010094"
                   Raise(f.CusMob, "OnKeyUp", New KeyEventArgs(Keys.D4))
               End Sub)
        ' The search list is placed directly under the mobile box.
        Assert.True(Ui.Run(Function() f.DataGridView1.Visible And f.DataGridView1.Top = f.CusMob.Bottom))
        Dim row As Integer = Ui.Run(Function() f.DataGridView1.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells(0).Value) = "944002").Index)
        Ui.Run(Sub() Raise(f.DataGridView1, "OnCellClick", New DataGridViewCellEventArgs(1, row)))
        Assert.Equal("944002|KIRAN OLDBILL|5550100942", Ui.Run(Function() f.CusID.Text & "|" & f.CusName.Text & "|" & f.CusMob.Text))
    End Sub

    <Fact>
    Public Sub BuildsTheBillWithTotalsDiscountAndBalance()
        Dim f = Open()
        Ui.Run(Sub()
                   ' The three tests come to 600.00, which means TOTAL CHOLESTEROL is rated at
                   ' 150, given HAEMOGLOBIN at 150 and CBC at 300.
                   AddTest(f, "HGB", "HAEMOGLOBIN")
                   AddTest(f, "CHOL", "TOTAL CHOLESTEROL")
                   AddTest(f, "CBC", "CBC")
               End Sub)
        Assert.Equal("600.00", Ui.Run(Function() f.TxtTotal.Text))
        Ui.Run(Sub()
                   AddTest(f, "HGB", "HAEMOGLOBIN")
                   f.DGW1.CurrentCell = f.DGW1.Rows(1).Cells(2)
                   ' Adding HAEMOGLOBIN a second time is refused. Delete on row 1 then removes
                   ' TOTAL CHOLESTEROL: the rows are renumbered 1 and 2, and the total drops to
                   ' 450.00.
                   Raise(f.DGW1, "OnKeyDown", New KeyEventArgs(Keys.Delete))
               End Sub)
        Assert.Contains("The Test already added before", Ui.TakeMessages())
        Assert.Equal("HAEMOGLOBIN,CBC|1,2|450.00", Ui.Run(Function() String.Join(",", f.DGW1.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(2).Value))) & "|" & String.Join(",", f.DGW1.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(1).Value))) & "|" & f.TxtTotal.Text))
        Ui.Run(Sub()
                   f.TxtDiscount.Text = "50"
                   f.txtAdv.Text = "300"
                   ' 450 minus a discount of 50 is 400. From that, 300 paid in advance and 50 by
                   ' card leave a balance of 50.
                   f.txtCard.Text = "50"
               End Sub)
        Assert.Equal("400.00|50.00", Ui.Run(Function() f.GTotal.Text & "|" & f.TxtBalance.Text))
        Ui.Run(Sub()
                   f.TxtDiscount.Text = "10"
                   ' The key press "P" turns the 10 into a percentage: 10% of 450 is 45, which
                   ' leaves a net of 405.
                   Raise(f.TxtDiscount, "OnKeyPress", New KeyPressEventArgs("P"c))
               End Sub)
        Assert.Equal("45|405.00", Ui.Run(Function() f.TxtDiscount.Text & "|" & f.GTotal.Text))
    End Sub

    <Fact>
    Public Sub AnEmptiedBillShowsNoAmountAndItsKeysAndCellsTakeOddInput()
        Dim f = Open()
        Ui.Run(Sub()
                   ' Escape in the test list before the bill has a test.
                   f.TxtTests.Text = "HGB"
                   Raise(f.TxtTests, "OnKeyUp", New KeyEventArgs(Keys.End))
                   ' Escape in the suggestion list must be handled while the bill still has no
                   ' test.
                   Raise(f.DgwTests, "OnKeyDown", New KeyEventArgs(Keys.Escape))
                   AddTest(f, "HGB", "HAEMOGLOBIN")
                   f.DGW1.CurrentCell = f.DGW1.Rows(0).Cells(3)
                   f.DGW1.Rows(0).Cells(3).Value = "abc"
                   ' Cell 3 is the rate. Ending an edit with a non-number turns the rate into
                   ' 0.00, and the total follows.
                   Raise(f.DGW1, "OnCellEndEdit", New DataGridViewCellEventArgs(3, 0))
               End Sub)
        Assert.Equal("0.00|0.00", Ui.Run(Function() f.DGW1.Rows(0).Cells(3).Value & "|" & f.GTotal.Text))
        Ui.Run(Sub()
                   f.DGW1.CurrentCell = f.DGW1.Rows(0).Cells(2)
                   ' The first Delete removes the only row. The second one is pressed on an empty
                   ' grid and must leave zero rows and zero amounts.
                   Raise(f.DGW1, "OnKeyDown", New KeyEventArgs(Keys.Delete))
                   Raise(f.DGW1, "OnKeyDown", New KeyEventArgs(Keys.Delete))
               End Sub)
        Assert.Equal("0|0.00|0.00", Ui.Run(Function() f.DGW1.Rows.Count & "|" & f.GTotal.Text & "|" & f.TxtBalance.Text))
    End Sub

    ''' <summary>Counts the pages each of the form's bill and request documents prints.</summary>
    Private Function Watch(ByVal f As customer1) As List(Of String)
        Dim printed As New List(Of String)
        Ui.Run(Sub()
                   ' Each handler records one entry per printed page, in print order. The list
                   ' fills while printing happens, after this method has returned it.
                   AddHandler f.PrintLaserBill.PrintPage, Sub() printed.Add("bill")
                   AddHandler f.PrintThermalBill.PrintPage, Sub() printed.Add("thermal bill")
                   AddHandler f.PrintTR.PrintPage, Sub() printed.Add("request")
                   AddHandler f.PrintTrThermal.PrintPage, Sub() printed.Add("thermal request")
               End Sub)
        Return printed
    End Function

    <Fact>
    Public Sub SavesThePrintedBillWithItsTestsAndPayment()
        Dim f = Open()
        Dim printed = Watch(f)
        ' The queued text answers the discount-reason question, which appears because a discount
        ' is given. The answer is stored as the bill's Notes.
        Ui.Answer("FRIEND OF LAB")
        Ui.Run(Sub()
                   NewPatient(f, "LATA BILLED")
                   f.cbodr.Text = "DR. A KUMAR"
                   AddTest(f, "HGB", "HAEMOGLOBIN")
                   AddTest(f, "CBC", "CBC")
                   f.TxtDiscount.Text = "50"
                   f.ChkPrint.Checked = True
                   f.chkBill.Checked = True
                   f.chkTestRequest.Checked = True
                   f.btnSaveBill.PerformClick()
               End Sub)
        Assert.Contains("Enter Discount Reasons", Ui.TakeMessages())
        ' MAX picks this patient's most recent bill.
        Dim bill As String = Convert.ToString(Ui.Scalar("SELECT MAX(b.BillNo) FROM bill b JOIN customer c ON c.cID = b.cID WHERE c.NAME = 'LATA BILLED'"))
        Assert.Equal("DR. A KUMAR|450.00|50.00|1|FRIEND OF LAB", Ui.Scalar("SELECT CONCAT(Doctor,'|',Amount,'|',Discount,'|',Status,'|',Notes) FROM bill WHERE BillNo = " & bill))
        Assert.Equal("1:150.00:HAEMATOLOGY,G1:300.00:HAEMATOLOGY,1:0.00:HAEMATOLOGY", Ui.Scalar("SELECT GROUP_CONCAT(CONCAT(TestID,':',Rate,':',Section) ORDER BY `Order`) FROM tests WHERE BillNo = " & bill))
        ' Nothing is paid in advance here, and the full net of 400 is recorded as received with no
        ' balance. In this case Status is 1, while the thermal test below, with 50 still due,
        ' expects 0.
        Assert.Equal("400.00|0.00|0.00", Ui.Scalar("SELECT CONCAT(Recieved,'|',Card,'|',Balance) FROM billreceipt WHERE BillNo = " & bill))
        ' With the default laser printer, one page is printed for the bill and one for the
        ' request.
        Assert.Equal("bill,request", String.Join(",", printed))
        ' After the save, the form is cleared for the next patient.
        Assert.Equal("|0", Ui.Run(Function() f.CusName.Text & "|" & f.DGW1.Rows.Count))
    End Sub

    <Fact>
    Public Sub RefusesABillWithoutDoctorOrTests()
        Dim f = Open()
        Ui.Run(Sub()
                   NewPatient(f, "SITA NOTESTS")
                   ' The first save is refused for the missing doctor. The second, with the doctor
                   ' set to SELF, is refused because no tests are selected.
                   f.btnSaveBill.PerformClick()
                   f.cbodr.Text = "SELF"
                   f.btnSaveBill.PerformClick()
               End Sub)
        Dim shown As String = Ui.TakeMessages()
        Assert.Contains("Please Select Referred Doctor Name", shown)
        Assert.Contains("No Tests Selected", shown)
        Assert.Equal(0L, Convert.ToInt64(Ui.Scalar("SELECT COUNT(*) FROM bill b JOIN customer c ON c.cID = b.cID WHERE c.NAME = 'SITA NOTESTS'")))
    End Sub

    <Fact>
    Public Sub PrintsTheThermalBillAndRequestWithABalanceDue()
        Dim f = Open()
        Dim printed = Watch(f)
        Try
            Ui.Run(Sub()
                       ' PrinterType is shared state on the main form. The Finally block resets it
                       ' to "laser" even if the save fails.
                       MyProject.Forms.mdiform.PrinterType = "thermal"
                       NewPatient(f, "USHA THERMAL")
                       f.cbodr.Text = "SELF"
                       AddTest(f, "CHOL", "TOTAL CHOLESTEROL")
                       f.txtAdv.Text = "100"
                       f.PrnLaser.Checked = False
                       f.ChkPrint.Checked = True
                       f.chkBill.Checked = True
                       f.chkTestRequest.Checked = True
                       f.btnSaveBill.PerformClick()
                   End Sub)
        Finally
            Ui.Run(Sub() MyProject.Forms.mdiform.PrinterType = "laser")
        End Try
        Assert.Equal("thermal bill,thermal request", String.Join(",", printed))
        ' An advance of 100 against the 150 of TOTAL CHOLESTEROL leaves 50 due, and the bill keeps
        ' status 0.
        Assert.Equal("0|100.00|50.00", Ui.Scalar("SELECT CONCAT(b.Status,'|',r.Recieved,'|',r.Balance) FROM bill b JOIN billreceipt r ON r.BillNo = b.BillNo JOIN customer c ON c.cID = b.cID WHERE c.NAME = 'USHA THERMAL'"))
    End Sub

    <Fact>
    Public Sub OpensAnOldBillAndItsReportFromTheHistory()
        Dim f = Open()
        Ui.Run(Sub()
                   f.CusName.Text = "KIRAN OLD"
                   Raise(f.CusName, "OnKeyUp", New KeyEventArgs(Keys.D))
                   ' The search finds only one match, so row 0 of the list is KIRAN OLDBILL.
                   ' Clicking it loads the patient and that patient's single bill.
                   Raise(f.DataGridView1, "OnCellClick", New DataGridViewCellEventArgs(0, 0))
                   f.GrdHistory.CurrentCell = f.GrdHistory.Rows(0).Cells(0)
                   ' A click on the first cell of the history row opens that bill in FrmBill.
                   Raise(f.GrdHistory, "OnCellMouseClick", New DataGridViewCellMouseEventArgs(0, 0, 1, 1, New MouseEventArgs(MouseButtons.Left, 1, 1, 1, 0)))
               End Sub)
        Assert.Equal("944201|KIRAN OLDBILL", Ui.Run(Function() MyProject.Forms.FrmBill.TxtBill.Text & "|" & MyProject.Forms.FrmBill.LblName.Text))
        Ui.Run(Sub()
                   MyProject.Forms.FrmBill.Close()
                   f.GrdHistory.CurrentCell = f.GrdHistory.Rows(0).Cells(1)
                   ' A click on the second cell opens the report view for the same bill, with the
                   ' bill number in TxtSid.
                   Raise(f.GrdHistory, "OnCellMouseClick", New DataGridViewCellMouseEventArgs(1, 0, 1, 1, New MouseEventArgs(MouseButtons.Left, 1, 1, 1, 0)))
               End Sub)
        Assert.Equal("944201", Ui.Run(Function() MyProject.Forms.tech.TxtSid.Text))
        Ui.Run(Sub() MyProject.Forms.tech.Close())
    End Sub

End Class
