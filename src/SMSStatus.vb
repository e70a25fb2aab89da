''' <summary>
''' Sends one SMS for bill SMSBillNo when it is shown: the text depends on mdiform.SMSType
''' (THANKS, LINK, ALERT, SINGLE with mdiform.SMSResult) and goes through the SMS gateway named in
''' the settings. The label tells whether it was sent.
''' </summary>
Public Class SMSStatus
    Inherits System.Windows.Forms.Form

    Friend WithEvents LblStatus As Label
    Friend WithEvents BtnClose As Button
    Public SMSBillNo As String
    Dim cn As New MySqlConnection("server=" & mdiform.IPAddress & ";Port=" & mdiform.MySQLPort & ";user id=laboratory;password=YOUR_DB_PASSWORD")

    Public Sub New()
        LblStatus = New Label With {.Location = New Point(10, 10), .Size = New Size(380, 110)}
        BtnClose = New Button With {.Text = "Close", .Location = New Point(310, 125)}
        Controls.AddRange(New Control() {LblStatus, BtnClose})
        ClientSize = New Size(400, 160)
        Text = "SMS Status"
        StartPosition = FormStartPosition.CenterScreen
    End Sub

    Private Sub SMSStatus_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim Name As String = ""
        Dim Phone As String = ""
        ' Clinic bills are numbered apart from lab bills, so the clinic forms' thank-you reads the
        ' clinic day list.
        Dim View As String = "dayview"
        If TypeOf mdiform.ActiveMdiChild Is Clinic_Billing Or TypeOf mdiform.ActiveMdiChild Is Clinic_Billdetails Then View = "clinic_dayview"
        Try
            cn.Open()
            Dim cmd As New MySqlCommand("SELECT `NAME`,`Phone` FROM `" & mdiform.ClientID & "`.`" & View & "` WHERE `BillNo`=@BillNo", cn)
            cmd.Parameters.AddWithValue("@BillNo", SMSBillNo)
            Dim read As MySqlDataReader = cmd.ExecuteReader
            Do While read.Read
                Name = Trim(read("NAME"))
                Phone = Trim(read("Phone"))
            Loop
            cn.Close()
        Catch ex As MySqlException
            MessageBox.Show("Cannot connect to database: " & ex.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)
        Finally
            cn.Dispose()
        End Try
        If Phone = "" Then
            LblStatus.Text = "No Phone Number Found For Bill No " & SMSBillNo & ". SMS Not Sent."
            Exit Sub
        End If

        Dim Message As String = "Dear " & Name & ", "
        If mdiform.SMSType = "THANKS" Then
            Message = Message & "Thank You For Visiting " & mdiform.LabName & ". Your Bill No is " & SMSBillNo & "."
        ElseIf mdiform.SMSType = "LINK" Then
            ' The online report's address, as tech's View Online Report builds it.
            Dim Link As String = New Uri(mdiform.UploadURL).GetLeftPart(UriPartial.Authority) & "/" & Md5Part(mdiform.SMSPDFFOLDER) & "/" & Md5Part(SMSBillNo) & ".pdf"
            Message = Message & "Your Test Report is Ready. View it at " & Link & " - " & mdiform.LabName
        ElseIf mdiform.SMSType = "ALERT" Then
            Message = Message & "Your Test Report of Bill No " & SMSBillNo & " is Ready. - " & mdiform.LabName
        ElseIf mdiform.SMSType = "SINGLE" Then
            Message = Message & mdiform.SMSResult & " - " & mdiform.LabName
        End If

        Try
            Dim Reply As String = New Net.WebClient().DownloadString(mdiform.SMSGateway & "?user=" & Uri.EscapeDataString(mdiform.SMSUserID) & "&password=" & Uri.EscapeDataString(mdiform.SMSPassword) & "&sender=" & Uri.EscapeDataString(mdiform.SMSSenderID) & "&to=" & Uri.EscapeDataString(Phone) & "&text=" & Uri.EscapeDataString(Message))
            LblStatus.Text = "SMS Sent to " & Phone & " (" & Reply & ")" & vbNewLine & vbNewLine & Message
        Catch ex As Exception
            LblStatus.Text = "SMS Not Sent to " & Phone & ": " & ex.Message
        End Try
    End Sub

    Private Function Md5Part(ByVal Text As String) As String
        Dim Hash() As Byte = System.Security.Cryptography.MD5.Create().ComputeHash(System.Text.Encoding.ASCII.GetBytes(Text))
        Return Mid(BitConverter.ToString(Hash).Replace("-", "").ToLower, 1, 10)
    End Function

    Private Sub BtnClose_Click(sender As Object, e As EventArgs) Handles BtnClose.Click
        Close()
    End Sub
End Class
