
''' <summary>CLINIC > Billing (Clinic_Billing) and the Clinic Bills it opens (Clinic_Billdetails), on patients and bills 9400xx.</summary>
Public Class ClinicBillingTests

    ''' <summary>
    ''' Shared across instances because xUnit builds a new class instance for every test. The
    ''' constructor therefore inserts the seed rows only once. A second insert would add duplicate
    ''' rows, and the counts, the history list and the bill navigation asserted below would then see
    ''' them.
    ''' </summary>
    Private Shared seeded As Boolean

    Public Sub New()
        Ui.Start()
        If Not seeded Then
            seeded = True
            ' Seed data the tests depend on. ECG (rate 250) and USG ABDOMEN (rate 1200) go into
            ' the item catalogue. Patient 940001 gets three bills. Bill 940001 is dated in the
            ' past and fully received. Bill 940002 is dated today with 800 unpaid. Bill 940003 is
            ' dated today with status '1' and fully received. The customer row stores Sex as
            ' 'False', and the form later shows that patient as female.
            Ui.Exec("INSERT INTO clinicitems (Name, Descriptions, Rate, Section) VALUES ('ECG', '', 250.00, 'OP'), ('USG ABDOMEN', '', 1200.00, 'SCAN');" &
                    "INSERT INTO customer (cID, Title, NAME, AGE, Sex, Phone, Location) VALUES (940001, 'Mrs.', 'SITA RAMAN', 52, 'False', '5550100941', 'TESTVILLE');" &
                    "INSERT INTO clinic_bill (BillNo, cID, Date, Doctor, Amount, Discount, Status) VALUES (940001, 940001, '2025-09-01 10:00', 'DR. B MENON', 500, 0, '0'), (940002, 940001, CURDATE(), 'DR. B MENON', 800, 0, '0'), (940003, 940001, CURDATE(), 'DR. B MENON', 300, 0, '1');" &
                    "INSERT INTO clinic_bill_items (BillNo, ItemID, Name, Rate, Section) VALUES (940001, '1', 'CONSULTATION', 300, 'OP'), (940001, '2', 'ECG', 200, 'OP'), (940002, '3', 'USG ABDOMEN', 800, 'SCAN'), (940003, '1', 'CONSULTATION', 300, 'OP');" &
                    "INSERT INTO clinic_billreceipt (BillNo, cID, Date, Amount, Discount, Recieved, Balance) VALUES (940001, 940001, '2025-09-01', 500, 0, 500, 0), (940002, 940001, CURDATE(), 800, 0, 0, 800), (940003, 940001, CURDATE(), 300, 0, 300, 0);")
        End If
        ' Later tests check the text that TakeMessages returns with Contains and DoesNotContain.
        ' Whatever it returns here is dropped, so those checks start from this test's own steps.
        Ui.TakeMessages()
    End Sub

    ''' <summary>
    ''' Looks up a non-public instance method by name whose only parameter has exactly the runtime
    ''' type of e, then invokes it. Calling the control's protected On... method this way runs the
    ''' form's event handlers as real input would. If no overload matches that exact type, GetMethod
    ''' returns Nothing and the Invoke call throws.
    ''' </summary>
    Private Sub Raise(ByVal target As Control, ByVal method As String, ByVal e As EventArgs)
        target.GetType().GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, {e.GetType()}, Nothing).Invoke(target, {e})
    End Sub

    ''' <summary>A fresh Clinic Billing from CLINIC > Billing.</summary>
    Private Function Open() As Clinic_Billing
        Return Ui.Run(Function()
                          ' ToList copies the matches first, because closing a form changes
                          ' Application.OpenForms while it is being enumerated. Closing both form
                          ' types means Single below finds exactly one billing form; with two
                          ' open, Single would throw.
                          For Each f As Form In Application.OpenForms.Cast(Of Form).Where(Function(x) TypeOf x Is Clinic_Billing OrElse TypeOf x Is Clinic_Billdetails).ToList()
                              f.Close()
                          Next
                          MyProject.Forms.mdiform.BillingToolStripMenuItem.PerformClick()
                          Return Application.OpenForms.OfType(Of Clinic_Billing).Single()
                      End Function)
    End Function

    ''' <summary>Types an item name and takes the single match with Enter.</summary>
    Private Sub AddItem(ByVal f As Clinic_Billing, ByVal name As String)
        f.TxtTests.Text = name
        ' Keys.A stands for any ordinary keystroke that makes the form search the typed text.
        ' Enter then takes the single matching row into the bill. The text must be set before
        ' either event is raised.
        Raise(f.TxtTests, "OnKeyUp", New KeyEventArgs(Keys.A))
        Raise(f.TxtTests, "OnKeyDown", New KeyEventArgs(Keys.Enter))
    End Sub

    ''' <summary>A new patient with the doctor and one ECG, ready for SAVE BILL.</summary>
    Private Sub NewBill(ByVal f As Clinic_Billing, ByVal name As String)
        f.CusName.Text = name
        f.CusAge.Text = "40"
        f.CusMob.Text = "5550100949"
        f.cusAdd.Text = "TESTVILLE"
        f.cbodr.Text = "DR. B MENON"
        ' ECG comes from the seeded catalogue at rate 250. A bill made here therefore starts with
        ' a 250.00 line.
        AddItem(f, "ECG")
    End Sub

    ''' <summary>Clinic Bills with a bill loaded, as the history grid and Clinic_Statement open it.</summary>
    Private Function OpenBill(ByVal bill As String) As Clinic_Billdetails
        Open()
        Return Ui.Run(Function()
                          ' The default instance of Clinic_Billdetails is used, which is the
                          ' instance the history-grid click also shows. This lets tests read the
                          ' same object that the app opened.
                          Dim b As Clinic_Billdetails = MyProject.Forms.Clinic_Billdetails
                          b.MdiParent = MyProject.Forms.mdiform
                          b.Show()
                          ' The tests assert totals and labels right after this call, so setting
                          ' the bill number is what loads the bill. It runs after Show, once the
                          ' form is up under the MDI parent.
                          b.TxtBill.Text = bill
                          Return b
                      End Function)
    End Function

    Private Function Pages(ByVal doc As Printing.PrintDocument) As Func(Of Integer)
        ' The closure captures n, so the returned function reads the count at the time it is
        ' called. Tests call it after printing. The handler stays attached to the document, and
        ' each call to Pages adds another counter.
        Dim n As Integer = 0
        AddHandler doc.PrintPage, Sub() n += 1
        Return Function() n
    End Function

    <Fact>
    Public Sub RegistersAPatientAndRefusesAnEmptyNameOrABadEmail()
        Dim f = Open()
        ' The empty form must be refused before anything else is validated.
        Ui.Run(Sub() f.BtnSave.PerformClick())
        Assert.Contains("Please enter the Customer Name", Ui.TakeMessages())
        Ui.Run(Sub()
                   f.CusName.Text = "LEELA DAS"
                   f.CusAge.Text = "34"
                   f.CusMob.Text = "5550100942"
                   ' "leela@" has nothing after the @ and must be rejected.
                   f.CusEmail.Text = "leela@"
                   f.cusAdd.Text = "TESTVILLE"
                   f.BtnSave.PerformClick()
               End Sub)
        Assert.Contains("The Email ID entered Seems Wrong", Ui.TakeMessages())
        ' The refusal must leave no customer row behind.
        Assert.Equal(0L, Convert.ToInt64(Ui.Scalar("SELECT COUNT(*) FROM customer WHERE NAME = 'LEELA DAS'")))
        ' A three-digit age asks to go on; a Yes there must not let the bad email through.
        Ui.Answer(DialogResult.OK, DialogResult.Yes)
        Ui.Run(Sub()
                   ' An age of 100 has three digits and triggers the confirmation prompt. The age
                   ' is set back to 34 afterwards, so the next save does not prompt again.
                   f.CusAge.Text = "100"
                   f.BtnSave.PerformClick()
                   f.CusAge.Text = "34"
               End Sub)
        Assert.Contains("The Email ID entered Seems Wrong", Ui.TakeMessages())
        Assert.Equal(0L, Convert.ToInt64(Ui.Scalar("SELECT COUNT(*) FROM customer WHERE NAME = 'LEELA DAS'")))
        Ui.Run(Sub()
                   ' A domain without a dot is accepted.
                   f.CusEmail.Text = "leela@localhost"
                   f.BtnSave.PerformClick()
               End Sub)
        ' After saving, CusID holds the new row's cID, and the button switches to edit mode; the &
        ' marks the keyboard mnemonic.
        Assert.Equal(Convert.ToString(Ui.Scalar("SELECT cID FROM customer WHERE NAME = 'LEELA DAS' AND Email = 'leela@localhost'")), f.CusID.Text)
        Assert.Equal("&Edit Customer", f.BtnSave.Text)
    End Sub

    <Fact>
    Public Sub FindsAPatientWithHisHistoryAndOpensABillFromIt()
        Dim f = Open()
        Ui.Run(Sub()
                   ' A partial name is enough to list the seeded patient.
                   f.CusName.Text = "SITA RA"
                   Raise(f.CusName, "OnKeyUp", New KeyEventArgs(Keys.A))
               End Sub)
        Assert.True(f.DataGridView1.Visible)
        Ui.Run(Sub() Raise(f.DataGridView1, "OnCellClick", New DataGridViewCellEventArgs(0, 0)))
        ' The existing patient loads with title and age. The female box is checked from the stored
        ' 'False' Sex value. The mobile box is disabled for a patient who is already saved.
        Assert.Equal("940001|Mrs.|SITA RAMAN|52|True|False", f.CusID.Text & "|" & f.CusTitle.Text & "|" & f.CusName.Text & "|" & f.CusAge.Text & "|" & f.female.Checked & "|" & f.CusMob.Enabled)
        ' The history lists bill numbers highest first, so row 2 is the past-dated bill 940001.
        Assert.Equal("940003,940002,940001", String.Join(",", f.GrdHistory.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells(0).Value)))
        Ui.Run(Sub()
                   ' CurrentCell is set as well as the event row, so the handler gets row 2
                   ' whichever of the two it reads.
                   f.GrdHistory.CurrentCell = f.GrdHistory.Rows(2).Cells(0)
                   Raise(f.GrdHistory, "OnCellMouseClick", New DataGridViewCellMouseEventArgs(0, 2, 0, 0, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)))
               End Sub)
        Dim b As Clinic_Billdetails = Ui.Run(Function() MyProject.Forms.Clinic_Billdetails)
        ' The age label joins the age, "Yrs/" and the sex. The two rows are the two seeded items
        ' of bill 940001.
        Assert.Equal("Mrs.SITA RAMAN|52Yrs/Female|DR. B MENON|2", b.LblName.Text & "|" & b.LblAge.Text & "|" & b.cbodr.Text & "|" & b.DGW1.Rows.Count)
        ' Total, received and balance come from the seeded receipt: 500 received and 0 left.
        Assert.Equal("500.00|500.00|0.00", b.TxtTotal.Text & "|" & b.txtAdv.Text & "|" & b.TxtBalance.Text)
    End Sub

    <Fact>
    Public Sub AddsItemsRemovesOneAndTakesAPercentDiscount()
        Dim f = Open()
        Ui.Run(Sub()
                   AddItem(f, "ECG")
                   ' "USG ABD" and "CONSULT" are partial names, and each matches a single item.
                   AddItem(f, "USG ABD")
                   AddItem(f, "CONSULT")
                   f.DGW1.CurrentCell = f.DGW1.Rows(1).Cells(2)
                   ' Delete on row 1 removes the USG line. The remaining rows are renumbered 1 and
                   ' 2, and the total becomes ECG 250 + CONSULTATION 300 = 550.
                   Raise(f.DGW1, "OnKeyDown", New KeyEventArgs(Keys.Delete))
               End Sub)
        Assert.Equal("1 ECG,2 CONSULTATION", String.Join(",", f.DGW1.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells(1).Value & " " & r.Cells(2).Value)))
        Assert.Equal("550.00", f.TxtTotal.Text)
        Ui.Run(Sub()
                   f.TxtDiscount.Text = "10"
                   ' Pressing P turns the typed 10 into an amount. The asserted discount is 50,
                   ' not the exact 55 (10% of 550). That gives a grand total of 550 − 50 = 500,
                   ' and with a 200 advance the balance is 500 − 200 = 300.
                   Raise(f.TxtDiscount, "OnKeyPress", New KeyPressEventArgs("P"c))
                   f.txtAdv.Text = "200"
               End Sub)
        Assert.Equal("50|500.00|300.00", f.TxtDiscount.Text & "|" & f.GTotal.Text & "|" & f.TxtBalance.Text)
    End Sub

    <Fact>
    Public Sub AnEmptiedBillShowsNoAmountAndItsKeysAndCellsTakeOddInput()
        Dim f = Open()
        Ui.Run(Sub()
                   ' Escape in the item list before the bill has an item.
                   f.TxtTests.Text = "ECG"
                   Raise(f.TxtTests, "OnKeyUp", New KeyEventArgs(Keys.A))
                   ' Escape in the search grid must not fail while the bill still has no rows.
                   Raise(f.DgwTests, "OnKeyDown", New KeyEventArgs(Keys.Escape))
                   ' An empty discount box must not break the totals when an item is added.
                   f.TxtDiscount.Text = ""
                   AddItem(f, "ECG")
                   f.DGW1.CurrentCell = f.DGW1.Rows(0).Cells(3)
                   f.DGW1.Rows(0).Cells(3).Value = "abc"
                   ' A non-numeric rate is turned into 0.00 at end of edit, and the grand total
                   ' follows it to 0.00.
                   Raise(f.DGW1, "OnCellEndEdit", New DataGridViewCellEventArgs(3, 0))
               End Sub)
        Assert.Equal("0.00|0.00", f.DGW1.Rows(0).Cells(3).Value & "|" & f.GTotal.Text)
        Ui.Run(Sub()
                   f.DGW1.CurrentCell = f.DGW1.Rows(0).Cells(2)
                   Raise(f.DGW1, "OnKeyDown", New KeyEventArgs(Keys.Delete))
                   ' The second Delete hits an empty grid and must not throw. The totals then read
                   ' 0.00.
                   Raise(f.DGW1, "OnKeyDown", New KeyEventArgs(Keys.Delete))
               End Sub)
        Assert.Equal("0|0.00|0.00", f.DGW1.Rows.Count & "|" & f.GTotal.Text & "|" & f.TxtBalance.Text)
    End Sub

    <Fact>
    Public Sub SavesTheBillInTheThreeClinicTablesAndPrintsTheBillAndTestRequest()
        Dim f = Open()
        ' One page counter each for the laser bill and the test request document.
        Dim bill = Pages(f.PrintLaserBill), request = Pages(f.PrintDocument3)
        Ui.Run(Sub()
                   NewBill(f, "GOPAL MENON")
                   AddItem(f, "CONSULT")
                   f.PrnLaser.Checked = True
                   ' A nonzero discount makes the save ask for a reason. The answer given below is
                   ' stored in the bill's Notes column.
                   f.TxtDiscount.Text = "50"
                   f.txtAdv.Text = "400"
                   f.ChkPrint.Checked = True
                   f.chkBill.Checked = True
                   f.chkTestRequest.Checked = True
               End Sub)
        ' Answers the discount-reason prompt. No sticker prompt is expected here, because the
        ' licence values are left as they are.
        Ui.Answer("OLD PATIENT")
        Ui.Run(Sub() f.btnSaveBill.PerformClick())
        Dim shown As String = Ui.TakeMessages()
        Assert.Contains("Enter The Reason for Discount", shown)
        Assert.DoesNotContain("How many Stickers", shown)
        ' ActBillNumber holds the number the save used, so the queries below look up that bill.
        Dim no As String = f.ActBillNumber
        ' Amount is the item total 550 (ECG 250 + CONSULTATION 300) and the discount is 50. Status
        ' stays 0 because the bill is not fully paid.
        Assert.Equal("GOPAL MENON|DR. B MENON|550.00|50.00|0|OLD PATIENT", Convert.ToString(Ui.Scalar("SELECT CONCAT_WS('|', (SELECT NAME FROM customer WHERE cID = b.cID), Doctor, Amount, Discount, Status, Notes) FROM clinic_bill b WHERE BillNo = " & no)))
        Assert.Equal("ECG 250.00 OP,CONSULTATION 300.00 OP", Convert.ToString(Ui.Scalar("SELECT GROUP_CONCAT(CONCAT_WS(' ', Name, Rate, Section) ORDER BY ID) FROM clinic_bill_items WHERE BillNo = " & no)))
        ' The receipt for today records the 400 advance and a balance of 550 − 50 − 400 = 100.
        Assert.Equal("400.00|100.00", Convert.ToString(Ui.Scalar("SELECT CONCAT(Recieved, '|', Balance) FROM clinic_billreceipt WHERE Date = CURDATE() AND BillNo = " & no)))
        Assert.Equal(1, bill())
        Assert.Equal(1, request())
        ' A successful save clears the item grid and moves the shown bill number one past the
        ' saved one.
        Assert.Equal(0, f.DGW1.Rows.Count)
        Assert.Equal(CStr(CLng(no) + 1), f.lblBillNo.Text)
    End Sub

    <Fact>
    Public Sub PrintsTheDoubleRateBillAndTheRawText()
        Dim f = Open()
        Dim rates = Pages(f.PrintBillDoubleRate)
        ' mdiform is a shared default instance, so DoubleRates is saved and restored in Finally;
        ' otherwise later tests would print the double-rate layout.
        Dim doubleRates As String = Ui.Run(Function() MyProject.Forms.mdiform.DoubleRates)
        Try
            Ui.Run(Sub()
                       MyProject.Forms.mdiform.DoubleRates = "yes"
                       NewBill(f, "RAJ DOUBLE")
                       f.ChkPrint.Checked = True
                       f.PrnLaser.Checked = True
                       f.btnSaveBill.PerformClick()
                   End Sub)
        Finally
            Ui.Run(Sub() MyProject.Forms.mdiform.DoubleRates = doubleRates)
        End Try
        ' With DoubleRates "yes" and laser chosen, the double-rate document prints one page.
        Assert.Equal(1, rates())
        Ui.Run(Sub()
                   NewBill(f, "RAJ RAW")
                   ' Without laser, the bill goes out as plain text. It is written to
                   ' ClinicBill.txt in the startup folder, which is read back below.
                   f.PrnLaser.Checked = False
                   f.btnSaveBill.PerformClick()
               End Sub)
        Dim text As String = File.ReadAllText(Path.Combine(Application.StartupPath, "ClinicBill.txt"))
        Assert.Contains(f.ActBillNumber, text)
        ' The raw text shows age and sex in brackets after the name; NewBill set age 40 and left
        ' the sex unchanged.
        Assert.Contains("RAJ RAW (40/Male)", text)
        Assert.Contains("ECG", text)
    End Sub

    <Fact>
    Public Sub AsksForStickersOnlyWhenTheLicenceAllows()
        Dim f = Open()
        Dim m As mdiform = Ui.Run(Function() MyProject.Forms.mdiform)
        ' Both licence values live on the shared mdiform. They are restored in Finally so other
        ' tests keep the default behaviour.
        Dim expired As String = m.LicExpired, features As String = m.Features
        Try
            Ui.Run(Sub()
                       m.LicExpired = "0"
                       ' LicExpired "0" together with Features "3" makes saving ask how many
                       ' stickers to print.
                       m.Features = "3"
                       NewBill(f, "STICKER PATIENT")
                   End Sub)
            ' Answers the sticker prompt with zero.
            Ui.Answer("0")
            Ui.Run(Sub() f.btnSaveBill.PerformClick())
            Assert.Contains("How many Stickers", Ui.TakeMessages())
        Finally
            Ui.Run(Sub()
                       m.LicExpired = expired
                       m.Features = features
                   End Sub)
        End Try
        ' The bill is saved once, whether or not stickers were asked for.
        Assert.Equal(1L, Convert.ToInt64(Ui.Scalar("SELECT COUNT(*) FROM clinic_bill WHERE cID = (SELECT cID FROM customer WHERE NAME = 'STICKER PATIENT')")))
    End Sub

    <Fact>
    Public Sub PrintsTheRegistrationSlipAndBooksThePatientWithADoctor()
        Dim f = Open()
        Dim slip = Pages(f.PrintDocument2)
        Ui.Run(Sub()
                   f.CusName.Text = "SITA RA"
                   Raise(f.CusName, "OnKeyUp", New KeyEventArgs(Keys.A))
                   Raise(f.DataGridView1, "OnCellClick", New DataGridViewCellEventArgs(0, 0))
                   ' Button.PerformClick only clicks a button that can be selected, so the hidden
                   ' button is made visible first.
                   f.BtnQuote.Visible = True
                   f.BtnQuote.PerformClick()
                   ' Booking opens the doctor booking form and carries over the loaded patient's
                   ' ID, name and phone.
                   f.btnBooking.PerformClick()
               End Sub)
        Assert.Equal(1, slip())
        Dim d As frmDrBooking = Ui.Run(Function() Application.OpenForms.OfType(Of frmDrBooking).Single())
        Assert.Equal("940001|SITA RAMAN|5550100941", d.CusID.Text & "|" & d.CusName.Text & "|" & d.txtTel.Text)
    End Sub

    <Fact>
    Public Sub ClinicBillsTakesAPaymentAndMarksTheBillPaid()
        Dim b = OpenBill("940002")
        Assert.Equal("800.00|0.00|800.00", b.TxtTotal.Text & "|" & b.txtAdv.Text & "|" & b.TxtBalance.Text)
        Ui.Run(Sub()
                   ' Typing 800 in the first payment row and ending the edit pays the whole 800
                   ' balance of bill 940002.
                   b.DgPAY.Rows(0).Cells(1).Value = "800"
                   Raise(b.DgPAY, "OnCellEndEdit", New DataGridViewCellEventArgs(1, 0))
               End Sub)
        Assert.Equal("800.00|0.00", b.txtAdv.Text & "|" & b.TxtBalance.Text)
        Ui.Run(Sub() b.BtnSave.PerformClick())
        ' Saving a fully paid bill sets its status to "1" and updates the receipt to 800 received
        ' and 0 balance.
        Assert.Equal("1", Ui.Scalar("SELECT Status FROM clinic_bill WHERE BillNo = 940002"))
        Assert.Equal("800.00|0.00", Convert.ToString(Ui.Scalar("SELECT CONCAT(Recieved, '|', Balance) FROM clinic_billreceipt WHERE BillNo = 940002")))
    End Sub

    <Fact>
    Public Sub ClinicBillsRefusesAnItemOnAnOldBill()
        ' 940001 is the only seeded bill not dated today. Adding an item to it must be refused.
        Dim b = OpenBill("940001")
        Ui.Run(Sub()
                   b.TxtTests.Text = "USG ABD"
                   Raise(b.TxtTests, "OnKeyUp", New KeyEventArgs(Keys.A))
                   Raise(b.TxtTests, "OnKeyDown", New KeyEventArgs(Keys.Enter))
               End Sub)
        Assert.Contains("Cannot Modify Old Bills", Ui.TakeMessages())
        ' The refused item leaves the bill with its two seeded rows.
        Assert.Equal(2, Ui.Run(Function() b.DGW1.Rows.Count))
    End Sub

    <Fact>
    Public Sub ClinicBillsPrintsAndMovesToThePreviousAndNextBill()
        Dim b = OpenBill("940002")
        ' Counts pages of the laser bill printed from the bill details form.
        Dim bill = Pages(b.PrintLaserBill)
        Ui.Run(Sub()
                   ' Clinic Bills draws only the laser bill, whatever DoubleRates says.
                   MyProject.Forms.mdiform.DoubleRates = "yes"
                   b.PrnLaser.Checked = True
                   b.btnPrint.PerformClick()
                   ' This sets DoubleRates back to "no", not to the value it had before the test.
                   MyProject.Forms.mdiform.DoubleRates = "no"
               End Sub)
        Assert.Equal(1, bill())
        ' The raw text goes to winspool.drv, which only Windows has: the printer message, and the program stays up.
        Ui.Run(Sub()
                   b.PrnLaser.Checked = False
                   b.btnPrint.PerformClick()
               End Sub)
        ' The printer error contains "Not Find". The text file is still written before the error,
        ' so its contents can be checked next.
        Assert.Contains("Not Find", Ui.TakeMessages())
        Dim text As String = File.ReadAllText(Path.Combine(Application.StartupPath, "ClinicBill.txt"))
        Assert.Contains("940002", text)
        ' Here the title is joined to the name, and the label's age text is used in the brackets.
        Assert.Contains("Mrs.SITA RAMAN (52Yrs/Female)", text)
        Assert.Contains("USG ABDOMEN", text)
        ' From 940002, Next loads 940003, whose only row is CONSULTATION at 300.
        Ui.Run(Sub() b.BtnNext.PerformClick())
        Assert.Equal("940003|300.00|CONSULTATION", b.TxtBill.Text & "|" & b.TxtTotal.Text & "|" & b.DGW1.Rows(0).Cells(2).Value)
        Ui.Run(Sub()
                   ' Two steps back from 940003 reach 940001 without an error about the bill
                   ' number.
                   b.BtnPre.PerformClick()
                   b.BtnPre.PerformClick()
               End Sub)
        Assert.Equal("940001|500.00", b.TxtBill.Text & "|" & b.TxtTotal.Text)
        Assert.DoesNotContain("Bill Number Incorrect", Ui.TakeMessages())
    End Sub

    <Fact>
    Public Sub ClinicBillsCancelsABillOnlyAfterAYes()
        Dim b = OpenBill("940003")
        ' Answering No to the confirmation must leave the paid status "1" unchanged.
        Ui.Answer(DialogResult.No)
        Ui.Run(Sub() b.btnTRemove.PerformClick())
        Assert.Equal("1", Ui.Scalar("SELECT Status FROM clinic_bill WHERE BillNo = 940003"))
        Ui.Answer(DialogResult.Yes)
        Ui.Run(Sub() b.btnTRemove.PerformClick())
        ' After a Yes the bill is marked "-1", and Save is disabled for the cancelled bill.
        Assert.Equal("-1", Ui.Scalar("SELECT Status FROM clinic_bill WHERE BillNo = 940003"))
        Assert.False(b.BtnSave.Enabled)
    End Sub

    <Fact>
    Public Sub ClinicBillsOpensThePatientForEditingInClinicBilling()
        Dim b = OpenBill("940001")
        Ui.Run(Sub() b.btnEditCustomer.PerformClick())
        Dim f As Clinic_Billing = Ui.Run(Function() Application.OpenForms.OfType(Of Clinic_Billing).Single())
        ' The billing form loads the patient in edit mode, with the three seeded bills in its
        ' history.
        Assert.Equal("940001|SITA RAMAN|&Edit Customer|3", f.CusID.Text & "|" & f.CusName.Text & "|" & f.BtnSave.Text & "|" & f.GrdHistory.Rows.Count)
    End Sub

    <Fact>
    Public Sub ClinicBillsBarcodeIsShownByTheSettingAndAsksForTheStickerCountFromTier3()
        Dim b = OpenBill("940001")
        ' With the default licence values the barcode button is shown but disabled.
        Assert.True(Ui.Run(Function() b.BtnBarcode.Visible And Not b.BtnBarcode.Enabled))
        Ui.Run(Sub() MyProject.Forms.mdiform.Features = "3")
        Try
            ' The bill is reopened because the button's state is set when the form loads. The same
            ' applies after BarcodePrinting changes below.
            b = OpenBill("940001")
            Ui.Answer("0")
            Ui.Run(Sub() b.BtnBarcode.PerformClick())
            Assert.Contains("How many Stickers", Ui.TakeMessages())
            Ui.Run(Sub() MyProject.Forms.mdiform.BarcodePrinting = "no")
            b = OpenBill("940001")
            ' BarcodePrinting "no" hides the button completely.
            Assert.False(Ui.Run(Function() b.BtnBarcode.Visible))
        Finally
            Ui.Run(Sub()
                       ' Restores the shared mdiform to the values this test expects as defaults
                       ' ("1" and "yes"), not to values saved before the test.
                       MyProject.Forms.mdiform.Features = "1"
                       MyProject.Forms.mdiform.BarcodePrinting = "yes"
                   End Sub)
        End Try
    End Sub

End Class
