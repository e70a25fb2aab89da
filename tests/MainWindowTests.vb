''' <summary>The main window (mdiform): start, login, day list, search, lock, menus, settings, Tools and Accounts.</summary>
Public Class MainWindowTests

    ''' <summary>
    ''' Shared, so it outlasts the new class instance xUnit creates for each test. The rows with
    ''' their fixed numbers are inserted by the first test that runs and not again by the others.
    ''' </summary>
    Private Shared seeded As Boolean

    Public Sub New()
        Ui.Start()
        If Not seeded Then
            seeded = True
            ' The four lab bills share one day and one customer but differ in Status ('0', '6',
            ' '9', '-1'). The day-list test expects three of them listed, each with its own
            ' colour. The clinic bill 961011 is what the lab/clinic switch test finds on the same
            ' day.
            Ui.Exec("INSERT INTO customer (cID, NAME, AGE, Phone, Location) VALUES (961001, 'ZARINA QUADRI', 40, '5550199001', 'TESTVILLE');" &
                    "INSERT INTO bill (BillNo, cID, Date, Status) VALUES (961001, 961001, '2024-02-20 09:15', '0'), (961002, 961001, '2024-02-20 10:15', '6'), " &
                    "(961003, 961001, '2024-02-20 11:15', '9'), (961004, 961001, '2024-02-20 12:15', '-1');" &
                    "INSERT INTO clinic_bill (BillNo, cID, Date, Status) VALUES (961011, 961001, '2024-02-20 09:30', '1');")
        End If
        ' The result is dropped, so messages from start-up, seeding or earlier tests do not reach
        ' this test's checks.
        Ui.TakeMessages()
    End Sub

    ''' <summary>The main window; My.Forms is per thread, so it is read on the UI thread (inside Ui.Run).</summary>
    Private ReadOnly Property Mdi As mdiform
        Get
            Return MyProject.Forms.mdiform
        End Get
    End Property

    ''' <summary>Runs the action with the licence tier given to this run's database, then puts the seed's tier back.</summary>
    Private Sub WithTier(ByVal tier As String, ByVal action As Action)
        ' The tier is spliced into the SQL as text, and callers pass only fixed literals such as
        ' "3". Every client row is updated, then settings are reloaded so the window reads the
        ' changed tier.
        Ui.Exec("UPDATE client SET Features = '" & tier & "'")
        Ui.Run(Sub() Mdi.LoadSettings())
        Try
            action()
        Finally
            ' This sits in Finally, so tier '1' and the matching settings come back even when an
            ' assertion inside action throws. Later checks made at the seed tier, such as the
            ' disabled search box, depend on this.
            Ui.Exec("UPDATE client SET Features = '1'")
            Ui.Run(Sub() Mdi.LoadSettings())
        End Try
    End Sub

    ''' <summary>
    ''' Fills both boxes and clicks Go in one pass, so the window's own login checks decide the
    ''' outcome.
    ''' </summary>
    Private Sub Login(ByVal user As String, ByVal password As String)
        Ui.Run(Sub()
                   Mdi.UserName.Text = user
                   Mdi.Password.Text = password
                   Mdi.BtnGo.PerformClick()
               End Sub)
    End Sub

    Private Sub Raise(ByVal target As Object, ByVal method As String, ByVal args As Object)
        ' Looks up a non-public instance method whose single parameter is exactly the runtime type
        ' of args, then calls it. This fires protected handlers such as OnCellClick or OnKeyUp
        ' that have no public trigger. A null args fails at GetType. An args of a derived type
        ' finds no match, and Invoke is then called on Nothing.
        target.GetType().GetMethod(method, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance, Nothing, {args.GetType()}, Nothing).Invoke(target, {args})
    End Sub

    Private Function Open(Of T As Form)() As T
        ' Single throws when no form of T, or more than one, is open, so each test closes the
        ' forms it opens.
        Return Application.OpenForms.OfType(Of T).Single()
    End Function

    Private Function IniText() As String
        Return File.ReadAllText(Path.Combine(Application.StartupPath, "easyLAB.ini"))
    End Function

    <Fact>
    Public Sub FirstStartWithoutIniAsksForTheServerAndWritesIt()
        ' With the ini gone, LoadSettings takes its first-start path and prompts for the server
        ' instead of reading it.
        File.Delete(Path.Combine(Application.StartupPath, "easyLAB.ini"))
        ' The two answers go to the server prompt and then the port prompt, as the IPAddress and
        ' MySQLPort lines checked below show.
        Ui.Answer("127.0.0.1", "3306")
        Ui.Run(Sub() Mdi.LoadSettings())
        Dim messages As String = Ui.TakeMessages()
        Assert.Contains("Server Name or IP Address", messages)
        ' The first-start path must connect with the typed address, so no connection error may
        ' appear among the messages.
        Assert.DoesNotContain("Cannot connect", messages)
        Assert.Contains("IPAddress=127.0.0.1", IniText())
        Assert.Contains("MySQLPort=3306", IniText())
        Assert.Contains("ClientID=labsoft", IniText())
        ' ClientID is not asked for. The written default labsoft is also read back through the
        ' window's own ReadIni, with an empty fallback.
        Assert.Equal("labsoft", Ui.Run(Function() Mdi.ReadIni(Mdi.iniFile, "ServerDetails", "ClientID", "")))
    End Sub

    <Fact>
    Public Sub UnreachableServerDialogHandsOverTheNewAddress()
        Ui.Answer("localhost")
        Ui.Run(Sub()
                   ' The dialog starts on an address that differs from the answer, so the asserted
                   ' "localhost" can only come from the answer handed over when the dialog closes.
                   MyProject.Forms.DlgDB.TxtIP.Text = "127.0.0.2"
                   MyProject.Forms.DlgDB.ShowDialog()
               End Sub)
        Assert.Equal("localhost", Ui.Run(Function() Mdi.IPAddress))
        ' The port is not asked again and keeps 3306.
        Assert.Equal("3306", Ui.Run(Function() Mdi.MySQLPort))
        ' Puts the address back so the tests that follow still connect to 127.0.0.1.
        Ui.Run(Sub() Mdi.IPAddress = "127.0.0.1")
    End Sub

    <Fact>
    Public Sub LockByMenuRefusesAWrongOrEmptyLoginAndTakesTheRightOne()
        WithTier("3", Sub()
                          ' Locking shows the login panel, clears the password and disables the
                          ' menu bar, so logging in is the only way on.
                          Ui.Run(Sub() Mdi.LockScreen1.PerformClick())
                          Assert.True(Ui.Run(Function() Mdi.LoginPanel.Visible AndAlso Mdi.Password.Text = "" AndAlso Not Mdi.MenuStrip1.Enabled))
                          Login("admin", "")
                          Assert.Contains("Please Enter User Name and Password", Ui.TakeMessages())
                          ' Read after the empty attempt, so only the wrong-password attempt is
                          ' checked to add exactly one to Tries.
                          Dim tries As Integer = Ui.Run(Function() Mdi.Tries)
                          ' "ADMIN" differs from the accepted password only in case and is still
                          ' refused, so the comparison is case-sensitive.
                          Login("admin", "ADMIN")
                          Assert.Contains("Wrong User Name or Password", Ui.TakeMessages())
                          Assert.Equal(tries + 1, Ui.Run(Function() Mdi.Tries))
                          Assert.True(Ui.Run(Function() Mdi.LoginPanel.Visible))
                          Login("admin", "admin")
                          Assert.False(Ui.Run(Function() Mdi.LoginPanel.Visible))
                          ' A successful login sets Status to 1 and the shared TechID, which is
                          ' read through the type rather than the instance, to 1.
                          Assert.Equal(1, Ui.Run(Function() Mdi.Status))
                          Assert.Equal("1", mdiform.TechID.ToString())
                      End Sub)
    End Sub

    <Fact>
    Public Sub IdleTimerLocksTheScreen()
        WithTier("3", Sub()
                          ' A 200 ms interval makes the idle timer fire within the 800 ms the test
                          ' thread sleeps. The sleep is on the test thread, so the UI thread is
                          ' free to run the tick.
                          Ui.Run(Sub() Mdi.Timer1.Interval = 200)
                          Threading.Thread.Sleep(800)
                          Assert.True(Ui.Run(Function() Mdi.LoginPanel.Visible))
                          ' The long interval is restored before logging in, so the timer cannot
                          ' lock the screen again during the login check or in later tests.
                          Ui.Run(Sub() Mdi.Timer1.Interval = 300000)
                          Login("admin", "admin")
                          Assert.False(Ui.Run(Function() Mdi.LoginPanel.Visible))
                      End Sub)
    End Sub

    <Fact>
    Public Sub DayListShowsTheDaysBillsColouredAndHidesPrinted()
        ' 20 Feb 2024 is the seeded day. Bill 961004 on it is not listed, so three rows remain and
        ' LblStatus shows their count, "3".
        Ui.Run(Sub() Mdi.Calendar1.SetDate(#2/20/2024#))
        Assert.Equal("961001|961002|961003", Ui.Run(Function() String.Join("|", Mdi.DGW1.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells(0).Value))))
        Assert.Equal("3", Ui.Run(Function() Mdi.LblStatus.Text))
        ' Each listed status gets its own marker: row 0 ('0') a red second cell, row 1 ('6') a
        ' green first cell, row 2 ('9') a light blue row background.
        Assert.Equal(Color.Red, Ui.Run(Function() Mdi.DGW1.Rows(0).Cells(1).Style.ForeColor))
        Assert.Equal(Color.Green, Ui.Run(Function() Mdi.DGW1.Rows(1).Cells(0).Style.ForeColor))
        Assert.Equal(Color.LightBlue, Ui.Run(Function() Mdi.DGW1.Rows(2).DefaultCellStyle.BackColor))
        Ui.Run(Sub() Mdi.HidePrinted.Checked = True)
        ' With HidePrinted on, one of the three rows stays in the grid.
        Assert.Equal(1, Ui.Run(Function() Mdi.DGW1.Rows.Count))
        Ui.Run(Sub()
                   Mdi.HidePrinted.Checked = False
                   Mdi.HideCalendar.Checked = True
               End Sub)
        Assert.False(Ui.Run(Function() Mdi.Calendar1.Visible))
        Ui.Run(Sub()
                   Mdi.HideCalendar.Checked = False
                   Mdi.Calendar1.SetDate(#2/21/2024#)
               End Sub)
        ' A day with no bills shows "0".
        Assert.Equal("0", Ui.Run(Function() Mdi.LblStatus.Text))
        ' Puts the calendar back on today so later tests see the list change when they set their
        ' own date.
        Ui.Run(Sub() Mdi.Calendar1.SetDate(Date.Today))
    End Sub

    <Fact>
    Public Sub LabAndClinicSwitchTheDayListAndMenus()
        Ui.Run(Sub()
                   Mdi.Calendar1.SetDate(#2/20/2024#)
                   ' CLINIC switches the list to clinic_bill, so the day's only clinic bill,
                   ' 961011, is row 0. It also hides the lab-only TestEdit menu.
                   Mdi.CLINICToolItem.PerformClick()
               End Sub)
        Assert.Equal("961011", Ui.Run(Function() CStr(Mdi.DGW1.Rows(0).Cells(0).Value)))
        Assert.False(Ui.Run(Function() Mdi.TestEdit.Available))
        Assert.Equal(Color.DeepSkyBlue, Ui.Run(Function() Mdi.CLINICToolItem.BackColor))
        ' Clicking the clinic row opens Clinic_Billdetails on 961011. The count of tech forms for
        ' that number must be 0, so the lab report form is not opened in clinic mode.
        Ui.Run(Sub() Raise(Mdi.DGW1, "OnCellClick", New DataGridViewCellEventArgs(0, 0)))
        Assert.Equal("961011|0", Ui.Run(Function() Open(Of Clinic_Billdetails)().TxtBill.Text & "|" & Application.OpenForms.OfType(Of tech).Count(Function(t) t.TxtSid.Text = "961011")))
        Ui.Run(Sub() Open(Of Clinic_Billdetails)().Close())
        ' LAB brings back the three lab bills and the TestEdit menu.
        Ui.Run(Sub() Mdi.LABTooltem.PerformClick())
        Assert.Equal(3, Ui.Run(Function() Mdi.DGW1.Rows.Count))
        Assert.True(Ui.Run(Function() Mdi.TestEdit.Available))
        Ui.Run(Sub() Mdi.Calendar1.SetDate(Date.Today))
    End Sub

    <Fact>
    Public Sub ReportOpensFromTheDayListAndByNumber()
        Ui.Run(Sub()
                   Mdi.Calendar1.SetDate(#2/20/2024#)
                   ' Row 1 of the seeded day is bill 961002, so the click opens the report form on
                   ' it.
                   Raise(Mdi.DGW1, "OnCellClick", New DataGridViewCellEventArgs(0, 1))
               End Sub)
        Assert.Equal("961002", Ui.Run(Function() Open(Of tech)().TxtSid.Text))
        WithTier("3", Sub()
                          Ui.Run(Sub()
                                     ' Under tier 3, typing a bill number in the toolbar box and
                                     ' pressing Enter opens that bill's report.
                                     Mdi.tlsReport.Text = "961003"
                                     Raise(Mdi.tlsReport.TextBox, "OnKeyUp", New KeyEventArgs(Keys.Enter))
                                 End Sub)
                          ' Open uses Single, so this also checks that one report form remains
                          ' rather than a second beside the 961002 one.
                          Assert.Equal("961003", Ui.Run(Function() Open(Of tech)().TxtSid.Text))
                      End Sub)
        Ui.Run(Sub()
                   Open(Of tech)().Close()
                   Mdi.Calendar1.SetDate(Date.Today)
               End Sub)
    End Sub

    <Fact>
    Public Sub SearchFindsAPatientAndOpensItInPatientEntry()
        ' At the seed tier the customer search box is shown but disabled.
        Assert.True(Ui.Run(Function() Mdi.TlsCustomer.Available And Not Mdi.TlsCustomer.Enabled))
        WithTier("3", Sub()
                          Assert.True(Ui.Run(Function() Mdi.TlsCustomer.Available And Mdi.TlsCustomer.Enabled))
                          Ui.Run(Sub()
                                     Mdi.TlsCustomer.Text = "ZARINA"
                                     ' A key up that is not Enter is enough to run the search on
                                     ' the text already in the box.
                                     Raise(Mdi.TlsCustomer.TextBox, "OnKeyUp", New KeyEventArgs(Keys.A))
                                 End Sub)
                          Assert.True(Ui.Run(Function() Mdi.PnlSearch.Visible))
                          ' Column 0 of the results holds the cID, so seeded patient 961001 is the
                          ' first hit for this text.
                          Assert.Equal("961001", Ui.Run(Function() CStr(Mdi.DataGridView1.Rows(0).Cells(0).Value)))
                          ' Clicking column 1 of the hit closes the results panel and opens
                          ' patient entry filled with that patient's number and name.
                          Ui.Run(Sub() Raise(Mdi.DataGridView1, "OnCellClick", New DataGridViewCellEventArgs(1, 0)))
                          Assert.False(Ui.Run(Function() Mdi.PnlSearch.Visible))
                          Assert.Equal("961001|ZARINA QUADRI", Ui.Run(Function() Open(Of customer1)().CusID.Text & "|" & Open(Of customer1)().CusName.Text))
                          Ui.Run(Sub() Open(Of customer1)().Close())
                      End Sub)
    End Sub

    <Fact>
    Public Sub EachMenuOpensItsForm()
        WithTier("3", Sub()
                          ' The dictionary is built inside Run because the menu items are read
                          ' from the window, which lives on the UI thread.
                          Dim menus As Dictionary(Of ToolStripMenuItem, Type) = Ui.Run(Function() New Dictionary(Of ToolStripMenuItem, Type) From {
                              {Mdi.CustomerEntryToolStripMenuItem, GetType(customer1)}, {Mdi.dailycollection, GetType(FrmStatements)},
                              {Mdi.OutSourcingToolStripMenuItem, GetType(FrmMultiTests)}, {Mdi.tlsCustomQuery, GetType(frmQuery)},
                              {Mdi.UserAdmin, GetType(FrmUsers)}, {Mdi.tlsSpecialTests, GetType(SpecialTests)},
                              {Mdi.Antibiotics, GetType(frmAntibiotics)}, {Mdi.tlsOutSource, GetType(FrmDiscounts)},
                              {Mdi.EXPORTCUSTOMERDATAToolStripMenuItem, GetType(FrmCustomerData)}, {Mdi.Settings, GetType(FrmSettings)},
                              {Mdi.BillingToolStripMenuItem, GetType(Clinic_Billing)}, {Mdi.Tlsmenu_ClinicStatement, GetType(Clinic_Statement)},
                              {Mdi.ItemMasterToolStripMenuItem, GetType(ItemMaster)}, {Mdi.BookingToolStripMenuItem, GetType(frmDrBooking)}})
                          For Each menu In menus
                              Ui.Run(Sub() menu.Key.PerformClick())
                              ' The type must match exactly (Is, not a derived type) and the form
                              ' must be visible. The menu's text is the failure message, so a
                              ' failing entry names itself.
                              Assert.True(Ui.Run(Function() Application.OpenForms.Cast(Of Form).Any(Function(f) f.GetType() Is menu.Value AndAlso f.Visible)), menu.Key.Text)
                              ' Closing each form before the next click keeps lookups by type
                              ' unambiguous.
                              Ui.Run(Sub() Application.OpenForms.Cast(Of Form).First(Function(f) f.GetType() Is menu.Value).Close())
                          Next
                      End Sub)
    End Sub

    <Fact>
    Public Sub ApplicationSettingsSaveAValueAndTheReportNotes()
        Ui.Run(Sub() Mdi.Settings.PerformClick())
        Dim f As FrmSettings = Open(Of FrmSettings)()
        Ui.Run(Sub()
                   ' Rows are found by item name in column 1, and the value is edited in column 2.
                   Dim row As DataGridViewRow = f.DGW1.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells(1).Value) = "PanelPosition")
                   row.Cells(2).Value = "right"
                   f.BtnSave.PerformClick()
               End Sub)
        ' The saved value is read back from the settings table, not from the grid.
        Assert.Equal("right", Ui.Scalar("SELECT Value FROM settings WHERE Item = 'PanelPosition'"))
        ' This answer is the text typed at the Report Notes prompt, and BtnFinalNotes stores it as
        ' FinalNotes.
        Ui.Answer("Checked by the lab in charge.")
        Ui.Run(Sub() f.BtnFinalNotes.PerformClick())
        Assert.Contains("Report Notes", Ui.TakeMessages())
        Assert.Equal("Checked by the lab in charge.", Ui.Scalar("SELECT Value FROM settings WHERE Item = 'FinalNotes'"))
        ' Restores both settings to their seeded values for the other tests.
        Ui.Exec("UPDATE settings SET Value = 'left' WHERE Item = 'PanelPosition'; UPDATE settings SET Value = 'Results relate only to the sample tested.' WHERE Item = 'FinalNotes'")
        ' CreateDataStructure reuses the open settings form. Its grid then lists only BackupFolder
        ' and BackupProgram, and the Report Notes button is hidden.
        Ui.Run(Sub() Mdi.CreateDataStructureToolStripMenuItem.PerformClick())
        Assert.Equal("BackupFolder|BackupProgram", Ui.Run(Function() String.Join("|", f.DGW1.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells(1).Value))))
        Assert.False(Ui.Run(Function() f.BtnFinalNotes.Visible))
        Ui.Run(Sub() f.Close())
    End Sub

    <Fact>
    Public Sub ActivityLogListsTheNewestLogFirst()
        ' Writes a log entry with Trans 777 so the newest row can be recognised.
        Ui.Run(Sub() Mdi.UpdateLog("Administra", 1, 777))
        WithTier("3", Sub()
                          Ui.Run(Sub() Mdi.ActivityLogsToolStripMenuItem.PerformClick())
                          Dim q As frmQuery = Open(Of frmQuery)()
                          ' Row 0 must be the 777 entry just written, so the log is listed newest
                          ' first.
                          Assert.Equal("777", Ui.Run(Function() Convert.ToString(q.DGW1.Rows(0).Cells("Trans").Value)))
                          Assert.True(Ui.Run(Function() q.DGW1.ReadOnly))
                          Ui.Run(Sub() q.Close())
                      End Sub)
    End Sub

    <Fact>
    Public Sub MasterTablesAddEditSaveAndDeleteARow()
        WithTier("3", Sub()
                          Dim tables As Dictionary(Of ToolStripMenuItem, String) = Ui.Run(Function() New Dictionary(Of ToolStripMenuItem, String) From {
                              {Mdi.TestEdit, "testdetails"}, {Mdi.TestGroupEditer, "testgroup"}, {Mdi.EditDefaultValuesToolStripMenuItem, "defaultvalues"},
                              {Mdi.DoctorsList, "doctors"}, {Mdi.Locations, "locations"}, {Mdi.ConsultingDoctorsToolStripMenuItem, "cdoctors"},
                              {Mdi.ToolStripMenuItem3, "labs"}, {Mdi.tlsExec, "executives"}, {Mdi.PurchaseToolStripMenuItem, "purchases"},
                              {Mdi.ToolStripMenuItem2, "receipts"}, {Mdi.PaymentsToolStripMenuItem, "payments"},
                              {Mdi.PartiesToolStripMenuItem, "parties"}, {Mdi.ProductsToolStripMenuItem, "products"}})
                          For Each t In tables
                              Ui.Run(Sub() t.Key.PerformClick())
                              Dim f As FrmMaster = Open(Of FrmMaster)()
                              ' The first string-typed column of each listed table gets the marker
                              ' text, since all thirteen tables are edited through the same
                              ' FrmMaster grid.
                              Dim column As String = Ui.Run(Function() f.DGW1.Columns.Cast(Of DataGridViewColumn).First(Function(c) c.ValueType Is GetType(String)).Name)
                              ' The row count before the add is what the delete must restore.
                              Dim count As Long = Convert.ToInt64(Ui.Scalar("SELECT COUNT(*) FROM " & t.Value))
                              Ui.Run(Sub()
                                         f.BtnAdd.PerformClick()
                                         ' Add appends a row at the end. That last row is saved,
                                         ' then edited and saved again.
                                         f.DGW1.Rows(f.DGW1.Rows.Count - 1).Cells(column).Value = "ZZ NEW"
                                         f.BtnSave.PerformClick()
                                         f.DGW1.Rows(f.DGW1.Rows.Count - 1).Cells(column).Value = "ZZ EDITED"
                                         f.BtnSave.PerformClick()
                                     End Sub)
                              ' Exactly one "ZZ EDITED" row means the second save updated the row
                              ' the first save inserted rather than adding another. The column
                              ' name is quoted with backticks for MySQL.
                              Assert.Equal(1L, Convert.ToInt64(Ui.Scalar("SELECT COUNT(*) FROM " & t.Value & " WHERE `" & column & "` = 'ZZ EDITED'")))
                              Ui.Run(Sub()
                                         f.DGW1.CurrentCell = f.DGW1.Rows(f.DGW1.Rows.Count - 1).Cells(column)
                                         ' Delete acts on the current cell's row, so the added row
                                         ' is selected first.
                                         f.BtnDelete.PerformClick()
                                     End Sub)
                              Assert.Equal(count, Convert.ToInt64(Ui.Scalar("SELECT COUNT(*) FROM " & t.Value)))
                          Next
                          ' No prompt or error appeared for any of the thirteen tables.
                          Assert.Equal("", Ui.TakeMessages())
                      End Sub)
    End Sub

    <Fact>
    Public Sub GridEditorRefusesATypingMistakeAndSavesTheRightValue()
        WithTier("3", Sub()
                          Ui.Run(Sub() Mdi.TestEdit.PerformClick())
                          Dim f As FrmMaster = Open(Of FrmMaster)()
                          Ui.Run(Sub()
                                     f.DGW1.CurrentCell = f.DGW1.Rows(0).Cells("Rate")
                                     f.DGW1.BeginEdit(True)
                                     ' The text goes into the cell's editing control as if typed,
                                     ' so the grid must parse "abc" when the save ends the edit.
                                     f.DGW1.EditingControl.Text = "abc"
                                     f.BtnSave.PerformClick()
                                 End Sub)
                          ' The bad value is refused with "Invalid Value" rather than saved.
                          Assert.Contains("Invalid Value", Ui.TakeMessages())
                          Ui.Run(Sub()
                                     ' Setting the cell value directly gives a valid number for
                                     ' the second save.
                                     f.DGW1.Rows(0).Cells("Rate").Value = 275
                                     f.BtnSave.PerformClick()
                                     f.Close()
                                 End Sub)
                          Ui.Run(Sub() Mdi.TestEdit.PerformClick())
                          ' Both the reopened form and the table show 275 for the first test by
                          ' TestID.
                          Assert.Equal(275D, Ui.Run(Function() CDec(Open(Of FrmMaster)().DGW1.Rows(0).Cells("Rate").Value)))
                          Assert.Equal(275D, CDec(Ui.Scalar("SELECT Rate FROM testdetails ORDER BY TestID LIMIT 1")))
                          Ui.Run(Sub() Open(Of FrmMaster)().Close())
                          ' Puts the first test's rate back to 150, the value the price-list
                          ' export test expects. ORDER BY with LIMIT 1 hits the same row as the
                          ' query above.
                          Ui.Exec("UPDATE testdetails SET Rate = 150 ORDER BY TestID LIMIT 1")
                      End Sub)
    End Sub

    <Fact>
    Public Sub LabDetailsEditOnlyTheLabColumnsOfTheClientRow()
        Ui.Run(Sub() Mdi.EditLabinfo.PerformClick())
        Dim f As FrmMaster = Open(Of FrmMaster)()
        ' The client row is shown without its Features column, and rows cannot be added or
        ' deleted.
        Assert.False(Ui.Run(Function() f.DGW1.Columns.Contains("Features") OrElse f.BtnAdd.Enabled OrElse f.BtnDelete.Enabled))
        Ui.Run(Sub()
                   f.DGW1.Rows(0).Cells("Phone").Value = "555 0100 999"
                   f.BtnSave.PerformClick()
               End Sub)
        Ui.Run(Sub() f.Close())
        ' Features is still '1' after the save, so saving lab details leaves the licence column
        ' alone.
        Assert.Equal("555 0100 999|1", Ui.Scalar("SELECT CONCAT(Phone, '|', Features) FROM client"))
        ' Restores the phone for later runs.
        Ui.Exec("UPDATE client SET Phone = '555 0100 100'")
    End Sub

    <Fact>
    Public Sub AboutShowsTheVersion()
        Ui.Run(Sub() Mdi.About.PerformClick())
        Assert.Contains("EasyLAB Version", Ui.TakeMessages())
    End Sub

    <Fact>
    Public Sub PriceListIsExportedToExcel()
        Dim file As String = Path.Combine(Path.GetTempPath(), "price-list.xlsx")
        ' Deleting the file first means the workbook read below can only come from this export.
        IO.File.Delete(file)
        ' The answer is the file name given to the save dialog.
        Ui.Answer(file)
        Ui.Run(Sub() Mdi.EXPORTPRICELISTToolStripMenuItem.PerformClick())
        Assert.Contains("Data Exported Successfully", Ui.TakeMessages())
        Using xl As New OfficeOpenXml.ExcelPackage(New FileInfo(file))
            Dim sheet = xl.Workbook.Worksheets(1)
            ' Row 1 is the header, starting "Code". Row 2 is the first test: HGB, HAEMOGLOBIN,
            ' rate 150.
            Assert.Equal("Code|HGB|HAEMOGLOBIN|150", sheet.Cells(1, 1).Text & "|" & sheet.Cells(2, 1).Text & "|" & sheet.Cells(2, 2).Text & "|" & sheet.Cells(2, 3).Text)
        End Using
    End Sub

    <Fact>
    Public Sub CbcListeningSaysWhenThePortCannotOpen()
        ' In this run the CBC port cannot be opened, so turning listening on fails with a message.
        Ui.Run(Sub() Mdi.CBCLISTENToolStripMenuItem.PerformClick())
        Assert.Contains("Cannot open the CBC port", Ui.TakeMessages())
        Assert.False(Ui.Run(Function() Mdi.CBCLISTENToolStripMenuItem.Checked))
        ' Exactly one ListenCBC=no line: the setting is written back as off, and not added twice.
        Assert.Equal(1, IniText().Split(CChar(vbLf)).Count(Function(l) l.StartsWith("ListenCBC=no")))
    End Sub

    <Fact>
    Public Sub ClearDataNeedsYesAndKeepsTheMasters()
        ' A "NO" answer leaves all data in place.
        Ui.Answer("NO")
        Ui.Run(Sub() Mdi.CLEARDATAToolStripMenuItem.PerformClick())
        Assert.Contains("Data not Cleared", Ui.TakeMessages())
        Assert.NotEqual(0L, Convert.ToInt64(Ui.Scalar("SELECT COUNT(*) FROM bill")))
        ' The clearing itself runs on a copy of the schema, so the other tests keep their bills.
        Dim copy As String = "DROP DATABASE IF EXISTS labsoft_clear; CREATE DATABASE labsoft_clear;"
        For Each t As String In {"tests", "billreceipt", "bill", "clinic_bill_items", "clinic_billreceipt", "clinic_bill", "dbooking", "doctors"}
            copy &= "CREATE TABLE labsoft_clear." & t & " LIKE labsoft." & t & "; INSERT INTO labsoft_clear." & t & " SELECT * FROM labsoft." & t & ";"
        Next
        ' The copy gets its own dayview over the copied bill table, joined to the customer table
        ' in labsoft.
        Ui.Exec(copy & "CREATE VIEW labsoft_clear.dayview AS SELECT b.BillNo, c.NAME AS Name, c.AGE AS Age, b.Status, b.Date FROM labsoft_clear.bill b LEFT JOIN labsoft.customer c ON c.cID = b.cID;")
        Ui.Answer("YES")
        Ui.Run(Sub()
                   ' ClientID names the schema the clearing works on. It is switched and restored
                   ' within one Run, so only this click sees labsoft_clear.
                   Mdi.ClientID = "labsoft_clear"
                   Mdi.CLEARDATAToolStripMenuItem.PerformClick()
                   Mdi.ClientID = "labsoft"
               End Sub)
        Assert.Contains("Data Cleared", Ui.TakeMessages())
        ' Bills, clinic bills and bookings are emptied, while the doctors master keeps its one
        ' row.
        Assert.Equal("0|0|0|1", Ui.Scalar("SELECT CONCAT((SELECT COUNT(*) FROM labsoft_clear.bill), '|', (SELECT COUNT(*) FROM labsoft_clear.clinic_bill), '|', (SELECT COUNT(*) FROM labsoft_clear.dbooking), '|', (SELECT COUNT(*) FROM labsoft_clear.doctors))"))
        ' If an assertion fails first, the leftover schema is removed by DROP DATABASE IF EXISTS
        ' on the next run.
        Ui.Exec("DROP DATABASE labsoft_clear")
    End Sub

    <Fact>
    Public Sub PurgeWebLogEmptiesTheWebCopiesAfterYes()
        ' Marks both web tables with bill 961099 so the No case can be checked on them.
        Ui.Exec("INSERT INTO weblab_db.bill (BillNo) VALUES (961099); INSERT INTO weblab_db.tests (BillNo) VALUES (961099)")
        Ui.Answer(DialogResult.No)
        Ui.Run(Sub() Mdi.PurgeWebLogToolStripMenuItem.PerformClick())
        ' After No, the marked row is still there.
        Assert.Equal(1L, Convert.ToInt64(Ui.Scalar("SELECT COUNT(*) FROM weblab_db.bill WHERE BillNo = 961099")))
        Ui.TakeMessages()
        Ui.Answer(DialogResult.Yes)
        Ui.Run(Sub() Mdi.PurgeWebLogToolStripMenuItem.PerformClick())
        Assert.Contains("Web Log Purged", Ui.TakeMessages())
        ' After Yes, both web tables are empty, not just the marked rows.
        Assert.Equal("0|0", Ui.Scalar("SELECT CONCAT((SELECT COUNT(*) FROM weblab_db.bill), '|', (SELECT COUNT(*) FROM weblab_db.tests))"))
    End Sub

    <Fact>
    Public Sub MenuBarShortcutsFireAsKeyPressesAndCtrlPPrintsTheOpenReport()
        ' As a key press arrives: the focused control's ProcessCmdKey, with the message addressed to that control's window.
        Dim press As Action(Of Control, Keys) = Sub(c, k) GetType(Control).GetMethod("ProcessCmdKey", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, New Object() {Message.Create(c.Handle, &H100, New IntPtr(k And Keys.KeyCode), IntPtr.Zero), k})
        ' F3 with the day grid focused opens patient entry.
        Ui.Run(Sub() press(Mdi.DGW1, Keys.F3))
        Assert.True(Ui.Run(Function() Application.OpenForms.OfType(Of customer1).Any(Function(f) f.Visible)))
        Ui.Run(Sub()
                   Open(Of customer1)().Close()
                   Mdi.Calendar1.SetDate(#2/20/2024#)
                   ' Opens the report for bill 961002 so there is something to print.
                   Raise(Mdi.DGW1, "OnCellClick", New DataGridViewCellEventArgs(0, 1))
               End Sub)
        Dim report As tech = Open(Of tech)()
        Dim pages As Integer = 0
        Ui.Run(Sub()
                   ' Counting PrintPage calls shows that Ctrl+P reached the report's print
                   ' document. The lambda captures pages, which is read after the form closes.
                   AddHandler report.PrintDocument1.PrintPage, Sub() pages += 1
                   press(report.TxtSid, Keys.Control Or Keys.P)
               End Sub)
        Ui.Run(Sub()
                   report.Close()
                   Mdi.Calendar1.SetDate(Date.Today)
               End Sub)
        Assert.NotEqual(0, pages)
    End Sub

    <Fact>
    Public Sub ActivationKeyIsRefused()
        Ui.Answer("1234-5678-9ABC")
        Ui.Run(Sub() Mdi.ExtendLicense1.PerformClick())
        Assert.Contains("Invalid Activation Key", Ui.TakeMessages())
        ' Features and Expired both stay 1 after a refused key.
        Assert.Equal("1|1", Ui.Scalar("SELECT CONCAT(Features, '|', Expired) FROM client"))
    End Sub

End Class
