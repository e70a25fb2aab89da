Imports MySql.Data.MySqlClient
Imports System.Net.Mail
Imports System.IO

Partial Public Class FrmMultiTests
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the report through the save button with SaveOnly False, then mails it. SaveOnly is
    ''' put back to True right after the click, so later clicks of the save button run with True.
    ''' </summary>
    Private Sub PDFEmail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PDFEmail.Click
        If cboLoc.Text <> "" Then
            SaveOnly = False
            ' SaveOnly must be set before the click. PDFFileName, PDFSubject and LocEmail are read
            ' afterwards, so they hold whatever the save handler left in them.
            btnSavePDF.PerformClick()
            SaveOnly = True
            ' The mail is skipped without any message when the chosen lab has no e-mail address or
            ' no file name was produced. The status panel then stays hidden.
            If LocEmail <> "" And PDFFileName <> "" Then
                StatusPanel.Visible = True
                StatusPanel.BringToFront()
                ' Refresh paints the panel before the synchronous Send blocks the UI thread.
                StatusPanel.Refresh()
                PDFSendMail(PDFFileName, PDFSubject)
            End If
        Else
            MsgBox("Please Select a The LAB Name to Save Results To PDF")
            cboLoc.Focus()
        End If
    End Sub


    ''' <summary>
    ''' Used as the process-wide certificate callback in PDFSendMail.
    ''' </summary>
    Private Shared Function customCertValidation( _
      ByVal sender As Object, _
      ByVal cert As System.Security.Cryptography.X509Certificates.X509Certificate, _
      ByVal chain As System.Security.Cryptography.X509Certificates.X509Chain, _
      ByVal errors As System.Net.Security.SslPolicyErrors) _
      As Boolean

        ' Returns True only when no SslPolicyErrors flag is set. A name mismatch, a chain error or
        ' a missing certificate each fails the handshake.
        Return errors = System.Net.Security.SslPolicyErrors.None
    End Function

    ''' <summary>
    ''' Mails Filename to every address in LocEmail, using the server, port, SSL flag and sender
    ''' settings held on mdiform. The file is deleted afterwards on both the success and the failure
    ''' path. StatusPanel is hidden on both paths too.
    ''' </summary>
    Private Sub PDFSendMail(ByVal Filename As String, ByVal Subject As String)
        Dim POFile As String = ""
        Dim message As System.Net.Mail.MailMessage
        Dim SMTP As System.Net.Mail.SmtpClient
        message = New System.Net.Mail.MailMessage

        SMTP = New System.Net.Mail.SmtpClient(mdiform.EmailServer)
        Try

            ' Only the exact string "yes" turns SSL on. Any other value, empty included, sends
            ' without SSL.
            If mdiform.SSLEnabled = "yes" Then
                SMTP.EnableSsl = True
            Else
                SMTP.EnableSsl = False
            End If
            ' This callback is process-wide, so it also applies to every later SSL connection the
            ' application makes.
            System.Net.ServicePointManager.ServerCertificateValidationCallback = _
                New System.Net.Security.RemoteCertificateValidationCallback(AddressOf customCertValidation)
            SMTP.Port = mdiform.SMTPPort
            message.Subject = Subject

            message.From = New System.Net.Mail.MailAddress(mdiform.FromEmail, mdiform.LabName)
            ' The sender address also serves as the SMTP login name.
            SMTP.Credentials = New System.Net.NetworkCredential(mdiform.FromEmail, mdiform.EmailPassword)
            ' A trailing semicolon gives an empty address, which Add rejects with an exception
            ' that the Catch below handles.
            For Each POFile In LocEmail.Split(";")
                ' Each piece of LocEmail split on ";" becomes one recipient. For example,
                ' "a@x;b@y" gives two To addresses.
                message.To.Add(POFile)
            Next

            message.Body = "Please see the attached Test Report from " & mdiform.LabName
            message.Attachments.Add(New System.Net.Mail.Attachment(Filename))

            ' Send blocks until the server accepts or rejects the message. A rejection lands in
            ' the Catch below.
            SMTP.Send(message)
            SMTP.Dispose()
            ' Attachments are disposed before the delete because the attachment keeps the PDF file
            ' open.
            message.Attachments.Dispose()
            message.Dispose()
            File.Delete(Filename)
            StatusPanel.Visible = False
        Catch ex As Exception
            ' Any exception is shown with its full text, including one raised while building the
            ' message or adding the attachment.
            MsgBox(ex.ToString)
            message.Attachments.Dispose()
            SMTP.Dispose()
            message.Dispose()
            ' The PDF is deleted on failure too, so a failed send leaves no file behind.
            If Filename <> "" Then : File.Delete(Filename) : End If
            StatusPanel.Visible = False
        End Try

    End Sub

    Private Sub lstBills_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles lstBills.ItemCheck

    End Sub

    Private Sub lstBills_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstBills.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Tests are loaded only while TestsLoaded is True. cboLoc_SelectedIndexChanged clears that
    ''' flag before it rebuilds the list, so the events raised while items are cleared and re-added
    ''' do not start loads.
    ''' </summary>
    Private Sub lstBills_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstBills.SelectedValueChanged
        If TestsLoaded And cboLoc.Text <> "" Then
            LoadSelectedTests()
        End If
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged

    End Sub


    ''' <summary>
    ''' Approves each checked bill in turn, deciding from its current status. Afterwards the PDF
    ''' buttons are enabled and the main tree is refreshed.
    ''' </summary>
    Private Sub BtnApprove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnApprove.Click
        Dim Item
        Dim BillNo As String
        For Each Item In lstBills.CheckedItems
            ' The bill number is the text before the first space, e.g. "1024 ..." gives "1024".
            BillNo = Item.ToString.Split(" ")(0)
            ' Each bill is decided by its own status, read here: status 0 or 2 becomes 3, status 3
            ' is left alone, and any other status becomes 6.
            Try
                cn.Open()
                Dim cmd As New MySqlCommand("SELECT `Status` FROM `" & mdiform.ClientID & "`.`Bill` WHERE `BillNo`=@BillNo;", cn)
                cmd.Parameters.AddWithValue("@BillNo", BillNo)
                ' The status is kept on mdiform so UpdateBill can overwrite it. When no bill
                ' matches, ExecuteScalar gives Nothing, which becomes "". That falls into the "6"
                ' branch, where UpdateBill changes no row and reports "Record is not Updated".
                mdiform.BillStatus = Trim(Convert.ToString(cmd.ExecuteScalar))
                cn.Close()
            Catch myerror As MySqlException
                ' When the read fails, BillStatus keeps its earlier value, and the test below uses
                ' that value.
                MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Warning)
            Finally
                cn.Dispose()
            End Try
            If mdiform.BillStatus = "0" Or mdiform.BillStatus = "2" Then
                UpdateBill(BillNo, "3")
            ElseIf mdiform.BillStatus <> "3" Then
                UpdateBill(BillNo, "6")
            End If
        Next
        btnSavePDF.Enabled = True
        PDFEmail.Enabled = True
        mdiform.PopulateTree()
    End Sub


    ''' <summary>
    ''' Sets the bill's Status to sValue and its Tech to mdiform.TechID. mdiform.BillStatus is
    ''' updated only when at least one row changed. Zero affected rows shows a message instead.
    ''' </summary>
    Private Sub UpdateBill(ByVal BillNo As String, ByVal sValue As String)

        ' Only the schema name is concatenated, because identifiers cannot be parameters. The
        ' values are bound below.
        Query = "UPDATE `" & mdiform.ClientID & "`.`Bill` " & _
            " SET " & _
            " `Status` =@Status," & _
            "`Tech` =@Tech" & _
            " where `BillNo`=@BillNo;"


        Dim cmd As MySqlCommand
        Dim Result As Integer

        Try
            cn.Open()
            cmd = New MySqlCommand(Query, cn)
            cmd.Parameters.AddWithValue("@Status", sValue)
            cmd.Parameters.AddWithValue("@Tech", mdiform.TechID)
            cmd.Parameters.AddWithValue("@BillNo", BillNo)
            Result = cmd.ExecuteNonQuery()
            If Result > 0 Then
                mdiform.BillStatus = sValue
            Else
                MsgBox("Record is not Updated")
            End If
            cn.Close()
        Catch myerror As MySqlException
            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Warning)
        Finally
            ' The connection is disposed after every call, including on success.
            cn.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Docks the form in the MDI parent at the top-left corner. It then lists every lab name of the
    ''' client's schema in cboLoc, which drives everything else on the form.
    ''' </summary>
    Private Sub FrmMultiTests_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.MdiParent = mdiform
        Me.Left = 0
        Me.Top = 0
        Query = "SELECT `NAME` FROM `" & mdiform.ClientID & "`.`Labs`;"
        Try
            cn.Open()
            Dim cmd As New MySqlCommand(Query, cn)
            read = cmd.ExecuteReader
            While read.Read
                cboLoc.Items.Add(read("Name"))
            End While
            read.Close()
            cn.Close()
        Catch myerror As MySqlException
            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Warning)
        Finally
            cn.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Lists the bills of the chosen lab (the customer's Location) billed on BilledDate as
    ''' "BillNo | Name", and reads the lab's e-mail addresses into LocEmail.
    ''' </summary>
    Private Sub cboLoc_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboLoc.SelectedIndexChanged, btnSelect.Click
        ' The flag is cleared first so list events do nothing during the rebuild. It is set to
        ' True again only after both queries succeed.
        TestsLoaded = False
        lstBills.Items.Clear()
        DGW1.Rows.Clear()
        LocEmail = ""
        Try
            cn.Open()
            Dim cmd As New MySqlCommand("SELECT `Email` FROM `" & mdiform.ClientID & "`.`Labs` WHERE `Name`=@Lab;", cn)
            cmd.Parameters.AddWithValue("@Lab", cboLoc.Text)
            ' A lab with no row or a NULL Email gives "", which later stops PDFEmail_Click from
            ' sending.
            LocEmail = Trim(Convert.ToString(cmd.ExecuteScalar))
            Query = "SELECT `Bill`.`BillNo`, `customer`.`Name` FROM `" & mdiform.ClientID & "`.`Bill` INNER JOIN `" & mdiform.ClientID & "`.`customer` ON `Bill`.`CID` = `customer`.`CID` WHERE `customer`.`Location`=@Lab AND date(`Bill`.`Date`)=@Date ORDER BY `Bill`.`BillNo`;"
            cmd = New MySqlCommand(Query, cn)
            cmd.Parameters.AddWithValue("@Lab", cboLoc.Text)
            ' Only the date part is compared on both sides, so bills from any time on the chosen
            ' day match.
            cmd.Parameters.AddWithValue("@Date", BilledDate.Value.Date)
            read = cmd.ExecuteReader
            While read.Read
                ' BtnApprove_Click and LoadSelectedTests parse this text back. The bill number is
                ' taken before the first space and the name from two characters after the "|".
                lstBills.Items.Add(Trim(read("BillNo")) & " | " & Trim(read("Name")))
            End While
            read.Close()
            cn.Close()
            TestsLoaded = True
        Catch myerror As MySqlException
            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Warning)
        Finally
            cn.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Fills DGW1 with the labsoft_out tests of every checked bill, the patient name taken from
    ''' the list entry.
    ''' </summary>
    Private Sub LoadSelectedTests()
        ' Rebuilds the grid from scratch on every call. One reader at a time runs on the shared
        ' connection, which is why each reader is closed before the next bill's query.
        DGW1.Rows.Clear()
        Try
            cn.Open()
            For Each Item In lstBills.CheckedItems
                Query = "SELECT `ID`,`TestName`,`Value`,`Next`,`Unit`,`Range`,`Methord`,`Comments`,`TestId`,`BillNo`,`Section` FROM labsoft_out.tests WHERE `BillNo`=@BillNo ORDER BY `Order`;"
                Dim cmd As New MySqlCommand(Query, cn)
                ' The bill number is the text before the first space of the list entry.
                cmd.Parameters.AddWithValue("@BillNo", Item.ToString.Split(" ")(0))
                read = cmd.ExecuteReader
                While read.Read
                    ' The patient name starts two characters after "|" (positions are 1-based).
                    ' For "1024 | X", InStr gives 6 and Mid starts at 8, giving "X". Column order
                    ' here sets the grid indexes used by BtnSave_Click: ID 0, name 1, value 3,
                    ' unit 5, range 6.
                    raw = New String() {read("ID"), Mid(Item.ToString, InStr(Item.ToString, "|") + 2), read("TestName"), read("Value"), read("Next"), read("Unit"), read("Range"), read("Methord"), read("Comments"), read("TestId"), read("BillNo"), read("Section")}
                    DGW1.Rows.Add(raw)
                End While
                read.Close()
            Next
            cn.Close()
        Catch myerror As MySqlException
            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Warning)
        Finally
            cn.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Writes Value, Unit and Range of every grid row back to labsoft_out.tests, keyed by the ID in
    ''' cell 0.
    ''' </summary>
    Private Sub BtnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.Click
        ' EndEdit commits the cell still being edited, so its value is included in the save.
        DGW1.EndEdit()
        Query = "UPDATE labsoft_out.tests SET `Value`=@Value, `Unit`=@Unit, `Range`=@Range WHERE `ID`=@ID;"
        Try
            cn.Open()
            For Each Row As DataGridViewRow In DGW1.Rows
                ' The placeholder row for new entries has no ID and is skipped.
                If Not Row.IsNewRow Then
                    Dim cmd As New MySqlCommand(Query, cn)
                    ' Cells 3, 5 and 6 must stay aligned with the positions of Value, Unit and
                    ' Range in the array built by LoadSelectedTests.
                    cmd.Parameters.AddWithValue("@Value", Convert.ToString(Row.Cells(3).Value))
                    cmd.Parameters.AddWithValue("@Unit", Convert.ToString(Row.Cells(5).Value))
                    cmd.Parameters.AddWithValue("@Range", Convert.ToString(Row.Cells(6).Value))
                    cmd.Parameters.AddWithValue("@ID", Row.Cells(0).Value)
                    cmd.ExecuteNonQuery()
                End If
            Next
            cn.Close()
            MsgBox("Data saved Successfully")
        Catch myerror As MySqlException
            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Warning)
        Finally
            cn.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Toggles column 3 between a wide view (700) and a narrow view (110). The button text shows
    ''' which way the next click goes.
    ''' </summary>
    Private Sub Button8_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button8.Click
        If Button8.Text = ">" Then
            Button8.Text = "<"
            DGW1.Columns(3).Width = 700
        Else
            Button8.Text = ">"
            DGW1.Columns(3).Width = 110
        End If
    End Sub

    ''' <summary>
    ''' This form's copy of tech's FindEnd: sets BiogramStart and CultureEnd from the nested group
    ''' (an entry starting with "G") of the test group TestId.
    ''' </summary>
    Private Sub FindEnd(ByVal TestId As String)
        ' Uses its own connection, so it can run while the form's shared connection is in use
        ' elsewhere.
        Dim con2 As New MySqlConnection("server=" & mdiform.IPAddress & ";Port=" & mdiform.MySQLPort & ";user id=laboratory;password=YOUR_DB_PASSWORD;database=Labsoft")
        Dim cmd2 As MySqlCommand
        Dim read2 As MySqlDataReader
        Dim Query2, Tests2 As String
        Dim Tests(), TestBio() As String
        Try
            con2.Open()
            Query2 = "SELECT `Tests` FROM `" & mdiform.ClientID & "`.`testgroup` WHERE ID = @id;"
            cmd2 = New MySqlCommand(Query2, con2)
            ' The group id is TestId without its first character; for example, "G29" gives "29".
            cmd2.Parameters.AddWithValue("@id", Mid(TestId, 2, Len(TestId) - 1))
            read2 = cmd2.ExecuteReader
            If (read2.HasRows) = True Then
                read2.Read()
                Tests2 = read2.Item("Tests")
                Tests = Tests2.Split(",")
            End If
            read2.Close()

            ' Walks the group's comma list looking for nested groups. When there are several, the
            ' last one sets both outputs.
            For i = 0 To Tests.Count - 1
                If Mid(Tests(i), 1, 1) = "G" Then
                    ' BiogramStart is the 1-based position of the nested entry. For "5,7,G12,9", i
                    ' is 2 and BiogramStart is 3. PdfReport adds it to the group row index p5,
                    ' because member i sits at grid row p5 + 1 + i.
                    BiogramStart = i + 1
                    cmd2 = New MySqlCommand(Query2, con2)
                    cmd2.Parameters.AddWithValue("@id", Mid(Tests(i), 2, Len(Tests(i)) - 1))
                    read2 = cmd2.ExecuteReader
                    If (read2.HasRows) = True Then
                        read2.Read()
                        Tests2 = read2.Item("Tests")
                        TestBio = Tests2.Split(",")
                        ' With 4 entries in the outer list and 10 in the nested one, CultureEnd is
                        ' 3 + 9 = 12.
                        CultureEnd = (Tests.Count - 1) + (TestBio.Count - 1)
                    End If
                    read2.Close()
                End If
            Next
            con2.Close()
        Catch myerror As MySqlException
            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Warning)
        Finally
            con2.Dispose()
        End Try
    End Sub

    Private Sub DGW1_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DGW1.CellContentClick

    End Sub

End Class
