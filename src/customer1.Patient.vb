Imports MySql.Data.MySqlClient
Imports System.Text
Imports System.Security.Cryptography

Partial Public Class customer1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The button caption doubles as the form's mode flag. "&amp;Edit Customer" means a saved
    ''' patient is shown read-only, so a click unlocks the fields; any other caption means the click
    ''' saves. btnSaveCus mirrors the caption, and btnBooking_Click reads it to tell whether the
    ''' patient is saved.
    ''' </summary>
    Private Sub BtnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.Click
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
            ' Setting CustomerEdit stops CusName_KeyUp from running the patient search while an
            ' existing patient's details are being changed.
            CustomerEdit = True

        Else

            Dim names As String = ""


            ' A non-empty ID that IdExist finds is updated. An ID that is not found, or no ID at
            ' all, leads to an insert, and the new ID is read back afterwards.
            If CusID.Text <> "" Then

                If IdExist(CusID.Text) = True Then
                    If VerifyData() = True Then
                        ' The database name comes from mdiform.ClientID and is joined into the
                        ' text, while every field value goes through a parameter. The update
                        ' rewrites every listed column, including Password, which takes the
                        ' current Passwd.Text rather than a new pin.
                        Query = "UPDATE `" & mdiform.ClientID & "`.`customer` SET `NAME` =@NAME, Title= @Title, Phone= @Phone, Whatsapp= @Whatsapp, Email= @Email, Sex= @Sex, AGE= @AGE, Month= @Month, Password= @Password,Location= @Location"
                        Query &= " WHERE `cID` = @cID;"
                        Try

                            cn.Open()
                            Dim cmd As MySqlCommand = New MySqlCommand(Query, cn)
                            cmd.Parameters.AddWithValue("@NAME", CusName.Text)
                            cmd.Parameters.AddWithValue("@Title", CusTitle.Text)
                            cmd.Parameters.AddWithValue("@Phone", CusMob.Text)
                            cmd.Parameters.AddWithValue("@Whatsapp", txtIP.Text)
                            cmd.Parameters.AddWithValue("@Email", CusEmail.Text)
                            ' Sex is stored as the Boolean text of male.Checked: "True" for male
                            ' and "False" for female.
                            cmd.Parameters.AddWithValue("@Sex", male.Checked.ToString)
                            ' Str of Val keeps only the leading number and adds a space before
                            ' non-negative values, so "45" is sent as " 45" and an empty age as "
                            ' 0".
                            cmd.Parameters.AddWithValue("@AGE", Str(Val(CusAge.Text)))
                            cmd.Parameters.AddWithValue("@Month", CusMonth.Text)
                            cmd.Parameters.AddWithValue("@Password", Passwd.Text)
                            cmd.Parameters.AddWithValue("@Location", cusAdd.Text)
                            cmd.Parameters.AddWithValue("@cID", CusID.Text)

                            ' ExecuteNonQuery returns the affected-row count. Only a positive
                            ' count locks the form back into view mode; otherwise the fields stay
                            ' open for another try.
                            Dim UDS As Integer = cmd.ExecuteNonQuery
                            If UDS > 0 Then

                                ' Relocks the fields unlocked above, except cbodr and txtIP, which
                                ' stay enabled.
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
                                ' Clearing CustomerEdit turns the name and phone search in
                                ' CusName_KeyUp back on.
                                CustomerEdit = False

                            Else
                                MsgBox("Record is not Updated")
                            End If
                            cn.Close()
                        Catch myerror As MySqlException
                            ' Only MySqlException is caught here. The Finally disposes the shared
                            ' connection cn whether the command succeeded, failed or threw
                            ' something else.
                            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)
                        Finally
                            cn.Dispose()
                        End Try
                    End If
                Else
                    If VerifyData() = True Then
                        ' A new patient gets a fresh 8-character pin. GeneratePassword also writes
                        ' it to Passwd.Text, so a later update saves the same value.
                        Dim Pin As String = GeneratePassword()
                        Query = "INSERT INTO " & " `" & mdiform.ClientID & "`.`customer`(`Date`,`Phone`,`Whatsapp`,`Email`,`NAME`,`Sex`,`AGE`,`Month`,`Location`,`Title`,`Password`)"
                        Query &= "VALUES(@Date,@Phone,@Whatsapp,@Email,@NAME,@Sex,@AGE,@Month,@Location,@Title,@Password);"
                        Try

                            cn.Open()
                            Dim cmd As MySqlCommand = New MySqlCommand(Query, cn)
                            ' The registration time uses a 24-hour clock, so 2:05 pm is written as
                            ' 14:05:00.
                            cmd.Parameters.AddWithValue("@Date", Format(Now, "yyyy/MM/dd HH:mm:ss"))
                            cmd.Parameters.AddWithValue("@Phone", CusMob.Text)
                            cmd.Parameters.AddWithValue("@Whatsapp", txtIP.Text)
                            cmd.Parameters.AddWithValue("@Email", CusEmail.Text)
                            cmd.Parameters.AddWithValue("@NAME", CusName.Text)
                            cmd.Parameters.AddWithValue("@Sex", male.Checked.ToString)
                            cmd.Parameters.AddWithValue("@AGE", Str(Val(CusAge.Text)))
                            cmd.Parameters.AddWithValue("@Month", CusMonth.Text)
                            cmd.Parameters.AddWithValue("@Location", cusAdd.Text)
                            cmd.Parameters.AddWithValue("@Title", CusTitle.Text)
                            cmd.Parameters.AddWithValue("@Password", Pin)

                            'Insert Validation
                            Dim INS As Integer = cmd.ExecuteNonQuery
                            If INS > 0 Then
                                ' The new ID is not taken from the insert itself. GetCid looks it
                                ' up from the same name, location, phone, email and pin just
                                ' written, and gets the age in the same Str(Val()) form the insert
                                ' used.
                                CusID.Text = GetCid(CusName.Text, Str(Val(CusAge.Text)), cusAdd.Text, CusMob.Text, CusEmail.Text, Pin)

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
                            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)
                        Finally
                            cn.Dispose()
                        End Try
                    End If
                End If
            Else

                ' Same insert as the not-found branch above, used when the form has no ID yet.
                If VerifyData() = True Then
                    Dim Pin As String = GeneratePassword()
                    Query = "INSERT INTO " & " `" & mdiform.ClientID & "`.`customer`(`Date`,`Phone`,`Whatsapp`,`Email`,`NAME`,`Sex`,`AGE`,`Month`,`Location`,`Title`,`Password`)"
                    Query &= "VALUES(@Date,@Phone,@Whatsapp,@Email,@NAME,@Sex,@AGE,@Month,@Location,@Title,@Password);"

                    Try

                        cn.Open()
                        Dim cmd As MySqlCommand = New MySqlCommand(Query, cn)
                        cmd.Parameters.AddWithValue("@Date", Format(Now, "yyyy/MM/dd HH:mm:ss"))
                        cmd.Parameters.AddWithValue("@Phone", CusMob.Text)
                        cmd.Parameters.AddWithValue("@Whatsapp", txtIP.Text)
                        cmd.Parameters.AddWithValue("@Email", CusEmail.Text)
                        cmd.Parameters.AddWithValue("@NAME", CusName.Text)
                        cmd.Parameters.AddWithValue("@Sex", male.Checked.ToString)
                        cmd.Parameters.AddWithValue("@AGE", Str(Val(CusAge.Text)))
                        cmd.Parameters.AddWithValue("@Month", CusMonth.Text)
                        cmd.Parameters.AddWithValue("@Location", cusAdd.Text)
                        cmd.Parameters.AddWithValue("@Title", CusTitle.Text)
                        cmd.Parameters.AddWithValue("@Password", Pin)

                        'Insert Validation
                        Dim INS As Integer = cmd.ExecuteNonQuery
                        If INS > 0 Then
                            CusID.Text = GetCid(CusName.Text, Str(Val(CusAge.Text)), cusAdd.Text, CusMob.Text, CusEmail.Text, Pin)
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
                        MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)
                    Finally
                        cn.Dispose()
                    End Try
                End If

            End If

            ' Runs after each path of the save branch, including a failed verification or a caught
            ' database error.
            mdiform.PopulateTree()

        End If
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Checks fields in a fixed order: name, phone, email, age or month, age length, location. It
    ''' stops at the first failure, colours that box OrangeRed, focuses it and returns False. The
    ''' phone and location rules follow mdiform settings that must equal "alert" or "restrict"
    ''' exactly; any other value skips that check.
    ''' </summary>
    Public Function VerifyData() As Boolean

        ' Clears highlights left by an earlier failed attempt. cusAdd's colour is reset only
        ' inside the location checks below.
        CusName.BackColor = Color.White
        CusAge.BackColor = Color.White
        CusMob.BackColor = Color.White
        CusEmail.BackColor = Color.White
        Dim PR As Boolean = True

        Dim Me1 As MsgBoxResult
        Dim Me2 As MsgBoxResult
        Dim Me3 As MsgBoxResult
        If Trim(CusName.Text) = "" Then
            MsgBox("Please enter the Customer Name")
            CusName.BackColor = Color.OrangeRed
            CusName.Focus()
            Return False
        Else
            CusName.BackColor = Color.White
            PR = True
        End If

        ''IF Setting Patient Phone Number
        If mdiform.PatientPhoneNumber = "alert" Then
            'Check for the contents of CusMob
            If Trim(CusMob.Text) = "" Then
                ' With "alert", an empty phone only triggers a question. Yes continues without a
                ' number; No sends the user back to the box.
                Me1 = MsgBox("Press yes to proceed without Mobile Number", MsgBoxStyle.YesNo, "No Mobile Number Entered")
                If Me1 = MsgBoxResult.No Then
                    CusMob.BackColor = Color.OrangeRed
                    CusMob.Focus()
                    Return False
                Else
                    CusMob.BackColor = Color.White
                    PR = True
                End If
            End If
        ElseIf mdiform.PatientPhoneNumber = "restrict" Then
            'Check for the contents of CusMob
            If Trim(CusMob.Text) = "" Then
                MsgBox("Please enter Mobile Number")
                CusMob.BackColor = Color.OrangeRed
                CusMob.Focus()
                Return False
            Else
                CusMob.BackColor = Color.White
                PR = True
            End If
        End If


        ''Verify Email
        If Trim(CusEmail.Text) = "" Then
            ' An empty email is accepted, but a non-empty one must pass IsValidEmailFormat.
            PR = True
        ElseIf IsValidEmailFormat() = False Then
            MsgBox("The Email ID entered Seems Wrong. Please Correct")
            CusEmail.BackColor = Color.OrangeRed
            CusEmail.Focus()
            PR = False
            Return PR

        Else
            CusEmail.BackColor = Color.White
            PR = True
        End If

        ' Either an age in years or a month value is enough, so a form with only "6" in CusMonth
        ' passes.
        If Trim(CusAge.Text) = "" And Trim(CusMonth.Text) = "" Then
            MsgBox("Please Enter The Age / Months / Days")
            CusAge.BackColor = Color.OrangeRed
            CusAge.Focus()
            Return False
        Else

            ' CusAge takes only typed digits, so three or more characters, such as "105" or "012",
            ' prompts a confirmation instead of a refusal.
            If Len(CusAge.Text) > 2 Then
                Me2 = MsgBox("The AGE seems incorrect, Do you want to continue... ", MsgBoxStyle.YesNo, "Customer Age seems Incorrect")
                If Me2 = MsgBoxResult.No Then
                    CusAge.BackColor = Color.OrangeRed
                    CusAge.Focus()
                    Return False
                Else
                    CusAge.BackColor = Color.White
                    PR = True
                End If
            End If

            ''IF Setting Patient Location
            If mdiform.PatientLocation = "alert" Then
                'Check for the contents of cusAdd
                If Trim(cusAdd.Text) = "" Then
                    Me3 = MsgBox("Press yes to proceed without Location", MsgBoxStyle.YesNo, "No Location Entered")
                    If Me3 = MsgBoxResult.No Then
                        cusAdd.BackColor = Color.OrangeRed
                        cusAdd.Focus()
                        Return False
                    Else
                        cusAdd.BackColor = Color.White
                        PR = True
                    End If
                End If
            ElseIf mdiform.PatientLocation = "restrict" Then
                'Check for the contents of cusAdd
                If Trim(cusAdd.Text) = "" Then
                    MsgBox("Please Enter The Location")
                    cusAdd.BackColor = Color.OrangeRed
                    cusAdd.Focus()
                    Return False
                Else
                    cusAdd.BackColor = Color.White
                    PR = True
                End If
            End If
            ' Every path that reaches here has PR True, since each failing check returns early.
            Return PR

        End If
    End Function

    Private Function IsValidEmailFormat() As Boolean
        Return System.Text.RegularExpressions.Regex.IsMatch(Trim(CusEmail.Text), "^[^@\s]+@[^@\s]+\.[^@\s]+$")
    End Function

    ''' <summary>
    ''' Shared by CusName and CusMob, so sender is whichever box was typed in. The search runs after
    ''' each key is released, but only while no existing patient is being edited. An emptied box
    ''' hides the result list.
    ''' </summary>
    Private Sub CusName_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CusName.KeyUp, CusMob.KeyUp

        If CustomerEdit = False Then
            If Len(sender.Text) > 0 Then
                searchname(sender)
            Else
                DataGridView1.Visible = False
            End If
        End If

    End Sub

    Private Sub GroupBox2_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles GroupBox2.MouseDown

        DataGridView1.Hide()

    End Sub

    Private Sub GrdHistory_CellMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles GrdHistory.CellMouseClick

        ' Both columns use the value in column 0 of the clicked row. A click in column 1 puts it
        ' into tech.TxtSid; a click in column 0 puts it into FrmBill.TxtBill.
        If GrdHistory.CurrentCell.ColumnIndex = 1 Then
            If GrdHistory.Item(0, GrdHistory.CurrentCell.RowIndex).Value <> "" Then
                tech.TxtSid.Text = GrdHistory.Item(0, GrdHistory.CurrentCell.RowIndex).Value
                ' Made MDI before it shows: a child made MDI only in its own Load confuses Mono.
                tech.MdiParent = mdiform
                tech.Show()
                tech.BringToFront()
            End If
        ElseIf GrdHistory.CurrentCell.ColumnIndex = 0 Then
            If GrdHistory.Item(0, GrdHistory.CurrentCell.RowIndex).Value <> "" Then
                FrmBill.MdiParent = mdiform
                FrmBill.Show()
                FrmBill.BringToFront()
                FrmBill.TxtBill.Text = GrdHistory.Item(0, GrdHistory.CurrentCell.RowIndex).Value
                FrmBill.TxtBill.Focus()
            End If
        End If
    End Sub

    Private Sub DataGridView1_CellClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellClick

        ' Clears the form, then loads the chosen patient by the ID in column 0 and shows that
        ' patient's history. The caption change puts the form in view mode, so the next Save click
        ' unlocks the fields instead of inserting.
        clear()
        CusID.Text = DataGridView1.Item(0, e.RowIndex).Value

        loadData("CiD", CusID.Text)
        DataGridView1.Visible = False
        LoadHistory()
        BtnSave.Text = "&Edit Customer"

    End Sub

    Private Sub DataGridView1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DataGridView1.KeyDown

        ' Escape closes the list, empties KeySender (the box that moved focus into the list, set
        ' in CusName_KeyDown) and returns focus to it.
        If e.KeyCode = Keys.Escape Then
            DataGridView1.Visible = False
            KeySender.Text = ""
            KeySender.Focus()
        End If

        If e.KeyCode = Keys.Enter Then

            ' Enter loads the highlighted row as a click does, then moves focus to cbodr. An empty
            ' ID leaves the form cleared and sets OldUser to False.
            clear()
            CusID.Text = DataGridView1.Item(0, DataGridView1.CurrentRow.Index).Value
            If Trim(CusID.Text) <> "" Then
                loadData("CiD", CusID.Text)
                DataGridView1.Visible = False
                LoadHistory()
                cbodr.Focus()
                BtnSave.Text = "&Edit Customer"
            Else
                OldUser = False
            End If
        End If

    End Sub

    Private Sub CusMob_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CusMob.KeyDown

        If e.KeyCode = Keys.Enter Then
            CusEmail.Focus()
        End If

    End Sub

    Private Sub CusMob_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles CusMob.KeyPress

        ' Only digits and control keys such as Backspace reach the box; setting Handled swallows
        ' anything else.
        If Char.IsDigit(e.KeyChar) = False And Char.IsControl(e.KeyChar) = False Then
            e.Handled = True
        End If

    End Sub

    Private Sub CboDr_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cbodr.KeyDown

        If e.KeyCode = Keys.Enter Then

            ' KeyDown fires before the key is applied, so a lone "." becomes "SELF" when the next
            ' key is pressed, Enter included. Enter then moves on to TxtTests.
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

    Private Sub CusTitle_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CusTitle.KeyDown
        If e.KeyCode = Keys.Enter Then
            CusName.Focus()
            ' Suppressing the key stops the Enter from also being processed by CusTitle after
            ' focus has moved.
            e.SuppressKeyPress = True
        End If

    End Sub

    ''' <summary>
    ''' validchars ends up holding 62 codes in order: digits, then lower-case letters, then
    ''' upper-case letters.
    ''' </summary>
    Private Function GeneratePassword() As String
        ''This functions is to generate Pin for the patients

        ' create a list of characters
        Dim validchars As New List(Of Integer)
        Dim charval As Integer = 48

        'add all 0-9 characters to the list
        For charval = 48 To (57)
            validchars.Add(charval)
        Next
        'add all a-z characters to the list
        charval = 97
        For charval = 97 To (122)
            validchars.Add(charval)
        Next
        'add all A-Z characters to the list
        charval = 65
        For charval = 65 To (90)
            validchars.Add(charval)
        Next

        Dim randomchars As New RNGCryptoServiceProvider 'cryptographic random number generator
        Dim randomstring As New StringBuilder 'create a stringbuilder variable 
        Dim toget As Integer
        ' Each character takes four random bytes, read as an unsigned 32-bit value and reduced
        ' modulo 62 to an index. For example, a value of 100 gives 100 mod 62 = 38, the third
        ' upper-case letter, "C".
        Dim randombytes(3) As Byte
        'loop to add 8 random characters to the stringbuilder
        For i As Integer = 1 To 8
            randomchars.GetBytes(randombytes)
            toget = CInt(BitConverter.ToUInt32(randombytes, 0) Mod CUInt(validchars.Count)) 'get a random number between 0 and valid characters collection
            randomstring.Append(Chr(validchars(toget))) 'append the random character to stringbuilder
        Next
        'get the password and display it in a textbox
        Passwd.Text = randomstring.ToString()
        ' Returns the same text just written to Passwd, which the insert then stores.
        Return randomstring.ToString
    End Function

    Private Sub CusMonth_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CusMonth.KeyDown

        If e.KeyCode = Keys.Enter Then
            ' Focus goes to whichever sex option is currently checked.
            If male.Checked = True Then
                male.Focus()
            Else
                female.Focus()
            End If
        End If

    End Sub

    Private Sub CusAge_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles CusAge.KeyPress
        If Char.IsDigit(e.KeyChar) = False And Char.IsControl(e.KeyChar) = False Then
            e.Handled = True
        End If

    End Sub

    Private Sub CusADD_KeyDown1(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cusAdd.KeyDown

        If e.KeyCode = Keys.Enter Then
            cbodr.Focus()
        End If

    End Sub

    Private Sub CusADD_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cusAdd.KeyPress

        If Char.IsLetter(e.KeyChar) Then
            ' Each typed letter is replaced by its upper-case form before it reaches the box.
            e.KeyChar = Char.ToUpper(e.KeyChar)
        End If

    End Sub

    Private Sub Panel1_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Panel1.Enter

        ' Highlights the panel while focus is inside it; Panel1_Leave restores the form's colour.
        Panel1.BackColor = Color.LightBlue

    End Sub

    Private Sub Panel1_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Panel1.Leave
        Panel1.BackColor = Me.BackColor
    End Sub

    Private Sub male_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles male.CheckedChanged

        ' Keeps female the opposite of male, so after any change to male exactly one option is
        ' checked.
        If male.Checked = True Then
            female.Checked = False
        Else
            female.Checked = True
        End If

    End Sub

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

    Private Sub DGW1_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DGW1.CellEndEdit

        ' Column 3 holds the amount, the same column the laser bill right-aligns. A numeric entry
        ' is reformatted to two decimals, so "1500" becomes "1,500.00" where the culture groups
        ' thousands. Empty or non-numeric text becomes "0.00". Totals and balance are recomputed
        ' after any cell edit.
        If DGW1.CurrentCell.ColumnIndex = 3 And DGW1.CurrentCell.RowIndex < DGW1.RowCount Then
            If DGW1.CurrentCell.Value <> "" And IsNumeric(DGW1.CurrentCell.Value) Then
                DGW1.CurrentCell.Value = FormatNumber(CDbl(DGW1.CurrentCell.Value), 2)
            Else
                DGW1.CurrentCell.Value = "0.00"
            End If

        End If

        updateTotal()
        updateBalance()

    End Sub

    Private Sub DGW1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DGW1.KeyDown
        ' CurrentRow is Nothing when the grid is empty, and the checks below read its index.
        If DGW1.CurrentRow Is Nothing Then Exit Sub

        If e.KeyCode = Keys.Enter Then
            ' Enter or Down on the last row hands focus back to TxtTests for the next test and
            ' sets CameFromUP.
            If DGW1.CurrentRow.Index = DGW1.Rows.Count - 1 Then
                TxtTests.Focus()
                CameFromUP = True
            End If
        ElseIf e.KeyCode = Keys.Delete Then

            ' After removal the serial numbers in column 1 are rewritten from 1, so deleting the
            ' second of four rows leaves 1, 2, 3.
            DGW1.Rows.Remove(DGW1.CurrentRow)
            For ijk As Integer = 0 To DGW1.Rows.Count - 1
                DGW1.Rows(ijk).Cells(1).Value = ijk + 1
            Next

            ' With no rows, TxtTests returns to its starting spot at 102, 245. Otherwise
            ' ReposTestText places it by the last row's index.
            If DGW1.Rows.Count = 0 Then
                TxtTests.Left = 102
                TxtTests.Top = 245
            Else
                ReposTestText(DGW1.Rows.Item(DGW1.Rows.Count - 1).Index)
            End If

            updateTotal()
            ' When the AutoRecieve setting is "yes" in any case, cash is refilled with total minus
            ' discount, so 1,500.00 less 100.00 gives 1,400.00, and the balance is recomputed.
            If mdiform.AutoRecieve.ToLower = "yes" Then
                txtAdv.Text = FormatNumber(CDbl(TxtTotal.Text) - CDbl(TxtDiscount.Text), 2)
                updateBalance()
            End If
        ElseIf e.KeyCode = Keys.Down Then

            If DGW1.CurrentRow.Index = DGW1.Rows.Count - 1 Then
                TxtTests.Focus()
                CameFromUP = True
            End If

        End If

    End Sub

    Private Sub SearchTestsNGroups(ByVal Name As String)

        ' Matches the search text anywhere in either Code or Name. Both placeholders take the one
        ' parameter, which is wrapped in % signs below.
        Query = "SELECT * FROM `" & mdiform.ClientID & "`.`TestsNGroups` WHERE (`Code` like @Search or `Name` like @Search) "

        Try

            cn.Open()
            Dim cmd As MySqlCommand = New MySqlCommand(Query, cn)
            cmd.Parameters.AddWithValue("@Search", "%" & Name & "%")
            read = cmd.ExecuteReader()
            If read.HasRows Then
                ' With more than six tests in the grid, the list opens above TxtTests with its
                ' bottom edge at the box's top; otherwise it opens just below the box.
                If DGW1.Rows.Count > 6 Then
                    DgwTests.Top = TxtTests.Top - DgwTests.Height
                    DgwTests.Left = TxtTests.Left
                Else
                    DgwTests.Top = TxtTests.Bottom

                    DgwTests.Left = TxtTests.Left
                End If
                DgwTests.Rows.Clear()
                Do While read.Read
                    ' Each result row holds ID, NAME, Rate and Type, in that column order in
                    ' DgwTests.
                    raw = New String() {read.Item("ID"), read.Item("NAME"), read.Item("Rate"), read.Item("Type")}
                    DgwTests.Rows.Add(raw)
                Loop
                ' Rows are 23 units tall and the list is capped at 138. Three results give
                ' (3+1)*23 = 92; five give 115, which is under 138, so 6*23 = 138; six or more
                ' give 138.
                If DgwTests.Rows.Count * 23 < 138 Then
                    DgwTests.Height = (DgwTests.Rows.Count + 1) * 23
                Else
                    DgwTests.Height = 138
                End If
                DgwTests.Visible = True
                DgwTests.ClearSelection()
            Else
                DgwTests.Visible = False
            End If
            cn.Close()
        Catch myerror As MySqlException
            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)
        Finally
            cn.Dispose()
        End Try

    End Sub

    Private Sub CusName_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CusName.KeyDown
        ' Enter accepts the typed name and moves on. Down with the list open passes focus into it,
        ' recording CusName as the box to return to and CusAge as the next stop.
        If e.KeyCode = Keys.Return Then
            DataGridView1.Visible = False
            CusAge.Focus()
        ElseIf e.KeyCode = Keys.Up Then
            CusTitle.Focus()
        ElseIf DataGridView1.Visible = True Then
            If e.KeyCode = Keys.Down Then
                KeySender = CusName
                NextKey = CusAge
                DataGridView1.Select()
                ' Selects row 0, so the list must hold at least one row when it is visible.
                DataGridView1.Rows(0).Selected = True
            ElseIf e.KeyCode = Keys.Escape Then
                DataGridView1.Visible = False
                CusName.Text = ""
            End If
        End If
    End Sub

    Private Sub CusAge_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CusAge.KeyDown
        If e.KeyCode = Keys.Enter Then
            CusMonth.Focus()
        ElseIf e.KeyCode = Keys.Up Then
            CusName.Focus()
        End If
    End Sub

    Private Sub CusEmail_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CusEmail.KeyDown
        If e.KeyCode = Keys.Enter Then
            cusAdd.Focus()
        ElseIf e.KeyCode = Keys.Up Then
            CusMob.Focus()
        End If
    End Sub

    Private Sub txtIP_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtIP.KeyDown
        If e.KeyCode = Keys.Enter Then CusAge.Focus()
    End Sub

    Private Sub CusTitle_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CusTitle.SelectedIndexChanged
        ' Only these four titles set the sex; any other title leaves the current choice.
        If CusTitle.Text = "Mr." Or CusTitle.Text = "Master." Then
            male.Checked = True
        ElseIf CusTitle.Text = "Mrs." Or CusTitle.Text = "Miss." Then
            female.Checked = True
        End If
    End Sub

    Private Sub cusAdd_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cusAdd.GotFocus
        ' Selecting everything on focus lets typing replace the old value; cbodr does the same.
        cusAdd.SelectAll()
    End Sub

    Private Sub cbodr_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbodr.GotFocus
        cbodr.SelectAll()
    End Sub

    Private Sub customer1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown, Me.MouseClick
        ' Clicking the form, like pressing the mouse on GroupBox2, closes the patient search list.
        DataGridView1.Hide()
    End Sub

    Private Sub DgwTests_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles DgwTests.LostFocus
        ' The tests list closes as soon as it loses focus.
        DgwTests.Visible = False
    End Sub

    Private Sub DgwTests_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DgwTests.KeyUp
    End Sub

    Private Sub CusAge_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CusAge.KeyUp
    End Sub

    Private Sub CusID_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CusID.TextChanged
    End Sub

    Private Sub btnSaveCus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveCus.Click
        ' Routes the click through BtnSave_Click so both buttons share its mode logic and caption.
        BtnSave.PerformClick()
    End Sub

    Private Sub btnBooking_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBooking.Click
        ' An unsaved patient is saved first; the booking opens only once the patient is saved.
        If BtnSave.Text <> "&Edit Customer" Then BtnSave.PerformClick()
        ' Reads the caption again after the save attempt. It is "&Edit Customer" only if the
        ' patient was already saved, or the insert or update just succeeded and relocked the form.
        If BtnSave.Text = "&Edit Customer" Then
            ' frmDrBooking is the form's default instance, so the same booking form is refilled
            ' and shown each time.
            Dim f As frmDrBooking = frmDrBooking
            f.CusID.Text = CusID.Text
            f.CusName.Text = CusName.Text
            f.txtTel.Text = CusMob.Text
            f.WindowState = FormWindowState.Normal
            f.Show()
            f.BringToFront()
        End If
    End Sub

    Private Sub BtnPrescription_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnPrescription.Click
        Try
            ' Sends the prescription to the configured bill printer. Any exception raised while
            ' setting the name or printing shows the printer-not-found message.
            PrintPresc.PrinterSettings.PrinterName = mdiform.BillPrinter
            PrintPresc.Print()
        Catch ex As Exception
            MsgBox("The Selected Printer " & mdiform.BillPrinter & " Not Find" & vbCrLf & vbCrLf & "Please go to Tools > Application Settings > Bill Printer" & vbCrLf & vbCrLf & "Select your Printer Name", MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub PrnLaser_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PrnLaser.Click
        ' Kept for the next session, as Bill Details keeps it.
        My.Settings.LaserPrint = PrnLaser.CheckState
        My.Settings.Save()
    End Sub

    ' Cash (txtAdv) and Bank/UPI (txtCard) are the amount paid: editing either recomputes the
    ' balance, as the discount box does.
    Private Sub txtAdv_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtAdv.KeyDown
        ' Enter moves on to txtCard, and Up goes back to TxtDiscount.
        If e.KeyCode = Keys.Enter Then
            txtCard.Focus()
        ElseIf e.KeyCode = Keys.Up Then
            TxtDiscount.Focus()
        End If
    End Sub

    Private Sub txtAdv_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtAdv.KeyPress
        ' Only digits and control keys are accepted, so cash is typed as a whole number and
        ' formatted on leaving.
        If Not (Char.IsDigit(e.KeyChar)) And Not (Char.IsControl(e.KeyChar)) Then
            e.Handled = True
        End If
    End Sub

    Private Sub txtAdv_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAdv.Leave, txtCard.Leave
        Dim box As TextBox = sender
        ' Runs for both payment boxes. Numeric text is shown with two decimals; anything else,
        ' including empty text, becomes "0.00".
        If IsNumeric(box.Text) Then
            box.Text = FormatNumber(CDbl(box.Text), 2)
        Else
            box.Text = "0.00"
        End If
    End Sub

    Private Sub txtAdv_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtAdv.MouseClick, txtCard.MouseClick
        ' Selecting the whole text on click lets a new amount replace the formatted one.
        CType(sender, TextBox).SelectAll()
    End Sub

    Private Sub txtAdv_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAdv.TextChanged, txtCard.TextChanged
        ' The balance is recomputed only while both boxes hold numbers, and formatted text such as
        ' "1,500.00" counts as numeric. An emptied box waits until Leave writes "0.00", whose own
        ' TextChanged then updates the balance.
        If IsNumeric(txtAdv.Text) And IsNumeric(txtCard.Text) Then updateBalance()
    End Sub

    Private Sub txtCard_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtCard.KeyDown
        ' Enter moves to btnSaveBill, ending payment entry.
        If e.KeyCode = Keys.Enter Then
            btnSaveBill.Focus()
        ElseIf e.KeyCode = Keys.Up Then
            txtAdv.Focus()
        End If
    End Sub

End Class
