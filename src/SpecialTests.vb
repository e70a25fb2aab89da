' Shows and edits the SpTests table of the current client's database in the DGW1 grid, with add,
' delete and save actions. LoadSpTests fills the shared DataTable DT through the adapter da. Each
' action finishes by calling it again, so the grid shows the stored rows. Add and delete run their
' own parameterised commands on cn, while save sends grid edits back through da. The schema name
' comes from mdiform.ClientID, and the server from mdiform's address and port.
Imports MySql.Data.MySqlClient

Public Class SpecialTests
    Dim Query As String
    ''' <summary>
    ''' Connection used by load, add and delete; each opens it for a single command.
    ''' </summary>
    Dim cn As New MySqlConnection("server=" & mdiform.IPAddress & ";Port=" & mdiform.MySQLPort & ";user id=laboratory;password=YOUR_DB_PASSWORD")
    Dim Query1 As String
    Dim cn1 As New MySqlConnection("server=" & mdiform.IPAddress & ";Port=" & mdiform.MySQLPort & ";user id=laboratory;password=YOUR_DB_PASSWORD")
    Dim read As MySqlDataReader
    Dim da As MySqlDataAdapter
    ''' <summary>
    ''' Holds the grid's rows between load and save, and is cleared and refilled on each reload.
    ''' </summary>
    Dim DT As New DataTable
    Dim raw() As String

    Private Sub SpecialTests_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Me.MdiParent = mdiform
        Me.Left = 0
        Me.Top = 0
        LoadSpTests()
    End Sub
    Private Sub LoadSpTests()
        ' Rows, columns and binding are all reset first, so a reload doesn't add to the old rows
        ' or keep old columns.
        DT.Clear()
        da = Nothing
        DT.Columns.Clear()
        DGW1.DataSource = Nothing

        Query = "SELECT `ID`, `TestID`,`Type` FROM `" & mdiform.ClientID & "`.`SpTests`;"
        Try
            cn.Open()
            Dim cmd As New MySqlCommand
            cmd.CommandType = CommandType.Text
            cmd.CommandText = Query
            cmd.Connection = cn
            da = New MySqlDataAdapter(cmd)
            da.Fill(DT)
            ' The builder attaches to da and supplies the update, insert and delete commands that
            ' da.Update in BtnSave_Click relies on.
            Dim cb As New MySqlCommandBuilder(da)
            DGW1.AutoGenerateColumns = True
            DGW1.DataSource = DT
            DGW1.Refresh()
            ' Column 0 is ID, kept read-only so the key used to match rows on save can't be
            ' edited; column 1, TestID, stays editable.
            DGW1.Columns(0).ReadOnly = True
            DGW1.Columns(0).Visible = True
            DGW1.Columns(1).ReadOnly = False
            DGW1.Columns(1).Visible = True
            DGW1.Columns(0).Width = 100
            DGW1.Columns(1).Width = 100
            cmd.Dispose()
            cmd = Nothing
            cn.Close()
        Catch myerror As MySqlException
            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Finally
            cn.Dispose()
        End Try

    End Sub

    Private Sub BtnSave_Click(sender As System.Object, e As System.EventArgs) Handles BtnSave.Click
        Try
            ' If the last load failed before da was built, there is nothing to save through.
            If da Is Nothing Then Exit Sub
            DGW1.EndEdit() 'end edit datagridview value
            ' A row left in edit (the grid's current row) keeps its change from da.Update until this ends it.
            BindingContext(DT).EndCurrentEdit()

            'this loop replaces all NULLs with string.empty value:

            For Each r As DataRow In DT.Rows
                ' Fields of deleted rows can't be read or set, so they are skipped.
                If r.RowState = DataRowState.Deleted Then Continue For

                For Each c As DataColumn In DT.Columns
                    If (r.IsNull(c)) Then
                        If (c.DataType Is Type.GetType("System.String")) Then
                            r.SetField(c, String.Empty)
                        Else
                            ' Columns that aren't text get 0 in place of null, for example an
                            ' empty numeric cell on a new row.
                            r.SetField(Of Integer)(c, 0)
                        End If
                    End If
                Next
            Next
            da.Update(DT) 'update the database

        Catch myerror As MySqlException
            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Warning)
        Finally
            ' Reloading here runs even when Update threw, so the grid drops unsaved state and
            ' shows the stored rows.
            LoadSpTests()
        End Try
    End Sub

    Private Sub BtnDelete_Click(sender As System.Object, e As System.EventArgs) Handles BtnDelete.Click

        ' Stops when nothing is selected, the selection is the blank new-row line, or its ID is
        ' null, as for a grid row not yet saved.
        If DGW1.CurrentRow Is Nothing OrElse DGW1.CurrentRow.IsNewRow OrElse IsDBNull(DGW1.CurrentRow.Cells(0).Value) Then Exit Sub
        ' Str gives a leading space for non-negative numbers, so ID 12 is sent as " 12".
        Dim id As String = Str(DGW1.CurrentRow.Cells(0).Value)
        Query = "Delete from  `" & mdiform.ClientID & "`.`SpTests` where `ID`=@ID; "
        Try
            cn.Open()
            Dim cmd As New MySqlCommand(Query, cn)
            cmd.Parameters.AddWithValue("@ID", id)
            Dim reader As Integer = cmd.ExecuteNonQuery()
            If (reader > 0) Then
            Else
                MsgBox("Record is not Deleted")
            End If
            cn.Close()
        Catch myerror As MySqlException
            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Warning)
        Finally
            cn.Dispose()
        End Try
        LoadSpTests()
    End Sub

    Private Sub BtnAdd_Click(sender As System.Object, e As System.EventArgs) Handles BtnAdd.Click
        Dim test As String
        test = InputBox("Please Enter Test Code to Add. ", "Add Test", "")
        ' An empty entry, which InputBox also returns on Cancel, adds nothing.
        If test <> "" Then
            ' New rows always get Type 1, and ID is left for the database to fill.
            Query = "INSERT INTO  `" & mdiform.ClientID & "`.`SpTests`(`TestID`,`Type`)VALUES(@TestID,'1')"
            Try
                cn.Open()
                Dim cmd As New MySqlCommand(Query, cn)
                cmd.Parameters.AddWithValue("@TestID", test)
                Dim reader As Integer = cmd.ExecuteNonQuery()
                If (reader > 0) Then
                Else
                    MsgBox("Record is not Inserted")
                End If
                cn.Close()
            Catch myerror As MySqlException
                MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Warning)
            Finally
                cn.Dispose()
            End Try
            LoadSpTests()
        End If

    End Sub

    Private Sub BtnClose_Click(sender As System.Object, e As System.EventArgs) Handles BtnClose.Click
        Me.Close()
    End Sub
End Class
