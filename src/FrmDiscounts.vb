' Maintains per-lab discount rates stored in the client's Discounts table, with the lab chosen in
' CboDr and its rates shown in DGW1 through the shared DataTable DT filled by LoadRates. Rates are
' added from a search panel of tests and groups, edited in the grid and saved through the adapter
' da, deleted by ID, exported to an xlsx workbook, or copied wholesale from another lab. Every
' statement addresses the schema named by mdiform.ClientID and runs on the shared connection cn,
' except InsertTest, which uses cn1. BtnSave_Click depends on da having been built by an earlier
' LoadRates call, and most actions end by calling LoadRates so the grid matches the database.
Imports MySql.Data.MySqlClient
Imports MySql.Data

Public Class FrmDiscounts
    ''' <summary>
    ''' SQL text of whichever statement is about to run on cn; every method overwrites it before
    ''' use.
    ''' </summary>
    Dim Query As String
    ''' <summary>
    ''' Shared connection for all statements except InsertTest; each method opens it, closes it on
    ''' success and disposes it in its Finally block.
    ''' </summary>
    Dim cn As New MySqlConnection("server=" & mdiform.IPAddress & ";Port=" & mdiform.MySQLPort & ";user id=laboratory;password=YOUR_DB_PASSWORD;database=labsoft_out")
    Dim Query1 As String
    ''' <summary>
    ''' Second connection used only by InsertTest, so inserts can run while CopyRates still has a
    ''' reader open on cn.
    ''' </summary>
    Dim cn1 As New MySqlConnection("server=" & mdiform.IPAddress & ";Port=" & mdiform.MySQLPort & ";user id=laboratory;password=YOUR_DB_PASSWORD;database=labsoft_out")
    Dim read As MySqlDataReader
    ''' <summary>
    ''' Adapter kept from the last LoadRates call; BtnSave_Click writes grid edits back through it
    ''' and does nothing while it is Nothing.
    ''' </summary>
    Dim da As MySqlDataAdapter
    ''' <summary>
    ''' Table bound to DGW1; its columns are rebuilt from the SELECT in LoadRates on every reload.
    ''' </summary>
    Dim DT As New DataTable
    ''' <summary>
    ''' Five-value row buffer for DgwTests: ID, name, section, rate, and the kind "GROUP" or "TEST",
    ''' which BtnAddTest_Click reads from the fifth cell.
    ''' </summary>
    Dim raw() As String
    ''' <summary>
    ''' Docks the form as an MDI child at the parent's top-left corner and fills both lab lists.
    ''' </summary>
    Private Sub FrmDiscounts_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Me.MdiParent = mdiform
        Me.Left = 0
        Me.Top = 0
        LoadDoctor()
    End Sub
    Private Sub LoadDoctor()
        ' The schema name is concatenated into the text because identifiers cannot be bound as
        ' query parameters.
        Query = "SELECT  `NAME`  FROM `" & mdiform.ClientID & "`.`Labs`;"
        Try
            cn.Open()
            Dim com As New MySqlCommand(Query, cn)
            read = com.ExecuteReader
            If read.HasRows Then
                While read.Read
                    ' The same lab names feed CboDr, the lab whose rates are shown and changed,
                    ' and cboImport, the source list for copying.
                    CboDr.Items.Add(read("Name"))
                    cboImport.Items.Add(read("Name"))
                End While
            End If
            read.Close()
            cn.Close()
        Catch myerror As MySqlException
            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Warning)
        Finally
            cn.Dispose()
        End Try
    End Sub
    Private Sub LoadRates()
        ' Rows and columns are both cleared and the grid unbound, so the next fill builds the
        ' columns again from the SELECT.
        DT.Clear()
        da = Nothing
        DT.Columns.Clear()
        DGW1.DataSource = Nothing
        ' Rows are filtered by the lab name typed or selected in CboDr; the column order ID,
        ' Doctor, Test Name, Rate, TestCode fixes the indices used below, in FindDuplicateList and
        ' in BtnDelete_Click.
        Query = "SELECT `ID`, `Doctor`,`TestName` as `Test Name`, `Rate`, `TestCode` FROM `" & mdiform.ClientID & "`.`Discounts` where `Doctor`=@Doctor Order by `Test Name` asc;"
        Try
            cn.Open()
            Dim com As New MySqlCommand
            com.CommandType = CommandType.Text
            com.CommandText = Query
            com.Connection = cn
            com.Parameters.AddWithValue("@Doctor", CboDr.Text)
            da = New MySqlDataAdapter(com)
            da.Fill(DT)
            ' The command builder derives the insert, update and delete commands for da from this
            ' SELECT, which da.Update in BtnSave_Click relies on.
            Dim mysqlCB As New MySqlCommandBuilder(da)
            DGW1.AutoGenerateColumns = True
            DGW1.DataSource = DT
            DGW1.Refresh()
            ' Only Test Name and Rate stay visible, with Rate filling the remaining width.
            DGW1.Columns(0).Visible = False
            DGW1.Columns(1).Visible = False
            DGW1.Columns(4).Visible = False
            DGW1.Columns(2).Width = 400
            DGW1.Columns(3).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            com.Dispose()
            com = Nothing
            cn.Close()
        Catch myerror As MySqlException
            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Warning)
        Finally
            cn.Dispose()
        End Try
    End Sub

    Private Sub CboDr_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles CboDr.SelectedIndexChanged
        ' Each change of lab rebuilds DT and da, so unsaved edits for the previous lab are
        ' dropped.
        LoadRates()
    End Sub

    Private Sub BtnAdd_Click(sender As System.Object, e As System.EventArgs) Handles BtnAdd.Click
        ' The search panel opens only when a lab name is present, since every added row is stored
        ' under that name.
        If CboDr.Text <> "" Then
            GrpTests.Left = 0
            GrpTests.Top = 0
            GrpTests.Visible = True
            loadTestsAndGroups()
            TxtTests.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Fills DgwTests with groups first and then tests; clearing the rows first makes each search
    ''' replace the previous results.
    ''' </summary>
    Private Sub loadTestsAndGroups()
        DgwTests.Rows.Clear()
        'Load Groups
        Query = "SELECT `ID`,`GroupName`,`Section` ,`Rate` FROM " & mdiform.ClientID & ".testGroup where (`GroupName` like @Search or `GroupCode` like @Search) and `Rate`<>'0.00';"
        Try
            cn.Open()
            Dim com As New MySqlCommand(Query, cn)
            ' Prefix match on name or code: typing "HB" searches "HB%", and an empty box matches
            ' every entry; entries whose rate is 0.00 are left out.
            com.Parameters.AddWithValue("@Search", TxtTests.Text & "%")
            read = com.ExecuteReader
            If read.HasRows Then
                While read.Read
                    ' Groups with a null name are skipped; tests have no such check.
                    If Not IsDBNull(read.Item("GroupName")) Then
                        ' Trim turns each value into a string, so every cell holds text, including
                        ' the rate.
                        raw = New String() {Trim(read.Item("ID")), Trim(read.Item("GroupNAME")), Trim(read.Item("Section")), Trim(read.Item("Rate")), "GROUP"}
                        DgwTests.Rows.Add(raw)
                    End If
                End While
            Else
            End If
            cn.Close()
        Catch myerror As MySqlException
            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Warning)
        Finally
            cn.Dispose()
        End Try
        'Load Tests
        Query = "SELECT `TestID`, `Name`,`Section`, `Rate` FROM " & mdiform.ClientID & ".testdetails  where (`Name` like @Search or `TestCode` like @Search)  and `Rate`<>'0.00';"
        Try
            cn.Open()
            Dim com As New MySqlCommand(Query, cn)
            com.Parameters.AddWithValue("@Search", TxtTests.Text & "%")
            read = com.ExecuteReader
            If read.HasRows Then
                While read.Read
                    raw = New String() {Trim(read.Item("TestID")), Trim(read.Item("NAME")), Trim(read.Item("Section")), Trim(read.Item("Rate")), "TEST"}
                    DgwTests.Rows.Add(raw)
                End While
            Else
            End If
            cn.Close()
        Catch myerror As MySqlException
            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Warning)
        Finally
            cn.Dispose()
        End Try
    End Sub
    Private Sub TxtTests_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles TxtTests.KeyUp
        ' Down arrow runs the search and moves focus to the first result for keyboard selection,
        ' leaving focus in the text box when nothing matched.
        If e.KeyCode = Keys.Down Then
            loadTestsAndGroups()
            If DgwTests.Rows.Count > 0 Then
                DgwTests.Select()
                DgwTests.Rows(0).Selected = True
            Else
                TxtTests.Focus()
            End If
        Else
            ' Any other key re-runs the search unless the box is empty, so clearing the box leaves
            ' the last results in place.
            If TxtTests.Text <> "" Then
                loadTestsAndGroups()
            End If
        End If

    End Sub

    Private Sub TxtTests_TextChanged(sender As System.Object, e As System.EventArgs) Handles TxtTests.TextChanged

    End Sub

    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        ' Hides the search panel without adding anything.
        GrpTests.Visible = False
    End Sub

    ''' <summary>
    ''' Adds the selected search result as a discount row for the current lab at the rate listed in
    ''' the search grid.
    ''' </summary>
    Private Sub BtnAddTest_Click(sender As System.Object, e As System.EventArgs) Handles BtnAddTest.Click
        Dim TestID As String
        If DgwTests.CurrentRow Is Nothing Then Exit Sub
        ' Group IDs get a "G" prefix, so group 12 is stored as "G12" and test 12 as "12", keeping
        ' both kinds distinct in TestCode.
        If DgwTests.CurrentRow.Cells(4).Value = "GROUP" Then
            TestID = "G" & DgwTests.CurrentRow.Cells(0).Value
        Else
            TestID = DgwTests.CurrentRow.Cells(0).Value
        End If
        ' The duplicate check only sees rows currently in DGW1, that is, the lab last loaded by
        ' LoadRates.
        If FindDuplicateList(TestID) = False Then
            Query = "INSERT INTO  `" & mdiform.ClientID & "`.`Discounts`(`Doctor`,`TestCode`,`Rate`,`TestName`)VALUES("
            Query += "@Doctor,@TestCode,@Rate,@TestName)"
            Try
                cn.Open()
                Dim com As New MySqlCommand(Query, cn)
                com.Parameters.AddWithValue("@Doctor", CboDr.Text)
                com.Parameters.AddWithValue("@TestCode", TestID)
                com.Parameters.AddWithValue("@Rate", Trim(DgwTests.CurrentRow.Cells(3).Value))
                com.Parameters.AddWithValue("@TestName", Trim(DgwTests.CurrentRow.Cells(1).Value))
                Dim i As Integer = com.ExecuteNonQuery
                If i > 0 Then
                Else
                    MsgBox("Record is not Inserted")
                End If
                cn.Close()
            Catch myerror As MySqlException
                MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Warning)
            Finally
                cn.Dispose()
            End Try
            ' Whether or not the insert succeeded, the search is cleared, the grid reloads so the
            ' new row shows with its ID, and the panel hides.
            TxtTests.Text = ""
            LoadRates()
            GrpTests.Visible = False
        Else
            MsgBox("Duplicate Test Found,Please Correct")
            TxtTests.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Returns True when any grid row's TestCode cell equals the trimmed argument, skipping null
    ''' cells; "G12" matches a row coded "G12" but not one coded "12".
    ''' </summary>
    Function FindDuplicateList(ByVal TestName As String) As Boolean
        FindDuplicateList = False
        If DGW1.Rows.Count <> 0 Then
            Dim c As Integer
            For c = 0 To DGW1.Rows.Count - 1
                If Not IsDBNull(DGW1.Rows(c).Cells(4).Value) Then
                    If Trim(TestName) = DGW1.Rows(c).Cells(4).Value Then FindDuplicateList = True
                End If
            Next
        End If
    End Function

    Private Sub BtnSave_Click(sender As System.Object, e As System.EventArgs) Handles BtnSave.Click
        Try
            ' Nothing is saved until LoadRates has built the adapter.
            If da Is Nothing Then Exit Sub
            DGW1.EndEdit()
            ' A row left in edit (the grid's current row) keeps its change from da.Update until this ends it.
            BindingContext(DT).EndCurrentEdit()
            ' Null fields are filled before the update: string columns get "" and every other
            ' column gets 0, so a cleared Rate is saved as 0.
            For Each drow As DataRow In DT.Rows
                For Each dcol As DataColumn In DT.Columns
                    If drow.IsNull(dcol) Then
                        If dcol.DataType = Type.GetType("System.String") Then
                            drow.SetField(Of String)(dcol, "")
                        Else
                            drow.SetField(Of Integer)(dcol, 0)
                        End If
                    End If
                Next
            Next
            da.Update(DT)
        Catch myerror As MySqlException
            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Warning)
        Finally
            ' Reloading in Finally runs even after a failed update, so the grid shows what the
            ' database holds and unsaved edits are dropped.
            LoadRates()
        End Try
    End Sub

    Private Sub BtnClose_Click(sender As System.Object, e As System.EventArgs) Handles BtnClose.Click
        Me.Close()
    End Sub

    Private Sub BtnDelete_Click(sender As System.Object, e As System.EventArgs) Handles BtnDelete.Click
        ' Only saved rows can be deleted: no current row, the grid's new-row placeholder, or a row
        ' without an ID ends the handler.
        If DGW1.CurrentRow Is Nothing OrElse DGW1.CurrentRow.IsNewRow OrElse IsDBNull(DGW1.CurrentRow.Cells(0).Value) Then Exit Sub
        Query = "Delete from  `" & mdiform.ClientID & "`.`Discounts` where `ID`=@ID; "
        Try
            cn.Open()
            Dim com As New MySqlCommand(Query, cn)
            com.Parameters.AddWithValue("@ID", Str(DGW1.CurrentRow.Cells(0).Value))
            Dim i As Integer = com.ExecuteNonQuery
            If i > 0 Then
            Else
                MsgBox("Record is not Deleted")
            End If
            cn.Close()
        Catch myerror As MySqlException
            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Warning)
        Finally
            cn.Dispose()
        End Try
        ' Reloads so the deleted row disappears, also after a failure.
        LoadRates()
    End Sub

    ''' <summary>
    ''' Exports every lab's discount rows that have a TestCode, sorted by lab, into a single
    ''' worksheet.
    ''' </summary>
    Private Sub btnExport_Click(sender As System.Object, e As System.EventArgs) Handles btnExport.Click
        Try
            cn.Open()
            Query = "SELECT * FROM `" & mdiform.ClientID & "`.`Discounts` where `TestCode` <> '' order by Doctor Asc;"
            Dim com1 As New MySqlCommand(Query, cn)
            read = com1.ExecuteReader
            ' With no rows, no dialog opens and no file is written.
            If read.HasRows Then
                Using xlApp As New OfficeOpenXml.ExcelPackage
                xlApp.Workbook.Properties.Author = "Fabrikam Labware"
                xlApp.Workbook.Properties.Title = "EXPORTED Discounts"
                xlApp.Workbook.Properties.Subject = "FABRIKAM LABWARE"
                xlApp.Workbook.Properties.Created = Date.Now

                Dim xlWorkSheet1 As OfficeOpenXml.ExcelWorksheet = xlApp.Workbook.Worksheets.Add("Discounts")

                'create save file dialog
                Dim savefiledialog As SaveFileDialog = New SaveFileDialog()
                savefiledialog.Filter = "Excel  File (*.xls)|*.xls*|All files (*.*)|*.*"
                savefiledialog.Title = "SELECT EXCEL FILE NAME AND PATH"
                savefiledialog.DefaultExt = "xlsx"
                savefiledialog.FileName = "LABWISE_DISCOUNTS.xlsx"
                If savefiledialog.ShowDialog() = DialogResult.OK Then
                    If savefiledialog.FileName <> "" Then
                        ' row starts at 0, so the header lands in sheet row 1 and data starts at
                        ' row 2, as worksheet cells are 1-based.
                        Dim row As Integer
                        xlWorkSheet1.Cells(row + 1, 1).Value = "Test Code"
                        xlWorkSheet1.Column(1).Width = 10
                        xlWorkSheet1.Cells(row + 1, 1).Style.Font.Bold = True
                        xlWorkSheet1.Cells(row + 1, 2).Value = "Test Name"
                        xlWorkSheet1.Column(2).Width = 40
                        xlWorkSheet1.Cells(row + 1, 2).Style.Font.Bold = True
                        xlWorkSheet1.Cells(row + 1, 3).Value = "Test Rate"
                        xlWorkSheet1.Column(3).Width = 10
                        xlWorkSheet1.Cells(row + 1, 3).Style.Font.Bold = True
                        xlWorkSheet1.Cells(row + 1, 4).Value = "Lab Name"
                        xlWorkSheet1.Column(4).Width = 40
                        xlWorkSheet1.Cells(row + 1, 4).Style.Font.Bold = True
                        row += 1
                        While read.Read
                            ' Each record is written as code, name, rate and lab, matching the
                            ' header columns.
                            xlWorkSheet1.Cells(row + 1, 1).Value = read.Item("TestCode")
                            xlWorkSheet1.Cells(row + 1, 2).Value = read.Item("TestName")
                            xlWorkSheet1.Cells(row + 1, 3).Value = read.Item("Rate")
                            xlWorkSheet1.Cells(row + 1, 4).Value = read.Item("Doctor")
                            row += 1
                        End While
                        ' Any name containing "xlsx" is saved as given; otherwise ".xlsx" is
                        ' appended, so "rates.xls" becomes "rates.xls.xlsx".
                        If savefiledialog.FileName.Contains("xlsx") Then
                            Dim File As New IO.FileInfo(savefiledialog.FileName)
                            xlApp.SaveAs(File)
                            MsgBox("Data Exported Successfully", MsgBoxStyle.Information)
                        Else
                            Dim File As New IO.FileInfo(savefiledialog.FileName & ".xlsx")
                            xlApp.SaveAs(File)
                            MsgBox("Data Exported Successfully", MsgBoxStyle.Information)
                        End If
                    Else
                        MsgBox("No File Name Selected")
                    End If
                End If
                End Using
            End If
            cn.Close()
        Catch ex As MySqlException
            MessageBox.Show("Cannot connect to database: " & ex.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Warning)

        Finally
            cn.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Releases a COM object and forces a garbage collection; setting obj to Nothing only clears
    ''' the local parameter because it is passed ByVal.
    ''' </summary>
    Private Sub releaseObject(ByVal obj As Object)
        Try
            System.Runtime.InteropServices.Marshal.ReleaseComObject(obj)
            obj = Nothing
        Catch ex As Exception
            obj = Nothing

        Finally
            GC.Collect()
        End Try

    End Sub

    Private Sub btnCopy_Click(sender As System.Object, e As System.EventArgs) Handles btnCopy.Click
        ' The copy panel opens only when a destination lab is selected, since CopyRates deletes
        ' and refills that lab.
        If Not IsNothing(CboDr.SelectedItem) Then
            pnlImport.Visible = True
        Else
            MsgBox("Please Select the Destination Laboratory", MsgBoxStyle.Information)
        End If
    End Sub

    Private Sub btnImportDone_Click(sender As System.Object, e As System.EventArgs) Handles btnImportDone.Click
        ' The panel closes even when no source lab was chosen, or when the source is the destination.
        pnlImport.Visible = False
        ' Comparing the names keeps a lab from being copied onto itself, which would delete its
        ' rows before they could be read.
        If Not IsNothing(cboImport.SelectedItem) AndAlso cboImport.SelectedItem.ToString <> CboDr.SelectedItem.ToString Then
            Dim iResp As MsgBoxResult
            iResp = MsgBox("Do You want to copy The Tests from " & cboImport.Text & vbCrLf _
                & "The Old tests will be Removed from the Destination LAB", MsgBoxStyle.YesNo)
            If iResp = MsgBoxResult.Yes Then

                CopyRates(cboImport.SelectedItem.ToString)
            End If
        End If
    End Sub
    ''' <summary>
    ''' The destination's rows are deleted before the source is read, so a failure while copying
    ''' leaves the destination empty. The caller never passes the destination as the source.
    ''' </summary>
    Private Sub CopyRates(ByVal LabName As String)
        ' Clears the destination lab's rows, at most 10000 per run.
        Query = "Delete from  `" & mdiform.ClientID & "`.`Discounts` where `Doctor`=@Doctor limit 10000;"
        Try
            cn.Open()
            Dim com As New MySqlCommand(Query, cn)
            com.Parameters.AddWithValue("@Doctor", CboDr.SelectedItem.ToString)
            Dim i As Integer = com.ExecuteNonQuery
            If i > 0 Then

            Else

            End If
            cn.Close()
        Catch myerror As MySqlException
            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Warning)
        Finally
            cn.Dispose()
        End Try
        ' The source rows are read on cn while each one is inserted through InsertTest on cn1,
        ' because a connection cannot run another command while its reader is open.
        Query = "SELECT * FROM `" & mdiform.ClientID & "`.`Discounts` where `Doctor`=@LabName;"
        Try
            cn.Open()
            Dim com1 As New MySqlCommand(Query, cn)
            com1.Parameters.AddWithValue("@LabName", LabName)
            read = com1.ExecuteReader
            If read.HasRows Then
                While read.Read
                    ' Each value is trimmed to a string, so the rate is passed as text.
                    InsertTest(Trim(read("TestCode")), Trim(read("TestName")), Trim(read("Rate")))
                End While
            End If
            read.Close()
            cn.Close()
        Catch myerror As MySqlException
            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Warning)
        Finally
            cn.Dispose()
        End Try
        ' Reloads the grid to show the copied rows.
        LoadRates()
    End Sub
    ''' <summary>
    ''' Inserts one discount row for the lab in CboDr.Text, opening and closing cn1 for each row; a
    ''' failed row is reported and the copy continues with the next one.
    ''' </summary>
    Private Sub InsertTest(ByVal TestCode As String, ByVal TestName As String, ByVal TestRate As String)
        Query1 = "INSERT INTO  `" & mdiform.ClientID & "`.`Discounts`(`Doctor`,`TestCode`,`Rate`,`TestName`)VALUES(@Doctor,@TestCode,@Rate,@TestName)"
        Try
            cn1.Open()
            Dim com As New MySqlCommand(Query1, cn1)
            com.Parameters.AddWithValue("@Doctor", CboDr.Text)
            com.Parameters.AddWithValue("@TestCode", TestCode)
            com.Parameters.AddWithValue("@Rate", TestRate)
            com.Parameters.AddWithValue("@TestName", TestName)
            Dim i As Integer = com.ExecuteNonQuery
            If i > 0 Then

            Else

            End If
            cn1.Close()
        Catch myerror As MySqlException
            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Warning)
        Finally
            cn1.Dispose()
        End Try
    End Sub
End Class
