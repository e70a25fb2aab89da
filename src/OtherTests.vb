''' <summary>
''' Culture results of the bill in TxtBill: its culture tests (Tests rows whose TestID is in
''' SpTests) take their values, and the antibiotics (in their Order) take HS, MS or RS. Save writes
''' the values, and the sensitivity lines as the comments of the selected culture test, which
''' tech's report prints under it.
''' </summary>
Public Class OtherTests
    Inherits System.Windows.Forms.Form

    Friend WithEvents TxtBill As TextBox
    Friend WithEvents DGW1 As DataGridView
    Friend WithEvents DgwAnti As DataGridView
    Friend WithEvents BtnSave As Button
    Dim cn As New MySqlConnection("server=" & mdiform.IPAddress & ";Port=" & mdiform.MySQLPort & ";user id=laboratory;password=YOUR_DB_PASSWORD")

    Public Sub New()
        TxtBill = New TextBox With {.Location = New Point(10, 10), .Width = 100}
        BtnSave = New Button With {.Text = "Save", .Location = New Point(120, 8)}
        DGW1 = New DataGridView With {.Location = New Point(10, 40), .Size = New Size(560, 150), .AllowUserToAddRows = False, .RowHeadersVisible = False, .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill}
        DGW1.Columns.Add("ID", "ID")
        DGW1.Columns.Add("TestName", "Culture Test")
        DGW1.Columns.Add("Value", "Result")
        DGW1.Columns(0).Visible = False
        DGW1.Columns(1).ReadOnly = True
        DgwAnti = New DataGridView With {.Location = New Point(10, 200), .Size = New Size(560, 250), .AllowUserToAddRows = False, .RowHeadersVisible = False, .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill}
        DgwAnti.Columns.Add("Antibiotic", "Antibiotic")
        DgwAnti.Columns(0).ReadOnly = True
        Dim Sensitivity As New DataGridViewComboBoxColumn With {.HeaderText = "Sensitivity"}
        Sensitivity.Items.AddRange("", "HS", "MS", "RS")
        DgwAnti.Columns.Add(Sensitivity)
        Controls.AddRange(New Control() {TxtBill, BtnSave, DGW1, DgwAnti})
        ClientSize = New Size(580, 460)
        MdiParent = mdiform
        Text = "Culture Result"
    End Sub

    Private Sub TxtBill_TextChanged(sender As Object, e As EventArgs) Handles TxtBill.TextChanged
        DGW1.Rows.Clear()
        DgwAnti.Rows.Clear()
        Try
            cn.Open()
            Dim cmd As New MySqlCommand("SELECT `ID`,`TestName`,`Value` FROM `" & mdiform.ClientID & "`.`Tests` WHERE `BillNo`=@BillNo and `TestID` in (SELECT `TestID` FROM `" & mdiform.ClientID & "`.`SpTests`) ORDER BY `Order`;", cn)
            cmd.Parameters.AddWithValue("@BillNo", TxtBill.Text)
            Dim read As MySqlDataReader = cmd.ExecuteReader
            Do While read.Read
                DGW1.Rows.Add(read("ID"), read("TestName"), read("Value"))
            Loop
            read.Close()
            cmd = New MySqlCommand("SELECT `TestName` FROM `" & mdiform.ClientID & "`.`Antibiotics` ORDER BY `Order`;", cn)
            read = cmd.ExecuteReader
            Do While read.Read
                DgwAnti.Rows.Add(read("TestName"), "")
            Loop
            cn.Close()
        Catch ex As MySqlException
            MessageBox.Show("Cannot connect to database: " & ex.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)
        Finally
            cn.Dispose()
        End Try
    End Sub

    Private Sub BtnSave_Click(sender As Object, e As EventArgs) Handles BtnSave.Click
        If DGW1.Rows.Count = 0 Then
            MsgBox("No Culture Tests in this Bill")
            Exit Sub
        End If
        ' ",," starts a new line in the printed report.
        Dim Sense As String = ""
        Dim Titles() As String = {"Sensitive", "Moderately Sensitive", "Resistant"}
        For c As Integer = 0 To 2
            Dim Names As String = ""
            For Each Row As DataGridViewRow In DgwAnti.Rows
                If Row.Cells(1).Value = Split("HS MS RS")(c) Then Names = Names & ", " & Row.Cells(0).Value
            Next
            If Names <> "" Then Sense = Sense & ",," & Titles(c) & " : " & Mid(Names, 3)
        Next
        Dim Selected As DataGridViewRow = If(DGW1.CurrentRow, DGW1.Rows(0))
        Try
            cn.Open()
            For Each Row As DataGridViewRow In DGW1.Rows
                Dim Query As String = "UPDATE `" & mdiform.ClientID & "`.`Tests` SET `Value`=@Value WHERE `ID`=@ID;"
                If Row Is Selected And Sense <> "" Then Query = "UPDATE `" & mdiform.ClientID & "`.`Tests` SET `Value`=@Value, `Comments`=@Comments WHERE `ID`=@ID;"
                Dim cmd As New MySqlCommand(Query, cn)
                cmd.Parameters.AddWithValue("@Comments", Mid(Sense, 3))
                cmd.Parameters.AddWithValue("@Value", Convert.ToString(Row.Cells(2).Value))
                cmd.Parameters.AddWithValue("@ID", Row.Cells(0).Value)
                cmd.ExecuteNonQuery()
            Next
            cn.Close()
            MsgBox("Culture Results Saved", MsgBoxStyle.Information)
        Catch ex As MySqlException
            MessageBox.Show("Cannot connect to database: " & ex.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)
        Finally
            cn.Dispose()
        End Try
        ' tech shows (and would save again) the new values.
        tech.LoadResults(TxtBill.Text)
    End Sub
End Class
