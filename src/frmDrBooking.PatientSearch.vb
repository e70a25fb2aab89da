' Looks up patients in the per-client `customer` table as the user types, and shows the matches in
' a popup grid placed under the search box. Choosing a row by click or Enter copies its id into
' CusID and hands it to loadData. Escape closes the popup and returns focus to KeySender. The
' other handlers reset the booking fields, reload the doctor list, and lock or unlock the name and
' phone boxes depending on the token checkbox.
Imports MySql.Data.MySqlClient


Partial Public Class frmDrBooking
    Inherits System.Windows.Forms.Form

    Private Sub searchname(ByVal but As TextBox)

        ' Single quotes are removed from the typed text, and the same value feeds both query
        ' parameters.
        Dim s As String = but.Text.Replace("'", "")

        ' "complete" also matches Email and Location, "minimal" matches only cID, NAME and Phone,
        ' and any other mode uses the minimal set capped at 100 rows. When showIpOp is "yes", each
        ' branch also matches Whatsapp anywhere in the value.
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
            ' @pre matches from the start of the value and @any matches anywhere. Typing "ra"
            ' gives "ra%" and "%ra%", so a NAME of "Kiran" matches but a Phone must begin with
            ' "ra".
            cm.Parameters.AddWithValue("@pre", s & "%")
            cm.Parameters.AddWithValue("@any", "%" & s & "%")
            read = cm.ExecuteReader
            If read.HasRows = True Then
                ' The grid is moved directly below the box that raised the search, so one grid
                ' serves several boxes.
                DataGridView1.Top = but.Bottom
                DataGridView1.Left = but.Left
                DataGridView1.Rows.Clear()
                Do While read.Read = True
                    Dim Age As String = ""
                    Dim ag As String = ""
                    ' An Age of 0 is treated as unknown and left blank. Str adds a leading space
                    ' for positive numbers, so Age 30 with Month "Y" shows as "Name ( 30 Y)".
                    If read("Age") <> 0 Then
                        Age = Str(read("Age"))
                    End If
                    If read("Month") <> "" Then
                        ag = " " + read("Month")
                    End If

                    ' Column 0 holds cID, which the click and Enter handlers read back.
                    raw = New String() {read("cID"), read("NAME") + " (" + Age + ag + ")", read("Phone"), read("Email"), read("Location")}
                    DataGridView1.Rows.Add(raw)
                Loop
                ' Each row takes 22 px, with one extra row for the header. Five rows give 110 <
                ' 290, so the height becomes 132. Fourteen rows give 308, so the height stays as
                ' it was.
                If DataGridView1.Rows.Count * 22 < 290 Then
                    DataGridView1.Height = (DataGridView1.Rows.Count + 1) * 22
                End If

                DataGridView1.Visible = True
            Else
                DataGridView1.Visible = False
            End If
            cn.Close()
        Catch myerror As MySqlException
            ' Only MySqlException is caught here. Any other error passes to the caller.
            MessageBox.Show("Cannot connect to database: " + myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Warning)
        Finally
            ' cn is shared by the form and is disposed here whether the query succeeded or failed.
            cn.Dispose()
        End Try
    End Sub

    Private Sub DataGridView1_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView1.CellClick
        ' Header clicks arrive with RowIndex -1 and are ignored.
        If e.RowIndex < 0 Then Exit Sub

        CusID.Text = ""
        CusName.Text = ""
        CusID.Text = DataGridView1.Item(0, e.RowIndex).Value
        loadData("CiD", CusID.Text)
        DataGridView1.Visible = False

    End Sub
    Private Sub DataGridView1_KeyDown(sender As Object, e As KeyEventArgs) Handles DataGridView1.KeyDown

        If e.KeyCode = Keys.Escape Then
            DataGridView1.Visible = False
            KeySender.Text = ""
            KeySender.Focus()

        End If


        ' Enter uses the current row. The patient is loaded, and focus moves to CboDr, only if the
        ' id is not blank.
        If e.KeyCode = Keys.Enter Then
            CusID.Text = ""
            CusName.Text = ""
            CusID.Text = DataGridView1.Item(0, DataGridView1.CurrentRow.Index).Value
            If Not Trim(CusID.Text) = "" Then
                loadData("CiD", CusID.Text)
                DataGridView1.Visible = False
                CboDr.Focus()
            End If

        End If

    End Sub

    Private Sub btnAddpatient_Click(sender As Object, e As EventArgs) Handles btnAddpatient.Click
        frmAddPatient.Show()
    End Sub

    ''' <summary>
    ''' Resets the whole booking, including doctor, fee, room and the DGW1 rows, then reloads the
    ''' doctor list.
    ''' </summary>
    Private Sub BtnClear_Click(sender As Object, e As EventArgs) Handles BtnClear.Click
        CusID.Text = ""
        CusName.Text = ""
        CusName.Enabled = True
        CusName.Enabled = True
        txtTel.Text = ""
        CboDr.Text = ""
        lblVdays.Text = ""
        LblRoom.Text = ""
        txtfee.Text = ""
        lblInterval.Text = ""
        txtTocken.Text = ""
        dtVDate.Value = Now()
        DGW1.Rows.Clear()
        lblTotal.Text = ""
        btnBook.Enabled = True
        btnCancel.Enabled = True
        chkStatus.Checked = False
        lblFeeStatus.Text = ""
        loadCDoctors()
        CusID.ReadOnly = False
        CusName.ReadOnly = False
        txtTel.ReadOnly = False
    End Sub

    ''' <summary>
    ''' Resets only the patient, token, date and button fields. The doctor selection, fee and DGW1
    ''' are left as they are.
    ''' </summary>
    Private Sub Clear_patient()
        CusID.Text = ""
        CusName.Text = ""
        CusName.Enabled = True
        CusName.Enabled = True
        txtTel.Text = ""
        txtTocken.Text = ""
        dtVDate.Value = Now()
        btnBook.Enabled = True
        btnCancel.Enabled = True
        chkStatus.Checked = False
        CusID.ReadOnly = False
        CusName.ReadOnly = False
        txtTel.ReadOnly = False
    End Sub
    ''' <summary>
    ''' Clears the token and re-enables Book. If a doctor is already selected, its details are
    ''' reloaded after the list is refreshed.
    ''' </summary>
    Private Sub BtnRefres_Click(sender As Object, e As EventArgs) Handles BtnRefres.Click
        txtTocken.Text = ""
        btnBook.Enabled = True
        loadCDoctors()
        If Not CboDr.Text = "" Then
            loadCDoctorsData(CboDr.Text)
        End If
    End Sub

    Private Sub chkToken_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkToken.CheckedChanged
        ' Has no effect until a token exists. Checking unlocks the name and phone boxes, and
        ' unchecking locks both.
        If Not txtTocken.Text = "" Then
            If chkToken.Checked Then
                CusName.Enabled = True
                CusName.ReadOnly = False
                txtTel.Enabled = True
                txtTel.ReadOnly = False

            Else
                CusName.Enabled = False
                txtTel.Enabled = False
                CusName.ReadOnly = True
                txtTel.ReadOnly = True
            End If
        End If
    End Sub
End Class
