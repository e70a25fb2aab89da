' Manages clinic patients in the customer table of the database named by mdiform.ClientID, and
' lists each patient's clinic bills. Typing in the name box runs searchname, which fills the
' pop-up grid DataGridView1. Picking a row with a click or Enter runs clear, loadData and
' LoadHistory in that order, which locks the fields and puts the save button into edit mode.
' BtnSave either unlocks the fields or writes them, as an UPDATE when CusID already exists and
' otherwise as an INSERT with a generated password; VerifyData must pass before either write. All
' database methods share the form-level connection cn, the command text Query and the reader read,
' and each opens and closes cn itself, so one call must finish before the next starts.
Imports MySql.Data.MySqlClient
Partial Public Class Clinic_Billing
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Has three outcomes. In edit mode it only unlocks the fields. With a CusID that exists it
    ''' updates that row, and in any other case it inserts a new row. A failed VerifyData writes
    ''' nothing, but the tree is still refreshed at the end.
    ''' </summary>
    Private Sub BtnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.Click
        Dim Action As String = ""
        ' The button text is the mode flag. "&Edit Customer" is set after a successful save or
        ' after a search pick, and this branch switches both save buttons to "&Save Customer".
        If BtnSave.Text = "&Edit Customer" Then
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
            BtnSave.Text = "&Save Customer"
            btnSaveCus.Text = "&Save Customer"
            ' While CustomerEdit is True, CusName_KeyUp stops searching, so typing a corrected
            ' name does not pop up the match list.
            CustomerEdit = True
            Exit Sub
        End If

        ' On Load, CusID holds the next free number from LoadNextCIDNumber, so a new patient
        ' reaches IdExist with that number, finds no row and takes the INSERT branch below.
        If CusID.Text <> "" Then
            If IdExist(CusID.Text) Then
                If VerifyData() Then
                    ' Password is written back from Passwd.Text, which loadData filled, so the
                    ' stored password stays as it was. Date is not in the SET list, so the
                    ' creation date is kept.
                    Query = "UPDATE `" & mdiform.ClientID & "`.`customer` SET `NAME` =@name, Title= @title, Phone= @phone, Whatsapp= @whatsapp, Email= @email, Sex= @sex, AGE= @age, Month= @month, Password= @password,Location= @location"
                    Query = Query & " WHERE `cID` = @cid;"
                    ' Logs the first 10 characters of the technician name with TechID and code
                    ' 120. The insert below uses 119, and the insert for an empty CusID logs
                    ' nothing.
                    mdiform.UpdateLog(Mid(mdiform.Technician, 1, 10), mdiform.TechID, 120)
                    Try
                        cn.Open()
                        Dim SQLcommand As New MySqlCommand(Query, cn)
                        SQLcommand.Parameters.AddWithValue("@name", CusName.Text)
                        SQLcommand.Parameters.AddWithValue("@title", CusTitle.Text)
                        SQLcommand.Parameters.AddWithValue("@phone", CusMob.Text)
                        SQLcommand.Parameters.AddWithValue("@whatsapp", txtIP.Text)
                        SQLcommand.Parameters.AddWithValue("@email", CusEmail.Text)
                        ' Sex is stored as the text of male.Checked, "True" or "False", and
                        ' loadData compares against "True" when reading it back.
                        SQLcommand.Parameters.AddWithValue("@sex", male.Checked.ToString)
                        ' Str(Val(...)) keeps only the leading number. "25y" gives Val 25, which
                        ' Str turns into " 25" with a leading space, and an empty box gives " 0".
                        ' loadData shows a stored 0 as an empty box.
                        SQLcommand.Parameters.AddWithValue("@age", Str(Val(CusAge.Text)))
                        SQLcommand.Parameters.AddWithValue("@month", CusMonth.Text)
                        SQLcommand.Parameters.AddWithValue("@password", Passwd.Text)
                        SQLcommand.Parameters.AddWithValue("@location", cusAdd.Text)
                        SQLcommand.Parameters.AddWithValue("@cid", CusID.Text)
                        Dim reader As Integer = SQLcommand.ExecuteNonQuery()
                        ' When the command reports no rows, the fields stay editable and the
                        ' buttons keep "&Save Customer", so the user can try again.
                        If reader > 0 Then
                            ' Only these eight controls are locked again; cbodr and txtIP stay
                            ' enabled after the save.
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
                            CustomerEdit = False
                        Else
                            MsgBox("Record is not Updated")
                        End If
                        cn.Close()
                    Catch myerror As MySqlException
                        MessageBox.Show("Cannot connect to database: " & myerror.Message, _
                                      "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)

                    Finally
                        cn.Dispose()
                    End Try
                End If
            ElseIf VerifyData() Then
                ' Reached when CusID holds an ID with no row, such as the suggested next number.
                ' That number is not sent; cID comes from the database.
                Query = "INSERT INTO  `" & mdiform.ClientID & "`.`customer`(`Date`,`Phone`,`Whatsapp`,`Email`,`NAME`,`Sex`,`AGE`,`Month`,`Location`,`Title`,`Password`)" & _
                "VALUES("
                Query = Query & _
                "@date,@phone,@whatsapp,@email,@name,@sex,@age,@month,@location,@title,@password);"
                ' The creation time is sent as text in year/month/day order with 24-hour time.
                Dim NewDate As String = Format(Now(), "yyyy/MM/dd HH:mm:ss")
                ' GeneratePassword also puts the new password into Passwd, so the user sees what
                ' was stored.
                Dim NewPassword As String = GeneratePassword()
                mdiform.UpdateLog(Mid(mdiform.Technician, 1, 10), mdiform.TechID, 119)
                Try
                    cn.Open()
                    Dim SQLcommand As New MySqlCommand(Query, cn)
                    SQLcommand.Parameters.AddWithValue("@date", NewDate)
                    SQLcommand.Parameters.AddWithValue("@phone", CusMob.Text)
                    SQLcommand.Parameters.AddWithValue("@whatsapp", txtIP.Text)
                    SQLcommand.Parameters.AddWithValue("@email", CusEmail.Text)
                    SQLcommand.Parameters.AddWithValue("@name", CusName.Text)
                    SQLcommand.Parameters.AddWithValue("@sex", male.Checked.ToString)
                    SQLcommand.Parameters.AddWithValue("@age", Str(Val(CusAge.Text)))
                    SQLcommand.Parameters.AddWithValue("@month", CusMonth.Text)
                    SQLcommand.Parameters.AddWithValue("@location", cusAdd.Text)
                    SQLcommand.Parameters.AddWithValue("@title", CusTitle.Text)
                    SQLcommand.Parameters.AddWithValue("@password", NewPassword)
                    Dim reader As Integer = SQLcommand.ExecuteNonQuery()
                    If reader > 0 Then
                        ' Replaces the shown ID with the one the database actually assigned, which
                        ' can differ from the number LoadNextCIDNumber suggested.
                        CusID.Text = SQLcommand.LastInsertedId()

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
                    Else
                        MsgBox("Record is not Inserted")
                    End If
                    cn.Close()
                Catch myerror As MySqlException
                    MessageBox.Show("Cannot connect to database: " & myerror.Message, _
                                  "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)

                Finally
                    cn.Dispose()
                End Try
            End If
        Else
            ' An empty CusID, for example after clear, takes this insert path. It matches the one
            ' above but writes no log entry.
            If VerifyData() Then
                Query = "INSERT INTO  `" & mdiform.ClientID & "`.`customer`(`Date`,`Phone`,`Whatsapp`,`Email`,`NAME`,`Sex`,`AGE`,`Month`,`Location`,`Title`,`Password`)" & _
                "VALUES("
                Query = Query &
                     "@date,@phone,@whatsapp,@email,@name,@sex,@age,@month,@location,@title,@password);"
                Dim NewDate As String = Format(Now(), "yyyy/MM/dd HH:mm:ss")
                Dim NewPassword As String = GeneratePassword()
                Try
                    cn.Open()
                    Dim SQLcommand As New MySqlCommand(Query, cn)
                    SQLcommand.Parameters.AddWithValue("@date", NewDate)
                    SQLcommand.Parameters.AddWithValue("@phone", CusMob.Text)
                    SQLcommand.Parameters.AddWithValue("@whatsapp", txtIP.Text)
                    SQLcommand.Parameters.AddWithValue("@email", CusEmail.Text)
                    SQLcommand.Parameters.AddWithValue("@name", CusName.Text)
                    SQLcommand.Parameters.AddWithValue("@sex", male.Checked.ToString)
                    SQLcommand.Parameters.AddWithValue("@age", Str(Val(CusAge.Text)))
                    SQLcommand.Parameters.AddWithValue("@month", CusMonth.Text)
                    SQLcommand.Parameters.AddWithValue("@location", cusAdd.Text)
                    SQLcommand.Parameters.AddWithValue("@title", CusTitle.Text)
                    SQLcommand.Parameters.AddWithValue("@password", NewPassword)
                    Dim reader As Integer = SQLcommand.ExecuteNonQuery()
                    If reader > 0 Then
                        CusID.Text = SQLcommand.LastInsertedId()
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
                    Else
                        MsgBox("Record is not Inserted")
                    End If
                    cn.Close()
                Catch myerror As MySqlException
                    MessageBox.Show("Cannot connect to database: " & myerror.Message, _
                                  "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)

                Finally
                    cn.Dispose()

                End Try
            End If
        End If
        ' Runs on every path except the unlock-only branch, which leaves the method early.
        mdiform.PopulateTree()
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

    ''' <summary>
    ''' Passes the bill number from column 0 of the selected history row to the tech form, then
    ''' hides this form without closing it.
    ''' </summary>
    Private Sub ButnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If GrdHistory.Visible Then
            tech.TxtSid.Text = GrdHistory.Item(0, GrdHistory.CurrentCell.RowIndex).Value
            tech.Show()
            Me.Hide()
        End If
    End Sub

    ''' <summary>
    ''' Runs the checks in a fixed order and stops at the first failure, colouring and focusing the
    ''' offending box. Some checks ask Yes/No, and only a No fails them. If every check passes, the
    ''' True set at the start is returned.
    ''' </summary>
    Function VerifyData() As Boolean
        CusName.BackColor = Color.White
        CusAge.BackColor = Color.White
        CusMob.BackColor = Color.White
        CusEmail.BackColor = Color.White
        VerifyData = True
        Dim AMSG

        If Trim(CusName.Text) = "" Then
            MsgBox("Please enter the Customer Name")
            CusName.BackColor = Color.OrangeRed
            CusName.Focus()
            Return False
        Else
            VerifyData = True
        End If
        ' A blank mobile number is allowed only when the user answers Yes.
        If Trim(CusMob.Text) = "" Then
            AMSG = MsgBox("Press yes to proceed without Mobile Number", vbYesNo, "No Mobile Number Entered")
            If AMSG = vbNo Then
                CusMob.BackColor = Color.OrangeRed
                CusMob.Focus()
                Return False
            Else
                VerifyData = True
            End If
        End If

        ' The email format is checked only when something was entered, so a blank email passes.
        If Trim(CusEmail.Text) = "" Then
            VerifyData = True
        ElseIf Not IsValidEmailFormat() Then
            MsgBox("The Email ID entered Seems Wrong. Please Correct")
            CusEmail.BackColor = Color.OrangeRed
            CusEmail.Focus()
            Return False
        Else
            VerifyData = True
        End If

        ' At least one of age or month is needed. Age "" with month "3" passes, age and month both
        ' blank fails, and age "105" has length 3, which asks first. Len counts the untrimmed
        ' text, so " 25" also asks.
        If Trim(CusAge.Text) = "" And Trim(CusMonth.Text) = "" Then
            MsgBox("Please Enter The Age / Months / Days")
            CusAge.BackColor = Color.Red
            CusAge.Focus()
            Return False
        ElseIf Len(CusAge.Text) > 2 Then
            AMSG = MsgBox("The AGE seems incorrect, Do you want to continue... ", vbYesNo, "Customer Age seems Incorrect")
            If AMSG = vbNo Then
                CusAge.BackColor = Color.OrangeRed
                CusAge.Focus()
                Return False
            Else
                VerifyData = True
            End If
        End If

        ' Location is required with no override.
        If Trim(cusAdd.Text) = "" Then
            MsgBox("Please Enter The Location")
            cusAdd.BackColor = Color.Red
            cusAdd.Focus()
            Return False
        End If

    End Function

    ''' <summary>
    ''' Searches on every key release while not editing. Emptying the box hides the match list
    ''' instead of querying.
    ''' </summary>
    Private Sub CusName_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CusName.KeyUp
        If Not CustomerEdit Then
            If Len(CusName.Text) > 0 Then
                searchname(CusName)
            Else
                DataGridView1.Visible = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' A mouse press on the group box, or a press or click on the form, hides the match list.
    ''' </summary>
    Private Sub GroupBox2_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles GroupBox2.MouseDown, Me.MouseDown, Me.MouseClick
        DataGridView1.Hide()
    End Sub

    ''' <summary>
    ''' Reads from the selfcare database, not mdiform.ClientID. When several pharmacies share the
    ''' name, the last row read wins. The result is "" when none match or the query fails.
    ''' </summary>
    Function GetPharmacyID(ByVal PharmacyName As String) As String
        GetPharmacyID = ""
        Query = "SELECT id FROM `selfcare`.`Pharmacy` WHERE (NAME =@name )"
        Try
            cn.Open()
            Dim SQLcommand As New MySqlCommand(Query, cn)
            SQLcommand.Parameters.AddWithValue("@name", PharmacyName)
            read = SQLcommand.ExecuteReader
            If read.HasRows Then
                While read.Read
                    GetPharmacyID = Trim(read.Item("id"))
                End While
            End If
            cn.Close()
        Catch myerror As MySqlException
            MessageBox.Show("Cannot connect to database: " & myerror.Message, _
                          "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)

        Finally
            cn.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Filters on the id column with the argument given, and returns the last Phone read, or ""
    ''' when there is none or on error.
    ''' </summary>
    Function GetPharmacyNumber(ByVal PharmacyName As String) As String
        GetPharmacyNumber = ""
        Query = "SELECT Phone FROM `selfcare`.`Pharmacy` WHERE (id =@id )"
        Try
            cn.Open()
            Dim SQLcommand As New MySqlCommand(Query, cn)
            SQLcommand.Parameters.AddWithValue("@id", PharmacyName)
            read = SQLcommand.ExecuteReader
            If read.HasRows Then
                While read.Read
                    GetPharmacyNumber = Trim(read.Item("Phone"))
                End While
            End If
            cn.Close()
        Catch myerror As MySqlException
            MessageBox.Show("Cannot connect to database: " & myerror.Message, _
                          "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)

        Finally
            cn.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Returns the MOBILE_PH of the customerdetail row for this customer ID, or "" when none is
    ''' found or the query fails.
    ''' </summary>
    Function GetReferredNumber(ByVal CustId As String) As String
        GetReferredNumber = ""
        Query = "SELECT MOBILE_PH FROM `selfcare`.`customerdetail` WHERE (CUSTOMER_ID =@custid )"
        Try
            cn.Open()
            Dim SQLcommand As New MySqlCommand(Query, cn)
            SQLcommand.Parameters.AddWithValue("@custid", CustId)
            read = SQLcommand.ExecuteReader
            If read.HasRows Then
                While read.Read
                    GetReferredNumber = Trim(read.Item("MOBILE_PH"))
                End While
            End If
            cn.Close()
        Catch myerror As MySqlException
            MessageBox.Show("Cannot connect to database: " & myerror.Message, _
                          "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)

        Finally
            cn.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' CDbl parses PackageValue, so non-numeric text throws a cast exception, which the
    ''' MySqlException handler does not catch. A value of 1 credits "Rs.50 /-" and 8 credits "Rs.30
    ''' /-".
    ''' </summary>
    Function FormatReferralSMS(ByVal CustId As String, ByVal PackageValue As String, ByVal TotalReferral As String) As String
        Dim PackValue As String
        Dim SendMessage As String
        If CDbl(PackageValue) = 1 Then
            PackValue = "Rs.50 /-"
        ElseIf CDbl(PackageValue) = 8 Then
            PackValue = "Rs.30 /-"
        End If
        SendMessage = "Thank you Recommending SelfCare Packages. " & _
                PackValue & " has been credited to your account. Your Account Balance is: Rs."

        ' SUM returns one row even with no match. A NULL sum turns into "" through ToString, so
        ' the message then ends "Rs." followed directly by the closing sentence.
        Query = "SELECT Sum(Total_Collection) as TotalCollection FROM `selfcare`.`PharmacyCover` WHERE (Pharmacy =@pharmacy )"
        Try
            cn.Open()
            Dim SQLcommand As New MySqlCommand(Query, cn)
            SQLcommand.Parameters.AddWithValue("@pharmacy", CustId)
            read = SQLcommand.ExecuteReader
            If read.HasRows Then
                While read.Read
                    SendMessage = SendMessage & Trim(read.Item("TotalCollection").ToString)
                End While
            End If
            ' On a database error this line is skipped, and the message is returned ending at
            ' "Rs.".
            SendMessage = SendMessage & ". For Details Call 01234567890"
            cn.Close()
        Catch myerror As MySqlException
            MessageBox.Show("Cannot connect to database: " & myerror.Message, _
                          "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)

        Finally
            cn.Dispose()
        End Try
        Return SendMessage
    End Function

    ''' <summary>
    ''' Opens the bill details form for the bill number in column 0 of the clicked row. Rows with an
    ''' empty first cell do nothing.
    ''' </summary>
    Private Sub GrdHistory_CellMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles GrdHistory.CellMouseClick
        If GrdHistory.Item(0, GrdHistory.CurrentCell.RowIndex).Value <> "" Then
            ' The child is made MDI before it shows, as the menus do; Mono's window manager fails
            ' on a child made MDI only in its own Load.
            Clinic_Billdetails.MdiParent = mdiform
            Clinic_Billdetails.Show()
            Clinic_Billdetails.BringToFront()
            ' The bill number is put in TxtBill after the form is shown and in front.
            Clinic_Billdetails.TxtBill.Text = GrdHistory.Item(0, GrdHistory.CurrentCell.RowIndex).Value
            Clinic_Billdetails.TxtBill.Focus()
        End If
    End Sub

    ''' <summary>
    ''' clear runs first, because it empties CusID and unlocks the fields. The ID is then set from
    ''' column 0 of the clicked row, loadData fills and locks the fields, and LoadHistory reads
    ''' CusID.Text for its filter.
    ''' </summary>
    Private Sub DataGridView1_CellClick1(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellClick
        clear()
        CusID.Text = DataGridView1.Item(0, e.RowIndex).Value
        loadData("CiD", CusID.Text)
        DataGridView1.Visible = False
        LoadHistory()
        BtnSave.Text = "&Edit Customer"
    End Sub

    ''' <summary>
    ''' Escape hides the list, empties the box whose text started the search (KeySender) and returns
    ''' focus to it. Enter loads the selected row the way a click does.
    ''' </summary>
    Private Sub DataGridView1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DataGridView1.KeyDown
        If e.KeyCode = Keys.Escape Then
            DataGridView1.Visible = False
            KeySender.Text = ""
            KeySender.Focus()
        End If
        If e.KeyCode = Keys.Enter Then
            clear()
            CusID.Text = DataGridView1.Item(0, DataGridView1.CurrentRow.Index).Value
            If Trim(CusID.Text) <> "" Then
                loadData("CiD", CusID.Text)
                DataGridView1.Visible = False

                LoadHistory()
                cbodr.Focus()
                BtnSave.Text = "&Edit Customer"
            Else
                ' A selected row with a blank ID leaves the form cleared and OldUser False.
                OldUser = False
            End If
        Else
        End If
    End Sub

    ''' <summary>
    ''' Closes FrmBill, then fills it with this patient's ID and the current time, marks it as a new
    ''' bill with BillStatus "0", shows it and closes this form.
    ''' </summary>
    Private Sub BtnBill_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs)
        FrmBill.Close()
        FrmBill.LblCustId.Text = CusID.Text
        FrmBill.LblDate.Text = Format(Now(), "yyyy/MM/dd HH:mm:ss")
        mdiform.BillStatus = "0"
        FrmBill.newBill = True
        FrmBill.Show()
        FrmBill.TxtTests.Focus()
        Me.Close()
    End Sub

    Private Sub txtIP_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtIP.KeyDown
        If e.KeyCode = Keys.Enter Then
            CusEmail.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Lets only digits and control keys such as Backspace through; any other key press is
    ''' swallowed.
    ''' </summary>
    Private Sub CusApp_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' A lone "." in the doctor box becomes "SELF" on any key, and Enter also moves on to TxtTests.
    ''' </summary>
    Private Sub CboDr_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = Keys.Enter Then
            If cbodr.Text = "." Then
                cbodr.Text = "SELF"
            End If
            TxtTests.Focus()
        Else
            If cbodr.Text = "." Then
                cbodr.Text = "SELF"
            End If
        End If
    End Sub

    ''' <summary>
    ''' Enter moves to the name box, and SuppressKeyPress stops the key from reaching the title box.
    ''' </summary>
    Private Sub CusTitle_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CusTitle.KeyDown
        If e.KeyCode = Keys.Enter Then
            CusName.Focus()
            e.SuppressKeyPress = True
        End If
    End Sub

    ''' <summary>
    ''' Builds an 8-character password from 62 characters: indexes 0-9 are digits, 10-35 lowercase
    ''' and 36-61 uppercase. Each character uses 4 random bytes read as an unsigned 32-bit number,
    ''' taken modulo 62. A value of 125 gives 125 mod 62 = 1, which is the character "1".
    ''' </summary>
    Private Function GeneratePassword() As String
        'Define list of possible characters available for the password
        Dim eligibleChars As New List(Of Integer)
        Dim i As Integer
        For i = Asc("0") To Asc("9") : eligibleChars.Add(i) : Next
        For i = Asc("a") To Asc("z") : eligibleChars.Add(i) : Next
        For i = Asc("A") To Asc("Z") : eligibleChars.Add(i) : Next
        Dim randomNumbers As Security.Cryptography.RandomNumberGenerator = Security.Cryptography.RandomNumberGenerator.Create()
        Dim randomBytes(3) As Byte
        Dim randomPassword As New Text.StringBuilder
        Dim newRandomIndex As Integer
        For i = 1 To 8
            randomNumbers.GetBytes(randomBytes)
            newRandomIndex = CInt(BitConverter.ToUInt32(randomBytes, 0) Mod CUInt(eligibleChars.Count))
            randomPassword.Append(Chr(eligibleChars(newRandomIndex)))
        Next
        ' Writes the new password into Passwd as well as returning it, so callers also change what
        ' the form shows.
        Passwd.Text = randomPassword.ToString
        Return randomPassword.ToString
    End Function

    ''' <summary>
    ''' Enter moves focus to whichever sex button is checked, so the choice can be changed from the
    ''' keyboard.
    ''' </summary>
    Private Sub CusMonth_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CusMonth.KeyDown
        If e.KeyCode = Keys.Enter Then
            If male.Checked Then
                male.Focus()
            Else
                female.Focus()
            End If
        End If
    End Sub


    Private Sub CusMonth_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles CusMonth.KeyPress

    End Sub

    Private Sub CusMonth_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CusMonth.KeyUp

    End Sub

    ''' <summary>
    ''' Lets only digits and control keys into txtAdv.
    ''' </summary>
    Private Sub txtAdv_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtAdv.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub

    Private Sub CusADD_KeyDown1(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = Keys.Enter Then
            cbodr.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Changes typed letters to uppercase as they are entered; other characters pass unchanged.
    ''' </summary>
    Private Sub CusADD_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cusAdd.KeyPress
        If Char.IsLetter(e.KeyChar) Then
            e.KeyChar = Char.ToUpper(e.KeyChar)
        End If
    End Sub

    ''' <summary>
    ''' Highlights Panel1 while focus is inside it, and Leave restores the form colour.
    ''' </summary>
    Private Sub Panel1_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Panel1.Enter
        Panel1.BackColor = Color.LightBlue
    End Sub

    Private Sub Panel1_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Panel1.Leave
        Panel1.BackColor = Me.BackColor
    End Sub

    ''' <summary>
    ''' Keeps female as the opposite of male. Setting male, as clear does, or setting female, as
    ''' loadData does, leaves exactly one of them checked.
    ''' </summary>
    Private Sub male_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles male.CheckedChanged
        If male.Checked = False Then
            female.Checked = True
        Else
            female.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Enter on either sex button moves on to the mobile box.
    ''' </summary>
    Private Sub male_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles male.KeyDown
        If e.KeyCode = Keys.Enter Then
            CusMob.Focus()
        End If
    End Sub
    Private Sub female_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles female.KeyDown
        If e.KeyCode = Keys.Enter Then
            CusMob.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Lays TxtTests over a DGW1 cell so tests can be typed there. The cell rectangle is relative
    ''' to the grid, so the grid's Left and Top are added. The width comes from column 2 and the
    ''' height from the current row, whatever the column index passed in.
    ''' </summary>
    Private Sub Show_Tests(ByVal iRowIndex As Integer, ByVal iColumnIndex As Integer)

        Dim rect As Rectangle

        Dim _width As Integer = 0
        Dim _height As Integer = 0
        Dim _left As Integer = 0
        Dim _top As Integer = 0

        _width = 0
        _left = 0
        _height = 0
        _top = 0
        rect = DGW1.GetCellDisplayRectangle(iColumnIndex, iRowIndex, False)
        _top = rect.Y + DGW1.Top
        _left = DGW1.Left + rect.X
        _width = DGW1.Columns(2).Width
        _height = DGW1.CurrentRow.Height

        With TxtTests
            .SetBounds(_left, _top, _width, _height)
            .Visible = True
            .Focus()
        End With

    End Sub

    Private Sub DGW1_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DGW1.CellEndEdit

        ' Column 3 holds amounts. Text such as "12.5" is shown as "12.50", and an empty
        ' or non-numeric cell becomes "0.00".
        If DGW1.CurrentCell.ColumnIndex = 3 And DGW1.CurrentCell.RowIndex < DGW1.RowCount Then
            If IsNumeric(DGW1.CurrentCell.Value) Then
                DGW1.CurrentCell.Value = FormatNumber(CDbl(DGW1.CurrentCell.Value), 2)
            Else
                DGW1.CurrentCell.Value = "0.00"
            End If
        End If
        ' Totals and balance are recomputed after an edit in any column, not only column 3.
        updateTotal()
        updateBalance()
    End Sub

    Private Sub Clinic_Billing_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.MdiParent = mdiform
        Me.Left = 0
        Me.Top = 0
        ' Doctor and location boxes suggest entries from lists held by mdiform.
        cbodr.AutoCompleteCustomSource = mdiform.AutoDr
        cusAdd.AutoCompleteCustomSource = mdiform.AutoLoc
        ' The laser choice is kept in My.Settings by FormClosing; the other boxes follow the settings.
        PrnLaser.Checked = My.Settings.LaserPrint
        ChkPrint.Checked = (mdiform.AutoPrint = "yes")
        ' DuplicateBill "yes" leaves chkBill unchecked, so the bill prints twice.
        chkBill.Checked = Not (mdiform.DuplicateBill = "yes")
        chkTestRequest.Checked = (mdiform.PrintTestRequest = "yes")
        DgwTests.Visible = False
        ' Fills CusID and lblBillNo with the next numbers. Because of this, the first save on a
        ' fresh form takes the INSERT path.
        LoadNextCIDNumber()
    End Sub

    ''' <summary>
    ''' Saves the laser-print checkbox state to the settings so the next Load restores it.
    ''' </summary>
    Private Sub Clinic_Billing_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        My.Settings.LaserPrint = PrnLaser.CheckState
        My.Settings.Save()
    End Sub

    ''' <summary>
    ''' Shows the next patient ID (highest cID + 1, 500001 for none) and the next clinic bill number
    ''' (100001 for none). Nothing is reserved.
    ''' </summary>
    Private Sub LoadNextCIDNumber()
        Try
            cn.Open()
            ' With a highest cID of 500123 this gives 500124. Both numbers are read on the same
            ' open connection.
            Dim cm As New MySqlCommand("SELECT ifnull(max(`CID`)+1,500001) FROM `" & mdiform.ClientID & "`.`customer`", cn)
            CusID.Text = cm.ExecuteScalar().ToString
            cm = New MySqlCommand("SELECT ifnull(max(`BillNo`)+1,100001) FROM `" & mdiform.ClientID & "`.`clinic_bill`", cn)
            lblBillNo.Text = cm.ExecuteScalar().ToString
            cn.Close()
        Catch ex As MySqlException
            MessageBox.Show("Cannot connect to database: " & ex.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)
        Finally
            cn.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Empties the patient fields and unlocks them for a new patient.
    ''' </summary>
    Private Sub clear()
        ' Resets OldUser and the pending test list along with the visible fields, so nothing from
        ' the previous patient carries over.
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
        ' The title box is first set to its first item, then its text is emptied.
        CusTitle.SelectedIndex = 0
        CusTitle.Text = ""
        CusName.Text = ""
        CusAge.Text = ""
        CusMonth.Text = ""
        ' Checking male also unchecks female, through male_CheckedChanged.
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
        CusName.Focus()
    End Sub

    ''' <summary>
    ''' Returns True when any customer row has this cID. It returns False when none does or when the
    ''' query fails, so a failed check sends BtnSave to its insert path.
    ''' </summary>
    Function IdExist(ByVal cid As String) As Boolean
        IdExist = False
        Query = "SELECT `cID` FROM `" & mdiform.ClientID & "`.`customer` WHERE `cID` = @cid"
        Try
            cn.Open()
            Dim SQLcommand As New MySqlCommand(Query, cn)
            SQLcommand.Parameters.AddWithValue("@cid", cid)
            read = SQLcommand.ExecuteReader
            IdExist = read.HasRows
            cn.Close()
        Catch myerror As MySqlException
            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)
        Finally
            cn.Dispose()
        End Try
    End Function

    Function IsValidEmailFormat() As Boolean
        ' Needs one or more word characters, dots, hyphens or plus signs, then "@", then
        ' dot-separated labels. "a.b@clinic" passes because no dot is required after "@", and
        ' "a@b..c" fails because a label cannot be empty.
        Return System.Text.RegularExpressions.Regex.IsMatch(CusEmail.Text, "^[\w\.\-+]+@[\w\-]+(\.[\w\-]+)*$")
    End Function

    ''' <summary>
    ''' Lists the patients matching the box's text under that box (cID, name with age, mobile,
    ''' e-mail, location) and hides the list when nothing matches.
    ''' </summary>
    Private Sub searchname(ByVal but As TextBox)
        ' KeySender remembers which box started the search, so Escape in the list can clear and
        ' refocus it.
        KeySender = but
        ' @pre matches at the start of the field, @any anywhere in it. "complete" also searches
        ' e-mail and location, showIpOp "yes" adds Whatsapp, and only "complete" and "minimal" are
        ' not limited to 100 rows.
        Dim Fields As String = "cID like @pre OR NAME like @any OR Phone like @pre"
        If mdiform.showIpOp = "yes" Then Fields = Fields & " OR Whatsapp like @any"
        If mdiform.PatientSearch = "complete" Then Fields = Fields & " OR Email like @pre OR Location like @pre"
        Query = "SELECT * FROM `" & mdiform.ClientID & "`.`customer` WHERE (" & Fields & ") order by `CID` desc"
        If mdiform.PatientSearch <> "complete" And mdiform.PatientSearch <> "minimal" Then Query = Query & " limit 100"
        Try
            cn.Open()
            Dim cm As New MySqlCommand(Query, cn)
            ' The typed text goes in as parameter values, so % and _ typed by the user still act
            ' as LIKE wildcards.
            cm.Parameters.AddWithValue("@pre", but.Text & "%")
            cm.Parameters.AddWithValue("@any", "%" & but.Text & "%")
            read = cm.ExecuteReader
            If read.HasRows Then
                DataGridView1.Top = but.Bottom
                DataGridView1.Left = but.Left
                DataGridView1.Rows.Clear()
                While read.Read
                    Dim Age As String = ""
                    ' Builds the age label. AGE " 25" with Month "3" gives "25 3", so the name
                    ' shows as "NAME (25 3)", and AGE 0 with a blank Month gives "NAME ()".
                    If Val(read("AGE")) <> 0 Then Age = Trim(read("AGE"))
                    If Trim(read("Month")) <> "" Then Age = Trim(Age & " " & Trim(read("Month")))
                    raw = New String() {CStr(read("cID")), read("NAME") & " (" & Age & ")", read("Phone"), read("Email"), read("Location")}
                    DataGridView1.Rows.Add(raw)
                End While
                ' Fewer than 14 rows (13 × 22 = 286 < 290) sizes the list to one spare row, for
                ' example 5 rows gives (5 + 1) × 22 = 132. At 14 or more rows the height is left
                ' as it was.
                If DataGridView1.Rows.Count * 22 < 290 Then DataGridView1.Height = (DataGridView1.Rows.Count + 1) * 22
                DataGridView1.Visible = True
                DataGridView1.BringToFront()
            Else
                DataGridView1.Visible = False
            End If
            cn.Close()
        Catch myerror As MySqlException
            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)
        Finally
            cn.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Fills the patient fields from the customer row whose Field equals Value and locks them, as a
    ''' successful save does.
    ''' </summary>
    Friend Sub loadData(ByVal Field As String, ByVal Value As String)
        ' Field is written into the SQL text as a column name, while Value is a parameter. Only
        ' the first matching row is used, and when no row matches, the fields keep their current
        ' contents.
        Query = "SELECT * FROM `" & mdiform.ClientID & "`.`customer` WHERE `" & Field & "` = @value"
        Try
            cn.Open()
            Dim cm As New MySqlCommand(Query, cn)
            cm.Parameters.AddWithValue("@value", Value)
            read = cm.ExecuteReader
            If read.Read Then
                CusID.Text = Trim(read("cID"))
                CusTitle.Text = Trim(read("Title"))
                CusName.Text = Trim(read("NAME"))
                ' A stored age of 0, which is what a blank age box was saved as, is shown as an
                ' empty box.
                If Val(read("AGE")) <> 0 Then CusAge.Text = Trim(read("AGE")) Else CusAge.Text = ""
                CusMonth.Text = Trim(read("Month"))
                ' Sex holds the text of male.Checked, "True" or "False".
                If Trim(read("Sex")) = "True" Then male.Checked = True Else female.Checked = True
                CusMob.Text = Trim(read("Phone"))
                CusEmail.Text = Trim(read("Email"))
                cusAdd.Text = Trim(read("Location"))
                txtIP.Text = Trim(read("Whatsapp"))
                Passwd.Text = Trim(read("Password"))
                cbodr.Text = Trim(read("Referrer"))
                ' OldUser marks the patient as loaded from the database. cbodr and txtIP are
                ' filled but not locked.
                OldUser = True
                CusTitle.Enabled = False
                CusAge.Enabled = False
                CusMonth.Enabled = False
                male.Enabled = False
                female.Enabled = False
                CusMob.Enabled = False
                CusEmail.Enabled = False
                cusAdd.Enabled = False
            End If
            cn.Close()
        Catch myerror As MySqlException
            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)
        Finally
            cn.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Lists the patient's clinic bills, newest first. Column 0 holds the bill number.
    ''' </summary>
    Friend Sub LoadHistory()
        ' The grid is emptied first, so a failed query leaves no rows from the previous patient.
        GrdHistory.Rows.Clear()
        Query = "SELECT `BillNo`, `Date` FROM `" & mdiform.ClientID & "`.`clinic_bill` WHERE `cID` = @cid order by `BillNo` desc"
        Try
            cn.Open()
            Dim cm As New MySqlCommand(Query, cn)
            cm.Parameters.AddWithValue("@cid", CusID.Text)
            read = cm.ExecuteReader
            While read.Read
                ' The bill date is shown with a short month name and 12-hour time, for example
                ' "05-Mar-… 02:30 PM".
                GrdHistory.Rows.Add(CStr(read("BillNo")), Format(read("Date"), "dd-MMM-yyyy hh:mm tt"))
            End While
            cn.Close()
        Catch myerror As MySqlException
            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)
        Finally
            cn.Dispose()
        End Try
    End Sub
End Class
