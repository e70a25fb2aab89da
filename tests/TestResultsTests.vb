''' <summary>
''' Test Results (tech) on the seed's masters. RAVI KUMAR has bill 710000 (an earlier HAEMOGLOBIN of 11.0)
''' and bills 710001 and 710003 to 710016, each with the CBC group, HAEMOGLOBIN, the cholesterols, their
''' ratio and a URINE CULTURE on a new page; ASHA DEVI (no phone, no e-mail) has bill 710002.
''' </summary>
Public Class TestResultsTests

    ''' <summary>
    ''' This is the same once-per-run flag as in the statements class. Seed is Shared and Friend, so
    ''' it can be called without an instance of this class.
    ''' </summary>
    Private Shared seeded As Boolean

    Public Sub New()
        Seed()
    End Sub

    Friend Shared Sub Seed()
        Ui.Start()
        If Not seeded Then
            seeded = True
            ' Sex 'True' is the male patient and 'False' the female one, as the label checks in
            ' the first test show. Bills 710000 and 710002 have Status '3' and a HAEMOGLOBIN
            ' value, while the looped bills have Status '0' and no values.
            Ui.Exec("INSERT INTO customer (cID, Title, NAME, AGE, Sex, Phone, Email, Location) VALUES (710001, 'Mr.', 'RAVI KUMAR', 45, 'True', '5550100710', 'ravi@localhost', 'TESTVILLE'), (710002, '', 'ASHA DEVI', 30, 'False', '', '', 'TESTVILLE');" &
                    "INSERT INTO bill (BillNo, cID, Date, RepDate, Doctor, Status) VALUES (710000, 710001, '2024-03-01 09:00', '2024-03-01 09:00', 'DR. A KUMAR', '3'), (710002, 710002, '2024-03-05 10:00', '2024-03-05 10:00', 'DR. A KUMAR', '3');" &
                    "INSERT INTO tests (BillNo, TestID, TestName, Section, `Order`, Value, Unit, `Range`) VALUES (710000, '1', 'HAEMOGLOBIN', 'HAEMATOLOGY', 1, '11.0', 'g/dL', '12.0 - 16.0'), (710002, '1', 'HAEMOGLOBIN', 'HAEMATOLOGY', 1, '13.0', 'g/dL', '12.0 - 16.0');")
            ' 710002 is missing from the list because it is the second patient's bill. Each test
            ' below uses its own bill number, so no test sees another test's saved values or
            ' order.
            For Each no As Integer In {710001, 710003, 710004, 710005, 710006, 710007, 710008, 710009, 710010, 710011, 710012, 710013, 710014, 710015, 710016}

                ' Each bill gets six tests in Order 1 to 6: the CBC group row G1, HAEMOGLOBIN,
                ' total and HDL cholesterol, their ratio (TestID 138) and a culture whose Next is
                ' 'NP'. Only HAEMOGLOBIN carries a method.
                Ui.Exec("INSERT INTO bill (BillNo, cID, Date, RepDate, Doctor, Status) VALUES (" & no & ", 710001, '2024-03-05 09:00', '2024-03-05 09:00', 'DR. A KUMAR', '0');" &
                        "INSERT INTO tests (BillNo, TestID, TestName, Section, `Order`, `Next`, Unit, `Range`, Methord) VALUES " &
                        "(" & no & ", 'G1', 'CBC', 'HAEMATOLOGY', 1, '', '', '', ''), (" & no & ", '1', 'HAEMOGLOBIN', 'HAEMATOLOGY', 2, '', 'g/dL', '12.0 - 16.0', 'Colorimetric')," &
                        "(" & no & ", '417', 'TOTAL CHOLESTEROL', 'BIOCHEMISTRY', 3, '', 'mg/dL', '< 200', ''), (" & no & ", '238', 'HDL CHOLESTEROL', 'BIOCHEMISTRY', 4, '', 'mg/dL', '40 - 60', '')," &
                        "(" & no & ", '138', 'TC / HDL RATIO', 'BIOCHEMISTRY', 5, '', '', '< 5.0', ''), (" & no & ", '2', 'URINE CULTURE', 'MICROBIOLOGY', 6, 'NP', '', '', '');")
            Next
        End If
        Ui.TakeMessages()
    End Sub

    ''' <summary>Opens the sample as the day list does.</summary>
    Friend Shared Function Open(ByVal bill As String) As tech
        ' This always uses the project's default tech instance, so every call returns the same
        ' form, now showing the bill placed in TxtSid.
        Return Ui.Run(Function()
                          MyProject.Forms.tech.TxtSid.Text = bill
                          MyProject.Forms.tech.Show()
                          MyProject.Forms.tech.BringToFront()
                          Return MyProject.Forms.tech
                      End Function)
    End Function

    ''' <summary>Opens the sample's report view, waiting for the preview to count its pages.</summary>
    Friend Shared Function View(ByVal bill As String) As tech
        Dim f = Open(bill)
        Ui.Run(Sub()
                   ' Clearing the label first stops the "Page" text of an earlier view from ending
                   ' the wait below too soon.
                   f.lblPages.Text = ""
                   f.btnPrint.PerformClick()
               End Sub)
        ' The label is polled every 100 ms up to 50 times, about 5 seconds. The function returns
        ' even if no page count appeared, and the caller's assertions then fail on the label.
        For i As Integer = 1 To 50
            If Ui.Run(Function() f.lblPages.Text.StartsWith("Page")) Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Return f
    End Function

    ''' <summary>Runs the action with the licence tier given to this run's database, then puts the seed's tier back.</summary>
    Friend Shared Sub WithTier(ByVal tier As String, ByVal action As Action)
        ' The tier is written straight into the client row, and LoadSettings is run so the open
        ' forms pick up the new Features value.
        Ui.Exec("UPDATE client SET Features = '" & tier & "'")
        Ui.Run(Sub() MyProject.Forms.mdiform.LoadSettings())
        Try
            action()
        Finally
            Ui.Exec("UPDATE client SET Features = '1'")
            Ui.Run(Sub() MyProject.Forms.mdiform.LoadSettings())
        End Try
    End Sub

    Friend Shared Sub Raise(ByVal target As Control, ByVal method As String, ByVal e As EventArgs)
        ' GetMethod is given the exact runtime type of e, so it finds the protected overload
        ' taking that type. For example, OnClick with EventArgs.Empty calls Control.OnClick, which
        ' raises Click.
        target.GetType().GetMethod(method, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance, Nothing, {e.GetType()}, Nothing).Invoke(target, {e})
    End Sub

    Private Shared Function Cell(ByVal f As tech, ByVal row As Integer, ByVal col As Integer) As String
        Return Ui.Run(Function() CStr(f.DGW1.Rows(row).Cells(col).Value))
    End Function

    ''' <summary>Counts the pages the report document prints during the action.</summary>
    Private Shared Function PagesPrinted(ByVal f As tech, ByVal action As Action) As Integer
        Dim pages As Integer = 0
        ' The lambda captures pages, so every PrintPage event raised while the action runs adds
        ' one to the count that is returned.
        Dim count As Drawing.Printing.PrintPageEventHandler = Sub() pages += 1
        Ui.Run(Sub() AddHandler f.PrintDocument1.PrintPage, count)
        Try
            Ui.Run(action)
        Finally
            ' The handler is removed in the Finally so that a failing action leaves no counter
            ' attached to the form's shared print document.
            Ui.Run(Sub() RemoveHandler f.PrintDocument1.PrintPage, count)
        End Try
        Return pages
    End Function

    <Fact>
    Public Sub LoadsASampleAndStepsToTheOthers()
        Dim f = Open("710001")
        ' The label joins name, age and sex in parentheses, then the location. The stored 'True'
        ' shows as Male.
        Assert.Equal("RAVI KUMAR (45/Male) TESTVILLE", Ui.Run(Function() f.lblName.Text))
        Assert.Equal(#3/5/2024 9:00:00 AM#, Ui.Run(Function() f.BilledDate.Value))
        ' There is one row per seeded test, and row 0, the CBC group row, is coloured
        ' DarkSeaGreen.
        Assert.Equal(6, Ui.Run(Function() f.DGW1.Rows.Count))
        Assert.Equal(Color.DarkSeaGreen, Ui.Run(Function() f.DGW1.Rows(0).DefaultCellStyle.BackColor))
        ' Row 5 is the culture. It has no stored value, yet it must show the "No growth" text once
        ' loaded.
        Assert.Equal("No growth after 48 hours", Cell(f, 5, 2))
        ' BtnPre moves to 710000, the same patient's earlier bill, whose only row holds 11.0.
        Ui.Run(Sub() f.BtnPre.PerformClick())
        Assert.Equal("11.0", Cell(f, 0, 2))
        Ui.Run(Sub() f.BtnNext.PerformClick())
        ' Two steps forward go 710000, then 710001, then 710002, the second patient's bill.
        Ui.Run(Sub() f.BtnNext.PerformClick())
        Assert.Equal("ASHA DEVI (30/Female) TESTVILLE", Ui.Run(Function() f.lblName.Text))
    End Sub

    <Fact>
    Public Sub SavesTheResultsAndRatioAfterTheAbnormalPrompts()
        Dim f = Open("710003")
        Ui.Run(Sub()
                   ' HAEMOGLOBIN 10.5 is below its 12.0 limit and total cholesterol 250 is above
                   ' 200, while HDL is 50. The culture row is emptied so that the save lists it as
                   ' having no value.
                   f.DGW1.Rows(1).Cells(2).Value = "10.5"
                   f.DGW1.Rows(2).Cells(2).Value = "250"
                   f.DGW1.Rows(3).Cells(2).Value = "50"
                   f.DGW1.Rows(5).Cells(2).Value = ""
                   f.BtnCalc.PerformClick()
               End Sub)
        ' BtnCalc fills the ratio row: 250 / 50 = 5.0.
        Assert.Equal("5.0", Cell(f, 4, 2))
        Ui.Answer(DialogResult.No)
        Ui.Run(Sub() f.BtnSave.PerformClick())
        Assert.Contains("HAEMOGLOBIN = 10.5 is Very Low", Ui.TakeMessages())
        ' Answering No to the abnormal prompt stops the save: the value is still empty and the
        ' bill status stays 0.
        Assert.Equal("|0", Ui.Scalar("SELECT CONCAT(t.Value, '|', b.Status) FROM tests t JOIN bill b ON b.BillNo = t.BillNo WHERE t.BillNo = 710003 AND t.TestID = '1'"))
        ' Two Yes answers accept both abnormal prompts, the low haemoglobin and the high
        ' cholesterol.
        Ui.Answer(DialogResult.Yes, DialogResult.Yes)
        Ui.Run(Sub() f.BtnSave.PerformClick())
        Dim messages As String = Ui.TakeMessages()
        Assert.Contains("TOTAL CHOLESTEROL = 250 is Very High", messages)
        Assert.Contains("Have No Values :" & vbCrLf & "URINE CULTURE", messages)
        ' After the save, HAEMOGLOBIN holds 10.5 with Next 'Bold', the ratio row holds 5.0 and the
        ' bill status is 2.
        Assert.Equal("10.5|Bold|5.0|2", Ui.Scalar("SELECT CONCAT(t.Value, '|', t.Next, '|', r.Value, '|', b.Status) FROM tests t JOIN tests r ON r.BillNo = t.BillNo AND r.TestID = '138' JOIN bill b ON b.BillNo = t.BillNo WHERE t.BillNo = 710003 AND t.TestID = '1'"))
        ' A low limit with no male part still checks a female patient.
        Ui.Exec("UPDATE testdetails SET LowValue = '0|14' WHERE TestID = 1")
        ' The Finally restores LowValue '12' so that later tests read the original limit even if
        ' the assertion fails.
        Try
            Dim asha = Open("710002")
            Ui.Answer(DialogResult.No)
            Ui.Run(Sub() asha.BtnSave.PerformClick())
            ' The second patient's value of 13.0 is below 14, the limit after the pipe, so it must
            ' be flagged Very Low.
            Assert.Contains("HAEMOGLOBIN = 13.0 is Very Low", Ui.TakeMessages())
        Finally
            Ui.Exec("UPDATE testdetails SET LowValue = '12' WHERE TestID = 1")
        End Try
    End Sub

    <Fact>
    Public Sub ShowsTheHistoryOfAValue()
        ' The history list is checked with the client tier set to '3'.
        WithTier("3", Sub()
                          Dim f = Open("710001")
                          Ui.Run(Sub()
                                     f.DGW1.CurrentCell = f.DGW1.Rows(1).Cells(1)
                                     ' The current cell moves from the name column to the value
                                     ' column of row 1, HAEMOGLOBIN, and that move must make
                                     ' LstHistory visible.
                                     f.DGW1.CurrentCell = f.DGW1.Rows(1).Cells(2)
                                 End Sub)
                          Assert.True(Ui.Run(Function() f.LstHistory.Visible))
                          ' The items are joined and split again so that Single requires exactly
                          ' one item ending in "Value = 11.0", the earlier result, and that item
                          ' must name bill 710000.
                          Assert.Contains("710000 - ", Ui.Run(Function() String.Join("|", f.LstHistory.Items.Cast(Of String)).Split("|").Single(Function(i) i.EndsWith("Value = 11.0"))))

                      End Sub)
    End Sub

    <Fact>
    Public Sub ASignatoryWithoutASignatureShowsNoEarlierOne()
        Dim png As New IO.MemoryStream()
        Using sign As New Bitmap(4, 4)
            sign.Save(png, Imaging.ImageFormat.Png)
        End Using
        ' The 4x4 PNG is written as an x'...' hex literal, since BitConverter puts dashes between
        ' bytes and they are stripped. One login gets this image and the other gets NULL, and each
        ' bill's Tech field holds one of the two login IDs.
        Ui.Exec("INSERT INTO login (ID, User, UserName, Signature) VALUES (710031, 'signs', 'SIGNS', x'" & BitConverter.ToString(png.ToArray()).Replace("-", "") & "'), (710032, 'signsnot', 'SIGNS NOT', NULL);" &
                "INSERT INTO bill (BillNo, cID, Date, RepDate, Status, Tech) VALUES (710031, 710001, '2024-03-06 09:00', '2024-03-06 09:00', '3', '710031'), (710032, 710001, '2024-03-06 09:00', '2024-03-06 09:00', '3', '710032');" &
                "INSERT INTO tests (BillNo, TestID, TestName, Section, `Order`, Value) VALUES (710031, '1', 'HAEMOGLOBIN', 'HAEMATOLOGY', 1, '13.0'), (710032, '1', 'HAEMOGLOBIN', 'HAEMATOLOGY', 1, '13.0');")
        ' LeftSignature is private, so it is read by reflection from the form instance.
        Dim signature = GetType(tech).GetField("LeftSignature", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Dim f = View("710031")
        Assert.NotNull(Ui.Run(Function() signature.GetValue(f)))
        ' View reuses the same tech form, so f still refers to it. The field must be Nothing after
        ' the unsigned bill loads, rather than keeping the image from 710031.
        View("710032")
        Assert.Null(Ui.Run(Function() signature.GetValue(f)))
        ' Removing these rows keeps later tests working on the seeded bills alone.
        Ui.Exec("DELETE FROM tests WHERE BillNo IN (710031, 710032); DELETE FROM bill WHERE BillNo IN (710031, 710032); DELETE FROM login WHERE ID IN (710031, 710032);")
    End Sub

    <Fact>
    Public Sub MovesRowsUpAndDownAndSavesTheOrder()
        Dim f = Open("710004")
        Ui.Run(Sub()
                   ' Row 3 is HDL CHOLESTEROL. BtnUp must move it to index 2, and BtnDown must
                   ' move it back to 3.
                   f.DGW1.CurrentCell = f.DGW1.Rows(3).Cells(1)
                   f.BtnUp.PerformClick()
               End Sub)
        Assert.Equal("HDL CHOLESTEROL", Cell(f, 2, 1))
        Ui.Run(Sub() f.BtnDown.PerformClick())
        Assert.Equal("HDL CHOLESTEROL", Cell(f, 3, 1))
        Ui.Run(Sub()
                   f.BtnUp.PerformClick()
                   f.BtnSave.PerformClick()
               End Sub)
        ' LIMIT 2, 1 skips the first two rows ordered by `Order` and takes the third, where the
        ' moved test must now be saved.
        Assert.Equal("HDL CHOLESTEROL", Ui.Scalar("SELECT TestName FROM tests WHERE BillNo = 710004 ORDER BY `Order` LIMIT 2, 1"))
    End Sub

    <Fact>
    Public Sub ViewsThePagesAndPrintsAllAndOnePage()
        Ui.Exec("UPDATE bill SET Status = '3' WHERE BillNo = 710005")
        Dim f = View("710005")

        Assert.True(Ui.Run(Function() f.Panel1.Visible))
        ' The preview must open on the first of two pages, and Button5 must step it to the second.
        Assert.Equal("Page 1 of 2 Pages", Ui.Run(Function() f.lblPages.Text))
        Ui.Run(Sub() f.Button5.PerformClick())
        Assert.Equal("Page 2 of 2 Pages", Ui.Run(Function() f.lblPages.Text))
        ' Button2 must print only the page on view, so one page is printed. StartPage stays 1, the
        ' zero-based index of page 2.
        Assert.Equal(1, PagesPrinted(f, Sub() f.Button2.PerformClick()))
        Assert.Equal(1, Ui.Run(Function() f.PrintPreviewControl1.StartPage))
        Ui.Run(Sub() f.Button4.PerformClick())
        Assert.Equal("Page 1 of 2 Pages", Ui.Run(Function() f.lblPages.Text))
        ' Button4 returns to page 1, and Button3 must print the whole report, both pages.
        Assert.Equal(2, PagesPrinted(f, Sub() f.Button3.PerformClick()))
        Assert.Equal("", Ui.TakeMessages())
        Ui.Run(Sub() f.Button6.PerformClick())
    End Sub

    <Fact>
    Public Sub ViewsACultureWhoseGroupIsGoneFromTheMasters()
        ' The culture uses group TestID G40. The test only requires the preview to reach a page
        ' count.
        Ui.Exec("INSERT INTO bill (BillNo, cID, Date, RepDate, Doctor, Status) VALUES (710090, 710001, '2024-03-05 09:00', '2024-03-05 09:00', 'DR. A KUMAR', '3');" &
                "INSERT INTO tests (BillNo, TestID, TestName, Section, `Order`, Value) VALUES (710090, 'G40', 'URINE CULTURE', 'MICROBIOLOGY', 1, ''), (710090, '5', 'ORGANISM', 'MICROBIOLOGY', 2, 'E. COLI'), (710090, '6', 'COLONY COUNT', 'MICROBIOLOGY', 3, '');")
        Dim f = View("710090")
        Assert.StartsWith("Page 1", Ui.Run(Function() f.lblPages.Text))
        Ui.Run(Sub() f.Button6.PerformClick())
    End Sub

    <Fact>
    Public Sub ApprovesWithTheReportDateAndABackupPdf()
        Dim folder As String = Path.Combine(Path.GetTempPath(), "easylab-backup")
        ' The bill starts at Status '2' so that BtnApprove has a report to approve.
        Ui.Exec("UPDATE bill SET Status = '2' WHERE BillNo = 710006")
        ' The backup is switched on into a temp folder, and the Finally puts back "no" and
        ' "desktop" so other tests keep the default settings.
        Ui.Run(Sub()
                   MyProject.Forms.mdiform.PdfBackup = "yes"
                   MyProject.Forms.mdiform.PDFFolder = folder
               End Sub)
        Try
            Dim f = View("710006")
            Ui.Run(Sub() f.BtnApprove.PerformClick())
            ' Approval must set the status to 3 and the report date to today.
            Assert.Equal("3|" & Date.Today.ToString("yyyy-MM-dd"), Ui.Scalar("SELECT CONCAT(Status, '|', DATE(RepDate)) FROM bill WHERE BillNo = 710006"))
            Assert.Equal("Approved", Ui.Run(Function() f.BtnApprove.Text))
            ' The backup folder is the bill date in dd-MMM-yyyy form, and the file name is title,
            ' name and bill number.
            Assert.True(File.Exists(folder & "\05-Mar-2024\Mr. RAVI KUMAR_710006.pdf"))
        Finally
            Ui.Run(Sub()
                       MyProject.Forms.mdiform.PdfBackup = "no"
                       MyProject.Forms.mdiform.PDFFolder = "desktop"
                   End Sub)
        End Try
    End Sub

    <Fact>
    Public Sub ExportsThePdfWhereTheTierAllows()
        Ui.Exec("UPDATE bill SET Status = '3' WHERE BillNo = 710007")
        Dim f = View("710007")
        Ui.Run(Sub() f.Button7.PerformClick())
        ' Under the seed tier '1', Button7 must be refused with FEATURE NOT ACTIVATED.
        Assert.Contains("FEATURE NOT ACTIVATED", Ui.TakeMessages())
        Dim desktop As String = Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory)
        ' The desktop folder is created so that the export has a place to write to.
        Directory.CreateDirectory(desktop)
        WithTier("3", Sub()
                          ' Yes to the prompt chooses the PDF export.
                          Ui.Answer(DialogResult.Yes)
                          Ui.Run(Sub() f.Button7.PerformClick())
                          Assert.Contains("PDF File Saved to desktop", Ui.TakeMessages())
                          Assert.True(File.Exists(desktop & "\Mr. RAVI KUMAR_710007.pdf"))
                          ' Without the Win7 setting the report goes through the print dialog to the printer.
                          Ui.Run(Sub() easyLAB1.My.MySettings.Default.Win7 = False)
                          Try
                              ' No declines the PDF and OK accepts the print dialog, so both pages
                              ' of the report must reach PrintPage.
                              Ui.Answer(DialogResult.No, DialogResult.OK)
                              Assert.Equal(2, PagesPrinted(f, Sub() f.Button7.PerformClick()))
                          Finally
                              Ui.Run(Sub() easyLAB1.My.MySettings.Default.Win7 = True)
                          End Try
                      End Sub)
    End Sub

    <Fact>
    Public Sub PrintsTheEnvelope()
        Dim f = Open("710008")
        Dim printed As String = ""
        Ui.Run(Sub()
                   ' The handler records the paper name and orientation of the printed page, and
                   ' the assertion needs Landscape to be True.
                   AddHandler f.PrintDocument2.PrintPage, Sub(s, e) printed = e.PageSettings.PaperSize.PaperName & "|" & e.PageSettings.Landscape
                   ' Raise calls the protected OnClick of the envelope control, which raises its
                   ' Click handler.
                   Raise(f.PrnEnvelop, "OnClick", EventArgs.Empty)
               End Sub)
        Assert.EndsWith("|True", printed)
    End Sub

End Class
