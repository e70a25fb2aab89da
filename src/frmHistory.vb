''' <summary>
''' The patient's bills and their result values, newest bill first, for the customer in LblCid.
''' </summary>
Public Class frmHistory
    Inherits System.Windows.Forms.Form

    Friend WithEvents LblCid As Label
    Friend WithEvents LblName As Label
    Friend WithEvents DGW1 As DataGridView
    ''' <summary>
    ''' The server address and port come from mdiform's settings when this form is created, and
    ''' every load goes through this one connection.
    ''' </summary>
    Dim cn As New MySqlConnection("server=" & mdiform.IPAddress & ";Port=" & mdiform.MySQLPort & ";user id=laboratory;password=YOUR_DB_PASSWORD")

    Public Sub New()
        LblCid = New Label With {.Location = New Point(10, 10), .AutoSize = True}
        LblName = New Label With {.Location = New Point(120, 10), .AutoSize = True}
        DGW1 = New DataGridView With {.Location = New Point(10, 35), .Size = New Size(760, 420), .ReadOnly = True, .AllowUserToAddRows = False, .RowHeadersVisible = False, .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill}
        Controls.AddRange(New Control() {LblCid, LblName, DGW1})
        ClientSize = New Size(780, 465)
        ' The form is an MDI child of mdiform from construction, not only once it is shown.
        MdiParent = mdiform
        Text = "Patient Review"
    End Sub

    ''' <summary>
    ''' Each change to LblCid's text reruns the query, so setting LblCid.Text is what loads a
    ''' patient's history.
    ''' </summary>
    Private Sub LblCid_TextChanged(sender As Object, e As EventArgs) Handles LblCid.TextChanged
        ' Group headings (TestID "G...") hold no values and are left out.
        Dim Query As String = "SELECT `Bill`.`BillNo`, date_format(`Bill`.`Date`, '%d-%b-%Y') as `Date`, `Tests`.`TestName`, `Tests`.`Value`, `Tests`.`Unit` FROM `" & mdiform.ClientID & "`.`Bill` join `" & mdiform.ClientID & "`.`Tests` on `Tests`.`BillNo`=`Bill`.`BillNo` WHERE `Bill`.`cID`=@cID and `Tests`.`TestID` not like 'G%' ORDER BY `Bill`.`BillNo` desc, `Tests`.`Order`;"
        Dim DT As New DataTable
        Try
            cn.Open()
            Dim cmd As New MySqlCommand(Query, cn)
            cmd.Parameters.AddWithValue("@cID", LblCid.Text)
            Dim da As New MySqlDataAdapter(cmd)
            ' Fill builds the grid's columns from the select list: BillNo, Date as text, TestName,
            ' Value and Unit, with each bill's tests kept in their Order.
            da.Fill(DT)
            cn.Close()
        Catch ex As MySqlException
            MessageBox.Show("Cannot connect to database: " & ex.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)
        Finally
            cn.Dispose()
        End Try
        ' DT is bound even after a failed query, so an error leaves an empty grid rather than the
        ' previous patient's rows.
        DGW1.DataSource = DT
    End Sub
End Class
