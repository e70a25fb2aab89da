' Lists, adds, edits, deletes and searches rows of the clinicItems table in the MySQL schema named
' by mdiform.ClientID, shown in the DGW2 grid. LoadItems or FilterItems fills the shared DT and
' builds the shared adapter da, and a command builder lets da write grid changes back. AddItem
' inserts straight to the database and reloads, while a delete is sent at once through da. Save
' flushes pending edits through da and writes one log entry chosen by ClinicItem. Until a load
' succeeds, da stays Nothing and both Save and Delete return without acting.
Imports MySql.Data.MySqlClient
Public Class ItemMaster
    Dim Query As String
    ''' <summary>
    ''' One connection object serves every method here, opened at the start of each database step
    ''' and closed or disposed in its Finally block.
    ''' </summary>
    Dim cn As New MySqlConnection("server=" & mdiform.IPAddress & ";Port=" &
                             mdiform.MySQLPort & ";user id=laboratory;password=YOUR_DB_PASSWORD;database=Obratec")
    Dim read As MySqlDataReader
    ''' <summary>
    ''' Set to Nothing at the start of each load and replaced only once the connection opens, so a
    ''' failed load leaves Save and Delete inert.
    ''' </summary>
    Dim da As MySqlDataAdapter
    Dim DT As New DataTable
    Dim DataChanged As Boolean = False
    Dim gridRow As Integer = 0
    Dim gridColumn As Integer = 0
    Dim AutoSection As New AutoCompleteStringCollection
    ''' <summary>
    ''' Holds only the latest action, so an add followed by a cell edit leaves "CItemEdited" and
    ''' Save logs code 202 alone.
    ''' </summary>
    Dim ClinicItem As String

    Private Sub LoadItems(ByVal tFilter As String)
        ' Rows, columns and binding are all dropped so the refill rebuilds the grid columns from
        ' whatever the SELECT returns.
        DT.Clear()
        da = Nothing
        DT.Columns.Clear()
        DGW2.DataSource = Nothing
        Query = "SELECT * FROM `" & mdiform.ClientID & "`.`clinicItems` order by `Name` Asc;"
        Try
            cn.Open()
            Dim cmd As New MySqlCommand
            cmd.CommandType = CommandType.Text
            cmd.CommandText = Query
            cmd.Connection = cn
            da = New MySqlDataAdapter(cmd)
            da.Fill(DT)
            ' Building the command builder on da is what gives da.Update the INSERT, UPDATE and
            ' DELETE commands it needs; cb is not used otherwise.
            Dim cb As New MySqlCommandBuilder(da)
            DGW2.AutoGenerateColumns = True

            DGW2.DataSource = DT
            DGW2.Refresh()

            ' Columns are set by position, so the table must return at least five columns or this
            ' indexing throws, which the MySqlException handler does not catch.
            DGW2.Columns(0).ReadOnly = True
            DGW2.Columns(0).Frozen = True
            DGW2.Columns(0).Width = 40
            DGW2.Columns(1).Width = 180
            DGW2.Columns(1).Frozen = True
            DGW2.Columns(2).Visible = True
            DGW2.Columns(2).Width = 220
            DGW2.Columns(3).Width = 220
            DGW2.Columns(3).Frozen = True
            DGW2.Columns(4).Width = 220
            DGW2.Columns(4).Frozen = True

            ' Header-click sorting is turned off so rows stay in the query's Name order.
            For Each item In DGW2.Columns
                item.SortMode = DataGridViewColumnSortMode.NotSortable
            Next

            cmd.Dispose()
            cmd = Nothing
            cn.Close() 'Finally Close
        Catch myerror As MySqlException
            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)
        Finally
            cn.Dispose()
        End Try
    End Sub

    Private Sub BtnAddItem_Click(sender As System.Object, e As System.EventArgs) Handles BtnAddItem.Click
        Dim MyV As Object
        MyV = InputBox("Please Enter New Item Name", "Add New Item")
        ' InputBox returns an empty string on Cancel, so Cancel and whitespace-only names both add
        ' nothing; a name with spaces around it is stored untrimmed.
        If Trim(MyV) = "" Then
        Else
            AddItem(MyV)
        End If
    End Sub

    Private Sub AddItem(ByVal Item As String)
        Dim InsertDone As Boolean = False
        ' Only the name is a parameter; the new row gets an empty description and a rate of 0.00.
        Query = "INSERT INTO  `" & mdiform.ClientID & "`.`clinicItems` (`Name`,`Descriptions`,`Rate`)VALUES"
        Query = Query & "(@Name,'','0.00')"
        Try
            cn.Open()
            Dim cmd As New MySqlCommand(Query, cn)
            cmd.Parameters.AddWithValue("@Name", Item)
            Dim InsertedItem As Integer = cmd.ExecuteNonQuery()
            If InsertedItem > 0 Then
                ' Set once the insert succeeds, so the next Save logs the add.
                ClinicItem = "CItemAdded"
                MsgBox("Item Added Successfully")
                InsertDone = True
            Else
                MsgBox("Record is not Inserted")
            End If
            cn.Close()
        Catch myerror As MySqlException
            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)
        Finally
            cn.Dispose()
        End Try
        ' The reload runs after the Finally so the grid is rebuilt only when the insert reported a
        ' row.
        If InsertDone = True Then
            LoadItems("")
        End If
    End Sub

    Private Sub ItemMaster_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Me.MdiParent = mdiform
        Me.Left = 0
        Me.Top = 0
        LoadItems("")
    End Sub

    Private Sub BtnDeleteItem_Click(sender As System.Object, e As System.EventArgs) Handles BtnDeleteItem.Click
        If DGW2.CurrentRow Is Nothing OrElse DGW2.CurrentRow.IsNewRow OrElse da Is Nothing Then Exit Sub
        ' The prompt shows the second column's value of the current row and defaults to "NO".
        Dim MyV As Object = InputBox("Type " & Chr(34) & "YES" & Chr(34) & " to delete the below item: " & vbCrLf & vbCrLf & DGW2.CurrentRow.Cells(1).Value, "Delete Item", "NO")
        ' The comparison is case-insensitive after trimming, so "yes" or " Yes " also confirms.
        If Trim(MyV).ToLower = "YES".ToLower Then
            ' The current row's DataRow, taken through the view so that sorting or hidden deleted
            ' rows cannot shift it, is marked deleted (Mono's grid only hides a bound row that
            ' Rows.Remove takes), and da.Update sends the DELETE at once; only the log entry waits
            ' for Save. A refused DELETE brings the row back.
            Dim DelRow As DataRow = CType(DGW2.CurrentRow.DataBoundItem, DataRowView).Row
            DelRow.Delete()
            Try
                da.Update(DT)
                ClinicItem = "CItemDeleted"
            Catch myerror As MySqlException
                DelRow.RejectChanges()
                MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End If
    End Sub

    Private Sub FilterItems()
        DT.Clear()
        da = Nothing
        DT.Columns.Clear()
        DGW2.DataSource = Nothing
        Query = "SELECT * FROM `" & mdiform.ClientID & "`.`clinicItems` where `Name` like @Search  order by `Name` Asc;"
        Try
            cn.Open()
            Dim cmd As New MySqlCommand
            cmd.CommandType = CommandType.Text
            cmd.CommandText = Query
            cmd.Connection = cn
            ' The search text is wrapped in % wildcards, so "gel" becomes "%gel%" and matches it
            ' anywhere in Name; an empty box gives "%%", which matches every row whose Name is not
            ' null.
            cmd.Parameters.AddWithValue("@Search", "%" & itemSearch.Text & "%")
            da = New MySqlDataAdapter(cmd)
            da.Fill(DT)
            Dim cb As New MySqlCommandBuilder(da)
            DGW2.AutoGenerateColumns = True

            DGW2.DataSource = DT
            DGW2.Refresh()

            DGW2.Columns(0).ReadOnly = True
            DGW2.Columns(0).Frozen = True
            DGW2.Columns(0).Width = 40
            DGW2.Columns(1).Width = 220
            DGW2.Columns(1).Frozen = True
            DGW2.Columns(2).Visible = True
            DGW2.Columns(3).Width = 220
            DGW2.Columns(3).Frozen = True
            DGW2.Columns(4).Width = 220
            DGW2.Columns(4).Frozen = True

            For Each item In DGW2.Columns
                item.SortMode = DataGridViewColumnSortMode.NotSortable
            Next

            cmd.Dispose()
            cmd = Nothing
            cn.Close() 'Finally Close
        Catch myerror As MySqlException
            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)
        Finally
            cn.Dispose()
        End Try
    End Sub

    Private Sub BtnSearch1_Click(sender As System.Object, e As System.EventArgs) Handles BtnSearch1.Click
        FilterItems()
        ' Logs code 199 for a search, passing the technician name cut to its first 10 characters.
        mdiform.UpdateLog(Mid(mdiform.Technician, 1, 10), mdiform.TechID, 199)
    End Sub

    Private Sub DGW2_CellValueChanged(sender As System.Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DGW2.CellValueChanged
        DataChanged = True
        ' Marks the grid as edited so the next Save logs code 202.
        ClinicItem = "CItemEdited"
    End Sub

    Private Sub BtnSave_Click(sender As System.Object, e As System.EventArgs) Handles BtnSave.Click
        Try
            If da Is Nothing Then Exit Sub
            DGW2.EndEdit()
            ' A row left in edit (the grid's current row) keeps its change from da.Update until this ends it.
            BindingContext(DT).EndCurrentEdit()
            ' Deleted rows are skipped because reading their field values throws.
            For Each row As Data.DataRow In DT.Rows
                If row.RowState = DataRowState.Deleted Then Continue For
                For Each column As Data.DataColumn In DT.Columns
                    ' Nulls are replaced before da.Update, so a null string column becomes "" and
                    ' any other null column, such as Rate, becomes 0.
                    If row.IsNull(column) Then
                        If column.DataType Is System.Type.GetType("System.String") Then
                            row.SetField(column, "")
                        Else
                            row.SetField(column, 0)
                        End If
                    End If
                Next
            Next
            ' Sends the rows still pending, which after the direct insert and the immediate delete
            ' are mostly cell edits.
            da.Update(DT)
            ' Each branch clears ClinicItem after logging, so saving twice without another change
            ' writes no second entry.
            If ClinicItem = "CItemAdded" Then
                mdiform.UpdateLog(Mid(mdiform.Technician, 1, 10), mdiform.TechID, 200)
                ClinicItem = ""
            ElseIf ClinicItem = "CItemDeleted" Then
                mdiform.UpdateLog(Mid(mdiform.Technician, 1, 10), mdiform.TechID, 201)
                ClinicItem = ""
            ElseIf ClinicItem = "CItemEdited" Then
                mdiform.UpdateLog(Mid(mdiform.Technician, 1, 10), mdiform.TechID, 202)
                ClinicItem = ""
            End If
            MsgBox("Data saved Successfully")
        Catch myerror As MySqlException
            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)
        Finally
            DataChanged = False
        End Try
    End Sub
End Class
