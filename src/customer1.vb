' Runs a patient entry form that works on the `customer` and `Bill` tables inside the schema named
' by mdiform.ClientID. The load handler applies mdiform's settings to fonts, visibility, check
' boxes and focus, then fetches the next free patient and bill numbers. Typing feeds searchname,
' which fills a drop-down grid of matches; loadData then shows one patient and locks its fields,
' and LoadHistory lists that patient's bills. Every query shares the class-level cn, read and
' Query. Each method opens cn and closes it itself, except GetCid, which needs the caller to hold
' cn open.
Imports MySql.Data.MySqlClient
Imports Spire.Barcode
Imports System.Drawing.Printing

Partial Public Class customer1
    Inherits System.Windows.Forms.Form

    Private WithEvents Bcc1 As Spire.Barcode.Forms.BarCodeControl

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Makes this form an MDI child of mdiform at its top-left corner, with the edit panel
        ' fixed 188 pixels down.
        Me.MdiParent = mdiform
        Me.Left = 0
        Me.Top = 0
        pnlEdit.Left = 0
        pnlEdit.Top = 188
        ' The custom format "9" has no digit placeholder, so it always yields the text "9"
        ' whatever the form's size. Each grid therefore gets a 9-point font in its own family.
        Me.DataGridView1.DefaultCellStyle.Font = New Font(Me.DataGridView1.DefaultCellStyle.Font.FontFamily, Me.Font.Size.ToString("9"))
        Me.DataGridView1.ColumnHeadersDefaultCellStyle.Font = New Font(Me.DataGridView1.ColumnHeadersDefaultCellStyle.Font.FontFamily, Me.Font.Size.ToString("9"))
        Me.DGW1.DefaultCellStyle.Font = New Font(Me.DGW1.DefaultCellStyle.Font.FontFamily, Me.Font.Size.ToString("9"))
        Me.DGW1.ColumnHeadersDefaultCellStyle.Font = New Font(Me.DGW1.ColumnHeadersDefaultCellStyle.Font.FontFamily, Me.Font.Size.ToString("9"))
        Me.DgwTests.DefaultCellStyle.Font = New Font(Me.DgwTests.DefaultCellStyle.Font.FontFamily, Me.Font.Size.ToString("9"))
        Me.DgwTests.ColumnHeadersDefaultCellStyle.Font = New Font(Me.DgwTests.ColumnHeadersDefaultCellStyle.Font.FontFamily, Me.Font.Size.ToString("9"))
        ' Features "1" hides the history group, "2" shows it without the IP box, and "3" shows
        ' both. Any other value leaves the designer's visibility. Only "3" keeps mdiform.showIpOp
        ' as it was, and the showIpOp check further down can still hide the IP box again.
        If mdiform.Features = "1" Then
            GrpHistory.Visible = False
            mdiform.showIpOp = "no"
        ElseIf mdiform.Features = "2" Then
            GrpHistory.Visible = True
            txtIP.Visible = False
            lblIP.Visible = False
            mdiform.showIpOp = "no"
        ElseIf mdiform.Features = "3" Then
            GrpHistory.Visible = True
            txtIP.Visible = True
            lblIP.Visible = True
        End If

        If mdiform.PrinterType.ToLower = "laser" Then
            PrnLaser.Checked = True
        Else
            PrnLaser.Checked = False
        End If
        cbodr.AutoCompleteCustomSource = mdiform.AutoDr
        cusAdd.AutoCompleteCustomSource = mdiform.AutoLoc
        DgwTests.Visible = False
        If mdiform.AutoPrint = "yes" Then
            ChkPrint.Checked = True
        Else : ChkPrint.Checked = False
        End If
        ' This test is inverted: DuplicateBill "yes" leaves chkBill unchecked.
        If mdiform.DuplicateBill = "yes" Then
            chkBill.Checked = False
        Else : chkBill.Checked = True
        End If

        If mdiform.PrintTestRequest = "yes" Then
            chkTestRequest.Checked = True
        Else : chkTestRequest.Checked = False
        End If

        ' This check runs after the Features block, so it decides the IP box's final visibility. A
        ' hidden box holds a single space, but clear and the two other reset methods put it back
        ' to "".
        If mdiform.showIpOp = "yes" Then
            lblIP.Visible = True
            txtIP.Text = ""
            txtIP.Visible = True
        Else
            lblIP.Visible = False
            txtIP.Text = " "
            txtIP.Visible = False
        End If

        ' Under "restrict", only Status 1 may type a discount. With any other BillDiscount value,
        ' ReadOnly keeps its designer setting.
        If mdiform.BillDiscount = "restrict" Then
            If Not mdiform.Status = 1 Then
                TxtDiscount.ReadOnly = True
            Else
                TxtDiscount.ReadOnly = False
            End If
        End If

        If mdiform.CusStart.ToLower = "title" Then
            CusTitle.Focus()
        Else
            CusName.Focus()
        End If

        ' Column index 4 of DGW1 is shown unless DoubleRates is exactly "no".
        If mdiform.DoubleRates = "no" Then
            DGW1.Columns(4).Visible = False
        End If

        ' On an empty form, both the next patient number and the next bill number are fetched. If
        ' the name box already has text, only the bill number is fetched and CusID keeps its
        ' value.
        If CusName.Text = "" Then
            LoadNextCIDNumber()
        Else
            LoadNextBillNumber()
        End If

    End Sub


    Private Sub LoadNextCIDNumber()
        ' An aggregate with no GROUP BY returns one row even on an empty table, so the Else
        ' branches below are not reached in practice. IFNULL starts patient numbers at 500001;
        ' otherwise the result is max+1, e.g. 500041 gives 500042.
        Query = "SELECT ifnull(max(`CID`)+1,500001) as `NextCID` FROM `" & mdiform.ClientID & "`.`Customer`"
        Try
            cn.Open()
            Dim cm As New MySqlCommand(Query, cn)
            read = cm.ExecuteReader
            If read.HasRows = True Then
                Do While read.Read
                    CusID.Text = read("NextCID")
                Loop
            Else : CusID.Text = ""
            End If
            read.Close()

            ' Reuses the connection opened above. Bill numbers start at 100001 when the table is
            ' empty.
            Query = "SELECT ifnull(max(`BillNo`)+1,100001) as `NextBill` FROM `" & mdiform.ClientID & "`.`Bill`"
            cm = New MySqlCommand(Query, cn)
            read = cm.ExecuteReader
            If read.HasRows = True Then
                Do While read.Read
                    lblBillNo.Text = read("NextBill")
                Loop
            Else : lblBillNo.Text = ""
            End If
            read.Close()
            cn.Close()
        Catch ex As MySqlException
            ' Only MySqlException is caught, and the button the user picks is ignored. Other
            ' exception types propagate to the caller.
            MessageBox.Show("Cannot connect to database: " & ex.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)
        Finally
            cn.Dispose()
        End Try
    End Sub

    Private Sub LoadNextBillNumber()
        ' Same query as the second half of LoadNextCIDNumber, for when the patient number is
        ' already known.
        Query = "SELECT ifnull(max(`BillNo`)+1,100001) as `NextBill` FROM `" & mdiform.ClientID & "`.`Bill`"
        Try
            cn.Open()
            Dim cm As New MySqlCommand(Query, cn)
            read = cm.ExecuteReader
            If read.HasRows = True Then
                Do While read.Read
                    lblBillNo.Text = read("NextBill")
                Loop
            Else : lblBillNo.Text = ""
            End If
            read.Close()
            cn.Close()
        Catch ex As MySqlException
            MessageBox.Show("Cannot connect to database: " & ex.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)
        Finally
            cn.Dispose()
        End Try
    End Sub

    Friend Sub clear()
        ' Resets the whole form for a new patient: OldUser and TestsToRequest are cleared, and the
        ' boxes loadData disabled are enabled again. CusID is left empty rather than refilled with
        ' the next number.
        OldUser = False
        TestsToRequest = ""
        CusTitle.Enabled = True
        CusAge.Enabled = True
        CusMonth.Enabled = True
        male.Enabled = True
        female.Enabled = True
        CusMob.Enabled = True
        CusEmail.Enabled = True
        cusAdd.Enabled = True
        cbodr.Enabled = True
        txtIP.Enabled = True

        txtIP.Text = ""
        CusID.Text = ""
        ' Selecting index 0 and then blanking Text leaves the title combo empty instead of showing
        ' the first item.
        CusTitle.SelectedIndex = 0
        CusTitle.Text = ""
        CusName.Text = ""
        CusAge.Text = ""
        CusMonth.Text = ""
        male.Checked = True
        CusMob.Text = ""
        CusEmail.Text = ""
        cusAdd.Text = ""
        cbodr.Text = ""
        GrdHistory.Rows.Clear()
        BtnSave.Enabled = True
        BtnSave.Text = "&Save Customer"
        DataGridView1.Visible = False
        Passwd.Text = ""
        resetcolor()
        If mdiform.CusStart.ToLower = "title" Then
            CusTitle.Focus()
        Else
            CusName.Focus()
        End If

        cn.Close()

    End Sub
    ''' <summary>
    ''' Does the same as clear but keeps the name text, OldUser and TestsToRequest, so whatever was
    ''' typed in the name box survives.
    ''' </summary>
    Private Sub ClearCustData()
        CusTitle.Enabled = True
        CusAge.Enabled = True
        CusMonth.Enabled = True
        male.Enabled = True
        female.Enabled = True
        CusMob.Enabled = True
        CusEmail.Enabled = True
        cusAdd.Enabled = True
        cbodr.Enabled = True
        txtIP.Enabled = True

        txtIP.Text = ""
        CusID.Text = ""
        CusTitle.SelectedIndex = 0
        CusTitle.Text = ""
        CusAge.Text = ""
        CusMonth.Text = ""
        male.Checked = True
        CusMob.Text = ""
        CusEmail.Text = ""
        cusAdd.Text = ""
        cbodr.Text = ""
        GrdHistory.Rows.Clear()
        BtnSave.Enabled = True
        BtnSave.Text = "&Save Customer"
        DataGridView1.Visible = False
        Passwd.Text = ""
        resetcolor()
        If mdiform.CusStart.ToLower = "title" Then
            CusTitle.Focus()
        Else
            CusName.Focus()
        End If

        cn.Close()

    End Sub
    ''' <summary>
    ''' A lighter reset than ClearCustData. It leaves the title selection index, the search grid's
    ''' visibility, the box colours, focus and cn alone, so it can run while the match list is still
    ''' open.
    ''' </summary>
    Private Sub ClearCustDetails()
        CusTitle.Enabled = True
        CusAge.Enabled = True
        CusMonth.Enabled = True
        male.Enabled = True
        female.Enabled = True
        CusMob.Enabled = True
        CusEmail.Enabled = True
        cusAdd.Enabled = True
        cbodr.Enabled = True
        txtIP.Enabled = True

        txtIP.Text = ""
        CusID.Text = ""
        CusTitle.Text = ""
        CusAge.Text = ""
        CusMonth.Text = ""
        male.Checked = True
        CusMob.Text = ""
        CusEmail.Text = ""
        cusAdd.Text = ""
        cbodr.Text = ""
        GrdHistory.Rows.Clear()
        BtnSave.Enabled = True
        BtnSave.Text = "&Save Customer"

        Passwd.Text = ""


    End Sub

    ''' <summary>
    ''' The boxes VerifyData (and a missing doctor) mark in colour go back to white.
    ''' </summary>
    Private Sub resetcolor()
        CusName.BackColor = Color.White
        CusAge.BackColor = Color.White
        CusMob.BackColor = Color.White
        CusEmail.BackColor = Color.White
        cusAdd.BackColor = Color.White
        cbodr.BackColor = Color.White
    End Sub

    ''' <summary>
    ''' Fills DataGridView1 with the patients matching the box's text and shows it under that box,
    ''' as frmDrBooking does. It is hidden when nothing matches.
    ''' </summary>
    Private Sub searchname(ByVal but As TextBox)
        ' Single quotes are stripped before matching. KeySender records which box asked, for code
        ' outside this method.
        Dim s As String = but.Text.Replace("'", "")
        KeySender = but
        ' "complete" also matches Email and Location. "minimal" matches only ID, name and phone.
        ' Any other value matches like "minimal" but returns at most 100 rows. With showIpOp
        ' "yes", Whatsapp is also searched as a substring.
        If mdiform.PatientSearch = "complete" Then
            If mdiform.showIpOp = "yes" Then
                Query = "SELECT * FROM `" & mdiform.ClientID & "`.`customer` WHERE (cID like @pre OR NAME like @any OR Whatsapp like @any  OR Email like @pre OR Location like @pre OR Phone like @pre  )  order by `CID` desc"
            Else
                Query = "SELECT * FROM `" & mdiform.ClientID & "`.`customer` WHERE (cID like @pre OR NAME like @any OR Email like @pre OR Location like @pre OR Phone like @pre  )  order by `CID` desc"
            End If
        ElseIf mdiform.PatientSearch = "minimal" Then
            If mdiform.showIpOp = "yes" Then
                Query = "SELECT * FROM `" & mdiform.ClientID & "`.`customer` WHERE (cID like @pre OR NAME like @any OR Whatsapp like @any OR Phone like @pre  )  order by `CID` desc"
            Else
                Query = "SELECT * FROM `" & mdiform.ClientID & "`.`customer` WHERE (cID like @pre OR NAME like @any OR Phone like @pre  )  order by `CID` desc"
            End If
        Else
            If mdiform.showIpOp = "yes" Then
                Query = "SELECT * FROM `" & mdiform.ClientID & "`.`customer` WHERE (cID like @pre OR NAME like @any OR Whatsapp like @any OR Phone like @pre  )  order by `CID` desc limit 100"
            Else
                Query = "SELECT * FROM `" & mdiform.ClientID & "`.`customer` WHERE (cID like @pre OR NAME like @any OR Phone like @pre  )  order by `CID` desc limit 100"
            End If
        End If
        Try
            cn.Open()
            Dim cm As New MySqlCommand(Query, cn)
            ' @pre matches from the start and @any matches anywhere. Typing "ra" finds the name
            ' "Sara" but only IDs, phones, emails or locations that begin with "ra".
            cm.Parameters.AddWithValue("@pre", s & "%")
            cm.Parameters.AddWithValue("@any", "%" & s & "%")
            read = cm.ExecuteReader
            If read.HasRows = True Then
                DataGridView1.Top = but.Bottom
                DataGridView1.Left = but.Left
                DataGridView1.Rows.Clear()
                Do While read.Read = True
                    Dim Age As String = ""
                    Dim ag As String = ""
                    ' Age 0 shows nothing. Str puts a leading space before a positive number, so
                    ' age 35 with an empty Month is shown as "NAME ( 35)".
                    If read("Age") <> 0 Then Age = Str(read("Age"))
                    If read("Month") <> "" Then ag = " " + read("Month")
                    raw = New String() {read("cID"), read("NAME") + " (" + Age + ag + ")", read("Phone"), read("Email"), read("Location")}
                    DataGridView1.Rows.Add(raw)
                Loop
                ' Rows are 22 pixels tall, plus one for the header. For example, 5 rows give a
                ' 132-pixel grid and 13 rows give 308. From 14 rows upward (308 ≥ 290) the height
                ' is left as it was.
                If DataGridView1.Rows.Count * 22 < 290 Then
                    DataGridView1.Height = (DataGridView1.Rows.Count + 1) * 22
                End If
                DataGridView1.Visible = True
            Else
                DataGridView1.Visible = False
            End If
            cn.Close()
        Catch myerror As MySqlException
            MessageBox.Show("Cannot connect to database: " + myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Warning)
        Finally
            cn.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Shows the patient whose Field (e.g. "CiD") equals Value and locks the fields as a saved
    ''' patient's are, so the form treats it as an existing patient (OldUser).
    ''' </summary>
    Friend Sub loadData(ByVal Field As String, ByVal Value As String)
        ' Field is placed into the SQL as a column name, and Value goes in as a parameter.
        Query = "SELECT * FROM `" & mdiform.ClientID & "`.`customer` WHERE `" & Field & "` = @Value;"
        Try
            cn.Open()
            Dim cm As New MySqlCommand(Query, cn)
            cm.Parameters.AddWithValue("@Value", Value)
            read = cm.ExecuteReader
            ' Only the first matching row is read. With no match the form and OldUser stay
            ' unchanged. CusID is never set here, so a caller that needs LoadHistory must fill it
            ' separately.
            If read.Read Then
                CusTitle.Text = read("Title")
                CusName.Text = read("NAME")
                If read("AGE") <> 0 Then CusAge.Text = read("AGE") Else CusAge.Text = ""
                CusMonth.Text = read("Month")
                ' The Sex column is compared with the text "True" to decide whether male is
                ' checked.
                male.Checked = (read("Sex") = "True")
                CusMob.Text = read("Phone")
                CusEmail.Text = read("Email")
                cusAdd.Text = read("Location")
                txtIP.Text = read("Whatsapp")
                Passwd.Text = read("Password")
                cbodr.Text = read("Referrer")
                OldUser = True
                ' The name, referrer and IP/Whatsapp boxes stay enabled, so these can still be
                ' changed for an existing patient.
                CusTitle.Enabled = False
                CusAge.Enabled = False
                CusMonth.Enabled = False
                male.Enabled = False
                female.Enabled = False
                CusMob.Enabled = False
                CusEmail.Enabled = False
                cusAdd.Enabled = False
                BtnSave.Text = "&Edit Customer"
                btnSaveCus.Text = "&Edit Customer"
            End If
            cn.Close()
        Catch myerror As MySqlException
            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)
        Finally
            cn.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Lists this patient's bills, newest first: column 0 the bill number, column 1 the date.
    ''' </summary>
    Friend Sub LoadHistory()
        ' The grid is cleared first, so a failed query leaves it empty rather than showing the
        ' previous patient's bills.
        GrdHistory.Rows.Clear()
        ' The date comes back as text in day-month-year order with dashes. It is looked up by
        ' whatever CusID.Text currently holds.
        Query = "SELECT `BillNo`, date_format(`Date`, '%d-%m-%Y') as `BillDate` FROM `" & mdiform.ClientID & "`.`Bill` WHERE `cID` = @cID order by `BillNo` desc;"
        Try
            cn.Open()
            Dim cm As New MySqlCommand(Query, cn)
            cm.Parameters.AddWithValue("@cID", CusID.Text)
            read = cm.ExecuteReader
            Do While read.Read
                GrdHistory.Rows.Add(CStr(read("BillNo")), CStr(read("BillDate")))
            Loop
            cn.Close()
        Catch myerror As MySqlException
            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)
        Finally
            cn.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' True when the patient ID already has a row. A database error shows a message and returns
    ''' False, so an unreachable server looks the same as an unknown ID.
    ''' </summary>
    Private Function IdExist(ByVal id As String) As Boolean
        Dim Found As Boolean = False
        Query = "SELECT `cID` FROM `" & mdiform.ClientID & "`.`customer` WHERE `cID` = @cID;"
        Try
            cn.Open()
            Dim cm As New MySqlCommand(Query, cn)
            cm.Parameters.AddWithValue("@cID", id)
            read = cm.ExecuteReader
            Found = read.HasRows
            cn.Close()
        Catch myerror As MySqlException
            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)
        Finally
            cn.Dispose()
        End Try
        Return Found
    End Function

    ''' <summary>
    ''' The cID of the patient row just inserted with these values (the pin is new for each
    ''' insert). It runs on cn, which the caller holds open.
    ''' </summary>
    Private Function GetCid(ByVal CName As String, ByVal CAge As String, ByVal CLocation As String, ByVal CMobile As String, ByVal CEmail As String, ByVal Pin As String) As String
        ' Returns "" when no row matches all six values. If several match, the highest cID wins.
        ' The reader is closed but cn is not, so the caller can keep using the connection.
        Dim NewCid As String = ""
        Dim cm As New MySqlCommand("SELECT `cID` FROM `" & mdiform.ClientID & "`.`customer` WHERE `NAME`=@NAME and `AGE`=@AGE and `Location`=@Location and `Phone`=@Phone and `Email`=@Email and `Password`=@Password order by `cID` desc limit 1;", cn)
        cm.Parameters.AddWithValue("@NAME", CName)
        cm.Parameters.AddWithValue("@AGE", CAge)
        cm.Parameters.AddWithValue("@Location", CLocation)
        cm.Parameters.AddWithValue("@Phone", CMobile)
        cm.Parameters.AddWithValue("@Email", CEmail)
        cm.Parameters.AddWithValue("@Password", Pin)
        read = cm.ExecuteReader
        If read.Read Then NewCid = read("cID")
        read.Close()
        Return NewCid
    End Function

    ''' <summary>
    ''' Loads the header and footer images of the Client row with ID 'A01' into the shared Header
    ''' and Footer streams.
    ''' </summary>
    Private Sub SetHeaderNFooter()
        Query = "SELECT `Header`, `Footer` FROM `" & mdiform.ClientID & "`.`Client` WHERE `ID` ='A01';"
        Dim retry As Boolean = False
        Try
            cn.Open()
            Dim cmd As New MySqlCommand(Query, cn)
            read = cmd.ExecuteReader
            If read.HasRows Then
                Do While read.Read
                    ' A NULL column leaves that stream as it was before. Only a missing row resets
                    ' both to Nothing.
                    If Not IsDBNull(read.Item("Header")) Then Header = New IO.MemoryStream(CType(read.Item("Header"), Byte()))
                    If Not IsDBNull(read.Item("Footer")) Then Footer = New IO.MemoryStream(CType(read.Item("Footer"), Byte()))
                Loop
            Else
                Header = Nothing : Footer = Nothing
            End If
            cn.Close()
        Catch myerror As MySqlException
            If MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation) = DialogResult.Retry Then retry = True
        Finally
            cn.Dispose()
        End Try
        ' Choosing Retry calls this method again after cn is disposed. It repeats until the load
        ' succeeds or the user picks Cancel.
        If retry Then SetHeaderNFooter()
    End Sub

End Class
