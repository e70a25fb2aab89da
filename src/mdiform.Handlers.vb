Imports MySql.Data.MySqlClient
Imports Microsoft.VisualBasic
Imports System.Windows.Forms.Form
Imports System.Net
Imports System.Net.Mail
Imports System.IO.Ports
Imports System.Windows
Partial Public Class mdiform
    Inherits System.Windows.Forms.Form
    Implements IMessageFilter

    ''' <summary>
    ''' Writes one row to the Logs table of the ClientID database for each call, on a fresh
    ''' connection that is disposed before returning.
    ''' </summary>
    Sub UpdateLog(ByVal Item As String, ByVal TechID As Integer, ByVal Trans As Integer)
        LogCn = New MySql.Data.MySqlClient.MySqlConnection("server=" + IPAddress + ";Port=" + MySQLPort + ";user id=laboratory;password=YOUR_DB_PASSWORD")
        ' The timestamp comes from this PC's clock. Str pads non-negative numbers with a leading
        ' space, so a TechID of 7 is sent as ' 7' inside quotes.
        LogQuery = "INSERT INTO  `" + ClientID + "`.`Logs`(`Item`,`Date`,`TechId`,`Trans`)" & _
                "VALUES(@Item,'" & Format(Now, "yyyy/MM/dd HH:mm:ss") & "','" & Str(TechID) & "','" & Str(Trans) & "')"
        Dim RetryLog As Boolean = False
        Try
            LogCn.Open()
            Dim LogCMD As New MySqlCommand(LogQuery, LogCn)
            ' Only Item is bound as a parameter, so its text is stored as given even when it
            ' contains quotes.
            LogCMD.Parameters.AddWithValue("@Item", Item)
            Dim LogC As Integer
            LogC = LogCMD.ExecuteNonQuery
            ' A single-row insert reports 1 affected row; 0 means nothing was logged, and the user
            ' is warned without an exception being raised.
            If LogC <= 0 Then
                MsgBox("LOG Updation Failed Please Inform the Software Support", MsgBoxStyle.Critical)
            End If
            LogCn.Close()
        Catch er As MySql.Data.MySqlClient.MySqlException
            ' Only MySqlException is caught here; any other exception reaches the caller. Pressing
            ' Retry writes the entry again once this connection has been released.
            RetryLog = (MessageBox.Show("Cannot connect to database: " & er.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Warning) = DialogResult.Retry)
        Finally
            ' Runs even when Open or ExecuteNonQuery throws, so the connection is released on
            ' every path.
            LogCn.Dispose()
        End Try
        If RetryLog Then
            UpdateLog(Item, TechID, Trans)
        End If
    End Sub

    ''' <summary>A key or mouse message restarts the screen-lock timer.</summary>
    Public Function PreFilterMessage(ByRef m As Message) As Boolean Implements IMessageFilter.PreFilterMessage
        If (m.Msg >= &H100 And m.Msg <= &H109) Or (m.Msg >= &H200 And m.Msg <= &H20E) Then
            Timer1.Stop()
            Timer1.Start()
        End If
        Return False
    End Function

    ''' <summary>
    ''' The start: the ini file beside the program names the schema (ClientID), LoadSettings
    ''' connects and reads the settings, and the login box is shown.
    ''' </summary>
    Private Sub mdiform_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        iniFile = Application.StartupPath & "\easyLAB.ini"
        ClientID = ReadIni(iniFile, "ServerDetails", "ClientID", "labsoft")
        LoadSettings()
        Application.AddMessageFilter(Me)
        ' Mono registers a menu item's shortcut only when the item is added with it or has been laid out; the designer
        ' sets these after adding them with MenuStrip1's layout suspended, so each is added again in its own place.
        For Each Item As ToolStripMenuItem In {CustomerEntryToolStripMenuItem, LockScreen1, tlsPrint}
            MenuStrip1.Items.Insert(MenuStrip1.Items.IndexOf(Item), Item)
        Next
        AutoDr = New AutoCompleteStringCollection
        AutoLoc = New AutoCompleteStringCollection
        LoadNames("Doctors", AutoDr)
        LoadNames("Locations", AutoLoc)
        LoginPanel.Dock = DockStyle.Fill
        LockScreen1_Click(sender, e)
    End Sub

    ''' <summary>Adds every Name of the table to the auto-complete list.</summary>
    Private Sub LoadNames(ByVal Table As String, ByVal Names As AutoCompleteStringCollection)
        Query1 = "SELECT `Name` FROM `" & ClientID & "`.`" & Table & "`;"
        Try
            cn1.Open()
            Dim cmd As New MySqlCommand(Query1, cn1)
            read1 = cmd.ExecuteReader
            While read1.Read()
                Names.Add(Trim(read1("Name")))
            End While
            cn1.Close()
        Catch myerror As MySqlException
            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Warning)
        Finally
            cn1.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' The value of Key in [Section] of a plain INI file (key=value lines), or DefaultValue when
    ''' the file, the section or the key is missing.
    ''' </summary>
    Public Function ReadIni(ByVal FileName As String, ByVal Section As String, ByVal Key As String, ByVal DefaultValue As String) As String
        If Not System.IO.File.Exists(FileName) Then Return DefaultValue
        Dim InSection As Boolean = False
        For Each Line As String In System.IO.File.ReadAllLines(FileName)
            Line = Trim(Line)
            If Line.StartsWith("[") Then
                InSection = (Line.ToLower = "[" & Section.ToLower & "]")
            ElseIf InSection And Line.Contains("=") Then
                If Trim(Line.Substring(0, Line.IndexOf("="))).ToLower = Key.ToLower Then Return Trim(Line.Substring(Line.IndexOf("=") + 1))
            End If
        Next
        Return DefaultValue
    End Function

    ''' <summary>Sets Key in [Section] of the INI file, adding the key, the section or the file as needed.</summary>
    Public Sub writeIni(ByVal FileName As String, ByVal Section As String, ByVal Key As String, ByVal Value As String)
        Dim Lines As New List(Of String)
        If System.IO.File.Exists(FileName) Then Lines.AddRange(System.IO.File.ReadAllLines(FileName))
        Dim i As Integer = Lines.FindIndex(Function(l) Trim(l).ToLower = "[" & Section.ToLower & "]")
        If i < 0 Then
            Lines.Add("[" & Section & "]")
            i = Lines.Count - 1
        End If
        i += 1
        ' Looks through the section's lines for the key; a new key goes at the section's end.
        Do While i < Lines.Count AndAlso Not Trim(Lines(i)).StartsWith("[")
            If Lines(i).Contains("=") AndAlso Trim(Lines(i).Substring(0, Lines(i).IndexOf("="))).ToLower = Key.ToLower Then
                Lines.RemoveAt(i)
                Exit Do
            End If
            i += 1
        Loop
        Lines.Insert(i, Key & "=" & Value)
        System.IO.File.WriteAllLines(FileName, Lines)
    End Sub

    Private Sub BtnGo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnGo.Click
        If Trim(UserName.Text) = "" Or Password.Text = "" Then
            MsgBox("Please Enter User Name and Password", MsgBoxStyle.Exclamation)
            Return
        End If
        Dim LoggedIn As Boolean = False
        ' BINARY makes the password match case by case.
        Query = "SELECT `ID`, `UserName`, `Mode` FROM `" & ClientID & "`.`Login` WHERE `User`=@User and BINARY `Password`=@Password;"
        Try
            cn.Open()
            Dim cmd As New MySqlCommand(Query, cn)
            cmd.Parameters.AddWithValue("@User", Trim(UserName.Text))
            cmd.Parameters.AddWithValue("@Password", Password.Text)
            read = cmd.ExecuteReader
            If read.Read() Then
                Technician = Trim(read("UserName"))
                TechID = read("ID")
                ' The user modes of Manage Users (A = Administrator, C = Technician Incharge,
                ' T = Technician, U = Normal User) or their numbers. Status 1 may change discounts;
                ' 1 and 2 may approve.
                Select Case Trim(read("Mode")).ToUpper
                    Case "A", "1" : Status = 1
                    Case "C", "2" : Status = 2
                    Case "T", "3" : Status = 3
                    Case Else : Status = 4
                End Select
                LoggedIn = True
            Else
                Tries += 1
                MsgBox("Wrong User Name or Password", MsgBoxStyle.Critical)
            End If
            cn.Close()
        Catch myerror As MySqlException
            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Warning)
        Finally
            cn.Dispose()
        End Try
        If LoggedIn Then
            Password.Text = ""
            LoginPanel.Visible = False
            MenuStrip1.Enabled = True
            Panel1.Visible = True
            PopulateTree()
        End If
    End Sub

    Private Sub UserName_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles UserName.KeyDown
        If e.KeyCode = Keys.Enter Then
            Password.Focus()
            e.SuppressKeyPress = True
        End If
    End Sub

    Private Sub Password_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Password.KeyDown
        If e.KeyCode = Keys.Enter Then
            BtnGo.PerformClick()
            e.SuppressKeyPress = True
        End If
    End Sub

    Private Sub LoginPanel_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles LoginPanel.Resize
        Login1.Left = (LoginPanel.Width - Login1.Width) \ 2
        Login1.Top = (LoginPanel.Height - Login1.Height) \ 2
    End Sub

    ''' <summary>The login box over the whole window, with the menus and the day list shut away.</summary>
    Private Sub LockScreen1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LockScreen1.Click
        Password.Text = ""
        MenuStrip1.Enabled = False
        Panel1.Visible = False
        PnlSearch.Visible = False
        LoginPanel.Visible = True
        LoginPanel.BringToFront()
        Login1.Visible = True
        If UserName.Text = "" Then ActiveControl = UserName Else ActiveControl = Password
    End Sub

    ''' <summary>No key or mouse message for Timer1's interval (see PreFilterMessage): the screen locks as LockScreen1 does.</summary>
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        If LockScreen1.Enabled And Not LoginPanel.Visible Then LockScreen1_Click(sender, e)
    End Sub

    ''' <summary>
    ''' Refills DGW1 with the bills of Calendar1's day, coloured as LoadSettings colours them: the
    ''' clinic's bills when Clinic is "clinic only" or the CLINIC view is chosen, else the lab's.
    ''' Hide Printed leaves out the approved bills, whose report approval prints.
    ''' </summary>
    Public Sub PopulateTree()
        If Clinic = "clinic only" Or ClinicView Then
            Query1 = "SELECT  BillNo, Name,Age,Status, date_format(`Date`,_utf8'%h:%i') as Time FROM `" & ClientID & "`.`clinic_dayview` where date(`Date`)=@Day"
        Else
            Query1 = "SELECT  BillNo, Name,Age,Status, date_format(`Date`,_utf8'%h:%i') as Time FROM `" & ClientID & "`.`DayView` where date(`Date`)=@Day"
        End If
        ThisDayName.Text = Calendar1.SelectionRange.Start.ToString("dddd  dd-MMM-yyyy").ToUpper
        Try
            cn1.Open()
            Dim cmd As New MySqlCommand(Query1, cn1)
            cmd.Parameters.AddWithValue("@Day", Calendar1.SelectionRange.Start.ToString("yyyy-MM-dd", System.Globalization.CultureInfo.InvariantCulture))
            read1 = cmd.ExecuteReader
            DGW1.Rows.Clear()
            Dim Remark As String
            While read1.Read()
                Remark = read1("STATUS")
                If Remark = "-1" Or (HidePrinted.Checked And (Remark = "3" Or Remark = "6" Or Remark = "6a" Or Remark = "7" Or Remark = "8" Or Remark = "9")) Then Continue While
                raw = {read1("BillNo"), read1("NAME"), read1("Age"), read1("Time")}
                DGW1.Rows.Add(CType(raw, Object()))
                With DGW1.Rows(DGW1.Rows.Count - 1)
                    If Remark = "1" Or Remark = "5" Or Remark = "6" Or Remark = "7" Or Remark = "9" Then
                        .Cells(0).Style.ForeColor = Color.Green
                    Else
                        .Cells(0).Style.ForeColor = Color.Red
                    End If
                    If Remark = "6" Or Remark = "6a" Or Remark = "7" Or Remark = "3" Or Remark = "9" Then
                        .Cells(1).Style.ForeColor = Color.Green
                    Else
                        .Cells(1).Style.ForeColor = Color.Red
                    End If
                    If Remark = "9" Then
                        .DefaultCellStyle.BackColor = Color.LightBlue
                    Else
                        .DefaultCellStyle.BackColor = Color.White
                    End If
                End With
            End While
            LblStatus.Text = DGW1.Rows.Count
            cn1.Close()
        Catch myerror As MySqlException
            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Warning)
        Finally
            cn1.Dispose()
        End Try
        DGW1.ClearSelection()
    End Sub

    Private Sub Calendar1_DateChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DateRangeEventArgs) Handles Calendar1.DateChanged
        PopulateTree()
    End Sub

    Private Sub HidePrinted_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HidePrinted.CheckedChanged
        PopulateTree()
    End Sub

    Private Sub HideCalendar_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HideCalendar.CheckedChanged
        Calendar1.Visible = Not HideCalendar.Checked
    End Sub

    ''' <summary>ThisDayName shows the day whose list DGW1 shows (PopulateTree writes it); typing in it changes nothing.</summary>
    Private Sub ThisDayName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ThisDayName.TextChanged
        ThisDayName.Text = Calendar1.SelectionRange.Start.ToString("dddd  dd-MMM-yyyy").ToUpper
    End Sub

    Private Sub MenuStrip1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MenuStrip1.KeyPress
    End Sub

    Private Sub DGW1_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DGW1.CellClick
        ' The CLINIC day list holds clinic bills: they open in Clinic Bills.
        If Clinic = "clinic only" Or ClinicView Then
            Clinic_Billdetails.MdiParent = Me
            Clinic_Billdetails.Show()
            Clinic_Billdetails.BringToFront()
            Clinic_Billdetails.TxtBill.Text = DGW1.Item(0, e.RowIndex).Value
            Return
        End If
        tech.TxtSid.Text = DGW1.Item(0, e.RowIndex).Value
        tech.MdiParent = Me
        tech.Show()
        tech.BringToFront()
    End Sub

    ''' <summary>The analyser code (TestCode) of the test, or "" when it has none.</summary>
    Public Function GetTestCode(ByVal TestID As Object) As String
        GetTestCode = ""
        Query1 = "SELECT `TestCode` FROM `" & ClientID & "`.`testdetails` WHERE `TestID`=@TestID;"
        Try
            cn1.Open()
            Dim cmd As New MySqlCommand(Query1, cn1)
            cmd.Parameters.AddWithValue("@TestID", TestID)
            Dim Code As Object = cmd.ExecuteScalar
            If Code IsNot Nothing AndAlso Not IsDBNull(Code) Then GetTestCode = Trim(Code)
            cn1.Close()
        Catch myerror As MySqlException
            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Warning)
        Finally
            cn1.Dispose()
        End Try
    End Function

    Private Sub TlsCustomer_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TlsCustomer.GotFocus, TlsCustomer.Click
        If TlsCustomer.Text = "Search Customer" Then TlsCustomer.Text = ""
    End Sub

    Private Sub TlsCustomer_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TlsCustomer.LostFocus
        TlsCustomer.Text = "Search Customer"
    End Sub

    ''' <summary>Lists the patients matching the text in PnlSearch, matched as the Doctor Booking's search matches.</summary>
    Private Sub TlsCustomer_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TlsCustomer.KeyUp
        If e.KeyCode = Keys.Escape Then
            PnlSearch.Visible = False
            Return
        ElseIf e.KeyCode = Keys.Down Then
            DataGridView1.Focus()
            Return
        End If
        Dim s As String = TlsCustomer.Text.Replace("'", "")
        ' "complete" also matches Email and Location, "minimal" only ID, name and phone, any other
        ' value as "minimal" with at most 100 rows; showIpOp "yes" adds Whatsapp.
        Query = "SELECT * FROM `" & ClientID & "`.`customer` WHERE (cID like @pre OR NAME like @any"
        If showIpOp = "yes" Then Query = Query & " OR Whatsapp like @any"
        If PatientSearch = "complete" Then Query = Query & " OR Email like @pre OR Location like @pre"
        Query = Query & " OR Phone like @pre  )  order by `CID` desc"
        If PatientSearch <> "complete" And PatientSearch <> "minimal" Then Query = Query & " limit 100"
        Try
            cn.Open()
            Dim cmd As New MySqlCommand(Query, cn)
            cmd.Parameters.AddWithValue("@pre", s & "%")
            cmd.Parameters.AddWithValue("@any", "%" & s & "%")
            read = cmd.ExecuteReader
            DataGridView1.Rows.Clear()
            While read.Read()
                DataGridView1.Rows.Add(New Object() {read("cID"), read("NAME"), read("Phone"), read("Email"), read("Location")})
            End While
            PnlSearch.Visible = DataGridView1.Rows.Count > 0
            cn.Close()
        Catch myerror As MySqlException
            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Warning)
        Finally
            cn.Dispose()
        End Try
    End Sub

    Private Sub DataGridView1_CellClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellClick
        OpenPatient(DataGridView1.Item(0, e.RowIndex).Value)
    End Sub

    Private Sub DataGridView1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DataGridView1.KeyDown
        If e.KeyCode = Keys.Enter Then
            e.Handled = True
            OpenPatient(DataGridView1.CurrentRow.Cells(0).Value)
        End If
    End Sub

    Private Sub DataGridView1_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DataGridView1.KeyUp
        If e.KeyCode = Keys.Escape Then PnlSearch.Visible = False
    End Sub

    Private Sub DataGridView1_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGridView1.LostFocus
        PnlSearch.Visible = False
    End Sub

    ''' <summary>Patient Entry with the patient loaded, as its own search pick loads one.</summary>
    Friend Sub OpenPatient(ByVal ID As String)
        PnlSearch.Visible = False
        customer1.MdiParent = Me
        customer1.Show()
        customer1.BringToFront()
        customer1.clear()
        customer1.CusID.Text = ID
        customer1.loadData("CiD", ID)
        customer1.LoadHistory()
        customer1.BtnSave.Text = "&Edit Customer"
    End Sub

    Private Sub tlsReport_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tlsReport.GotFocus, tlsReport.Click
        If tlsReport.Text = "View Report" Then tlsReport.Text = ""
    End Sub

    Private Sub tlsReport_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tlsReport.LostFocus
        tlsReport.Text = "View Report"
    End Sub

    Private Sub tlsReport_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tlsReport.KeyUp
        If e.KeyCode = Keys.Enter And Trim(tlsReport.Text) <> "" Then
            tech.TxtSid.Text = Trim(tlsReport.Text)
            tech.MdiParent = Me
            tech.Show()
            tech.BringToFront()
        End If
    End Sub

    ''' <summary>
    ''' LAB and CLINIC switch the day list and the menus, with the colours LoadSettings gives the
    ''' two items when Clinic is "yes" (the chosen one DeepSkyBlue).
    ''' </summary>
    Private Sub LABTooltem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LABTooltem.Click, CLINICToolItem.Click
        ClinicView = (sender Is CLINICToolItem)
        LABTooltem.BackColor = If(ClinicView, Color.Lavender, Color.DeepSkyBlue)
        CLINICToolItem.BackColor = If(ClinicView, Color.DeepSkyBlue, Color.Lavender)
        dtRpt.Visible = Not ClinicView
        TestEdit.Visible = Not ClinicView
        TestGroupEditer.Visible = Not ClinicView
        EditDefaultValuesToolStripMenuItem.Visible = Not ClinicView
        tlsSpecialTests.Visible = Not ClinicView And EnableCulture <> "no"
        Antibiotics.Visible = Not ClinicView And EnableCulture <> "no"
        EXPORTPRICELISTToolStripMenuItem.Visible = Not ClinicView
        EXPORTCUSTOMERDATAToolStripMenuItem.Visible = Not ClinicView
        tlsAcc.Visible = Not ClinicView
        PopulateTree()
    End Sub

    ''' <summary>The menu items that open a form of their own.</summary>
    Private Sub OpenForm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CustomerEntryToolStripMenuItem.Click, dailycollection.Click, OutSourcingToolStripMenuItem.Click, tlsCustomQuery.Click, UserAdmin.Click, tlsSpecialTests.Click, Antibiotics.Click, tlsOutSource.Click, EXPORTCUSTOMERDATAToolStripMenuItem.Click, BillingToolStripMenuItem.Click, Tlsmenu_ClinicStatement.Click, ItemMasterToolStripMenuItem.Click, BookingToolStripMenuItem.Click
        Dim f As Form
        If sender Is CustomerEntryToolStripMenuItem Then
            f = customer1
        ElseIf sender Is dailycollection Then
            f = FrmStatements
        ElseIf sender Is OutSourcingToolStripMenuItem Then
            f = FrmMultiTests
        ElseIf sender Is tlsCustomQuery Then
            f = frmQuery
        ElseIf sender Is UserAdmin Then
            f = FrmUsers
        ElseIf sender Is tlsSpecialTests Then
            f = SpecialTests
        ElseIf sender Is Antibiotics Then
            f = frmAntibiotics
        ElseIf sender Is tlsOutSource Then
            f = FrmDiscounts
        ElseIf sender Is EXPORTCUSTOMERDATAToolStripMenuItem Then
            f = FrmCustomerData
        ElseIf sender Is BillingToolStripMenuItem Then
            f = Clinic_Billing
        ElseIf sender Is Tlsmenu_ClinicStatement Then
            f = Clinic_Statement
        ElseIf sender Is ItemMasterToolStripMenuItem Then
            f = ItemMaster
        Else
            f = frmDrBooking
        End If
        ' A child made MDI only in its own Load confuses Mono's window manager (X error, and a
        ' paint on the disposed child after it closes).
        f.MdiParent = Me
        f.Show()
        f.BringToFront()
    End Sub

    Private Sub Settings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Settings.Click
        FrmSettings.ShowItems("")
    End Sub

    Private Sub CreateDataStructureToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateDataStructureToolStripMenuItem.Click
        FrmSettings.ShowItems("BackupProgram,BackupFolder")
    End Sub

    ''' <summary>The master tables, each in the one grid editor.</summary>
    Private Sub EditTable_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TestEdit.Click, TestGroupEditer.Click, EditDefaultValuesToolStripMenuItem.Click, DoctorsList.Click, Locations.Click, ConsultingDoctorsToolStripMenuItem.Click, ToolStripMenuItem3.Click, tlsExec.Click, EditLabinfo.Click, PurchaseToolStripMenuItem.Click, ToolStripMenuItem2.Click, PaymentsToolStripMenuItem.Click, PartiesToolStripMenuItem.Click, ProductsToolStripMenuItem.Click
        Dim Item As ToolStripMenuItem = sender
        If sender Is TestEdit Then
            FrmMaster.OpenTable("testdetails", Item.Text)
        ElseIf sender Is TestGroupEditer Then
            FrmMaster.OpenTable("testgroup", Item.Text)
        ElseIf sender Is EditDefaultValuesToolStripMenuItem Then
            FrmMaster.OpenTable("defaultvalues", Item.Text)
        ElseIf sender Is DoctorsList Then
            FrmMaster.OpenTable("Doctors", Item.Text)
        ElseIf sender Is Locations Then
            FrmMaster.OpenTable("Locations", Item.Text)
        ElseIf sender Is ConsultingDoctorsToolStripMenuItem Then
            FrmMaster.OpenTable("cDoctors", Item.Text)
        ElseIf sender Is ToolStripMenuItem3 Then
            FrmMaster.OpenTable("Labs", Item.Text)
        ElseIf sender Is tlsExec Then
            FrmMaster.OpenTable("Executives", Item.Text)
        ElseIf sender Is EditLabinfo Then
            ' Only the lab's own columns: the licence columns of the row are never shown.
            FrmMaster.OpenTable("Client", Item.Text, "`ID`,`NAME`,`Address`,`Phone`,`Timing`,`Email`")
        ElseIf sender Is PurchaseToolStripMenuItem Then
            FrmMaster.OpenTable("Purchases", Item.Text)
        ElseIf sender Is ToolStripMenuItem2 Then
            FrmMaster.OpenTable("Receipts", Item.Text)
        ElseIf sender Is PaymentsToolStripMenuItem Then
            FrmMaster.OpenTable("Payments", Item.Text)
        ElseIf sender Is PartiesToolStripMenuItem Then
            FrmMaster.OpenTable("Parties", Item.Text)
        Else
            FrmMaster.OpenTable("Products", Item.Text)
        End If
    End Sub

    ''' <summary>The Logs rows, newest first, in the read-only grid of the custom query.</summary>
    Private Sub ActivityLogsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ActivityLogsToolStripMenuItem.Click
        frmQuery.MdiParent = Me
        frmQuery.Show()
        frmQuery.BringToFront()
        frmQuery.txtQuery.Text = "select * from `" & ClientID & "`.`Logs` order by `Date` desc, `ID` desc"
        frmQuery.btnRUN.PerformClick()
    End Sub

    Private Sub About_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles About.Click
        MsgBox(ToolStripPending.Text, MsgBoxStyle.Information, "About")
    End Sub

    ''' <summary>The tests and groups with their rates to an Excel file, as Out Sourcing Tests exports its rates.</summary>
    Private Sub EXPORTPRICELISTToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EXPORTPRICELISTToolStripMenuItem.Click
        Query = "SELECT `Code`, `Name`, `Rate`, `Type` FROM `" & ClientID & "`.`TestsNGroups` order by `Type` desc, `Name`;"
        Try
            cn.Open()
            Dim cmd As New MySqlCommand(Query, cn)
            read = cmd.ExecuteReader
            Using xlApp As New OfficeOpenXml.ExcelPackage
            xlApp.Workbook.Properties.Title = "PRICE LIST"
            xlApp.Workbook.Properties.Created = Date.Now
            Dim xlWorkSheet1 As OfficeOpenXml.ExcelWorksheet = xlApp.Workbook.Worksheets.Add("Price List")
            Dim savefiledialog As SaveFileDialog = New SaveFileDialog()
            savefiledialog.Filter = "Excel  File (*.xls)|*.xls*|All files (*.*)|*.*"
            savefiledialog.Title = "SELECT EXCEL FILE NAME AND PATH"
            savefiledialog.DefaultExt = "xlsx"
            savefiledialog.FileName = "PRICE_LIST.xlsx"
            If savefiledialog.ShowDialog() = DialogResult.OK Then
                If savefiledialog.FileName <> "" Then
                    Dim row As Integer = 1
                    Dim Heads() As String = {"Code", "Name", "Rate", "Type"}
                    For c As Integer = 1 To 4
                        xlWorkSheet1.Cells(row, c).Value = Heads(c - 1)
                        xlWorkSheet1.Cells(row, c).Style.Font.Bold = True
                    Next
                    xlWorkSheet1.Column(2).Width = 40
                    While read.Read
                        row += 1
                        xlWorkSheet1.Cells(row, 1).Value = read.Item("Code")
                        xlWorkSheet1.Cells(row, 2).Value = read.Item("Name")
                        xlWorkSheet1.Cells(row, 3).Value = read.Item("Rate")
                        xlWorkSheet1.Cells(row, 4).Value = read.Item("Type")
                    End While
                    ' ".xlsx" is added only when "xlsx" appears nowhere in the chosen path.
                    If savefiledialog.FileName.Contains("xlsx") Then
                        xlApp.SaveAs(New IO.FileInfo(savefiledialog.FileName))
                    Else
                        xlApp.SaveAs(New IO.FileInfo(savefiledialog.FileName & ".xlsx"))
                    End If
                    MsgBox("Data Exported Successfully", MsgBoxStyle.Information)
                Else
                    MsgBox("No File Name Selected")
                End If
            End If
            End Using
            cn.Close()
        Catch myerror As MySqlException
            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Warning)
        Finally
            cn.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Turns CBC listening on or off: ListenCBC in the ini file and the port CbcPort on PortCBC at
    ''' BaudCBC. Nothing reads the port yet; a port that cannot open leaves listening off.
    ''' </summary>
    Private Sub CBCLISTENToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBCLISTENToolStripMenuItem.Click
        If CBCLISTENToolStripMenuItem.Checked Then
            If CbcPort.IsOpen Then CbcPort.Close()
            CBCLISTENToolStripMenuItem.Checked = False
            ListenCBC = "no"
        Else
            Try
                CbcPort.PortName = PortCBC
                CbcPort.BaudRate = BaudCBC
                CbcPort.Open()
                CBCLISTENToolStripMenuItem.Checked = True
                ListenCBC = "yes"
            Catch ex As Exception
                MsgBox("Cannot open the CBC port " & PortCBC & " : " & ex.Message, MsgBoxStyle.Exclamation)
            End Try
        End If
        writeIni(iniFile, "CBCSettings", "ListenCBC", ListenCBC)
    End Sub

    ''' <summary>After a typed YES, deletes the day-to-day rows; masters, users and settings stay.</summary>
    Private Sub CLEARDATAToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CLEARDATAToolStripMenuItem.Click
        Dim MyV As Object = InputBox("Type " & Chr(34) & "YES" & Chr(34) & " to delete all bills, their tests and receipts, clinic bills and bookings", "Clear Data", "NO")
        If Trim(MyV).ToLower <> "yes" Then
            MsgBox("Data not Cleared")
            Return
        End If
        Query = ""
        For Each Table As String In {"Tests", "BillReceipt", "Bill", "clinic_bill_items", "clinic_billreceipt", "clinic_bill", "dbooking"}
            Query = Query & "DELETE FROM `" & ClientID & "`.`" & Table & "`; "
        Next
        Try
            cn.Open()
            Dim cmd As New MySqlCommand(Query, cn)
            cmd.ExecuteNonQuery()
            cn.Close()
            MsgBox("Data Cleared")
        Catch myerror As MySqlException
            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Warning)
        Finally
            cn.Dispose()
        End Try
        PopulateTree()
    End Sub

    ''' <summary>After a Yes, deletes the web database's copies of the reports (the tables UpLoadResult fills).</summary>
    Private Sub PurgeWebLogToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PurgeWebLogToolStripMenuItem.Click
        If MsgBox("Delete all the reports uploaded to the web database?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question) <> MsgBoxResult.Yes Then Return
        QueryWeb = "DELETE FROM `tests`; DELETE FROM `cbc-sysmex`; DELETE FROM `bill`; DELETE FROM `customer`;"
        Try
            CnWeb.Open()
            Dim cmd As New MySqlCommand(QueryWeb, CnWeb)
            cmd.ExecuteNonQuery()
            CnWeb.Close()
            MsgBox("Web Log Purged")
        Catch myerror As MySqlException
            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Warning)
        Finally
            CnWeb.Dispose()
        End Try
    End Sub

    ''' <summary>Ctrl+P: the active report (tech) prints as its enabled PRINT button does, even before VIEW REPORT shows it; other windows print nothing here.</summary>
    Private Sub tlsPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tlsPrint.Click
        If TypeOf ActiveMdiChild Is tech AndAlso CType(ActiveMdiChild, tech).Button3.Enabled Then CType(ActiveMdiChild, tech).Button3_Click(sender, e)
    End Sub

    ''' <summary>No activation key is made here: every key is refused and the licence stays as it is.</summary>
    Private Sub ExtendLicense1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExtendLicense1.Click, btnContinue.Click
        Dim Key As String = InputBox("Please Enter the Activation Key", "Activate License")
        If Key <> "" Then MsgBox("Invalid Activation Key. Please contact customer support.", MsgBoxStyle.Critical)
    End Sub

End Class
