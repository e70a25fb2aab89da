Partial Public Class tech
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The three checkboxes take their starting state from My.Settings and mdiform. Nothing in this
    ''' handler writes them back.
    ''' </summary>
    Private Sub tech_Load(sender As Object, e As EventArgs) Handles Me.Load
        ShowHeader.Checked = My.Settings.ShowHeader
        chkWhatsapp.Checked = My.Settings.UseWAPP
        chkPrinter.Checked = mdiform.AskForPrinter
        ' The SMS and upload buttons are hidden unless the SMSUpload setting is "yes".
        If mdiform.SMSUpload = "yes" Then
            BtnSms.Visible = True
            btnSmsLink.Visible = True
            BtnSMSResult.Visible = True
            BtnUpload.Visible = True
            BtnOnline.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' A click on the form itself, outside any child control, closes the history list.
    ''' </summary>
    Private Sub tech_MouseClick(sender As Object, e As MouseEventArgs) Handles Me.MouseClick
        LstHistory.Visible = False
    End Sub

    Private Sub tech_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ' The grid fills the form below the buttons; an open preview panel keeps the form's size.
        DGW1.Width = Me.ClientSize.Width - DGW1.Left
        ' Width and height follow the same rule. Example: with a client area of 800 by 600 and the
        ' grid at Left 10 and Top 80, the grid becomes 790 by 520.
        DGW1.Height = Me.ClientSize.Height - DGW1.Top
        Panel1.Width = Me.Width - 8
        Panel1.Height = Me.Height - 20
    End Sub

    ''' <summary>
    ''' Fills the patient line ("Name (age/sex) Location"), the bill date, Mobile and caAge (the
    ''' age in years as a number) for the bill.
    ''' </summary>
    Private Sub loadData(ByVal BillNo As String)
        ' Only BillNo is passed as a parameter. The database name comes from mdiform.ClientID and
        ' is written into the SQL text. Because of the join, a bill with no matching customer
        ' returns no rows, and the labels keep whatever they showed before.
        Query = "SELECT `customer`.*, `Bill`.`Date` as BillDate FROM `" & mdiform.ClientID & "`.`Bill` join `" & mdiform.ClientID & "`.`customer` on `customer`.`cID`=`Bill`.`cID` WHERE `Bill`.`BillNo`=@BillNo"
        Try
            cn.Open()
            Dim cmd As New MySqlCommand(Query, cn)
            cmd.Parameters.AddWithValue("@BillNo", BillNo)
            read = cmd.ExecuteReader
            ' When several rows match, each one overwrites the fields, so the last row wins. Only
            ' the exact Sex text "True" gives Male.
            Do While read.Read
                Dim Sex As String = "Female"
                If Trim(read("Sex")) = "True" Then Sex = "Male"
                lblName.Text = Trim(read("Name")) & " (" & Trim(read("Age")) & "/" & Sex & ") " & Trim(read("Location"))
                BilledDate.Value = read("BillDate")
                Mobile = Trim(read("Phone"))
                ' Val reads the leading number and stops at the first non-numeric character. For
                ' example, "35 Y" gives 35, and text with no leading digits gives 0.
                caAge = Val(read("Age"))
            Loop
            cn.Close()
        Catch ex As MySqlException
            MessageBox.Show("Cannot connect to database: " & ex.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)
        Finally
            cn.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Fills DGW1 with the bill's tests in their order: 0 ID, 1 TestName, 2 Value, 3 Next, 4 Unit,
    ''' 5 Range, 6 Section, 7 Methord, 8 Comments, 9 TestID. Group rows (TestID "G...") are
    ''' DarkSeaGreen and left out when ChkHead is ticked; a "PAGE BREAK" row takes no value and is
    ''' LightSkyBlue.
    ''' </summary>
    Public Sub LoadResults(ByVal BillNo As String)
        ' The grid is cleared first so that a reload replaces the rows instead of appending to
        ' them.
        DGW1.Rows.Clear()
        Query = "SELECT `ID`,`TestName`,`Value`,`Next`,`Unit`,`Range`,`Section`,`Methord`,`Comments`,`TestID` FROM `" & mdiform.ClientID & "`.`Tests` WHERE `BillNo`=@BillNo ORDER BY `Order`;"
        Try
            cn.Open()
            Dim cmd As New MySqlCommand(Query, cn)
            cmd.Parameters.AddWithValue("@BillNo", BillNo)
            read = cmd.ExecuteReader
            Do While read.Read
                ' Convert.ToString turns a DBNull TestID into "", and Mid then returns "", so such
                ' a row is not treated as a group.
                Dim IsGroup As Boolean = Mid(Convert.ToString(read("TestID")), 1, 1) = "G"
                If Not (IsGroup And ChkHead.Checked) Then
                    ' Rows.Add returns the new row's index, which is used for colouring. The
                    ' values must stay in the grid's column order. The PDF report later finds
                    ' group rows by this DarkSeaGreen colour, so changing the colour changes what
                    ' the report prints as group headings.
                    Dim r As Integer = DGW1.Rows.Add(read("ID"), Convert.ToString(read("TestName")), Convert.ToString(read("Value")), Convert.ToString(read("Next")), Convert.ToString(read("Unit")), Convert.ToString(read("Range")), Convert.ToString(read("Section")), Convert.ToString(read("Methord")), Convert.ToString(read("Comments")), Convert.ToString(read("TestID")))
                    If IsGroup Then
                        DGW1.Rows(r).DefaultCellStyle.BackColor = Color.DarkSeaGreen
                    ElseIf DGW1.Rows(r).Cells(1).Value = "PAGE BREAK" Then
                        DGW1.Rows(r).DefaultCellStyle.BackColor = Color.LightSkyBlue
                    End If
                End If
            Loop
            cn.Close()
        Catch ex As MySqlException
            MessageBox.Show("Cannot connect to database: " & ex.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)
        Finally
            cn.Dispose()
        End Try
        ' These two calls run after the Try block whatever happened in it, including when the grid
        ' was left empty.
        LoadDefValues()
        LoadStatus()
    End Sub

    ''' <summary>
    ''' BlankValues and BlankValueTests are read only after VerifyResult has run and returned True.
    ''' </summary>
    Private Sub BtnSave_Click(sender As Object, e As EventArgs) Handles BtnSave.Click
        ' No to an abnormal-value prompt saves nothing.
        If Not VerifyResult(True) Then Exit Sub
        If BlankValues Then
            MsgBox("The Following Tests Have No Values :" & BlankValueTests, MsgBoxStyle.Exclamation, "Blank Values")
        End If
        Query = "UPDATE `" & mdiform.ClientID & "`.`Tests` SET `Value`=@Value, `Next`=@Next, `Unit`=@Unit, `Range`=@Range, `Methord`=@Methord, `Comments`=@Comments, `Order`=@Order WHERE `ID`=@ID;"
        Try
            cn.Open()
            ' Each row is written back by its ID, and Order is set to the row's current grid
            ' position. Example: a row moved to index 3 with BtnDown is saved with Order 3.
            ' LoadResults sorts by Order, so the new order survives a reload.
            For X As Integer = 0 To DGW1.Rows.Count - 1
                ' A new command is built for each row, and all of them run on the one connection
                ' opened above.
                Dim cmd As New MySqlCommand(Query, cn)
                cmd.Parameters.AddWithValue("@Value", Convert.ToString(DGW1.Rows(X).Cells(2).Value))
                cmd.Parameters.AddWithValue("@Next", Convert.ToString(DGW1.Rows(X).Cells(3).Value))
                cmd.Parameters.AddWithValue("@Unit", Convert.ToString(DGW1.Rows(X).Cells(4).Value))
                cmd.Parameters.AddWithValue("@Range", Convert.ToString(DGW1.Rows(X).Cells(5).Value))
                cmd.Parameters.AddWithValue("@Methord", Convert.ToString(DGW1.Rows(X).Cells(7).Value))
                cmd.Parameters.AddWithValue("@Comments", Convert.ToString(DGW1.Rows(X).Cells(8).Value))
                cmd.Parameters.AddWithValue("@Order", X)
                cmd.Parameters.AddWithValue("@ID", DGW1.Rows(X).Cells(0).Value)
                cmd.ExecuteNonQuery()
            Next
            cn.Close()
        Catch ex As MySqlException
            MessageBox.Show("Cannot connect to database: " & ex.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)
        Finally
            cn.Dispose()
        End Try
        ' Status "0" becomes "2" and "1" becomes "5" once results are entered.
        If mdiform.BillStatus = "0" Then
            UpdateBill(TxtSid.Text, "2")
        ElseIf mdiform.BillStatus = "1" Then
            UpdateBill(TxtSid.Text, "5")
        End If
        ' Printing is enabled, the status is refreshed and the tree is repopulated after the
        ' status update, whatever the outcome of the save above.
        btnPrint.Enabled = True
        LoadStatus()
        mdiform.PopulateTree()
    End Sub

    Private Sub BtnDown_Click(sender As Object, e As EventArgs) Handles BtnDown.Click
        ' The grid needs at least two rows, and it needs a current row for CurrentRow.Index to be
        ' read.
        If Me.DGW1.Rows.Count > 1 Then
            Dim rIndex As Integer = Me.DGW1.CurrentRow.Index
            ' The last row cannot move further down.
            If rIndex < Me.DGW1.Rows.Count - 1 Then
                Dim tRow As DataGridViewRow = Me.DGW1.Rows(rIndex)
                ' The move is a remove followed by an insert one place lower. Example: with rows
                ' A, B, C and B current at index 1, removing B leaves A, C, and inserting at 2
                ' gives A, C, B. The current cell then follows B, so repeated clicks keep moving
                ' the same row down.
                Me.DGW1.Rows.RemoveAt(rIndex)
                Me.DGW1.Rows.Insert(rIndex + 1, tRow)
                Me.DGW1.CurrentCell = Me.DGW1.Rows(rIndex + 1).Cells(1)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes the bill's Status together with the current mdiform.TechID. BtnSave's status chain
    ''' depends on mdiform.BillStatus, which changes here only when the update matched a row.
    ''' </summary>
    Private Sub UpdateBill(ByVal BillNo As String, ByVal sValue As String)
        Query = "UPDATE `" & mdiform.ClientID & "`.`Bill` SET `Status` =@Status, `Tech` =@Tech where `BillNo`=@BillNo;"
        Try
            cn.Open()
            Dim cmd As New MySqlCommand(Query, cn)
            cmd.Parameters.AddWithValue("@Status", sValue)
            cmd.Parameters.AddWithValue("@Tech", mdiform.TechID)
            cmd.Parameters.AddWithValue("@BillNo", BillNo)
            ' ExecuteNonQuery returns the number of affected rows, so 0 means no bill matched and
            ' the message is shown.
            If cmd.ExecuteNonQuery() > 0 Then
                mdiform.BillStatus = sValue
            Else
                MsgBox("Record is not Updated")
            End If
            cn.Close()
        Catch ex As MySqlException
            MessageBox.Show("Cannot connect to database: " & ex.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Warning)
        Finally
            cn.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Stamps the report date; until then RepDate equals the bill date (not released).
    ''' </summary>
    Private Sub UpdateDate(ByVal BillNo As String)
        Query = "UPDATE `" & mdiform.ClientID & "`.`Bill` SET `RepDate` =@RepDate where `BillNo`=@BillNo;"
        Try
            cn.Open()
            Dim cmd As New MySqlCommand(Query, cn)
            ' Now gives the local date and time of this machine.
            cmd.Parameters.AddWithValue("@RepDate", Now)
            cmd.Parameters.AddWithValue("@BillNo", BillNo)
            cmd.ExecuteNonQuery()
            cn.Close()
        Catch ex As MySqlException
            MessageBox.Show("Cannot connect to database: " & ex.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Warning)
        Finally
            cn.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Runs the calculate button's click handler directly, passing that button as the sender.
    ''' </summary>
    Private Sub CalculateResults()
        BtnCalc_Click(BtnCalc, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Returns "" when no bill matches or when the query fails. When several rows match, the last
    ''' one wins.
    ''' </summary>
    Private Function GetCustID(ByVal BillNo As String) As String
        Dim CusID As String = ""
        Query = "SELECT `cID` FROM `" & mdiform.ClientID & "`.`Bill` WHERE `BillNo`=@BillNo"
        Try
            cn.Open()
            Dim cmd As New MySqlCommand(Query, cn)
            cmd.Parameters.AddWithValue("@BillNo", BillNo)
            read = cmd.ExecuteReader
            Do While read.Read
                CusID = Trim(read("cID"))
            Loop
            cn.Close()
        Catch ex As MySqlException
            MessageBox.Show("Cannot connect to database: " & ex.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)
        Finally
            cn.Dispose()
        End Try
        Return CusID
    End Function
End Class
