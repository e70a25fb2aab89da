Imports MySql.Data.MySqlClient
Imports System.Net.Mail
Imports System.IO

Partial Public Class FrmMultiTests
    Inherits System.Windows.Forms.Form

    Private Sub PDFEmail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If cboLoc.Text <> "" Then
            SaveOnly = False
            ' SaveOnly must be set before the click. PDFFileName, PDFSubject and LocEmail are read
            ' afterwards, so they hold whatever the save handler left in them.
            btnSavePDF.PerformClick()
            If LocEmail <> "" Then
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


    Private Shared Function customCertValidation( _
      ByVal sender As Object, _
      ByVal cert As System.Security.Cryptography.X509Certificates.X509Certificate, _
      ByVal chain As System.Security.Cryptography.X509Certificates.X509Chain, _
      ByVal errors As System.Net.Security.SslPolicyErrors) _
      As Boolean

        Return errors = System.Net.Security.SslPolicyErrors.None
    End Function

    Private Sub PDFSendMail(ByVal Filename As String, ByVal Subject As String)
        Dim POFile As String = ""
        Dim message As System.Net.Mail.MailMessage
        Dim SMTP As System.Net.Mail.SmtpClient
        message = New System.Net.Mail.MailMessage

        SMTP = New System.Net.Mail.SmtpClient(mdiform.EmailServer)
        Try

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
            SMTP.Credentials = New System.Net.NetworkCredential(mdiform.FromEmail, mdiform.EmailPassword)
            ' A trailing semicolon gives an empty address, which Add rejects with an exception
            ' that the Catch below handles.
            For Each POFile In LocEmail.Split(";")
                message.To.Add(POFile)
            Next

            message.Body = "Please see the attached Test Report from " & mdiform.LabName
            message.Attachments.Add(New System.Net.Mail.Attachment(Filename))

            SMTP.Send(message)
            SMTP.Dispose()
            ' Attachments are disposed before the delete because the attachment keeps the PDF file
            ' open.
            message.Attachments.Dispose()
            message.Dispose()
            File.Delete(Filename)
            StatusPanel.Visible = False
        Catch ex As Exception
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

    Private Sub lstBills_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstBills.SelectedValueChanged
        If TestsLoaded And cboLoc.Text <> "" Then
            LoadSelectedTests()
        End If
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged

    End Sub


    Private Sub BtnApprove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim Item
        Dim BillNo As String
        For Each Item In lstBills.CheckedItems
            ' The bill number is the text before the first space, e.g. "1024 ..." gives "1024".
            BillNo = Item.ToString.Split(" ")(0)
            ' Status 0 or 2 becomes 3, status 3 is left alone, and any other status becomes 6. A
            ' successful update copies the new status into BillStatus, so later checked bills in
            ' the same pass branch on that value. For example, starting at 0, the first bill
            ' becomes 3 and the rest are skipped.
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

    Private Sub DGW1_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DGW1.CellContentClick

    End Sub

End Class
