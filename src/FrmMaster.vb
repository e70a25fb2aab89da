''' <summary>
''' The one grid editor of the master tables (Tools and Accounts menus), in the pattern of
''' SpecialTests and frmAntibiotics: the table in a grid, Add, Delete and Save through the
''' adapter and its command builder.
''' </summary>
Public Class FrmMaster
    Dim Query As String
    Dim cn As New MySql.Data.MySqlClient.MySqlConnection("server=" & mdiform.IPAddress & ";Port=" & mdiform.MySQLPort & ";user id=laboratory;password=YOUR_DB_PASSWORD")
    Dim da As MySql.Data.MySqlClient.MySqlDataAdapter
    Dim DT As New DataTable
    Dim Table, Columns As String

    ''' <summary>
    ''' Shows the form on the table. A column list (which must hold the key) edits only those
    ''' columns of the existing rows: no row is added or deleted then.
    ''' </summary>
    Public Sub OpenTable(ByVal TableName As String, ByVal Title As String, Optional ByVal ColumnList As String = "*")
        Table = TableName
        Columns = ColumnList
        Me.Text = Title
        BtnAdd.Enabled = (Columns = "*")
        BtnDelete.Enabled = (Columns = "*")
        Me.MdiParent = mdiform
        Me.Show()
        Me.BringToFront()
        LoadTable()
    End Sub

    Private Sub FrmMaster_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Left = 0
        Me.Top = 0
    End Sub

    Private Sub LoadTable()
        DT.Clear()
        da = Nothing
        DT.Columns.Clear()
        ' Unbound until the fill, so that the grid makes its columns anew from the table.
        DGW1.DataSource = Nothing
        Query = "SELECT " & Columns & " FROM `" & mdiform.ClientID & "`.`" & Table & "`;"
        Try
            cn.Open()
            Dim cmd As New MySql.Data.MySqlClient.MySqlCommand(Query, cn)
            da = New MySql.Data.MySqlClient.MySqlDataAdapter(cmd)
            da.Fill(DT)
            ' The builder makes the INSERT, UPDATE and DELETE of da.Update from the table's key.
            Dim cb As New MySql.Data.MySqlClient.MySqlCommandBuilder(da)
            DGW1.AutoGenerateColumns = True
            DGW1.DataSource = DT
            ' Column 0 is the key.
            DGW1.Columns(0).ReadOnly = True
            cn.Close()
        Catch myerror As MySql.Data.MySqlClient.MySqlException
            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Warning)
        Finally
            cn.Dispose()
        End Try
    End Sub

    Private Sub BtnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.Click
        Try
            ' EndEdit commits the cell being edited and EndCurrentEdit its row, so the last typed
            ' value is saved too.
            DGW1.EndEdit()
            Me.BindingContext(DT).EndCurrentEdit()
            ' Empty text cells are saved as "" and empty number cells as 0 (a new key of 0 takes the
            ' next number); empty dates stay empty.
            For Each r As DataRow In DT.Rows
                If r.RowState = DataRowState.Deleted Then Continue For
                For Each c As DataColumn In DT.Columns
                    If r.IsNull(c) Then
                        If c.DataType Is GetType(System.String) Then
                            r.SetField(c, "")
                        ElseIf c.DataType IsNot GetType(System.DateTime) Then
                            r.SetField(c, 0)
                        End If
                    End If
                Next
            Next
            da.Update(DT)
        Catch myerror As MySql.Data.MySqlClient.MySqlException
            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Warning)
        Finally
            LoadTable()
        End Try
    End Sub

    ''' <summary>A value that its column can't hold (text in a number column) is refused and the edit undone.</summary>
    Private Sub DGW1_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles DGW1.DataError
        MsgBox("Invalid Value: " & e.Exception.Message, MsgBoxStyle.Exclamation)
        DGW1.CancelEdit()
    End Sub

    Private Sub BtnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnAdd.Click
        ' A new empty row at the end, to fill in and SAVE.
        DT.Rows.Add(DT.NewRow())
        DGW1.CurrentCell = DGW1.Rows(DGW1.Rows.Count - 1).Cells(1)
    End Sub

    Private Sub BtnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDelete.Click
        If DGW1.CurrentRow Is Nothing Then Return
        CType(DGW1.CurrentRow.DataBoundItem, DataRowView).Row.Delete()
        BtnSave.PerformClick()
    End Sub

    Private Sub BtnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnClose.Click
        Me.Close()
    End Sub
End Class
