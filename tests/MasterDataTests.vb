''' <summary>
''' The master-data forms, each opened from its menu: users, clinic items, culture tests, antibiotics, lab rates,
''' customer data and the custom query. File dialogs are answered with the path typed into their file name box.
''' </summary>
Public Class MasterDataTests

    Public Sub New()
        Ui.Start()
    End Sub

    Private Shared Function Open(Of T As Form)(ByVal menu As Func(Of mdiform, ToolStripMenuItem)) As T
        Ui.Run(Sub()
                   ' Any form of T already open is closed first, so Last below returns the one the
                   ' menu click opens. ToList copies the list before closing changes MdiChildren.
                   For Each shown As Form In MyProject.Forms.mdiform.MdiChildren.OfType(Of T).ToList()
                       shown.Close()
                   Next
                   menu(MyProject.Forms.mdiform).PerformClick()
               End Sub)
        ' Last throws when the menu opened no MDI child of T.
        Return Ui.Run(Function() MyProject.Forms.mdiform.MdiChildren.OfType(Of T).Last())
    End Function

    Private Shared Function TempFile(ByVal name As String) As String
        ' All files go in one easylab-tests folder under temp. An old file is deleted, so checks
        ' see only this run's output.
        Dim p As String = Path.Combine(Path.GetTempPath(), "easylab-tests", name)
        Directory.CreateDirectory(Path.GetDirectoryName(p))
        If File.Exists(p) Then File.Delete(p)
        Return p
    End Function

    Private Shared Sub SelectRow(ByVal grid As DataGridView, ByVal column As Integer, ByVal text As String)
        ' First throws if no row has the text, and Convert.ToString turns Nothing and DBNull into
        ' "". Setting CurrentCell also moves CurrentRow, which the tests then edit through.
        grid.CurrentCell = grid.Rows.Cast(Of DataGridViewRow).First(Function(r) Convert.ToString(r.Cells(column).Value) = text).Cells(column)
    End Sub

    ''' <summary>Manage Users is behind the licence tier: the run's database gets tier 2 for the time it is opened.</summary>
    Private Shared Function OpenUsers() As FrmUsers
        ' Under tier '2' the UserAdmin menu opens FrmUsers.
        Ui.Exec("UPDATE client SET Features = '2'")
        Ui.Run(Sub() MyProject.Forms.mdiform.LoadSettings())
        Try
            Return Open(Of FrmUsers)(Function(m) m.UserAdmin)
        Finally
            ' Finally runs after Open has returned the form, so the form stays open once the
            ' window is back at tier '1'.
            Ui.Exec("UPDATE client SET Features = '1'")
            Ui.Run(Sub() MyProject.Forms.mdiform.LoadSettings())
        End Try
    End Function

    <Fact>
    Public Sub UsersAddChangePasswordEditAndSave()
        Dim f As FrmUsers = OpenUsers()
        ' Four answers in prompt order: login name, mode, display name, password. The query below
        ' checks that each lands in its own column.
        Ui.Answer("nurse", "T", "Nurse Joy", "pw1")
        Ui.Run(Sub() f.Button1.PerformClick())
        Assert.Equal("pw1|T|Nurse Joy", Ui.Scalar("SELECT concat_ws('|', Password, Mode, UserName) FROM login WHERE User = 'nurse'"))
        ' The new password answers BtnPassword's prompt for the selected row.
        Ui.Answer("pw2")
        Ui.Run(Sub()
                   SelectRow(f.DGW1, 1, "nurse")
                   f.BtnPassword.PerformClick()
               End Sub)
        Assert.Equal("pw2", Ui.Scalar("SELECT Password FROM login WHERE User = 'nurse'"))
        Ui.Run(Sub()
                   SelectRow(f.DGW1, 1, "nurse")
                   ' Column 5 holds the Designation that BtnSave writes.
                   f.DGW1.CurrentRow.Cells(5).Value = "Staff Nurse"
                   f.BtnSave.PerformClick()
               End Sub)
        Assert.Equal("Staff Nurse", Ui.Scalar("SELECT Designation FROM login WHERE User = 'nurse'"))
        Ui.Run(Sub() f.Close())
    End Sub

    <Fact>
    Public Sub UsersSignatureUploadAndRemoveAndTheSeal()
        Dim jpg As String = TempFile("sign.jpg")
        ' A blank 60×30 bitmap saved as JPEG serves as the image for both the signature and the
        ' seal.
        Using b As New Bitmap(60, 30)
            b.Save(jpg, Imaging.ImageFormat.Jpeg)
        End Using
        Dim f As FrmUsers = OpenUsers()
        Ui.Answer(jpg)
        Ui.Run(Sub()
                   SelectRow(f.DGW1, 1, "admin")
                   f.BntUpload.PerformClick()
                   ' Selecting the row again after the upload reloads the stored signature into
                   ' PctSign.
                   SelectRow(f.DGW1, 1, "admin")
               End Sub)
        Assert.Contains("Digital Signature Uploaded Successfully", Ui.TakeMessages())
        Assert.NotNull(Ui.Run(Function() f.PctSign.Image))
        Assert.Equal(1L, Ui.Scalar("SELECT count(*) FROM login WHERE User = 'admin' AND Signature IS NOT NULL"))
        Ui.Run(Sub() f.BtnRemove.PerformClick())
        ' Counted over all users, so after Remove no signature is left.
        Assert.Equal(0L, Ui.Scalar("SELECT count(*) FROM login WHERE Signature IS NOT NULL"))

        ' The seal is a file under the user app-data folder, not a database column.
        Dim seal As String = Path.Combine(Application.UserAppDataPath, "Seal.jpg")
        Ui.Answer(jpg)
        Ui.Run(Sub() f.btnAddSeal.PerformClick())
        Assert.True(File.Exists(seal))
        Assert.True(Ui.Run(Function() f.btnDeleteSeal.Visible))
        ' Deleting the seal asks for confirmation, and Yes deletes the file.
        Ui.Answer(DialogResult.Yes)
        Ui.Run(Sub() f.btnDeleteSeal.PerformClick())
        Assert.False(File.Exists(seal))
        Ui.Run(Sub() f.Close())
    End Sub

    <Fact>
    Public Sub ClinicItemsAddFilterEditSaveAndDeleteWithYes()
        Dim f As ItemMaster = Open(Of ItemMaster)(Function(m) m.ItemMasterToolStripMenuItem)
        Ui.Answer("DRESSING")
        Ui.Run(Sub() f.BtnAddItem.PerformClick())
        Ui.Run(Sub()
                   f.itemSearch.Text = "DRESS"
                   f.BtnSearch1.PerformClick()
               End Sub)
        ' The blank new row is skipped so only data rows are compared. "DRESS" finds just the
        ' added item.
        Assert.Equal({"DRESSING"}, Ui.Run(Function() f.DGW2.Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow).Select(Function(r) CStr(r.Cells(1).Value)).ToArray()))
        Ui.Run(Sub()
                   ' Column 3 is the rate, and row 0 of the filtered grid is DRESSING.
                   f.DGW2.Rows(0).Cells(3).Value = 75
                   f.BtnSave.PerformClick()
               End Sub)
        Assert.Equal(75D, CDec(Ui.Scalar("SELECT Rate FROM clinicitems WHERE Name = 'DRESSING'")))
        ' Delete on the blank new row deletes nothing.
        Ui.Answer("YES")
        Ui.Run(Sub()
                   f.DGW2.CurrentCell = f.DGW2.Rows(f.DGW2.NewRowIndex).Cells(1)
                   f.BtnDeleteItem.PerformClick()
                   f.DGW2.CurrentCell = f.DGW2.Rows(0).Cells(1)
               End Sub)
        ' "no" keeps the item. Only the "YES" below deletes it.
        Ui.Answer("no")
        Ui.Run(Sub() f.BtnDeleteItem.PerformClick())
        Assert.Equal(1L, Ui.Scalar("SELECT count(*) FROM clinicitems WHERE Name = 'DRESSING'"))
        Ui.Answer("YES")
        Ui.Run(Sub() f.BtnDeleteItem.PerformClick())
        Assert.Equal(0L, Ui.Scalar("SELECT count(*) FROM clinicitems WHERE Name = 'DRESSING'"))
        Ui.Run(Sub() f.Close())
    End Sub

    <Fact>
    Public Sub CultureTestsAddSaveAndDelete()
        Dim f As SpecialTests = Open(Of SpecialTests)(Function(m) m.tlsSpecialTests)
        ' The prompt's answer is the new TestID, "238".
        Ui.Answer("238")
        Ui.Run(Sub() f.BtnAdd.PerformClick())
        Ui.Run(Sub()
                   SelectRow(f.DGW1, 1, "238")
                   ' Column 2 holds the Type checked below.
                   f.DGW1.CurrentRow.Cells(2).Value = "2"
                   f.BtnSave.PerformClick()
               End Sub)
        Assert.Equal("2", Ui.Scalar("SELECT Type FROM sptests WHERE TestID = '238'"))
        Ui.Run(Sub()
                   SelectRow(f.DGW1, 1, "238")
                   f.BtnDelete.PerformClick()
               End Sub)
        Assert.Equal(0L, Ui.Scalar("SELECT count(*) FROM sptests WHERE TestID = '238'"))
        Ui.Run(Sub() f.BtnClose.PerformClick())
    End Sub

    <Fact>
    Public Sub AntibioticsAddSaveAndDelete()
        Dim f As frmAntibiotics = Open(Of frmAntibiotics)(Function(m) m.Antibiotics)
        Ui.Answer("CIPROFLOXACIN")
        Ui.Run(Sub() f.BtnAdd.PerformClick())
        Ui.Run(Sub()
                   SelectRow(f.DGW1, 1, "CIPROFLOXACIN")
                   ' Column 2 holds the antibiotic's Order. It is quoted in SQL because Order is a
                   ' keyword.
                   f.DGW1.CurrentRow.Cells(2).Value = 5
                   f.BtnSave.PerformClick()
               End Sub)
        Assert.Equal(5, Ui.Scalar("SELECT `Order` FROM antibiotics WHERE TestName = 'CIPROFLOXACIN'"))
        Ui.Run(Sub()
                   SelectRow(f.DGW1, 1, "CIPROFLOXACIN")
                   f.BtnDelete.PerformClick()
               End Sub)
        Assert.Equal(0L, Ui.Scalar("SELECT count(*) FROM antibiotics WHERE TestName = 'CIPROFLOXACIN'"))
        Ui.Run(Sub() f.BtnClose.PerformClick())
    End Sub

    ''' <summary>Opens the test picker on the test's name and adds the first test it lists.</summary>
    Private Shared Sub AddRate(ByVal f As FrmDiscounts, ByVal test As String)
        Ui.Run(Sub()
                   ' Add lists the tests matching the typed name in DgwTests, and row 0, column 1
                   ' picks the first.
                   f.TxtTests.Text = test
                   f.BtnAdd.PerformClick()
                   f.DgwTests.CurrentCell = f.DgwTests.Rows(0).Cells(1)
                   f.BtnAddTest.PerformClick()
               End Sub)
    End Sub

    <Fact>
    Public Sub LabRatesAddRefuseDuplicateSaveAndDelete()
        ' ZINC with a NULL TestCode gives the lab one existing rate, so the count of 1 below shows
        ' nothing was added.
        Ui.Exec("INSERT INTO labs (Name) VALUES ('RATES LAB');" &
                "INSERT INTO discounts (Doctor, TestName, Rate, TestCode) VALUES ('RATES LAB', 'ZINC', 80, NULL);")
        Dim f As FrmDiscounts = Open(Of FrmDiscounts)(Function(m) m.tlsOutSource)
        ' Save with no lab chosen, and Add with no test found, do nothing.
        Ui.Run(Sub() f.BtnSave.PerformClick())
        ' SelectedItem matches the lab name loaded into the combo.
        Ui.Run(Sub() f.CboDr.SelectedItem = "RATES LAB")
        Ui.Run(Sub()
                   f.TxtTests.Text = "NO SUCH TEST"
                   f.BtnAdd.PerformClick()
                   f.BtnAddTest.PerformClick()
               End Sub)
        Assert.Equal(1L, Ui.Scalar("SELECT count(*) FROM discounts WHERE Doctor = 'RATES LAB'"))
        AddRate(f, "HAEMOGLOBIN")
        ' The added rate takes the test's code 1 and its rate 150, stored as 150.00.
        Assert.Equal("1|150.00", Ui.Scalar("SELECT concat_ws('|', TestCode, Rate) FROM discounts WHERE Doctor = 'RATES LAB' AND TestName = 'HAEMOGLOBIN'"))
        Ui.TakeMessages()
        ' Adding the same test again is refused with a message and no second row.
        AddRate(f, "HAEMOGLOBIN")
        Assert.Contains("Duplicate Test Found", Ui.TakeMessages())
        Assert.Equal(1L, Ui.Scalar("SELECT count(*) FROM discounts WHERE Doctor = 'RATES LAB' AND TestName = 'HAEMOGLOBIN'"))
        Ui.Run(Sub()
                   f.GrpTests.Visible = False
                   ' Column 2 is the test name and column 3 the rate.
                   SelectRow(f.DGW1, 2, "HAEMOGLOBIN")
                   f.DGW1.CurrentRow.Cells(3).Value = 99
                   f.BtnSave.PerformClick()
               End Sub)
        Assert.Equal(99D, CDec(Ui.Scalar("SELECT Rate FROM discounts WHERE Doctor = 'RATES LAB' AND TestName = 'HAEMOGLOBIN'")))
        Ui.Run(Sub()
                   SelectRow(f.DGW1, 2, "HAEMOGLOBIN")
                   f.BtnDelete.PerformClick()
               End Sub)
        Assert.Equal(0L, Ui.Scalar("SELECT count(*) FROM discounts WHERE Doctor = 'RATES LAB' AND TestName = 'HAEMOGLOBIN'"))
        Ui.Run(Sub() f.BtnClose.PerformClick())
    End Sub

    <Fact>
    Public Sub LabRatesExportAllLabsToExcelAndCopyOneLabToAnother()
        ' Two labs: the source has one coded rate, and the destination has an older rate that the
        ' copy must replace.
        Ui.Exec("INSERT INTO labs (Name) VALUES ('SOURCE LAB'), ('DEST LAB');" &
                "INSERT INTO discounts (Doctor, TestName, Rate, TestCode) VALUES ('SOURCE LAB', 'HDL CHOLESTEROL', 180, '238'), ('DEST LAB', 'OLD TEST', 10, '99');")
        Dim f As FrmDiscounts = Open(Of FrmDiscounts)(Function(m) m.tlsOutSource)
        Dim xlsx As String = TempFile("rates.xlsx")
        Ui.Answer(xlsx)
        Ui.Run(Sub() f.btnExport.PerformClick())
        Using pack As New OfficeOpenXml.ExcelPackage(New FileInfo(xlsx))
            Dim sheet = pack.Workbook.Worksheets("Discounts")
            ' Range(2, End.Row - 1) yields rows 2 through End.Row, skipping the header. For
            ' End.Row 5 that is rows 2, 3, 4, 5. Column 4 holds the lab.
            Dim labs As String() = Enumerable.Range(2, sheet.Dimension.End.Row - 1).Select(Function(r) CStr(sheet.Cells(r, 4).Value)).ToArray()
            Assert.Contains("SOURCE LAB", labs)
            Assert.Contains("DEST LAB", labs)
        End Using
        ' Yes confirms the copy.
        Ui.Answer(DialogResult.Yes)
        Ui.Run(Sub()
                   f.CboDr.SelectedItem = "DEST LAB"
                   f.btnCopy.PerformClick()
                   f.cboImport.SelectedItem = "SOURCE LAB"
                   f.btnImportDone.PerformClick()
               End Sub)
        ' DEST LAB now holds only the source's row, so OLD TEST is gone.
        Assert.Equal("HDL CHOLESTEROL|238|180.00", Ui.Scalar("SELECT group_concat(concat_ws('|', TestName, TestCode, Rate)) FROM discounts WHERE Doctor = 'DEST LAB'"))
        ' A lab copied onto itself keeps its rates.
        Ui.Answer(DialogResult.Yes)
        Ui.Run(Sub()
                   f.btnCopy.PerformClick()
                   f.cboImport.SelectedItem = "DEST LAB"
                   f.btnImportDone.PerformClick()
               End Sub)
        Ui.TakeMessages()
        Assert.Equal("HDL CHOLESTEROL|238|180.00", Ui.Scalar("SELECT group_concat(concat_ws('|', TestName, TestCode, Rate)) FROM discounts WHERE Doctor = 'DEST LAB'"))
        Ui.Run(Sub() f.BtnClose.PerformClick())
    End Sub

    <Fact>
    Public Sub CustomerDataListsForDatesAndNameAndExportsPdfAndExcel()
        ' Bills on 5 and 6 March 2031 fall in the range and the 1 April bill does not. Both names
        ' contain "EXPORT". Sex 'False' is expected to show as Female.
        Ui.Exec("INSERT INTO customer (cID, Title, NAME, AGE, Sex, Phone, Email, Location) VALUES (800001, 'Ms. ', 'MEERA EXPORT', 30, 'False', '5550001', 'meera@localhost', 'TESTVILLE'), (800002, 'Mr. ', 'ARUN EXPORT', 50, 'True', '5550002', '', 'TESTVILLE');" &
                "INSERT INTO bill (BillNo, cID, Date) VALUES (800001, 800001, '2031-03-05 09:00'), (800002, 800002, '2031-03-06 09:00'), (800003, 800002, '2031-04-01 09:00');")
        Dim f As FrmCustomerData = Open(Of FrmCustomerData)(Function(m) m.EXPORTCUSTOMERDATAToolStripMenuItem)
        Ui.Run(Sub()
                   f.DtpFromDate.Value = #2031-03-01#
                   f.DtpToDate.Value = #2031-03-31#
                   f.txtName.Text = "EXPORT"
                   f.BtnView.PerformClick()
               End Sub)
        ' One row per customer, in cID order.
        Assert.Equal({"800001", "800002"}, Ui.Run(Function() f.DataGridView1.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(0).Value)).ToArray()))
        Assert.Equal("Female", Ui.Run(Function() f.DataGridView1.Rows(0).Cells(3).Value))
        Ui.Run(Sub()
                   f.txtName.Text = "MEERA"
                   f.BtnView.PerformClick()
               End Sub)
        ' "MEERA" narrows the list to one.
        Assert.Equal("1", Ui.Run(Function() f.lblCount.Text))

        ' The Desktop may be missing where tests run, and the export writes there under a name
        ' built from the date range.
        Directory.CreateDirectory(My.Computer.FileSystem.SpecialDirectories.Desktop)
        Dim pdf As String = Path.Combine(My.Computer.FileSystem.SpecialDirectories.Desktop, "Customer_Data 01-Mar2031-To-31-Mar-2031.pdf")
        If File.Exists(pdf) Then File.Delete(pdf)
        Ui.Run(Sub() f.BtnExport.PerformClick())
        ' The file must begin with the PDF header "%PDF".
        Assert.StartsWith("%PDF", File.ReadAllText(pdf))

        Dim xlsx As String = TempFile("customers.xlsx")
        Ui.TakeMessages()
        Ui.Answer(xlsx)
        Ui.Run(Sub() f.btnXL.PerformClick())
        Assert.Contains("Data Exported Successfully", Ui.TakeMessages())
        Using pack As New OfficeOpenXml.ExcelPackage(New FileInfo(xlsx))
            ' The cell has two spaces: the title's own trailing one and one more before the name.
            Assert.Equal("Ms.  MEERA EXPORT", pack.Workbook.Worksheets("Numbers").Cells(2, 2).Value)
        End Using

        File.Delete(xlsx)
        ' An empty file name cancels, giving no success message and no file.
        Ui.Answer("")
        Ui.Run(Sub() f.btnXL.PerformClick())
        Assert.DoesNotContain("Data Exported Successfully", Ui.TakeMessages())
        Assert.False(File.Exists(xlsx))
        Ui.Run(Sub() f.Close())
    End Sub

    <Fact>
    Public Sub CustomQueryRunsATablePickedFromTheListLimitsRowsRefusesDeleteAndExports()
        Ui.Exec("INSERT INTO antibiotics (TestName, `Order`) VALUES ('QUERY ONE', 7), ('QUERY TWO', 8);")
        Dim f As frmQuery = Open(Of frmQuery)(Function(m) m.tlsCustomQuery)
        Ui.Run(Sub()
                   SelectRow(f.DataGridView1, 0, "antibiotics")
                   ' OnCellContentClick on the table name fills txtQuery with a select over
                   ' labsoft's antibiotics.
                   GetType(DataGridView).GetMethod("OnCellContentClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f.DataGridView1, {New DataGridViewCellEventArgs(0, f.DataGridView1.CurrentCell.RowIndex)})
               End Sub)
        Assert.Equal("select * from `labsoft`.`antibiotics`", Ui.Run(Function() f.txtQuery.Text))
        Ui.Run(Sub() f.btnRUN.PerformClick())
        Dim all As Integer = Ui.Run(Function() f.DGW1.Rows.Count)
        ' With no limit set, the grid shows as many rows as the table has.
        Assert.Equal(CLng(all), Ui.Scalar("SELECT count(*) FROM antibiotics"))
        Ui.Run(Sub()
                   ' "1" limits the next run to one row.
                   f.txtLimit.Text = "1"
                   f.btnRUN.PerformClick()
               End Sub)
        Assert.Equal(1, Ui.Run(Function() f.DGW1.Rows.Count))
        ' A query ending in ";" takes the limit too.
        Ui.Run(Sub()
                   f.txtQuery.Text = "select * from `labsoft`.`antibiotics` where TestName like 'QUERY%';"
                   f.btnRUN.PerformClick()
               End Sub)
        ' Two seeded rows match, but the limit still cuts the result to one: QUERY ONE.
        Assert.Equal("1|QUERY ONE", Ui.Run(Function() f.DGW1.Rows.Count & "|" & f.DGW1(1, 0).Value.ToString))

        Dim xlsx As String = TempFile("query.xlsx")
        Ui.Answer(xlsx)
        Ui.Run(Sub() f.btnExport.PerformClick())
        Using pack As New OfficeOpenXml.ExcelPackage(New FileInfo(xlsx))
            ' The sheet's first row holds the first grid row, so there is no header row, and grid
            ' column 1 lands in sheet column 2.
            Assert.Equal(Ui.Run(Function() f.DGW1(1, 0).Value.ToString), pack.Workbook.Worksheets("Numbers").Cells(1, 2).Value)
        End Using

        Ui.TakeMessages()
        ' Both delete and truncate are refused instead of run.
        For Each statement As String In {"delete from `labsoft`.`antibiotics`", "truncate table `labsoft`.`antibiotics`"}
            Ui.Run(Sub()
                       f.txtQuery.Text = statement
                       f.btnRUN.PerformClick()
                   End Sub)
            Assert.Contains("You Cannot use keywords", Ui.TakeMessages())
            ' The two seeded rows are still there after each refused statement.
            Assert.Equal(2L, Ui.Scalar("SELECT count(*) FROM antibiotics WHERE TestName LIKE 'QUERY%'"))
        Next
        Ui.Run(Sub() f.Close())
    End Sub

End Class
