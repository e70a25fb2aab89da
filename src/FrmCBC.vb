''' <summary>
''' The CBC analyser's values for the sample in TxtBill, read from the analyser database (h360) as
''' tech.GetCBCValues reads them. Save writes them into the bill's tests, matched through
''' tech.CBCTests, and reloads tech's grid.
''' </summary>
Public Class FrmCBC
    Inherits System.Windows.Forms.Form

    Friend WithEvents TxtBill As TextBox
    Friend WithEvents DGW1 As DataGridView
    Friend WithEvents BtnSave As Button
    Dim cn As New MySqlConnection("server=" & mdiform.IPAddress & ";Port=" & mdiform.MySQLPort & ";user id=laboratory;password=YOUR_DB_PASSWORD")

    Public Sub New()
        TxtBill = New TextBox With {.Location = New Point(10, 10), .Width = 100, .ReadOnly = True}
        BtnSave = New Button With {.Text = "Save To Report", .Location = New Point(120, 8), .Width = 110}
        DGW1 = New DataGridView With {.Location = New Point(10, 40), .Size = New Size(400, 400), .ReadOnly = True, .AllowUserToAddRows = False, .RowHeadersVisible = False, .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill}
        Controls.AddRange(New Control() {TxtBill, BtnSave, DGW1})
        ClientSize = New Size(420, 450)
        MdiParent = mdiform
        Text = "CBC Results"
    End Sub

    ''' <summary>
    ''' Runs whenever TxtBill changes. The subquery takes the first sample whose sid equals the
    ''' text, and that sample's tests fill the grid with TestName then Value, so cell 0 is the
    ''' analyser code and cell 1 the result. On a MySQL error the message is shown and the grid is
    ''' bound to the empty table.
    ''' </summary>
    Private Sub TxtBill_TextChanged(sender As Object, e As EventArgs) Handles TxtBill.TextChanged
        Dim DT As New DataTable
        Try
            cn.Open()
            Dim cmd As New MySqlCommand("SELECT `TestName`, `Value` FROM h360.tests where `Tests`.`Sid`=(select `id` from h360.sample where `sid`=@Sid Limit 1);", cn)
            cmd.Parameters.AddWithValue("@Sid", TxtBill.Text)
            Dim da As New MySqlDataAdapter(cmd)
            da.Fill(DT)
            cn.Close()
        Catch ex As MySqlException
            MessageBox.Show("Cannot connect to database: " & ex.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)
        Finally
            cn.Dispose()
        End Try
        DGW1.DataSource = DT
    End Sub

    Private Sub BtnSave_Click(sender As Object, e As EventArgs) Handles BtnSave.Click
        Try
            cn.Open()
            ' In each pair of tech.CBCTests, Value is the analyser code matched against grid cell
            ' 0 and Key is the bill's test name to update. Each matching grid row runs its own
            ' UPDATE, so a code that appears twice is written twice and the later row's value
            ' stays.
            For Each Test As KeyValuePair(Of String, String) In tech.CBCTests
                For Each Row As DataGridViewRow In DGW1.Rows
                    ' The analyser stores its codes with a trailing space.
                    If Trim(Row.Cells(0).Value) = Test.Value Then
                        ' The schema comes from mdiform.ClientID and is built into the text; only
                        ' the value, bill and test name are parameters.
                        Dim cmd As New MySqlCommand("UPDATE `" & mdiform.ClientID & "`.`Tests` SET `Value`=@Value WHERE `BillNo`=@BillNo and `TestName`=@TestName;", cn)
                        ' A DBNull cell converts to an empty string here.
                        cmd.Parameters.AddWithValue("@Value", Convert.ToString(Row.Cells(1).Value))
                        cmd.Parameters.AddWithValue("@BillNo", TxtBill.Text)
                        cmd.Parameters.AddWithValue("@TestName", Test.Key)
                        cmd.ExecuteNonQuery()
                    End If
                Next
            Next
            cn.Close()
        Catch ex As MySqlException
            MessageBox.Show("Cannot connect to database: " & ex.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)
        Finally
            cn.Dispose()
        End Try
        ' Runs after the Try whether or not the updates succeeded, so tech's grid is reloaded and
        ' the form closes either way.
        tech.LoadResults(TxtBill.Text)
        Close()
    End Sub
End Class
