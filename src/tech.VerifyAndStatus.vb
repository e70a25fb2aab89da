' Checks entered test results against stored reference limits, mails a report PDF, and sets which
' report actions are available from the bill's status. VerifyResult walks the grid DGW1 and looks
' up each filled test's low and high limits in the client's TestDetails table. It marks
' out-of-range rows and asks the user whether to go on, and it also gathers unfilled tests into
' BlankValues and BlankValueTests. PDFSendMail sends a PDF that must already be in the Documents
' folder, then deletes it. LoadStatus reads the bill's status into mdiform.BillStatus and enables
' buttons from it. Every query uses the shared connection cn, reader read and Query string, and
' disposes the connection afterwards.
Imports MySql.Data.MySqlClient
Imports System.IO
Imports Spire.Barcode

Partial Public Class tech
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns False only when the user declines an abnormal-result prompt, and True otherwise. The
    ''' user's last answer is also left in tResponse, and the blank-row findings are left in
    ''' BlankValues and BlankValueTests for the caller.
    ''' </summary>
    Function VerifyResult(ByVal AutoBold As Boolean) As Boolean

        ' These fields are reset on each call so results from an earlier check do not carry over.
        BlankValues = False
        BlankValueTests = ""

        tResponse = True

        ' Nothing below sets this to False. A False result comes only from the early returns.
        Dim VerifyResults As Boolean = True

        For X As Integer = 0 To DGW1.Rows.Count - 1
            ' Column 2 holds the result, column 1 the test name used in prompts, column 6 the
            ' section used for the lookup, and column 3 the bold marker.
            If Trim(DGW1.Rows(X).Cells(2).Value) <> "" Then

                ' The schema name comes from mdiform.ClientID. Name and section are passed as
                ' parameters.
                Query = "SELECT `LowValue`, `HighValue` FROM `" & mdiform.ClientID & "`.`TestDetails` where Name=@Name and `Section`=@Section;"
                Try
                    ' The connection is opened once per filled row. The Finally block disposes it
                    ' after each row, and it also runs when a declined prompt returns from inside
                    ' the Try.
                    cn.Open()
                    Dim cmd As MySqlCommand
                    cmd = New MySqlCommand(Query, cn)
                    cmd.Parameters.AddWithValue("@Name", Convert.ToString(DGW1.Rows(X).Cells(1).Value))
                    cmd.Parameters.AddWithValue("@Section", Convert.ToString(DGW1.Rows(X).Cells(6).Value))
                    read = cmd.ExecuteReader
                    If read.HasRows Then
                        While read.Read()
                            ' Limits are compared only when AutoBold is True. With False, each
                            ' filled row is still queried, only blanks are gathered, and the
                            ' function returns True.
                            If AutoBold = True Then
                                ' Val reads only the leading number, so a limit of 0, blank or
                                ' non-numeric turns off the low check. The pipe is dropped for this
                                ' test, so a pair such as "0|12" is still checked for the other sex.
                                If Not IsDBNull(read("LowValue")) Then
                                    If Val(read("LowValue").replace(",", "").replace("|", "")) <> 0 Then
                                        ' With LowValue "13|12", the stripped test value 1312 is
                                        ' nonzero. The split gives two parts, so a Male patient is
                                        ' compared with 13 and any other cSex with 12. A result of
                                        ' "12.5" is therefore low only for Male.
                                        If (read("LowValue").ToString().Split("|").Count > 1) Then
                                            If (cSex = "Male") Then
                                                ' Commas are removed from the result too, so "1,200"
                                                ' reads as 1200 rather than stopping at the comma.
                                                If (Val(DGW1.Rows(X).Cells(2).Value.replace(",", "")) < Val(read("LowValue").replace(",", "").ToString.Split("|")(0))) Then
                                                    If AutoBold = True Then
                                                        ' An existing "NP Bold" marker is kept and any other
                                                        ' value becomes "Bold". An in-range row's marker is
                                                        ' never cleared here.
                                                        If DGW1.Rows(X).Cells(3).Value <> "NP Bold" Then
                                                            DGW1.Rows(X).Cells(3).Value = "Bold"
                                                        End If
                                                    End If
                                                    ' Answering No stops the whole check at this row,
                                                    ' and later rows are not examined.
                                                    If MsgBox("The " + DGW1.Rows(X).Cells(1).Value + " = " + DGW1.Rows(X).Cells(2).Value + " is Very Low" + vbNewLine + vbNewLine + "Are You Sure To Continue ?", vbYesNo + vbCritical, "Abnormal Results") = vbNo Then
                                                        tResponse = False

                                                        Return False
                                                    Else
                                                        ' Answering Yes goes on to the high limit and then
                                                        ' to the remaining rows, so one call can raise
                                                        ' several prompts.
                                                        tResponse = True
                                                        VerifyResults = True

                                                    End If
                                                End If
                                            Else
                                                If (Val(DGW1.Rows(X).Cells(2).Value.replace(",", "")) < Val(read("LowValue").replace(",", "").ToString.Split("|")(1))) Then
                                                    If AutoBold = True Then
                                                        If DGW1.Rows(X).Cells(3).Value <> "NP Bold" Then
                                                            DGW1.Rows(X).Cells(3).Value = "Bold"
                                                        End If
                                                    End If
                                                    If MsgBox("The " + DGW1.Rows(X).Cells(1).Value + " = " + DGW1.Rows(X).Cells(2).Value + " is Very Low" + vbNewLine + vbNewLine + "Are You Sure To Continue ?", vbYesNo + vbCritical, "Abnormal Results") = vbNo Then
                                                        tResponse = False

                                                        Return False
                                                    Else
                                                        tResponse = True
                                                        VerifyResults = True

                                                    End If
                                                End If
                                            End If
                                        Else
                                            ' A limit without a pipe applies whatever cSex holds.
                                            If (Val(DGW1.Rows(X).Cells(2).Value.replace(",", "")) < Val(read("LowValue").replace(",", ""))) Then
                                                If AutoBold = True Then
                                                    If DGW1.Rows(X).Cells(3).Value <> "NP Bold" Then
                                                        DGW1.Rows(X).Cells(3).Value = "Bold"
                                                    End If
                                                End If
                                                If MsgBox("The " + DGW1.Rows(X).Cells(1).Value + " = " + DGW1.Rows(X).Cells(2).Value + " is Very Low" + vbNewLine + vbNewLine + "Are You Sure To Continue ?", vbYesNo + vbCritical, "Abnormal Results") = vbNo Then
                                                    tResponse = False

                                                    Return False
                                                Else
                                                    tResponse = True
                                                    VerifyResults = True

                                                End If
                                            End If
                                        End If
                                    End If

                                End If
                                ' The high limit follows the low one's rules: 0 or blank means no
                                ' check, and "male|other" pairs split on the pipe. A pair whose male
                                ' part is 0 is not checked at all.
                                If Not IsDBNull(read("HighValue")) Then
                                    If Val(read("HighValue").replace(",", "")) <> 0 Then
                                        If (read("HighValue").ToString().Split("|").Count > 1) Then
                                            If (cSex = "Male") Then
                                                ' With HighValue "17|15" and a result of 16, a Male
                                                ' patient is compared with 17 and passes, while any
                                                ' other cSex is compared with 15 and is flagged very
                                                ' high.
                                                If (Val(DGW1.Rows(X).Cells(2).Value.replace(",", "")) > Val(read("HighValue").replace(",", "").ToString.Split("|")(0))) Then
                                                    If AutoBold = True Then
                                                        If DGW1.Rows(X).Cells(3).Value <> "NP Bold" Then
                                                            DGW1.Rows(X).Cells(3).Value = "Bold"
                                                        End If
                                                    End If
                                                    If MsgBox("The " + DGW1.Rows(X).Cells(1).Value + " = " + DGW1.Rows(X).Cells(2).Value + " is Very High" + vbNewLine + vbNewLine + "Are You Sure To Continue ?", vbYesNo + vbCritical, "Abnormal Results") = vbNo Then
                                                        tResponse = False

                                                        Return False
                                                    Else
                                                        tResponse = True
                                                        VerifyResults = True

                                                    End If
                                                End If
                                            Else
                                                If (Val(DGW1.Rows(X).Cells(2).Value.replace(",", "")) > Val(read("HighValue").replace(",", "").ToString.Split("|")(1))) Then
                                                    If AutoBold = True Then
                                                        If DGW1.Rows(X).Cells(3).Value <> "NP Bold" Then
                                                            DGW1.Rows(X).Cells(3).Value = "Bold"
                                                        End If
                                                    End If
                                                    If MsgBox("The " + DGW1.Rows(X).Cells(1).Value + " = " + DGW1.Rows(X).Cells(2).Value + " is Very High" + vbNewLine + vbNewLine + "Are You Sure To Continue ?", vbYesNo + vbCritical, "Abnormal Results") = vbNo Then
                                                        tResponse = False

                                                        Return False
                                                    Else
                                                        tResponse = True
                                                        VerifyResults = True

                                                    End If
                                                End If
                                            End If
                                        Else
                                            If (Val(DGW1.Rows(X).Cells(2).Value.replace(",", "")) > Val(read("HighValue").replace(",", ""))) Then
                                                If AutoBold = True Then
                                                    If DGW1.Rows(X).Cells(3).Value <> "NP Bold" Then
                                                        DGW1.Rows(X).Cells(3).Value = "Bold"
                                                    End If
                                                End If
                                                If MsgBox("The " + DGW1.Rows(X).Cells(1).Value + " = " + DGW1.Rows(X).Cells(2).Value + " is Very High" + vbNewLine + vbNewLine + "Are You Sure To Continue ?", vbYesNo + vbCritical, "Abnormal Results") = vbNo Then
                                                    tResponse = False

                                                    Return False
                                                Else
                                                    tResponse = True
                                                    VerifyResults = True

                                                End If
                                            End If
                                        End If
                                    End If

                                End If
                            End If
                        End While
                    End If
                    ' This is reached only after the reader is read to the end, since the early
                    ' returns skip it.
                    cn.Close()
                Catch myerror As MySqlException
                    ' On a database error the message is shown and the loop goes on to the next
                    ' row, which leaves the failed row unchecked. The Retry/Cancel answer is not
                    ' read.
                    MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)
                Finally
                    cn.Dispose()
                End Try
            Else
                ' Rows coloured DarkSeaGreen are not counted as blank.
                If DGW1.Rows(X).DefaultCellStyle.BackColor <> Color.DarkSeaGreen Then
                    BlankValues = True
                    ' The list starts empty and each name adds one line, so the split count grows
                    ' by one per name. Collection stops once nine names are held.
                    If BlankValueTests.Split(vbNewLine).Count < 10 Then
                        BlankValueTests = BlankValueTests & vbNewLine & DGW1.Rows(X).Cells(1).Value
                    End If
                End If
            End If
        Next
        Return VerifyResults
    End Function

    ''' <summary>
    ''' The report PDF must already exist in the Documents folder, and the recipient comes from
    ''' EmailID. The file is deleted on both success and failure, so a resend needs a fresh PDF.
    ''' </summary>
    Private Sub PDFSendMail()
        Dim mail As System.Net.Mail.MailMessage = New System.Net.Mail.MailMessage
        Dim smtp As New System.Net.Mail.SmtpClient(mdiform.EmailServer)

        Try
            ' Only the exact lowercase "yes" turns SSL on. Any other value, including "Yes",
            ' leaves it off.
            If mdiform.SSLEnabled = "yes" Then
                smtp.EnableSsl = True
            Else
                smtp.EnableSsl = False
            End If
            ' The server, port, sender and password all come from mdiform settings. The sender
            ' address also serves as the login name.
            smtp.Port = mdiform.SMTPPort
            ' The subject and the attachment path both use CustomerName.
            mail.Subject = CustomerName & "_Report_" & TxtSid.Text
            mail.From = New System.Net.Mail.MailAddress(mdiform.FromEmail, mdiform.LabName)
            smtp.Credentials = New System.Net.NetworkCredential(mdiform.FromEmail, mdiform.EmailPassword)
            mail.To.Add(EmailID)
            mail.Body = mdiform.EmailBody

            ' Slashes are stripped from CustomerName here so the name cannot add folders to the
            ' path. The delete calls below build the same path and must stay in step with it.
            mail.Attachments.Add(New System.Net.Mail.Attachment(My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\" & CustomerName.Replace("/", "").Replace("\", "") & "_" & TxtSid.Text & ".pdf"))
            smtp.Send(mail)
            smtp.Dispose()
            ' The attachment holds the file open, so it has to be disposed before File.Delete can
            ' remove the PDF.
            mail.Attachments.Dispose()
            mail.Dispose()
            System.IO.File.Delete(My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\" & CustomerName.Replace("/", "").Replace("\", "") & "_" & TxtSid.Text & ".pdf")
            StatusPanel.Visible = False

        Catch ex As Exception
            ' The full exception text is shown, including the stack trace.
            MsgBox(ex.ToString)
            mail.Attachments.Dispose()
            smtp.Dispose()
            mail.Dispose()
            ' The cleanup repeats the success path so that no PDF is left behind after a failed
            ' send.
            System.IO.File.Delete(My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\" & CustomerName.Replace("/", "").Replace("\", "") & "_" & TxtSid.Text & ".pdf")
            StatusPanel.Visible = False
        End Try
    End Sub

    ''' <summary>
    ''' Every action button is disabled first, because the status checks below only ever enable
    ''' buttons. Without this reset, buttons from a previously loaded bill would stay enabled. If no
    ''' bill row matches, they all stay disabled.
    ''' </summary>
    Sub LoadStatus()
        Button7.Enabled = False
        Button2.Enabled = False
        BtnUpload.Enabled = False
        Button3.Enabled = False
        Button2.Enabled = False
        BtnEmail.Enabled = False
        btnWhatsapp.Enabled = False
        btnDrEmail.Enabled = False
        BtnSms.Enabled = False
        BtnApprove.Enabled = False
        BtnApprove.Text = "Approve"
        btnSmsLink.Enabled = False
        BtnOnline.Enabled = False
        ' The bill number is the trimmed sample ID text.
        Query = "SELECT `Status` FROM `" & mdiform.ClientID & "`.`Bill` where `BillNo`=@BillNo"
        Try
            cn.Open()
            Dim cmd As MySqlCommand
            cmd = New MySqlCommand(Query, cn)
            cmd.Parameters.AddWithValue("@BillNo", Trim(TxtSid.Text))
            Dim Report(2) As String

            read = cmd.ExecuteReader
            If read.HasRows Then
                While read.Read()
                    ' The status is kept on mdiform so other code can read the current bill's
                    ' state.
                    mdiform.BillStatus = read("STATUS")
                    ' For statuses 2 and 5, approval is offered only to users whose MDIform.Status
                    ' is 1 or 2.
                    If mdiform.BillStatus = "2" Or mdiform.BillStatus = "5" Then
                        If MDIform.Status = 1 Or MDIform.Status = 2 Then
                            BtnApprove.Enabled = True
                            BtnApprove.Text = "Approve"
                        End If
                    End If

                    If mdiform.BillStatus = "3" Then
                        ' For status 3 with print lock on, only MDIform.Status 1 gets the full set
                        ' of actions. Other users get SMS only, apart from what the LockEmail
                        ' check adds below. Without print lock, printing and SMS are open to all
                        ' users.
                        If MDIform.PrintLock.ToLower = "yes" Then
                            If MDIform.Status = 1 Then
                                Button3.Enabled = True
                                Button2.Enabled = True
                                BtnSms.Enabled = True
                                Button7.Enabled = True
                                BtnEmail.Enabled = True
                                btnWhatsapp.Enabled = True
                                btnDrEmail.Enabled = True


                                BtnApprove.Enabled = False
                                BtnApprove.Text = "Approved"
                            Else
                                Button3.Enabled = False
                                Button2.Enabled = False
                                BtnSms.Enabled = True

                                BtnApprove.Enabled = False
                                BtnApprove.Text = "Approved"
                            End If

                        Else
                            Button3.Enabled = True
                            Button2.Enabled = True
                            BtnSms.Enabled = True
                            BtnApprove.Enabled = False
                            BtnApprove.Text = "Approved"
                        End If
                    End If

                    ' Statuses 6, 6a and 7 open every action except the SMS link and online
                    ' buttons.
                    If mdiform.BillStatus = "6" Or mdiform.BillStatus = "6a" Or mdiform.BillStatus = "7" Then
                        Button3.Enabled = True
                        Button2.Enabled = True
                        Button2.Enabled = True
                        BtnUpload.Enabled = True
                        BtnEmail.Enabled = True
                        btnWhatsapp.Enabled = True
                        btnDrEmail.Enabled = True
                        Button7.Enabled = True
                        BtnSms.Enabled = True
                        BtnApprove.Enabled = False
                        BtnApprove.Text = "Approved"
                    End If

                    ' Statuses 8 and 9 enable every action, colour the upload button green, and
                    ' add the SMS link and online buttons.
                    If mdiform.BillStatus = "8" Or mdiform.BillStatus = "9" Then
                        Button3.Enabled = True
                        Button2.Enabled = True
                        BtnSms.Enabled = True
                        BtnUpload.Enabled = True
                        ' Nothing in this method sets the colour back, so it stays green when
                        ' another bill is loaded.
                        BtnUpload.BackColor = Color.Green
                        BtnEmail.Enabled = True
                        btnWhatsapp.Enabled = True
                        btnDrEmail.Enabled = True
                        Button7.Enabled = True
                        BtnApprove.Enabled = False
                        BtnApprove.Text = "Approved"
                        btnSmsLink.Enabled = True
                        BtnOnline.Enabled = True
                    End If

                    ' When LockEmail is exactly "no", the email, WhatsApp, doctor-email and
                    ' Button7 actions are opened for every approved status. This matters mainly
                    ' for status 3, where print lock would otherwise keep them disabled.
                    If MDIform.LockEmail = "no" Then
                        If mdiform.BillStatus = "3" Or mdiform.BillStatus = "8" Or mdiform.BillStatus = "9" Or mdiform.BillStatus = "6" Or mdiform.BillStatus = "6a" Or mdiform.BillStatus = "7" Then
                            BtnEmail.Enabled = True
                            btnWhatsapp.Enabled = True
                            btnDrEmail.Enabled = True
                            Button7.Enabled = True
                        End If

                    End If

                End While
            End If
            cn.Close()
        Catch myerror As MySqlException
            ' A database error leaves all buttons disabled from the reset above, and the
            ' Retry/Cancel answer is not read.
            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)
        Finally
            cn.Dispose()
        End Try


    End Sub

End Class
