''' <summary>
''' Reports > Out Sourcing (FrmMultiTests): bills of a lab for a date, their tests from labsoft_out, analyser values,
''' save, approve, PDF and e-mail. Each test uses its own bill numbers and date.
''' </summary>
Public Class OutSourcingTests

    ''' <summary>
    ''' The lab name is used three ways: as the customers' Location, as the item chosen in cboLoc,
    ''' and as the prefix of the saved PDF file names.
    ''' </summary>
    Private Const Lab As String = "CITY REFERENCE LAB"

    Public Sub New()
        ' Nothing is seeded here. Each test adds its own bills with AddBill, using bill numbers
        ' and dates that no other test uses.
        Ui.Start()
    End Sub

    ''' <summary>A patient of the lab with a bill on the day, and two tests of the bill in labsoft_out.</summary>
    Private Shared Sub AddBill(ByVal billNo As Integer, ByVal day As Date, ByVal name As String, Optional ByVal location As String = Lab)
        ' The customer id is set to the bill number. Bill status starts at '0'. Of the two tests,
        ' only HDL has a value: TOTAL CHOLESTEROL is left empty for the save, analyser and approve
        ' tests to fill. A location other than the lab keeps the bill out of the lab's list.
        Ui.Exec("INSERT INTO customer (cID, Title, NAME, AGE, Sex, Location) VALUES (" & billNo & ", 'Mr. ', '" & name & "', 40, 'True', '" & location & "');" &
                "INSERT INTO bill (BillNo, cID, Date, RepDate, Doctor, Tech, Status) VALUES (" & billNo & ", " & billNo & ", '" & day.ToString("yyyy-MM-dd") & " 10:00', '" & day.ToString("yyyy-MM-dd") & " 12:00', 'DR. A KUMAR', '1', '0');" &
                "INSERT INTO labsoft_out.tests (BillNo, TestID, TestName, Section, `Order`, Value, Unit, `Range`, Tech) VALUES " &
                "(" & billNo & ", '417', 'TOTAL CHOLESTEROL', 'BIOCHEMISTRY', 1, '', 'mg/dL', '< 200', '1'), " &
                "(" & billNo & ", '238', 'HDL CHOLESTEROL', 'BIOCHEMISTRY', 2, '45', 'mg/dL', '40 - 60', '1');")
    End Sub

    Private Shared Function OpenByMenu() As FrmMultiTests
        Ui.Run(Sub()
                   ' Any open Out Sourcing windows are closed first, so the Last call below
                   ' returns the one the menu click has just opened. ToList takes a snapshot
                   ' because Close changes MdiChildren.
                   For Each shown As Form In MyProject.Forms.mdiform.MdiChildren.OfType(Of FrmMultiTests).ToList()
                       shown.Close()
                   Next
                   MyProject.Forms.mdiform.OutSourcingToolStripMenuItem.PerformClick()
               End Sub)
        Return Ui.Run(Function() MyProject.Forms.mdiform.MdiChildren.OfType(Of FrmMultiTests).Last())
    End Function

    ''' <summary>Opens Out Sourcing as the menu does and lists the lab's bills of the day.</summary>
    Private Shared Function OpenFor(ByVal day As Date) As FrmMultiTests
        Dim f As FrmMultiTests = OpenByMenu()
        Ui.Run(Sub()
                   ' The date is set before the lab is chosen. The bill list is read only after
                   ' both are set.
                   f.BilledDate.Value = day
                   f.cboLoc.SelectedItem = Lab
               End Sub)
        Return f
    End Function

    Private Shared Sub Check(ByVal f As FrmMultiTests, ParamArray bills As Integer())
        Ui.Run(Sub()
                   For Each b As Integer In bills
                       ' List items look like "700101 | RAVI", so a bill is found by its number
                       ' followed by a space. First throws if the bill is not listed.
                       Dim i As Integer = Enumerable.Range(0, f.lstBills.Items.Count).First(Function(n) f.lstBills.Items(n).ToString.StartsWith(b & " "))
                       f.lstBills.SetItemChecked(i, True)
                       ' Selecting the checked item shows that bill's tests in DGW1.
                       f.lstBills.SelectedIndex = i
                   Next
               End Sub)
    End Sub

    <Fact>
    Public Sub ListsTheLabsBillsOfTheDayAndShowsTheCheckedBillsTests()
        AddBill(700101, #2030-01-10#, "RAVI")
        AddBill(700102, #2030-01-11#, "OTHER DAY")
        ' Of these three bills, only 700101 has both the chosen date and the chosen lab.
        AddBill(700103, #2030-01-10#, "OTHER LAB", "TESTVILLE")
        Dim f As FrmMultiTests = OpenFor(#2030-01-10#)
        Assert.Equal({"700101 | RAVI"}, Ui.Run(Function() f.lstBills.Items.Cast(Of Object).Select(Function(o) o.ToString).ToArray()))
        Check(f, 700101)
        ' Row 0 gives the patient name and the first test. Row 1, cell 3, is HDL's stored value of
        ' 45.
        Assert.Equal({"RAVI", "TOTAL CHOLESTEROL", "45"}, Ui.Run(Function() New String() {f.DGW1.Rows(0).Cells(1).Value, f.DGW1.Rows(0).Cells(2).Value, f.DGW1.Rows(1).Cells(3).Value}))
        Ui.Run(Sub() f.Close())
    End Sub

    <Fact>
    Public Sub GetResultsTakesTheAnalyserValueOfTheTestsCode()
        AddBill(700201, #2030-02-10#, "ANITA")
        ' Two CHOL rows and one row under code '417' are added. The result is 182: the later CHOL
        ' value is used, and the row matching the test ID is not.
        Ui.Exec("INSERT INTO analyzer (BillNo, TestCode, Value) VALUES ('700201', 'CHOL', '150'), ('700201', 'CHOL', '182'), ('700201', '417', '999');")
        Dim f As FrmMultiTests = OpenFor(#2030-02-10#)
        Check(f, 700201)
        Ui.Run(Sub() f.btnGet.PerformClick())
        Assert.Equal("182", Ui.Run(Function() f.DGW1.Rows(0).Cells(3).Value))
        Ui.Run(Sub() f.Close())
    End Sub

    <Fact>
    Public Sub SaveWritesTheEditedValuesBack()
        AddBill(700301, #2030-03-10#, "JOHN")
        Dim f As FrmMultiTests = OpenFor(#2030-03-10#)
        Check(f, 700301)
        Ui.Run(Sub()
                   ' Cell 3 is the value column. The edit reaches labsoft_out.tests, not the main
                   ' tests table.
                   f.DGW1.Rows(0).Cells(3).Value = "190"
                   f.BtnSave.PerformClick()
               End Sub)
        Assert.Contains("Data saved Successfully", Ui.TakeMessages())
        Assert.Equal("190", Ui.Scalar("SELECT Value FROM labsoft_out.tests WHERE BillNo = 700301 AND TestID = '417'"))
        Ui.Run(Sub() f.Close())
    End Sub

    <Fact>
    Public Sub ApproveApprovesEveryCheckedBill()
        AddBill(700401, #2030-04-10#, "FIRST")
        AddBill(700402, #2030-04-10#, "SECOND")
        Dim f As FrmMultiTests = OpenFor(#2030-04-10#)
        Check(f, 700401, 700402)
        Ui.Run(Sub() f.BtnApprove.PerformClick())
        ' Both bills start at status '0'. Approve must set each checked bill to 3, listed in bill
        ' order.
        Assert.Equal("3,3", Ui.Scalar("SELECT group_concat(Status ORDER BY BillNo) FROM bill WHERE BillNo IN (700401, 700402)"))
        Ui.Run(Sub() f.Close())
    End Sub

    ''' <summary>Save PDF writes the file, then hands it to the desktop's opener, which Mono cannot reach here (README).</summary>
    Private Shared Sub SaveAndOpen(ByVal f As FrmMultiTests)
        Dim opened As Exception = Record.Exception(Sub() Ui.Run(Sub() f.btnSavePDF.PerformClick()))
        ' The click may end without an exception. If it throws, the exception must be the opener's
        ' Win32Exception, wrapped by Ui.Run.
        If opened IsNot Nothing Then Assert.IsType(Of ComponentModel.Win32Exception)(opened.InnerException)
    End Sub

    <Fact>
    Public Sub SavesOneBillsPdfWithoutHeaderAndSeveralWithHeader()
        AddBill(700501, #2030-05-10#, "PDF ONE")
        AddBill(700502, #2030-05-10#, "PDF TWO")
        Dim desktop As String = My.Computer.FileSystem.SpecialDirectories.Desktop
        Directory.CreateDirectory(desktop)
        Dim one As String = Path.Combine(desktop, Lab & "_700501_PDF ONE.pdf")
        ' The old file is deleted, so the read below can only succeed on a file written by this
        ' save.
        File.Delete(one)
        Dim f As FrmMultiTests = OpenFor(#2030-05-10#)
        Check(f, 700501)
        ' Yes answers the prompt raised by the first save, which writes a file named after the
        ' lab, the bill and the patient.
        Ui.Answer(DialogResult.Yes)
        SaveAndOpen(f)
        Assert.StartsWith("%PDF", File.ReadAllText(one))
        ' 700501 stays checked, so the second save covers both bills.
        Check(f, 700502)
        Ui.TakeMessages()
        Dim before As Date = Now
        Ui.Answer(DialogResult.No)
        SaveAndOpen(f)
        ' The file for several bills has more underscore-separated parts in its name. Files from
        ' earlier runs are skipped by their write time, with one second of slack, and Single
        ' requires exactly one match.
        Dim several As String = Directory.GetFiles(desktop, Lab & "_*_*_*_*.pdf").Single(Function(p) File.GetLastWriteTime(p) >= before.AddSeconds(-1))
        Assert.StartsWith("%PDF", File.ReadAllText(several))
        Ui.Run(Sub() f.Close())
    End Sub

    <Fact>
    Public Sub SavePdfIsRefusedWithNoLabChosen()
        ' The window is opened without OpenFor, so no lab is chosen.
        Dim f As FrmMultiTests = OpenByMenu()
        Ui.TakeMessages()
        Ui.Run(Sub() f.btnSavePDF.PerformClick())
        Assert.Contains("Please Select a The LAB Name", Ui.TakeMessages())
        Ui.Run(Sub() f.Close())
        ' A bill with no result yet gives no report.
        AddBill(700701, #2030-07-10#, "NO RESULT")
        ' AddBill gives HDL the value 45. Emptying every value leaves this bill without any
        ' result.
        Ui.Exec("UPDATE labsoft_out.tests SET Value = '' WHERE BillNo = 700701")
        f = OpenFor(#2030-07-10#)
        Check(f, 700701)
        Ui.TakeMessages()
        Ui.Answer(DialogResult.Yes)
        Ui.Run(Sub() f.btnSavePDF.PerformClick())
        Assert.Contains("No Results To Save", Ui.TakeMessages())
        Ui.Run(Sub() f.Close())
    End Sub

    <Fact>
    Public Sub EmailsTheReportToTheLabAndLaterSavesGoToTheDesktopAgain()
        AddBill(700601, #2030-06-10#, "MAIL ME")
        ' The lab's Email field holds two addresses separated by a semicolon, and the mail must
        ' name both.
        Ui.Exec("UPDATE labs SET Email = 'citylab@localhost;second@localhost' WHERE Name = '" & Lab & "'")
        Dim mailDir As String = Path.Combine(If(Environment.GetEnvironmentVariable("EASYLAB_RUN"), "/tmp/easylab"), "mail", "new")
        Dim saved As String = Path.Combine(My.Computer.FileSystem.SpecialDirectories.Desktop, Lab & "_700601_MAIL ME.pdf")
        File.Delete(saved)
        ' The mails already present are counted (none if the folder is missing), so exactly one
        ' new mail can be required. The newest file by write time is taken as this one.
        Dim mailsBefore As Integer = If(Directory.Exists(mailDir), Directory.GetFiles(mailDir).Length, 0)
        Dim f As FrmMultiTests = OpenFor(#2030-06-10#)
        Check(f, 700601)
        Ui.Answer(DialogResult.Yes)
        Ui.Run(Sub() f.PDFEmail.PerformClick())
        Dim mail As String = File.ReadAllText(Directory.GetFiles(mailDir).OrderBy(Function(p) File.GetLastWriteTime(p)).Last())
        Assert.Equal(mailsBefore + 1, Directory.GetFiles(mailDir).Length)
        Assert.Contains("citylab@localhost", mail)
        Assert.Contains("second@localhost", mail)
        Assert.Contains(Lab & "_700601_MAIL ME", mail)
        ' Mailing must not leave the PDF in the program folder. The save that follows must still
        ' write the file to the desktop.
        Assert.False(File.Exists(Path.Combine(Application.StartupPath, Lab & "_700601_MAIL ME.pdf")))
        Ui.Answer(DialogResult.Yes)
        SaveAndOpen(f)
        Assert.True(File.Exists(saved))
        Ui.Run(Sub() f.Close())
    End Sub

End Class
