''' <summary>
''' Application Settings: the Settings rows (Item, Value) to edit and save, and the report notes
''' (FinalNotes, PageNotes) in DlgNotes. Saved values take effect at the next start.
''' </summary>
Public Class FrmSettings
    ''' <summary>The notes DlgNotes' OK hands back.</summary>
    Public RNotes As String
    Dim Query As String
    Dim cn As New MySql.Data.MySqlClient.MySqlConnection("server=" & mdiform.IPAddress & ";Port=" & mdiform.MySQLPort & ";user id=laboratory;password=YOUR_DB_PASSWORD")
    Dim da As MySql.Data.MySqlClient.MySqlDataAdapter
    Dim DT As New DataTable
    Dim Items As String

    ''' <summary>Shows the Settings rows whose Item is in the comma list ItemList, or all rows for "".</summary>
    Public Sub ShowItems(ByVal ItemList As String)
        Items = ItemList
        BtnFinalNotes.Visible = (Items = "")
        BtnPageNotes.Visible = (Items = "")
        Me.Text = If(Items = "", "Application Settings", "Backup Settings")
        Me.MdiParent = mdiform
        Me.Show()
        Me.BringToFront()
        LoadItems()
    End Sub

    Private Sub FrmSettings_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Left = 0
        Me.Top = 0
    End Sub

    Private Sub LoadItems()
        DT.Clear()
        da = Nothing
        DT.Columns.Clear()
        ' Unbound until the fill, so that the grid makes its columns anew from the table.
        DGW1.DataSource = Nothing
        Query = "SELECT `ID`, `Item`, `Value` FROM `" & mdiform.ClientID & "`.`Settings` WHERE @Items = '' OR FIND_IN_SET(`Item`, @Items) ORDER BY `Item`;"
        Try
            cn.Open()
            Dim cmd As New MySql.Data.MySqlClient.MySqlCommand(Query, cn)
            cmd.Parameters.AddWithValue("@Items", Items)
            da = New MySql.Data.MySqlClient.MySqlDataAdapter(cmd)
            da.Fill(DT)
            Dim cb As New MySql.Data.MySqlClient.MySqlCommandBuilder(da)
            DGW1.AutoGenerateColumns = True
            DGW1.DataSource = DT
            DGW1.Columns(0).Visible = False
            DGW1.Columns(1).ReadOnly = True
            DGW1.Columns(1).Width = 200
            DGW1.Columns(2).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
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
            da.Update(DT)
            MsgBox("Settings Saved. They take effect when the Software is opened again.", MsgBoxStyle.Information)
        Catch myerror As MySql.Data.MySqlClient.MySqlException
            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Warning)
        Finally
            LoadItems()
        End Try
    End Sub

    ''' <summary>The notes in DlgNotes, filled first with the saved text; OK saves what it hands back.</summary>
    Private Sub BtnNotes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnFinalNotes.Click, BtnPageNotes.Click
        Dim Rows() As DataRow = DT.Select("Item = '" & If(sender Is BtnFinalNotes, "FinalNotes", "PageNotes") & "'")
        If Rows.Length = 0 Then Return
        DlgNotes.txtNotes.Text = Rows(0)("Value").ToString
        If DlgNotes.ShowDialog() = DialogResult.OK Then
            Rows(0)("Value") = RNotes
            BtnSave.PerformClick()
        End If
    End Sub

    Private Sub BtnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnClose.Click
        Me.Close()
    End Sub
End Class
