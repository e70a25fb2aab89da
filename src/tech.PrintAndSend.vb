' Drives the report actions of the test-result form: printing and previewing pages, exporting the
' report to PDF, e-mailing it to the patient or the referring doctor, uploading it, and showing a
' test's earlier values. Each print or export path first resets the shared paging state
' (PrintPage, StartTest, PageSE, the CBC flags) and sets ShowHead and ShowSign before calling
' PrintDocument1.Print, because the page-rendering code reads those fields; the header and
' signature flags are cleared again afterwards. PDF output goes through PrintToPDF, which routes
' PrintDocument1 to the system PDF printer, or through PdfReport when My.Settings.Win7 is set. The
' e-mail and upload handlers build the PDF first and then call PDFSendMail or UpLoadPdf, which
' depend on EmailID, ReptoDr and the file just written.
Imports MySql.Data.MySqlClient
Imports System.Drawing.Printing
Imports System.Net.Mail
Imports System.Security.Cryptography.X509Certificates
Imports System.Net
Imports System.Text
Imports System.Windows
Imports System.Net.Security
Imports System.IO
Imports System.Math
Imports Microsoft.Win32

Partial Public Class tech
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Finds the customer of the current bill, then collects up to 50 of that customer's other
    ''' bills and, for each one, the value of the test selected in DGW1. The history list is shown
    ''' beside the grid only when at least one value was found.
    ''' </summary>
    Private Sub ShowHistory()
        Dim CusID As String = ""
        Query = "SELECT cID FROM `" & mdiform.ClientID & "`.`bill` WHERE (BillNo like @BillNo )"
        Try
            cn.Open()
            Dim command As MySqlCommand = New MySqlCommand(Query, cn)
            command.Parameters.AddWithValue("@BillNo", TxtSid.Text)
            read = command.ExecuteReader
            If read.HasRows Then
                ' When several rows match, CusID ends up holding the last one read; when none
                ' match, it stays empty and the second query runs with an empty customer ID.
                While read.Read
                    CusID = Trim(read("cID"))
                End While
            Else
                MsgBox("No Customer Found")
            End If
            cn.Close()
        Catch myerror As MySqlException
            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)
        Finally
            cn.Dispose()
        End Try

        ' The current bill is excluded and the newest bill numbers come first, so the list holds
        ' only the customer's other visits.
        Query = "SELECT BillNo, date(`Date`) as Date FROM `" & mdiform.ClientID & "`.`bill` WHERE BillNo <> @BillNo and cID=@CusID order by `BillNo` desc limit 50;"
        Try
            cn.Open()
            Dim Result As New ArrayList
            Dim command1 As MySqlCommand = New MySqlCommand(Query, cn)
            command1.Parameters.AddWithValue("@BillNo", TxtSid.Text)
            command1.Parameters.AddWithValue("@CusID", CusID)
            read = command1.ExecuteReader
            If read.HasRows Then
                While read.Read
                    ' Each entry has the form "BillNo - Date", and the bill number is cut back out
                    ' of this text further down.
                    Result.Add(read("BillNo") & " - " & read("Date"))
                End While
            Else
                ' With no other bills, the method returns before touching LstHistory, so its
                ' visibility stays as it was.
                Exit Sub
            End If
            read.Close()
            Dim CellValue As String = DGW1.CurrentRow.Cells(1).Value
            Dim TestFound As Boolean = False
            LstHistory.Items.Clear()
            For Each data As String In Result
                Query = "SELECT `Value`,`TestID` FROM `" & mdiform.ClientID & "`.`Tests` WHERE BillNo =@BillNo and TestName=@TestName;"
                Dim command2 As MySqlCommand = New MySqlCommand(Query, cn)
                ' Mid up to InStr of the first space keeps the bill number plus that space, so
                ' "1045 - ..." gives "1045 " as the parameter.
                command2.Parameters.AddWithValue("@BillNo", Mid(data, 1, InStr(data, " ")))
                command2.Parameters.AddWithValue("@TestName", DGW1.CurrentRow.Cells(1).Value)
                read = command2.ExecuteReader
                If read.HasRows Then
                    While read.Read
                        ' Rows whose TestID begins with "G" are skipped, so they never reach the
                        ' list and never set TestFound.
                        If Not Mid(read("TestID"), 1, 1) = "G" Then
                            LstHistory.Items.Add(data & " - Value = " & read("Value"))
                            TestFound = True
                        End If
                    End While
                End If
                read.Close()
            Next
            If TestFound = True Then
                ' The list gets a fixed height before Show_HistoryBox places it for the current
                ' row index and column 1.
                LstHistory.Height = 162
                Show_HistoryBox(DGW1.CurrentRow.Index, 1)
                LstHistory.Visible = True
            Else
                LstHistory.Visible = False
            End If
            cn.Close()
        Catch myerror As MySqlException
            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)
        Finally
            cn.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Steps the preview back one page. StartPage is zero-based while PrintPage and the label are
    ''' one-based, so at StartPage 2 the label reads "Page 3 of N"; the guard keeps it from going
    ''' below the first page.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        If PrintPreviewControl1.StartPage > 0 Then
            PrintPreviewControl1.StartPage = PrintPreviewControl1.StartPage - 1
            PrintPage = PrintPreviewControl1.StartPage + 1
            lblPages.Text = "Page " & PrintPreviewControl1.StartPage + 1 & " of " & TotalPages & " Pages"
        End If
    End Sub

    ''' <summary>
    ''' Steps the preview forward one page; no upper limit against TotalPages is checked here.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        PrintPreviewControl1.StartPage = PrintPreviewControl1.StartPage + 1
        PrintPage = PrintPreviewControl1.StartPage + 1
        lblPages.Text = "Page " & PrintPreviewControl1.StartPage + 1 & " of " & TotalPages & " Pages"
    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        ' Feature level "1" blocks the export entirely.
        If mdiform.Features = "1" Then
            MsgBox("   This Advanced Feature Not Availiable." & vbNewLine & "   Please Upgrade The Software To Get This Feature" & vbNewLine & vbNewLine & "   Contact : 5550 10 00 01, 5550 100 002", MsgBoxStyle.Exclamation, "FEATURE NOT ACTIVATED")
            Exit Sub
        End If
        ' The signature is shown either way; only the header depends on the answer. Both flags are
        ' cleared afterwards so later prints are unaffected.
        If MsgBox("Do You Want to Export With Header ? ", MsgBoxStyle.YesNo + MsgBoxStyle.Critical, "Export With Header") = MsgBoxResult.Yes Then
            ShowHead = True
            ShowSign = True
            If Not My.Settings.Win7 Then
                PrintToPDF(True)
            Else
                PdfReport(True)
            End If
            ShowHead = False
            ShowSign = False
        Else
            ShowHead = False
            ShowSign = True
            If Not My.Settings.Win7 Then
                PrintToPDF(True)
            Else
                PdfReport(True)
            End If
            ShowSign = False
        End If
    End Sub

    ''' <summary>
    ''' Writes the report as a PDF by temporarily pointing PrintDocument1 at the system PDF printer
    ''' with PrintToFile set. The file name is the customer name with slashes removed, an underscore
    ''' and the bill number. With SaveOnly False the file goes silently to My Documents for the
    ''' e-mail and upload paths. With SaveOnly True it goes to a dated backup subfolder when
    ''' BackupPDF is set, or otherwise to the configured PDF folder or the desktop. Without the PDF
    ''' printer the user picks a printer instead.
    ''' </summary>
    Private Sub PrintToPDF(ByVal SaveOnly As Boolean)
        LoadStatus()
        mdiform.PopulateTree()
        PrintSingle = False
        StartTest = 0
        PrintPage = 1
        PrintSingle = False
        CBCPrinted = False
        HasCBC = False
        PageSE.Clear()
        ' Saved so that the printer choice can be restored at the end, whichever branch ran.
        Dim defaultprinter As String = PrintDocument1.PrinterSettings.PrinterName
        If PrinterSettings.InstalledPrinters.Cast(Of String)().Contains("Microsoft Print to PDF") Then
            PrintDocument1.PrinterSettings.PrinterName = "Microsoft Print to PDF"
            PrintDocument1.DefaultPageSettings.PrinterSettings.PrintToFile = True
            If Not SaveOnly Then
                ' For example, customer "A/B Rao" on bill 1045 gives "AB Rao_1045.pdf" in My
                ' Documents.
                Dim filefullpath As String = My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\" & CustomerName.Replace("/", "").Replace("\", "") & "_" & TxtSid.Text & ".pdf"
                PrintDocument1.DefaultPageSettings.PrinterSettings.PrintFileName = filefullpath
                PrintDocument1.Print()
            Else
                If BackupPDF Then
                    ' The backup subfolder is named after the first 11 characters of RegDate and
                    ' is created on first use.
                    If Not Directory.Exists(mdiform.PDFFolder & "\" & Mid(RegDate, 1, 11)) Then
                        Directory.CreateDirectory(mdiform.PDFFolder & "\" & Mid(RegDate, 1, 11))
                    End If
                    Dim filefullpath As String = mdiform.PDFFolder & "\" & Mid(RegDate, 1, 11) & "\" & CustomerName.Replace("/", "").Replace("\", "") & "_" & TxtSid.Text & ".pdf"
                    PrintDocument1.DefaultPageSettings.PrinterSettings.PrintFileName = filefullpath
                    PrintDocument1.Print()
                Else
                    ' The comparison ignores case, so "Desktop" or "DESKTOP" also selects the
                    ' user's desktop.
                    If mdiform.PDFFolder.ToLower = "desktop" Then
                        Dim filefullpath As String = My.Computer.FileSystem.SpecialDirectories.Desktop & "\" & CustomerName.Replace("/", "").Replace("\", "") & "_" & TxtSid.Text & ".pdf"
                        PrintDocument1.DefaultPageSettings.PrinterSettings.PrintFileName = filefullpath
                        PrintDocument1.Print()
                        MsgBox("PDF File Saved to " & mdiform.PDFFolder & " !!!", MsgBoxStyle.Information, Nothing)
                    Else
                        If Directory.Exists(mdiform.PDFFolder) Then
                            Dim filefullpath As String = mdiform.PDFFolder & "\" & CustomerName.Replace("/", "").Replace("\", "") & "_" & TxtSid.Text & ".pdf"
                            PrintDocument1.DefaultPageSettings.PrinterSettings.PrintFileName = filefullpath
                            PrintDocument1.Print()
                            MsgBox("PDF File Saved to " & mdiform.PDFFolder & " !!!", MsgBoxStyle.Information, Nothing)
                        Else
                            ' A configured folder that does not exist falls back to the desktop,
                            ' and the message names the desktop rather than the folder.
                            Dim filefullpath As String = My.Computer.FileSystem.SpecialDirectories.Desktop & "\" & CustomerName.Replace("/", "").Replace("\", "") & "_" & TxtSid.Text & ".pdf"
                            PrintDocument1.DefaultPageSettings.PrinterSettings.PrintFileName = filefullpath
                            PrintDocument1.Print()
                            MsgBox("PDF File Saved to the Desktop !!!", MsgBoxStyle.Information, Nothing)
                        End If
                    End If
                End If
            End If
        Else
            ' When the PDF printer is missing, the user chooses any printer, and nothing is
            ' written to a file unless that printer does so.
            PrintDialog1.Document = PrintDocument1
            If PrintDialog1.ShowDialog = DialogResult.OK Then
                PrintDocument1.Print()
            End If
        End If
        ' Restoring both settings keeps a later normal print from going to the PDF file.
        PrintDocument1.PrinterSettings.PrinterName = defaultprinter
        PrintDocument1.DefaultPageSettings.PrinterSettings.PrintToFile = False
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        Panel1.Visible = False
    End Sub

    ''' <summary>
    ''' Prints the full report after resetting the same paging state that PrintToPDF resets. The
    ''' header follows the ShowHeader checkbox, and chkPrinter decides whether the print dialog is
    ''' shown or the default printer is used directly.
    ''' </summary>
    Friend Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ShowHead = ShowHeader.Checked
        LoadStatus()
        mdiform.PopulateTree()
        PrintSingle = False
        StartTest = 0
        PrintPage = 1
        PrintSingle = False
        CBCPrinted = False
        HasCBC = False
        PageSE.Clear()
        ' A new PrinterSettings names the system default printer (Nothing is no printer on Mono).
        PrintDocument1.PrinterSettings.PrinterName = New PrinterSettings().PrinterName

        If chkPrinter.Checked = True Then
            PrintDialog1.Document = PrintDocument1
            If PrintDialog1.ShowDialog = DialogResult.OK Then
                PrintDocument1.Print()
            End If
        Else
            PrintDocument1.Print()
        End If
    End Sub

    ''' <summary>
    ''' Approving moves status "0" or "2" to "3" and any other status except "3" to "6"; a bill
    ''' already at "3" keeps its status. It then records the date, reloads the status, prints
    ''' through btnPrint and refreshes the tree.
    ''' </summary>
    Private Sub BtnApprove_Click_1(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnApprove.Click
        If mdiform.BillStatus = "0" Or mdiform.BillStatus = "2" Then
            UpdateBill(TxtSid.Text, "3")
        ElseIf mdiform.BillStatus <> "3" Then
            UpdateBill(TxtSid.Text, "6")
        End If
        UpdateDate(TxtSid.Text)
        LoadStatus()
        btnPrint.PerformClick()
        mdiform.PopulateTree()
        If mdiform.PdfBackup = "yes" Then
            ' BackupPDF is set only around this call, so the file goes to the backup folder here
            ' and normal exports are unaffected.
            BackupPDF = True
            PdfReport(True)
            BackupPDF = False
        End If
    End Sub

    ''' <summary>
    ''' Busy-waits for the given number of seconds while pumping window messages, so the form keeps
    ''' repainting and queued events still run. The start time is kept in the class field b.
    ''' </summary>
    Sub wait(ByVal seconds As Single)
        b = Microsoft.VisualBasic.DateAndTime.Timer
        Do While Microsoft.VisualBasic.DateAndTime.Timer < b + seconds
            System.Windows.Forms.Application.DoEvents()
        Loop
    End Sub

    ''' <summary>
    ''' E-mails the report to the patient: it looks up the address, builds the PDF with header and
    ''' signature, sends it, and then clears the flags.
    ''' </summary>
    Private Sub BtnEmail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnEmail.Click
        If mdiform.Features = "1" Then
            MsgBox("   This Advanced Feature Not Availiable." & vbNewLine & "   Please Upgrade The Software To Get This Feature" & vbNewLine & vbNewLine & "   Contact : 5550 10 00 01, 5550 100 002", MsgBoxStyle.Exclamation, "FEATURE NOT ACTIVATED")
            Exit Sub
        End If
        ' The patient's address is read afresh, even after a doctor e-mail that stopped early.
        ReptoDr = False
        EmailID = ""
        SetEmailID()
        ' If no row matched, EmailID stays empty.
        If Not EmailID = "" Then
            StatusPanel.Visible = True
            stsEmail.Visible = True
            stsPDF.Visible = False
            StatusPanel.BringToFront()
            StatusPanel.Refresh()
            ShowHead = True
            ShowSign = True
            ReptoDr = False
            ReptoDr = False
            ' On the PrintToPDF path the handler pauses two seconds, with messages pumped, before
            ' PDFSendMail runs; PdfReport gets no pause.
            If Not My.Settings.Win7 Then
                PrintToPDF(False)
                wait(2)
            Else
                PdfReport(False)
            End If
            PDFSendMail()
            ShowHead = False
            ShowSign = False
            PDFSend = False
        Else
            MsgBox("No Email ID To Send")
        End If
    End Sub
    ''' <summary>
    ''' Reads EMAIL and NAME for the current bill from dayview on its own connection, separate from
    ''' the shared cn. The last matching row wins. While ReptoDr is True the e-mail field is left
    ''' alone so a doctor's address is kept, and only CusName is updated. It returns EmailID, which
    ''' is empty when nothing set it.
    ''' </summary>
    Function SetEmailID() As String
        Dim cn As New MySqlConnection("server=" & mdiform.IPAddress & ";Port=" & mdiform.MySQLPort & ";user id=laboratory;password=YOUR_DB_PASSWORD;database=Obratec")
        Try
            cn.Open()
            Dim Query As String = "SELECT EMAIL,NAME FROM `" & mdiform.ClientID & "`.`dayview` WHERE BillNo =@BillNo;"
            Dim command As MySqlCommand = New MySqlCommand(Query, cn)
            command.Parameters.AddWithValue("@BillNo", TxtSid.Text)
            Dim read1 As MySqlDataReader
            read1 = command.ExecuteReader
            If read1.HasRows Then
                While read1.Read
                    If Not ReptoDr Then EmailID = read1("EMAIL")
                    CusName = read1("NAME")
                End While
            End If
            cn.Close()
        Catch myerror As MySqlException
            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)
        Finally
            cn.Dispose()
        End Try
        Return EmailID
    End Function

    Private Sub ShowHead_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Prints a single test page: PrintSingle and PageBreak are set and CBC is excluded. Afterwards
    ''' the preview jumps to the printed page, converting the one-based PrintPage into the
    ''' zero-based StartPage.
    ''' </summary>
    Private Sub Button2_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        PrintSingle = True
        PageBreak = True
        WithCBC = False
        ShowHead = ShowHeader.Checked
        PrintDocument1.PrinterSettings.PrinterName = New PrinterSettings().PrinterName
        If chkPrinter.Checked = True Then
            PrintDialog1.Document = PrintDocument1
            If PrintDialog1.ShowDialog = DialogResult.OK Then
                PrintDocument1.Print()
            End If
        Else
            PrintDocument1.Print()
        End If
        PrintPreviewControl1.StartPage = PrintPage - 1
    End Sub

    Private Sub btnDrEmail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDrEmail.Click
        ' Feature levels "1" and "2" are blocked; only level "3" goes on, and any other value
        ' makes the click do nothing.
        If mdiform.Features = "1" Then
            MsgBox("   This Advanced Feature Not Availiable." & vbNewLine & "   Please Upgrade The Software To Get This Feature" & vbNewLine & vbNewLine & "   Contact : 5550 10 00 01, 5550 100 002", MsgBoxStyle.Exclamation, "FEATURE NOT ACTIVATED")
            Exit Sub
        ElseIf mdiform.Features = "2" Then
            MsgBox("   This Advanced Feature Not Availiable." & vbNewLine & "   Please Upgrade The Software To Get This Feature" & vbNewLine & vbNewLine & "   Contact : 5550 10 00 01, 5550 100 002", MsgBoxStyle.Exclamation, "FEATURE NOT ACTIVATED")
            Exit Sub
        End If
        If mdiform.Features = "3" Then
            ' ReptoDr is True only while the doctor's address is found and is cleared before the
            ' PDF is built, so PDF and mail code see the patient-report setting.
            ReptoDr = True
            EmailID = ""
            Dim cn As New MySqlConnection("server=" & mdiform.IPAddress & ";Port=" & mdiform.MySQLPort & ";user id=laboratory;password=YOUR_DB_PASSWORD;database=Obratec")
            Try
                cn.Open()
                ' The doctor is found by matching the name stored on the bill against
                ' Doctors.name, so a renamed or misspelled doctor returns no row.
                Dim Query As String = "SELECT `Email` FROM `" & mdiform.ClientID & "`.`Doctors` WHERE `name`= (select `Doctor` from `" & mdiform.ClientID & "`.`bill` where `billno`=@BillNo);"
                Dim command As MySqlCommand = New MySqlCommand(Query, cn)
                command.Parameters.AddWithValue("@BillNo", TxtSid.Text)
                Dim read1 As MySqlDataReader
                read1 = command.ExecuteReader
                If read1.HasRows Then
                    While read1.Read
                        ' A matching row with an empty address ends the whole action. The Finally
                        ' block still disposes the connection on that Exit Sub.
                        If read1("Email") <> "" Then
                            EmailID = read1("Email")
                        Else
                            MsgBox("No Email Id Found For Doctor")
                            Exit Sub
                        End If
                    End While
                Else
                    MsgBox("No Email Id Found For Doctor")
                End If
                cn.Close()
            Catch myerror As MySqlException
                MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)
            Finally
                cn.Dispose()
            End Try
            ' EmailID is still empty here when no doctor row matched or the query failed, and the
            ' send is skipped.
            If Not EmailID = "" Then
                StatusPanel.Visible = True
                stsEmail.Visible = True
                stsPDF.Visible = False
                StatusPanel.BringToFront()
                StatusPanel.Refresh()
                If MsgBox("Do You Want to Email With Header ? ", MsgBoxStyle.YesNo + MsgBoxStyle.Critical, "Email With Header") = MsgBoxResult.Yes Then
                    ShowHead = True
                    ShowSign = True
                Else
                    ShowHead = False
                    ShowSign = True
                End If
                ReptoDr = False
                If Not My.Settings.Win7 Then
                    PrintToPDF(False)
                    wait(2)
                Else
                    PdfReport(False)
                End If
                PDFSendMail()
                ShowHead = False
                ShowSign = False
                PDFSend = False
            Else
                MsgBox("No Email ID To Send")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Uploads the report PDF. It needs SMSPDFFOLDER to be configured, builds the PDF with a
    ''' header, calls UpLoadPdf, and only when UploadStatus reports success moves the bill to status
    ''' "9" and refreshes the status and tree.
    ''' </summary>
    Private Sub BtnUpload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnUpload.Click
        If mdiform.SMSPDFFOLDER = "" Then
            MsgBox("ONLINE FOLDERS ARE NOT CREATED", MsgBoxStyle.Information)
            Exit Sub
        End If
        StatusPanel.Visible = True
        stsEmail.Visible = False
        stsPDF.Visible = True
        StatusPanel.BringToFront()
        StatusPanel.Refresh()
        ShowHead = True
        ReptoDr = False
        If Not My.Settings.Win7 Then
            PrintToPDF(False)
            wait(2)
        Else
            PdfReport(False)
        End If
        UpLoadPdf()
        If UploadStatus Then
            UpdateBill(TxtSid.Text, "9")
            LoadStatus()
            mdiform.PopulateTree()
        End If
    End Sub

    ''' <summary>
    ''' Returns the file's bytes as a Base64 string, or Nothing when the file does not exist. The
    ''' whole file is read into memory first.
    ''' </summary>
    Private Function GetFContent(ByVal FileName As String) As String
        If System.IO.File.Exists(FileName) Then
            Return System.Convert.ToBase64String(System.IO.File.ReadAllBytes(FileName))
        Else
            Return Nothing
        End If
    End Function

End Class
