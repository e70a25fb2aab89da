''' <summary>
''' Test Results' messaging and side forms: e-mail, upload, SMS, WhatsApp, culture results, history and CBC,
''' on the bills of TestResultsTests. Mail, SMS and upload go to the local stand-ins, whose files are read back.
''' </summary>
Public Class MessagingTests

    ''' <summary>
    ''' Mail files, sms.log and upload.log are all read under this folder, taken from EASYLAB_RUN
    ''' when that variable is set. The files keep lines from earlier tests and runs, so the
    ''' assertions look for their own text rather than for exact contents.
    ''' </summary>
    Private Shared ReadOnly RunDir As String = If(Environment.GetEnvironmentVariable("EASYLAB_RUN"), "/tmp/easylab")

    ''' <summary>
    ''' xUnit builds a new instance for every test, so Seed runs before each one.
    ''' </summary>
    Public Sub New()
        TestResultsTests.Seed()
        ' The messages taken here are discarded, so that the message assertions in a test see only
        ' what that test produced.
        Ui.TakeMessages()
    End Sub

    ''' <summary>The report view of an approved (or other status) bill, with the SMS and upload buttons shown.</summary>
    Private Shared Function ViewWithSms(ByVal bill As String, ByVal status As String) As tech
        ' The status is written before the view is opened, so the view loads the bill with it. The
        ' tests here use 3, 6 and 9, and each of these shows different buttons or refusals.
        Ui.Exec("UPDATE bill SET Status = '" & status & "' WHERE BillNo = " & bill)
        Ui.Run(Sub()
                   ' Every open report view is closed first, so View builds a fresh one for this
                   ' bill instead of reusing one left by another test. ToList takes a snapshot
                   ' because Close changes OpenForms during the loop.
                   For Each f As tech In Application.OpenForms.OfType(Of tech).ToList()
                       f.Close()
                   Next
                   ' The flag is set on the main form before the view is created, so the new view
                   ' starts with the SMS and upload buttons.
                   MyProject.Forms.mdiform.SMSUpload = "yes"
               End Sub)
        Return TestResultsTests.View(bill)
    End Function

    ''' <summary>Clicks the button (the clinic form keeps its thank-you button hidden), then reads and closes the SMS window it opened.</summary>
    Private Shared Function Sms(ByVal button As Button) As String
        Return Ui.Run(Function()
                          ' OnClick is invoked directly because PerformClick does nothing on a
                          ' button that is hidden or disabled.
                          TestResultsTests.Raise(button, "OnClick", EventArgs.Empty)
                          ' The status label is read before Close. Its text is either a "SMS Sent
                          ' to …" line or a refusal such as the no-phone message.
                          Dim text As String = MyProject.Forms.SMSStatus.LblStatus.Text
                          MyProject.Forms.SMSStatus.Close()
                          Return text
                      End Function)
    End Function

    Private Shared Function SmsLog() As String
        ' The whole log is returned, and callers only test Contains, so lines written by other
        ' tests do no harm.
        Return File.ReadAllText(Path.Combine(RunDir, "sms.log"))
    End Function

    <Fact>
    Public Sub EmailsTheReportToThePatientAndTheDoctor()
        TestResultsTests.WithTier("3", Sub()
                                           Dim f = ViewWithSms("710010", "3")
                                           Ui.Run(Sub() f.BtnEmail.PerformClick())
                                           ' The Yes is queued before the doctor's e-mail click,
                                           ' so it answers the question that click raises.
                                           Ui.Answer(DialogResult.Yes)
                                           Ui.Run(Sub() f.btnDrEmail.PerformClick())
                                           ' A doctor with no address stops that e-mail, and the patient's still goes.
                                           Ui.Exec("INSERT INTO doctors (Name) VALUES ('DR. NO MAIL');" &
                                                   "INSERT INTO bill (BillNo, cID, Date, RepDate, Doctor) VALUES (710033, 710001, '2024-03-06 09:00', '2024-03-06 09:00', 'DR. NO MAIL');" &
                                                   "INSERT INTO tests (BillNo, TestID, TestName, Section, `Order`, Value) VALUES (710033, '1', 'HAEMOGLOBIN', 'HAEMATOLOGY', 1, '13.0');")
                                           ' Bill 710033 names the doctor inserted above, who has
                                           ' no e-mail address, so only the patient's mail can be
                                           ' sent for it.
                                           Dim g = ViewWithSms("710033", "3")
                                           Ui.Run(Sub() g.btnDrEmail.PerformClick())
                                           Ui.Run(Sub() g.BtnEmail.PerformClick())
                                       End Sub)
        ' None of the messages shown during the test may mention an exception.
        Assert.DoesNotContain("Exception", Ui.TakeMessages())
        ' The mail folder holds mails from every run, so only the mails carrying this bill's
        ' report name are kept for the checks below.
        Dim mails = Directory.GetFiles(Path.Combine(RunDir, "mail", "new")).Select(Function(m) File.ReadAllText(m)).Where(Function(m) m.Contains("Mr. RAVI KUMAR_Report_710010")).ToList()
        Assert.Contains(mails, Function(m) m.Contains("To: ravi@localhost") AndAlso m.Contains("Mr. RAVI KUMAR_710010.pdf"))
        Assert.Contains(mails, Function(m) m.Contains("To: doctor@localhost"))
        Assert.Contains(Directory.GetFiles(Path.Combine(RunDir, "mail", "new")).Select(Function(m) File.ReadAllText(m)), Function(m) m.Contains("Mr. RAVI KUMAR_Report_710033") AndAlso m.Contains("To: ravi@localhost"))
        ' After sending, the PDF attachment must not be left behind in My Documents.
        Assert.False(File.Exists(easyLAB1.My.MyProject.Computer.FileSystem.SpecialDirectories.MyDocuments & "\Mr. RAVI KUMAR_710010.pdf"))
        ' The extra doctor and bill are removed, so a later run can insert them again without key
        ' clashes.
        Ui.Exec("DELETE FROM tests WHERE BillNo = 710033; DELETE FROM bill WHERE BillNo = 710033; DELETE FROM doctors WHERE Name = 'DR. NO MAIL';")
    End Sub

    <Fact>
    Public Sub EmailWithoutAnAddressIsRefused()
        TestResultsTests.WithTier("3", Sub()
                                           Dim f = ViewWithSms("710002", "3")
                                           Ui.Run(Sub() f.BtnEmail.PerformClick())
                                       End Sub)
        ' Bill 710002 has no e-mail address, so the click only shows this message.
        Assert.Contains("No Email ID To Send", Ui.TakeMessages())
    End Sub

    <Fact>
    Public Sub UploadIsRefusedAndLeavesTheStatus()
        Dim f = ViewWithSms("710011", "6")
        Ui.Run(Sub() f.BtnUpload.PerformClick())
        ' Status 6 makes the upload refuse. The next check shows that the refusal does not change
        ' the bill.
        Assert.Contains("Your Online Subscription Expired !!!", Ui.TakeMessages())
        Assert.Equal("6", Ui.Scalar("SELECT Status FROM bill WHERE BillNo = 710011"))
        ' The attempt is still logged: the last upload line begins with that id and a tab.
        Assert.StartsWith("lab01" & vbTab, File.ReadAllLines(Path.Combine(RunDir, "upload.log")).Last())
    End Sub

    <Fact>
    Public Sub ViewOnlineIsShownBesideUploadAndOpensTheReportsLink()
        Dim f = ViewWithSms("710012", "9")
        ' Non-short-circuit And is used, so every condition is evaluated. The two buttons must not
        ' overlap.
        Assert.True(Ui.Run(Function() f.BtnOnline.Visible And f.BtnOnline.Enabled And f.BtnUpload.Visible And Not f.BtnOnline.Bounds.IntersectsWith(f.BtnUpload.Bounds)))
        ' Ui.Run wraps an exception thrown on the UI thread, so the opener's Win32Exception is
        ' expected as the InnerException.
        Dim opened As Exception = Record.Exception(Sub() Ui.Run(Sub() f.BtnOnline.PerformClick()))
        ' The link is handed to the desktop's opener, which Mono cannot reach here (README).
        Assert.IsType(Of ComponentModel.Win32Exception)(opened.InnerException)
    End Sub

    <Fact>
    Public Sub SendsTheLinkAlertAndResultSms()
        TestResultsTests.WithTier("3", Sub()
                                           Dim f = ViewWithSms("710012", "9")
                                           Assert.StartsWith("SMS Sent to 5550100710", Sms(f.btnSmsLink))
                                           Assert.StartsWith("SMS Sent to 5550100710", Sms(f.BtnSms))
                                           ' The view is reopened with status 6 to reach the
                                           ' result SMS button.
                                           f = ViewWithSms("710012", "6")
                                           Ui.Run(Sub()
                                                      ' The value of row 1 is changed, and that cell is
                                                      ' made current, because the result SMS sends the
                                                      ' current row's test. The log check below expects
                                                      ' "HAEMOGLOBIN value is : 12.5 g/dL".
                                                      f.DGW1.Rows(1).Cells(2).Value = "12.5"
                                                      f.DGW1.CurrentCell = f.DGW1.Rows(1).Cells(2)
                                                  End Sub)
                                           Assert.StartsWith("SMS Sent to 5550100710", Sms(f.BtnSMSResult))
                                       End Sub)
        Dim log As String = SmsLog()
        ' Log lines are tab-separated: number, sender, then text.
        Assert.Contains("5550100710" & vbTab & "EASYLB" & vbTab & "Dear RAVI KUMAR, Your Test Report is Ready. View it at http://127.0.0.1:8081/", log)
        Assert.Contains("Dear RAVI KUMAR, Your Test Report of Bill No 710012 is Ready.", log)
        Assert.Contains("Dear RAVI KUMAR, HAEMOGLOBIN value is : " & vbCrLf & "12.5 g/dL", log)
    End Sub

    <Fact>
    Public Sub SendsTheThankYouSmsOfAClinicBill()
        Ui.Exec("INSERT INTO clinic_bill (BillNo, cID, Date, Doctor, Status) VALUES (710020, 710001, '2024-03-05 11:00', 'DR. B MENON', '1')")
        Dim text As String = Ui.Run(Function()
                                        ' The clinic form is shown as an MDI child of the main
                                        ' form before the bill number is typed and the form is
                                        ' activated.
                                        MyProject.Forms.Clinic_Billdetails.MdiParent = MyProject.Forms.mdiform
                                        MyProject.Forms.Clinic_Billdetails.Show()
                                        MyProject.Forms.Clinic_Billdetails.TxtBill.Text = "710020"
                                        MyProject.Forms.Clinic_Billdetails.Activate()
                                        ' Button1 is hidden on this form, which is why Sms raises
                                        ' OnClick rather than clicking it.
                                        Dim sent As String = Sms(MyProject.Forms.Clinic_Billdetails.Button1)
                                        MyProject.Forms.Clinic_Billdetails.Hide()
                                        Return sent

                                    End Function)
        Assert.StartsWith("SMS Sent to 5550100710", text)
        Assert.Contains("Thank You For Visiting EASYLAB DIAGNOSTIC LABORATORY. Your Bill No is 710020.", SmsLog())
    End Sub

    <Fact>
    Public Sub SmsWithoutAPhoneIsNotSent()
        TestResultsTests.WithTier("3", Sub()
                                           Dim f = ViewWithSms("710002", "3")
                                           Assert.Equal("No Phone Number Found For Bill No 710002. SMS Not Sent.", Sms(f.BtnSms))
                                       End Sub)
    End Sub

    <Fact>
    Public Sub WhatsAppRefusesAWrongNumberAndSavesThePdfForTheRightOne()
        Dim desktop As String = Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory)
        ' The desktop folder may not exist in the test environment, and the PDF is saved there.
        Directory.CreateDirectory(desktop)
        Dim f = ViewWithSms("710013", "3")
        ' The queued text answers the number prompt. "12345" is refused, while the ten-digit
        ' number that follows is accepted.
        Ui.Answer("12345")
        Ui.Run(Sub() f.btnWhatsapp.PerformClick())
        Assert.Contains("Phone Number Incorrect", Ui.TakeMessages())
        Ui.Answer("5550100710")
        Ui.Run(Sub() f.btnWhatsapp.PerformClick())
        Assert.Contains("PDF File Saved to desktop", Ui.TakeMessages())
        Assert.True(File.Exists(desktop & "\Mr. RAVI KUMAR_710013.pdf"))
    End Sub

    <Fact>
    Public Sub EntersACultureResultForTheReport()
        Dim f = TestResultsTests.Open("710014")
        Ui.Run(Sub()
                   f.btnOther.PerformClick()
                   Dim culture As OtherTests = MyProject.Forms.OtherTests
                   ' A growth result and an antibiotic mark are entered in the first row of each
                   ' grid. After saving, the report row carries both values, with the antibiotic
                   ' shown as "Sensitive : AMIKACIN".
                   culture.DGW1.Rows(0).Cells(2).Value = "Growth of E. coli"
                   culture.DgwAnti.Rows(0).Cells(1).Value = "HS"
                   culture.BtnSave.PerformClick()
                   culture.Close()
               End Sub)
        Assert.Contains("Culture Results Saved", Ui.TakeMessages())
        ' Row 5 of the report grid is the culture test. Cell 2 holds the result and cell 8 holds
        ' the sensitivity text.
        Assert.Equal("Growth of E. coli|Sensitive : AMIKACIN", Ui.Run(Function() f.DGW1.Rows(5).Cells(2).Value & "|" & f.DGW1.Rows(5).Cells(8).Value))
    End Sub

    <Fact>
    Public Sub ShowsThePatientsHistory()
        Dim f = TestResultsTests.Open("710001")
        Dim rows As String = Ui.Run(Function()
                                        f.btnHistory.PerformClick()
                                        Dim history As frmHistory = MyProject.Forms.frmHistory
                                        ' Each history row is flattened into a string of cells 0,
                                        ' 2 and 3, which are the bill, the test and the value, so
                                        ' the earlier bill 710000 can be matched by its text.
                                        Return history.LblCid.Text & "|" & String.Join("|", history.DGW1.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells(0).Value & " " & r.Cells(2).Value & " " & r.Cells(3).Value))
                                    End Function)
        Assert.StartsWith("710001|", rows)
        Assert.Contains("|710000 HAEMOGLOBIN 11.0", rows)
    End Sub

    <Fact>
    Public Sub TakesTheCbcValuesFromTheAnalyser()
        ' Sample ids 71 and 72 map to bills 710015 and 710016, and the analyser tests are keyed by
        ' sample id. The test name is inserted with its trailing space, exactly as it is matched.
        Ui.Exec("INSERT INTO h360.sample (id, sid) VALUES (71, '710015'), (72, '710016'); INSERT INTO h360.tests (Sid, TestName, Value) VALUES (71, 'HGB ', '12.8'), (72, 'HGB ', '14.1')")
        Dim f = TestResultsTests.Open("710015")
        ' With AutoCBC as it is set by default, the click writes the analyser value straight into
        ' the HAEMOGLOBIN row.
        Ui.Run(Sub() f.BtnCBC.PerformClick())
        Assert.Equal("12.8", Ui.Run(Function() f.DGW1.Rows(1).Cells(2).Value))
        Ui.Run(Sub()
                   ' With AutoCBC "yes", the click opens FrmCBC, and only its Save fills the grid
                   ' and the tests table. The flag is set back to "no" afterwards.
                   MyProject.Forms.mdiform.AutoCBC = "yes"
                   f.TxtSid.Text = "710016"
                   f.BtnCBC.PerformClick()
                   MyProject.Forms.FrmCBC.BtnSave.PerformClick()
                   MyProject.Forms.mdiform.AutoCBC = "no"
               End Sub)
        Assert.Equal("14.1", Ui.Run(Function() f.DGW1.Rows(1).Cells(2).Value))
        Assert.Equal("14.1", Ui.Scalar("SELECT Value FROM tests WHERE BillNo = 710016 AND TestID = '1'"))
    End Sub

End Class
