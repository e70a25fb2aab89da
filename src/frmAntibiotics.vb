' Shows the Antibiotics table of the schema named by mdiform.ClientID in an editable grid, and
' lets the user add, delete and save rows. LoadAntibiotics fills the shared DataTable DT through
' the adapter da. A command builder attached to da supplies the statements that BtnSave later uses
' to send grid edits back, so a load must happen before any save. Add and Delete run their own
' parameterized statements on the shared connection cn and then reload the grid.
Imports MySql.Data.MySqlClient
Public Class frmAntibiotics
    Dim Query As String
    Dim cn As New MySqlConnection("server=" + mdiform.IPAddress + ";Port=" + mdiform.MySQLPort + ";user id=laboratory;password=YOUR_DB_PASSWORD")
    Dim Query1 As String
    Dim cn1 As New MySqlConnection("server=" + mdiform.IPAddress + ";Port=" + mdiform.MySQLPort + ";user id=laboratory;password=YOUR_DB_PASSWORD")
    Dim read As MySqlDataReader
    Dim da As MySqlDataAdapter
    Dim DT As New DataTable
    Dim raw() As String

    Private Sub frmAntibiotics_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.MdiParent = mdiform
        Me.Left = 0
        Me.Top = 0
        LoadAntibiotics()
    End Sub
    Private Sub LoadAntibiotics()
        ' Rows, columns and the grid binding are all reset so a reload rebuilds the table from
        ' scratch instead of adding new rows under the old ones.
        DT.Clear()
        da = Nothing
        DT.Columns.Clear()
        DGW1.DataSource = Nothing
        Query = "SELECT `ID`, `TestName`,`Order` FROM `" + mdiform.ClientID + "`.`Antibiotics` order by  `order`;"
        Try
            cn.Open()
            Dim Cmd As New MySqlCommand
            Cmd.CommandType = CommandType.Text
            Cmd.CommandText = Query
            Cmd.Connection = cn
            da = New MySqlDataAdapter(Cmd)
            da.Fill(DT)
            ' The builder derives INSERT, UPDATE and DELETE commands for da from the SELECT; this
            ' depends on the selected columns including the table's key.
            Dim builder As New MySqlCommandBuilder(da)
            DGW1.AutoGenerateColumns = True
            DGW1.DataSource = DT
            DGW1.Refresh()
            ' ID is locked because saved rows are matched on it when updated or deleted.
            DGW1.Columns(0).ReadOnly = True
            DGW1.Columns(0).Visible = True
            DGW1.Columns(1).ReadOnly = False
            DGW1.Columns(1).Visible = True
            DGW1.Columns(0).Width = 50
            DGW1.Columns(1).Width = 300
            DGW1.Columns(2).Width = 100
            Cmd.Dispose()
            Cmd = Nothing
            cn.Close()
        Catch myerror As MySqlException
            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Warning)
        Finally
            cn.Dispose()
        End Try
    End Sub

    Private Sub BtnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.Click
        Try
            DGW1.EndEdit()
            ' A row left in edit (the grid's current row) keeps its change from da.Update until this ends it.
            BindingContext(DT).EndCurrentEdit()
            ' Deleted rows are skipped because reading their current values throws.
            For Each r As DataRow In DT.Rows
                If r.RowState = DataRowState.Deleted Then Continue For
                For Each c As DataColumn In DT.Columns
                    ' Nulls are replaced before saving: text becomes an empty string and other
                    ' types become 0. For example, a new row with only TestName typed is saved
                    ' with Order 0.
                    If r.IsNull(c) Then
                        If c.DataType Is GetType(System.String) Then
                            r.SetField(c, "")
                        Else
                            r.SetField(c, 0)
                        End If
                    End If
                Next
            Next
            ' Update sends only rows whose state is Added, Modified or Deleted.
            da.Update(DT)
        Catch myerror As MySqlException
            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Warning)

        Finally
            ' The reload runs even after a failure, so unsaved grid edits are discarded either
            ' way.
            LoadAntibiotics()
        End Try
    End Sub

    Private Sub BtnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDelete.Click
        ' There is nothing to delete when no row is selected, the row is the grid's blank entry
        ' row, or the row has no ID because it was never saved.
        If DGW1.CurrentRow Is Nothing OrElse DGW1.CurrentRow.IsNewRow OrElse IsDBNull(DGW1.CurrentRow.Cells(0).Value) Then Exit Sub
        ' Str puts a leading space before non-negative numbers, so an ID of 7 becomes " 7".
        Dim SelectedID As String = Str(DGW1.CurrentRow.Cells(0).Value)
        Query = "Delete from  `" + mdiform.ClientID + "`.`Antibiotics` where `ID`=@ID; "
        Try
            cn.Open()
            Dim Cmd As New MySqlCommand(Query, cn)
            Cmd.Parameters.AddWithValue("@ID", SelectedID)
            Dim NumofRecDeleted As Integer = Cmd.ExecuteNonQuery()
            If NumofRecDeleted > 0 Then

            Else
                MsgBox("Record is not Deleted")
            End If

            cn.Close()
        Catch myerror As MySqlException
            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Warning)
        Finally
            cn.Dispose()
        End Try
        ' The reload happens whether or not the delete succeeded.
        LoadAntibiotics()

    End Sub

    Private Sub BtnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnAdd.Click
        Dim test As String
        test = InputBox("Please Enter Test Code to Add. ", 64)
        If test <> "" Then
            ' New rows get order 1, which places them among the other order-1 rows until the user
            ' edits Order and saves.
            Query = "INSERT INTO  `" + mdiform.ClientID + "`.`Antibiotics`(`TestName`,`order`)VALUES(@TestName,'1')"
            Try
                cn.Open()
                Dim Cmd As New MySqlCommand(Query, cn)
                Cmd.Parameters.AddWithValue("@TestName", test)
                Dim NumofRecInserted As Integer = Cmd.ExecuteNonQuery()
                If NumofRecInserted > 0 Then

                Else
                    MsgBox("Record is not Inserted")
                End If

                cn.Close()
            Catch myerror As MySqlException
                MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Warning)
            Finally
                cn.Dispose()
            End Try
            LoadAntibiotics()
        End If
    End Sub

    Private Sub BtnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnClose.Click
        Me.Close()
    End Sub
End Class
