''' <summary>
''' A new patient for the doctor booking: saved to customer as customer1 saves one, then handed
''' back to frmDrBooking's CusID and CusName.
''' </summary>
Public Class frmAddPatient
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' These controls are created and placed in code by InitializeComponent.
    ''' </summary>
    Friend WithEvents CusTitle As ComboBox
    Friend WithEvents CusName As TextBox
    Friend WithEvents CusAge As TextBox
    Friend WithEvents CusMonth As TextBox
    Friend WithEvents male As RadioButton
    Friend WithEvents female As RadioButton
    Friend WithEvents CusMob As TextBox
    Friend WithEvents cusAdd As TextBox
    Friend WithEvents BtnSave As Button

    Dim Query As String
    ''' <summary>
    ''' One connection is built per form instance from mdiform's server address and port.
    ''' </summary>
    Dim cn As New MySqlConnection("server=" & mdiform.IPAddress & ";Port=" & mdiform.MySQLPort & ";user id=laboratory;password=YOUR_DB_PASSWORD;database=Labsoft")

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.CusTitle = New ComboBox With {.Location = New Point(100, 12), .Size = New Size(90, 22)}
        Me.CusTitle.Items.AddRange(New Object() {"Mr.", "Mrs.", "Miss.", "Baby.", "Master."})
        Me.CusName = New TextBox With {.Location = New Point(100, 40), .Size = New Size(230, 22)}
        Me.CusAge = New TextBox With {.Location = New Point(100, 68), .Size = New Size(50, 22)}
        Me.CusMonth = New TextBox With {.Location = New Point(155, 68), .Size = New Size(60, 22)}
        Me.male = New RadioButton With {.Text = "Male", .Location = New Point(100, 96), .Size = New Size(65, 22), .Checked = True}
        Me.female = New RadioButton With {.Text = "Female", .Location = New Point(170, 96), .Size = New Size(80, 22)}
        Me.CusMob = New TextBox With {.Location = New Point(100, 124), .Size = New Size(150, 22)}
        Me.cusAdd = New TextBox With {.Location = New Point(100, 152), .Size = New Size(230, 22)}
        Me.BtnSave = New Button With {.Text = "&Save", .Location = New Point(100, 185), .Size = New Size(90, 28)}
        Dim Captions() As String = {"Title", "Name", "Age", "Sex", "Phone", "Location"}
        For i As Integer = 0 To Captions.Length - 1
            Me.Controls.Add(New Label With {.Text = Captions(i), .Location = New Point(15, 15 + i * 28), .AutoSize = True})
        Next
        Me.Controls.AddRange(New Control() {Me.CusTitle, Me.CusName, Me.CusAge, Me.CusMonth, Me.male, Me.female, Me.CusMob, Me.cusAdd, Me.BtnSave})
        Me.ClientSize = New Size(350, 225)
        Me.Text = "New Patient"
    End Sub

    ''' <summary>
    ''' Saves only with a non-blank name, then generates a password, inserts the row and passes the
    ''' new ID back.
    ''' </summary>
    Private Sub BtnSave_Click(sender As Object, e As EventArgs) Handles BtnSave.Click
        If Trim(CusName.Text) = "" Then
            MsgBox("Please enter the Customer Name")
            CusName.Focus()
            Exit Sub
        End If
        ' The patient's 8-character password, of digits and letters, as customer1 makes it.
        Dim Chars As String = "0123456789abcdefghijklmnopqrstuvwxyzABCDEFGHIJKLMNOPQRSTUVWXYZ"
        ' Eight random bytes become eight characters, each byte mod 62. For example, byte 200
        ' gives 200 mod 62 = 14, which is "e".
        Dim Bytes(7) As Byte
        Dim Pin As String = ""
        Using Rng As New System.Security.Cryptography.RNGCryptoServiceProvider
            Rng.GetBytes(Bytes)
        End Using
        For Each B As Byte In Bytes
            Pin &= Chars(B Mod Chars.Length)
        Next
        Query = "INSERT INTO `" & mdiform.ClientID & "`.`customer`(`Date`,`Phone`,`Whatsapp`,`Email`,`NAME`,`Sex`,`AGE`,`Month`,`Location`,`Title`,`Password`)"
        Query &= "VALUES(@Date,@Phone,@Whatsapp,@Email,@NAME,@Sex,@AGE,@Month,@Location,@Title,@Password);"
        ' Log code 119 is written before the insert runs, whatever its outcome.
        mdiform.UpdateLog(Mid(mdiform.Technician, 1, 10), mdiform.TechID, 119)
        Try
            cn.Open()
            Dim cmd As New MySqlCommand(Query, cn)
            cmd.Parameters.AddWithValue("@Date", Format(Now, "yyyy/MM/dd HH:mm:ss"))
            cmd.Parameters.AddWithValue("@Phone", CusMob.Text)
            cmd.Parameters.AddWithValue("@Whatsapp", "")
            cmd.Parameters.AddWithValue("@Email", "")
            cmd.Parameters.AddWithValue("@NAME", CusName.Text)
            ' Sex is stored as the text "True" for male and "False" otherwise.
            cmd.Parameters.AddWithValue("@Sex", male.Checked.ToString)
            ' Str adds a leading space to non-negative numbers, so "25" is stored as " 25" and a
            ' blank age as " 0".
            cmd.Parameters.AddWithValue("@AGE", Str(Val(CusAge.Text)))
            cmd.Parameters.AddWithValue("@Month", CusMonth.Text)
            cmd.Parameters.AddWithValue("@Location", cusAdd.Text)
            cmd.Parameters.AddWithValue("@Title", CusTitle.Text)
            cmd.Parameters.AddWithValue("@Password", Pin)
            ' On success the new row's ID and the name go to frmDrBooking's fields. Me.Close does
            ' not leave this method, so the connection close below still runs.
            If cmd.ExecuteNonQuery > 0 Then
                frmDrBooking.CusID.Text = cmd.LastInsertedId
                frmDrBooking.CusName.Text = CusName.Text
                Me.Close()
            Else
                MsgBox("Record is not Inserted")
            End If
            cn.Close()
        Catch myerror As MySqlException
            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)
        Finally
            cn.Dispose()
        End Try
    End Sub
End Class
